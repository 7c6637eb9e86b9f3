Imports System.Diagnostics
Imports System.IO
Imports System.Threading
Imports JetStream_Lib

' The tests share the machine's serial ports and the stand-ins' /dev/ttyUSB links, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The link to the gateway (010 GulfStreamCL over 002 Comm) against the gateway stand-in of
''' stubs/controller, which these tests start and stop through its start.sh. Under Mono the test
''' run needs LD_PRELOAD of the stand-in's modem-line library (start.sh --lib prints its path).
''' </summary>
Public Class ConnectionTests

    <Fact>
    Public Sub SystemConnectEndsConnectedAfterTheHardwareInfoReply()
        Using gateway As New StandIn("")
            Dim gulfstream As GulfStreamCL = Connect(gateway.Port)
            Assert.True(gulfstream.Connected)
            gulfstream.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub ProbeOnAPortWithNothingBehindItEndsNotConnected()
        Dim folder As String = NewFolder()
        Dim silent As Process = Process.Start(New ProcessStartInfo("socat", "pty,raw,echo=0,link=" & folder & "/tty ""SYSTEM:cat >/dev/null""") With {.UseShellExecute = False})
        Try
            For i As Integer = 1 To 50
                If File.Exists(folder & "/tty") Then Exit For
                Thread.Sleep(100)
            Next
            Dim gulfstream As GulfStreamCL = Connect(folder & "/tty")
            Assert.False(gulfstream.Connected)
            gulfstream.Dispose()
        Finally
            silent.Kill()
            silent.WaitForExit()
            Directory.Delete(folder, True)
        End Try
    End Sub

    Friend Shared Function Connect(ByVal port As String) As GulfStreamCL
        Dim gulfstream As New GulfStreamCL()
        gulfstream.Init()
        gulfstream.AutoConnect = False
        gulfstream.prjSettObj.Port = port
        gulfstream.prjSettObj.CommBaud = "115200"
        gulfstream.SystemConnect()
        Return gulfstream
    End Function

    Friend Shared Function NewFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "jetstream-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>The stand-in, started by start.sh in a folder of its own and stopped on Dispose.</summary>
    Friend NotInheritable Class StandIn
        Implements IDisposable

        Public ReadOnly Port As String
        Public ReadOnly folder As String = NewFolder()

        Public Sub New(ByVal options As String)
            Port = Script("--dir " & folder & " " & options).Trim()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Script("--dir " & folder & " --stop")
            Directory.Delete(folder, True)
        End Sub

        ''' <summary>What the stand-in has received and sent so far.</summary>
        Public Function ReadLog() As String
            Using reader As New StreamReader(New FileStream(Path.Combine(folder, "controller.log"), FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                Return reader.ReadToEnd()
            End Using
        End Function

        ''' <summary>Whether the log holds text within 5 s.</summary>
        Public Function WaitForLog(ByVal text As String) As Boolean
            For i As Integer = 1 To 50
                If ReadLog().Contains(text) Then Return True
                Thread.Sleep(100)
            Next
            Return False
        End Function

        ''' <summary>The lines of the log holding text.</summary>
        Public Function LogLines(ByVal text As String) As List(Of String)
            Dim found As New List(Of String)
            Using reader As New StringReader(ReadLog())
                Dim line As String = reader.ReadLine()
                While line IsNot Nothing
                    If line.Contains(text) Then found.Add(line)
                    line = reader.ReadLine()
                End While
            End Using
            Return found
        End Function

        ''' <summary>The first line of the log holding text, waiting up to 5 s for it.</summary>
        Public Function LogLine(ByVal text As String) As String
            For i As Integer = 1 To 50
                Dim found As List(Of String) = LogLines(text)
                If found.Count > 0 Then Return found(0)
                Thread.Sleep(100)
            Next
            Return Nothing
        End Function

        Private Shared Function Script(ByVal arguments As String) As String
            Dim directory As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
            While Not File.Exists(Path.Combine(directory.FullName, "stubs", "controller", "start.sh"))
                directory = directory.Parent
            End While
            Dim start As New ProcessStartInfo("bash", """" & Path.Combine(directory.FullName, "stubs", "controller", "start.sh") & """ " & arguments)
            start.UseShellExecute = False
            start.RedirectStandardOutput = True
            start.RedirectStandardError = True
            Using run As Process = Process.Start(start)
                Dim output As String = run.StandardOutput.ReadToEnd()
                run.StandardError.ReadToEnd()
                run.WaitForExit()
                Return output
            End Using
        End Function
    End Class

End Class
