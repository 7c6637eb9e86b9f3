Imports System.ComponentModel
Imports JalreLix.Communications
Imports System.IO.Ports
Imports JalreLix.Encryption
Imports JalreLix.Communications.FileTransfer
Imports JalreLix.Communications.FileTransfer.XModem

''' <summary>
''' Serial link to the gateway: finds its port, sends queued commands one at a time with resends,
''' and hands the port to XModem for bootloads through IXModemConnection.
''' </summary>
Public Class Comm
    Implements IXModemConnection
    Implements IDisposable

    Private SysConnect As Boolean  'if the system is connected   
    Private resetglobal As Boolean
    Private connectionwait As System.Threading.AutoResetEvent
    Private boolxmodemstarted As Boolean
    Private cmdNum As String
    Private WithEvents serlPort As SerialPort
   
    Private SendObj As Send        'object to be sent over serial port 
     
    Private AppClosing As Boolean = False
    ''' <summary>
    ''' True under Mono, whose SerialPort has no ReceivedBytesThreshold and never raises
    ''' DataReceived; there PollPort reads the port instead.
    ''' </summary>
    Public Shared ReadOnly OnMono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing
    Private PollThread As System.Threading.Thread
    Private ReceivedData As Boolean = False  'returns true if the system receives data from the zumlink 
    Private SysType As Integer       'sets/checks the type of system version 1 or 0 - serial port formats are different 
    Private BoolSunriseCalc As Boolean = False  'sets/checks to see if the zmdm performed a sunrise calculation 
    Private strGlobal As String = ""
    Private updateAttempts As Integer
    Private bootloadmode As bootldmode
    Friend WithEvents SendTimer As System.Timers.Timer  'Timer to be used for sending commands

    Public AutoConnect As Boolean      'sets whether to automatically detect the com port or not
    Public SendQ As Queue = New Queue  'Sending Queue
    ''' <summary>
    ''' Upper bound 0 gives one slot, so only one command awaits an answer at a time.
    ''' </summary>
    Public AckArray(0) As Send         'Array keeps track of the commands that are waiting for an ack or nack

    Public Delegate Sub ProgressMadeHandler(ByVal quesize As Integer)
    Public Delegate Sub QueEmptyHandler()
    Public Delegate Sub QueSizeChangedHandler(ByVal quesize As Integer)
    Public Delegate Sub ReceiveQHandler(ByVal str As String)
    Public Delegate Sub SendErrorHandler(ByVal devid As Integer, ByVal cluster As Integer)

    Public Property SystemType() As Integer     'sets type of system for Comm class to use
        Get
            SystemType = SysType
        End Get
        Set(ByVal value As Integer)
            SysType = value
        End Set
    End Property

    Public Property BaudRate() As Integer
        Get
            BaudRate = serlPort.BaudRate
        End Get
        Set(ByVal value As Integer)
            serlPort.BaudRate = value
        End Set
    End Property
    Public Property ResetStr() As Boolean     'another way of handling the fact that the serial data received handler cannot separate logs
        Get
            ResetStr = resetglobal
        End Get
        Set(ByVal value As Boolean)
            resetglobal = value
        End Set
    End Property
    Public Property globalstr() As String     'stores the value of global string
        Get
            globalstr = strGlobal
        End Get
        Set(ByVal value As String)
            strGlobal = value
        End Set
    End Property
    Public Property CommPort() As String   'stores the system comm port to be used by the system object
        Get
            CommPort = serlPort.PortName
        End Get
        Set(ByVal value As String)
            serlPort.PortName = value
        End Set
    End Property
    Public Property ReceiveComplete() As Boolean   'returns whether or not receive is complete from zumlink
        Get
            ReceiveComplete = ReceivedData
        End Get
        Set(ByVal value As Boolean)
            ReceivedData = value
        End Set
    End Property
    Public Property BoolAstroCalc() As Boolean     'returns whether calculate zmdm sunrise completed
        Get
            BoolAstroCalc = BoolSunriseCalc
        End Get
        Set(ByVal value As Boolean)
            BoolSunriseCalc = value
        End Set
    End Property
    Public Property serport() As SerialPort        'sets and returns the serial port object to the system
        Get
            serport = serlPort
        End Get
        Set(ByVal value As SerialPort)
            serlPort = value
        End Set
    End Property

    'the serial port object is a property that points to the code in comm_functions
    'just to create the port object
    Public Property SendTimerEnabled() As Boolean  'sets enable property of the sendtimer
        Get
            SendTimerEnabled = SendTimer.Enabled
        End Get
        Set(ByVal value As Boolean)
            SendTimer.Enabled = value
        End Set
    End Property

    Public Sub OpenPort()
        Try
            If Not serlPort.IsOpen = True Then
                serlPort.Open()  'just open the serial port
                ' Drops bytes that arrived before opening so the first reply is not mixed with
                ' them.
                serlPort.DiscardInBuffer() 'discard the rubbish that comes in there 
                If OnMono AndAlso PollThread Is Nothing Then
                    PollThread = New System.Threading.Thread(AddressOf PollPort)
                    PollThread.IsBackground = True
                    PollThread.Start()
                End If
            End If
        Catch ex As Exception  'there was a problem opening the serial port 
            ' Open failures are swallowed; callers check IsOpen to see whether it worked.
            SysConnect = False
        End Try
    End Sub

    Public Sub ClosePort()
        Try
            SysConnect = False
            strGlobal = ""
            If serlPort.IsOpen Then
                serlPort.Close()  'if the serial port is open close the serial port
            End If
        Catch ex As Exception
            'im not sure what i do to error out 
        End Try
    End Sub
    ''' <summary>
    ''' Probes for the gateway. If the port is open, it sends the probe for SysType and waits up to
    ''' 3 s. Otherwise, with AutoConnect on, each port name is opened at the rate for SysType and
    ''' probed in turn, and the first port that answers is left open.
    ''' </summary>
    Public Sub TestConnection()

        Dim strtest As String = ""
        Dim i As Integer
        Dim PortNames() As String
        Dim SendObj As Send
        Try
            If serlPort.IsOpen = True Then
                'determine the type of system and send a different command based on this
                Select Case SysType
                    Case 0  'v1.3
                        SendCmd("getHardwareInfo" & ControlChars.Cr)
                    Case 1  'v1.4
                        SendCmd("^" & Chr(1))
                    Case 2  'v1.5

                        SendObj = New Send
                        SendObj.Command = "^0B0000"
                        SendObj.CommandFrmt = "^0B"
                        SendObj.Cluster = 11
                        SendObj.DeviceID = 0
                        ' The probe occupies the single AckArray slot and is cleared again if no
                        ' answer comes. SendTimer_Tick does not time out slots while SysConnect is
                        ' False.
                        AckArray(0) = SendObj

                        SendCmd(SendObj.Command)

                    Case 3
                        strtest = "^0B0000"
                        cmdNum = "0B"
                        SendCmd(strtest) 'make the zumlink connection


                End Select
                ' DataReceived sets this event, with SysConnect True, once a reply holding "^" &
                ' Chr(2) has come in with its CrLf, over one read or several.
                connectionwait.WaitOne(3000, False)

                If SysConnect = True Then
                    Exit Sub
                End If

                AckArray(0) = Nothing
                ClosePort()
                ' ClosePort leaves the port shut, so this nested call goes straight to the
                ' AutoConnect scan, or does nothing when AutoConnect is off.
                TestConnection()

            ElseIf AutoConnect = True Then
                PortNames = SerialPort.GetPortNames()
                For i = 0 To PortNames.Length - 1
                    ' Each system version uses its own rate: 0 at 115200, 1 at 38400, 2 and 3 at
                    ' 19200. Any other SysType opens no port and sends nothing.
                    Select Case SysType
                        Case 0
                            serlPort.BaudRate = 115200
                            serlPort.PortName = PortNames(i)
                            OpenPort()
                        Case 1
                            serlPort.BaudRate = 38400
                            serlPort.PortName = PortNames(i)
                            OpenPort()
                        Case 2
                            serlPort.BaudRate = 19200
                            serlPort.PortName = PortNames(i)
                            OpenPort()
                        Case 3
                            serlPort.BaudRate = 19200
                            serlPort.PortName = PortNames(i)
                            OpenPort()
                    End Select


                    If serlPort.IsOpen Then
                        Select Case SysType
                            Case 0
                                ' Makes the next received chunk clear globalstr before it is read.
                                ResetStr = True
                                strtest = "getHardwareInfo" & ControlChars.Cr
                                SendCmd(strtest)
                            Case 1
                                ResetStr = True
                                strtest = "^" & Chr(1)
                                SendCmd(strtest)
                            Case 2
                                ResetStr = True

                                SendObj = New Send
                                SendObj.Command = "^0B0000"
                                SendObj.CommandFrmt = "^0B"
                                SendObj.Cluster = 11
                                SendObj.DeviceID = 0
                                AckArray(0) = SendObj

                                SendCmd(SendObj.Command)

                            Case 3
                                strtest = "^0B0000"
                                cmdNum = "0B"
                                ResetStr = True
                                SendCmd(strtest)

                        End Select
                        connectionwait.WaitOne(3000, False)
                        If SysConnect = True Then
                            Exit Sub
                        End If
                        AckArray(0) = Nothing
                        ' Closing before the next name is tried means only the answering port is
                        ' open when the loop exits.
                        ClosePort()
                    End If
                Next i

            End If
        Catch ex As Exception
            ClosePort()

        End Try
    End Sub
    Public Sub CreateSerial()
        serlPort = New SerialPort()
        serlPort.RtsEnable = True                       'just sets the parameters for the serial port
        serlPort.DtrEnable = True
        serlPort.Handshake = Handshake.None
        serlPort.StopBits = StopBits.One
        serlPort.DataBits = 8
        serlPort.Parity = Parity.None
        ' A write that blocks longer than 2 s throws, and SendCmd turns that into a close and a
        ' fresh TestConnection.
        serlPort.ReadTimeout = 2000
        serlPort.WriteTimeout = 2000
        ' A threshold of 1 raises DataReceived for as little as one byte, so a reply can arrive
        ' split over several events.
        If Not OnMono Then serlPort.ReceivedBytesThreshold = 1
        portmode = JalreLix.Communications.FileTransfer.Mode.Communication
    End Sub

    Public Sub SendCmd(ByVal strcommand As String)
        Try
            If serlPort.IsOpen Then

                ' In Bootload mode command strings are not written, so they never interleave with
                ' the XModem stream.
                If portmode = Mode.Communication Then

                    Dim outbuf() As Byte = ConvToByte(strcommand)
                    serlPort.Write(outbuf, 0, outbuf.Length)
                    'copy the string to a byte array then write byte array 
                End If
            Else
                ClosePort()
            End If
        Catch ex As Exception
            ClosePort()     'just for error handling for now 
            ' A failed write closes the port and probes again; with AutoConnect on, this rescans
            ' every port name.
            TestConnection()
        End Try
    End Sub


    Public Sub InsertCommand(ByVal sendcmd As Send)
        'when this function is called it adds command to the queue and starts the timer if it is not started
        'timer processes the queue for any acks or nacks and also sends the next command if ack or nack has been asserted 
        If portmode = Mode.Communication Then
            SendQ.Enqueue(sendcmd)  'insert command into a queue
            SendTimer.Enabled = True   'start send timer if it hasnt started already

            ' Only type 0 commands are reported through QueChanged.
            If sendcmd.Type = 0 Then
                RaiseEvent QueChanged(SendQ.Count)    'rase an event to track the number of commands in the queue
            End If
        End If
    End Sub

    ''' <summary>
    ''' Walks the pending-ack slots. With nack False it runs once per SendTimer tick and counts each
    ''' entry's Time down by 50 ms. With nack True every occupied slot is handled at once as if a
    ''' nack arrived, without waiting for the countdown.
    ''' </summary>
    Public Sub ResendCommand(ByVal arr() As Send, ByVal nack As Boolean)
        'handles the transmission of commands that need to be resent
        'nack is true if the comm class is handing nacks
        'nack is false if the comm class is processing the timer to monitor response times 
        Dim snd As Send
        Dim strinput As String
        Dim type As Integer
        Dim i As Integer
        Try
            For i = 0 To arr.Length - 1
                'if the array has an object then
                If Not arr(i) Is Nothing Then
                    If nack Then    'if there is a nack then resend the command if the 
                        type = arr(i).Type
                        ' A type 0 command goes back into SendQ only while Tries is below 2. Both
                        ' this path and the dequeue in SendTimer_Tick add one to Tries. Past the
                        ' limit, SendError is raised with the command's device and cluster.
                        If arr(i).Tries < 2 Then
                            snd = New Send

                            ' The same Send object is requeued, so its Tries and Time carry over
                            ' into the next attempt.
                            snd = arr(i)
                            ' 1500 ms counted down in 50 ms steps gives a reply about 30 ticks
                            ' before the command counts as unanswered.
                            snd.Time = 1500
                            snd.Tries += 1
                            type = arr(i).Type
                            arr(i) = Nothing
                            ' Type 2 commands report progress but are never resent. Other types
                            ' leave the slot without any event.
                            If type = 0 Or type = 2 Then
                                If SendQ.Count > 0 Then
                                    RaiseEvent ProgressMade(SendQ.Count)
                                Else
                                    RaiseEvent QueDone()
                                End If
                                If type = 0 Then
                                    InsertCommand(snd)
                                End If
                            End If
                        Else
                            type = arr(i).Type
                            If type = 0 Then
                                If SendQ.Count > 0 Then
                                    RaiseEvent ProgressMade(SendQ.Count)
                                Else
                                    RaiseEvent QueDone()
                                    SendTimer.Enabled = False
                                End If
                                RaiseEvent SendError(arr(i).devicelistID, arr(i).Cluster)
                                arr(i) = Nothing
                            ElseIf type = 2 Then
                                If SendQ.Count > 0 Then
                                    RaiseEvent ProgressMade(SendQ.Count)
                                Else
                                    RaiseEvent QueDone()
                                    SendTimer.Enabled = False
                                End If
                                arr(i) = Nothing

                            End If
                        End If
                    Else
                        If arr(i).Time = 0 And arr(i).Tries < 2 Then
                            snd = New Send

                            snd = arr(i)
                            snd.Time = 1500
                            snd.Tries += 1
                            type = arr(i).Type
                            arr(i) = Nothing
                            If type = 0 Or type = 2 Then
                                If SendQ.Count > 0 Then
                                    RaiseEvent ProgressMade(SendQ.Count)
                                Else
                                    RaiseEvent QueDone()
                                End If
                                If type = 0 Then
                                    InsertCommand(snd)
                                End If
                            End If
                        ElseIf arr(i).Time = 0 Then
                            type = arr(i).Type
                            If type = 0 Then
                                If SendQ.Count > 0 Then
                                    RaiseEvent ProgressMade(SendQ.Count)
                                Else
                                    RaiseEvent QueDone()
                                    SendTimer.Enabled = False

                                End If
                                RaiseEvent SendError(arr(i).devicelistID, arr(i).Cluster)
                            ElseIf type = 2 Then
                                If SendQ.Count > 0 Then
                                    RaiseEvent ProgressMade(SendQ.Count)
                                Else
                                    RaiseEvent QueDone()
                                    SendTimer.Enabled = False

                                End If
                            End If
                            arr(i) = Nothing
                        Else
                            ' Time never goes negative: a remainder under 50 is clamped to 0, and
                            ' the entry is resent or dropped on the following tick.
                            If arr(i).Time >= 50 Then
                                arr(i).Time -= 50
                            Else
                                arr(i).Time = 0
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' An exception ends this pass over the array; the remaining slots are handled on the
            ' next tick.
            strinput = ex.ToString()
        End Try
    End Sub

    Private Enum bootldmode
        device = 0
        usb = 1
    End Enum

    Public Sub StartDeviceBootload(ByVal filename As String, ByVal completehandler As EventHandler, ByVal canceledhandler As EventHandler, ByVal progresshandler As JalreLix.Communications.FileTransfer.ProgressEventHandler, ByVal failedhandler As FailedHandler)
        portmode = JalreLix.Communications.FileTransfer.Mode.Bootload
        bootloadmode = bootldmode.device
        updateAttempts = 0
        ' Device and system bootloads differ only in bootloadmode, which decides whether "2" & Cr
        ' is sent after success. Both use a 20 second timeout.
        StartTransfer(filename, 20, completehandler, progresshandler, canceledhandler, failedhandler)
    End Sub
    Public Sub StartSystemBootload(ByVal filename As String, ByVal completehandler As EventHandler, ByVal canceledhandler As EventHandler, ByVal progresshandler As JalreLix.Communications.FileTransfer.ProgressEventHandler, ByVal failedhandler As FailedHandler)
        portmode = JalreLix.Communications.FileTransfer.Mode.Bootload
        updateAttempts = 0
        bootloadmode = bootldmode.usb
        StartTransfer(filename, 20, completehandler, progresshandler, canceledhandler, failedhandler)
    End Sub
    ''' <summary>
    ''' True if any slot holds a command; an empty array gives False.
    ''' </summary>
    Public Function PendingCommands(ByVal arr() As Object) As Boolean
        Dim i As Integer
        For i = 0 To arr.Length - 1
            If Not arr(i) Is Nothing Then
                Return True
            End If
        Next
        PendingCommands = False
    End Function
    ''' <summary>
    ''' Returns the first free slot, or -1 when every slot is taken or the array is empty.
    ''' </summary>
    Public Function AvailableForInsert(ByVal arr() As Object) As Integer
        Dim i As Integer
        For i = 0 To arr.Length - 1
            If arr(i) Is Nothing Then
                Return i
            End If
        Next
        AvailableForInsert = -1
    End Function

    Public Property Connected() As Boolean   'just for the sake of returning and setting whether system is connected to the com port or not
        Get
            Connected = SysConnect

        End Get
        Set(ByVal value As Boolean)
            SysConnect = value
        End Set
    End Property

    Public Sub Dispose() Implements System.IDisposable.Dispose
        Try
            While serlPort.BytesToRead > 0
               
            End While
            AppClosing = True
            If serlPort.IsOpen Then
                SysConnect = False
                serlPort.DiscardInBuffer()
                serlPort.DiscardOutBuffer()
                serlPort.Close()
                serlPort.Dispose()
                SendTimer.Enabled = False
            End If

        Catch ex As Exception
            AppClosing = True
        End Try
    End Sub

    Public Sub New()
        CreateSerial()
        SendTimer = New System.Timers.Timer()
        ' 50 ms matches the step ResendCommand subtracts from each pending command's Time.
        SendTimer.Interval = 50
        SendTimer.Enabled = False
        connectionwait = New System.Threading.AutoResetEvent(False)
    End Sub

    Public Event receivedQhandler As ReceiveQHandler
    Public Event QueChanged As QueSizeChangedHandler
    Public Event ProgressMade As ProgressMadeHandler
    Public Event SendError As SendErrorHandler
    Public Event QueDone As QueEmptyHandler

    Private Sub serlPort_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles serlPort.Disposed

    End Sub
    ''' <summary>
    ''' Started by OpenPort under Mono only: hands what arrives to serlPort_DataReceived, as the
    ''' DataReceived event does on Windows, until Dispose.
    ''' </summary>
    Private Sub PollPort()
        Do Until AppClosing
            Try
                If serlPort.IsOpen AndAlso serlPort.BytesToRead > 0 Then serlPort_DataReceived(serlPort, Nothing)
            Catch ex As Exception
            End Try
            System.Threading.Thread.Sleep(10)
        Loop
    End Sub
    ''' <summary>
    ''' Runs on the serial port's event thread. In Bootload mode, and in FileTransfer mode once
    ''' XModem has taken the port, the raw bytes go to the XModem transfer through DataReceived.
    ''' Otherwise they become a string, one character per byte.
    ''' </summary>
    Private Sub serlPort_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles serlPort.DataReceived
        Dim strtemp As String

        If portmode = Mode.Bootload Or portmode = Mode.FileTransfer Then
            strtemp = ""
            Try
                Dim rcvBuffer(serlPort.BytesToRead - 1) As Byte
                Dim r As Integer = serlPort.Read(rcvBuffer, 0, rcvBuffer.Length)
                ReDim Preserve rcvBuffer(r - 1)

                OnStringReceived(rcvBuffer)

            Catch ex As Exception

            End Try
        Else
            Dim inbuffer(1) As Byte
            strtemp = ""
            Try
                ' Before a connection exists, input is screened only for the probe answer and
                ' acks. After it, every chunk is passed on as it arrives, unframed.
                If SysConnect = False Then

                    If resetglobal = True Then
                        strGlobal = ""
                        resetglobal = False
                    End If
                    ' Starts from globalstr so text kept from earlier chunks is matched together
                    ' with the new bytes.
                    strtemp = strGlobal
                    While serlPort.BytesToRead > 0
                        Dim inbt As Byte = CByte(serlPort.ReadByte)
                        strtemp = strtemp & Chr(inbt)

                        ' portmode can be switched by another thread during the read; once it is
                        ' Bootload, the rest of the input is dropped.
                        If portmode = JalreLix.Communications.FileTransfer.Mode.Bootload Then
                            serlPort.DiscardInBuffer()
                            Exit Sub
                        End If
                    End While
                    ' Kept, so an answer split over several reads is matched whole.
                    strGlobal = strtemp

                    If InStr(strtemp, "^" & Chr(2)) > 0 And strtemp.Length > 2 Then
                        ' The answer counts, and is passed on, only once its CrLf has come too.
                        If InStr(strtemp, ControlChars.CrLf) Then
                            SysConnect = True
                            RaiseEvent receivedqhandler(strtemp)
                            connectionwait.Set()
                        End If
                    End If
                    ' An ack while not connected is passed on and ends handling of this chunk.
                    If InStr(strtemp, Chr(6)) > 0 Then   'system objects do not respond to acks yet
                        RaiseEvent receivedqhandler(strtemp)
                        Exit Sub
                    End If
                Else
                    
                    strtemp = ""
                    While serlPort.BytesToRead > 0
                        Dim inbt As Byte = CByte(serlPort.ReadByte)
                        strtemp = strtemp & Chr(inbt)
                        If portmode = JalreLix.Communications.FileTransfer.Mode.Bootload Then
                            serlPort.DiscardInBuffer()
                            Exit Sub
                        End If
                    End While

                    RaiseEvent receivedqhandler(strtemp)
                End If
            Catch ex As Exception
            End Try

        End If

    End Sub



    ''' <summary>
    ''' Runs on a thread-pool thread every 50 ms while enabled, so events raised from here and from
    ''' ResendCommand reach handlers off the UI thread.
    ''' </summary>
    Private Sub SendTimer_Tick(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles SendTimer.Elapsed
        Dim count As Integer
        Dim cmd As Send

        Try
            If SysConnect And portmode = Mode.Communication Then

                ' Timeouts run first, so a slot freed in this tick can take the next queued
                ' command straight away.
                ResendCommand(AckArray, False)
                If SysConnect And SendQ.Count > 0 Then

                    ' AckArray has one slot, so only one command is in flight; the next is
                    ' dequeued only after that slot is cleared.
                    count = AvailableForInsert(AckArray)
                    If count >= 0 Then
                        
                        cmd = CType(SendQ.Dequeue, Send)
                        ' Counts the first transmission as a try, which ResendCommand compares
                        ' against 2.
                        cmd.Tries += 1
                        AckArray(count) = cmd  'insert the command to be sent into the ack array
                        SendCmd(cmd.Command)

                    End If
                End If
            End If
            ' Dispose sets AppClosing, and the timer stops itself on the next tick.
            If AppClosing Then
                SendTimer.Enabled = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    ReadOnly Property Name() As String Implements JalreLix.Communications.FileTransfer.IXModemConnection.Name
        Get
            Return serlPort.PortName
        End Get
    End Property

    Sub Open() Implements JalreLix.Communications.FileTransfer.IXModemConnection.Open

    End Sub

    Sub Close() Implements JalreLix.Communications.FileTransfer.IXModemConnection.Close
    End Sub
    Sub SendCommand(ByVal data() As Byte) Implements JalreLix.Communications.FileTransfer.IXModemConnection.SendCommand
        serlPort.Write(data, 0, data.Length)
    End Sub

    Sub SendCommand(ByVal data As String) Implements JalreLix.Communications.FileTransfer.IXModemConnection.SendCommand
        serlPort.Write(data)
    End Sub


    Private Sub OnStringReceived(ByVal datareceived() As Byte)
        RaiseEvent DataReceived(Me, New DataSent_or_ReceivedEventArgs(datareceived, DateTime.Now))
    End Sub

    Private Sub OnStringSent(ByVal datasent() As Byte)
        RaiseEvent DataSent(Me, New DataSent_or_ReceivedEventArgs(datasent, DateTime.Now))
    End Sub

    Private Sub OnError(ByVal [error] As Exception)
        RaiseEvent [Error](Me, [error])
    End Sub


    Public Event DataReceived As StringReceivedHandler Implements IXModemConnection.DataReceived
    Public Event DataSent As StringSentHandler Implements IXModemConnection.DataSent
    Public Event [Error] As ErrorReceiveHandler Implements IXModemConnection.Error

    ''' <summary>
    ''' The first failure of a transfer sends the bootloader command and allows one more try. A
    ''' second failure returns to Communication mode and reports " complete failed".
    ''' </summary>
    Sub FailedTransfer(ByVal sender As Object, ByVal e As FailureEventArgs) Handles xmod.Failed

        If updateAttempts > 0 Then
            portmode = Mode.Communication
            xmod = Nothing
            updateAttempts = 0
            boolxmodemstarted = False
            ' Transfer status reaches the application as strings starting with "^" and Tab, on the
            ' same event as gateway replies.
            RaiseEvent receivedqhandler("^" & ControlChars.Tab & " complete failed")

        Else
            updateAttempts += 1
            ' SendCmd writes only in Communication mode, so the mode is switched for the command
            ' and then put back as the failed transfer left it.
            Dim transferMode As JalreLix.Communications.FileTransfer.Mode = portmode
            portmode = Mode.Communication
            SendCmd("beginBootloader 3 " & ControlChars.Quote & "FFFFFFFFFFFFFFFF" & ControlChars.Quote & ControlChars.Cr)
            portmode = transferMode


        End If

    End Sub
    Private Sub xmodem_Cancel(ByVal sender As Object, ByVal e As System.EventArgs) Handles xmod.Canceled

        portmode = Mode.Communication
        xmod = Nothing
        updateAttempts = 0
        boolxmodemstarted = False
        RaiseEvent receivedqhandler("^" & ControlChars.Tab & " cancelled")

    End Sub

    Private Sub xmodem_BlockUpdated(ByVal sender As Object, ByVal e As XModemProgressEventArgs) Handles xmod.ProgressEvent

        If Not e.ErrorReceived Then

            ' Progress is "^", Tab, then the current and total block numbers separated by a space,
            ' e.g. block 12 of 340 gives "12 340" after the Tab.
            RaiseEvent receivedqhandler("^" & ControlChars.Tab & e.CurrentBlockNumber.ToString & " " & e.NumberofBlocks.ToString)
        End If

    End Sub
    ''' <summary>
    ''' portmode goes back to Communication before SendCmd, otherwise the closing "2" would not be
    ''' written.
    ''' </summary>
    Private Sub xmodem_Complete(ByVal sender As Object, ByVal e As System.EventArgs) Handles xmod.Complete
        portmode = Mode.Communication
        boolxmodemstarted = False
        ' Clearing xmod makes the next StartTransfer build a new XModem with the handlers passed
        ' to it.
        xmod = Nothing
        updateAttempts = 0

        If bootloadmode = bootldmode.usb Then
            SendCmd("2" & ControlChars.Cr)
        End If
        RaiseEvent receivedqhandler("^" & ControlChars.Tab & " complete success")

    End Sub

    Sub StartTransfer(ByVal filename As String)
        ' An existing XModem is reused as is, so a different file name or timeout has no effect
        ' until xmod is cleared by complete, cancel or final failure.
        If xmod Is Nothing Then
            xmod = New XModem(filename, Me, 20.0)
        End If
        xmod.StartTransfer()
    End Sub

    Sub StartTransfer(ByVal fileName As String, ByVal timeOutseconds As Double, ByVal CompleteHandler As EventHandler, ByVal ProgressHandler As ProgressEventHandler, ByVal CanceledHandler As EventHandler, ByVal FailedHandler As FailedHandler) Implements IXModemConnection.StartTransfer
        If xmod Is Nothing Then
            xmod = New XModem(fileName, Me, timeOutseconds, CompleteHandler, CanceledHandler, ProgressHandler, FailedHandler)
        End If
        xmod.StartTransfer()
    End Sub
    Sub StopTransfer() Implements IXModemConnection.StopTransfer
        If Not xmod Is Nothing Then
            xmod.CancelTransfer()
        End If
    End Sub

    Private WithEvents xmod As XModem ' Global xmodem transfer class used when updating

    ReadOnly Property XModem() As XModem Implements JalreLix.Communications.FileTransfer.IXModemConnection.XModem
        Get
            Return xmod

        End Get
    End Property

    Property Mode() As JalreLix.Communications.FileTransfer.Mode Implements JalreLix.Communications.FileTransfer.IXModemConnection.Mode
        Set(ByVal value As JalreLix.Communications.FileTransfer.Mode)
            portmode = value
        End Set
        Get
            Return portmode
        End Get
    End Property

    ''' <summary>
    ''' CreateSerial sets this to Communication. Bootload is set by the bootload starters or the
    ''' Mode property, and cleared on complete, cancel or final failure.
    ''' </summary>
    Dim portmode As JalreLix.Communications.FileTransfer.Mode

#Region "OnProertyChanged"
    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Private Sub OnPropertyChanged(ByVal PropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(PropertyName))
    End Sub
#End Region
    Private Sub Comm_DataReceived(sender As Object, e As DataSent_or_ReceivedEventArgs) Handles Me.DataReceived

    End Sub
End Class
