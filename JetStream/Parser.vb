' Holds the parser's shared state and its worker threads, each bound to a routine through a
' ThreadStart delegate, plus a routine that refreshes the device list.
Imports System.Threading
Imports JetStream.JetStreamDeviceInterface


Partial Module Parser

    Dim InBuff As String
    Dim strglobal As String
    Dim commandstr As String
    Dim testcommandstr As String
    Dim msgboxtext As String
    Dim criticalbox As Boolean
    Dim intStart As Integer
    Dim intEnd As Integer
    Dim intDevID As Integer
    Dim strShortID As String
    Dim remoteDevice As JetStream_Lib.Device
    Dim sensorDevice As JetStream_Lib.Sensor
    Public intDeviceCount As Integer
    Public Event ReportInEvent As ReportInHandler

    'Create the threads that will control the operations
    Dim oThread As New ThreadStart(AddressOf namedevice)
    Dim oThread2 As New ThreadStart(AddressOf openMsgBox)
    Dim oThread3 As New ThreadStart(AddressOf GlobalSubs.RefreshDevices)
    Dim oThread4 As New ThreadStart(AddressOf RemoteThread)
    Dim oThread5 As New ThreadStart(AddressOf SensorThread)

    ''' <summary>
    ''' These Thread objects are only built here, not started, and a .NET Thread can run only once,
    ''' so a second run needs a new Thread.
    ''' </summary>
    Public displayMsgThread As New Thread(oThread2) 'thread created when a report-in is processed
    Public nameDeviceThread As New Thread(oThread) 'thread created when a report-in is processed
    Public nameRemoteThread As New Thread(oThread4)
    Public nameSensorThread As New Thread(oThread5)
    ''' <summary>
    ''' This uses the same delegate as nameRemoteThread, so both threads run RemoteThread.
    ''' </summary>
    Dim reportinthread As New Thread(oThread4)

    Private Sub reportInSub()
        GlobalSubs.RefreshDevices()

    End Sub

End Module
