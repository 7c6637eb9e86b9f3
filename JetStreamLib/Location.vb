' Keeps a site's address, coordinates, time zone and daylight-saving choice, and can fill a
' sunrise table through CalcAstro. CalcAstro passes the numeric parts of a position to
' Com_Lib.Comm_Functions.CalcSunRise, stores the table that comes back, and sets AstroCalculated
' to show whether a table came back. The table and that flag are XmlIgnore, so an XML round trip
' drops them and CalcAstro must run again; binary serialization keeps them.
Imports System.Xml.Serialization
Imports System

<Serializable()> Public Class Location
  Private strCity, strState, strZip, strAddress, strLatitude, strLongitude As String
  Private intTimeZone, intCountry As Integer
  ''' <summary>
  ''' Daylight saving is on by default, so a new Location uses it until UseDLSavings is set to
  ''' False.
  ''' </summary>
  Private useDaylightSavings As Boolean = True
  Private boolSunriseCalc As Boolean = False
  Public Property City() As String
    Get
      Return strCity
    End Get
    Set(ByVal Value As String)
      strCity = Value
    End Set
  End Property
  Public Property State() As String
    Get
      Return strState
    End Get
    Set(ByVal Value As String)
      strState = Value
    End Set
  End Property
  Public Property Zip() As String
    Get
      Return strZip
    End Get
    Set(ByVal Value As String)
      strZip = Value
    End Set
  End Property
  Public Property Address() As String
    Get
      Return strAddress
    End Get
    Set(ByVal Value As String)
      strAddress = Value
    End Set
  End Property
  Public Property Latitude() As String
    Get
      Return strLatitude
    End Get
    Set(ByVal Value As String)
      strLatitude = Value
    End Set
  End Property
  Public Property Longitude() As String
    Get
      Return strLongitude
    End Get
    Set(ByVal Value As String)
      strLongitude = Value
    End Set
  End Property
  Public Property TimeZone() As Integer 'hours around GMT
    Get
      Return intTimeZone
    End Get
    Set(ByVal Value As Integer)
      intTimeZone = Value
    End Set
  End Property
  Public Property Country() As Integer
    Get
      Return intCountry
    End Get
    Set(ByVal Value As Integer)
      intCountry = Value
    End Set
  End Property
  Public Property UseDLSavings() As Boolean
    Get
      Return useDaylightSavings
    End Get
    Set(ByVal Value As Boolean)
      useDaylightSavings = Value
    End Set
  End Property

  ''' <summary>
  ''' Declared with upper bounds 12 and 2, so it holds 13 by 3 integers. CalcAstro replaces the
  ''' whole array, and a call that gets no table back leaves it Nothing.
  ''' </summary>
  <XmlIgnore()> Public arrSunriseTable(12, 2) As Integer
  <XmlIgnore()> Public Property AstroCalculated() As Boolean 'time was calculated
    Get
      Return boolSunriseCalc
    End Get
    Set(ByVal Value As Boolean)
      boolSunriseCalc = Value
    End Set
  End Property
  ''' <summary>
  ''' The stored Latitude, Longitude and TimeZone are not read here; the caller passes numbers
  ''' instead. VB names ignore case, so inside this method the parameter timezone hides the TimeZone
  ''' property.
  ''' </summary>
  Function CalcAstro(ByVal timezone As Integer, ByVal LatDegrees As Integer, ByVal LatMinutes As Integer, ByVal LonDegrees As Integer, ByVal LonMinutes As Integer, ByVal westbool As Boolean, ByVal southbool As Boolean) As Boolean
    arrSunriseTable = Com_Lib.Comm_Functions.CalcSunRise(timezone, LatDegrees, LatMinutes, LonDegrees, LonMinutes, westbool, southbool)
    If Not arrSunriseTable Is Nothing Then
      boolSunriseCalc = True
      Return True
    Else
      boolSunriseCalc = False
      Return False
    End If
  End Function
End Class
