Option Explicit On
Imports Com_Lib
Imports JetStream_Lib
Imports System.Math
Imports System.Threading
Imports System.Windows.Forms
Imports System.IO
Partial Module Parser


#Region "Data Parsing"

    ''' <summary>
    ''' Takes one chunk of text received from the bridge and joins it to any text held back in
    ''' strglobal by the previous call. It then runs a loop of at most 40 passes that tests the
    ''' front of the buffer against each known message form in a fixed order. intStart and intEnd
    ''' are module-level values read after each boolCommand match as the start and length of the
    ''' matched message. Each handled message is cut out with strIn.Remove(intStart, intEnd). A
    ''' message whose terminator has not arrived yet is stored in strglobal and the loop ends, so
    ''' the next call can finish it.
    ''' </summary>
    Sub parseData(ByVal strIn As String)
        AddHandler ReportInEvent, AddressOf reportInSub

        ' splitarr is shared scratch for the space-separated text replies below. Each branch that
        ' uses it assigns it before reading it, so no branch relies on what an earlier one left in
        ' it.
        Dim splitarr() As String
        ' commandcount bounds the loop to 40 passes, so a buffer that keeps matching nothing
        ' cannot spin forever. The test after the last handler decides what is thrown away when
        ' the limit is reached.
        Dim commandcount As Integer = 0
        ' hexstring is scratch for building 16-character hex ids from 8 raw bytes, each byte
        ' giving two digits. Cases 6, 17, 36 and 52 each reset it to "" before filling it, so no
        ' value leaks between messages.
        Dim hexstring As String = ""
        ' Logging works on the raw chunk before strglobal is joined to it, so the log shows each
        ' read exactly as received. Nothing is logged when LogForm is Nothing, and parsing still
        ' continues in that case.
        If Not LogForm Is Nothing Then
            ' A chunk that starts with character code 1 is treated as a keep-alive pulse and is
            ' logged only when printkeepalive is set. Every other chunk is logged unconditionally.
            If boolCommand("^" & Chr(1), strIn) Then
                'alive pulse
                If printkeepalive Then
                    LogForm.UpdateListBox(strIn)
                End If
            Else
                LogForm.UpdateListBox(strIn)

            End If
        End If

        ' Putting strglobal in front lets a message that arrived split across two reads be parsed
        ' as one. Branches that find an unfinished message append to strglobal and leave the loop.
        ' Each branch that completes a multi-part message sets strglobal back to "".
        strIn = String.Concat(strglobal, strIn)
        ' The loop stops when the buffer is empty or after 40 passes. A pass that matches nothing
        ' leaves strIn unchanged, so unrecognised text keeps the loop running until commandcount
        ' reaches the limit.
        Do While commandcount < 40 And Not strIn = ""
            commandcount = commandcount + 1
            ' Some branches below set criticalbox to True, for example when a network is created
            ' or a receive error occurs. Clearing it at the top of each pass stops that setting
            ' from carrying over to a message raised on a later pass.
            criticalbox = False
            ' The keep-alive message is character code 1 followed by CR LF. It only zeroes
            ' AliveCount, and then it is cut out so the next handler sees the following message at
            ' the front.
            If boolCommand("^" & Chr(1) & vbCr & vbLf, strIn) Then
                AliveCount = 0

                ' Remove drops intEnd characters starting at intStart. For a keep-alive at the
                ' front, with intStart 0 and intEnd 3, the tag byte and its CR LF are removed.
                strIn = strIn.Remove(intStart, intEnd)
            End If
            ' A message starting with character code 2 carries the bridge identity. Its fields are
            ' read from commandstr after the last two characters are dropped, split on spaces.
            If boolCommand("^" & Chr(2), strIn) Then
                AliveCount = 0

                ' The message counts as complete only when testcommandstr contains CR LF.
                ' Otherwise the whole buffer is appended to strglobal and Exit Do ends the call,
                ' so that any messages behind it also wait for the next read.
                If InStr(testcommandstr, vbCr & vbLf) <> 0 Then
                    Dim commandstring As String = commandstr.Substring(0, commandstr.Length - 2)
                    splitarr = commandstring.Split(" ")
                    ' Field 1 holds three two-character hex groups at offsets 0, 3 and 6. Each
                    ' group is converted to decimal before AddZeroes, so groups "01", "0A" and
                    ' "03" give 1, 10 and 3, and these are joined with dots into Firmware.
                    gulfstreamcl.Firmware = AddZeroes(CInt("&h" & splitarr(1).Substring(0, 2)), 2) & "."
                    gulfstreamcl.Firmware &= AddZeroes(CInt("&h" & splitarr(1).Substring(3, 2)), 2) & "."
                    gulfstreamcl.Firmware &= AddZeroes(CInt("&h" & splitarr(1).Substring(6, 2)), 2)
                    ' Fields 2 and 3 are stored as they stand in MAC and JalrelixGateway. A reply
                    ' with fewer than four fields makes the index throw, and this branch has no
                    ' Try around it.
                    gulfstreamcl.MAC = splitarr(2)
                    gulfstreamcl.JalrelixGateway = splitarr(3)
                    strglobal = ""
                    ' GetNetworkInfo is called only after the identity fields are stored and
                    ' strglobal is cleared.
                    gulfstreamcl.GetNetworkInfo()
                Else
                    strglobal &= strIn
                    Exit Do
                End If

                strIn = strIn.Remove(intStart, intEnd)
            End If

            ' A message starting with character code 3 reports network state. It uses the same
            ' completeness rule as the identity message, so an unfinished one waits in strglobal.
            If boolCommand("^" & Chr(3), strIn) Then
                AliveCount = 0
                If InStr(testcommandstr, vbCr & vbLf) <> 0 Then
                    ' "nopan" is searched for in the whole buffer, not only in the matched
                    ' message. If it appears anywhere later in strIn, the bridge is still marked
                    ' as not joined and channel, PAN id and extended PAN id are blanked.
                    If InStr(strIn, "nopan") <> 0 Then
                        gulfstreamcl.netSettObj.JoinedNetwork = False
                        gulfstreamcl.netSettObj.NetworkChannel = ""
                        gulfstreamcl.netSettObj.PANID = ""
                        gulfstreamcl.netSettObj.extPANID = ""
                    Else
                        ' Otherwise the space-separated fields 1 to 4 give node function, channel,
                        ' PAN id and radio power. JoinedNetwork is set to True before any of them
                        ' is read.
                        Dim commandstring As String = commandstr.Substring(0, commandstr.Length - 2)
                        splitarr = commandstring.Split(" ")
                        gulfstreamcl.netSettObj.JoinedNetwork = True
                        gulfstreamcl.netSettObj.NodeFunction = splitarr(1)
                        gulfstreamcl.netSettObj.NetworkChannel = splitarr(2)
                        ' The PAN id is trimmed of spaces and then of character code 0 padding
                        ' before it is compared. refreshData runs only when the trimmed value
                        ' differs from the stored one, so repeated identical status messages do
                        ' not call it.
                        Dim tempstr As String = splitarr(3).Trim(" ")
                        tempstr = tempstr.Trim(Chr(0))
                        If gulfstreamcl.netSettObj.PANID <> tempstr Then
                            gulfstreamcl.netSettObj.PANID = tempstr
                            refreshData()
                        End If

                        gulfstreamcl.netSettObj.RadioPower = splitarr(4)
                        ' Field 6 holds the extended PAN id as hex text and is converted with
                        ' HexToString. A reply with six or fewer fields stores the literal
                        ' "EXTPANID" instead.
                        If splitarr.Length > 6 Then
                            gulfstreamcl.netSettObj.extPANID = HexToString(splitarr(6))
                        Else
                            gulfstreamcl.netSettObj.extPANID = "EXTPANID"
                        End If
                    End If
                    strglobal = ""
                Else
                    strglobal &= strIn
                    Exit Do
                End If

                strIn = strIn.Remove(intStart, intEnd)
            End If
            ' Character codes 7 and 8 followed by CR LF mark the start and end of discovery. The
            ' three booleans passed to DiscoveryUpdate differ between the two messages, and the
            ' status text is given directly.
            If boolCommand("^" & Chr(7) & vbCr & vbLf, strIn) Then
                AliveCount = 0
                DiscoveryUpdate.DynamicInvoke("Discovery Started", True, False, False)
                strIn = strIn.Remove(intStart, intEnd)
            End If
            If boolCommand("^" & Chr(8) & vbCr & vbLf, strIn) Then
                AliveCount = 0
                ' Clearing ReplaceDevice when discovery stops means a capture that arrives later
                ' takes the condo or normal path of case 1 instead of the replace path. The naming
                ' form, if it exists, is then reloaded for strShortID, the makoid of the last
                ' captured device.
                ReplaceDevice = False
                DiscoveryUpdate.DynamicInvoke("Discovery Stopped", False, True, False)
                If Not DeviceNameForm Is Nothing Then
                    DeviceNameForm.DeviceFormReload.DynamicInvoke(strShortID, True)
                End If
                strIn = strIn.Remove(intStart, intEnd)
            End If
            ' Character code 9 messages report firmware update progress. The three outcome texts
            ' are searched for in the whole buffer. Each outcome shows its own message, clears
            ' filetransfer and resets the progress display with (0, 0).
            If boolCommand("^" & Chr(9), strIn) Then
                AliveCount = 0
                If InStr(strIn, "complete success") > 0 Then
                    ' Any exception from Abort is swallowed, for example when displayMsgThread is
                    ' Nothing. This lets a fresh thread always be started with the new text.
                    Try
                        displayMsgThread.Abort()
                    Catch ex As Exception

                    End Try
                    ' Wherever this file starts displayMsgThread, msgboxtext is assigned first.
                    ' The thread is built from oThread2 and is given no arguments.
                    msgboxtext = "Update was successful"
                    displayMsgThread = New Thread(oThread2)
                    displayMsgThread.Start()
                    filetransfer = False
                    MainProgUpdate.DynamicInvoke(0, 0)
                ElseIf InStr(strIn, "complete failed") > 0 Then
                    Try
                        displayMsgThread.Abort()
                    Catch ex As Exception

                    End Try
                    msgboxtext = "Update failed. Please try again"
                    displayMsgThread = New Thread(oThread2)
                    displayMsgThread.Start()
                    filetransfer = False
                    MainProgUpdate.DynamicInvoke(0, 0)
                ElseIf InStr(strIn, "cancelled") > 0 Then
                    Try
                        displayMsgThread.Abort()
                    Catch ex As Exception

                    End Try
                    msgboxtext = "Update has been cancelled"
                    displayMsgThread = New Thread(oThread2)
                    displayMsgThread.Start()
                    filetransfer = False
                    MainProgUpdate.DynamicInvoke(0, 0)
                Else
                    ' Unlike the other replies, the whole of commandstr is used here. The first
                    ' two space-separated fields go through CInt, so "12 40" becomes
                    ' MainProgUpdate(12, 40).
                    Dim commandstring As String = commandstr.Substring(0, commandstr.Length)
                    splitarr = commandstring.Split(" ")
                    MainProgUpdate.DynamicInvoke(CInt(splitarr(0)), CInt(splitarr(1)))

                End If
                strIn = strIn.Remove(intStart, intEnd)
            End If
            ' Any message matching "QQ" is appended whole to neighbors, so that string grows with
            ' each such message received.
            If boolCommand("QQ", strIn) Then
                AliveCount = 0
                neighbors = String.Concat(neighbors, strIn)
                strIn = strIn.Remove(intStart, intEnd)
            End If
            ' When the bootloader reports an aborted serial upload, filetransfer is cleared and "2
            ' " plus CR is sent to the bridge. The xmodem form then shows the failure and stops
            ' its timer.
            If boolCommand("Serial upload abort", strIn) Then
                filetransfer = False
                gulfstreamcl.SendMessage("2 " & vbCr)
                ' The form calls are wrapped because xmodemform may not exist or may already be
                ' closed. Setting filetransfer again inside the Try has no further effect.
                Try
                    filetransfer = False
                    xmodemform.UpdateStatus("Transfer Failed")
                    xmodemform.StopTimer()
                Catch ex As Exception

                End Try

                strIn = strIn.Remove(intStart, intEnd)
            End If
            ' At the "BL >" prompt the reply depends on filetransfer. With no transfer running, "1
            ' " plus CR is sent. Otherwise "2 " plus CR is sent and the flag is cleared, so the
            ' prompt that follows a "begin upload" transfer takes this second branch.
            If boolCommand("BL >", strIn) Then
                If Not filetransfer Then
                    ' packetsent is reset to 0 on both branches, so every prompt starts the count
                    ' again.
                    packetsent = 0
                    gulfstreamcl.SendMessage("1 " & vbCr)
                Else
                    packetsent = 0
                    filetransfer = False
                    gulfstreamcl.SendMessage("2 " & vbCr)
                End If
                strIn = strIn.Remove(intStart, intEnd)
            End If
            ' "begin upload" sends the whole update file with XModem over the bridge port, unless
            ' a transfer is already flagged. The file is opened with FileMode.Open, which throws
            ' when updatefilename names no existing file, and nothing in this branch catches that.
            If boolCommand("begin upload", strIn) Then
                If Not filetransfer Then
                    Dim fs As New FileStream(updatefilename, FileMode.Open)
                    Dim b() As Byte
                    Dim size As Integer = fs.Length
                    ' ReDim b(size) creates size + 1 elements, because the VB bound is the last
                    ' index. Only the first size bytes are filled by Read, and size is the count
                    ' passed to XmodemTransmit. The extra slot is set to zero.
                    ReDim b(size)
                    b(size) = Nothing
                    fs.Read(b, 0, size)
                    ' filetransfer is set before transmitting and is left True afterwards, unlike
                    ' in the remote-node branch. The next "BL >" prompt is what clears it.
                    filetransfer = True

                    ' A new XModem object is created for each transfer and bound to
                    ' gulfstreamcl.port.
                    xmodem = New XModem.XModem(gulfstreamcl.port)

                    Dim result As Integer = xmodem.XmodemTransmit(b, size)
                    ' After XmodemTransmit returns, a bare CR is sent. result is not examined, so
                    ' a failed transmit still sends the CR and closes the file.
                    gulfstreamcl.SendMessage(vbCr)

                    fs.Close()
                End If
                strIn = strIn.Remove(intStart, intEnd)
            End If
            ' For a remote-node bootload the code first waits 400 ms on the calling thread. It
            ' then sends the file only if its lowercased name contains "mako", "remora" or
            ' "tabletop".
            If boolCommand("Attempting to bootload remote node.", strIn) Then
                System.Threading.Thread.Sleep(400)
                If Not filetransfer Then
                    ' The test uses And and Or without short-circuiting, so all three InStr calls
                    ' run. An empty updatefilename fails the first comparison and ends up at the
                    ' message box.
                    If updatefilename <> "" And (InStr(updatefilename.ToLower, "mako") > 0 Or InStr(updatefilename.ToLower(), "remora") > 0 Or InStr(updatefilename.ToLower(), "tabletop") > 0) Then

                        Dim fs As New FileStream(updatefilename, FileMode.Open)
                        Dim b() As Byte
                        Dim size As Integer = fs.Length
                        ReDim b(size)
                        b(size) = Nothing
                        fs.Read(b, 0, size)
                        filetransfer = True

                        xmodem = New XModem.XModem(gulfstreamcl.port)
                        Dim result As Integer = xmodem.XmodemTransmit(b, size)
                        ' Here filetransfer is cleared as soon as the transfer finishes, so a
                        ' later "BL >" prompt sends "1 ".
                        filetransfer = False

                        fs.Close()
                    Else
                        ' Exit Sub leaves parseData immediately. Whatever follows this message in
                        ' strIn is neither parsed nor stored in strglobal.
                        MsgBox("please specify a compatible file")
                        Exit Sub
                    End If
                End If
                strIn = strIn.Remove(intStart, intEnd)
            End If
            ' After "Serial upload complete" a bare CR is sent to the bridge and the text is
            ' removed.
            If boolCommand("Serial upload complete", strIn) Then
                gulfstreamcl.SendMessage(vbCr)
                strIn = strIn.Remove(intStart, intEnd)
            End If
            ' A message starting with character code 14 uses fixed-width hex text fields, read at
            ' offsets from intStart: length at +3 (6 characters), emberid at +10 (6 characters),
            ' then source cluster at +17, cluster at +22 and command id at +27 (4 characters
            ' each). A cluster field of "0010" gives 16.
            If boolCommand("^" & Chr(14), strIn) Then
                Dim commandlength As Integer
                Dim emberid As String
                Dim clusterid As Integer
                Dim commandid As Integer
                If InStr(testcommandstr, vbCr & vbLf) > 0 Then
                    ' CInt("&H" & text) throws on text that is not hex, and this branch is outside
                    ' any Try. commandlength and sourceclusterid are parsed, but only emberid,
                    ' clusterid and commandid are used below.
                    commandlength = CInt("&H" & strIn.Substring(intStart + 3, 6))
                    emberid = strIn.Substring(intStart + 10, 6)
                    Dim sourceclusterid As Integer = CInt("&H" & strIn.Substring(intStart + 17, 4))

                    clusterid = CInt("&H" & strIn.Substring(intStart + 22, 4))
                    commandid = CInt("&H" & strIn.Substring(intStart + 27, 4))
                    strglobal = ""
                Else
                    strglobal &= strIn
                    Exit Do
                End If

                ' The third argument to RemoveCommand is True for any nonzero command id and False
                ' when the command id is 0.
                If commandid = 0 Then
                    gulfstreamcl.RemoveCommand(emberid, clusterid, False)
                Else
                    gulfstreamcl.RemoveCommand(emberid, clusterid, True)
                End If
                strIn = strIn.Remove(intStart, intEnd)
            End If
            ' "Reset Reason" starts a new switch discovery only while DiscoveryMode is set. The
            ' text is removed from the buffer either way.
            If boolCommand("Reset Reason", strIn) Then
                If DiscoveryMode Then
                    gulfstreamcl.DiscoverSwitches()
                End If

                strIn = strIn.Remove(intStart, intEnd)
            End If
            ' "ASSERT" text is only cut out of the buffer, with no further action.
            If boolCommand("ASSERT", strIn) Then

                strIn = strIn.Remove(intStart, intEnd)
            End If

            ' A message starting with character code 12 is the main device message. Its header is
            ' fixed-width hex text: makoid at +3 (6 characters), hash at +10 (4), command length
            ' at +16 (4), command id at +22 (6) and emberid at +30 (4). Payload bytes start at
            ' intStart + 35 and are read one character at a time with Asc.
            If boolCommand("^" & Chr(12), strIn) Then
                AliveCount = 0

                Dim makoid As String
                Dim hash As Integer
                Dim commandlength As Integer
                Dim commandid As Integer
                Dim emberid As Integer
                ' As with the other framed messages, the header is parsed only once CR LF has
                ' arrived. Until then the buffer waits in strglobal and the loop ends.
                If InStr(testcommandstr, vbCr & vbLf) > 0 Then
                    Dim commandstring As String = commandstr.Substring(0, commandstr.Length - 2)
                    splitarr = Split(commandstring, " ")
                    makoid = strIn.Substring(intStart + 3, 6)
                    ' hash chooses which command table is used. A value of 1 sends commandid to
                    ' the device reply cases below. Any other value goes to the short table at the
                    ' end, which handles only 32768.
                    hash = CInt("&H" & strIn.Substring(intStart + 10, 4))

                    commandlength = CInt("&H" & strIn.Substring(intStart + 16, 4))
                    commandid = CInt("&H" & strIn.Substring(intStart + 22, 6))
                    emberid = CInt("&H" & strIn.Substring(intStart + 30, 4))
                    strglobal = ""
                Else
                    strglobal &= strIn
                    Exit Do
                End If

                ' Everything inside this Try, including the large Select, is guarded. An
                ' exception, such as a Substring past the end of a short payload or an index of -1
                ' into a list, is shown as a critical message with the exception text, and the
                ' message is still cut from the buffer afterwards.
                Try
                    If hash = 1 Then
                        Select Case commandid
                            ' Case 1 means a device has been captured. The block takes one of
                            ' three paths, in this order of priority: replacing CurrentDevice when
                            ' ReplaceDevice is set, filling the next entry in condomode, or a
                            ' normal capture that adds or refreshes an entry.
                            Case 1
                                Dim j As Integer = intStart + 35
                                Dim type As Integer
                                Dim version As String
                                Dim isRouter As Boolean
                                Dim hexid As String
                                Dim oldemberid As String
                                ' Payload byte j is the device type. Bytes j+1 and j+2 form the
                                ' version "a.b", so character codes 2 and 5 give "2.5". Byte j+3
                                ' is nonzero for a router.
                                type = Asc(strIn.Substring(j, 1))
                                version = Asc(strIn.Substring(j + 1, 1)).ToString & "." & Asc(strIn.Substring(j + 2, 1)).ToString
                                If Asc(strIn.Substring(j + 3, 1)) > 0 Then
                                    isRouter = True
                                Else
                                    isRouter = False
                                End If
                                hexid = ""
                                ' Bytes j+4 to j+11 become two hex digits each, giving the
                                ' 16-character hexid. That id is the key used with
                                ' getDeviceID(..., 1), while makoids are looked up with mode 0.
                                For x = 0 To 7

                                    hexid &= AddZeroes(Hex(Asc(strIn.Substring(j + 4 + x, 1))), 2)

                                Next
                                Dim i As Integer
                                ' In the replace path, the captured unit takes over the list entry
                                ' at CurrentDevice. A type mismatch is rejected with a negative
                                ' SendDeviceCapAck and a message. Exit Select then skips every
                                ' update, and the buffer is still trimmed after the Try.
                                If ReplaceDevice Then
                                    i = CurrentDevice
                                    If gulfstreamcl.DeviceList(i).Type <> type Then
                                        gulfstreamcl.SendDeviceCapAck(i, 2, False)
                                        ' A 100 ms pause follows each capture acknowledgement,
                                        ' positive or negative, before anything else is sent or
                                        ' shown.
                                        Thread.Sleep(100)
                                        msgboxtext = "Device is not the same type. Please capture a device of the same type"
                                        displayMsgThread = New Thread(oThread2)
                                        displayMsgThread.Start()
                                        Exit Select
                                    End If
                                    ' On a match the new makoid is stored before the positive
                                    ' acknowledgement is sent. The old EmberID is kept in
                                    ' oldemberid so that every reference to it can be rewritten to
                                    ' hexid below.
                                    Beep()
                                    gulfstreamcl.DeviceList(i).MakoID = makoid
                                    gulfstreamcl.SendDeviceCapAck(i, 2, True)
                                    Thread.Sleep(100)
                                    oldemberid = gulfstreamcl.DeviceList(i).EmberID
                                    gulfstreamcl.DeviceList(i).EmberID = hexid
                                    gulfstreamcl.DeviceList(i).Type = type
                                    gulfstreamcl.DeviceList(i).Firmware = version
                                    mainForm.UpdateDiscovery("Replaced Device " & gulfstreamcl.DeviceList(i).DeviceID.ToString, False, False, False)
                                    ' A replacement needs only one capture, so discovery is ended
                                    ' and the progress form closed before any settings are pushed.
                                    ' ProgressForm.Invoke runs ProgClose on the form's own thread.
                                    gulfstreamcl.EndDiscovery()
                                    ProgressForm.Invoke(ProgClose)
                                    Thread.Sleep(100)
                                    ' Settings are pushed according to type. Below 7, types 1 and
                                    ' 3 have three buttons and types 0 and 2 have one. Each
                                    ' button's tap or double tap RemoteID that equalled the old id
                                    ' is repointed to hexid.
                                    If type < 7 Then
                                        If gulfstreamcl.DeviceList(i).Type = 1 Or gulfstreamcl.DeviceList(i).Type = 3 Then
                                            For p = 0 To 2
                                                ' The empty Then, with the work done in Else,
                                                ' behaves like an equality test: only RemoteIDs
                                                ' equal to oldemberid are changed.
                                                If Not gulfstreamcl.DeviceList(i).buttonList(p).tap.RemoteID = oldemberid Then
                                                Else
                                                    gulfstreamcl.DeviceList(i).buttonList(p).tap.RemoteID = hexid
                                                End If
                                                If Not gulfstreamcl.DeviceList(i).buttonList(p).doubletap.RemoteID = oldemberid Then
                                                Else
                                                    gulfstreamcl.DeviceList(i).buttonList(p).doubletap.RemoteID = hexid
                                                End If
                                                ' Each button is resent with code 15. Buttons whose
                                                ' tap action is 7 with Toggle set also get codes 43
                                                ' and 46.
                                                gulfstreamcl.SendButton(i, p, 15)
                                                If gulfstreamcl.DeviceList(i).buttonList(p).tap.BtnAction = 7 And gulfstreamcl.DeviceList(i).buttonList(p).tap.Toggle = True Then
                                                    gulfstreamcl.SendButton(i, p, 43)
                                                    gulfstreamcl.SendButton(i, p, 46)
                                                End If
                                            Next
                                        ElseIf gulfstreamcl.DeviceList(i).Type = 0 Or gulfstreamcl.DeviceList(i).Type = 2 Then

                                            If gulfstreamcl.DeviceList(i).buttonList(0).tap.RemoteID = oldemberid Then
                                                gulfstreamcl.DeviceList(i).buttonList(0).tap.RemoteID = hexid
                                            End If
                                            If gulfstreamcl.DeviceList(i).buttonList(0).doubletap.RemoteID = oldemberid Then
                                                gulfstreamcl.DeviceList(i).buttonList(0).doubletap.RemoteID = hexid
                                            End If
                                            gulfstreamcl.SendButton(i, 0, 15)
                                            If gulfstreamcl.DeviceList(i).buttonList(0).tap.BtnAction = 7 And gulfstreamcl.DeviceList(i).buttonList(0).tap.Toggle = True Then
                                                gulfstreamcl.SendButton(i, 0, 43)
                                                gulfstreamcl.SendButton(i, 0, 46)
                                            End If
                                        End If

                                        ' The replace, condo and known-device paths all resend
                                        ' device settings with codes 5, 7, 9 and 11 in this order.
                                        ' A brand-new capture sends only 5 and 7.
                                        gulfstreamcl.SendDevice(i, 5, False)
                                        gulfstreamcl.SendDevice(i, 7, False)
                                        gulfstreamcl.SendDevice(i, 9, False)
                                        gulfstreamcl.SendDevice(i, 11, False)
                                        ' AddThirdPartyToDevice runs only when the device's
                                        ' SendThirdParty flag is set.
                                        If gulfstreamcl.DeviceList(i).SendThirdParty Then
                                            AddThirdPartyToDevice(i)
                                        End If
                                        ' Each scene that holds the device under its old id gets
                                        ' the new emberID and makoID, and is then resent with
                                        ' codes 22 and 26. The result of deviceInScene is used as
                                        ' an index into loads, with -1 meaning the device is not
                                        ' in that scene.
                                        For r = 0 To gulfstreamcl.SceneList.Count - 1
                                            Dim pos As Integer = gulfstreamcl.deviceInScene(i, oldemberid, r, True)
                                            If pos > -1 Then
                                                gulfstreamcl.SceneList(r).loads(pos).emberID = hexid
                                                gulfstreamcl.SceneList(r).loads(pos).makoID = makoid
                                                gulfstreamcl.SendScene(pos, r, 22)
                                                gulfstreamcl.SendScene(pos, r, 26)
                                            End If
                                        Next
                                        ' Every device whose tap RemoteID pointed at the old id is
                                        ' repointed, and empty list slots are skipped. For devices
                                        ' other than this one, AddRemoteDevice(q, i, r) is also
                                        ' called. Double tap RemoteIDs are not checked in this
                                        ' loop.
                                        For q = 0 To gulfstreamcl.DeviceList.Count - 1
                                            If Not gulfstreamcl.DeviceList(q) Is Nothing Then
                                                For r = 0 To gulfstreamcl.DeviceList(q).buttonList.Count - 1
                                                    If gulfstreamcl.DeviceList(q).buttonList(r).tap.RemoteID = oldemberid Then
                                                        gulfstreamcl.DeviceList(q).buttonList(r).tap.RemoteID = hexid
                                                        If q <> i Then
                                                            gulfstreamcl.AddRemoteDevice(q, i, r)
                                                        End If
                                                    End If
                                                Next
                                            End If

                                        Next
                                        ' This device's load buttons that point at another device
                                        ' are looked up by that device's hex id. If it is found,
                                        ' the old id is removed from it and this device is added
                                        ' again with the same button index.
                                        For ib = 0 To gulfstreamcl.DeviceList(i).buttonList.Count - 1
                                            If gulfstreamcl.DeviceList(i).buttonList(ib).tap.Load And Not gulfstreamcl.DeviceList(i).buttonList(ib).tap.RemoteID = hexid Then
                                                Dim deviceid As Integer = gulfstreamcl.getDeviceID(gulfstreamcl.DeviceList(i).buttonList(ib).tap.RemoteID, 1)
                                                If deviceid > -1 Then
                                                    gulfstreamcl.RemoveRemoteDevice(oldemberid, deviceid)
                                                    gulfstreamcl.AddRemoteDevice(i, deviceid, ib)
                                                End If
                                            End If
                                        Next
                                        ' Finally, this device is bound to every type 42 or 43
                                        ' device in the list.
                                        For q = 0 To gulfstreamcl.DeviceList.Count - 1
                                            If Not gulfstreamcl.DeviceList(q) Is Nothing AndAlso (gulfstreamcl.DeviceList(q).Type = 42 Or gulfstreamcl.DeviceList(q).Type = 43) Then
                                                gulfstreamcl.AddThirdPartyBinding(i, q)
                                            End If
                                        Next
                                    ElseIf type = 8 Then
                                        ' Type 8 has eight buttons, numbered 0 to 7, and goes
                                        ' through the same repointing and resend steps. Its scene
                                        ' loads and other devices' buttons are not rewritten.
                                        For p = 0 To 7
                                            If Not gulfstreamcl.DeviceList(i).buttonList(p).tap.RemoteID = oldemberid Then
                                            Else
                                                gulfstreamcl.DeviceList(i).buttonList(p).tap.RemoteID = hexid
                                            End If
                                            If Not gulfstreamcl.DeviceList(i).buttonList(p).doubletap.RemoteID = oldemberid Then
                                            Else
                                                gulfstreamcl.DeviceList(i).buttonList(p).doubletap.RemoteID = hexid
                                            End If
                                            gulfstreamcl.SendButton(i, p, 15)
                                            If gulfstreamcl.DeviceList(i).buttonList(p).tap.BtnAction = 7 And gulfstreamcl.DeviceList(i).buttonList(p).tap.Toggle = True Then
                                                gulfstreamcl.SendButton(i, p, 43)
                                                gulfstreamcl.SendButton(i, p, 46)
                                            End If
                                        Next

                                        gulfstreamcl.SendDevice(i, 5, False)
                                        gulfstreamcl.SendDevice(i, 7, False)
                                        gulfstreamcl.SendDevice(i, 9, False)
                                        gulfstreamcl.SendDevice(i, 11, False)
                                        If gulfstreamcl.DeviceList(i).SendThirdParty Then
                                            AddThirdPartyToDevice(i)
                                        End If

                                        'update load
                                        For ib = 0 To gulfstreamcl.DeviceList(i).buttonList.Count - 1
                                            If gulfstreamcl.DeviceList(i).buttonList(ib).tap.Load And Not gulfstreamcl.DeviceList(i).buttonList(ib).tap.RemoteID = hexid Then
                                                Dim deviceid As Integer = gulfstreamcl.getDeviceID(gulfstreamcl.DeviceList(i).buttonList(ib).tap.RemoteID, 1)
                                                If deviceid > -1 Then
                                                    gulfstreamcl.RemoveRemoteDevice(oldemberid, deviceid)
                                                    gulfstreamcl.AddRemoteDevice(i, deviceid, ib)
                                                End If
                                            End If
                                        Next
                                        For q = 0 To gulfstreamcl.DeviceList.Count - 1
                                            If Not gulfstreamcl.DeviceList(q) Is Nothing AndAlso (gulfstreamcl.DeviceList(q).Type = 42 Or gulfstreamcl.DeviceList(q).Type = 43) Then
                                                gulfstreamcl.AddThirdPartyBinding(i, q)
                                            End If
                                        Next
                                    ElseIf type = 42 Or type = 43 Then
                                        'send remora settings
                                        gulfstreamcl.SendThirdParty(i, 5)
                                        ' The other settings codes follow code 5 in the order 7,
                                        ' 9, 11, the same order used for the SendDevice sequence.
                                        gulfstreamcl.SendThirdParty(i, 7)
                                        gulfstreamcl.SendThirdParty(i, 9)
                                        gulfstreamcl.SendThirdParty(i, 11)
                                        ' For types 42 and 43 the binding runs the other way:
                                        ' every device below type 7 is bound to this one with
                                        ' AddThirdPartyBinding(q, i).
                                        For q = 0 To gulfstreamcl.DeviceList.Count - 1
                                            If Not gulfstreamcl.DeviceList(q) Is Nothing AndAlso gulfstreamcl.DeviceList(q).Type < 7 Then
                                                gulfstreamcl.AddThirdPartyBinding(q, i)
                                            End If
                                        Next
                                        ' SetAsciiSettings is called once for every scene index,
                                        ' starting at 0.
                                        For x = 0 To gulfstreamcl.SceneList.Count - 1
                                            gulfstreamcl.SetAsciiSettings(i, x)
                                        Next

                                        ' Location and astro data are resent only when
                                        ' AstroCalculated is set. Each event is sent by its index
                                        ' only if it is Active.
                                        If gulfstreamcl.DeviceList(i).location.AstroCalculated Then
                                            gulfstreamcl.SetLocation(i)
                                            gulfstreamcl.SetAstro(i)
                                        End If
                                        gulfstreamcl.SetDLSavings(i) 'don't need to check for being calculated
                                        For q = 0 To gulfstreamcl.DeviceList(i).eventlist.Count - 1
                                            If gulfstreamcl.DeviceList(i).eventlist(q).Active Then
                                                gulfstreamcl.SendEvent(i, q)
                                            End If
                                        Next
                                    End If
                                    ' Every successful replacement ends here. GetDevice(i, 27)
                                    ' pairs with case 28 below, which clears command 27. The
                                    ' device page is shown and the project is saved without a
                                    ' prompt.
                                    gulfstreamcl.GetDevice(i, 27)
                                    ShowDevice(i, 0)
                                    SaveFile(False)
                                    Exit Select

                                ElseIf condomode Then

                                    ' The condo path applies only to a makoid that is not already
                                    ' in the list; a known makoid reaches Exit Select with no
                                    ' action. The captured unit replaces the entry at
                                    ' CondoModeDevNum, and a type mismatch is rejected as in the
                                    ' replace path.
                                    If gulfstreamcl.getDeviceID(makoid, 0) = -1 Then
                                        i = CondoModeDevNum
                                        If gulfstreamcl.DeviceList(i).Type <> type Then
                                            gulfstreamcl.SendDeviceCapAck(i, 2, False)
                                            Thread.Sleep(100)
                                            msgboxtext = "Device is not the same type. Please capture a device of the same type"
                                            displayMsgThread = New Thread(oThread2)
                                            displayMsgThread.Start()
                                            Exit Select
                                        End If
                                        Beep()
                                        gulfstreamcl.DeviceList(i).MakoID = makoid
                                        gulfstreamcl.SendDeviceCapAck(i, 2, True)
                                        Thread.Sleep(100)
                                        ' The previous EmberID is kept in FileOldEmberID(i),
                                        ' indexed by list position. The loops below compare every
                                        ' device's buttons and scene loads against that stored
                                        ' value.
                                        FileOldEmberID(i) = gulfstreamcl.DeviceList(i).EmberID
                                        gulfstreamcl.DeviceList(i).EmberID = hexid
                                        gulfstreamcl.DeviceList(i).Type = type
                                        gulfstreamcl.DeviceList(i).Firmware = version
                                        mainForm.UpdateDiscovery("Replaced Device " & gulfstreamcl.DeviceList(i).DeviceID.ToString, False, False, False)
                                        ' When the captured entry's DeviceID equals numDevices,
                                        ' the last device has been reached. Condo and replace
                                        ' modes are cleared and discovery ended before settings
                                        ' are pushed, and the same test later triggers the final
                                        ' resend.
                                        If gulfstreamcl.DeviceList(i).DeviceID = gulfstreamcl.prjSettObj.numDevices Then
                                            condomode = False
                                            ReplaceMode = False
                                            gulfstreamcl.EndDiscovery()
                                            Thread.Sleep(100)

                                        End If
                                        If type < 7 Then
                                            gulfstreamcl.SendDevice(i, 5, False)
                                            gulfstreamcl.SendDevice(i, 7, False)
                                            gulfstreamcl.SendDevice(i, 9, False)
                                            gulfstreamcl.SendDevice(i, 11, False)
                                            ' For types below 7, every type 0 to 3 device's
                                            ' buttons are rewritten. Actions 1, 2 and 3 point at
                                            ' that device's own EmberID. Any other action whose
                                            ' RemoteID equals the captured entry's old id is moved
                                            ' to the entry's new EmberID.
                                            For q = 0 To gulfstreamcl.DeviceList.Count - 1
                                                If Not gulfstreamcl.DeviceList(q) Is Nothing Then
                                                    If gulfstreamcl.DeviceList(q).Type = 1 Or gulfstreamcl.DeviceList(q).Type = 3 Then 'loop through keys and routers
                                                        For w = 0 To 2                          'update the buttons of device with oldemberid to new emberid
                                                            ' Types 1 and 3 handle buttons 0 to 2, and types 0
                                                            ' and 2 handle only button 0. Type 8 devices in the
                                                            ' list are skipped by this loop.
                                                            If gulfstreamcl.DeviceList(q).buttonList(w).tap.BtnAction = 1 Or gulfstreamcl.DeviceList(q).buttonList(w).tap.BtnAction = 2 Or gulfstreamcl.DeviceList(q).buttonList(w).tap.BtnAction = 3 Then
                                                                gulfstreamcl.DeviceList(q).buttonList(w).tap.RemoteID = gulfstreamcl.DeviceList(q).EmberID

                                                            ElseIf gulfstreamcl.DeviceList(q).buttonList(w).tap.RemoteID = FileOldEmberID(i) Then
                                                                gulfstreamcl.DeviceList(q).buttonList(w).tap.RemoteID = gulfstreamcl.DeviceList(i).EmberID

                                                            End If
                                                            If gulfstreamcl.DeviceList(q).buttonList(w).doubletap.BtnAction = 1 Or gulfstreamcl.DeviceList(q).buttonList(w).doubletap.BtnAction = 2 Or gulfstreamcl.DeviceList(q).buttonList(w).doubletap.BtnAction = 3 Then
                                                                gulfstreamcl.DeviceList(q).buttonList(w).doubletap.RemoteID = gulfstreamcl.DeviceList(q).EmberID

                                                            ElseIf gulfstreamcl.DeviceList(q).buttonList(w).doubletap.RemoteID = FileOldEmberID(i) Then
                                                                gulfstreamcl.DeviceList(q).buttonList(w).doubletap.RemoteID = gulfstreamcl.DeviceList(i).EmberID

                                                            End If
                                                        Next
                                                    ElseIf gulfstreamcl.DeviceList(q).Type = 0 Or gulfstreamcl.DeviceList(q).Type = 2 Then              'loop through dimmers and update buttons
                                                        If gulfstreamcl.DeviceList(q).buttonList(0).tap.BtnAction = 1 Or gulfstreamcl.DeviceList(q).buttonList(0).tap.BtnAction = 2 Or gulfstreamcl.DeviceList(q).buttonList(0).tap.BtnAction = 3 Then
                                                            gulfstreamcl.DeviceList(q).buttonList(0).tap.RemoteID = gulfstreamcl.DeviceList(q).EmberID

                                                        ElseIf gulfstreamcl.DeviceList(q).buttonList(0).tap.RemoteID = FileOldEmberID(i) Then
                                                            gulfstreamcl.DeviceList(q).buttonList(0).tap.RemoteID = gulfstreamcl.DeviceList(i).EmberID

                                                        End If
                                                        If gulfstreamcl.DeviceList(q).buttonList(0).doubletap.BtnAction = 1 Or gulfstreamcl.DeviceList(q).buttonList(0).doubletap.BtnAction = 2 Or gulfstreamcl.DeviceList(q).buttonList(0).doubletap.BtnAction = 3 Then
                                                            gulfstreamcl.DeviceList(q).buttonList(0).doubletap.RemoteID = gulfstreamcl.DeviceList(q).EmberID

                                                        ElseIf gulfstreamcl.DeviceList(q).buttonList(0).doubletap.RemoteID = FileOldEmberID(i) Then
                                                            gulfstreamcl.DeviceList(q).buttonList(0).doubletap.RemoteID = gulfstreamcl.DeviceList(i).EmberID


                                                        End If
                                                    End If
                                                End If
                                            Next
                                            ' Buttons are not resent at this point. In condo mode
                                            ' that happens only in the final pass, once every
                                            ' entry has been captured.
                                            If gulfstreamcl.DeviceList(i).SendThirdParty Then
                                                AddThirdPartyToDevice(i)
                                            End If
                                            ' Scene loads stored under the old id take the new ids
                                            ' and are resent. Here deviceInScene gets False as its
                                            ' last argument, where the replace path passes True.
                                            For q = 0 To gulfstreamcl.SceneList.Count - 1
                                                Dim pos As Integer = gulfstreamcl.deviceInScene(i, FileOldEmberID(i), q, False)
                                                If pos > -1 Then
                                                    gulfstreamcl.SceneList(q).loads(pos).emberID = hexid
                                                    gulfstreamcl.SceneList(q).loads(pos).makoID = makoid
                                                    gulfstreamcl.SendScene(pos, q, 22)
                                                    gulfstreamcl.SendScene(pos, q, 26)
                                                End If
                                            Next
                                            ' Third-party bindings are added toward every type 42
                                            ' or 43 device, as in the replace path.
                                            For q = 0 To gulfstreamcl.DeviceList.Count - 1
                                                If Not gulfstreamcl.DeviceList(q) Is Nothing AndAlso (gulfstreamcl.DeviceList(q).Type = 42 Or gulfstreamcl.DeviceList(q).Type = 43) Then
                                                    gulfstreamcl.AddThirdPartyBinding(i, q)
                                                End If
                                            Next
                                        ElseIf type = 8 Then
                                            ' For a type 8 unit in condo mode, the settings are
                                            ' sent and then only buttons 0 to 2 of this device are
                                            ' rewritten, using the same action rules. No other
                                            ' device's buttons are touched.
                                            gulfstreamcl.SendDevice(i, 5, False)
                                            gulfstreamcl.SendDevice(i, 7, False)
                                            gulfstreamcl.SendDevice(i, 9, False)
                                            gulfstreamcl.SendDevice(i, 11, False)
                                            For w = 0 To 2                          'update the buttons of device with oldemberid to new emberid
                                                If gulfstreamcl.DeviceList(i).buttonList(w).tap.BtnAction = 1 Or gulfstreamcl.DeviceList(i).buttonList(w).tap.BtnAction = 2 Or gulfstreamcl.DeviceList(i).buttonList(w).tap.BtnAction = 3 Then
                                                    gulfstreamcl.DeviceList(i).buttonList(w).tap.RemoteID = gulfstreamcl.DeviceList(i).EmberID

                                                ElseIf gulfstreamcl.DeviceList(i).buttonList(w).tap.RemoteID = FileOldEmberID(i) Then
                                                    gulfstreamcl.DeviceList(i).buttonList(w).tap.RemoteID = gulfstreamcl.DeviceList(i).EmberID

                                                End If
                                                If gulfstreamcl.DeviceList(i).buttonList(w).doubletap.BtnAction = 1 Or gulfstreamcl.DeviceList(i).buttonList(w).doubletap.BtnAction = 2 Or gulfstreamcl.DeviceList(i).buttonList(w).doubletap.BtnAction = 3 Then
                                                    gulfstreamcl.DeviceList(i).buttonList(w).doubletap.RemoteID = gulfstreamcl.DeviceList(i).EmberID

                                                ElseIf gulfstreamcl.DeviceList(i).buttonList(w).doubletap.RemoteID = FileOldEmberID(i) Then
                                                    gulfstreamcl.DeviceList(i).buttonList(w).doubletap.RemoteID = gulfstreamcl.DeviceList(i).EmberID

                                                End If
                                            Next
                                            ' The third-party, scene and binding steps that follow
                                            ' match those of the type 0 to 3 branch above.
                                            If gulfstreamcl.DeviceList(i).SendThirdParty Then
                                                AddThirdPartyToDevice(i)
                                            End If
                                            For q = 0 To gulfstreamcl.SceneList.Count - 1
                                                Dim pos As Integer = gulfstreamcl.deviceInScene(i, FileOldEmberID(i), q, False)
                                                If pos > -1 Then
                                                    gulfstreamcl.SceneList(q).loads(pos).emberID = hexid
                                                    gulfstreamcl.SceneList(q).loads(pos).makoID = makoid
                                                    gulfstreamcl.SendScene(pos, q, 22)
                                                    gulfstreamcl.SendScene(pos, q, 26)
                                                End If
                                            Next
                                            For q = 0 To gulfstreamcl.DeviceList.Count - 1
                                                If Not gulfstreamcl.DeviceList(q) Is Nothing AndAlso (gulfstreamcl.DeviceList(q).Type = 42 Or gulfstreamcl.DeviceList(q).Type = 43) Then
                                                    gulfstreamcl.AddThirdPartyBinding(i, q)
                                                End If
                                            Next
                                        ElseIf type = 42 Or type = 43 Then
                                            'send remora settings
                                            gulfstreamcl.SendThirdParty(i, 5)
                                            gulfstreamcl.SendThirdParty(i, 7)
                                            gulfstreamcl.SendThirdParty(i, 9)
                                            gulfstreamcl.SendThirdParty(i, 11)
                                            ' The remora settings, bindings, ASCII settings, astro
                                            ' data, daylight savings and active events are handled
                                            ' as in the replace path.
                                            For q = 0 To gulfstreamcl.DeviceList.Count - 1
                                                If Not gulfstreamcl.DeviceList(q) Is Nothing AndAlso gulfstreamcl.DeviceList(q).Type < 7 Then
                                                    gulfstreamcl.AddThirdPartyBinding(q, i)
                                                End If
                                            Next
                                            For x = 0 To gulfstreamcl.SceneList.Count - 1
                                                gulfstreamcl.SetAsciiSettings(i, x)
                                            Next

                                            If gulfstreamcl.DeviceList(i).location.AstroCalculated Then
                                                gulfstreamcl.SetLocation(i)
                                                gulfstreamcl.SetAstro(i)
                                            End If
                                            gulfstreamcl.SetDLSavings(i)

                                            For q = 0 To gulfstreamcl.DeviceList(i).eventlist.Count - 1 'set all active events
                                                If gulfstreamcl.DeviceList(i).eventlist(q).Active Then
                                                    gulfstreamcl.SendEvent(i, q)
                                                End If
                                            Next
                                        End If
                                        ' Once the last device is reached, every device's buttons
                                        ' are resent: three for types 1 and 3, one for types 0 and
                                        ' 2, eight for type 8. Remote tables are rebuilt, metrics
                                        ' are requested, and the device page is refreshed if it is
                                        ' showing that device.
                                        If gulfstreamcl.DeviceList(i).DeviceID = gulfstreamcl.prjSettObj.numDevices Then
                                            For q = 0 To gulfstreamcl.DeviceList.Count - 1
                                                If Not gulfstreamcl.DeviceList(q) Is Nothing Then
                                                    If gulfstreamcl.DeviceList(q).Type = 1 Or gulfstreamcl.DeviceList(q).Type = 3 Then
                                                        For w = 0 To 2
                                                            gulfstreamcl.SendButton(q, w, 15)
                                                            If gulfstreamcl.DeviceList(q).buttonList(w).tap.BtnAction = 7 And gulfstreamcl.DeviceList(q).buttonList(w).tap.Toggle = True Then
                                                                gulfstreamcl.SendButton(q, w, 43)
                                                                gulfstreamcl.SendButton(q, w, 46)
                                                            End If
                                                        Next
                                                    ElseIf gulfstreamcl.DeviceList(q).Type = 0 Or gulfstreamcl.DeviceList(q).Type = 2 Then
                                                        gulfstreamcl.SendButton(q, 0, 15)
                                                        If gulfstreamcl.DeviceList(q).buttonList(0).tap.BtnAction = 7 And gulfstreamcl.DeviceList(q).buttonList(0).tap.Toggle = True Then
                                                            gulfstreamcl.SendButton(q, 0, 43)
                                                            gulfstreamcl.SendButton(q, 0, 46)
                                                        End If
                                                    ElseIf gulfstreamcl.DeviceList(q).Type = 8 Then
                                                        For w = 0 To 7
                                                            gulfstreamcl.SendButton(q, w, 15)
                                                            If gulfstreamcl.DeviceList(q).buttonList(w).tap.BtnAction = 7 And gulfstreamcl.DeviceList(q).buttonList(w).tap.Toggle = True Then
                                                                gulfstreamcl.SendButton(q, w, 43)
                                                                gulfstreamcl.SendButton(q, w, 46)
                                                            End If
                                                        Next
                                                    End If
                                                    ' For each pair with p not equal to q,
                                                    ' AddRemoteDevice(p, q, w) is called for every
                                                    ' button of p whose tap RemoteID equals q's EmberID.
                                                    ' Bindings are rebuilt from the stored ids, not only
                                                    ' for the devices that changed.
                                                    For p = 0 To gulfstreamcl.DeviceList.Count - 1
                                                        If Not gulfstreamcl.DeviceList(p) Is Nothing And Not p = q Then
                                                            For w = 0 To gulfstreamcl.DeviceList(p).buttonList.Count - 1
                                                                If gulfstreamcl.DeviceList(p).buttonList(w).tap.RemoteID = gulfstreamcl.DeviceList(q).EmberID Then
                                                                    gulfstreamcl.AddRemoteDevice(p, q, w)
                                                                End If
                                                            Next
                                                        End If
                                                    Next

                                                    gulfstreamcl.GetDevice(q, 27)
                                                    ' CurrentForm Is deviceForm is compared with True.
                                                    ' The whole test holds only when the device form is
                                                    ' the current form and CurrentDevice is q.
                                                    If Not CurrentForm Is Nothing AndAlso (CurrentForm Is deviceForm = True) And CurrentDevice = q Then
                                                        ShowDevice(q, 0)
                                                    End If

                                                End If

                                            Next
                                            ' The progress form is closed on its own thread before
                                            ' the completion message is started.
                                            ProgressForm.Invoke(ProgClose)
                                            msgboxtext = "All devices have been captured for this file"
                                            displayMsgThread = New Thread(oThread2)
                                            displayMsgThread.Start()
                                        Else
                                            ' Otherwise the next entry to replace is searched for.
                                            ' The first index after CondoModeDevNum that is both
                                            ' Captured and Active becomes the new CondoModeDevNum,
                                            ' and the progress text names that entry.
                                            Dim foundmore As Boolean = False
                                            For q = CondoModeDevNum + 1 To gulfstreamcl.DeviceList.Count - 1
                                                If gulfstreamcl.DeviceList(q).Captured And gulfstreamcl.DeviceList(q).Active Then
                                                    ProgressForm.UpdateProgText("Capture the device that will replace " & gulfstreamcl.DeviceList(q).Name)
                                                    foundmore = True
                                                    ' For example, with CondoModeDevNum 2, entry 3
                                                    ' inactive and entry 4 captured and active,
                                                    ' CondoModeDevNum becomes 4 and the prompt asks for
                                                    ' the device that will replace entry 4.
                                                    CondoModeDevNum = q

                                                    Exit For
                                                End If
                                            Next
                                            ' If no further entry qualifies, condo mode ends
                                            ' exactly as it does when the final DeviceID is
                                            ' reached, including the full resend of buttons and
                                            ' remote tables.
                                            If Not foundmore Then
                                                condomode = False
                                                ReplaceMode = False
                                                gulfstreamcl.EndDiscovery()
                                                Thread.Sleep(100)
                                                For q = 0 To gulfstreamcl.DeviceList.Count - 1
                                                    If Not gulfstreamcl.DeviceList(q) Is Nothing Then
                                                        If gulfstreamcl.DeviceList(q).Type = 1 Or gulfstreamcl.DeviceList(q).Type = 3 Then
                                                            For w = 0 To 2
                                                                gulfstreamcl.SendButton(q, w, 15)
                                                                If gulfstreamcl.DeviceList(q).buttonList(w).tap.BtnAction = 7 And gulfstreamcl.DeviceList(q).buttonList(w).tap.Toggle = True Then
                                                                    gulfstreamcl.SendButton(q, w, 43)
                                                                    gulfstreamcl.SendButton(q, w, 46)
                                                                End If
                                                            Next
                                                        ElseIf gulfstreamcl.DeviceList(q).Type = 0 Or gulfstreamcl.DeviceList(q).Type = 2 Then
                                                            gulfstreamcl.SendButton(q, 0, 15)
                                                            If gulfstreamcl.DeviceList(q).buttonList(0).tap.BtnAction = 7 And gulfstreamcl.DeviceList(q).buttonList(0).tap.Toggle = True Then
                                                                gulfstreamcl.SendButton(q, 0, 43)
                                                                gulfstreamcl.SendButton(q, 0, 46)
                                                            End If
                                                        ElseIf gulfstreamcl.DeviceList(q).Type = 8 Then
                                                            For w = 0 To 7
                                                                gulfstreamcl.SendButton(q, w, 15)
                                                                If gulfstreamcl.DeviceList(q).buttonList(w).tap.BtnAction = 7 And gulfstreamcl.DeviceList(q).buttonList(w).tap.Toggle = True Then
                                                                    gulfstreamcl.SendButton(q, w, 43)
                                                                    gulfstreamcl.SendButton(q, w, 46)
                                                                End If
                                                            Next
                                                        End If

                                                        For p = 0 To gulfstreamcl.DeviceList.Count - 1
                                                            If Not gulfstreamcl.DeviceList(p) Is Nothing And Not p = q Then
                                                                For w = 0 To gulfstreamcl.DeviceList(p).buttonList.Count - 1
                                                                    If gulfstreamcl.DeviceList(p).buttonList(w).tap.RemoteID = gulfstreamcl.DeviceList(q).EmberID Then
                                                                        gulfstreamcl.AddRemoteDevice(p, q, w)
                                                                    End If
                                                                Next
                                                            End If
                                                        Next

                                                        gulfstreamcl.GetDevice(q, 27)
                                                        If Not CurrentForm Is Nothing AndAlso (CurrentForm Is deviceForm = True) And CurrentDevice = q Then
                                                            ShowDevice(q, 0)
                                                        End If

                                                    End If
                                                Next
                                                ProgressForm.Invoke(ProgClose)
                                                msgboxtext = "All devices have been captured for this file"
                                                displayMsgThread = New Thread(oThread2)
                                                displayMsgThread.Start()
                                            End If
                                        End If
                                    End If
                                    Exit Select
                                Else


                                    ' A normal capture looks the device up by its 16-character hex
                                    ' id. An unknown id adds a new entry, increments numDevices,
                                    ' sends a positive acknowledgement and adds a tree node. If
                                    ' AddDevice returns -1, nothing further is done for that
                                    ' device.
                                    i = gulfstreamcl.getDeviceID(hexid, 1)
                                    If i = -1 Then
                                        Beep()
                                        ' AddDevice receives makoid, hex id, type, router flag,
                                        ' version text and True. Its result is the new list index.
                                        i = gulfstreamcl.AddDevice(makoid, hexid, type, isRouter, version, True)
                                        If i > -1 Then
                                            gulfstreamcl.prjSettObj.numDevices += 1
                                            gulfstreamcl.SendDeviceCapAck(i, 2, True)
                                            Thread.Sleep(100)
                                            ' The pause after the acknowledgement comes before the
                                            ' tree node is added, as in the other capture paths.
                                            AddDevToTree(i, -1, -1, False)
                                            If type < 7 Then
                                                gulfstreamcl.SendDevice(i, 5, False)
                                                gulfstreamcl.SendDevice(i, 7, False)
                                                ' A new device below type 7 is added to scene 0 only
                                                ' if it is not already there and has fewer than 30
                                                ' scenes. It is added with level 100, fade 2 and
                                                ' delay 0, in the same argument order (brightness,
                                                ' fade time, delay) used by the other AddDevice
                                                ' calls on scenes.
                                                If gulfstreamcl.deviceInScene(i, hexid, 0, True) = -1 And gulfstreamcl.DeviceList(i).SceneCount < 30 Then ' if device not in scene 0
                                                    Dim pos As Integer = gulfstreamcl.SceneList(0).AddDevice(i, gulfstreamcl.DeviceList(i), 100, 2, 0)
                                                    gulfstreamcl.SendScene(pos, 0, 22)
                                                    ' The scene view is refilled only when DisplayMode
                                                    ' is 1 and CurrentScene is 1.
                                                    If DisplayMode = 1 And CurrentScene = 1 Then
                                                        FillScenes()
                                                    End If
                                                End If
                                                For q = 0 To gulfstreamcl.DeviceList.Count - 1
                                                    If Not gulfstreamcl.DeviceList(q) Is Nothing AndAlso (gulfstreamcl.DeviceList(q).Type = 42 Or gulfstreamcl.DeviceList(q).Type = 43) Then
                                                        gulfstreamcl.AddThirdPartyBinding(i, q)
                                                    End If
                                                Next
                                            ElseIf type = 8 Then
                                                gulfstreamcl.SendDevice(i, 5, False)
                                                gulfstreamcl.SendDevice(i, 7, False)
                                                For q = 0 To gulfstreamcl.DeviceList.Count - 1
                                                    If Not gulfstreamcl.DeviceList(q) Is Nothing AndAlso (gulfstreamcl.DeviceList(q).Type = 42 Or gulfstreamcl.DeviceList(q).Type = 43) Then
                                                        gulfstreamcl.AddThirdPartyBinding(i, q)
                                                    End If
                                                Next
                                            ElseIf type = 42 Or type = 43 Then
                                                ' A new type 42 or 43 device first builds its events
                                                ' and location. The device tree is regenerated
                                                ' before settings 5 and 7 are sent, and its
                                                ' daylight-savings settings are read back with
                                                ' GetDLSavings instead of being sent.
                                                gulfstreamcl.DeviceList(i).CreateEvents()
                                                gulfstreamcl.DeviceList(i).SetLocation()
                                                GenerateDevTree()
                                                gulfstreamcl.SendThirdParty(i, 5)
                                                gulfstreamcl.SendThirdParty(i, 7)

                                                For q = 0 To gulfstreamcl.DeviceList.Count - 1
                                                    If Not gulfstreamcl.DeviceList(q) Is Nothing AndAlso gulfstreamcl.DeviceList(q).Type < 7 Then
                                                        gulfstreamcl.AddThirdPartyBinding(q, i)
                                                    End If
                                                Next
                                                gulfstreamcl.GetDLSavings(i)


                                            End If
                                            ' Metrics are requested with the list index before i
                                            ' is changed just below.
                                            gulfstreamcl.GetDevice(i, 27)
                                            ' i is turned into a one-based number only for the
                                            ' status text, so list index 4 shows "Captured Device
                                            ' 5". It is not used as a list index after this point.
                                            i = i + 1
                                            mainForm.UpdateDiscovery("Captured Device " & i.ToString, False, False, False)
                                            ' strShortID holds the makoid for the naming form,
                                            ' which is either started here or reloaded with it.
                                            strShortID = makoid
                                            If nameDeviceThread.IsAlive = False Then 'Check if thread is running
                                                nameDeviceThread = New Thread(oThread) 'Initialization must be done each time a thread is started
                                                nameDeviceThread.Start()
                                                nameDeviceThread.IsBackground = True
                                            Else
                                                ' If the naming thread is still running, its form is
                                                ' reloaded with the new makoid through
                                                ' DeviceFormReload instead of a second thread being
                                                ' started.
                                                DeviceNameForm.DeviceFormReload.DynamicInvoke(strShortID, False)
                                            End If

                                        End If
                                    Else
                                        ' A known hex id with a different makoid has its makoid,
                                        ' type and firmware updated, and all of its settings are
                                        ' resent. A matching makoid skips straight to GetDevice(i,
                                        ' 27).
                                        If gulfstreamcl.DeviceList(i).MakoID <> makoid Then
                                            Beep()
                                            gulfstreamcl.DeviceList(i).MakoID = makoid
                                            gulfstreamcl.DeviceList(i).Type = type
                                            gulfstreamcl.DeviceList(i).Firmware = version
                                            gulfstreamcl.SendDeviceCapAck(i, 2, True)
                                            Thread.Sleep(100)
                                            mainForm.UpdateDiscovery("Replaced Device " & gulfstreamcl.DeviceList(i).DeviceID.ToString, False, False, False)
                                            If type < 7 Then
                                                gulfstreamcl.SendDevice(i, 5, False)
                                                gulfstreamcl.SendDevice(i, 7, False)
                                                gulfstreamcl.SendDevice(i, 9, False)
                                                gulfstreamcl.SendDevice(i, 11, False)
                                                If gulfstreamcl.DeviceList(i).Type = 1 Or gulfstreamcl.DeviceList(i).Type = 3 Then
                                                    For r = 0 To 2
                                                        gulfstreamcl.SendButton(i, r, 15)
                                                        If gulfstreamcl.DeviceList(i).buttonList(r).tap.BtnAction = 7 And gulfstreamcl.DeviceList(i).buttonList(r).tap.Toggle = True Then
                                                            gulfstreamcl.SendButton(i, r, 43)
                                                            gulfstreamcl.SendButton(i, r, 46)
                                                        End If
                                                    Next
                                                ElseIf gulfstreamcl.DeviceList(i).Type = 0 Or gulfstreamcl.DeviceList(i).Type = 2 Then
                                                    gulfstreamcl.SendButton(i, 0, 15)
                                                    If gulfstreamcl.DeviceList(i).buttonList(0).tap.BtnAction = 7 And gulfstreamcl.DeviceList(i).buttonList(0).tap.Toggle = True Then
                                                        gulfstreamcl.SendButton(i, 0, 43)
                                                        gulfstreamcl.SendButton(i, 0, 46)
                                                    End If
                                                End If
                                                If gulfstreamcl.DeviceList(i).SendThirdParty Then
                                                    AddThirdPartyToDevice(i)
                                                End If
                                                ' Scene loads are found by the unchanged hexid, so
                                                ' only their makoID needs updating before they are
                                                ' resent.
                                                For r = 0 To gulfstreamcl.SceneList.Count - 1
                                                    Dim pos As Integer = gulfstreamcl.deviceInScene(i, hexid, r, True)
                                                    If pos > -1 Then
                                                        gulfstreamcl.SceneList(r).loads(pos).makoID = makoid
                                                        gulfstreamcl.SendScene(pos, r, 22)
                                                        gulfstreamcl.SendScene(pos, r, 26)
                                                    End If
                                                Next
                                                ' Devices whose button taps point at this hexid get
                                                ' AddRemoteDevice(r, i, q) called for them, except
                                                ' for this device itself.
                                                For r = 0 To gulfstreamcl.DeviceList.Count - 1
                                                    If Not gulfstreamcl.DeviceList(r) Is Nothing Then

                                                        For q = 0 To gulfstreamcl.DeviceList(r).buttonList.Count - 1
                                                            If gulfstreamcl.DeviceList(r).buttonList(q).tap.RemoteID = hexid Then
                                                                If Not r = i Then
                                                                    gulfstreamcl.AddRemoteDevice(r, i, q)
                                                                End If
                                                            End If
                                                        Next
                                                    End If
                                                Next
                                                For r = 0 To gulfstreamcl.DeviceList.Count - 1
                                                    If Not gulfstreamcl.DeviceList(r) Is Nothing AndAlso (gulfstreamcl.DeviceList(r).Type = 42 Or gulfstreamcl.DeviceList(r).Type = 43) Then
                                                        gulfstreamcl.AddThirdPartyBinding(i, r)
                                                    End If
                                                Next
                                            ElseIf type = 8 Then
                                                gulfstreamcl.SendDevice(i, 5, False)
                                                gulfstreamcl.SendDevice(i, 7, False)
                                                gulfstreamcl.SendDevice(i, 9, False)
                                                gulfstreamcl.SendDevice(i, 11, False)
                                                For r = 0 To 7
                                                    gulfstreamcl.SendButton(i, r, 15)
                                                    If gulfstreamcl.DeviceList(i).buttonList(r).tap.BtnAction = 7 And gulfstreamcl.DeviceList(i).buttonList(r).tap.Toggle = True Then
                                                        gulfstreamcl.SendButton(i, r, 43)
                                                        gulfstreamcl.SendButton(i, r, 46)
                                                    End If
                                                Next
                                                If gulfstreamcl.DeviceList(i).SendThirdParty Then
                                                    AddThirdPartyToDevice(i)
                                                End If
                                                For r = 0 To gulfstreamcl.DeviceList.Count - 1
                                                    If Not gulfstreamcl.DeviceList(r) Is Nothing AndAlso (gulfstreamcl.DeviceList(r).Type = 42 Or gulfstreamcl.DeviceList(r).Type = 43) Then
                                                        gulfstreamcl.AddThirdPartyBinding(i, r)
                                                    End If
                                                Next
                                            ElseIf type = 42 Or type = 43 Then
                                                'send remora settings
                                                gulfstreamcl.SendThirdParty(i, 5)
                                                gulfstreamcl.SendThirdParty(i, 7)
                                                gulfstreamcl.SendThirdParty(i, 9)
                                                gulfstreamcl.SendThirdParty(i, 11)
                                                For r = 0 To gulfstreamcl.DeviceList.Count - 1
                                                    If Not gulfstreamcl.DeviceList(r) Is Nothing AndAlso gulfstreamcl.DeviceList(r).Type < 7 Then
                                                        gulfstreamcl.AddThirdPartyBinding(r, i)
                                                    End If
                                                Next
                                                For x = 0 To gulfstreamcl.SceneList.Count - 1
                                                    gulfstreamcl.SetAsciiSettings(i, x)
                                                Next

                                                ' Unlike the replace and condo paths, this path
                                                ' sends daylight-savings settings only inside the
                                                ' AstroCalculated test.
                                                If gulfstreamcl.DeviceList(i).location.AstroCalculated Then
                                                    gulfstreamcl.SetLocation(i)
                                                    gulfstreamcl.SetAstro(i)
                                                    gulfstreamcl.SetDLSavings(i)
                                                End If

                                                For r = 0 To gulfstreamcl.DeviceList(i).eventlist.Count - 1 'set all active events
                                                    If gulfstreamcl.DeviceList(i).eventlist(r).Active Then
                                                        gulfstreamcl.SendEvent(i, r)
                                                    End If
                                                Next
                                            End If

                                            ' As for a new capture, the naming form is opened or
                                            ' reloaded with this makoid.
                                            strShortID = makoid

                                            If nameDeviceThread.IsAlive = False Then 'Check if thread is running
                                                nameDeviceThread = New Thread(oThread) 'Initialization must be done each time a thread is started
                                                nameDeviceThread.Start()
                                                nameDeviceThread.IsBackground = True
                                            Else
                                                DeviceNameForm.DeviceFormReload.DynamicInvoke(strShortID, False)
                                            End If

                                            ' The project is saved only when CurrentFileName is
                                            ' not empty.
                                            If CurrentFileName <> "" Then
                                                SaveFile(False)
                                            End If

                                        End If
                                        ' GetDevice(i, 27) runs for every known hex id, whether or
                                        ' not its makoid changed.
                                        gulfstreamcl.GetDevice(i, 27)
                                    End If
                                End If
                                Exit Select
                            Case 6
                                'string started with vbcr vblf
                                'actual command at j=35

                                gulfstreamcl.RemoveCommand(makoid, commandid, False)
                                Dim change As Boolean = True
                                ' Case 6 carries a device's stored settings. The device is found
                                ' by makoid, and an unknown makoid stops after the waiting command
                                ' has been cleared.
                                Dim deviceid As Integer = gulfstreamcl.getDeviceID(makoid, 0)
                                Dim j As Integer = intStart + 35
                                If Not deviceid > -1 Then
                                    Exit Select
                                End If
                                ' The type is read first because it decides how the rest of the
                                ' payload is decoded. Two-byte fields in this file are high byte
                                ' first: Asc of the first character times 256 plus Asc of the
                                ' second, so codes 1 and 44 give 300.
                                gulfstreamcl.DeviceList(deviceid).Type = Asc(strIn.Substring(j + 24, 1)) * 256
                                gulfstreamcl.DeviceList(deviceid).Type = gulfstreamcl.DeviceList(deviceid).Type + Asc(strIn.Substring(j + 25, 1))


                                ' For types below 7 the payload holds, in order: preset at j,
                                ' minimum level at j+1, then two-byte dim rate, soft-on rate,
                                ' soft-off rate and timeout from j+2 to j+9, and a flag byte at
                                ' j+11. Byte j+10 is not read.
                                If gulfstreamcl.DeviceList(deviceid).Type < 7 Then
                                    gulfstreamcl.DeviceList(deviceid).MakoID = makoid
                                    gulfstreamcl.DeviceList(deviceid).PresetLevel = Asc(strIn.Substring(j, 1))
                                    gulfstreamcl.DeviceList(deviceid).MinLevel = Asc(strIn.Substring(j + 1, 1))
                                    gulfstreamcl.DeviceList(deviceid).DimRate = Asc(strIn.Substring(j + 2, 1)) * 256
                                    gulfstreamcl.DeviceList(deviceid).DimRate += Asc(strIn.Substring(j + 3, 1))
                                    gulfstreamcl.DeviceList(deviceid).SoftRateOn = Asc(strIn.Substring(j + 4, 1)) * 256
                                    gulfstreamcl.DeviceList(deviceid).SoftRateOn += Asc(strIn.Substring(j + 5, 1))
                                    gulfstreamcl.DeviceList(deviceid).SoftRateOff = Asc(strIn.Substring(j + 6, 1)) * 256
                                    gulfstreamcl.DeviceList(deviceid).SoftRateOff += Asc(strIn.Substring(j + 7, 1))
                                    gulfstreamcl.DeviceList(deviceid).Timeout = Asc(strIn.Substring(j + 8, 1)) * 256
                                    gulfstreamcl.DeviceList(deviceid).Timeout += Asc(strIn.Substring(j + 9, 1))
                                    ' Seven flags, Dimmer through SendThirdParty, are all taken
                                    ' from the one byte at j+11, using readbyte with indices 0 to
                                    ' 6.
                                    gulfstreamcl.DeviceList(deviceid).Dimmer = readbyte(Asc(strIn.Substring(j + 11, 1)), 0)
                                    gulfstreamcl.DeviceList(deviceid).SoftOn = readbyte(Asc(strIn.Substring(j + 11, 1)), 1)
                                    gulfstreamcl.DeviceList(deviceid).SoftOff = readbyte(Asc(strIn.Substring(j + 11, 1)), 2)
                                    gulfstreamcl.DeviceList(deviceid).DoubleTap = readbyte(Asc(strIn.Substring(j + 11, 1)), 3)
                                    gulfstreamcl.DeviceList(deviceid).KeypadEmulation = readbyte(Asc(strIn.Substring(j + 11, 1)), 4)
                                    gulfstreamcl.DeviceList(deviceid).UseMinLvl = readbyte(Asc(strIn.Substring(j + 11, 1)), 5)
                                    gulfstreamcl.DeviceList(deviceid).SendThirdParty = readbyte(Asc(strIn.Substring(j + 11, 1)), 6)
                                    ' Bytes j+12 and j+13 hold the floor and room ids. Bytes j+14
                                    ' to j+19 hold the LED and backlight levels, and j+20 and j+21
                                    ' hold the DeviceID.
                                    Dim floorid As Integer = Asc(strIn.Substring(j + 12, 1))
                                    Dim roomid As Integer = Asc(strIn.Substring(j + 13, 1))
                                    gulfstreamcl.DeviceList(deviceid).LEDDayOn = Asc(strIn.Substring(j + 14, 1))
                                    gulfstreamcl.DeviceList(deviceid).LEDDayOff = Asc(strIn.Substring(j + 15, 1))
                                    gulfstreamcl.DeviceList(deviceid).LEDNightOn = Asc(strIn.Substring(j + 16, 1))
                                    gulfstreamcl.DeviceList(deviceid).LEDNightOff = Asc(strIn.Substring(j + 17, 1))
                                    gulfstreamcl.DeviceList(deviceid).BacklightOn = Asc(strIn.Substring(j + 18, 1))
                                    gulfstreamcl.DeviceList(deviceid).BacklightOff = Asc(strIn.Substring(j + 19, 1))
                                    gulfstreamcl.DeviceList(deviceid).DeviceID = Asc(strIn.Substring(j + 20, 1)) * 256
                                    gulfstreamcl.DeviceList(deviceid).DeviceID += Asc(strIn.Substring(j + 21, 1))
                                    Dim activeid As Integer = Asc(strIn.Substring(j + 22, 1)) * 256
                                    activeid = activeid + Asc(strIn.Substring(j + 23, 1))
                                    ' numDevices is kept only if it is positive and larger than
                                    ' the reported active id; otherwise it takes the reported
                                    ' value. With numDevices 5 and an active id of 7 it becomes 7;
                                    ' with 9 and 7 it stays 9; with 0 it becomes the active id.
                                    If gulfstreamcl.prjSettObj.numDevices > 0 And gulfstreamcl.prjSettObj.numDevices > activeid Then
                                    Else
                                        gulfstreamcl.prjSettObj.numDevices = activeid
                                    End If
                                    ' Firmware is built as "a.b" from bytes j+26 and j+27, and the
                                    ' hex id comes from the 8 bytes starting at j+28.
                                    gulfstreamcl.DeviceList(deviceid).Firmware = Asc(strIn.Substring(j + 26, 1)).ToString & "."
                                    gulfstreamcl.DeviceList(deviceid).Firmware &= Asc(strIn.Substring(j + 27, 1)).ToString
                                    hexstring = ""
                                    For x = 0 To 7

                                        hexstring &= AddZeroes(Hex(Asc(strIn.Substring(j + 28 + x, 1))), 2)

                                    Next
                                    gulfstreamcl.DeviceList(deviceid).EmberID = hexstring
                                    ' Floor and room hashes are two-byte values at j+36 and j+38.
                                    ' They are stored on the device and later compared with the
                                    ' hashes already held for that floor and room.
                                    Dim floorhash As Integer = Asc(strIn.Substring(j + 36, 1)) * 256
                                    floorhash += Asc(strIn.Substring(j + 37, 1))
                                    Dim roomhash As Integer = Asc(strIn.Substring(j + 38, 1)) * 256
                                    roomhash += Asc(strIn.Substring(j + 39, 1))
                                    gulfstreamcl.DeviceList(deviceid).FloorHash = floorhash
                                    gulfstreamcl.DeviceList(deviceid).RoomHash = roomhash
                                    ' Floor id 0 means no floor: FloorID becomes -1 and change is
                                    ' set to False. A floor id not yet known is added with an
                                    ' empty name and the received hash, and GetDevice(deviceid,
                                    ' 10) is issued; case 10 fills in the name.
                                    If floorid = 0 Then
                                        change = False
                                        floorid = -1
                                        gulfstreamcl.DeviceList(deviceid).FloorID = -1
                                    ElseIf gulfstreamcl.getFloorID(floorid) = -1 Then
                                        gulfstreamcl.DeviceList(deviceid).FloorID = gulfstreamcl.AddFloor(floorid, "", floorhash)
                                        gulfstreamcl.GetDevice(deviceid, 10)
                                        change = False
                                    Else
                                        ' A floor that is already known sets change to True. It is
                                        ' checked against the received hash and its name is
                                        ' requested again while that name is still empty.
                                        change = True
                                        Dim flid As Integer = gulfstreamcl.getFloorID(floorid)
                                        gulfstreamcl.DeviceList(deviceid).FloorID = flid
                                        If Not floorhash = gulfstreamcl.FloorList(flid).Hash Then
                                            ' InsertError returns a slot in arrErrorReport. A
                                            ' negative slot means nothing is recorded. Floor
                                            ' mismatches use errorType 0, and room mismatches use
                                            ' errorType 1.
                                            Dim errorid As Integer = InsertError(arrErrorReport)
                                            If errorid >= 0 Then
                                                oErrObj = New errorObj
                                                oErrObj.errorObjID = deviceid
                                                oErrObj.errorItemID = flid
                                                oErrObj.errorSend = True
                                                oErrObj.errorType = 0
                                                oErrObj.errorMessage = "There are floor name inconsistencies with floor "
                                                arrErrorReport(errorid) = oErrObj
                                            End If
                                        End If
                                        If gulfstreamcl.FloorList(flid).Name = "" Then
                                            gulfstreamcl.GetDevice(deviceid, 10)
                                        End If

                                    End If
                                    ' Rooms follow the same pattern, using GetDevice(deviceid,
                                    ' 12), which case 12 answers. Room id 0 leaves change as the
                                    ' floor step set it; otherwise the room step's value replaces
                                    ' it.
                                    If roomid = 0 Then
                                        roomid = -1
                                        gulfstreamcl.DeviceList(deviceid).RoomID = -1
                                    ElseIf gulfstreamcl.getRoomID(roomid) = -1 Then
                                        gulfstreamcl.DeviceList(deviceid).RoomID = gulfstreamcl.AddRoom(roomid, gulfstreamcl.DeviceList(deviceid).FloorID, "", roomhash)
                                        gulfstreamcl.GetDevice(deviceid, 12)
                                        change = False
                                    Else
                                        change = True
                                        Dim roid As Integer = gulfstreamcl.getRoomID(roomid)
                                        gulfstreamcl.DeviceList(deviceid).RoomID = roid

                                        ' A known room is also checked against the floor decoded
                                        ' just above. When the room's stored FloorID differs from
                                        ' that floor, a floor-id error is recorded in addition to
                                        ' any name-hash error.
                                        If gulfstreamcl.RoomList(roid).FloorID <> gulfstreamcl.getFloorID(floorid) Then

                                            Dim errorid As Integer = InsertError(arrErrorReport)
                                            If errorid >= 0 Then
                                                oErrObj = New errorObj
                                                oErrObj.errorObjID = deviceid
                                                oErrObj.errorItemID = roid
                                                oErrObj.errorSend = True
                                                oErrObj.errorType = 1
                                                oErrObj.errorMessage = "There are floor id inconsistencies with room "
                                                arrErrorReport(errorid) = oErrObj
                                            End If
                                        End If

                                        If Not roomhash = gulfstreamcl.RoomList(roid).Hash Then
                                            Dim errorid As Integer = InsertError(arrErrorReport)
                                            If errorid >= 0 Then
                                                oErrObj = New errorObj
                                                oErrObj.errorObjID = deviceid
                                                oErrObj.errorItemID = roid
                                                oErrObj.errorSend = True
                                                oErrObj.errorType = 1
                                                oErrObj.errorMessage = "There are room name inconsistencies with room "
                                                arrErrorReport(errorid) = oErrObj
                                            End If
                                        End If
                                        If gulfstreamcl.RoomList(roid).Name = "" Then

                                            gulfstreamcl.GetDevice(deviceid, 12)
                                        End If
                                    End If
                                    ' The tree is regenerated only when change ends up True. Newly
                                    ' added floors and rooms wait for their name replies, and
                                    ' cases 10 and 12 regenerate the tree themselves.
                                    If change Then
                                        GenerateDevTree()
                                    End If
                                    ' After the settings are stored, the third-party table and
                                    ' button 0 are requested, along with buttons 1 and 2 for types
                                    ' 1 and 3. GetButton with code 16 pairs with case 17.
                                    gulfstreamcl.GetTPDeviceTable(deviceid)
                                    gulfstreamcl.GetButton(deviceid, 0, 16)
                                    If gulfstreamcl.DeviceList(deviceid).Type = 1 Or gulfstreamcl.DeviceList(deviceid).Type = 3 Then
                                        gulfstreamcl.GetButton(deviceid, 1, 16)
                                        gulfstreamcl.GetButton(deviceid, 2, 16)
                                    End If
                                    ' GetScene(0, deviceid, 24) starts the scene walk at index 0.
                                    ' Case 25 below clears command 24 and asks for the next chunk.
                                    gulfstreamcl.GetScene(0, deviceid, 24)

                                ElseIf gulfstreamcl.DeviceList(deviceid).Type = 8 Then
                                    ' Type 8 reads the same offsets but takes only the double-tap
                                    ' and third-party flags from j+11 and none of the dimmer
                                    ' fields. All eight of its buttons are requested afterwards.
                                    gulfstreamcl.DeviceList(deviceid).MakoID = makoid
                                    gulfstreamcl.DeviceList(deviceid).DoubleTap = readbyte(Asc(strIn.Substring(j + 11, 1)), 3)
                                    gulfstreamcl.DeviceList(deviceid).SendThirdParty = readbyte(Asc(strIn.Substring(j + 11, 1)), 6)
                                    Dim floorid As Integer = Asc(strIn.Substring(j + 12, 1))
                                    Dim roomid As Integer = Asc(strIn.Substring(j + 13, 1))
                                    gulfstreamcl.DeviceList(deviceid).LEDDayOn = Asc(strIn.Substring(j + 14, 1))
                                    gulfstreamcl.DeviceList(deviceid).LEDDayOff = Asc(strIn.Substring(j + 15, 1))
                                    gulfstreamcl.DeviceList(deviceid).LEDNightOn = Asc(strIn.Substring(j + 16, 1))
                                    gulfstreamcl.DeviceList(deviceid).LEDNightOff = Asc(strIn.Substring(j + 17, 1))
                                    gulfstreamcl.DeviceList(deviceid).BacklightOn = Asc(strIn.Substring(j + 18, 1))
                                    gulfstreamcl.DeviceList(deviceid).BacklightOff = Asc(strIn.Substring(j + 19, 1))
                                    gulfstreamcl.DeviceList(deviceid).DeviceID = Asc(strIn.Substring(j + 20, 1)) * 256
                                    gulfstreamcl.DeviceList(deviceid).DeviceID += Asc(strIn.Substring(j + 21, 1))
                                    Dim activeid As Integer = Asc(strIn.Substring(j + 22, 1)) * 256
                                    activeid = activeid + Asc(strIn.Substring(j + 23, 1))
                                    If gulfstreamcl.prjSettObj.numDevices > 0 And gulfstreamcl.prjSettObj.numDevices > activeid Then
                                    Else
                                        gulfstreamcl.prjSettObj.numDevices = activeid
                                    End If
                                    gulfstreamcl.DeviceList(deviceid).Firmware = Asc(strIn.Substring(j + 26, 1)).ToString & "."
                                    gulfstreamcl.DeviceList(deviceid).Firmware &= Asc(strIn.Substring(j + 27, 1)).ToString
                                    hexstring = ""
                                    For x = 0 To 7

                                        hexstring &= AddZeroes(Hex(Asc(strIn.Substring(j + 28 + x, 1))), 2)

                                    Next
                                    gulfstreamcl.DeviceList(deviceid).EmberID = hexstring
                                    Dim floorhash As Integer = Asc(strIn.Substring(j + 36, 1)) * 256
                                    floorhash += Asc(strIn.Substring(j + 37, 1))
                                    Dim roomhash As Integer = Asc(strIn.Substring(j + 38, 1)) * 256
                                    roomhash += Asc(strIn.Substring(j + 39, 1))
                                    gulfstreamcl.DeviceList(deviceid).FloorHash = floorhash
                                    gulfstreamcl.DeviceList(deviceid).RoomHash = roomhash
                                    If floorid = 0 Then
                                        change = False
                                        floorid = -1
                                        gulfstreamcl.DeviceList(deviceid).FloorID = -1
                                    ElseIf gulfstreamcl.getFloorID(floorid) = -1 Then
                                        gulfstreamcl.DeviceList(deviceid).FloorID = gulfstreamcl.AddFloor(floorid, "", floorhash)
                                        gulfstreamcl.GetDevice(deviceid, 10)
                                        change = False
                                    Else
                                        change = True
                                        Dim flid As Integer = gulfstreamcl.getFloorID(floorid)
                                        gulfstreamcl.DeviceList(deviceid).FloorID = flid
                                        If Not floorhash = gulfstreamcl.FloorList(flid).Hash Then
                                            Dim errorid As Integer = InsertError(arrErrorReport)
                                            If errorid >= 0 Then
                                                oErrObj = New errorObj
                                                oErrObj.errorObjID = deviceid
                                                oErrObj.errorItemID = flid
                                                oErrObj.errorSend = True
                                                oErrObj.errorType = 0
                                                oErrObj.errorMessage = "There are floor name inconsistencies with floor "
                                                arrErrorReport(errorid) = oErrObj
                                            End If
                                        End If
                                        If gulfstreamcl.FloorList(flid).Name = "" Then
                                            gulfstreamcl.GetDevice(deviceid, 10)
                                        End If

                                    End If
                                    If roomid = 0 Then
                                        roomid = -1
                                        gulfstreamcl.DeviceList(deviceid).RoomID = -1
                                    ElseIf gulfstreamcl.getRoomID(roomid) = -1 Then
                                        gulfstreamcl.DeviceList(deviceid).RoomID = gulfstreamcl.AddRoom(roomid, gulfstreamcl.DeviceList(deviceid).FloorID, "", roomhash)
                                        gulfstreamcl.GetDevice(deviceid, 12)
                                        change = False
                                    Else
                                        change = True
                                        Dim roid As Integer = gulfstreamcl.getRoomID(roomid)
                                        gulfstreamcl.DeviceList(deviceid).RoomID = roid

                                        If gulfstreamcl.RoomList(roid).FloorID <> gulfstreamcl.getFloorID(floorid) Then
                                            Dim errorid As Integer = InsertError(arrErrorReport)
                                            If errorid >= 0 Then
                                                oErrObj = New errorObj
                                                oErrObj.errorObjID = deviceid
                                                oErrObj.errorItemID = roid
                                                oErrObj.errorSend = True
                                                oErrObj.errorType = 1
                                                oErrObj.errorMessage = "There are floor id inconsistencies with room "
                                                arrErrorReport(errorid) = oErrObj
                                            End If
                                        End If

                                        If Not roomhash = gulfstreamcl.RoomList(roid).Hash Then
                                            Dim errorid As Integer = InsertError(arrErrorReport)
                                            If errorid >= 0 Then
                                                oErrObj = New errorObj
                                                oErrObj.errorObjID = deviceid
                                                oErrObj.errorItemID = roid
                                                oErrObj.errorSend = True
                                                oErrObj.errorType = 1
                                                oErrObj.errorMessage = "There are room name inconsistencies with room "
                                                arrErrorReport(errorid) = oErrObj
                                            End If
                                        End If
                                        If gulfstreamcl.RoomList(roid).Name = "" Then
                                            gulfstreamcl.GetDevice(deviceid, 12)
                                        End If
                                    End If
                                    If change Then
                                        GenerateDevTree()
                                    End If
                                    gulfstreamcl.GetTPDeviceTable(deviceid)
                                    For p = 0 To 7
                                        gulfstreamcl.GetButton(deviceid, p, 16)
                                    Next
                                ElseIf gulfstreamcl.DeviceList(deviceid).Type = 42 Or gulfstreamcl.DeviceList(deviceid).Type = 43 Then
                                    ' Types 42 and 43 use a different layout. Latitude and
                                    ' longitude are 6-character texts at j and j+6. j+12 holds the
                                    ' daylight-savings flag, j+13 the baud rate, j+14 a flag byte,
                                    ' j+15 the time zone and j+16 and j+17 the floor and room ids.
                                    gulfstreamcl.DeviceList(deviceid).MakoID = makoid

                                    ' Events and a location are created before the location fields
                                    ' are overwritten with the received values.
                                    gulfstreamcl.DeviceList(deviceid).CreateEvents()
                                    gulfstreamcl.DeviceList(deviceid).SetLocation()
                                    gulfstreamcl.DeviceList(deviceid).location.Latitude = strIn.Substring(j, 6)
                                    gulfstreamcl.DeviceList(deviceid).location.Longitude = strIn.Substring(j + 6, 6)
                                    gulfstreamcl.DeviceList(deviceid).location.UseDLSavings = Asc(strIn.Substring(j + 12, 1))
                                    gulfstreamcl.DeviceList(deviceid).BaudRate = Asc(strIn.Substring(j + 13, 1))
                                    ' Bit indices 0 and 1 of the byte at j+14 give TPCarriage and
                                    ' SendThirdParty.
                                    gulfstreamcl.DeviceList(deviceid).TPCarriage = readbyte(Asc(strIn.Substring(j + 14, 1)), 0)
                                    gulfstreamcl.DeviceList(deviceid).SendThirdParty = readbyte(Asc(strIn.Substring(j + 14, 1)), 1)
                                    gulfstreamcl.DeviceList(deviceid).location.TimeZone = Asc(strIn.Substring(j + 15, 1))
                                    Dim floorid As Integer = Asc(strIn.Substring(j + 16, 1))
                                    Dim roomid As Integer = Asc(strIn.Substring(j + 17, 1))
                                    ' DeviceID is at j+18 and the active count at j+20. Firmware,
                                    ' hex id and hashes share the offsets used by the other types.
                                    gulfstreamcl.DeviceList(deviceid).DeviceID = Asc(strIn.Substring(j + 18, 1)) * 256
                                    gulfstreamcl.DeviceList(deviceid).DeviceID += Asc(strIn.Substring(j + 19, 1))
                                    Dim timezone As Integer = gulfstreamcl.DeviceList(deviceid).location.TimeZone
                                    ' Astro times are computed only when neither coordinate is
                                    ' "000000". Each coordinate is one hemisphere letter, three
                                    ' degree digits and two minute digits, so "N04030" gives 40
                                    ' degrees and 30 minutes.
                                    If Not gulfstreamcl.DeviceList(deviceid).location.Latitude = "000000" And Not gulfstreamcl.DeviceList(deviceid).location.Longitude = "000000" Then
                                        Dim isWest As Boolean
                                        Dim isSouth As Boolean
                                        LatDegrees = CInt(gulfstreamcl.DeviceList(deviceid).location.Latitude.Substring(1, 3))
                                        LatMinutes = CInt(gulfstreamcl.DeviceList(deviceid).location.Latitude.Substring(4, 2))
                                        LonDegrees = CInt(gulfstreamcl.DeviceList(deviceid).location.Longitude.Substring(1, 3))
                                        LonMinutes = CInt(gulfstreamcl.DeviceList(deviceid).location.Longitude.Substring(4, 2))

                                        ' Only "W" on the longitude and "S" on the latitude set
                                        ' the flags; any other first letter counts as east or
                                        ' north.
                                        If gulfstreamcl.DeviceList(deviceid).location.Longitude.Substring(0, 1) = "W" Then
                                            isWest = True
                                        Else
                                            isWest = False
                                        End If
                                        If gulfstreamcl.DeviceList(deviceid).location.Latitude.Substring(0, 1) = "S" Then
                                            isSouth = True
                                        Else
                                            isSouth = False
                                        End If
                                        gulfstreamcl.DeviceList(deviceid).location.CalcAstro(timezone, LatDegrees, LatMinutes, LonDegrees, LonMinutes, isWest, isSouth)

                                    End If
                                    Dim activeid As Integer = Asc(strIn.Substring(j + 20, 1)) * 256
                                    activeid = activeid + Asc(strIn.Substring(j + 21, 1))
                                    ' Here the active count is compared with MaxDeviceCount, not
                                    ' with numDevices, before it overwrites numDevices.
                                    If gulfstreamcl.MaxDeviceCount > 0 And gulfstreamcl.MaxDeviceCount > activeid Then
                                    Else
                                        gulfstreamcl.prjSettObj.numDevices = activeid
                                    End If
                                    gulfstreamcl.DeviceList(deviceid).Firmware = Asc(strIn.Substring(j + 26, 1)).ToString & "."
                                    gulfstreamcl.DeviceList(deviceid).Firmware &= Asc(strIn.Substring(j + 27, 1)).ToString
                                    hexstring = ""
                                    For x = 0 To 7

                                        hexstring &= AddZeroes(Hex(Asc(strIn.Substring(j + 28 + x, 1))), 2)

                                    Next
                                    gulfstreamcl.DeviceList(deviceid).EmberID = hexstring
                                    Dim floorhash As Integer = Asc(strIn.Substring(j + 36, 1)) * 256
                                    floorhash += Asc(strIn.Substring(j + 37, 1))
                                    Dim roomhash As Integer = Asc(strIn.Substring(j + 38, 1)) * 256
                                    roomhash += Asc(strIn.Substring(j + 39, 1))
                                    gulfstreamcl.DeviceList(deviceid).FloorHash = floorhash
                                    gulfstreamcl.DeviceList(deviceid).RoomHash = roomhash
                                    ' For these types, floor id 0 sets change to True before the
                                    ' room step runs.
                                    If floorid = 0 Then
                                        change = True
                                        floorid = -1
                                        gulfstreamcl.DeviceList(deviceid).FloorID = -1
                                    ElseIf gulfstreamcl.getFloorID(floorid) = -1 Then
                                        gulfstreamcl.DeviceList(deviceid).FloorID = gulfstreamcl.AddFloor(floorid, "", floorhash)
                                        gulfstreamcl.GetDevice(deviceid, 10)
                                        change = False
                                    Else
                                        change = True
                                        Dim flid As Integer = gulfstreamcl.getFloorID(floorid)
                                        gulfstreamcl.DeviceList(deviceid).FloorID = flid
                                        If Not floorhash = gulfstreamcl.FloorList(flid).Hash Then
                                            Dim errorid As Integer = InsertError(arrErrorReport)
                                            If errorid >= 0 Then
                                                oErrObj = New errorObj
                                                oErrObj.errorObjID = deviceid
                                                oErrObj.errorItemID = flid
                                                oErrObj.errorSend = True
                                                oErrObj.errorType = 0
                                                oErrObj.errorMessage = "There are floor name inconsistencies with floor "
                                                arrErrorReport(errorid) = oErrObj
                                            End If
                                        End If
                                        If gulfstreamcl.FloorList(flid).Name = "" Then
                                            gulfstreamcl.GetDevice(deviceid, 10)
                                        End If

                                    End If
                                    If roomid = 0 Then
                                        roomid = -1
                                        gulfstreamcl.DeviceList(deviceid).RoomID = -1
                                    ElseIf gulfstreamcl.getRoomID(roomid) = -1 Then
                                        gulfstreamcl.DeviceList(deviceid).RoomID = gulfstreamcl.AddRoom(roomid, gulfstreamcl.DeviceList(deviceid).FloorID, "", roomhash)
                                        gulfstreamcl.GetDevice(deviceid, 12)
                                        change = False
                                    Else
                                        change = True
                                        Dim roid As Integer = gulfstreamcl.getRoomID(roomid)
                                        gulfstreamcl.DeviceList(deviceid).RoomID = roid

                                        If gulfstreamcl.RoomList(roid).FloorID <> gulfstreamcl.getFloorID(floorid) Then
                                            Dim errorid As Integer = InsertError(arrErrorReport)
                                            If errorid >= 0 Then
                                                oErrObj = New errorObj
                                                oErrObj.errorObjID = deviceid
                                                oErrObj.errorItemID = roid
                                                oErrObj.errorSend = True
                                                oErrObj.errorType = 1
                                                oErrObj.errorMessage = "There are floor id inconsistencies with room "
                                                arrErrorReport(errorid) = oErrObj
                                            End If
                                        End If

                                        If Not roomhash = gulfstreamcl.RoomList(roid).Hash Then
                                            Dim errorid As Integer = InsertError(arrErrorReport)
                                            If errorid >= 0 Then
                                                oErrObj = New errorObj
                                                oErrObj.errorObjID = deviceid
                                                oErrObj.errorItemID = roid
                                                oErrObj.errorSend = True
                                                oErrObj.errorType = 1
                                                oErrObj.errorMessage = "There are room name inconsistencies with room "
                                                arrErrorReport(errorid) = oErrObj
                                            End If
                                        End If
                                        If gulfstreamcl.RoomList(roid).Name = "" Then

                                            gulfstreamcl.GetDevice(deviceid, 12)
                                        End If
                                    End If
                                    ' Daylight savings, location and events are then requested.
                                    ' GetAllEvents(deviceid, 0) starts the event walk that case
                                    ' 265 continues, and that walk ends by starting the
                                    ' ASCII-settings walk of case 271.
                                    gulfstreamcl.GetDLSavings(deviceid)
                                    gulfstreamcl.GetLocation(deviceid)
                                    gulfstreamcl.GetAllEvents(deviceid, 0)
                                    If change Then
                                        GenerateDevTree()
                                    End If


                                End If
                                Exit Select
                            Case 8

                                'string started with vbcr vblf
                                'actual command at j=35

                                If gulfstreamcl.getDeviceID(makoid, 0) = -1 Then

                                    ' version is never assigned, so AddDevice receives its default
                                    ' of 0.
                                    Dim version As Integer
                                    ' Case 8 carries a device name. For an unknown makoid, a type
                                    ' 1 entry with no hex id is added. For a known makoid, the
                                    ' reply only clears its waiting command.
                                    Dim result As Integer = gulfstreamcl.AddDevice(makoid, "", 1, True, version, False)
                                    Dim j As Integer = intStart + 35

                                    If result > -1 Then
                                        gulfstreamcl.prjSettObj.numDevices += 1
                                        intDone = 0
                                        ' The name is the 32 characters at j, trimmed of spaces
                                        ' and then of character code 0 padding.
                                        gulfstreamcl.DeviceList(result).Name = strIn.Substring(j, 32)
                                        gulfstreamcl.DeviceList(result).Name = gulfstreamcl.DeviceList(result).Name.Trim(" ")
                                        gulfstreamcl.DeviceList(result).Name = gulfstreamcl.DeviceList(result).Name.Trim(Chr(0))

                                        ' The tree node is added only when mainForm exists, and
                                        ' any exception from AddDevToTree is ignored.
                                        If Not mainForm Is Nothing Then

                                            Try
                                                AddDevToTree(result, -1, -1, False)
                                            Catch ex As Exception
                                            End Try
                                        End If
                                    End If

                                    ' Outside report-in mode, metrics and settings are requested.
                                    ' Case 6 clears waiting command 6 and replaces the type 1
                                    ' placeholder with the reported type.
                                    If Not GlobalData.ReportIn Then
                                        gulfstreamcl.GetDevice(result, 27)
                                        gulfstreamcl.GetDevice(result, 6)
                                    End If
                                Else
                                    ' An already known makoid only has its waiting command
                                    ' cleared.
                                    gulfstreamcl.RemoveCommand(makoid, commandid, False)

                                End If
                                Exit Select

                            ' Case 10 stores a 32-character floor name, trimmed of character code
                            ' 0 and then spaces, into the FloorList entry that case 6 assigned to
                            ' the device. A device whose FloorID is -1 makes the index fail, and
                            ' the outer Catch reports it.
                            Case 10
                                gulfstreamcl.RemoveCommand(makoid, commandid, False)
                                Dim deviceid As Integer = gulfstreamcl.getDeviceID(makoid, 0)
                                Dim j As Integer = intStart + 35
                                If Not deviceid > -1 Then
                                    Exit Select
                                End If
                                Dim floorid As Integer = gulfstreamcl.DeviceList(deviceid).FloorID
                                Dim floorname As String = strIn.Substring(j, 32)
                                floorname = floorname.Trim(Chr(0))
                                floorname = floorname.Trim(" ")

                                gulfstreamcl.FloorList(floorid).Name = floorname
                                GenerateDevTree()

                                Exit Select
                            ' Case 12 does the same for room names, writing to the RoomList entry
                            ' given by the device's RoomID.
                            Case 12
                                gulfstreamcl.RemoveCommand(makoid, commandid, False)
                                Dim deviceid As Integer = gulfstreamcl.getDeviceID(makoid, 0)
                                Dim j As Integer = intStart + 35
                                If Not deviceid > -1 Then
                                    Exit Select
                                End If
                                Dim roomid As Integer = gulfstreamcl.DeviceList(deviceid).RoomID
                                Dim roomname As String = strIn.Substring(j, 32)
                                roomname = roomname.Trim(Chr(0))
                                roomname = roomname.Trim(" ")
                                gulfstreamcl.RoomList(roomid).Name = roomname
                                GenerateDevTree()

                                Exit Select
                            ' Case 17 carries one button's configuration. Byte j is the button
                            ' index, j+1 the tap action and j+3 the double-tap action. Only
                            ' waiting command 16 is cleared, whatever the reply.
                            Case 17
                                Dim deviceid As Integer = gulfstreamcl.getDeviceID(makoid, 0)
                                gulfstreamcl.RemoveCommand(makoid, 16, False)
                                Dim buttonid As Integer
                                If deviceid > -1 Then
                                    Dim j As Integer = intStart + 35
                                    ' The button index is used directly into buttonList. A value
                                    ' outside the device's button count throws and ends up in the
                                    ' outer Catch.
                                    buttonid = Asc(strIn.Substring(j, 1))
                                    gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).tap.BtnAction = Asc(strIn.Substring(j + 1, 1))
                                    gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.BtnAction = Asc(strIn.Substring(j + 3, 1))
                                    ' The tap RemoteID depends on the action. 0 clears it to 0. 1
                                    ' to 3 point at the device's own EmberID. 4 to 6 read an
                                    ' 8-byte hex id at j+4. 7 and above read a 16-bit value at
                                    ' j+4.
                                    If gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).tap.BtnAction = 0 Then
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).tap.RemoteID = 0

                                    ElseIf gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).tap.BtnAction = 1 Or gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).tap.BtnAction = 2 Or gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).tap.BtnAction = 3 Then
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).tap.RemoteID = gulfstreamcl.DeviceList(deviceid).EmberID

                                    ElseIf gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).tap.BtnAction < 7 Then
                                        hexstring = ""
                                        For x = 0 To 7

                                            hexstring &= AddZeroes(Hex(Asc(strIn.Substring(j + 4 + x, 1))), 2)

                                        Next
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).tap.RemoteID = hexstring
                                    Else
                                        Dim deviceremoteid As Integer = Asc(strIn.Substring(j + 4, 1)) * 256
                                        deviceremoteid = deviceremoteid + Asc(strIn.Substring(j + 5, 1))
                                        ' Bit 14 (value 16384) marks day mode and bit 15 (32768)
                                        ' marks night mode; the flag is stripped before storing.
                                        ' So 16389 sets ActivateDayMode and stores "&H5". If both
                                        ' bits are set, only bit 14 is handled and 32768 stays in
                                        ' the value.
                                        If ReadBit(deviceremoteid, 14) Then
                                            gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).tap.ActivateDayMode = True
                                            deviceremoteid = deviceremoteid - 16384
                                        ElseIf ReadBit(deviceremoteid, 15) Then
                                            gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).tap.ActivateNightMode = True
                                            deviceremoteid = deviceremoteid - 32768
                                        End If
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).tap.RemoteID = "&H" & Hex(deviceremoteid)
                                    End If
                                    ' Actions 0 to 6 count as loads and higher actions do not.
                                    If gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).tap.BtnAction > 6 Then
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).tap.Load = False
                                    Else
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).tap.Load = True
                                    End If

                                    ' Tap action 7 sets Toggle and requests the activation and
                                    ' deactivation masks with codes 44 and 47. Cases 45 and 48
                                    ' clear those codes and fill the masks.
                                    If gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).tap.BtnAction = 7 Then
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).tap.Toggle = True
                                        gulfstreamcl.GetButton(deviceid, buttonid, 44)
                                        gulfstreamcl.GetButton(deviceid, buttonid, 47)


                                    Else
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).tap.Toggle = False

                                    End If
                                    ' Level and rate offsets depend on the action: 3 reads j+4 to
                                    ' j+7, 6 reads j+12 to j+15, and 9 reads j+6 to j+9. Actions 7
                                    ' and 10 read only a scene timeout at j+6 and j+7.
                                    If gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).tap.BtnAction = 3 Then
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).tap.Level = Asc(strIn.Substring(j + 4, 1)) * 256
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).tap.Level += Asc(strIn.Substring(j + 5, 1))
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).tap.Rate = Asc(strIn.Substring(j + 6, 1)) * 256
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).tap.Rate += Asc(strIn.Substring(j + 7, 1))
                                    ElseIf gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).tap.BtnAction = 6 Then
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).tap.Level = Asc(strIn.Substring(j + 12, 1)) * 256
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).tap.Level += Asc(strIn.Substring(j + 13, 1))
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).tap.Rate = Asc(strIn.Substring(j + 14, 1)) * 256
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).tap.Rate += Asc(strIn.Substring(j + 15, 1))
                                    ElseIf gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).tap.BtnAction = 9 Then
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).tap.Level = Asc(strIn.Substring(j + 6, 1)) * 256
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).tap.Level += Asc(strIn.Substring(j + 7, 1))
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).tap.Rate = Asc(strIn.Substring(j + 8, 1)) * 256
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).tap.Rate += Asc(strIn.Substring(j + 9, 1))
                                    ElseIf gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).tap.BtnAction = 7 Or gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).tap.BtnAction = 10 Then 'toggle
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).tap.SceneTimeout = Asc(strIn.Substring(j + 6, 1)) * 256
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).tap.SceneTimeout += Asc(strIn.Substring(j + 7, 1))

                                    End If

                                    ' Double-tap fields sit 12 bytes after the matching tap
                                    ' fields, so the id starts at j+16. Action 1 matches the
                                    ' earlier branch first and gets 0, so only actions 2 and 3
                                    ' reach the own-EmberID branch.
                                    If gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.BtnAction = 0 Then
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.RemoteID = 0

                                    ElseIf gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.BtnAction = 1 Then

                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.RemoteID = 0
                                    ElseIf gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.BtnAction = 1 Or gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.BtnAction = 2 Or gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.BtnAction = 3 Then
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.RemoteID = gulfstreamcl.DeviceList(deviceid).EmberID

                                    ElseIf gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.BtnAction < 7 Then
                                        hexstring = ""
                                        Dim strindex As Integer = 16
                                        For x = 0 To 7

                                            hexstring &= AddZeroes(Hex(Asc(strIn.Substring(j + strindex + x, 1))), 2)

                                        Next
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.RemoteID = hexstring
                                    Else
                                        Dim deviceremoteid As Integer = Asc(strIn.Substring(j + 16, 1)) * 256
                                        deviceremoteid = deviceremoteid + Asc(strIn.Substring(j + 17, 1))
                                        If ReadBit(deviceremoteid, 14) Then
                                            gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.ActivateDayMode = True
                                            deviceremoteid = deviceremoteid - 16384
                                        ElseIf ReadBit(deviceremoteid, 15) Then
                                            gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.ActivateNightMode = True
                                            deviceremoteid = deviceremoteid - 32768
                                        End If
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.RemoteID = "&H" & Hex(deviceremoteid)


                                    End If
                                    If gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.BtnAction > 6 Then
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.Load = False
                                    Else
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.Load = True
                                    End If
                                    ' Double-tap action 7 sets Toggle but, unlike the tap,
                                    ' requests no masks.
                                    If gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.BtnAction = 7 Then
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.Toggle = True

                                    Else
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.Toggle = False

                                    End If
                                    If gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.BtnAction = 3 Then
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.Level = Asc(strIn.Substring(j + 16, 1)) * 256
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.Level += Asc(strIn.Substring(j + 17, 1))
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.Rate = Asc(strIn.Substring(j + 18, 1)) * 256
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.Rate += Asc(strIn.Substring(j + 19, 1))
                                    ElseIf gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.BtnAction = 6 Then
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.Level = Asc(strIn.Substring(j + 24, 1)) * 256
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.Level += Asc(strIn.Substring(j + 25, 1))
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.Rate = Asc(strIn.Substring(j + 26, 1)) * 256
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.Rate += Asc(strIn.Substring(j + 27, 1))
                                    ElseIf gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.BtnAction = 9 Then
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.Level = Asc(strIn.Substring(j + 18, 1)) * 256
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.Level += Asc(strIn.Substring(j + 19, 1))
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.Rate = Asc(strIn.Substring(j + 20, 1)) * 256
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.Rate += Asc(strIn.Substring(j + 21, 1))
                                    ElseIf gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.BtnAction = 7 Or gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.BtnAction = 10 Then
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.SceneTimeout = Asc(strIn.Substring(j + 18, 1)) * 256
                                        gulfstreamcl.DeviceList(deviceid).buttonList(buttonid).doubletap.SceneTimeout += Asc(strIn.Substring(j + 19, 1))
                                    End If

                                End If
                                ' The form refresh below uses buttonid, which is set only when the
                                ' device was found, so an unknown makoid leaves here.
                                If Not deviceid > -1 Then
                                    Exit Select
                                End If

                                ' The UI refresh waits for the last button. Types 1 and 3 update
                                ' the device form only after button 2, types 0 and 2 after any
                                ' button, and type 8 after button 7, which releases
                                ' reportinwaithandle in report-in mode.
                                If gulfstreamcl.DeviceList(deviceid).Type = 1 Or gulfstreamcl.DeviceList(deviceid).Type = 3 Then
                                    If buttonid = 2 And Not CurrentForm Is Nothing Then
                                        If (CurrentForm Is deviceForm = True) And CurrentDevice = deviceid Then
                                            deviceForm.UpdateDeviceForm(deviceid)
                                        End If
                                    End If
                                ElseIf gulfstreamcl.DeviceList(deviceid).Type = 0 Or gulfstreamcl.DeviceList(deviceid).Type = 2 Then
                                    If Not CurrentForm Is Nothing Then
                                        If (CurrentForm Is deviceForm = True) And CurrentDevice = deviceid Then
                                            deviceForm.UpdateDeviceForm(deviceid)
                                        End If
                                    End If
                                ElseIf gulfstreamcl.DeviceList(deviceid).Type = 8 Then
                                    If buttonid = 7 Then
                                        Try
                                            If Not mainForm Is Nothing AndAlso GlobalData.ReportIn Then
                                                reportinwaithandle.Set()
                                            End If
                                        Catch ex As Exception

                                        End Try
                                    End If

                                End If
                                Exit Select
                            Case 21
                                Dim temphash As Integer
                                Dim hashstart As Integer = intStart + 35
                                ' Case 21 carries a scene name and the device's settings in that
                                ' scene. The name is 20 characters at hashstart, followed by
                                ' two-byte values for scene hash, brightness, fade time and delay.
                                gulfstreamcl.RemoveCommand(makoid, 20, False)
                                Dim scenename As String = strIn.Substring(hashstart, 20)
                                scenename = scenename.Trim(" ")
                                scenename = scenename.Trim(Chr(0))
                                Dim deviceid As Integer = gulfstreamcl.getDeviceID(makoid, 0)
                                temphash = Asc(strIn.Substring(hashstart + 20, 1)) * 256
                                temphash = temphash + Asc(strIn.Substring(hashstart + 21, 1))
                                ' The scene is found by hash. A known scene with a known device is
                                ' renamed, and the device is then either added or its existing
                                ' load updated.
                                Dim sceneid As Integer = gulfstreamcl.getSceneID(temphash)
                                If sceneid > -1 And deviceid > -1 Then
                                    gulfstreamcl.SceneList(sceneid).Name = scenename
                                    Dim position As Integer
                                    If gulfstreamcl.deviceInScene(deviceid, gulfstreamcl.DeviceList(deviceid).EmberID, sceneid, True) = -1 Then 'if device is not already in scene
                                        Dim brightness As Integer = Asc(strIn.Substring(hashstart + 22, 1)) * 256
                                        brightness = brightness + Asc(strIn.Substring(hashstart + 23, 1))
                                        Dim fadetime As Integer = Asc(strIn.Substring(hashstart + 24, 1)) * 256
                                        fadetime = fadetime + Asc(strIn.Substring(hashstart + 25, 1))
                                        Dim delay As Integer = Asc(strIn.Substring(hashstart + 26, 1)) * 256
                                        delay = delay + Asc(strIn.Substring(hashstart + 27, 1))
                                        position = gulfstreamcl.SceneList(sceneid).AddDevice(deviceid, gulfstreamcl.DeviceList(deviceid), brightness, fadetime, delay)
                                    Else
                                        ' Only the first load with this DeviceID is updated; the
                                        ' loop then exits.
                                        For j = 0 To gulfstreamcl.SceneList(sceneid).loads.Count - 1
                                            If Not gulfstreamcl.SceneList(sceneid).loads(j) Is Nothing AndAlso gulfstreamcl.SceneList(sceneid).loads(j).DeviceID = deviceid Then
                                                gulfstreamcl.SceneList(sceneid).loads(j).Level = Asc(strIn.Substring(hashstart + 22, 1)) * 256
                                                gulfstreamcl.SceneList(sceneid).loads(j).Level += Asc(strIn.Substring(hashstart + 23, 1))
                                                gulfstreamcl.SceneList(sceneid).loads(j).FadeRate = Asc(strIn.Substring(hashstart + 24, 1)) * 256
                                                gulfstreamcl.SceneList(sceneid).loads(j).FadeRate += Asc(strIn.Substring(hashstart + 25, 1))
                                                gulfstreamcl.SceneList(sceneid).loads(j).Delay = Asc(strIn.Substring(hashstart + 26, 1)) * 256
                                                gulfstreamcl.SceneList(sceneid).loads(j).Delay += Asc(strIn.Substring(hashstart + 27, 1))
                                                Exit For
                                            End If
                                        Next
                                    End If
                                ElseIf deviceid > -1 Then 'new scene
                                    'add scene and device

                                    sceneid = gulfstreamcl.AddScene(False, temphash)
                                    ' For an unknown scene with a known device, AddScene(False,
                                    ' hash) creates the scene; it is then named and the device is
                                    ' added with the received values. An unknown device changes no
                                    ' scene.
                                    If sceneid > -1 Then
                                        gulfstreamcl.SceneList(sceneid).Name = scenename
                                        Dim brightness As Integer = Asc(strIn.Substring(hashstart + 22, 1)) * 256
                                        brightness = brightness + Asc(strIn.Substring(hashstart + 23, 1))
                                        Dim fadetime As Integer = Asc(strIn.Substring(hashstart + 24, 1)) * 256
                                        fadetime = fadetime + Asc(strIn.Substring(hashstart + 25, 1))
                                        Dim delay As Integer = Asc(strIn.Substring(hashstart + 26, 1)) * 256
                                        delay = delay + Asc(strIn.Substring(hashstart + 27, 1))
                                        Dim position As Integer = gulfstreamcl.SceneList(sceneid).AddDevice(deviceid, gulfstreamcl.DeviceList(deviceid), brightness, fadetime, delay)
                                    End If
                                End If
                                ' The scene tree is rebuilt for every case 21 reply, even one that
                                ' changed nothing.
                                GenerateSceneTree()
                                Exit Select
                            Case 25

                                'string started with vbcr vblf
                                Dim j As Integer = intStart + 35
                                ' Case 25 carries a chunk of up to four scene entries for a
                                ' device, 10 bytes each starting at j+2. Only waiting command 24
                                ' is cleared.
                                gulfstreamcl.RemoveCommand(makoid, 24, False)

                                Dim i As Integer = gulfstreamcl.getDeviceID(makoid, 0)
                                Dim sceneid As Integer
                                Dim temphash As Integer
                                ' The two bytes at j give the index to request next; the walk
                                ' stops at 255.
                                Dim numscenes As Integer = Asc(strIn.Substring(j, 1)) * 256
                                numscenes = Asc(strIn.Substring(j + 1, 1)) + numscenes
                                For x As Integer = 0 To 3


                                    ' z = x * 10 selects the entry, so entry 2 reads its scene
                                    ' hash at j+24 and j+25.
                                    Dim z As Integer = x * 10

                                    temphash = Asc(strIn.Substring(j + 2 + z, 1)) * 256
                                    temphash = temphash + Asc(strIn.Substring(j + 3 + z, 1))

                                    ' Each entry holds a name hash, the scene hash used for
                                    ' lookup, brightness, fade time and delay. A scene hash of 0
                                    ' marks an empty slot, which is skipped.
                                    Dim scenehash As Integer = Asc(strIn.Substring(j + 4 + z, 1)) * 256
                                    scenehash = scenehash + Asc(strIn.Substring(j + 5 + z, 1))
                                    If scenehash > 0 Then

                                        sceneid = gulfstreamcl.getSceneID(scenehash)
                                        ' An unknown scene is created with the scene hash, after
                                        ' which its Hash is overwritten with the name hash. The
                                        ' device is added, and GetScene with code 20 asks for the
                                        ' name, which case 21 supplies.
                                        If sceneid = -1 And i > -1 Then
                                            sceneid = gulfstreamcl.AddScene(False, scenehash)
                                            If sceneid > -1 Then
                                                gulfstreamcl.SceneList(sceneid).Hash = temphash
                                                Dim brightness As Integer = Asc(strIn.Substring(j + 6 + z, 1)) * 256
                                                brightness = brightness + Asc(strIn.Substring(j + 7 + z, 1))
                                                Dim fadetime As Integer = Asc(strIn.Substring(j + 8 + z, 1)) * 256
                                                fadetime = fadetime + Asc(strIn.Substring(j + 9 + z, 1))
                                                Dim delay As Integer = Asc(strIn.Substring(j + 10 + z, 1)) * 256
                                                delay = delay + Asc(strIn.Substring(j + 11 + z, 1))
                                                Dim position As Integer = gulfstreamcl.SceneList(sceneid).AddDevice(i, gulfstreamcl.DeviceList(i), brightness, fadetime, delay)
                                                gulfstreamcl.GetScene(sceneid, i, 20)
                                            End If
                                        ElseIf i > -1 AndAlso gulfstreamcl.SceneList(sceneid).Name = "@$PS" Then
                                            ' Scenes named "@$PS", which case 271 creates as
                                            ' placeholders, are filled in the same way as newly
                                            ' created scenes.
                                            If sceneid > -1 Then
                                                gulfstreamcl.SceneList(sceneid).Hash = temphash
                                                Dim brightness As Integer = Asc(strIn.Substring(j + 6 + z, 1)) * 256
                                                brightness = brightness + Asc(strIn.Substring(j + 7 + z, 1))
                                                Dim fadetime As Integer = Asc(strIn.Substring(j + 8 + z, 1)) * 256
                                                fadetime = fadetime + Asc(strIn.Substring(j + 9 + z, 1))
                                                Dim delay As Integer = Asc(strIn.Substring(j + 10 + z, 1)) * 256
                                                delay = delay + Asc(strIn.Substring(j + 11 + z, 1))
                                                Dim position As Integer = gulfstreamcl.SceneList(sceneid).AddDevice(i, gulfstreamcl.DeviceList(i), brightness, fadetime, delay)
                                                gulfstreamcl.GetScene(sceneid, i, 20)
                                            End If
                                        ElseIf i > -1 Then
                                            ' For an existing scene with an index above 2, a
                                            ' mismatched name hash records an error of type 2. The
                                            ' device is added only if it is not in the scene yet,
                                            ' and an existing load is left unchanged.
                                            If Not temphash = gulfstreamcl.SceneList(sceneid).Hash And sceneid > 2 Then
                                                Dim errorid As Integer = InsertError(arrErrorReport)
                                                If errorid >= 0 Then
                                                    oErrObj = New errorObj
                                                    oErrObj.errorObjID = i
                                                    oErrObj.errorItemID = sceneid
                                                    oErrObj.errorSend = True
                                                    oErrObj.errorType = 2
                                                    oErrObj.errorMessage = "There are scene name inconsistencies with scene "
                                                    arrErrorReport(errorid) = oErrObj
                                                End If
                                            End If
                                            If gulfstreamcl.deviceInScene(i, gulfstreamcl.DeviceList(i).EmberID, sceneid, True) = -1 Then 'if device is not already in scene
                                                Dim brightness As Integer = Asc(strIn.Substring(j + 6 + z, 1)) * 256
                                                brightness = brightness + Asc(strIn.Substring(j + 7 + z, 1))
                                                Dim fadetime As Integer = Asc(strIn.Substring(j + 8 + z, 1)) * 256
                                                fadetime = fadetime + Asc(strIn.Substring(j + 9 + z, 1))
                                                Dim delay As Integer = Asc(strIn.Substring(j + 10 + z, 1)) * 256
                                                delay = delay + Asc(strIn.Substring(j + 11 + z, 1))
                                                Dim position As Integer = gulfstreamcl.SceneList(sceneid).AddDevice(i, gulfstreamcl.DeviceList(i), brightness, fadetime, delay)
                                            End If
                                        End If

                                    End If
                                Next

                                ' A next index below 255, with a known device, requests the
                                ' following chunk. An index of 255, or an unknown device, ends the
                                ' walk and releases reportinwaithandle in report-in mode.
                                If numscenes < 255 And Not i = -1 Then
                                    gulfstreamcl.GetScene(numscenes, i, 24)
                                    Exit Select
                                Else
                                    Try
                                        If Not mainForm Is Nothing AndAlso GlobalData.ReportIn Then
                                            reportinwaithandle.Set()
                                        End If
                                    Catch ex As Exception

                                    End Try
                                End If
                                Exit Select

                                'device capabilities updated
                            Case 28
                                ' Case 28 carries live metrics. Byte j is the signal value, j+2 a
                                ' revision, j+6 and j+7 a raw voltage, j+8 and j+9 the
                                ' temperature, and j+10 and j+11 the firmware.
                                gulfstreamcl.RemoveCommand(makoid, 27, False)
                                Dim deviceid As Integer = gulfstreamcl.getDeviceID(makoid, 0)
                                If Not deviceid > -1 Then
                                    Exit Select
                                End If
                                Dim j As Integer = intStart + 35
                                Dim sig As Integer
                                Dim sigstr As Integer
                                sig = Asc(strIn.Substring(j, 1))
                                gulfstreamcl.DeviceList(deviceid).SignalStrength = sig
                                Dim revision As Integer = Asc(strIn.Substring(j + 2, 1))
                                ' (sig And -1) is nonzero for any nonzero sig, so every nonzero
                                ' byte enters this block. 128 is subtracted for SignalStrength and
                                ' sigstr is set to the negative of the result, so 200 gives
                                ' SignalStrength 72 and sigstr -72. A zero byte leaves sigstr at
                                ' 0.
                                If (sig And -1) Then
                                    sig = sig - 128
                                    gulfstreamcl.DeviceList(deviceid).SignalStrength = sig
                                    Dim sig1 As Integer = sig - sig
                                    sig1 = sig1 - sig
                                    sigstr = sig1
                                End If
                                Dim sigstrength As Integer = sigstr
                                Dim voltage As Integer = Asc(strIn.Substring(j + 6, 1)) * 256
                                voltage = voltage + Asc(strIn.Substring(j + 7, 1))
                                ' Battery is scaled from the 16-bit reading. For example, 32768
                                ' gives 32768 × 1200 / 65536 = 600; minus 424 gives 176; divided
                                ' by 6.25 gives 28.16.
                                Dim battery As Double = (((voltage * 1200) / 65536) - 424) / 6.25
                                Dim temperature As Integer = Asc(strIn.Substring(j + 8, 1)) * 256
                                temperature = temperature + Asc(strIn.Substring(j + 9, 1))
                                gulfstreamcl.DeviceList(deviceid).Firmware = Asc(strIn.Substring(j + 10, 1)).ToString & "."
                                gulfstreamcl.DeviceList(deviceid).Firmware &= Asc(strIn.Substring(j + 11, 1)).ToString
                                ' The update form is told about the new firmware, and any
                                ' exception is ignored when that form is absent.
                                Try
                                    xmodemform.UpdateDeviceVersion(deviceid)
                                Catch ex As Exception

                                End Try
                                Try
                                    If gulfstreamcl.DeviceList(deviceid).Type < 7 Then
                                        ' The tree node key is "DEVICE" followed by the list index
                                        ' passed through AddZeroes with width 3. Each type family
                                        ' passes the metrics to its own form if that form exists,
                                        ' and only the device form receives the revision.
                                        mainForm.ChangeDevIcon(mainForm.DeviceTree.GetNodeByKey("DEVICE" & AddZeroes(deviceid, 3)), deviceid)
                                        If Not deviceForm Is Nothing Then
                                            deviceForm.UpdateDeviceMetrics(deviceid, sigstrength, battery, temperature, revision)
                                        End If
                                    ElseIf gulfstreamcl.DeviceList(deviceid).Type = 8 Then
                                        mainForm.ChangeDevIcon(mainForm.DeviceTree.GetNodeByKey("DEVICE" & AddZeroes(deviceid, 3)), deviceid)
                                        If Not tableTopForm Is Nothing Then
                                            tableTopForm.UpdateDeviceMetrics(deviceid, sigstrength, battery, temperature)
                                        End If
                                    ElseIf gulfstreamcl.DeviceList(deviceid).Type = 42 Or gulfstreamcl.DeviceList(deviceid).Type = 43 Then
                                        mainForm.ChangeDevIcon(mainForm.DeviceTree.GetNodeByKey("DEVICE" & AddZeroes(deviceid, 3)), deviceid)
                                        If Not remoraForm Is Nothing Then
                                            remoraForm.UpdateDeviceMetrics(deviceid, sigstrength, battery, temperature)
                                        End If
                                    End If
                                Catch ex As Exception
                                End Try
                                Exit Select
                            ' Case 29 is the bridge heartbeat: both counters are reset and
                            ' USBDetected is set. Outside discovery, the status shows "External
                            ' Bridge".
                            Case 29
                                AliveCount = 0
                                usbcount = 0
                                USBDetected = True
                                If Not DiscoveryMode Then
                                    DiscoveryUpdate.DynamicInvoke("External Bridge", False, False, True)
                                End If
                                Exit Select

                            ' Case 36 carries up to four 8-byte remote ids. Each becomes 16 hex
                            ' characters and is appended to remoteDeviceList unless every byte is
                            ' 0. Entries are appended, so repeated replies add duplicates.
                            Case 36
                                Dim j As Integer = intStart + 35
                                Dim deviceid As Integer = gulfstreamcl.getDeviceID(makoid, 0)
                                gulfstreamcl.RemoveCommand(makoid, 35, False)
                                If deviceid > -1 Then
                                    For x = 0 To 3
                                        hexstring = ""
                                        Dim startind As Integer = x * 8
                                        For y = 0 To 7
                                            hexstring &= AddZeroes(Hex(Asc(strIn.Substring(j + startind + y, 1))), 2)
                                        Next

                                        If Not hexstring = "0000000000000000" Then
                                            gulfstreamcl.DeviceList(deviceid).remoteDeviceList.Add(hexstring)
                                            Try
                                                ' The remotes form is told the new last index, and
                                                ' any exception is ignored if that form does not
                                                ' exist.
                                                deviceremotesform.FillTextBoxes(gulfstreamcl.DeviceList(deviceid).remoteDeviceList.Count - 1)
                                            Catch ex As Exception

                                            End Try
                                        End If
                                    Next
                                End If
                                Exit Select
                            ' Case 39 reports a button press. With buttoncapture set, a message
                            ' names the device and the button, numbered from 1.
                            Case 39

                                Dim j As Integer = intStart + 35

                                Dim deviceid As Integer = gulfstreamcl.getDeviceID(makoid, 0)
                                gulfstreamcl.RemoveCommand(makoid, 38, False)

                                If deviceid > -1 Then
                                    If buttoncapture Then
                                        Dim buttonid As Integer = Asc(strIn.Substring(j, 1))
                                        ' The message starts with the padded list index and the
                                        ' raw button number, then adds the one-based text. So
                                        ' device index 5 and raw button 0 give the prefix followed
                                        ' by "button 1 pressed".
                                        msgboxtext = AddZeroes(deviceid, 3) & buttonid.ToString
                                        buttonid = buttonid + 1
                                        msgboxtext = msgboxtext & "Device """ & gulfstreamcl.DeviceList(deviceid).Name & """ button " &
                                            buttonid.ToString & " pressed"
                                        displayMsgThread = New Thread(oThread2)
                                        displayMsgThread.Start()

                                    ElseIf deviceupdatecapture = True Then
                                        ' deviceupdatecapture is cleared first, so only the first
                                        ' press after it is set triggers the metrics request and
                                        ' the update-form call.
                                        deviceupdatecapture = False

                                        Try
                                            gulfstreamcl.GetDevice(deviceid, 27)
                                            xmodemform.UpdateDeviceMac(deviceid)
                                        Catch ex As Exception

                                        End Try


                                    End If
                                End If
                                Exit Select
                            ' Case 45 carries a button's scene activation mask. The button index
                            ' is a two-byte value at j, followed by 16 bytes that become 32 hex
                            ' characters.
                            Case 45

                                Dim j As Integer = intStart + 35
                                Dim i As Integer = gulfstreamcl.getDeviceID(makoid, 0)
                                gulfstreamcl.RemoveCommand(makoid, 44, False)
                                If i > -1 Then

                                    Dim button As Integer = Asc(strIn.Substring(j, 1)) * 256
                                    button += Asc(strIn.Substring(j + 1, 1))
                                    Dim scenes As String = ""
                                    Dim shrtscene As String = ""
                                    For q = 0 To 15

                                        scenes = scenes & AddZeroes(Hex(Asc(strIn.Substring(j + q + 2, 1))), 2)

                                    Next
                                    Dim sceneactmask As String = ""
                                    Dim z As Integer = 0
                                    Dim x As Integer
                                    Dim y2() As Char
                                    Dim achar As String
                                    ' The mask is read as eight 16-bit words. For word q, its
                                    ' second byte fills positions q*16 to q*16+7 and its first
                                    ' byte fills q*16+8 to q*16+15. Each byte's binary text is
                                    ' reversed, so its last character lands first.
                                    For q = 0 To 7
                                        shrtscene = ConvertToBinary(CInt("&H" & scenes.Substring(z + 2, 2)))

                                        y2 = shrtscene.ToCharArray
                                        Array.Reverse(y2)
                                        For x = 0 To y2.Length - 1
                                            sceneactmask = sceneactmask & y2(x)
                                            achar = y2(x).ToString
                                            gulfstreamcl.DeviceList(i).buttonList(button).SceneActMask((q * 16) + x) = achar
                                        Next
                                        shrtscene = ConvertToBinary(CInt("&H" & scenes.Substring(z, 2)))
                                        y2 = shrtscene.ToCharArray
                                        Array.Reverse(y2)

                                        For x = 0 To y2.Length - 1
                                            sceneactmask = sceneactmask & y2(x)
                                            achar = y2(x).ToString

                                            gulfstreamcl.DeviceList(i).buttonList(button).SceneActMask((q * 16) + 8 + x) = achar

                                        Next


                                        ' z moves forward 4 hex characters, one word, per pass.
                                        ' How many slots each byte fills follows the length of
                                        ' ConvertToBinary's output.
                                        z = z + 4

                                    Next

                                End If

                                Exit Select
                            ' Case 48 decodes the same layout into SceneDeActMask and clears
                            ' waiting command 47.
                            Case 48


                                Dim j As Integer = intStart + 35
                                Dim i As Integer = gulfstreamcl.getDeviceID(makoid, 0)
                                gulfstreamcl.RemoveCommand(makoid, 47, False)
                                If i > -1 Then
                                    Dim button As Integer = Asc(strIn.Substring(j, 1)) * 256
                                    button += Asc(strIn.Substring(j + 1, 1))
                                    Dim scenes As String = ""
                                    For q = 0 To 15

                                        scenes = scenes & AddZeroes(Hex(Asc(strIn.Substring(j + q + 2, 1))), 2)

                                    Next
                                    Dim sceneactmask As String = ""
                                    Dim shrtscene As String = ""
                                    Dim z As Integer = 0
                                    Dim x As Integer
                                    Dim y2() As Char, achar As String
                                    For q = 0 To 7
                                        shrtscene = ConvertToBinary(CInt("&H" & scenes.Substring(z + 2, 2)))

                                        y2 = shrtscene.ToCharArray
                                        Array.Reverse(y2)
                                        For x = 0 To y2.Length - 1
                                            sceneactmask = sceneactmask & y2(x)
                                            achar = y2(x).ToString
                                            gulfstreamcl.DeviceList(i).buttonList(button).SceneDeActMask((q * 16) + x) = achar
                                        Next
                                        shrtscene = ConvertToBinary(CInt("&H" & scenes.Substring(z, 2)))
                                        y2 = shrtscene.ToCharArray
                                        Array.Reverse(y2)

                                        For x = 0 To y2.Length - 1
                                            sceneactmask = sceneactmask & y2(x)
                                            achar = y2(x).ToString
                                            gulfstreamcl.DeviceList(i).buttonList(button).SceneDeActMask((q * 16) + 8 + x) = achar
                                        Next


                                        z = z + 4

                                    Next

                                End If

                                Exit Select
                            ' Case 52 carries three 8-byte ids at j, j+8 and j+16. They are stored
                            ' as 16-character hex strings in tpdevice slots 0 to 2.
                            Case 52
                                Dim j As Integer = intStart + 35

                                Dim deviceid As Integer = gulfstreamcl.getDeviceID(makoid, 0)

                                gulfstreamcl.RemoveCommand(makoid, 51, False)
                                If deviceid > -1 Then

                                    hexstring = ""
                                    For pr = 0 To 7

                                        hexstring &= AddZeroes(Hex(Asc(strIn.Substring(j + pr, 1))), 2)

                                    Next
                                    gulfstreamcl.DeviceList(deviceid).tpdevice(0) = hexstring
                                    hexstring = ""
                                    For pr = 8 To 15

                                        hexstring &= AddZeroes(Hex(Asc(strIn.Substring(j + pr, 1))), 2)

                                    Next
                                    gulfstreamcl.DeviceList(deviceid).tpdevice(1) = hexstring
                                    hexstring = ""
                                    For pr = 16 To 23

                                        hexstring &= AddZeroes(Hex(Asc(strIn.Substring(j + pr, 1))), 2)

                                    Next
                                    gulfstreamcl.DeviceList(deviceid).tpdevice(2) = hexstring


                                End If
                                Exit Select

                            ' Case 258 passes 8 characters of time text to DecodeTime and then
                            ' refreshes the time on the remora form.
                            Case 258
                                Dim j As Integer = intStart + 35
                                gulfstreamcl.RemoveCommand(makoid, 258, False)
                                Dim time As String = strIn.Substring(j, 8)
                                gulfstreamcl.DecodeTime(time)
                                remoraForm.UpdateTime()

                                Exit Select
                            ' Case 261 carries one event of a device. The event number at j+22 is
                            ' mapped to a list index with GetEventID, and -1 skips the decoding.
                            Case 261

                                Dim j As Integer = intStart + 35
                                Dim deviceid As Integer = gulfstreamcl.getDeviceID(makoid, 0)
                                gulfstreamcl.RemoveCommand(makoid, 260, False)
                                If deviceid > -1 Then

                                    Dim num As Integer = Asc(strIn.Substring(j + 22, 1)) * 256
                                    num = num + Asc(strIn.Substring(j + 23, 1))
                                    num = gulfstreamcl.DeviceList(deviceid).GetEventID(num)


                                    If num > -1 Then
                                        ' The name is 10 characters at j. Byte j+10 is not read,
                                        ' and the settings byte follows at j+11.
                                        Dim name As String = strIn.Substring(j, 10)
                                        name = name.Trim(" ")
                                        name = name.Trim(Chr(0))
                                        gulfstreamcl.DeviceList(deviceid).eventlist(num).Name = name
                                        Dim settings As Integer = Asc(strIn.Substring(j + 11, 1))
                                        ' UseAstro is the inverse of settings bit 0. Bits 1 to 4
                                        ' map directly to BeforeAstro, SceneOn, Once and Sunrise.
                                        If CheckBit(settings, 0) Then
                                            gulfstreamcl.DeviceList(deviceid).eventlist(num).UseAstro = False
                                        Else
                                            gulfstreamcl.DeviceList(deviceid).eventlist(num).UseAstro = True
                                        End If
                                        gulfstreamcl.DeviceList(deviceid).eventlist(num).BeforeAstro = CheckBit(settings, 1)
                                        gulfstreamcl.DeviceList(deviceid).eventlist(num).SceneOn = CheckBit(settings, 2)
                                        gulfstreamcl.DeviceList(deviceid).eventlist(num).Once = CheckBit(settings, 3)
                                        gulfstreamcl.DeviceList(deviceid).eventlist(num).Sunrise = CheckBit(settings, 4)

                                        gulfstreamcl.DeviceList(deviceid).eventlist(num).OnceDate = Asc(strIn.Substring(j + 12, 1)) * 256
                                        gulfstreamcl.DeviceList(deviceid).eventlist(num).OnceDate += Asc(strIn.Substring(j + 13, 1))
                                        ' Months becomes 12 characters: the byte at j+15 taken
                                        ' from character 7 down to 0, then characters 4 to 7 of
                                        ' the byte at j+14 in reverse order.
                                        Dim months As Integer = Asc(strIn.Substring(j + 15, 1))
                                        Dim tempstr As String
                                        gulfstreamcl.DeviceList(deviceid).eventlist(num).Months = ""
                                        tempstr = ConvertToBinary(months)
                                        For q = 0 To 7
                                            gulfstreamcl.DeviceList(deviceid).eventlist(num).Months = gulfstreamcl.DeviceList(deviceid).eventlist(num).Months & tempstr.Substring((7 - q), 1)
                                        Next
                                        months = Asc(strIn.Substring(j + 14, 1))
                                        tempstr = ConvertToBinary(months)
                                        tempstr = tempstr.Substring(4, 4)
                                        For q = 0 To 3
                                            gulfstreamcl.DeviceList(deviceid).eventlist(num).Months = gulfstreamcl.DeviceList(deviceid).eventlist(num).Months & tempstr.Substring((3 - q), 1)
                                        Next
                                        ' Days becomes seven characters, taken from character 7
                                        ' down to 1 of the byte at j+17.
                                        Dim days As Integer = Asc(strIn.Substring(j + 17, 1))
                                        Dim tempstr2 As String = ConvertToBinary(days)
                                        gulfstreamcl.DeviceList(deviceid).eventlist(num).Days = ""
                                        For q = 0 To 6
                                            gulfstreamcl.DeviceList(deviceid).eventlist(num).Days = gulfstreamcl.DeviceList(deviceid).eventlist(num).Days & tempstr2.Substring((7 - q), 1)
                                        Next
                                        ' An event is Active exactly when its days byte is
                                        ' nonzero.
                                        If days > 0 Then
                                            gulfstreamcl.DeviceList(deviceid).eventlist(num).Active = True
                                        Else
                                            gulfstreamcl.DeviceList(deviceid).eventlist(num).Active = False
                                        End If
                                        If gulfstreamcl.DeviceList(deviceid).eventlist(num).UseAstro Then
                                            ' Astro events store the hour and minutes as they come
                                            ' out of BCDConv, with no AM or PM conversion.
                                            Dim min As Integer = BCDConv(Asc(strIn.Substring(j + 18, 1)))
                                            Dim hour As Integer = BCDConv(Asc(strIn.Substring(j + 19, 1)))
                                            gulfstreamcl.DeviceList(deviceid).eventlist(num).Hour = hour
                                            gulfstreamcl.DeviceList(deviceid).eventlist(num).Minutes = min
                                        Else
                                            ' Fixed times are converted from 24-hour to 12-hour
                                            ' form: 17 becomes 5 PM, 0 becomes 12 AM, 12 stays 12
                                            ' PM, and 1 to 11 stay AM.
                                            Dim hour As Integer = BCDConv(Asc(strIn.Substring(j + 19, 1)))
                                            If hour > 12 Then
                                                gulfstreamcl.DeviceList(deviceid).eventlist(num).AM = False
                                                hour = hour Mod 12
                                            ElseIf hour = 0 Then
                                                gulfstreamcl.DeviceList(deviceid).eventlist(num).AM = True
                                                hour = 12
                                            ElseIf hour = 12 Then
                                                gulfstreamcl.DeviceList(deviceid).eventlist(num).AM = False
                                                hour = 12
                                            Else
                                                gulfstreamcl.DeviceList(deviceid).eventlist(num).AM = True

                                            End If
                                            gulfstreamcl.DeviceList(deviceid).eventlist(num).Hour = hour
                                            Dim min As Integer = BCDConv(Asc(strIn.Substring(j + 18, 1)))
                                            gulfstreamcl.DeviceList(deviceid).eventlist(num).Minutes = min
                                        End If


                                        Dim sceneid As Integer = Asc(strIn.Substring(j + 20, 1)) * 256
                                        sceneid = sceneid + Asc(strIn.Substring(j + 21, 1))

                                        ' The same day and night flag bits as on button targets
                                        ' apply here. For example, 16386 stores scene 2 with
                                        ' ActivateDayMode set.
                                        If ReadBit(sceneid, 14) Then
                                            sceneid = sceneid - 16384
                                            gulfstreamcl.DeviceList(deviceid).eventlist(num).ActivateDayMode = True

                                        ElseIf ReadBit(sceneid, 15) Then
                                            sceneid = sceneid - 32768
                                            gulfstreamcl.DeviceList(deviceid).eventlist(num).ActivateNightMode = True


                                        End If
                                        gulfstreamcl.DeviceList(deviceid).eventlist(num).SceneID = sceneid
                                    End If

                                End If

                                Exit Select

                            ' Case 265 decodes an event exactly as case 261 does, and also updates
                            ' the event icon. The icon key is "EVENT" followed by the event index
                            ' at width 2 and the list index at width 3.
                            Case 265

                                Dim j As Integer = intStart + 35
                                Dim i As Integer = gulfstreamcl.getDeviceID(makoid, 0)
                                gulfstreamcl.RemoveCommand(makoid, 264, False)
                                If i > -1 Then

                                    Dim num As Integer = Asc(strIn.Substring(j + 22, 1)) * 256
                                    num = num + Asc(strIn.Substring(j + 23, 1))
                                    num = gulfstreamcl.DeviceList(i).GetEventID(num)
                                    If num > -1 Then
                                        Dim name As String = strIn.Substring(j, 10)
                                        name = name.Trim(" ")
                                        name = name.Trim(Chr(0))

                                        gulfstreamcl.DeviceList(i).eventlist(num).Name = name
                                        Dim settings As Integer = Asc(strIn.Substring(j + 11, 1))
                                        If CheckBit(settings, 0) Then
                                            gulfstreamcl.DeviceList(i).eventlist(num).UseAstro = False
                                        Else
                                            gulfstreamcl.DeviceList(i).eventlist(num).UseAstro = True
                                        End If
                                        gulfstreamcl.DeviceList(i).eventlist(num).BeforeAstro = CheckBit(settings, 1)
                                        gulfstreamcl.DeviceList(i).eventlist(num).SceneOn = CheckBit(settings, 2)
                                        gulfstreamcl.DeviceList(i).eventlist(num).Once = CheckBit(settings, 3)
                                        gulfstreamcl.DeviceList(i).eventlist(num).Sunrise = CheckBit(settings, 4)

                                        gulfstreamcl.DeviceList(i).eventlist(num).OnceDate = Asc(strIn.Substring(j + 12, 1)) * 256
                                        gulfstreamcl.DeviceList(i).eventlist(num).OnceDate += Asc(strIn.Substring(j + 13, 1))
                                        Dim months As Integer = Asc(strIn.Substring(j + 15, 1))
                                        Dim tempstr As String
                                        gulfstreamcl.DeviceList(i).eventlist(num).Months = ""
                                        tempstr = ConvertToBinary(months)
                                        For q = 0 To 7
                                            gulfstreamcl.DeviceList(i).eventlist(num).Months = gulfstreamcl.DeviceList(i).eventlist(num).Months & tempstr.Substring((7 - q), 1)
                                        Next
                                        months = Asc(strIn.Substring(j + 14, 1))
                                        tempstr = ConvertToBinary(months)
                                        tempstr = tempstr.Substring(4, 4)
                                        For q = 0 To 3
                                            gulfstreamcl.DeviceList(i).eventlist(num).Months = gulfstreamcl.DeviceList(i).eventlist(num).Months & tempstr.Substring((3 - q), 1)
                                        Next
                                        Dim days As Integer = Asc(strIn.Substring(j + 17, 1))
                                        Dim tempstr2 As String = ConvertToBinary(days)
                                        gulfstreamcl.DeviceList(i).eventlist(num).Days = ""
                                        For q = 0 To 6
                                            gulfstreamcl.DeviceList(i).eventlist(num).Days = gulfstreamcl.DeviceList(i).eventlist(num).Days & tempstr2.Substring((7 - q), 1)
                                        Next
                                        If days > 0 Then
                                            gulfstreamcl.DeviceList(i).eventlist(num).Active = True
                                            mainForm.ChangeEventIcon(mainForm.DeviceTree.GetNodeByKey("EVENT" & AddZeroes(num, 2) & AddZeroes(i, 3)), True)
                                        Else
                                            gulfstreamcl.DeviceList(i).eventlist(num).Active = False
                                            mainForm.ChangeEventIcon(mainForm.DeviceTree.GetNodeByKey("EVENT" & AddZeroes(num, 2) & AddZeroes(i, 3)), False)
                                        End If
                                        If gulfstreamcl.DeviceList(i).eventlist(num).UseAstro Then
                                            Dim min As Integer = BCDConv(Asc(strIn.Substring(j + 18, 1)))
                                            Dim hour As Integer = BCDConv(Asc(strIn.Substring(j + 19, 1)))
                                            gulfstreamcl.DeviceList(i).eventlist(num).Hour = hour
                                            gulfstreamcl.DeviceList(i).eventlist(num).Minutes = min
                                        Else
                                            Dim hour As Integer = BCDConv(Asc(strIn.Substring(j + 19, 1)))
                                            If hour > 12 Then
                                                gulfstreamcl.DeviceList(i).eventlist(num).AM = False
                                                hour = hour Mod 12
                                            ElseIf hour = 0 Then
                                                gulfstreamcl.DeviceList(i).eventlist(num).AM = True
                                                hour = 12
                                            ElseIf hour = 12 Then
                                                gulfstreamcl.DeviceList(i).eventlist(num).AM = False
                                                hour = 12
                                            Else
                                                gulfstreamcl.DeviceList(i).eventlist(num).AM = True

                                            End If
                                            gulfstreamcl.DeviceList(i).eventlist(num).Hour = hour
                                            Dim min As Integer = BCDConv(Asc(strIn.Substring(j + 18, 1)))
                                            gulfstreamcl.DeviceList(i).eventlist(num).Minutes = min
                                        End If


                                        Dim sceneid As Integer = Asc(strIn.Substring(j + 20, 1)) * 256
                                        sceneid = sceneid + Asc(strIn.Substring(j + 21, 1))

                                        If ReadBit(sceneid, 14) Then
                                            sceneid = sceneid - 16384
                                            gulfstreamcl.DeviceList(i).eventlist(num).ActivateDayMode = True

                                        ElseIf ReadBit(sceneid, 15) Then
                                            sceneid = sceneid - 32768
                                            gulfstreamcl.DeviceList(i).eventlist(num).ActivateNightMode = True


                                        End If
                                        gulfstreamcl.DeviceList(i).eventlist(num).SceneID = sceneid
                                    End If 'If num > -1 Then


                                    ' The two bytes at j+24 give the next event number. This
                                    ' number is read even when the current event was not found, so
                                    ' the walk continues past unknown events.
                                    Dim more As Integer = Asc(strIn.Substring(j + 24, 1)) * 256
                                    more = more + Asc(strIn.Substring(j + 25, 1))
                                    If more > 50 Then 'this is under the assumption that there will be no more than 50 devices on a network
                                        GenerateDevTree()
                                        gulfstreamcl.GetAsciiSettings(i, 1)
                                    Else
                                        ' For example, a next number of 3 requests event 3, while
                                        ' 255 ends the walk, rebuilds the tree and starts the
                                        ' ASCII-settings walk at index 1.
                                        gulfstreamcl.GetAllEvents(i, more)
                                    End If

                                End If
                                Exit Select

                            Case 269

                                Dim j As Integer = intStart + 35
                                Dim i As Integer = gulfstreamcl.getDeviceID(makoid, 0)
                                gulfstreamcl.RemoveCommand(makoid, 268, False)

                                ' Case 269 stores the zip (6 characters), state (2 characters) and
                                ' a country byte. The text fields are trimmed of spaces and of
                                ' character code 0.
                                If i > -1 Then
                                    gulfstreamcl.DeviceList(i).location.Zip = strIn.Substring(j, 6)
                                    gulfstreamcl.DeviceList(i).location.Zip = gulfstreamcl.DeviceList(i).location.Zip.Trim(" ")
                                    gulfstreamcl.DeviceList(i).location.Zip = gulfstreamcl.DeviceList(i).location.Zip.Trim(Chr(0))
                                    gulfstreamcl.DeviceList(i).location.State = strIn.Substring(j + 6, 2)
                                    gulfstreamcl.DeviceList(i).location.State = gulfstreamcl.DeviceList(i).location.State.Trim(" ")
                                    gulfstreamcl.DeviceList(i).location.State = gulfstreamcl.DeviceList(i).location.State.Trim(Chr(0))
                                    gulfstreamcl.DeviceList(i).location.Country = Asc(strIn.Substring(j + 8, 1))

                                End If
                                Exit Select

                            ' Case 271 carries ASCII settings for one scene. The scene hash is at
                            ' j and j+1, with 0 meaning none. A control byte at j+3 holds the
                            ' active, send-on-activate and send-on-deactivate bits. The on and off
                            ' strings are 20 characters each at j+6 and j+26, and the next index
                            ' is at j+46.
                            Case 271

                                Dim j As Integer = intStart + 35
                                Dim i As Integer = gulfstreamcl.getDeviceID(makoid, 0)
                                Dim sceneid As Integer = Asc(strIn.Substring(j, 1)) * 256
                                sceneid = sceneid + Asc(strIn.Substring(j + 1, 1))
                                Dim j2 As Integer
                                If sceneid = 0 Then
                                    j2 = -1
                                Else
                                    j2 = gulfstreamcl.getSceneID(sceneid)
                                End If
                                gulfstreamcl.RemoveCommand(makoid, 270, False)
                                If i > -1 And j2 > -1 Then
                                    Dim controlasc As Integer = Asc(strIn.Substring(j + 3, 1))
                                    gulfstreamcl.SceneList(j2).asciiinfo.Active = CheckBit(controlasc, 0)
                                    gulfstreamcl.SceneList(j2).asciiinfo.SendActivate = CheckBit(controlasc, 1)
                                    gulfstreamcl.SceneList(j2).asciiinfo.SendDeactivate = CheckBit(controlasc, 2)
                                    gulfstreamcl.SceneList(j2).asciiinfo.AsciiOn = strIn.Substring(j + 6, 20)
                                    gulfstreamcl.SceneList(j2).asciiinfo.AsciiOn = gulfstreamcl.SceneList(j2).asciiinfo.AsciiOn.Trim(" ")
                                    gulfstreamcl.SceneList(j2).asciiinfo.AsciiOn = gulfstreamcl.SceneList(j2).asciiinfo.AsciiOn.Trim(Chr(0))
                                    gulfstreamcl.SceneList(j2).asciiinfo.AsciiOff = strIn.Substring(j + 26, 20)
                                    gulfstreamcl.SceneList(j2).asciiinfo.AsciiOff = gulfstreamcl.SceneList(j2).asciiinfo.AsciiOff.Trim(" ")
                                    gulfstreamcl.SceneList(j2).asciiinfo.AsciiOff = gulfstreamcl.SceneList(j2).asciiinfo.AsciiOff.Trim(Chr(0))

                                    Dim moreinfo As Integer = Asc(strIn.Substring(j + 46, 1)) * 256
                                    moreinfo = moreinfo + Asc(strIn.Substring(j + 47, 1))
                                    ' A next index from 1 to 254 continues the walk with
                                    ' GetAsciiSettings. Any other value ends it and releases
                                    ' reportinwaithandle, with any exception from Set ignored.
                                    If moreinfo > 0 And moreinfo < 255 Then
                                        gulfstreamcl.GetAsciiSettings(i, moreinfo)
                                    Else
                                        Try
                                            reportinwaithandle.Set()
                                        Catch ex As Exception

                                        End Try

                                    End If
                                ElseIf i > -1 Then
                                    ' For a known device, an unknown scene is created as a
                                    ' placeholder named "@$PS", which case 25 later fills in. A
                                    ' scene hash of 0 creates nothing, and then this branch
                                    ' neither continues the walk nor releases the handle.
                                    If sceneid = 0 Then
                                        j2 = -1
                                    Else
                                        j2 = gulfstreamcl.AddScene(False, sceneid)
                                    End If

                                    If j2 > -1 Then
                                        Dim controlasc As Integer = Asc(strIn.Substring(j + 3, 1))
                                        gulfstreamcl.SceneList(j2).Name = "@$PS"
                                        gulfstreamcl.SceneList(j2).asciiinfo.Active = CheckBit(controlasc, 0)
                                        gulfstreamcl.SceneList(j2).asciiinfo.SendActivate = CheckBit(controlasc, 1)
                                        gulfstreamcl.SceneList(j2).asciiinfo.SendDeactivate = CheckBit(controlasc, 2)
                                        gulfstreamcl.SceneList(j2).asciiinfo.AsciiOn = strIn.Substring(j + 6, 20)
                                        gulfstreamcl.SceneList(j2).asciiinfo.AsciiOn = gulfstreamcl.SceneList(j2).asciiinfo.AsciiOn.Trim(" ")
                                        gulfstreamcl.SceneList(j2).asciiinfo.AsciiOn = gulfstreamcl.SceneList(j2).asciiinfo.AsciiOn.Trim(Chr(0))
                                        gulfstreamcl.SceneList(j2).asciiinfo.AsciiOff = strIn.Substring(j + 26, 20)
                                        gulfstreamcl.SceneList(j2).asciiinfo.AsciiOff = gulfstreamcl.SceneList(j2).asciiinfo.AsciiOff.Trim(" ")
                                        gulfstreamcl.SceneList(j2).asciiinfo.AsciiOff = gulfstreamcl.SceneList(j2).asciiinfo.AsciiOff.Trim(Chr(0))
                                        ' The scene tree is rebuilt so the placeholder appears
                                        ' before the next index is processed.
                                        GenerateSceneTree()
                                        Dim moreinfo As Integer = Asc(strIn.Substring(j + 46, 1)) * 256
                                        moreinfo = moreinfo + Asc(strIn.Substring(j + 47, 1))
                                        If moreinfo > 0 And moreinfo < 255 Then

                                            gulfstreamcl.GetAsciiSettings(i, moreinfo)
                                        Else
                                            Try
                                                reportinwaithandle.Set()
                                            Catch ex As Exception

                                            End Try

                                        End If
                                    End If
                                Else
                                    ' For an unknown device the settings are dropped, but the walk
                                    ' still continues or ends by the same rule, passing i as -1 to
                                    ' GetAsciiSettings.
                                    Dim moreinfo As Integer = Asc(strIn.Substring(j + 46, 1)) * 256
                                    moreinfo = moreinfo + Asc(strIn.Substring(j + 47, 1))
                                    If moreinfo > 0 And moreinfo < 255 Then

                                        gulfstreamcl.GetAsciiSettings(i, moreinfo)
                                    Else
                                        Try
                                            reportinwaithandle.Set()
                                        Catch ex As Exception

                                        End Try

                                    End If
                                End If

                            ' Case 275 stores the daylight-savings start and end Sunday and month,
                            ' one byte each at j to j+3.
                            Case 275
                                Dim j As Integer = intStart + 35
                                Dim i As Integer = gulfstreamcl.getDeviceID(makoid, 0)
                                gulfstreamcl.RemoveCommand(makoid, 274, False)
                                If Not i > -1 Then
                                    Exit Select
                                End If
                                gulfstreamcl.DeviceList(i).DLSavingsBeginSunday = Asc(strIn.Substring(j, 1))
                                gulfstreamcl.DeviceList(i).DLSavingsBeginMonth = Asc(strIn.Substring(j + 1, 1))
                                gulfstreamcl.DeviceList(i).DLSavingsEndSunday = Asc(strIn.Substring(j + 2, 1))
                                gulfstreamcl.DeviceList(i).DLSavingsEndMonth = Asc(strIn.Substring(j + 3, 1))

                            ' Case 517 is a remote announcing itself. When its form is absent or
                            ' hidden, a new remoteDevice is built with a fresh form. A visible
                            ' form instead receives SendDevice.
                            Case 517

                                Dim j As Integer = intStart + 35
                                If remoteform Is Nothing Then
                                    remoteform = New remoteFrm
                                    remoteDevice = New Device
                                    remoteDevice.MakoID = makoid

                                    remoteDevice.Name = strIn.Substring(j, 32)
                                    remoteDevice.Name = remoteDevice.Name.Trim(" ")
                                    remoteDevice.Name = remoteDevice.Name.Trim(Chr(0))
                                    ' The buttons are created before their tap targets are set.
                                    ' The targets are three 16-bit values at j+32, j+34 and j+36.
                                    remoteDevice.CreateButtons(0)
                                    remoteDevice.buttonList(0).tap.RemoteID = Asc(strIn.Substring(j + 32, 1)) * 256
                                    remoteDevice.buttonList(0).tap.RemoteID = remoteDevice.buttonList(0).tap.RemoteID + Asc(strIn.Substring(j + 33, 1))
                                    remoteDevice.buttonList(1).tap.RemoteID = Asc(strIn.Substring(j + 34, 1)) * 256
                                    remoteDevice.buttonList(1).tap.RemoteID = remoteDevice.buttonList(1).tap.RemoteID + Asc(strIn.Substring(j + 35, 1))
                                    remoteDevice.buttonList(2).tap.RemoteID = Asc(strIn.Substring(j + 36, 1)) * 256
                                    remoteDevice.buttonList(2).tap.RemoteID = remoteDevice.buttonList(2).tap.RemoteID + Asc(strIn.Substring(j + 37, 1))
                                    ' The remote naming thread is started only when it is not
                                    ' already running, and it is then marked as a background
                                    ' thread.
                                    If Not nameRemoteThread.IsAlive Then
                                        nameRemoteThread = New Thread(oThread4)
                                        nameRemoteThread.Start()
                                        nameRemoteThread.IsBackground = True
                                    End If
                                Else
                                    If remoteform.Visible = False Then
                                        remoteform = New remoteFrm
                                        remoteDevice = New Device
                                        remoteDevice.MakoID = makoid

                                        remoteDevice.Name = strIn.Substring(j, 32)
                                        remoteDevice.Name = remoteDevice.Name.Trim(" ")
                                        remoteDevice.Name = remoteDevice.Name.Trim(Chr(0))
                                        remoteDevice.CreateButtons(0)
                                        remoteDevice.buttonList(0).tap.RemoteID = Asc(strIn.Substring(j + 32, 1)) * 256
                                        remoteDevice.buttonList(0).tap.RemoteID = remoteDevice.buttonList(0).tap.RemoteID + Asc(strIn.Substring(j + 33, 1))
                                        remoteDevice.buttonList(1).tap.RemoteID = Asc(strIn.Substring(j + 34, 1)) * 256
                                        remoteDevice.buttonList(1).tap.RemoteID = remoteDevice.buttonList(1).tap.RemoteID + Asc(strIn.Substring(j + 35, 1))
                                        remoteDevice.buttonList(2).tap.RemoteID = Asc(strIn.Substring(j + 36, 1)) * 256
                                        remoteDevice.buttonList(2).tap.RemoteID = remoteDevice.buttonList(2).tap.RemoteID + Asc(strIn.Substring(j + 37, 1))
                                        If Not nameRemoteThread.IsAlive Then
                                            nameRemoteThread = New Thread(oThread4)
                                            nameRemoteThread.Start()
                                            nameRemoteThread.IsBackground = True
                                        End If

                                    Else
                                        remoteform.SendDevice()
                                    End If

                                End If
                            ' Case 523 is a sensor announcement. Byte j is the type and j+1 the
                            ' contact type. The master id at j+2 is a two-byte value. The name is
                            ' the 8 bytes at j+4 rendered as 16 hex characters.
                            Case 523

                                Dim j As Integer = intStart + 35
                                If sensorform Is Nothing Then
                                    sensorform = New SensorFrm
                                    sensorDevice = New Sensor

                                    sensorDevice.MakoID = makoid

                                    sensorDevice.Type = Asc(strIn.Substring(j, 1))
                                    sensorDevice.ContactType = Asc(strIn.Substring(j + 1, 1))
                                    Dim tempstr1 As String = strIn.Substring(j + 2, 1)
                                    Dim tempstr2 As String = strIn.Substring(j + 3, 1)
                                    sensorDevice.MasterID = Asc(tempstr2) + Asc(tempstr1) * 256
                                    Dim tempstring As String = strIn.Substring(j + 4, 8)
                                    Dim sensorname As String
                                    sensorname = ""
                                    For x = 0 To tempstring.Length - 1

                                        sensorname = sensorname & AddZeroes(Hex(Asc(tempstring.Substring(x, 1))), 2)

                                    Next
                                    sensorDevice.Name = sensorname
                                    tempstr1 = strIn.Substring(j + 12, 1)
                                    tempstr2 = strIn.Substring(j + 13, 1)
                                    ' The input id is the two-byte value at j+12 divided by 240,
                                    ' so 480 gives 2.
                                    sensorDevice.InputID = (Asc(tempstr2) + Asc(tempstr1) * 256) / 240
                                    If Not nameSensorThread.IsAlive Then
                                        nameSensorThread = New Thread(oThread5)
                                        nameSensorThread.Start()
                                        nameSensorThread.IsBackground = True
                                    End If
                                Else
                                    ' While the sensor form is hidden, the existing sensorDevice
                                    ' is overwritten instead of a new one being created. A visible
                                    ' form instead receives SendDevice.
                                    If sensorform.Visible = False Then

                                        sensorDevice.MakoID = makoid

                                        sensorDevice.Type = Asc(strIn.Substring(j, 1))
                                        sensorDevice.ContactType = Asc(strIn.Substring(j + 1, 1))
                                        Dim tempstr1 As String = strIn.Substring(j + 2, 1)
                                        Dim tempstr2 As String = strIn.Substring(j + 3, 1)
                                        sensorDevice.MasterID = Asc(tempstr2) + Asc(tempstr1) * 256
                                        Dim tempstring As String = strIn.Substring(j + 4, 8)
                                        Dim sensorname As String
                                        sensorname = ""
                                        For x = 0 To tempstring.Length - 1

                                            sensorname = sensorname & AddZeroes(Hex(Asc(tempstring.Substring(x, 1))), 2)

                                        Next
                                        sensorDevice.Name = sensorname
                                        tempstr1 = strIn.Substring(j + 12, 1)
                                        tempstr2 = strIn.Substring(j + 13, 1)
                                        sensorDevice.InputID = (Asc(tempstr2) + Asc(tempstr1) * 256) / 240
                                        If Not nameSensorThread.IsAlive Then
                                            nameSensorThread = New Thread(oThread5)
                                            nameSensorThread.Start()
                                            nameSensorThread.IsBackground = True
                                        End If

                                    Else
                                        sensorform.SendDevice()
                                    End If

                                End If
                            ' Case 666 stores single characters as type, contact type, master and
                            ' input ids. It starts the remote naming thread, not the sensor one.
                            Case 666

                                Dim j As Integer = intStart + 35
                                If sensorform Is Nothing Then

                                    ' When sensorform is Nothing, this writes into whatever
                                    ' sensorDevice already holds, without creating a new Sensor or
                                    ' form.
                                    sensorDevice.MakoID = makoid

                                    sensorDevice.Name = strIn.Substring(j, 32)
                                    sensorDevice.Name = sensorDevice.Name.Trim(" ")
                                    sensorDevice.Name = sensorDevice.Name.Trim(Chr(0))

                                    sensorDevice.Type = strIn.Substring(j + 33, 1)
                                    sensorDevice.ContactType = strIn.Substring(j + 34, 1)
                                    sensorDevice.MasterID = strIn.Substring(j + 35, 1)

                                    sensorDevice.InputID = strIn.Substring(j + 36, 1)
                                    If Not nameRemoteThread.IsAlive Then
                                        nameRemoteThread = New Thread(oThread4)
                                        nameRemoteThread.Start()
                                        nameRemoteThread.IsBackground = True
                                    End If
                                Else
                                    If sensorform.Visible = False Then

                                        sensorDevice.MakoID = makoid

                                        sensorDevice.Name = strIn.Substring(j, 32)
                                        sensorDevice.Name = sensorDevice.Name.Trim(" ")
                                        sensorDevice.Name = sensorDevice.Name.Trim(Chr(0))

                                        sensorDevice.Type = strIn.Substring(j + 33, 1)
                                        sensorDevice.ContactType = strIn.Substring(j + 34, 1)
                                        sensorDevice.MasterID = strIn.Substring(j + 35, 1)

                                        sensorDevice.InputID = strIn.Substring(j + 36, 1)
                                        If Not nameRemoteThread.IsAlive Then
                                            nameRemoteThread = New Thread(oThread4)
                                            nameRemoteThread.Start()
                                            nameRemoteThread.IsBackground = True
                                        End If
                                    Else
                                        sensorform.SendDevice()
                                    End If

                                End If

                            ' Case 65534 reports a failed command. The failed command code and a
                            ' value are two-byte fields at j and j+2. The route to the device is
                            ' released and all routes cleared before the waiting command is
                            ' removed with True.
                            Case 65534
                                Dim j As Integer = intStart + 35
                                Dim command As Integer = Asc(strIn.Substring(j, 1)) * 256
                                command = command + Asc(strIn.Substring(j + 1, 1))
                                gulfstreamcl.ReleaseRoute(makoid)
                                gulfstreamcl.ClearRoutes()
                                gulfstreamcl.RemoveCommand(makoid, command, True)
                                Dim i As Integer = gulfstreamcl.getDeviceID(makoid, 0)
                                Dim value As Integer = Asc(strIn.Substring(j + 2, 1)) * 256
                                value = value + Asc(strIn.Substring(j + 3, 1))
                                ' For command 32 the message depends on the value: 8 adds advice
                                ' about a full table, while 7 and any other value give the shorter
                                ' text. The text uses the device's name, found by makoid.
                                If command = 32 Then
                                    Select Case value

                                        Case 7
                                            msgboxtext = gulfstreamcl.DeviceList(i).Name & " did not add the device to its table"
                                        Case 8
                                            msgboxtext = gulfstreamcl.DeviceList(i).Name & " did not add the device to its table. The table is full." & vbCrLf &
                                                "To manage the table open the remote devices form for the specific device."
                                        Case Else
                                            msgboxtext = gulfstreamcl.DeviceList(i).Name & " did not add the device to its table"

                                    End Select
                                    Try
                                        displayMsgThread.Abort()
                                    Catch ex As Exception

                                    End Try
                                    displayMsgThread = New Thread(oThread2)
                                    displayMsgThread.Start()

                                ElseIf command = 49 Then
                                    Select Case value
                                        Case 9
                                            msgboxtext = gulfstreamcl.DeviceList(i).Name & " did not add the third party device to its table. The table is full." & vbCrLf &
                                                "To add all third party devices uncheck and then check" & vbCrLf &
                                                "the send third party option under the device page."

                                            ' For value 9 the text is stored, but this branch
                                            ' starts no display thread.
                                            Exit Select
                                        Case Else
                                            msgboxtext = gulfstreamcl.DeviceList(i).Name & " did not add the third party device to its table"
                                            Try
                                                displayMsgThread.Abort()
                                            Catch ex As Exception

                                            End Try
                                            displayMsgThread = New Thread(oThread2)
                                            displayMsgThread.Start()
                                            Exit Select
                                    End Select

                                End If
                                Exit Select
                            ' Case 65535 reports a successful command. For command 32, the waiting
                            ' Send record is read before RemoveCommand, so its RemoteID and
                            ' ButtonID are still available to resend that button with code 15.
                            Case 65535
                                Dim j As Integer = intStart + 35
                                Dim command As Integer = Asc(strIn.Substring(j, 1)) * 256
                                command = command + Asc(strIn.Substring(j + 1, 1))
                                If command = 32 Then
                                    Dim cmd As Send = gulfstreamcl.GetCommandWaiting(makoid, command)
                                    gulfstreamcl.RemoveCommand(makoid, command, False)
                                    gulfstreamcl.SendButton(cmd.RemoteID, cmd.ButtonID, 15)
                                ElseIf command = 34 Then

                                    ' For command 34 with ResendRemoteDevices set, every other
                                    ' device whose tap or double tap points at this device's
                                    ' EmberID gets AddRemoteDevice called. A button matching on
                                    ' both tap and double tap is added twice.
                                    Dim cmd As Send = gulfstreamcl.GetCommandWaiting(makoid, command)
                                    Dim i As Integer = cmd.devicelistID
                                    gulfstreamcl.RemoveCommand(makoid, command, False)
                                    If cmd.ResendRemoteDevices Then
                                        For x = 0 To gulfstreamcl.DeviceList.Count - 1
                                            If Not gulfstreamcl.DeviceList(x) Is Nothing And Not x = i Then
                                                For y = 0 To gulfstreamcl.DeviceList(x).buttonList.Count - 1
                                                    If gulfstreamcl.DeviceList(x).buttonList(y).tap.RemoteID = gulfstreamcl.DeviceList(i).EmberID Then
                                                        gulfstreamcl.AddRemoteDevice(x, i, y)
                                                    End If
                                                    If gulfstreamcl.DeviceList(x).buttonList(y).doubletap.RemoteID = gulfstreamcl.DeviceList(i).EmberID Then
                                                        gulfstreamcl.AddRemoteDevice(x, i, y)
                                                    End If
                                                Next
                                            End If

                                        Next
                                    End If
                                Else
                                    ' Any other command code just clears its waiting command.
                                    gulfstreamcl.RemoveCommand(makoid, command, False)

                                End If
                                Exit Select
                        End Select
                    Else
                        ' For a hash other than 1, only command 32768 is handled. It carries an
                        ' 8-byte hex id at j+2; the entry with that id takes the message's makoid,
                        ' and the project is saved.
                        Select Case commandid
                            Case 32768
                                Dim arrIndex As Integer = 0
                                Dim newmako As String = ""
                                Dim newmakostart = intStart + 35
                                For x = 0 To 7

                                    newmako &= AddZeroes(Hex(Asc(strIn.Substring(newmakostart + x + 2, 1))), 2)

                                Next

                                arrIndex = gulfstreamcl.getDeviceID(newmako, 1)
                                If Not arrIndex = -1 Then
                                    gulfstreamcl.DeviceList(arrIndex).MakoID = makoid
                                    If Not CurrentFileName Is Nothing Then
                                        SaveFile(False)
                                    End If
                                    ' In ReplaceMode the device is also fully resent: settings
                                    ' codes 5 to 11, buttons 0 to 2, and matching scene loads.
                                    ' Then SendDevice with code 34 and True is sent, followed by a
                                    ' metrics request.
                                    If ReplaceMode Then
                                        gulfstreamcl.SendDevice(arrIndex, 5, False)
                                        gulfstreamcl.SendDevice(arrIndex, 7, False)
                                        gulfstreamcl.SendDevice(arrIndex, 9, False)
                                        gulfstreamcl.SendDevice(arrIndex, 11, False)
                                        For p = 0 To 2
                                            gulfstreamcl.SendButton(arrIndex, p, 15)
                                        Next
                                        For p = 0 To gulfstreamcl.SceneList.Count - 1
                                            Dim pos As Integer = gulfstreamcl.deviceInScene(arrIndex, newmako, p, True)
                                            If pos > -1 Then
                                                gulfstreamcl.SceneList(p).loads(pos).makoID = makoid
                                                gulfstreamcl.SendScene(pos, p, 22)
                                                gulfstreamcl.SendScene(pos, p, 26)
                                            End If
                                        Next
                                        gulfstreamcl.SendDevice(arrIndex, 34, True)
                                        gulfstreamcl.GetDevice(arrIndex, 27)

                                    End If
                                End If
                        End Select
                    End If

                Catch ex As Exception
                    ' Any failure in the device message is shown, with its exception text, as a
                    ' critical message. The message is still cut out below, so the loop goes on to
                    ' the next one.
                    Try
                        displayMsgThread.Abort()
                    Catch ex2 As Exception

                    End Try
                    msgboxtext = "An error occured while receiving data. " & ex.ToString
                    criticalbox = True
                    displayMsgThread = New Thread(oThread2)
                    displayMsgThread.Start()
                End Try
                strIn = strIn.Remove(intStart, intEnd)
            End If

            ' Energy scan replies, starting with character code 10, are read only while EnergyScan
            ' is set. The buffer is cleaned with CleanseData and split on "$".
            If EnergyScan Then
                If boolCommand("^" & Chr(10), strIn) Then
                    If InStr(testcommandstr, vbCr & vbLf) > 0 Then
                        strglobal = ""
                        strIn = CleanseData(strIn, 0, True)

                        Dim splitarr2() As String
                        Dim si As Integer

                        splitarr2 = Split(strIn, "$")

                        For si = 0 To splitarr2.Length - 1
                            Dim s2 As Integer
                            s2 = splitarr2(si).Length
                            If s2 > 0 Then

                                ' A part containing "Finished" ends the scan. Parts of exactly 13
                                ' characters hold space-separated fields, with the channel in
                                ' field 3 and the energy in field 1.
                                If InStr(splitarr2(si), "Finished") > 0 Then
                                    EnergyScan = False
                                    ' Each processed part is cut from the front of strIn together
                                    ' with its "$" separator. With intStart 0, a 13-character part
                                    ' drops 14 characters.
                                    strIn = strIn.Substring(intStart + (s2 + 1), strIn.Length - (intStart + (s2 + 1)))
                                Else

                                    If Not splitarr2(si) = " " And splitarr2(si).Length = 13 Then
                                        splitarr = splitarr2(si).Split(" ")

                                        Dim xch As Integer
                                        ' The first two characters of the channel field are
                                        ' dropped and the rest read as hex. Subtracting 11 gives
                                        ' the list index, so a value of 15 maps to index 4. Only
                                        ' values 11 to 25 (indices 0 to 14) are accepted.
                                        splitarr(3) = "&H" & splitarr(3).Substring(2, splitarr(3).Length - 2)
                                        xch = CInt(splitarr(3)) - 11
                                        If xch < 15 And xch >= 0 Then
                                            splitarr(1) = "&H" & splitarr(1).Substring(2, splitarr(1).Length - 2)
                                            ' The energy value is stored as "&H" text. ProgUpdate
                                            ' receives the index plus 1, so index 4 reports 5.
                                            gulfstreamcl.Channel(xch).Energy = splitarr(1)
                                            gulfstreamcl.Channel(xch).energyScanComplete = True
                                            gulfstreamcl.Channel(xch).ScanForEnergy = False
                                            ProgUpdate.DynamicInvoke(xch + 1)
                                        End If
                                        strIn = strIn.Substring(intStart + (s2 + 1), strIn.Length - (intStart + s2 + 1))
                                    End If
                                End If
                            End If
                        Next
                    Else
                        strglobal &= strIn
                        Exit Do
                    End If

                End If

            End If
            ' While ActiveScan is set, every pass zeroes AliveCount, even with no scan reply in
            ' the buffer.
            If ActiveScan Then
                AliveCount = 0

                ' Active scan replies start with character code 11 and are split on "$" like
                ' energy scans. Parts of exactly 41 characters carry the channel in field 1, a PAN
                ' id in field 3, an extended PAN id in field 4 and a join value in field 5.
                If boolCommand("^" & Chr(11), strIn) Then


                    If InStr(testcommandstr, vbCr & vbLf) > 0 Then
                        strglobal = ""
                        Dim splitarr2() As String
                        Dim command As String

                        strIn = CleanseData(strIn, 0, True)

                        Dim si As Integer

                        splitarr2 = Split(strIn, "$")

                        For si = 0 To splitarr2.Length - 1
                            Dim s2 As Integer
                            s2 = splitarr2(si).Length
                            If s2 > 0 Then

                                If InStr(splitarr2(si), "Finished") > 0 Then
                                    ActiveScan = False

                                    ' For a "Finished" part, the kept substring skips s2
                                    ' characters and drops one at the end. With intStart 0, s2 8
                                    ' and a length of 20, the 11 characters from index 8 remain.
                                    strIn = strIn.Substring(intStart + s2, strIn.Length - (intStart + s2 + 1))

                                Else

                                    If Not splitarr2(si) = " " And splitarr2(si).Length = 41 Then

                                        Dim xch As Integer
                                        splitarr = splitarr2(si).Split(" ")
                                        command = "&H" & splitarr(1).Substring(2, splitarr(1).Length - 2)
                                        xch = CInt(command) - 11
                                        If xch < 15 And xch >= 0 Then
                                            command = "&H" & splitarr(3).Substring(2, splitarr(3).Length - 2)
                                            ' The channel's node list and NodeCount grow for every
                                            ' accepted part, even when its PAN is already known.
                                            gulfstreamcl.Channel(xch).nodearr.Add(command)
                                            gulfstreamcl.Channel(xch).NodeCount = gulfstreamcl.Channel(xch).NodeCount + 1
                                            ' The PAN list is searched by id. A new id is appended
                                            ' through AddPAN only after the last index has been
                                            ' reached without a match. A known PAN with a positive
                                            ' join value is marked permitJoin.
                                            If gulfstreamcl.PanList.Count = 0 Then
                                                command = "&H" & splitarr(1).Substring(2, splitarr(1).Length - 2)
                                                gulfstreamcl.AddPAN(splitarr(3), CInt(splitarr(5)), command)
                                                ' The extended PAN id is the 16 characters after the
                                                ' field's first two characters, converted with
                                                ' HexToString.
                                                gulfstreamcl.PanList(gulfstreamcl.PanList.Count - 1).extPanID = HexToString(splitarr(4).Substring(2, 16))
                                            Else
                                                Dim z As Integer
                                                For z = 0 To gulfstreamcl.PanList.Count - 1
                                                    If gulfstreamcl.PanList(z).ID = splitarr(3) Then
                                                        If splitarr(5) > 0 Then
                                                            gulfstreamcl.PanList(z).permitJoin = True
                                                        End If
                                                        Exit For
                                                    ElseIf z = gulfstreamcl.PanList.Count - 1 Then
                                                        command = "&H" & splitarr(1).Substring(2, splitarr(1).Length - 2)
                                                        gulfstreamcl.AddPAN(splitarr(3), CInt(splitarr(5)), command)
                                                        gulfstreamcl.PanList(gulfstreamcl.PanList.Count - 1).extPanID = HexToString(splitarr(4).Substring(2, 16))
                                                    End If

                                                Next
                                            End If
                                        End If
                                        strIn = strIn.Substring(intStart + (s2 + 1), strIn.Length - (intStart + s2 + 1))
                                        Try
                                            ' The progress update is wrapped so that a missing
                                            ' ProgUpdate target does not stop the scan.
                                            ProgUpdate.DynamicInvoke(xch + 1)
                                        Catch ex As Exception

                                        End Try


                                    End If


                                End If

                            End If
                        Next


                    Else
                        strglobal &= strIn
                        Exit Do
                    End If
                End If
                ' A separate "Finished" message, starting with character code 13, ends the scan.
                ' With intStart 0 the substring leaves strIn empty.
                If boolCommand("^" & Chr(13) & " Finished", strIn) Then
                    Dim s2 As Integer = strIn.Length
                    ActiveScan = False

                    strIn = strIn.Substring(intStart + s2, strIn.Length - (intStart + s2))

                End If
            End If



            ' Character code 15 messages report network operation results. The status is 30 when
            ' "AB" appears and 31 when "AD" appears. Otherwise it is characters 3 and 4 of the
            ' first "$" part converted to a number, so "70" selects the not-connected case.
            If boolCommand("^" & Chr(15), strIn) Then

                Dim commandstring As String = strIn.Substring(intStart, intEnd)
                Dim splitarr2() As String
                commandstring = CleanseData(commandstring, 0, True)
                splitarr2 = Split(commandstring, "$")
                Dim returntype As Integer
                If InStr(commandstring, "AB") > 0 Then
                    returntype = 30
                ElseIf InStr(commandstring, "AD") > 0 Then
                    returntype = 31
                Else
                    ' Two characters that are not a number make that conversion throw, and this
                    ' block has no Try around it.
                    returntype = splitarr2(0).Substring(3, 2)
                End If
                Select Case returntype

                    ' Statuses 70 and 94 blank the channel and PAN ids and show a message. 91
                    ' restores defaults and calls refreshData. 30 and 31 report failure. 90 and 0
                    ' report a created network using the stored channel and PAN id, with
                    ' criticalbox set.
                    Case 70
                        gulfstreamcl.netSettObj.NetworkChannel = ""
                        gulfstreamcl.netSettObj.PANID = ""
                        gulfstreamcl.netSettObj.extPANID = ""
                        Try
                            displayMsgThread.Abort()
                        Catch ex As Exception

                        End Try

                        msgboxtext = "Not connected to a zigbee network"
                        displayMsgThread = New Thread(oThread2)
                        displayMsgThread.Start()
                    Case 90
                        Try
                            displayMsgThread.Abort()
                        Catch ex As Exception

                        End Try
                        ' Status 90 marks the network as joined and sets the message text, but
                        ' starts no display thread here.
                        gulfstreamcl.netSettObj.JoinedNetwork = True
                        Try
                            AvailableNetworksFrm.NetUpdate.DynamicInvoke()
                        Catch ex As Exception

                        End Try
                        criticalbox = True
                        msgboxtext = "Network successfully created: channel " & gulfstreamcl.netSettObj.NetworkChannel & " panid " & gulfstreamcl.netSettObj.PANID
                    Case 91
                        gulfstreamcl.netSettObj.setDefaults()
                        Try
                            displayMsgThread.Abort()
                        Catch ex As Exception

                        End Try
                        refreshData()
                        msgboxtext = "Successfully left network"
                        displayMsgThread = New Thread(oThread2)
                        displayMsgThread.Start()
                        Try
                            AvailableNetworksFrm.NetUpdate.DynamicInvoke()
                        Catch ex As Exception

                        End Try

                    Case 94
                        gulfstreamcl.netSettObj.NetworkChannel = ""
                        gulfstreamcl.netSettObj.PANID = ""
                        gulfstreamcl.netSettObj.extPANID = ""
                        Try
                            displayMsgThread.Abort()
                        Catch ex As Exception

                        End Try
                        msgboxtext = "The network is not permitting joins. To allow joins press any button" & vbCrLf &
                            "of a dimmer that is currently on the network."
                        displayMsgThread = New Thread(oThread2)
                        displayMsgThread.Start()
                        Try
                            AvailableNetworksFrm.NetUpdate.DynamicInvoke()
                        Catch ex As Exception

                        End Try


                    Case 30
                        gulfstreamcl.netSettObj.NetworkChannel = ""
                        gulfstreamcl.netSettObj.PANID = ""
                        gulfstreamcl.netSettObj.extPANID = ""
                        msgboxtext = "Failed to create network"
                        displayMsgThread = New Thread(oThread2)
                        displayMsgThread.Start()
                        Try
                            AvailableNetworksFrm.NetUpdate.DynamicInvoke()
                        Catch ex As Exception

                        End Try
                    Case 31
                        gulfstreamcl.netSettObj.NetworkChannel = ""
                        gulfstreamcl.netSettObj.PANID = ""
                        gulfstreamcl.netSettObj.extPANID = ""
                        msgboxtext = "Failed to join network"
                        displayMsgThread = New Thread(oThread2)
                        displayMsgThread.Start()
                        Try
                            AvailableNetworksFrm.NetUpdate.DynamicInvoke()
                        Catch ex As Exception

                        End Try
                    Case 0
                        criticalbox = True
                        msgboxtext = "Network successfully created: channel " & gulfstreamcl.netSettObj.NetworkChannel & " panid " & gulfstreamcl.netSettObj.PANID
                        displayMsgThread = New Thread(oThread2)
                        displayMsgThread.Start()

                End Select

                ' strglobal is cleared and the message cut out whatever the status, including
                ' statuses that no case handles.
                strglobal = ""
                strIn = strIn.Remove(intStart, intEnd)


            End If

            ' A route error takes the 6-character makoid at +3, releases its route, clears all
            ' routes and sets RouteError. DebugMode adds an audible beep.
            If boolCommand("^d", strIn) Then
                If DebugMode Then
                    Beep()
                End If
                Dim deviceid As String = strIn.Substring(intStart + 3, 6)
                RouteError = True

                gulfstreamcl.ReleaseRoute(deviceid)
                gulfstreamcl.ClearRoutes()
                strIn = strIn.Remove(intStart, intEnd)
            End If

            ' A route report stores the text from +10, of length intEnd - 12, in RouteHash under
            ' the makoid at +3, replacing any earlier entry. An intEnd of 30 gives 18 characters.
            ' An incomplete report waits in strglobal.
            If boolCommand("^f", strIn) Then
                If InStr(testcommandstr, vbCr & vbLf) > 0 Then
                    Dim makoid As String = strIn.Substring(intStart + 3, 6)
                    Dim hashstring As String = strIn.Substring(intStart + 10, intEnd - 12)
                    strglobal = ""
                    If gulfstreamcl.RouteHash.ContainsKey(makoid) Then
                        gulfstreamcl.RouteHash.Item(makoid) = hashstring
                    Else
                        gulfstreamcl.RouteHash.Add(makoid, hashstring)
                    End If
                Else
                    strglobal &= strIn
                    Exit Do
                End If


                strIn = strIn.Remove(intStart, intEnd)
            End If
            ' "Error:" and "EVENT:" text is cut out without any action.
            If boolCommand("Error:", strIn) Then

                strIn = strIn.Remove(intStart, intEnd)
            End If

            If boolCommand("EVENT:", strIn) Then

                strIn = strIn.Remove(intStart, intEnd)
            End If
            ' This test is reached only at the end of a full 40th pass; branches that leave early
            ' to wait for more data skip it. strglobal is emptied, and whatever is left in strIn
            ' is dropped when the loop ends.
            If commandcount = 40 Then

                strglobal = ""
            End If
        Loop

    End Sub

#End Region

End Module
