' Holds controller-wide settings. Every exposed property is XmlIgnore, so XmlSerializer writes
' none of them, while binary serialization keeps every field.
Imports System.Xml.Serialization
Imports System

<Serializable()> Public Class Settings
  Private strFirmVersion, strRFVersion, strProgramDate, strProgrammer, strport As String
  Private intnumDevices, intcommbaud, intProjectType, intBaud1, intBaud2 As Integer

  <XmlIgnore()> Public Property numDevices() As Integer
    Get
      Return intnumDevices
    End Get
    Set(ByVal Value As Integer)
      intnumDevices = Value
    End Set
  End Property
  <XmlIgnore()> Public Property Port() As String
    Get
      Return strport
    End Get
    Set(ByVal Value As String)
      strport = Value
    End Set
  End Property
  ''' <summary>
  ''' The value is exposed as a string but stored as an integer. Setting "9600" stores 9600 and
  ''' reads back as "9600", and a non-numeric string fails on conversion.
  ''' </summary>
  <XmlIgnore()> Public Property CommBaud() As String
    Get
      Return intcommbaud
    End Get
    Set(ByVal Value As String)
      intcommbaud = Value
    End Set
  End Property
End Class
