' Holds the parser's helper routines: modal dialogs for its worker threads, a bit test,
' character-code conversion, frame matching, control-character cleansing, writing to a file and
' sending mail. Each dialog routine builds a form, fills it from module state set before its
' thread starts (strShortID, msgboxtext, remoteDevice, sensorDevice), shows it through
' ShowDialogOf and then aborts a thread. In debug mode, readbyte and boolCommand report errors by
' first aborting displayMsgThread and then setting the shared msgboxtext before starting a new
' thread from oThread2. boolCommand leaves its results in the module fields intStart, intEnd,
' commandstr and testcommandstr for the caller to read.
Imports System.Threading
Imports System.Text.RegularExpressions
Imports System.IO
Imports JetStream_Lib
Imports Com_Lib

Partial Friend Module Parser

    ''' <summary>
    ''' Shows a dialog of the parser's own threads. Under Mono, whose X11 driver serves every thread
    ''' from one connection, it is shown on the main window's thread while this thread waits for it
    ''' to close; when this thread is aborted first, its dialog closes with it.
    ''' </summary>
    Private Sub ShowDialogOf(ByVal form As Form)
        ' Off Mono the dialog runs modally on the calling thread itself.
        If Not Comm.OnMono Then
            form.ShowDialog()
            Exit Sub
        End If
        Try
            ' Invoke blocks until ShowDialog returns on the main form's thread, so the caller's
            ' next step runs only after the dialog has closed.
            GlobalData.mainForm.Invoke(New MethodInvoker(AddressOf form.ShowDialog))
        Catch ex As ThreadAbortException
            ' BeginInvoke queues the close without waiting on the main thread, and the abort is
            ' raised again when this Catch block ends.
            GlobalData.mainForm.BeginInvoke(New MethodInvoker(AddressOf form.Close))
        End Try
    End Sub

#Region "DeviceNaming"
    Private Sub namedevice()
        ' The form is kept in GlobalData so other code can reach it while it is open.
        GlobalData.DeviceNameForm = New DeviceNameFrm
        GlobalData.DeviceNameForm.makoid = strShortID
        ShowDialogOf(GlobalData.DeviceNameForm)
        ' This is reached only after the dialog closes, because ShowDialogOf blocks until then.
        nameDeviceThread.Abort()
    End Sub
#End Region
#Region " Messaging"
    Private Sub openMsgBox()
        ' buttoncapture works as a one-shot flag and is cleared at once, so the next message goes
        ' to the ordinary dialog.
        If GlobalData.buttoncapture Then
            GlobalData.buttoncapture = False
            Dim form As New ButtonCaptureFrm()
            ' msgboxtext is read as three device-id digits, one button digit, then the label. For
            ' example, "0123Pressed" gives devid 12, buttonid 3 and label "Pressed". Non-digit
            ' characters make CInt throw here.
            form.devid = CInt(msgboxtext.Substring(0, 3))
            form.buttonid = CInt(msgboxtext.Substring(3, 1))
            form.Label1.Text = msgboxtext.Substring(4, msgboxtext.Length - 4)
            ShowDialogOf(form)
            displayMsgThread.Abort()
            criticalbox = False
        Else
            ' A new dialog is created and shown only when the My.Forms default instance is
            ' Nothing. Otherwise only the label of GlobalData.dialogform is replaced.
            If My.Forms.m_DialogFrm Is Nothing Then
                GlobalData.dialogform = New DialogFrm
                ' The leading newline moves the message down one line in the label.
                GlobalData.dialogform.Label1.Text = ControlChars.NewLine + msgboxtext
                ShowDialogOf(GlobalData.dialogform)
            Else
                GlobalData.dialogform.Label1.Text = ControlChars.NewLine + msgboxtext
            End If
            displayMsgThread.Abort()
            criticalbox = False
        End If
    End Sub
#End Region
#Region " Remote Thread "
    Private Sub RemoteThread()
        ' remoteDevice must be set before this thread starts.
        GlobalData.remoteform = New remoteFrm
        GlobalData.remoteform.dev = remoteDevice
        ShowDialogOf(GlobalData.remoteform)
        nameRemoteThread.Abort()
    End Sub
#End Region
#Region " Sensor Thread "
    Private Sub SensorThread()
        ' sensorDevice must be set before this thread starts.
        GlobalData.sensorform = New SensorFrm
        GlobalData.sensorform.dev = sensorDevice
        ShowDialogOf(GlobalData.sensorform)
        nameSensorThread.Abort()
    End Sub
#End Region
#Region " checks a byte structure for bits"
    ''' <summary>
    ''' Tests bit bitcheck (0 to 7) of byteflag by taking off powers of two from the top. For
    ''' example, with byteflag 165 and bitcheck 5: 165\128 is 1, leaving 37 and moving on; 37\64 is
    ''' 0; 37\32 is 1 and the bit is 5, so the result is True.
    ''' </summary>
    Function readbyte(ByVal byteflag As Integer, ByVal bitcheck As Integer) As Boolean
        Try
            If byteflag \ &H80 > 0 Then
                byteflag -= &H80
                If Not bitcheck = 7 Then GoTo go1 Else Return True
            ElseIf bitcheck = 7 Then
                Return False
            End If
