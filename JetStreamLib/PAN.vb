''' <summary>
''' Holds a network's identity as plain settable values: a short ID, an extended ID, a channel kept
''' as a string, and whether joining is permitted. No value is checked or converted, and unlike the
''' other classes here it is not marked Serializable.
''' </summary>
Public Class PAN
  Private panid, extpanidstr, strchannel, temp As String
  Private permitJoinbool As Boolean
  Public Property ID() As String
    Get
      Return panid
    End Get
    Set(ByVal Value As String)
      panid = Value
    End Set
  End Property
  Public Property extPanID() As String
    Get
      Return extpanidstr
    End Get
    Set(ByVal Value As String)
      extpanidstr = Value
    End Set
  End Property
  Public Property Channel() As String ' Holds channel number (11 - 26)
    Get
      Return strchannel
    End Get
    Set(ByVal Value As String)
      strchannel = Value
    End Set
  End Property
  Public Property permitJoin() As Boolean
    Get
      Return permitJoinbool
    End Get
    Set(ByVal Value As Boolean)
      permitJoinbool = Value
    End Set
  End Property
End Class
