Imports System.Diagnostics
Imports System.IO
Imports System.Threading
Imports Com_Lib
Imports JetStream_Lib
Imports ProgramData = JetStream.GlobalData
Imports ProgramParser = JetStream.Parser

''' <summary>
''' Jobs that rested on slips in the program (009), GulfStreamCL (010) and Comm (002): what the
''' gateway stand-in receives, and what the program makes of the stand-in's replies.
''' </summary>
Public Class SlipTests

    ' ---- the clock of a bridge ----

    <Fact>
    Public Sub ClockSetOnABridgeReadsBackAsTheSameDate()
        Using gateway As New ConnectionTests.StandIn("--devices rs232 --joined")
            Dim gulfstream As GulfStreamCL = ConnectProgram(gateway)
            Dim bridge As Integer = gulfstream.AddDevice("0x1001", "000D6F00004A5301", 42, False, "2.4", True)
            ProgramData.remoraForm = New RemoraFrm()
            ' Thursday (0-based 4) 16 January 2025, 2:05:09 PM (no daylight saving), as TestEventFrm passes them.
            gulfstream.SetTime(bridge, "02:05:09", "01/16/2025", 4, True)
            Assert.True(gateway.WaitForLog("clock set to 2025-01-16 14:05:09"), gateway.ReadLog())
            gulfstream.GetTime(bridge)
            ' What the bridge's editor shows of the clock read back.
            Dim shown As Func(Of String) = Function() gulfstream.DayOfWeek & " " & gulfstream.MonthStr & " " & gulfstream.MonthDate & ", " &
                                               gulfstream.Year & " " & gulfstream.Hour & ":" & gulfstream.Minute & " " & gulfstream.AMPM
            Assert.True(WaitFor(Function() shown() = "Thursday January 16, 2025 2:05 PM"), shown())
            ProgramData.remoraForm = Nothing
            gulfstream.Dispose()
        End Using
    End Sub

    ' ---- what the parser makes of the gateway's frames ----

    <Fact>
    Public Sub RouteErrorDropsTheRouteStoredForTheDevice()
        Using gateway As New ConnectionTests.StandIn("--devices dimmer --joined")
            Dim gulfstream As GulfStreamCL = ConnectProgram(gateway)
            Dim device As Integer = gulfstream.AddDevice("0x1001", "000D6F00004A5301", 0, True, "1.4", True)
            ProgramParser.parseData("^f 0x1001 0x2001 0x3001" & vbCrLf)
            gulfstream.IdentifyDevice(device)
            Assert.True(gateway.WaitForLog("<< App 0x1001 0x2001 0x3001 \r"), gateway.ReadLog())
            Assert.True(gateway.WaitForLog(">> ^\x0C 0x1001 0001  0002  00FFFF"), gateway.ReadLog())
            Thread.Sleep(200)
            ProgramParser.parseData("^d 0x1001" & vbCrLf)
            gulfstream.IdentifyDevice(device)
            Assert.True(WaitFor(Function() Count(gateway.ReadLog(), "sendUnicast 0x1001 1 1 0x0025") = 2), gateway.ReadLog())
            Assert.Equal(1, Count(gateway.ReadLog(), "<< App "))
            gulfstream.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub SendStatusOfADeliveredUnicastEndsItsWait()
        ' The dimmer has not joined, so nothing answers the unicast but the gateway's status.
        Using gateway As New ConnectionTests.StandIn("--devices dimmer")
            Dim gulfstream As GulfStreamCL = ConnectProgram(gateway)
            Dim device As Integer = gulfstream.AddDevice("0x1001", "000D6F00004A5301", 0, True, "1.4", True)
            gulfstream.IdentifyDevice(device)
            Assert.True(gateway.WaitForLog("sendUnicast 0x1001 1 1 0x0025"), gateway.ReadLog())
            ' Status 0 (sent) of the unicast on cluster 37 to 0x1001.
            ProgramParser.parseData("^" & Chr(14) & " 000008 0x1001 0000 0025 0000" & vbCrLf)
            ' Unanswered, it would go out again after the device ack delay (1000 ms).
            Thread.Sleep(2500)
            Assert.Equal(1, Count(gateway.ReadLog(), "sendUnicast 0x1001 1 1 0x0025"))
            gulfstream.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub AsciiStringsOfASceneReadBackAsWritten()
        Using gateway As New ConnectionTests.StandIn("--devices rs232 --joined")
            Dim gulfstream As GulfStreamCL = ConnectProgram(gateway)
            Dim bridge As Integer = gulfstream.AddDevice("0x1001", "000D6F00004A5301", 42, False, "2.4", True)
            Dim scene As Integer = gulfstream.AddScene(True, 5)
            Dim ascii As AsciiScene = gulfstream.SceneList(scene).asciiinfo
            ascii.Active = True
            ascii.AsciiOn = "PROJECTOR POWER ON 1"
            ascii.AsciiOff = "POWER OFF"
            gulfstream.SetAsciiSettings(bridge, scene)
            ascii.AsciiOn = ""
            ascii.AsciiOff = ""
            gulfstream.GetAsciiSettings(bridge, 1)
            Assert.True(WaitFor(Function() ascii.AsciiOff = "POWER OFF"), "read back: " & ascii.AsciiOn & "|" & ascii.AsciiOff)
            Assert.Equal("PROJECTOR POWER ON 1", ascii.AsciiOn)
            gulfstream.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub SceneTableGivesEachNewSceneTheLevelOfItsOwnRecord()
        ' The reply alone (no port): the project learns scenes 4 and 5 of the dimmer from its table.
        Dim gulfstream As New GulfStreamCL()
        gulfstream.Init()
        ProgramData.gulfstreamcl = gulfstream
        gulfstream.AddDevice("0x1001", "000D6F00004A5301", 0, True, "1.4", True)
        ' next 255, then name hash, scene ID, level, fade, delay (2 bytes each) per record.
        Dim table As String = Bytes(0, 255, 17, 17, 0, 4, 0, 100, 0, 2, 0, 0, 34, 34, 0, 5, 0, 40, 0, 5, 0, 3) & New String(Chr(0), 20)
        ProgramParser.parseData("^" & Chr(12) & " 0x1001 0001  002A  000019  0000 " & table & vbCrLf)
        Dim load As SceneLoads = gulfstream.SceneList(gulfstream.getSceneID(5)).loads(0)
        Assert.Equal({40, 5, 3}, {load.Level, load.FadeRate, load.Delay})
        Assert.Equal(100, gulfstream.SceneList(gulfstream.getSceneID(4)).loads(0).Level)
        gulfstream.Dispose()
    End Sub

    <Fact>
    Public Sub UsbDetectedReplyLeavesTheFrameAfterItWhole()
        Dim gulfstream As New GulfStreamCL()
        gulfstream.Init()
        ProgramData.gulfstreamcl = gulfstream
        gulfstream.AddDevice("0x1001", "000D6F00004A5301", 0, True, "1.4", True)
        Dim shown As String = ""
        ProgramData.DiscoveryUpdate = New Action(Of String, Boolean, Boolean, Boolean)(Sub(text, a, b, c) shown = text)
        ' A USB-detected reply (command 29), then the scene table of scene 5 in the same chunk.
        Dim table As String = Bytes(0, 255, 34, 34, 0, 5, 0, 40, 0, 5, 0, 3) & New String(Chr(0), 30)
        ProgramParser.parseData("^" & Chr(12) & " 0x1001 0001  0000  00001D  0000 " & vbCrLf &
                                "^" & Chr(12) & " 0x1001 0001  002A  000019  0000 " & table & vbCrLf)
        Assert.Equal("External Bridge", shown)
        Assert.Equal(40, gulfstream.SceneList(gulfstream.getSceneID(5)).loads(0).Level)
        gulfstream.Dispose()
    End Sub

    <Fact>
    Public Sub RepliesFromADeviceNotInTheListAreLeftWithoutAnError()
        Using window As New MainWindowTests.Window("")
            Dim report As Thread = ProgramParser.displayMsgThread
            ' From 0x9999: a button's settings (17), a scene list naming an unknown scene (25), daylight saving (275).
            ProgramParser.parseData("^" & Chr(12) & " 0x9999 0001  002A  000011  0000 " & Bytes(2, 0, 0, 0) & vbCrLf &
                                    "^" & Chr(12) & " 0x9999 0001  002A  000019  0000 " & Bytes(0, 255, 17, 17, 119, 119) & New String(Chr(0), 36) & vbCrLf &
                                    "^" & Chr(12) & " 0x9999 0001  002A  000113  0000 " & Bytes(2, 3, 1, 11) & vbCrLf)
            ' The parser reports an error on a thread of its own, ended here before it shows.
            Dim shown As Thread = ProgramParser.displayMsgThread
            If shown IsNot report Then shown.Abort()
            Assert.Same(report, shown)
        End Using
    End Sub

    ' ---- network commands ----

    <Fact>
    Public Sub NetworkCommandsReachTheGatewayAsItReadsThem()
        Using gateway As New ConnectionTests.StandIn("")
            Dim gulfstream As GulfStreamCL = ConnectionTests.Connect(gateway.Port)
            gulfstream.ActiveScan(True)
            gulfstream.StopScan()
            Assert.True(gateway.WaitForLog("stopScan\r"), gateway.ReadLog())
            gulfstream.CreateNetwork("0x4D5E", "JETSTRM3", 5, "0x0C")
            Assert.True(gateway.WaitForLog("<< formNetwork 0x0C 0x4D5E ""JETSTRM3"" 5\r"), gateway.ReadLog())
            ' The network of PAN 0x2B3C on channel 15, as an active scan lists it.
            gulfstream.AddPAN("0x2B3C", 1, "&H0F")
            gulfstream.PanList(0).extPanID = "JETSTRM2"
            gulfstream.JoinNetwork(2, 0, 4, True)
            Assert.True(gateway.WaitForLog("<< joinNetwork 0x0F 0x2B3C ""4A45545354524D32"" 4\r"), gateway.ReadLog())
            Assert.True(gateway.WaitForLog("now on channel 15 PAN 0x2B3C"), gateway.ReadLog())
            gulfstream.Dispose()
        End Using
    End Sub

    ' ---- Comm's reads ----

    <Fact>
    Public Sub ProbeAnswerSplitOverTwoReadsConnects()
        Dim folder As String = ConnectionTests.NewFolder()
        ' Answers getHardwareInfo (16 bytes with its CR) in two writes, 300 ms apart.
        File.WriteAllText(folder & "/answer.sh", "head -c 16 >/dev/null; printf '^\002 01.04.02 000D6F0000A1B2C3 SPLIT'; sleep 0.3; printf '\r\n'; cat >/dev/null" & vbLf)
        Dim device As Process = Process.Start(New ProcessStartInfo("socat", "pty,raw,echo=0,link=" & folder & "/tty ""SYSTEM:sh " & folder & "/answer.sh""") With {.UseShellExecute = False})
        Try
            WaitFor(Function() File.Exists(folder & "/tty"))
            Dim gulfstream As GulfStreamCL = ConnectionTests.Connect(folder & "/tty")
            Assert.True(gulfstream.Connected)
            gulfstream.Dispose()
        Finally
            device.Kill()
            device.WaitForExit()
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub BootloadHandsOnExactlyTheBytesRead()
        Using gateway As New ConnectionTests.StandIn("--devices dimmer --joined")
            Dim comm As Comm = ConnectComm(gateway)
            Dim received As New List(Of Byte)
            AddHandler comm.DataReceived, Sub(sender As Object, e As JalreLix.Communications.DataSent_or_ReceivedEventArgs)
                                              SyncLock received
                                                  received.AddRange(e.DataChars)
                                              End SyncLock
                                          End Sub
            Dim image As String = Path.Combine(gateway.folder, "dimmer.ebl")
            File.WriteAllBytes(image, New Byte(299) {})
            Dim done As New ManualResetEvent(False)
            comm.SendCmd("beginBootloader 0 ""000D6F00004A5301""" & vbCr)
            comm.StartDeviceBootload(image, Sub(s, e) done.Set(), Nothing, Nothing, Nothing)
            Assert.True(done.WaitOne(15000), gateway.ReadLog())
            ' 'C', then an ACK for each of the 3 blocks and for the EOT, with no byte added.
            SyncLock received
                Assert.Equal(New Byte() {67, 6, 6, 6, 6}, received.GetRange(0, 5).ToArray())
                Assert.DoesNotContain(CByte(0), received)
            End SyncLock
            comm.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub BootloadThatNeverStartsAsksTheGatewayToBeginAgain()
        Using gateway As New ConnectionTests.StandIn("--devices dimmer --joined")
            Dim comm As Comm = ConnectComm(gateway)
            Dim image As String = Path.Combine(gateway.folder, "dimmer.ebl")
            File.WriteAllBytes(image, New Byte(299) {})
            Dim failed As New ManualResetEvent(False)
            ' No beginBootloader went first, so nothing answers 'C' and the transfer fails after 20 s.
            comm.StartDeviceBootload(image, Nothing, Nothing, Nothing, Sub(s, e) failed.Set())
            Assert.True(failed.WaitOne(30000), gateway.ReadLog())
            Assert.True(gateway.WaitForLog("<< beginBootloader 3 ""FFFFFFFFFFFFFFFF""\r"), gateway.ReadLog())
            comm.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub CommandEndedAfterAnEarlierOneIsFoundInTheBuffer()
        Assert.True(Comm_Functions.boolCommand("OK", "A^OK^"))
        Assert.False(Comm_Functions.boolCommand("OK", "A^OK"))
    End Sub

    ' ---- helpers ----

    ''' <summary>The gateway link alone (002's Comm), its port open and the probe answered.</summary>
    Private Shared Function ConnectComm(ByVal gateway As ConnectionTests.StandIn) As Comm
        Dim comm As New Comm()
        comm.SystemType = 0
        comm.CommPort = gateway.Port
        comm.BaudRate = 115200
        comm.OpenPort()
        comm.TestConnection()
        Return comm
    End Function

    ''' <summary>GulfStreamCL connected to the stand-in, with the program's parser on its replies.</summary>
    Private Shared Function ConnectProgram(ByVal gateway As ConnectionTests.StandIn) As GulfStreamCL
        Dim gulfstream As GulfStreamCL = ConnectionTests.Connect(gateway.Port)
        ProgramData.gulfstreamcl = gulfstream
        AddHandler gulfstream.receivedQhandler, AddressOf ProgramParser.parseData
        Return gulfstream
    End Function

    Private Shared Function Bytes(ParamArray values() As Integer) As String
        Dim text As String = ""
        For Each value As Integer In values
            text &= Chr(value)
        Next
        Return text
    End Function

    Private Shared Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        For i As Integer = 1 To 50
            If condition() Then Return True
            Thread.Sleep(100)
        Next
        Return False
    End Function

    Private Shared Function Count(ByVal text As String, ByVal part As String) As Integer
        Return (text.Length - text.Replace(part, "").Length) \ part.Length
    End Function

End Class
