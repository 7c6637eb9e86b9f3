Imports JetStream_Lib

''' <summary>
''' The commands that GulfStreamCL builds and queues, as the gateway stand-in receives them.
''' </summary>
Public Class CommandTests

    <Fact>
    Public Sub DeviceConfigurationGoesOutAsUnicastOnCluster5WithIts24ByteBody()
        Using gateway As New ConnectionTests.StandIn("--devices dimmer --joined")
            Dim gulfstream As GulfStreamCL = ConnectionTests.Connect(gateway.Port)
            Dim index As Integer = gulfstream.AddDevice("0x1001", "000D6F00004A5301", 0, True, "1.4", True)
            With gulfstream.DeviceList(index)
                .MinLevel = 10
                .DimRate = 300
                .Timeout = 0
                .FloorID = -1
                .RoomID = -1
                .LEDDayOn = 10
                .LEDDayOff = 2
                .LEDNightOn = 5
                .LEDNightOff = 1
                .BacklightOn = 8
                .BacklightOff = 0
            End With
            gulfstream.SendDevice(index, 5)

            ' preset 100, minimum 10, dim rate 300, soft rates 2 and 2, no timeout, flags dimmer +
            ' soft on + soft off, no floor or room, the six LED levels, DeviceID 1, one device.
            Dim expected As String = "sendUnicast 0x1001 1 1 0x0005 {640A012C000200020000000700000A020501080000010001} 24 "
            Assert.True(gateway.WaitForLog(expected), gateway.ReadLog())
            gulfstream.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub ButtonProgramCarriesTheSceneTimeoutOfEachGestureItsOwn()
        Using gateway As New ConnectionTests.StandIn("--devices keypad --joined")
            Dim gulfstream As GulfStreamCL = ConnectionTests.Connect(gateway.Port)
            Dim index As Integer = gulfstream.AddDevice("0x1001", "000D6F00004A5301", 3, False, "1.4", True)
            With gulfstream.DeviceList(index).buttonList(0)
                .tap.BtnAction = Button.action.SceneToggle
                .tap.RemoteID = 1
                .tap.SceneTimeout = 5
                .doubletap.BtnAction = Button.action.SceneActivate
                .doubletap.RemoteID = 2
                .doubletap.SceneTimeout = 30
            End With
            gulfstream.SendButton(index, 0, 15)

            ' Button 0: tap 7, hold 2, double tap 10; tap scene 1 with timeout 5, double tap scene 2
            ' with timeout 30.
            Dim expected As String = "0x000F {0007020A" & "000100050000000000000000" & "0002001E0000000000000000}"
            Assert.True(gateway.WaitForLog(expected), gateway.ReadLog())
            gulfstream.Dispose()
        End Using
    End Sub

End Class
