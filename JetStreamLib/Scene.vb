' Groups device loads into a scene. AddDevice builds a SceneLoads entry from a device and appends
' it, and RemoveDevice takes the device's first entry back out. Both adjust the device's
' SceneCount so it tracks how many scenes use that device.
Imports System.Collections.Generic
Imports System.Xml.Serialization
Imports System

<Serializable()> Public Class Scene
  Private intSceneID, intloads, inttpport, inthash As Integer
  Private strSceneName As String
  Public asciiinfo As New AsciiScene
  Public loads As New List(Of SceneLoads)
  Public Property ID() As Integer
    Get
      Return intSceneID
    End Get
    Set(ByVal Value As Integer)
      intSceneID = Value
    End Set
  End Property
  Public Property TPPort() As Integer
    Get
      Return inttpport
    End Get
    Set(ByVal Value As Integer)
      inttpport = Value
    End Set
  End Property
  Public Property numLoads() As Integer
    Get
      Return intloads
    End Get
    Set(ByVal Value As Integer)
      intloads = Value
    End Set
  End Property
  Public Property Name() As String
    Get
      Return strSceneName
    End Get
    Set(ByVal Value As String)
      strSceneName = Value
    End Set
  End Property
  <XmlIgnore()> Public Property Hash() As Integer
    Get
      Return inthash
    End Get
    Set(ByVal Value As Integer)
      inthash = Value
    End Set
  End Property
  Function AddDevice(ByVal id As Integer, ByRef dev As Device, ByVal level As Integer, ByVal rate As Integer, ByVal delay As Integer)
    Dim tmploadscene As New SceneLoads
    tmploadscene.Delay = delay
    tmploadscene.FadeRate = rate
    tmploadscene.DeviceID = id
    tmploadscene.makoID = dev.MakoID
    tmploadscene.emberID = dev.EmberID
    ' Load IDs come from numLoads, which RemoveDevice never lowers. Add three loads (IDs 0, 1, 2),
    ' remove one, and add again: the new load gets ID 3 but sits at index 2, which is the value
    ' returned.
    tmploadscene.ID = intloads
    tmploadscene.Level = level
    tmploadscene.SceneID = intSceneID
    loads.Add(tmploadscene)
    intloads += 1
    dev.SceneCount += 1
    Return (loads.Count - 1)
  End Function
  Sub RemoveDevice(ByVal deviceid As Integer, ByRef dev As Device)
    Dim q As Integer
    For q = 0 To loads.Count - 1
      If Not loads(q) Is Nothing Then
        If loads(q).DeviceID = deviceid Then
          ' Exit For is needed because the loop bound was fixed at the start, so continuing after
          ' RemoveAt would index past the shortened list. It also means only the first matching
          ' load is removed.
          loads.RemoveAt(q)
          Exit For
        End If
      End If
    Next q
    ' This runs even when no load matched, so the count still drops, but it never goes below zero.
    If dev.SceneCount > 0 Then
      dev.SceneCount -= 1
    End If
  End Sub
  Sub New()
    asciiinfo.AsciiOn = ""
    asciiinfo.AsciiOff = ""
  End Sub
End Class