go1:
            If byteflag \ &H40 > 0 Then
                byteflag -= &H40
                If Not bitcheck = 6 Then GoTo go2 Else Return True
            ElseIf bitcheck = 6 Then
                Return False
            End If
go2:
            If byteflag \ &H20 > 0 Then
                byteflag -= &H20
                If Not bitcheck = 5 Then GoTo go3 Else Return True
            ElseIf bitcheck = 5 Then
                Return False
            End If
go3:
            If byteflag \ &H10 > 0 Then
                byteflag -= &H10
                If Not bitcheck = 4 Then GoTo go4 Else Return True
            ElseIf bitcheck = 4 Then
                Return False
            End If
go4:
            If byteflag \ &H8 > 0 Then
                byteflag -= &H8
                If Not bitcheck = 3 Then GoTo go5 Else Return True
            ElseIf bitcheck = 3 Then
                Return False
            End If
go5:
            If byteflag \ &H4 > 0 Then
                byteflag -= &H4
                If Not bitcheck = 2 Then GoTo go6 Else Return True
            ElseIf bitcheck = 2 Then
                Return False
            End If
go6:
            If byteflag \ &H2 > 0 Then
                byteflag -= &H2
                If Not bitcheck = 1 Then GoTo go7 Else Return True
            ElseIf bitcheck = 1 Then
                Return False
            End If

go7:
            ' When bit 0 is clear the result is False whatever bitcheck is. Reaching end1, or an
            ' exception, returns the default False.
            If byteflag \ &H1 > 0 Then
                byteflag -= &H1
                If Not bitcheck = 0 Then GoTo end1 Else Return True
            Else : Return False
            End If
end1:

        Catch ex As Exception
            If GlobalData.DebugMode Then
                Try
                    ' The old message thread is aborted before msgboxtext is replaced. Any
                    ' exception from the abort, such as a NullReferenceException when no thread
                    ' exists yet, is swallowed.
                    displayMsgThread.Abort()
                Catch ex2 As Exception
                End Try
                msgboxtext = "An error occurred while attempting checkBit: " & ex.Message
                displayMsgThread = New Thread(oThread2)
                displayMsgThread.Start()
            End If
        End Try
    End Function
#End Region
#Region "Conversions (byte, base64)"
    ''' <summary>
    ''' Writes each character's Asc code in parentheses, so "AB" gives "(65)(66)" and an empty
    ''' string gives "".
    ''' </summary>
    Public Function ConvToByte(ByVal StrRaw As String) As String
        Dim i As Integer, strOut As String
        strOut = ""
        For i = 0 To StrRaw.Length - 1
            strOut = strOut + "(" + Asc(StrRaw.Substring(i, 1)).ToString + ")"
        Next
        Return strOut
    End Function
    ''' <summary>
    ''' Stores the same codes in a Byte array returned as Array. An empty string gives an empty
    ''' array, and an Asc code above 255 makes the Byte assignment throw.
    ''' </summary>
    Public Function ConvToByte2(ByVal StrRaw As String) As Array
        Dim i As Integer, arr As Array, barr(StrRaw.Length - 1) As Byte
        For i = 0 To StrRaw.Length - 1
            barr(i) = Asc(StrRaw.Substring(i, 1))
        Next
        arr = barr
        Return arr
    End Function

#End Region

#Region " compare string to data frame "

    ''' <summary>
    ''' Returns True when strTest occurs in strCommand and sets the module fields from the first
    ''' match. For example, with strCommand "xxOK12" &amp; vbCrLf and strTest "OK": intStart is 2,
    ''' commandstr is "12" &amp; vbCrLf, testcommandstr is "OK12" &amp; vbCrLf, and intEnd is 3 + 2
    ''' + 1 = 6. An empty strTest counts as found at the start, and an exception returns False.
    ''' </summary>
    Public Function boolCommand(ByVal strTest As String, ByVal strCommand As String) As Boolean
        Dim commandParts() As String
        Dim intPosition As Integer
        Try
            Dim strCrLf As String
            strCrLf = ControlChars.NewLine
            commandParts = strCommand.Split("^"c)
            intPosition = InStr(strCommand, strTest)
            If intPosition = 0 Then Return False
            intStart = InStr(strCommand, strTest)
            intStart -= 1
            commandstr = strCommand.Substring(intStart + strTest.Length, strCommand.Length - (intStart + strTest.Length))
            testcommandstr = strCommand.Substring(intStart, strCommand.Length - (intStart))
            intEnd = InStr(commandstr, strCrLf)
            If intEnd = 0 Then
            End If

            ' intEnd is the 1-based position of the first CrLf after the match, plus strTest's
            ' length, plus one. With no CrLf it still starts from 0.
            intEnd += strTest.Length
            intEnd += (strCrLf.Length - 1)
            Return True
        Catch ex As Exception
            If GlobalData.DebugMode Then
                Try
                    displayMsgThread.Abort()
                Catch ex2 As Exception
                End Try
                msgboxtext = "An error occurred in boolcommand: " & ex.Message
                displayMsgThread = New Thread(oThread2)
                displayMsgThread.Start()
            End If
        End Try
    End Function
