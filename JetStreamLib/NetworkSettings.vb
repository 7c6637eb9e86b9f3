Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml.Serialization
Imports System

<Serializable()> Public Class NetworkSettings
  Private netjoined As Boolean
  Private netchannel, nodefunc, panidstr, extpanidstr, radiopwrstr As String

  ''' <summary>
  ''' The constructor does not call this, so the string fields stay Nothing on a new instance until
  ''' it is called.
  ''' </summary>
  Sub setDefaults()
    netjoined = False
    netchannel = ""
    NodeFunction = ""
    PANID = ""
    RadioPower = ""
    extPANID = ""
  End Sub
  ''' <summary>
  ''' Every property is XmlIgnore, so XML serialization writes none of these values. Binary
  ''' serialization still keeps the private fields.
  ''' </summary>
  <XmlIgnore()> Public Property JoinedNetwork() As Boolean
    Get
      Return netjoined
    End Get
    Set(ByVal Value As Boolean)
      netjoined = Value
    End Set
  End Property
  <XmlIgnore()> Public Property NetworkChannel() As String ' Holds channel number (11 - 26)
    Get
      Return netchannel
    End Get
    Set(ByVal Value As String)
      netchannel = Value
    End Set
  End Property
  <XmlIgnore()> Public Property NodeFunction() As String ' Holds Coordinator, Router or End Device
    Get
      Return nodefunc
    End Get
    Set(ByVal Value As String)
      nodefunc = Value
    End Set
  End Property
  <XmlIgnore()> Public Property PANID() As String ' Holds PAN ID (unique to network) - 64 bit address used as serial number
    Get
      Return panidstr
    End Get
    Set(ByVal Value As String)
      panidstr = Value
    End Set
  End Property

  <XmlIgnore()> Public Property extPANID() As String ' Holds PAN ID (unique to network) - 64 bit address used as serial number
    Get
      Return extpanidstr
    End Get
    Set(ByVal Value As String)
      extpanidstr = Value
    End Set
  End Property
  <XmlIgnore()> Public Property RadioPower() As String ' Radio power, good for range adjustment
    Get
      Return radiopwrstr
    End Get
    Set(ByVal Value As String)
      radiopwrstr = Value
    End Set
  End Property
End Class
