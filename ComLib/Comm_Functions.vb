Option Strict Off
Option Explicit On

Imports JalreLix.Communications
Public Module Comm_Functions

    Private Const pi As Double = 3.14159265358979
    Private Const tpi As Double = 2.0 * pi
    Private Const degs As Double = 180.0 / pi
    Private Const rads As Double = pi / 180.0

    ''' <summary>
    ''' Reads the decimal digits of intHex; with exactly two digits the first is weighted 16, so 23
    ''' gives 2*16 + 3 = 35 and returns Chr(35). Any other length just sums the digits.
    ''' </summary>
    Public Function TimeHEXConv(ByVal intHex As Integer) As String
        'Converts from an integer in the form of 0001101 to 15(FF)
        Dim intConv As Integer
        Dim strHex, strConv As String
        ' A negative value fails on the '-' sign and returns Nothing.
        Try
            strConv = CStr(intHex)
            For i As Integer = strConv.Length - 1 To 0 Step -1
                If i = 0 And strConv.Length = 2 Then
                    intConv += CInt(strConv.Substring(i, 1)) * 16
                Else
                    intConv += CInt(strConv.Substring(i, 1))
                End If
            Next
            strHex = Chr(intConv)
            Return strHex
        Catch ex As Exception
            If DebugMode Then MsgBox("An error occurred while attempting timehexconv: " & ex.Message, MsgBoxStyle.Critical, "JetStream")
            Return Nothing
        End Try
    End Function

    Public Function SaveTextToFile(ByVal strData As String, ByVal FullPath As String, Optional ByVal ErrInfo As String = "") As Boolean
        'Purpose:   Save a string to a text file.
        Dim bAns As Boolean = False
        Dim objWriter As System.IO.StreamWriter
        Dim objStreamFile As System.IO.FileStream = Nothing
        Try
            ' Append creates the file if needed and adds strData as a new line after existing
            ' text; any failure returns False.
            objStreamFile = New System.IO.FileStream(FullPath, System.IO.FileMode.Append, System.IO.FileAccess.Write)
            objWriter = New System.IO.StreamWriter(objStreamFile)
            objWriter.WriteLine(strData)
            objWriter.Flush()
            objWriter.Close()
            objStreamFile.Close()
            bAns = True
        Catch Ex As Exception
            ErrInfo = Ex.Message
            'the information is lost if failed 
            Try
                If objStreamFile IsNot Nothing Then objStreamFile.Dispose()
            Catch
            End Try
        End Try
        Return bAns
    End Function

    Public Function boolCommand(ByVal strTest As String, ByVal strCommand As String) As Boolean
        'function checks for the appearance of the given command within the serial port command string, 
        'returns true if it appears, false otherwise
        'used to clear incoming commands that include that command
        Dim lngPos1, lngPos2, lngTmp As Integer
        Dim strx As String = ""
        Dim stry As String = ""
        Dim i As Integer
        Try
            For i = 0 To strTest.Length - 1
                strx = strx & "(" & Asc(strTest.Substring(i, 1)) & ")"
            Next
            For i = 0 To strCommand.Length - 1
                stry = stry & "(" & Asc(strCommand.Substring(i, 1)) & ")"
            Next
            'First make sure it even appears
            lngPos1 = InStr(strCommand, strTest, CompareMethod.Binary)

            If lngPos1 = 0 Then
                Return False 'Didn't even contain the command
            End If

            lngTmp = InStr(strTest, strCommand, CompareMethod.Binary)


            'Look in the serial port string for the "^" or <ACK> indicating
            'the end of the command; if neither is found the function returns False
            lngPos2 = InStr(lngPos1, strCommand, "^", CompareMethod.Binary)
            ' Chr(6) is searched only when no "^" follows; with neither, lngPos2 stays 0 and
            ' the check below returns False.
            If lngPos2 = 0 Then
                lngPos2 = InStr(lngPos1, strCommand, Chr(6), CompareMethod.Binary)
            End If

            ' The terminator is searched from the start of strTest on, so one that ends an earlier
            ' command is passed over; e.g. "^" at positions 2 and 7 with strTest at 5 finds 7.
            If lngPos2 < lngPos1 Then
                Return False 'no terminator at or after the test string
            End If

            Return True 'There was a valid command contained in the port
        Catch ex As Exception
            ' Errors, such as a Nothing argument, fall through to the default False.
            If DebugMode Then MsgBox("An error occurred in boolcommand: " & ex.Message, MsgBoxStyle.Critical, "JetStream")
        End Try
    End Function

    Public Function ConvString(ByVal strTest As String) As String
        'Purpose: To give us a string equivolent of the ASC values or our serial 
        'port string
        Dim strNew As String = ""
        Try
            ' Wraps each character code in parentheses, e.g. "A^" gives "(65)(94)"; a Nothing
            ' input yields an empty string.
            For i As Integer = 0 To strTest.Length - 1
                strNew = strNew & "(" & Asc(strTest.Substring(i, 1)) & ")"
            Next
        Catch
            'Do Nothing
        End Try
        Return strNew

    End Function

    Public Function AddZeroes(ByVal strIncoming As String, ByVal DesiredLength As Integer) As String
        'Adds extra zeroes in if necessary
        Try
            ' Left-pads to DesiredLength, e.g. "7" to 3 gives "007"; longer input is unchanged and
            ' Nothing returns "0".
            While strIncoming.Length < DesiredLength
                strIncoming = "0" & strIncoming
            End While
            Return strIncoming
        Catch ex As Exception
            Return "0"
        End Try
    End Function

    Public Function BCDConv(ByVal BCD As Integer) As Integer
        'converts from Byte Coded Decimal to binary
        Dim intConv As Integer
        Dim modConv As Integer
        modConv = BCD \ 16
        ' Each high nibble counts 16 where decimal wants 10, so 6 per tens digit is removed; e.g.
        ' &H59 (89) gives 89 - 5*6 = 59. Valid for one byte whose nibbles are each 0-9.
        intConv = BCD - (modConv * 6)
        Return intConv
    End Function

    Public Function ConvertToBinary(ByVal byteFlag As Integer) As String
        'converts from a decimal num to a string in binary form...
        'ugly but works
        Try
            Dim string1 As String
            ' Peels bits from 128 down, most significant first, always giving 8 characters; e.g. 5
            ' gives "00000101". Only 0 to 255 map to their own bits.
            If byteFlag \ 128 > 0 Then
                byteFlag = byteFlag - 128
                string1 = "1"
            Else
                string1 = "0"
            End If
            If byteFlag \ 64 > 0 Then
                byteFlag = byteFlag - 64
                string1 += "1"
            Else
                string1 += "0"
            End If
            If byteFlag \ 32 > 0 Then
                byteFlag = byteFlag - 32
                string1 += "1"
            Else
                string1 += "0"
            End If
            If byteFlag \ 16 > 0 Then
                byteFlag = byteFlag - 16
                string1 += "1"
            Else
                string1 += "0"
            End If
            If byteFlag \ 8 > 0 Then
                byteFlag = byteFlag - 8
                string1 += "1"
            Else
                string1 += "0"
            End If
            If byteFlag \ 4 > 0 Then
                byteFlag = byteFlag - 4
                string1 += "1"
            Else
                string1 += "0"
            End If
            If byteFlag \ 2 > 0 Then
                byteFlag = byteFlag - 2
                string1 += "1"
            Else
                string1 += "0"
            End If
            If byteFlag \ 1 > 0 Then
                byteFlag = byteFlag - 1
                string1 += "1"
            Else
                string1 += "0"
            End If

            Return string1
        Catch ex As Exception
            If DebugMode Then
            End If
            Return CStr(0)
        End Try
    End Function

    Public Function ViewString(ByVal StrRaw As String) As String
        'converts a string to a string of integers that represent its acsii values
        Dim strTmp As String = ""
        ' Unlike ConvString, a Nothing input throws here.
        For i As Integer = 0 To StrRaw.Length - 1
            strTmp += "(" & Asc(StrRaw.Substring(i, 1)) & ")"
        Next
        Return strTmp
    End Function

    Public Function ConvToByte(ByVal StrRaw As String) As Array
        '---------------------------------------------------
        'converts a string to an array of microcode bytes
        '---------------------------------------------------
        Dim arrTmp(StrRaw.Length - 1) As Byte
        For i As Integer = 0 To StrRaw.Length - 1
            ' CByte throws for any code outside 0 to 255; an empty string gives an empty array.
            arrTmp(i) = CByte(Asc(StrRaw.Substring(i, 1)))
        Next
        Return arrTmp
    End Function

    Public Function AddTrailingSpaces(ByVal strIncoming As String, ByVal DesiredLength As Integer) As String
        'Adds extra spaces at the end
        If strIncoming = Nothing Then
            strIncoming = Space(DesiredLength)
            Return strIncoming
        End If

        While (strIncoming.Length < DesiredLength)
            strIncoming = strIncoming & " "
        End While

        Return strIncoming

    End Function

    Public Function CheckBit(ByVal byteFlag As Integer, ByVal bitCheck As Integer) As Boolean
        'returns true or false if the bit of WHATEVER BIT is checked
        Try
            ' Bits are numbered 0 (value 1) to 7 (value 128); e.g. CheckBit(5, 2) is True and
            ' CheckBit(5, 1) False. A bitCheck outside 0-7 returns False.
            If byteFlag \ 128 > 0 Then
                byteFlag = byteFlag - 128
                If bitCheck = 7 Then Return True
            End If
            If byteFlag \ 64 > 0 Then
                byteFlag = byteFlag - 64
                If bitCheck = 6 Then Return True
            End If
            If byteFlag \ 32 > 0 Then
                byteFlag = byteFlag - 32
                If bitCheck = 5 Then Return True
            End If
            If byteFlag \ 16 > 0 Then
                byteFlag = byteFlag - 16
                If bitCheck = 4 Then Return True
            End If
            If byteFlag \ 8 > 0 Then
                byteFlag = byteFlag - 8
                If bitCheck = 3 Then Return True
            End If
            If byteFlag \ 4 > 0 Then
                byteFlag = byteFlag - 4
                If bitCheck = 2 Then Return True
            End If
            If byteFlag \ 2 > 0 Then
                byteFlag = byteFlag - 2
                If bitCheck = 1 Then Return True
            End If
            If byteFlag \ 1 > 0 Then
                byteFlag = byteFlag - 1
                If bitCheck = 0 Then Return True
            End If
            Return False
        Catch ex As Exception
            If DebugMode Then
            End If

        End Try
    End Function

    Public Function arrCount(ByVal arr As Object()) As Integer
        'arrays with no values return 0 for the GetArrCount, this will only find the first 0
        Dim iCount As Integer = 0
        ' Counts every non-Nothing slot, including any after a gap; a Nothing array throws since
        ' nothing here catches it.
        For i As Integer = 0 To arr.Length - 1
            If Not arr(i) Is Nothing Then iCount += 1
        Next
        Return iCount
    End Function

    Public Function GetAvailableID(ByVal arr As Object()) As Integer
        'arrays with no values return 0 for the GetArrCount, this will only find the first 0
        Dim iCount As Integer = 0
        For i As Integer = 0 To arr.Length - 1
            ' Returns the index of the first Nothing slot, or -1 when every slot is filled or the
            ' array is empty.
            If arr(i) Is Nothing Then Return i
        Next
        Return -1
    End Function

    Public Function GetAvailableEvent() As Integer
    End Function

    'Sunrise Sunset Algorithm
    Public Function CalcSunRise(ByVal tzone As String, ByVal LatDegrees As Integer, _
    ByVal LatMinutes As Integer, ByVal LonDegrees As Integer, ByVal LonMinutes As Integer, _
    ByVal westbool As Boolean, ByVal southbool As Boolean) As Array
        Dim suntime, sunset, glat, minutes, seconds, today, glong, sunriseHour, sunriseMin, sunsetHour, sunsetMin As Double
        Dim i2, zone, daynum As Integer
        Dim strDay, year As String
        Dim j, k As Integer
        Try
            daynum = 0
            ' tzone is a numeric index string mapped to a whole-hour UTC offset; a non-numeric
            ' value throws here before the coordinates are checked.
            zone = ReturnTimeZone(CInt(tzone))
            ' A -1 in any coordinate part marks it unset, and no table is built.
            If LatDegrees = -1 Or LatMinutes = -1 Or LonDegrees = -1 Or LonMinutes = -1 Then
                Return Nothing
            End If

            ' West longitudes and south latitudes become negative decimal degrees; e.g. 87 degrees
            ' 30 minutes west gives -87.5.
            If westbool = True Then
                glong = (LonDegrees + (LonMinutes / 60)) * -1
            Else
                glong = LonDegrees + (LonMinutes / 60)
            End If

            If southbool = True Then
                glat = (LatDegrees + (LatMinutes / 60)) * -1
            Else
                glat = LatDegrees + (LatMinutes / 60)
            End If

            ' Only latitudes strictly between -66 and 66 are computed; otherwise the table keeps
            ' whatever it held before.
            If glat < 66 And glat > -66 Then
                year = System.DateTime.Now.Year.ToString
                For i As Integer = 1 To 12
                    ' With i2 = 1 only the first day of each month is computed for its row.
                    i2 = 1
                    For j = 1 To i2
                        daynum += 1
                        If daynum > 70 Then daynum = daynum
                        strDay = Str(day2000(CInt(Val(year)), i, j, 0, 0, 0, 1))

                        suntime = Sunrise(Val(strDay), Val(glat), Val(glong), 1, Val(-0.8333))
                        today = zone
                        ' Dividing by 15 turns degrees into hours, and zone shifts UT to local
                        ' standard time; no daylight-saving offset is applied.
                        suntime = suntime / 15 + zone
                        minutes = Fix(suntime)
                        seconds = suntime - minutes
                        sunriseMin = Fix(seconds * 60)
                        ' minutes holds the whole hour here, so the cell is minutes past midnight;
                        ' e.g. 6.5 hours gives 6*60 + 30 = 390.
                        If minutes > 23 Then
                            minutes = minutes - 24
                        End If
                        arrSunriseTable(i, 1) = minutes * 60 + sunriseMin

                        'Calculate sunset time
                        sunset = Sunrise(Val(strDay), Val(glat), Val(glong), 2, Val(-0.8333))
                        sunset = sunset / 15 + zone
                        sunsetHour = Fix(sunset)
                        sunsetMin = sunset - sunsetHour
                        sunsetMin = Fix(sunsetMin * 60)
                        ' A negative sunset wraps forward one day; e.g. -2.5 hours gives -2*60 -
                        ' 30 = -150, plus 1440 is 1290, stored as 21*60 + 30 = 1290. sunriseHour
                        ' is only scratch here.
                        If sunsetHour + sunsetMin < 0 Then
                            sunriseHour = sunsetHour * 60 + sunsetMin
                            sunsetMin = sunriseHour + 60 * 24
                            sunsetHour = sunsetMin \ 60
                            sunsetMin = sunsetMin Mod 60
                        End If

                        arrSunriseTable(i, 2) = sunsetHour * 60 + sunsetMin
                        serport.BoolAstroCalc = True
                    Next
                Next
            End If
            ' This returns the shared module array itself, so each call overwrites the table that
            ' every caller holds.
            Return arrSunriseTable
        Catch ex As Exception
            ' Both paths end returning Nothing, since no value is assigned after the Catch.
            If DebugMode Then
                MsgBox("An error occurred while attempting calcsunrise: " & ex.Message, MsgBoxStyle.Critical, "JetStream")
                Return Nothing
            End If

        End Try
    End Function

    ''' <summary>
    ''' Counts days so that year 2000, month 1, day 1 at hour 12 gives 0; greg 1 uses Gregorian leap
    ''' rules and 0 Julian. E.g. hour 0 of that day gives -913.5 + 484 + 428 + 1 = -0.5.
    ''' </summary>
    Private Function day2000(ByVal year As Integer, ByVal month As Integer, ByVal day As Integer, _
            ByVal hour As Integer, ByVal min As Integer, ByVal sec As Double, _
            ByVal greg As Integer) As Double
        Try
            Dim day100, yearleapdays As Integer
            Dim year100 As Double

            Dim result As Double = 10000.0 * year + 100.0 * month + day
            ' January and February count as months 13 and 14 of the previous year, so the leap day
            ' falls at the end of the counted year before the 30.6001 month term.
            If month <= 2 Then
                month = month + 12
                year = year - 1
            End If

            If greg = 0 Then
                yearleapdays = -2 + Fix((year + 4716) / 4) - 1179
            Else
                yearleapdays = Fix(year / 400) - Fix(year / 100) + Fix(year / 4)
            End If

            year100 = 365.0 * year - 730548.5

            day2000 = year100 + yearleapdays + Fix(30.6001 * (month + 1)) + day + (hour + min / 60 + sec / 3600) / 24
        Catch ex As Exception
            If DebugMode Then
                MsgBox("An error occurred while attempting day2000: " & ex.Message, MsgBoxStyle.Critical, "JetStream")
            End If

        End Try
    End Function

    Private Function Sunrise(ByVal day As Double, ByVal glat As Double, ByVal glong As Double, _
    ByVal index As Integer, ByVal altitude As Double) As Double

        Try
            Dim trusun, suntest, glongsun, timedif, rm As Double
            Dim guesstime, afunc, plandec, truanom, adif As Double
            Dim tt, j, trualt, timetmp, plong As Double
            Dim manom, t, ecc, oblqec, alpha, ha As Double
            Dim surise_flag_xtra, surise_flag As Double
            Dim old_suntest, ad, s, snx As Double
            Dim tt2, daytmp As Double
            Dim fixangle, cosx, sinx As Double
            Dim snt, oldeq, nseconds As Double
            Dim lastmin, delt, tHours, realmin, delmin, oldmin As Double
            Dim runstepmin As Double
            Dim x As Date
            Dim nt, cosdsun, hilfe, temp, nhours, nminutes As Double
            Dim h As Integer
            Dim realhour, nreal, xtra, rt, st, rr, date1 As Double

            trusun = 180.0
            suntest = 0.0

            ' The altitude argument is overwritten here, so every call uses -0.833 degrees
            ' whatever the caller passes.
            altitude = -0.833
            rm = Math.Sin(altitude * rads)
            sinx = DegSin(glat)
            cosx = DegCos(glat)

            ' An index of 1 selects sunrise; any other value selects sunset.
            If index = 1 Then
                snx = 1.0
            Else
                snx = -1.0
            End If

            h = 0
            x = Now
            ' Iterates until two successive estimates differ by at most 0.1 degree, capped at 50
            ' passes; trusun starts at 180 and suntest at 0 so at least one pass always runs.
            While (Math.Abs(trusun - suntest) > 0.1) And (h < 50)
                h += 1
                trusun = suntest
                ' oldeq turns the current estimate from degrees into a fraction of a day, and t is
                ' that moment in Julian centuries of 36525 days.
                oldeq = day + trusun / 360.0
                t = oldeq / 36525.0
                'calculate the position of the mean sun (glongsun)
                'calculate mean anomaly of sun (manom)
                'calculate position of true sun (plong)
                'calculate obliquity of ecliptic (oblqec)
                'calculate declination of sun (alpha)
                'calculate hourangle of sun (ha)

                glongsun = range360(280.46 + 36000.77 * t)
                manom = 357.528 + 35999.05 * t
                plong = glongsun + 1.915 * DegSin(manom) + 0.02 * DegSin(2.0 * manom)
                plandec = -1.915 * DegSin(manom) - 0.02 * DegSin(2.0 * manom) + 2.466 * DegSin(2.0 * plong) - 0.053 * DegSin(4 * plong)
                oblqec = 23.4393 - (0.13 * t)
                ha = trusun - 180 + plandec
                alpha = DegArcsin(DegSin(oblqec) * DegSin(plong))

                'calculate sunrisehour (always UT)
                afunc = (rm - (sinx * DegSin(alpha))) / (cosx * DegCos(alpha))
                guesstime = DegArccos(afunc)
                ' An afunc outside -1 to 1 means the sun never reaches the altitude that day;
                ' DegArccos would give NaN there, so guesstime is forced to 0 or 180.
                If afunc > 1 Then
                    guesstime = 0
                End If
                If (afunc < -1) Then
                    guesstime = 180
                End If
                ' snx adds the hour angle for sunrise and subtracts it for sunset; glong is
                ' east-positive as built in CalcSunRise.
                suntest = range360(trusun - (ha + glong + snx * guesstime))
            End While

            ' The result is a UT time of day in degrees from 0 to 360, at 15 degrees per hour;
            ' e.g. 97.5 means 6:30 UT. An exception returns 0.
            sunrise = suntest
            Return sunrise

        Catch ex As Exception
            If DebugMode Then
                MsgBox("An error occurred while attempting sunrise: " & ex.Message, MsgBoxStyle.Critical, "JetStream")
            End If

        End Try

    End Function

    ''' <summary>
    ''' Maps a zone list index to a whole-hour offset from UTC; several indexes share one offset and
    ''' no half-hour offsets exist. Any index not listed, including negatives and values above 73,
    ''' returns 13.
    ''' </summary>
    Private Function ReturnTimeZone(ByVal timezone As Int32) As Integer
        Try
            If timezone = 0 Then '*** MARSHALL ISLANDS (GMT +12:00)
                Return -12
            ElseIf timezone = 1 Then '*** SAMOA, MIDWAY (GMT -11:00)
                Return -11
            ElseIf timezone = 2 Then '*** HAWAII (GMT -10:00)
                Return -10
            ElseIf timezone = 3 Then '*** ALASKA (GMT -09:00)
                Return -9
            ElseIf timezone = 4 Then '*** PACIFIC (GMT -08:00)
                Return -8
            ElseIf (timezone > 4) And (timezone < 8) Then '*** MOUNTAIN (5,6,7) (GMT -07:00)
                Return -7
            ElseIf (timezone > 7) And (timezone < 12) Then '*** CENTRAL (GMT -06:00)  (8,9,10,11) 
                Return -6
            ElseIf (timezone > 11) And (timezone < 15) Then ' '*** EASTERN (GMT -05:00) (12,13,14) 
                Return -5
            ElseIf (timezone > 14) And (timezone < 18) Then ' '*** TRANS-AMAZON, LA PAZ (GMT -04:00) (15,16,17)
                Return -4
            ElseIf (timezone > 17) And (timezone < 22) Then ' '*** LABRADOR (GMT -03:00) (18,19,20,21)
                Return -3
            ElseIf timezone = 22 Then  ' '*** MID ATLANTIC (GMT -02:00)
                Return -2
            ElseIf (timezone = 23) Or (timezone = 24) Then ' '*** CAPE VERDE, AZORES (GMT -01:00)
                Return -1
            ElseIf (timezone = 25) Or (timezone = 26) Then ' '*** WESTERN EUROPE (GMT +00:00)
                Return 0
            ElseIf (timezone > 26) And (timezone < 32) Then ' '*** CENTRAL EUROPE (GMT +01:00)
                Return 1
            ElseIf (timezone > 31) And (timezone < 38) Then ' '*** ATHENS, ANKARA (GMT +02:00)
                Return 2
            ElseIf (timezone > 37) And (timezone < 43) Then ' '*** MOSCOW, JAPAN (GMT +03:00)
                Return 3
            ElseIf (timezone > 42) And (timezone < 46) Then ' '*** GULF, SEYCHELLES (GMT +04:00)
                Return 4
            ElseIf (timezone > 45) And (timezone < 50) Then ' '*** PAKISTAN (GMT +05:00)
                Return 5
            ElseIf (timezone > 49) And (timezone < 54) Then ' '*** INDIA, INDIAN OCEAN (GMT +06:00)
                Return 6
            ElseIf (timezone > 53) And (timezone < 56) Then ' '*** KUNMING (GMT +07:00)
                Return 7
            ElseIf (timezone > 55) And (timezone < 61) Then ' '*** BEIJING, SINGAPORE (GMT +08:00)
                Return 8
            ElseIf (timezone > 60) And (timezone < 66) Then ' '*** WESTERN AUSTRALIA (GMT +09:00)
                Return 9
            ElseIf (timezone > 65) And (timezone < 71) Then ' '*** MELBOURNE, VLADIVOSTOK (GMT +10:00)
                Return 10
            ElseIf (timezone = 71) Then ' '*** CENTRAL PACIFIC (GMT +11:00)
                Return 11
            ElseIf (timezone = 72) Or (timezone = 73) Then ' '*** SOLOMON ISLANDS (GMT +12:00)
                Return 12
            Else ' '*** FIJI (GMT +13)
                Return 13
            End If
        Catch ex As Exception
            If DebugMode Then
                MsgBox("An error occurred while attempting timezone: " & ex.Message, MsgBoxStyle.Critical, "JetStream")
            End If

        End Try

    End Function

    '------------------------------------------------------------------------------
    ' BEGIN DEGREES FUNCTIONS
    '------------------------------------------------------------------------------
    Private Function DegSin(ByVal X As Double) As Double
        ' trigonometry in degrees instead of radians
        DegSin = Math.Sin(rads * X)
    End Function

    Private Function DegCos(ByVal X As Double) As Double
        ' trigonometry in degrees instead of radians
        DegCos = Math.Cos(rads * X)
    End Function

    Private Function DegTan(ByVal X As Double) As Double
        ' trigonometry in degrees instead of radians
        DegTan = Math.Tan(rads * X)
    End Function

    ''' <summary>
    ''' At X = 1 or -1 the division gives an infinity whose arctangent is still 90 or -90; beyond
    ''' that range the result is NaN.
    ''' </summary>
    Private Function DegArcsin(ByVal X As Double) As Double
        ' trigonometry in degrees instead of radians
        DegArcsin = degs * Math.Atan(X / Math.Pow((-X * X + 1), 0.5))
    End Function

    ''' <summary>
    ''' 2 * Atan(1) is pi/2, giving results from 0 to 180; beyond -1 to 1 the result is NaN.
    ''' </summary>
    Private Function DegArccos(ByVal X As Double) As Double
        ' trigonometry in degrees instead of radians
        DegArccos = degs * (Math.Atan(-X / Math.Pow((-X * X + 1), 0.5)) + 2 * Math.Atan(1))
    End Function

    Private Function DegArctan(ByVal X As Double) As Double
        ' trigonometry in degrees instead of radians
        DegArctan = degs * Math.Atan(X)
    End Function


    Private Function DegAtan2(ByVal y As Double, ByVal X As Double) As Double
        DegAtan2 = degs * (Math.Atan(X) + 2 * Math.Atan(1))
        ' trigonometry in degrees instead of radians.
        ' Does not exist and does not really need to be written.
        ' This (Tan(y/x)) is only valid in the first quadrant !
        If DegAtan2 < 0 Then DegAtan2 = DegAtan2 + 360
    End Function

    Private Function range2pi(ByVal X)
        ' Changes the argument to range from 0 to 2 pi (360 deg.)
        range2pi = X - (pi * 2) * Int(X / (pi * 2))
    End Function

    ''' <summary>
    ''' Int floors, so negative inputs wrap upward; e.g. -30 gives -30 - 360*(-1) = 330. Untyped
    ''' parameters make this late-bound under Option Strict Off.
    ''' </summary>
    Private Function range360(ByVal X)
        ' Changes the argument to range from 0 to 360
        range360 = X - (360) * Int(X / (360))
    End Function

    ''' <summary>
    ''' E.g. 40, 30, 0 gives 40.5.
    ''' </summary>
    Private Function degdecimal(ByVal d, ByVal m, ByVal s)
        ' Converts degrees (d), minutes (m), seconds (s) to
        ' decimal (x) degrees
        degdecimal = (d + (m / 60) + (s / 3600))
    End Function

    
    '-----------------------------------------
    ' END DEGREES FUNCTIONS
    '-----------------------------------------


    Public Function CalcNumSceneDevices(ByVal deviceID As Integer, ByVal max As Integer) As Boolean
        Dim counter As Integer
        Try
        Catch ex As Exception

        End Try

    End Function


End Module
