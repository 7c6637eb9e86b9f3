' Describes a room by its own ID, the ID of its floor, a name and an active flag, all stored as
' given with no checks.
Imports System.Xml.Serialization
Imports System

<Serializable()> Public Class Room
  Private intFloorID, intRoomID, inthash As Integer
  Private strRoomName As String
  Private boolactive As Boolean
  Public Property ID() As Integer
    Get
      Return intRoomID
    End Get
    Set(ByVal Value As Integer)
      intRoomID = Value
    End Set
  End Property
  Public Property FloorID() As Integer
    Get
      Return intFloorID
    End Get
    Set(ByVal Value As Integer)
      intFloorID = Value
    End Set
  End Property
  Public Property Name() As String
    Get
      Return strRoomName
    End Get
    Set(ByVal Value As String)
      strRoomName = Value
    End Set
  End Property
  Public Property Active() As Boolean
    Get
      Return boolactive
    End Get
    Set(ByVal Value As Boolean)
      boolactive = Value
    End Set
  End Property
  ''' <summary>
  ''' XmlSerializer skips Hash, so after an XML round trip it reads back as zero until it is set
  ''' again; binary serialization still keeps the field.
  ''' </summary>
  <XmlIgnore()> Public Property Hash() As Integer
    Get
      Return inthash
    End Get
    Set(ByVal Value As Integer)
      inthash = Value
    End Set
  End Property
End Class
