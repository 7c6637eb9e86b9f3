' Plain stand-in for part of the Infragistics.Win.UltraWinGrid library, which can't be had:
' a read-only grid built on the Windows Forms DataGrid. Bound to a DataSet's table, it shows that
' table as band 0 and, under each row, the rows related to it through the table's child relations
' as band 1, which the user opens from the row's expander. After binding it raises InitializeLayout
' with all the bands, then shows the column widths, sorting and appearances of DisplayLayout.

Namespace Infragistics.Win.UltraWinGrid

    Public Class UltraGrid
        Inherits DataGrid

        Private ReadOnly displayLayoutValue As New UltraGridLayout()
        ' The member bound; following a relation to related rows extends the DataMember beyond it.
        Private boundMember As String = ""

        Public Event InitializeLayout(ByVal sender As Object, ByVal e As InitializeLayoutEventArgs)

        Public Sub New()
            ' Mono's DataGrid edits its current cell when it gets the focus, and throws when that
            ' happens as its dialog opens, before the rows are laid out; a click still gives it the
            ' focus.
            TabStop = False
            AddHandler displayLayoutValue.Changed, AddressOf OnLayoutChanged
            ApplyLayout()
        End Sub

        ''' <summary>The bands, columns and appearances of the grid.</summary>
        Public ReadOnly Property DisplayLayout() As UltraGridLayout
            Get
                Return displayLayoutValue
            End Get
        End Property

        ''' <summary>
        ''' Shows the table named dataMember of the DataSet dataSource. The bands are made from the
        ''' table and its child relations, InitializeLayout lets the caller set them up, and the
        ''' sorting chosen there applies to the views the grid shows.
        ''' </summary>
        Public Shadows Sub SetDataBinding(ByVal dataSource As Object, ByVal dataMember As String)
            Dim dataSet As DataSet = TryCast(dataSource, DataSet)
            displayLayoutValue.Bands.Clear()
            If dataSet IsNot Nothing AndAlso dataSet.Tables.Contains(dataMember) Then
                displayLayoutValue.Bands.AddTable(dataSet.Tables(dataMember))
            End If
            RaiseEvent InitializeLayout(Me, New InitializeLayoutEventArgs(displayLayoutValue))
            If dataSet IsNot Nothing Then
                For Each band As UltraGridBand In displayLayoutValue.Bands.All
                    dataSet.DefaultViewManager.DataViewSettings(band.Table).Sort = band.Columns.SortExpression()
                Next
            End If

            ' Band 0 gets a table style of its own for the column widths; the DataGrid fills in its
            ' columns. The related bands keep the grid's default style, as Mono's DataGrid cannot
            ' open related rows that have a table style.
            TableStyles.Clear()
            If displayLayoutValue.Bands.All.Count > 0 Then
                Dim style As New DataGridTableStyle()
                style.MappingName = displayLayoutValue.Bands(0).Table.TableName
                TableStyles.Add(style)
            End If
            boundMember = dataMember
            MyBase.SetDataBinding(dataSource, dataMember)
            ApplyLayout()
        End Sub

        Private Sub OnLayoutChanged(ByVal sender As Object, ByVal e As EventArgs)
            ApplyLayout()
        End Sub

        Protected Overrides Sub OnDataSourceChanged(ByVal e As EventArgs)
            MyBase.OnDataSourceChanged(e)
            ShowCaption()
        End Sub

        ''' <summary>The caption holds the button that leads back to band 0, so it shows below band 0.</summary>
        Private Sub ShowCaption()
            CaptionVisible = displayLayoutValue.CaptionVisible <> DefaultableBoolean.False OrElse DataMember <> boundMember
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            FitColumns()
        End Sub

        ''' <summary>Shows the settings and appearances of DisplayLayout on the grid and on the style of band 0.</summary>
        Private Sub ApplyLayout()
            Dim override As UltraGridOverride = displayLayoutValue.Override
            ShowCaption()
            BackgroundColor = Pick(displayLayoutValue.Appearance.BackColor, BackgroundColor)
            [ReadOnly] = override.AllowAddNew = AllowAddNew.No AndAlso override.SelectTypeCell = SelectType.None
            RowHeadersVisible = override.RowSelectors <> DefaultableBoolean.False
            BackColor = Pick(override.CellAppearance.BackColor, Pick(override.RowAppearance.BackColor, BackColor))
            AlternatingBackColor = BackColor
            ForeColor = Pick(override.CellAppearance.ForeColor, ForeColor)
            HeaderBackColor = Pick(override.HeaderAppearance.BackColor, HeaderBackColor)
            HeaderForeColor = Pick(override.HeaderAppearance.ForeColor, HeaderForeColor)
            HeaderFont = override.HeaderAppearance.FontData.GetFont(Font)
            SelectionBackColor = Pick(override.SelectedRowAppearance.BackColor, SelectionBackColor)
            SelectionForeColor = Pick(override.SelectedRowAppearance.ForeColor, SelectionForeColor)

            For Each style As DataGridTableStyle In TableStyles
                style.ReadOnly = [ReadOnly]
                ' The row header holds the expander of the related rows, so band 0 keeps it when there are related bands.
                style.RowHeadersVisible = RowHeadersVisible OrElse displayLayoutValue.Bands.All.Count > 1
                style.BackColor = BackColor
                style.AlternatingBackColor = AlternatingBackColor
                style.ForeColor = ForeColor
                style.HeaderBackColor = HeaderBackColor
                style.HeaderForeColor = HeaderForeColor
                style.HeaderFont = HeaderFont
                style.SelectionBackColor = SelectionBackColor
                style.SelectionForeColor = SelectionForeColor
            Next
            FitColumns()
            Invalidate()
        End Sub

        ''' <summary>
        ''' Sets the column widths of band 0; with AutoFitStyle.ResizeAllColumns they are scaled so
        ''' that the columns fill the width of the grid.
        ''' </summary>
        Private Sub FitColumns()
            If TableStyles.Count = 0 OrElse displayLayoutValue.Bands.All.Count = 0 Then Return
            Dim style As DataGridTableStyle = TableStyles(0)
            Dim columns As List(Of UltraGridColumn) = displayLayoutValue.Bands(0).Columns.All
            Dim total As Integer = 0
            For Each column As UltraGridColumn In columns
                total += ColumnWidth(column)
            Next
            Dim room As Integer = ClientSize.Width - SystemInformation.VerticalScrollBarWidth - 4
            If style.RowHeadersVisible Then room -= style.RowHeaderWidth
            For Each column As UltraGridColumn In columns
                Dim columnStyle As DataGridColumnStyle = style.GridColumnStyles(column.Key)
                If columnStyle Is Nothing Then Continue For
                Dim width As Integer = ColumnWidth(column)
                If displayLayoutValue.AutoFitStyle = AutoFitStyle.ResizeAllColumns AndAlso total > 0 AndAlso room > 0 Then
                    width = CInt(width * room / total)
                End If
                columnStyle.Width = width
            Next
        End Sub

        Private Function ColumnWidth(ByVal column As UltraGridColumn) As Integer
            If column.Width > 0 Then Return column.Width
            Return PreferredColumnWidth
        End Function

        ''' <summary>The colour of an appearance, or current when it sets none the DataGrid takes (empty or see-through).</summary>
        Private Shared Function Pick(ByVal color As Color, ByVal current As Color) As Color
            If color.IsEmpty OrElse color.A < 255 Then Return current
            Return color
        End Function

    End Class

    Public Class InitializeLayoutEventArgs
        Inherits EventArgs

        Private ReadOnly layoutValue As UltraGridLayout

        Public Sub New(ByVal layout As UltraGridLayout)
            layoutValue = layout
        End Sub

        Public ReadOnly Property Layout() As UltraGridLayout
            Get
                Return layoutValue
            End Get
        End Property

    End Class

End Namespace
