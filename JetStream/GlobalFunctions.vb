' Shared helper functions used across the application. They convert between text, hex, binary and
' packed-decimal forms, find the nth weekday of a month, and interpolate sunrise and sunset times
' from a device's monthly table. They also query the global gulfstreamcl.DeviceList and
' gulfstreamcl.SceneList for device counts, device types, duplicate IDs and per-scene activation
' masks. Several functions read shared state (CurrentForm, CurrentDevice, DebugMode,
' AdvancedDebugMode) rather than taking it as parameters, so their results depend on what the rest
' of the program has set there.
Imports JetStream_Lib
Module GlobalFunctions

    ''' <summary>
    ''' Each character is converted to its Asc code and written in hex, padded to two digits when
    ''' shorter, e.g. "A" gives 65, which gives "41", and character 10 gives "0A". Codes with more
    ''' than two hex digits are appended unpadded, so the output is not fixed width per character.
    ''' </summary>
    Public Function StrToHex(ByVal str As String) As String
        Dim hexstring As String = String.Empty
        Dim iCnt As Integer
        Dim asciichar As String
        Dim hexchar As String
        For iCnt = 1 To str.Length
            asciichar = Mid(str, iCnt, 1)
            hexchar = Hex(Asc(asciichar))
            If Len(hexchar) = 1 Then
                hexstring &= "0" & hexchar
            Else
                hexstring &= hexchar
            End If
        Next
        StrToHex = hexstring
    End Function

    ''' <summary>
    ''' Returns the nth occurrence of dayOfWeek (0 = Sunday, matching DateTime.DayOfWeek) as a boxed
    ''' DateTime, or Nothing when dayOfWeek is out of range or the occurrence falls past the month's
    ''' end, e.g. a fifth Friday that does not exist.
    ''' </summary>
    Public Function getNthOfMonth(ByVal n As Integer, ByVal dayOfWeek As Integer, ByVal month As Integer, ByVal year As Integer) As Object
        If dayOfWeek < 0 Or dayOfWeek > 6 Then Return Nothing
        Dim dt As New System.DateTime(year, month, 1)
        ' adjust is the number of days from the 1st to the first matching weekday, wrapped into
        ' 0..6. Example: the month starts on Wednesday (3) and Monday (1) is wanted, so 1-3 = -2,
        ' which becomes 5. The first Monday is then day 6 and the second is (1*7)+5+1 = 13.
        Dim adjust As Integer = dayOfWeek - dt.DayOfWeek
        If adjust < 0 Then adjust = 7 + adjust

        Dim nth As Integer = ((n - 1) * 7) + adjust + 1
        If nth > System.DateTime.DaysInMonth(year, month) Then Return Nothing
        Dim dtNew As New System.DateTime(year, month, nth)
        Return dtNew
    End Function
    ''' <summary>
    ''' Uses the same nth-weekday arithmetic as getNthOfMonth but returns a boxed Boolean. Only
    ''' dt.Day is compared with the computed day; the month and year of dt are not checked.
    ''' </summary>
    Public Function IsNthOfMonth(ByVal n As Integer, ByVal dayOfWeek As Integer, ByVal month As Integer, ByVal year As Integer, ByVal dt As System.DateTime) As Object
        If dayOfWeek < 0 Or dayOfWeek > 6 Then Return False
        Dim dtTemp As New System.DateTime(year, month, 1)
        Dim adjust As Integer = dayOfWeek - dtTemp.DayOfWeek
        If adjust < 0 Then adjust = 7 + adjust

        Dim nth As Integer = ((n - 1) * 7) + adjust + 1
        If nth > System.DateTime.DaysInMonth(year, month) Then Return False
        Dim dtNew As New System.DateTime(year, month, nth)

        If dt.Day = dtNew.Day Then Return True Else Return False
    End Function
    ''' <summary>
    ''' DeviceList can hold Nothing entries, so its Count is not the number of devices; only
    ''' non-empty slots are counted.
    ''' </summary>
    Public Function returnDeviceCount() As Integer
        Dim i As Int32
        Dim temp As Int32
        For i = 0 To gulfstreamcl.DeviceList.Count - 1
            If gulfstreamcl.DeviceList.Item(i) IsNot Nothing Then
                temp += 1
            End If
        Next
        Return temp

    End Function

    ''' <summary>
    ''' Reads the string two hex digits at a time and turns each pair into a character via
    ''' Chr("&amp;H" &amp; pair). Spaces and null characters are trimmed from the ends only. The
    ''' loop needs two characters remaining, so an odd trailing digit is dropped: "414" gives "A".
    ''' </summary>
    Function HexToString(ByVal str As String) As String
        Dim strTemp As String = String.Empty
        Dim iCnt As Integer
        str = str.Trim(" ")
        str = str.Trim(vbNullChar)
        While iCnt < str.Length - 1
            strTemp &= Chr("&H" & str.Substring(iCnt, 2))
            iCnt += 2
        End While
        HexToString = strTemp
    End Function
    ''' <summary>
    ''' Comparison suitable for sorting devices by Name. A Nothing device sorts before any real
    ''' device, and two Nothing devices are equal. Otherwise the order is that of String.CompareTo
    ''' on the names.
    ''' </summary>
    Public Function CompareListName(ByVal device1 As Device, ByVal device2 As Device) As Integer
        If device1 Is Nothing Then
            If device2 Is Nothing Then
                Return 0
            Else
                Return -1
            End If
        Else
            If device2 Is Nothing Then
                Return 1
            End If
        End If
        Dim retVal As String

        retVal = device1.Name.CompareTo(device2.Name)
        If retVal <> "" Then Return retVal
        Return device1.Name.CompareTo(device2.Name)
    End Function
    ''' <summary>
    ''' Builds an eight-character binary string, most significant bit first, by testing and
    ''' subtracting 128, 64, ... 1 in turn. For example, 5 gives "00000101". The result is the true
    ''' binary form for values 0 to 255. The Catch returns 0, which is converted to the string "0".
    ''' </summary>
    Public Function ConvertToBinary(ByVal byteFlag As Integer) As String
        Try
            Dim str As String
            If byteFlag \ 128 > 0 Then
                byteFlag -= 128
                str = "1"
            Else
                str = "0"
            End If
            If byteFlag \ 64 > 0 Then
                byteFlag -= 64
                str &= "1"
            Else
                str &= "0"
            End If
            If byteFlag \ 32 > 0 Then
                byteFlag -= 32
                str &= "1"
            Else
                str &= "0"
            End If
            If byteFlag \ 16 > 0 Then
                byteFlag -= 16
                str &= "1"
            Else
                str &= "0"
            End If
            If byteFlag \ 8 > 0 Then
                byteFlag -= 8
                str &= "1"
            Else
                str &= "0"
            End If
            If byteFlag \ 4 > 0 Then
                byteFlag -= 4
                str &= "1"
            Else
                str &= "0"
            End If
            If byteFlag \ 2 > 0 Then
                byteFlag -= 2
                str &= "1"
            Else
                str &= "0"
            End If
            If byteFlag \ 1 > 0 Then
                byteFlag -= 1
                str &= "1"
            Else
                str &= "0"
            End If
            Return str
        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Decodes a packed BCD byte whose high nibble holds tens and low nibble holds units.
    ''' Subtracting 6 per high-nibble step turns 16*tens+units into 10*tens+units. Example: &amp;H25
    ''' (37) gives x = 2, and 37 - 12 = 25.
    ''' </summary>
    Function BCDConv(ByVal BCD As Integer) As Integer
        Dim ret As Integer
        Dim x As Integer
        x = BCD \ 16

        ret = BCD - (x * 6)
        Return ret
    End Function

    ''' <summary>
    ''' Expands {nnn} escapes into the character Chr(nnn) and copies all other text unchanged, e.g.
    ''' "A{13}{10}" gives "A", CR, LF. Text after an unclosed "{" is collected but never emitted, so
    ''' it is silently dropped. A non-numeric value between braces shows a message and makes the
    ''' whole result an empty string.
    ''' </summary>
    Function NonPrintWrite(ByVal strInput As String) As String
        Dim i As Integer
        Dim tempInteger As Integer
        Dim BracketState As Boolean
        Dim strFinal As String = ""
        Dim tempString As String = ""
        For i = 0 To strInput.Length - 1
            ' BracketState tracks whether the scan is inside braces; tempString accumulates the
            ' digits until the closing "}".
            If BracketState = False Then
                If strInput.Substring(i, 1) = "{" Then
                    BracketState = True
                    tempString = ""
                Else
                    strFinal &= strInput.Substring(i, 1)
                End If
            Else
                If strInput.Substring(i, 1) = "}" Then
                    BracketState = False
                    Try
                        tempInteger = CInt(tempString)
                        strFinal &= Chr(tempInteger)
                    Catch exc As Exception
                        MsgBox("The value inside the braces is not valid.  Use this syntax:  {xxx} where xxx is the numeric value of the ASCII character.")
                        Return ""
                    End Try

                Else
                    tempString &= strInput.Substring(i, 1)
                End If
            End If
        Next
        Return strFinal
    End Function
    ''' <summary>
    ''' Estimates a sunrise or sunset time for a day of the month by linear interpolation between
    ''' this month's and next month's entries in device.location.arrSunriseTable. Column 1 holds
    ''' sunrise and column 2 holds sunset. The caller's offset is then added or subtracted. Values
    ''' are handled as minutes, as the DST adjustment adds 60.
    ''' </summary>
    Public Function CalcAstroForMonth(ByRef device As Device, ByVal Month As Integer, ByVal day As Integer, ByVal Sunrise As Boolean, ByVal Before As Boolean, ByVal TotalMinutes As Integer, ByVal AdjForDST As Boolean) As Integer
        Dim Ret As Integer
        Dim daysInMonth As Integer
        Dim dtStart As DateTime
        Dim diffMin As Integer
        Dim totalDiff As Integer
        Dim dblStartVal As Double
        Dim tempdtTime As DateTime
        Dim dtDate As DateTime
        Dim prevHour As Integer
        Dim curHour As Integer
        Dim prevMinutes As Integer

        Try
            ' Only daysInMonth and dtStart are set here. February is always 28 days. A Month
            ' outside 1..12 leaves daysInMonth at 0, so a later day > 1 divides by zero and ends
            ' in the Catch.
            Select Case Month
                Case 1
                    daysInMonth = 31
                    dtStart = New System.DateTime(System.DateTime.Now.Year, 1, 1)
                    dblStartVal = dtStart.ToOADate
                Case 2
                    daysInMonth = 28
                    dtStart = New System.DateTime(System.DateTime.Now.Year, 2, 1)
                    dblStartVal = dtStart.ToOADate
                Case 3 : daysInMonth = 31
                    dtStart = New System.DateTime(System.DateTime.Now.Year, 3, 1)
                    dblStartVal = dtStart.ToOADate
                Case 4 : daysInMonth = 30
                    dtStart = New System.DateTime(System.DateTime.Now.Year, 4, 1)
                    dblStartVal = dtStart.ToOADate
                Case 5 : daysInMonth = 31
                    dtStart = New System.DateTime(System.DateTime.Now.Year, 5, 1)
                    dblStartVal = dtStart.ToOADate
                Case 6 : daysInMonth = 30
                    dtStart = New System.DateTime(System.DateTime.Now.Year, 6, 1)
                    dblStartVal = dtStart.ToOADate
                Case 7 : daysInMonth = 31
                    dtStart = New System.DateTime(System.DateTime.Now.Year, 7, 1)
                    dblStartVal = dtStart.ToOADate
                Case 8 : daysInMonth = 31
                    dtStart = New System.DateTime(System.DateTime.Now.Year, 8, 1)
                    dblStartVal = dtStart.ToOADate
                Case 9 : daysInMonth = 30
                    dtStart = New System.DateTime(System.DateTime.Now.Year, 9, 1)
                    dblStartVal = dtStart.ToOADate
                Case 10 : daysInMonth = 31
                    dtStart = New System.DateTime(System.DateTime.Now.Year, 10, 1)
                    dblStartVal = dtStart.ToOADate
                Case 11 : daysInMonth = 30
                    dtStart = New System.DateTime(System.DateTime.Now.Year, 11, 1)
                    dblStartVal = dtStart.ToOADate
                Case 12 : daysInMonth = 31
                    dtStart = New System.DateTime(System.DateTime.Now.Year, 12, 1)
                    dblStartVal = dtStart.ToOADate
            End Select
            ' December (12) wraps to January (row 1) for the next-month value, so the
            ' interpolation also works across the year end. diffMin and totalDiff are the
            ' month-to-month changes for sunrise and sunset.
            prevHour = device.location.arrSunriseTable(Month, 1)
            If Month < 12 Then
                curHour = device.location.arrSunriseTable(Month + 1, 1)
            Else
                curHour = device.location.arrSunriseTable(1, 1)
            End If
            diffMin = curHour - prevHour
            prevMinutes = device.location.arrSunriseTable(Month, 2)
            If Month < 12 Then
                curHour = device.location.arrSunriseTable(Month + 1, 2)
            Else
                curHour = device.location.arrSunriseTable(1, 2)
            End If
            totalDiff = curHour - prevMinutes

            tempdtTime = DateTime.FromOADate(dblStartVal)
            dtDate = tempdtTime.AddDays(day - 1)
            prevHour = device.location.arrSunriseTable(Month, 1)
            prevMinutes = device.location.arrSunriseTable(Month, 2)

            ' DST adds one hour to the starting sunrise and sunset values before interpolation;
            ' diffMin and totalDiff are not affected.
            If AdjForDST Then
                prevHour += 60
                prevMinutes += 60
            End If

            ' Day 1 uses the table value as is. Later days add diff*day\daysInMonth. Example:
            ' sunrise 420, next month 400, day 15 of 30: diffMin = -20, and -20*15\30 = -10,
            ' giving 410. With Before and TotalMinutes = 30, the result is 380.
            If day = 1 Then
                If Sunrise Then
                    If Before Then
                        Ret = prevHour - TotalMinutes
                    Else
                        Ret = prevHour + TotalMinutes
                    End If
                Else
                    If Before Then
                        Ret = prevMinutes - TotalMinutes
                    Else
                        Ret = prevMinutes + TotalMinutes
                    End If
                End If
            Else
                If Sunrise Then
                    If Before Then
                        Ret = prevHour + ((diffMin * day) \ daysInMonth) - TotalMinutes
                    Else
                        Ret = prevHour + ((diffMin * day) \ daysInMonth) + TotalMinutes
                    End If
                Else
                    If Before Then
                        Ret = prevMinutes + ((totalDiff * day) \ daysInMonth) - TotalMinutes
                    Else
                        Ret = prevMinutes + ((totalDiff * day) \ daysInMonth) + TotalMinutes
                    End If
                End If
            End If

        Catch ex As Exception
            If DebugMode Then MsgBox("An error occurred while attempting calcastroformonth: " + ex.Message, MsgBoxStyle.Critical)
        End Try
        Return Ret

    End Function
    ''' <summary>
    ''' id and buttonid are list indexes. The result is True straight away for devices with Type
    ''' above 1, with KeypadEmulation, or in AdvancedDebugMode. Otherwise it is True only when some
    ''' other button of the same device has a tap.RemoteID equal to the device's EmberID.
    ''' </summary>
    Function localloadctrl(ByVal id As Integer, ByVal buttonid As Integer) As Boolean
        If gulfstreamcl.DeviceList.Item(id).Type > 1 Or gulfstreamcl.DeviceList.Item(id).KeypadEmulation Then
            Return True
        End If
        If AdvancedDebugMode Then
            Return True
        End If
        Dim remoteid As String = gulfstreamcl.DeviceList.Item(id).EmberID
        Dim i As Integer
        For i = 0 To gulfstreamcl.DeviceList.Item(id).buttonList.Count - 1
            If gulfstreamcl.DeviceList.Item(id).buttonList.Item(i).tap.RemoteID = remoteid AndAlso i <> buttonid Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Returns a boxed Boolean. Arrays of different length are unequal. Elements are compared one
    ''' by one with late-bound &lt;&gt;, and the first mismatch returns False.
    ''' </summary>
    Public Function compareArrays(ByVal arr1 As Array, ByVal arr2 As Array)
        If arr1.Length = arr2.Length Then
            Dim i As Integer
            For i = 0 To arr1.Length - 1
                If arr1(i) <> arr2(i) Then
                    Return False
                End If
            Next
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Returns a 128-slot mask indexed by scene ID, starting all 1. A scene's slot is cleared when
    ''' it shares a device with the current scene, the current scene sets that device to a nonzero
    ''' level, and the other scene sets it to 0. Scene IDs must lie in 0..127 or the indexing
    ''' throws.
    ''' </summary>
    Public Function getActMask(ByVal currentscene As Integer) As Array
        Dim arrActList(127) As Integer
        Dim i, y, a As Integer
        For i = 0 To arrActList.Length - 1 : arrActList(i) = 1 : Next
        For i = 0 To gulfstreamcl.SceneList(currentscene).loads.Count - 1
            For y = 0 To gulfstreamcl.SceneList.Count - 1
                ' currentscene is compared with the list index y, while the mask is indexed by
                ' each scene's ID. The current scene's own slot is therefore forced back to 1 by
                ' position in the list, not by ID.
                If y <> currentscene Then
                    For a = 0 To gulfstreamcl.SceneList(y).loads.Count - 1
                        If gulfstreamcl.SceneList(currentscene).loads(i).DeviceID = gulfstreamcl.SceneList(y).loads(a).DeviceID Then
                            If gulfstreamcl.SceneList(currentscene).loads(i).Level <> 0 And gulfstreamcl.SceneList(y).loads(a).Level = 0 Then
                                arrActList(gulfstreamcl.SceneList(y).ID) = 0
                                ' Exit For leaves only the loop over scene y's loads. The scan
                                ' then continues with the next scene.
                                Exit For
                            End If
                        End If
                    Next
                Else
                    arrActList(gulfstreamcl.SceneList(y).ID) = 1
                End If

            Next
        Next
        Return arrActList
    End Function
    ''' <summary>
    ''' Same scan as getActMask, but any other scene sharing a device that the current scene sets to
    ''' a nonzero level is cleared, whatever level the other scene uses for it.
    ''' </summary>
    Public Function getDeActMask(ByVal currentscene As Integer) As Array
        Dim arrActList(127) As Integer
        Dim i, y, a As Integer
        For i = 0 To arrActList.Length - 1 : arrActList(i) = 1 : Next
        For i = 0 To gulfstreamcl.SceneList(currentscene).loads.Count - 1
            For y = 0 To gulfstreamcl.SceneList.Count - 1
                If y <> currentscene Then
                    For a = 0 To gulfstreamcl.SceneList(y).loads.Count - 1
                        If gulfstreamcl.SceneList(currentscene).loads(i).DeviceID = gulfstreamcl.SceneList(y).loads(a).DeviceID Then
                            If gulfstreamcl.SceneList(currentscene).loads(i).Level <> 0 Then
                                arrActList(gulfstreamcl.SceneList(y).ID) = 0
                                Exit For
                            End If
                        End If
                    Next
                Else
                    arrActList(gulfstreamcl.SceneList(y).ID) = 1
                End If

            Next
        Next
        Return arrActList
    End Function
    ''' <summary>
    ''' Left-pads with "0" up to DesiredLength, e.g. ("7", 3) gives "007". Strings already at or
    ''' past that length are returned unchanged.
    ''' </summary>
    Public Function AddZeroes(ByVal strIncoming As String, ByVal DesiredLength As Integer) As String
        While strIncoming.Length < DesiredLength
            strIncoming = "0" + strIncoming
        End While
        Return strIncoming
    End Function

    ''' <summary>
    ''' True as soon as any non-empty DeviceList entry has Type 42 or 43; False when none does or
    ''' the list is empty.
    ''' </summary>
    Public Function RemoraExists() As Boolean
        Dim i As Integer
        For i = 0 To gulfstreamcl.DeviceList.Count - 1
            If gulfstreamcl.DeviceList.Item(i) IsNot Nothing Then
                If gulfstreamcl.DeviceList.Item(i).Type = 42 Or gulfstreamcl.DeviceList.Item(i).Type = 43 Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Like RemoraExists, but the Type 42 or 43 device must also have SendThirdParty set.
    ''' </summary>
    Public Function ThirdPartyUpdateExists() As Boolean
        Dim i As Integer
        For i = 0 To gulfstreamcl.DeviceList.Count - 1
            If gulfstreamcl.DeviceList.Item(i) IsNot Nothing Then
                If gulfstreamcl.DeviceList.Item(i).Type = 42 Or gulfstreamcl.DeviceList.Item(i).Type = 43 Then
                    If gulfstreamcl.DeviceList.Item(i).SendThirdParty Then
                        Return True
                    End If
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns the index of the first Nothing slot in arr, or -1 when every slot is filled. When
    ''' that slot is index 0, a toolbar tool on the current form is made visible; the tool index is
    ''' 3 on deviceForm and 2 on the other two forms. After an exception the function returns 0, the
    ''' Integer default.
    ''' </summary>
    Public Function InsertError(ByVal arr() As errorObj) As Integer
        Try
            Dim i As Integer
            For i = 0 To arr.Length - 1
                If arr(i) Is Nothing Then
                    If i = 0 Then
                        If CurrentForm IsNot Nothing Then
                            If CurrentForm Is deviceForm Then
                                deviceForm.UltraToolbarsManager1.Toolbars(0).Tools(3).SharedProps.Visible = True
                            ElseIf CurrentForm Is tableTopForm Then
                                tableTopForm.UltraToolbarsManager1.Toolbars(0).Tools(2).SharedProps.Visible = True
                            ElseIf CurrentForm Is remoraForm Then
                                remoraForm.UltraToolbarsManager1.Toolbars(0).Tools(2).SharedProps.Visible = True
                            End If
                        End If
                    End If
                    Return i
                End If
            Next
            Return -1
        Catch e As Exception
            Dim s As String = e.ToString
        End Try

    End Function
    ''' <summary>
    ''' Tests bit number bit (0 = least significant) using the mask 2^bit. The result is -1 when the
    ''' bit is set and 0 otherwise, matching VB's numeric True and False. Example: data 6, bit 1
    ''' gives 6 And 2 = 2, so the result is -1.
    ''' </summary>
    Function ReadBit(ByVal data As Integer, ByVal bit As Byte) As Integer
        If (data And (2 ^ bit)) > 0 Then ' The bit is set!
            Return -1
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Peels off bits from 128 down to 1 as in ConvertToBinary and returns True the moment the bit
    ''' just found equals bitCheck. Example: for 5 with bitCheck 2, 5\4 &gt; 0, so the result is
    ''' True. For 5 with bitCheck 1, bit 1 is clear and bit 0 is set but not wanted, so execution
    ''' falls off the end and returns the Boolean default, False.
    ''' </summary>
    Public Function CheckBit(ByVal byteFlag As Integer, ByVal bitCheck As Integer) As Boolean
        Try
            If byteFlag \ 128 > 0 Then
                byteFlag -= 128
                If bitCheck = 7 Then
                    Return True
                End If
            End If
            If byteFlag \ 64 > 0 Then
                byteFlag -= 64
                If bitCheck = 6 Then
                    Return True
                End If
            End If
            If byteFlag \ 32 > 0 Then
                byteFlag -= 32
                If bitCheck = 5 Then
                    Return True
                End If
            End If
            If byteFlag \ 16 > 0 Then
                byteFlag -= 16
                If bitCheck = 4 Then
                    Return True
                End If
            End If
            If byteFlag \ 8 > 0 Then
                byteFlag -= 8
                If bitCheck = 3 Then
                    Return True
                End If
            End If
            If byteFlag \ 4 > 0 Then
                byteFlag -= 4
                If bitCheck = 2 Then
                    Return True
                End If
            End If
            If byteFlag \ 2 > 0 Then
                byteFlag -= 2
                If bitCheck = 1 Then
                    Return True
                End If
            End If
            If byteFlag \ 1 > 0 Then
                byteFlag -= 1
                If bitCheck = 0 Then
                    Return True
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            If DebugMode Then MsgBox("An error occurred while attempting checkBit: " + ex.Message, MsgBoxStyle.Critical)
        End Try
    End Function
    ''' <summary>
    ''' Returns a boxed Boolean. It is False, with a message, when any non-empty device other than
    ''' the one at list index CurrentDevice already uses devid. The device at CurrentDevice is
    ''' skipped, so it is never counted as a clash with itself.
    ''' </summary>
    Public Function deviceidisvalid(ByVal devid As Integer)
        Dim i As Integer
        For i = 0 To gulfstreamcl.DeviceList.Count - 1
            If gulfstreamcl.DeviceList.Item(i) IsNot Nothing Then
                If gulfstreamcl.DeviceList.Item(i).DeviceID = devid And i <> CurrentDevice Then
                    MsgBox("Device id already exists")
                    Return False
                End If
            End If
        Next
        Return True
    End Function

End Module
