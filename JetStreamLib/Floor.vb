' Holds one floor record: an ID, a name, an active flag and a hash value, with each property
' simply reading or writing its private field.
Imports System.Xml.Serialization

<Serializable()> _
Public Class Floor


    Private intFloorID As Integer
    Private inthash As Integer
    Private strFloorName As String
    Private boolactive As Boolean

    Public Property ID() As Integer
        Get
            Return intFloorID
        End Get
        Set(ByVal Value As Integer)
            intFloorID = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return strFloorName
        End Get

        Set(ByVal Value As String)
            strFloorName = Value
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer skips Hash, so an XML round trip brings it back as 0, while binary
    ''' serialization still keeps inthash.
    ''' </summary>
    <XmlIgnore()> _
    Public Property Hash() As Integer
        Get
            Return inthash
        End Get

        Set(ByVal Value As Integer)
            inthash = Value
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


End Class
