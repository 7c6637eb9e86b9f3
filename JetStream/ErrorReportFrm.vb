''' <summary>
''' Builds a two-level report of device configuration errors from the shared arrErrorReport array
''' and the gulfstreamcl lists, and shows it in an UltraGrid. On load, MakeDataTables fills
''' errDataSet with three things: a summary table with one row per active device that has errors, a
''' detail table with one row per error entry, and a relation joining the two. The summary's ID
''' column and the detail's DeviceID column both carry the device's MakoID, which is the only link
''' between them. The grid is bound to the summary table, so details appear as a child band. The
''' button empties arrErrorReport, hides a toolbar tool on whichever form is current, and closes
''' this form.
''' </summary>
Public Class ErrorReportFrm
    ''' <summary>
    ''' Created in MakeSummaryTable and then extended by MakeDetailTable and MakeDataRelation, so it
    ''' is Nothing until the summary step has run.
    ''' </summary>
    Dim errDataSet As DataSet
    ''' <summary>
    ''' Form-level loop counter shared by the button handler, MakeSummaryTable and MakeDetailTable;
    ''' totalErrors uses its own counter, so calling it inside MakeSummaryTable's loop does not move
    ''' x.
    ''' </summary>
    Dim x As Int32

    Private Sub ErrorReportFrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call MakeDataTables()
    End Sub

    ''' <summary>
    ''' The order is required: MakeSummaryTable creates errDataSet, MakeDetailTable adds to it, the
    ''' relation needs both tables, and binding comes last so the grid sees the relation.
    ''' </summary>
    Private Sub MakeDataTables()
        MakeSummaryTable()
        MakeDetailTable()
        MakeDataRelation()
        BindToDataGrid()
    End Sub

    ''' <summary>
    ''' Band 0 is the summary table and band 1 is the child band the grid builds from the
    ''' parent2Child relation.
    ''' </summary>
    Private Sub ErrorGrid_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles UltraGrid1.InitializeLayout
        e.Layout.Bands(0).Columns(0).Width = 10     'Device ID width
        e.Layout.Bands(1).Columns(0).Width = 15     'Sub Device ID Width
        e.Layout.Bands(0).Columns(0).SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending

    End Sub

    ''' <summary>
    ''' Each slot is set to Nothing while the array keeps its length, so on the next load
    ''' totalErrors and both table builders treat every slot as empty.
    ''' </summary>
    Private Sub UltraButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UltraButton1.Click

        For x = 0 To arrErrorReport.Length - 1
            arrErrorReport(x) = Nothing
        Next

        ' Tool index 3 is hidden on deviceForm and index 2 on the other two forms; a current form
        ' that is none of these three is left unchanged.
        If CurrentForm IsNot Nothing Then
            If CurrentForm Is deviceForm Then
                deviceForm.UltraToolbarsManager1.Toolbars(0).Tools(3).SharedProps.Visible = False
            ElseIf CurrentForm Is tableTopForm Then
                tableTopForm.UltraToolbarsManager1.Toolbars(0).Tools(2).SharedProps.Visible = False
            ElseIf CurrentForm Is remoraForm Then
                remoraForm.UltraToolbarsManager1.Toolbars(0).Tools(2).SharedProps.Visible = False
            End If
        End If

        Me.Close()
    End Sub

    ''' <summary>
    ''' Adds one row per active device with at least one error; Nothing slots, inactive devices and
    ''' devices with zero errors get no row.
    ''' </summary>
    Private Sub MakeSummaryTable()
        Dim col As DataColumn
        Dim row As DataRow
        Dim PKey(0) As DataColumn
        Dim t As Integer
        Dim devName As String

        Dim SummaryTable As New DataTable("SummaryTable")
        'DeviceID
        col = New DataColumn()
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "ID"
        col.ReadOnly = True
        col.Unique = False
        ' Add the Column to the DataColumnCollection.
        SummaryTable.Columns.Add(col)

        col = New DataColumn()
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Summary"
        col.AutoIncrement = False
        col.Caption = "Summary"
        col.ReadOnly = True
        col.Unique = False
        ' Add the Column to the DataColumnCollection.
        SummaryTable.Columns.Add(col)

        ' With ID as primary key, two devices sharing a MakoID would make Rows.Add throw a
        ' ConstraintException.
        PKey(0) = SummaryTable.Columns("ID")
        SummaryTable.PrimaryKey = PKey

        errDataSet = New DataSet
        errDataSet.Tables.Add(SummaryTable)


        For x = 0 To gulfstreamcl.DeviceList.Count - 1
            If gulfstreamcl.DeviceList(x) IsNot Nothing AndAlso gulfstreamcl.DeviceList(x).Active Then
                ' x is the DeviceList index here, and totalErrors matches it against each entry's
                ' errorObjID.
                t = totalErrors(x)
                devName = gulfstreamcl.DeviceList(x).Name
                ' The two branches differ only in "errors" versus "error". For example, t = 3 for
                ' an unnamed device with DeviceID 7 gives "Device 7 has 3 configuration errors.",
                ' while a named device shows its name in double quotes.
                If t > 1 Then
                    row = SummaryTable.NewRow()
                    row("ID") = gulfstreamcl.DeviceList(x).MakoID
                    If devName <> "" Then
                        row("Summary") = """" & devName & """" & " has " & t & " configuration errors."
                    Else
                        row("Summary") = "Device " & gulfstreamcl.DeviceList(x).DeviceID & " has " & t & " configuration errors."
                    End If
                    SummaryTable.Rows.Add(row)
                ElseIf t = 1 Then
                    row = SummaryTable.NewRow
                    row("ID") = gulfstreamcl.DeviceList(x).MakoID
                    If devName <> "" Then
                        row("Summary") = """" & devName & """" & " has " & t & " configuration error."
                    Else
                        row("Summary") = "Device " & gulfstreamcl.DeviceList(x).DeviceID.ToString & " has " & t & " configuration error."
                    End If
                    SummaryTable.Rows.Add(row)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds one row per report entry, tagged with its device's MakoID so the relation can place it
    ''' under the matching summary row; the table has no key, so several rows per device are
    ''' allowed.
    ''' </summary>
    Private Sub MakeDetailTable()
        Dim col As DataColumn
        Dim row As DataRow
        Dim itemStr As String
        Dim DetailTable As New DataTable("DetailTable")

        'DeviceID
        col = New DataColumn()
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "DeviceID"
        col.AutoIncrement = False
        col.Caption = "Device ID"
        col.ReadOnly = True
        col.Unique = False
        ' Add the Column to the DataColumnCollection.
        DetailTable.Columns.Add(col)

        'Error Description
        col = New DataColumn()
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Error"
        col.AutoIncrement = False
        col.Caption = "Error"
        col.ReadOnly = False
        col.Unique = False
        ' Add the Column to the DataColumnCollection.
        DetailTable.Columns.Add(col)

        errDataSet.Tables.Add(DetailTable)

        For x = 0 To arrErrorReport.Length - 1
            ' An entry of a device removed since the report-in (its DeviceList slot is Nothing)
            ' has no summary row and is left out.
            If arrErrorReport(x) IsNot Nothing AndAlso gulfstreamcl.DeviceList(arrErrorReport(x).errorObjID) IsNot Nothing Then
                Name = ""
                itemStr = ""
                ' When errorSend is set, a DEVICE entry puts the name before the message; every
                ' other combination puts the message first and the name after.
                If arrErrorReport(x).errorSend Then
                    '******Item******
                    Select Case arrErrorReport(x).errorType
                        ' FLOOR, ROOM and SCENE entries look up their item by errorItemID and fall
                        ' back to "Floor", "Room" or "Scene" plus its ID when the name is empty;
                        ' an unnamed room with ID 4 becomes "Room 4".
                        Case ErrorType.FLOOR
                            Name = """" & gulfstreamcl.FloorList(arrErrorReport(x).errorItemID).Name & """"
                            If gulfstreamcl.FloorList(arrErrorReport(x).errorItemID).Name = "" Then
                                Name = "Floor " & gulfstreamcl.FloorList(arrErrorReport(x).errorItemID).ID
                            End If
                            itemStr = arrErrorReport(x).errorMessage & Name

                        Case ErrorType.ROOM
                            Name = """" & gulfstreamcl.RoomList(arrErrorReport(x).errorItemID).Name & """"
                            If gulfstreamcl.RoomList(arrErrorReport(x).errorItemID).Name = "" Then
                                Name = "Room " & gulfstreamcl.RoomList(arrErrorReport(x).errorItemID).ID
                            End If
                            itemStr = arrErrorReport(x).errorMessage & Name

                        Case ErrorType.SCENE
                            Name = """" & gulfstreamcl.SceneList(arrErrorReport(x).errorItemID).Name & """"
                            If gulfstreamcl.SceneList(arrErrorReport(x).errorItemID).Name = "" Then
                                Name = "Scene " & gulfstreamcl.SceneList(arrErrorReport(x).errorItemID).ID
                            End If
                            itemStr = arrErrorReport(x).errorMessage & Name

                        ' DEVICE entries index DeviceList by errorObjID instead, the same index
                        ' that supplies the row's MakoID.
                        Case ErrorType.DEVICE
                            Name = """" & gulfstreamcl.DeviceList(arrErrorReport(x).errorObjID).Name & """"
                            If gulfstreamcl.DeviceList(arrErrorReport(x).errorObjID).Name = "" Then
                                Name = "Device " & gulfstreamcl.DeviceList(arrErrorReport(x).errorObjID).DeviceID
                            End If
                            ' For an unnamed device with DeviceID 7, the result is "Device 7"
                            ' followed directly by the message text.
                            itemStr = Name & arrErrorReport(x).errorMessage

                    End Select
                Else
                    '******Item******
                    Select Case arrErrorReport(x).errorType
                        Case ErrorType.FLOOR
                            Name = """" & gulfstreamcl.FloorList(arrErrorReport(x).errorItemID).Name & """"
                            If gulfstreamcl.FloorList(arrErrorReport(x).errorItemID).Name = "" Then
                                Name = "Floor " & gulfstreamcl.FloorList(arrErrorReport(x).errorItemID).ID
                            End If
                            itemStr = arrErrorReport(x).errorMessage & Name

                        Case ErrorType.ROOM
                            Name = """" & gulfstreamcl.RoomList(arrErrorReport(x).errorItemID).Name & """"
                            If gulfstreamcl.RoomList(arrErrorReport(x).errorItemID).Name = "" Then
                                Name = "Room " & gulfstreamcl.RoomList(arrErrorReport(x).errorItemID).ID
                            End If
                            itemStr = arrErrorReport(x).errorMessage & Name

                        Case ErrorType.SCENE
                            Name = """" & gulfstreamcl.SceneList(arrErrorReport(x).errorItemID).Name & """"
                            If gulfstreamcl.SceneList(arrErrorReport(x).errorItemID).Name = "" Then
                                Name = "Scene " & gulfstreamcl.SceneList(arrErrorReport(x).errorItemID).ID
                            End If
                            itemStr = arrErrorReport(x).errorMessage & Name

                        Case ErrorType.DEVICE
                            Name = """" & gulfstreamcl.DeviceList(arrErrorReport(x).errorObjID).Name & """"
                            If gulfstreamcl.DeviceList(arrErrorReport(x).errorObjID).Name = "" Then
                                Name = "Device " & gulfstreamcl.DeviceList(arrErrorReport(x).errorObjID).DeviceID
                            End If
                            itemStr = arrErrorReport(x).errorMessage & Name

                    End Select
                End If

                ' An errorType outside the four cases leaves itemStr empty, and the row is still
                ' added with a blank Error.
                row = DetailTable.NewRow()
                row("DeviceID") = gulfstreamcl.DeviceList(arrErrorReport(x).errorObjID).MakoID
                row("Error") = itemStr
                DetailTable.Rows.Add(row)
            End If
        Next
    End Sub

    ''' <summary>
    ''' This relation is what the grid turns into band 1, whose first column
    ''' ErrorGrid_InitializeLayout sizes.
    ''' </summary>
    Private Sub MakeDataRelation()
        Try
            Dim relOrdCust As DataRelation

            Dim parentCol As DataColumn
            Dim childCol As DataColumn
            parentCol = errDataSet.Tables("SummaryTable").Columns("ID")
            childCol = errDataSet.Tables("DetailTable").Columns("DeviceID")

            ' No constraints are created, so a detail row whose DeviceID has no summary row, such
            ' as one from an inactive device, is only left out of the grid.
            relOrdCust = New DataRelation("parent2Child", parentCol, childCol, False)
            errDataSet.Tables("DetailTable").ParentRelations.Add(relOrdCust)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Binding to the DataSet with a table name, rather than to the table alone, lets the grid
    ''' follow the relation into the detail rows.
    ''' </summary>
    Private Sub BindToDataGrid()
        Me.UltraGrid1.SetDataBinding(errDataSet, "SummaryTable")
    End Sub

    ''' <summary>
    ''' Scans the whole array on each call and counts the entries that are not Nothing and whose
    ''' errorObjID equals id. With entries whose errorObjID is 2, 2 and 5, the result is 2 for id 2
    ''' and 0 for id 3.
    ''' </summary>
    Function totalErrors(ByVal id As Int32) As Int32
        Dim ErrCount As Int32 = 0
        For z As Int32 = 0 To arrErrorReport.Length - 1
            If arrErrorReport(z) IsNot Nothing AndAlso arrErrorReport(z).errorObjID = id Then       'compare by unique ID
                ErrCount = ErrCount + 1
            End If
        Next
        Return (ErrCount)

    End Function

End Class
