' Records one device's part in a scene: the scene and device it belongs to, its own ID within the
' scene, the fade rate, delay and level to apply, and two device identifiers. Scene.AddDevice
' fills every field, and values are stored without checks.
Imports System

<Serializable()> Public Class SceneLoads
  Private intLoadID, intSceneID, intdeviceID, intFadeRate, intDelay, intLevel As Integer
  Private strmakoID, stremberid As String
  Public Property ID() As Integer
    Get
      Return intLoadID
    End Get
    Set(ByVal Value As Integer)
      intLoadID = Value
    End Set
  End Property
  ''' <summary>
  ''' Taken from the owning scene's ID when the load is added. Changing Scene.ID later leaves this
  ''' value as it was.
  ''' </summary>
  Public Property SceneID() As Integer
    Get
      Return intSceneID
    End Get
    Set(ByVal Value As Integer)
      intSceneID = Value
    End Set
  End Property
  Public Property DeviceID() As Integer
    Get
      Return intdeviceID
    End Get
    Set(ByVal Value As Integer)
      intdeviceID = Value
    End Set
  End Property
  Public Property FadeRate() As Integer
    Get
      Return intFadeRate
    End Get
    Set(ByVal Value As Integer)
      intFadeRate = Value
    End Set
  End Property
  Public Property Delay() As Integer
    Get
      Return intDelay
    End Get
    Set(ByVal Value As Integer)
      intDelay = Value
    End Set
  End Property
  Public Property Level() As Integer
    Get
      Return intLevel
    End Get
    Set(ByVal Value As Integer)
      intLevel = Value
    End Set
  End Property
  ''' <summary>
  ''' makoID and emberID are taken from the device when the load is added. If the device's
  ''' identifiers are later replaced, these keep the old values.
  ''' </summary>
  Public Property makoID() As String
    Get
      Return strmakoID
    End Get
    Set(ByVal Value As String)
      strmakoID = Value
    End Set
  End Property
  Public Property emberID() As String
    Get
      Return stremberid
    End Get
    Set(ByVal Value As String)
      stremberid = Value
    End Set
  End Property
End Class
