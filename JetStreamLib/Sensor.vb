' Holds a sensor's settings and reported state as plain values. These are two string identifiers,
' a name and status text, integer codes for device type and contact type, battery life, a master
' ID and an input ID, and flags for load and LED use. No property checks or converts its value.
' The class is not marked Serializable, so BinaryFormatter rejects it.
Imports System

Public Class Sensor
  Private intDeviceType, intContactType, intBattLife, intMasterID, intInputID As Integer
  Private strDeviceName, strmakoID, strEmberID, strstatus As String
  Private booluseLED, boolLoad As Boolean
  Public Property MakoID() As String
    Get
      Return strmakoID
    End Get
    Set(ByVal Value As String)
      strmakoID = Value
    End Set
  End Property
  Public Property EmberID() As String
    Get
      Return strEmberID
    End Get
    Set(ByVal Value As String)
      strEmberID = Value
    End Set
  End Property
  ''' <summary>
  ''' Status starts as Nothing rather than an empty string, so callers that compare or print it need
  ''' to handle Nothing.
  ''' </summary>
  Public Property Status() As String
    Get
      Return strstatus
    End Get
    Set(ByVal Value As String)
      strstatus = Value
    End Set
  End Property
  Public Property Type() As Integer
    Get
      Return intDeviceType
    End Get
    Set(ByVal Value As Integer)
      intDeviceType = Value
    End Set
  End Property
  Public Property ContactType() As Integer
    Get
      Return intContactType
    End Get
    Set(ByVal Value As Integer)
      intContactType = Value
    End Set
  End Property
  ''' <summary>
  ''' Battery life is an unchecked integer; the class keeps no range on it.
  ''' </summary>
  Public Property BatteryLife() As Integer
    Get
      Return intBattLife
    End Get
    Set(ByVal Value As Integer)
      intBattLife = Value
    End Set
  End Property
  Public Property Name() As String
    Get
      Return strDeviceName
    End Get
    Set(ByVal Value As String)
      strDeviceName = Value
    End Set
  End Property
  Public Property Load() As Boolean
    Get
      Return boolLoad
    End Get
    Set(ByVal Value As Boolean)
      boolLoad = Value
    End Set
  End Property
  Public Property UseLED() As Boolean
    Get
      Return booluseLED
    End Get
    Set(ByVal Value As Boolean)
      booluseLED = Value
    End Set
  End Property
  ''' <summary>
  ''' MasterID and InputID start at 0, so a 0 cannot be told apart from a value that was never set.
  ''' </summary>
  Public Property MasterID() As Integer
    Get
      Return intMasterID
    End Get
    Set(ByVal Value As Integer)
      intMasterID = Value
    End Set
  End Property
  Public Property InputID() As Integer
    Get
      Return intInputID
    End Get
    Set(ByVal Value As Integer)
      intInputID = Value
    End Set
  End Property
End Class