#End Region
#Region "remove unwanted characters from a string"
    ' Removes unwanted characters from a given string.
    ' Control characters (or cr/lf pairs) are replaced by "$".
    Private Function CleanseData(ByVal textToCleanse As String, Optional ByRef changeCount As Integer = 0, Optional ByVal crlf As Boolean = False) As String
        Dim lookfor As String = String.Empty
        ' In crlf mode only CR LF pairs match. Otherwise a character class of codes 0 to 31
        ' matches each control character on its own.
        If crlf Then
            lookfor = ControlChars.NewLine
        Else
            For idx As Integer = 0 To 31
                lookfor += ChrW(idx)
            Next
            lookfor = "[" & lookfor & "]"
        End If

        ' For example, "a" & vbCrLf & "b" becomes "a$$b" with changeCount 2, or "a$b" with
        ' changeCount 1 in crlf mode. changeCount is left untouched when nothing matches. A lone
        ' "$" is taken literally in the replacement.
        If Regex.IsMatch(textToCleanse, lookfor) Then
            changeCount = Regex.Matches(textToCleanse, lookfor).Count
            textToCleanse = Regex.Replace(textToCleanse, lookfor, "$")

        End If
        Return textToCleanse
    End Function

    ''' <summary>
    ''' Appends strData plus a newline, or with append False truncates the file first. Returns True
    ''' only after the write and both closes succeed, and any failure returns False without a
    ''' message.
    ''' </summary>
    Public Function SaveTextToFile(ByVal strData As String, _
                     ByVal FullPath As String, Optional ByVal append As Boolean = True) As Boolean
        Dim bAns As Boolean = False
        Dim objWriter As System.IO.StreamWriter
        Dim objFStream As FileStream = Nothing

        Try
            If append Then
                objFStream = New FileStream(FullPath, FileMode.Append, FileAccess.Write)
            Else
                objFStream = New FileStream(FullPath, FileMode.Create, FileAccess.Write)
            End If
            objWriter = New System.IO.StreamWriter(objFStream)
            objWriter.WriteLine(strData)
            objWriter.Flush()
            objWriter.Close()
            objFStream.Close()
            bAns = True
        Catch Ex As Exception
            Try
                If objFStream IsNot Nothing Then objFStream.Dispose()
            Catch
            End Try
        End Try

        Return bAns

    End Function

    Public Sub SendMail(ByVal strFrom As String, ByVal strTo As String, ByVal strSubject As String, ByVal strBody As String, ByVal strAttachments As String)
        Dim oFrom As System.Net.Mail.MailAddress
        Dim oMsg As System.Net.Mail.MailMessage = Nothing
        Dim oSmtp As System.Net.Mail.SmtpClient = Nothing

        Try
            oMsg = New System.Net.Mail.MailMessage
            oFrom = New System.Net.Mail.MailAddress(strFrom)
            oSmtp = New System.Net.Mail.SmtpClient

            oSmtp = New System.Net.Mail.SmtpClient()

            With oMsg
                .From = oFrom
                .To.Add(strTo)
                .Subject = strSubject
                .Body = strBody
            End With

            ' A failed attachment shows a message, but the mail is still sent without it. A
            ' Nothing path throws here and is reported by the outer Catch.
            If Not strAttachments.Equals(String.Empty) Then
                Try
                    oMsg.Attachments.Add(New System.Net.Mail.Attachment(strAttachments))
                Catch ex As Exception
                    MsgBox("Failed to attach file: " & ex.Message)
                End Try
            End If

            oSmtp.Host = "203.0.113.10"
            oSmtp.Send(oMsg)

        Catch ex As Exception
            MsgBox("Failed to send email: " & ex.Message)
        Finally
            ' The message and the client are disposed whether sending succeeded or failed.
            If oMsg IsNot Nothing Then oMsg.Dispose()
            If oSmtp IsNot Nothing Then oSmtp.Dispose()
        End Try
    End Sub

#End Region

#Region "Send Mail"
    Private Function FileExists(ByVal FileFullPath As String) As Boolean

        ' An empty or all-space path returns False before FileInfo, which throws on an empty path.
        If Trim(FileFullPath) = "" Then
            Return False
        End If
        Dim objFileInfo As New IO.FileInfo(FileFullPath)

        Return (objFileInfo.Exists)
    End Function
#End Region

    Delegate Sub ReportInHandler()
End Module
