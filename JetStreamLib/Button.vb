' Describes one keypad button and turns its three gestures into hex parameter text. Each Button
' owns three ButtonFunction objects, tap, pressandhold and doubletap, which the constructor
' creates. Each Get...Params property reads the matching function's BtnAction and picks a field
' layout for it, writing Level, Rate, SceneTimeout and numeric ids as a high byte and a low byte
' in hex. The two scene mask arrays hold zeros until CreateMasks sets them to 1, which
' Device.CreateButtons does for each button it makes. msb, lsb, rate and tempid are scratch fields
' the getters overwrite, and each value is written before it is read.
Imports Com_Lib.Comm_Functions
<Serializable()> Public Class Button
    Private intID, intDeviceID, intLevel, intRate As Integer
    Private strremoteID As String
    ''' <summary>
    ''' Action codes kept in ButtonFunction.BtnAction as a plain Integer; the getters compare
    ''' against these values, and 0 (null) falls to each getter's default branch.
    ''' </summary>
    Enum action
        null = 0
        LocalToggle = 1
        LocalDim = 2
        LocalToLevel = 3
        RemoteToggle = 4
        RemoteDim = 5
        RemoteToLevel = 6
        SceneToggle = 7
        SceneDim = 8
        SceneToLevel = 9
        SceneActivate = 10
        ''' <summary>
        ''' Because CustomMSG has the value 7, every getter handles it exactly as SceneToggle and no
        ''' branch can tell the two apart.
        ''' </summary>
        CustomMSG = SceneToggle 'a scene button; with Toggle it also carries the scene masks
        ''' <summary>
        ''' DevSCA has the value 4, so it takes the RemoteToggle branches, which emit RemoteID as
        ''' text.
        ''' </summary>
        DevSCA = RemoteToggle 'a button bound to its own device's EmberID
    End Enum

    ''' <summary>
    ''' SceneActMask(127) makes 128 elements, indexes 0 to 127. XmlIgnore keeps both mask arrays out
    ''' of XML serialization, so an object rebuilt from XML has all-zero masks until CreateMasks
    ''' runs again.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Public SceneActMask(127) As Integer
    <Xml.Serialization.XmlIgnore()> Public SceneDeActMask(127) As Integer

    ''' <summary>
    ''' Class-level Dim makes these private fields; they are scratch space for the byte split, not
    ''' settings.
    ''' </summary>
    Dim msb, lsb, rate, tempid As Integer
    ''' <summary>
    ''' Public fields, each set to a fresh ButtonFunction by New, so they are not Nothing unless a
    ''' caller replaces them.
    ''' </summary>
    Public tap As ButtonFunction
    Public pressandhold As ButtonFunction
    Public doubletap As ButtonFunction

    Public Property ID() As Integer
        Get
            Return intID
        End Get
        Set(ByVal value As Integer)
            intID = value
        End Set
    End Property

    Public Property DeviceID() As Integer
        Get
            Return intDeviceID
        End Get
        Set(ByVal value As Integer)
            intDeviceID = value
        End Set
    End Property

    ''' <summary>
    ''' Builds the tap parameters. Each branch is laid out to total 24 characters, provided
    ''' AddZeroes returns text of the width it is given: 16 + 8 for RemoteToLevel, 8 + 16 for
    ''' LocalToLevel, 12 + 12 for SceneToLevel, 8 + 16 for scene toggle or activate, 16 + 8 for the
    ''' toggles, and 24 zeros otherwise.
    ''' </summary>
    Public ReadOnly Property GetTapParams() As String
        Get
            Dim strMSB As String
            Dim strParams As String
            Dim intAction As Integer
            Dim tempid As Integer
            Dim timeout As Integer
            intAction = tap.BtnAction
            Select Case intAction
                Case action.RemoteToLevel
                    ' For RemoteToLevel the RemoteID string goes in as text rather than being
                    ' split into bytes, and level and rate follow it.
                    strParams = tap.RemoteID
                    strParams = AddZeroes(strParams, 16)
                    rate = tap.Level
                    ' The >> 8 and Mod 256 split a value into high and low byte: Level 300 gives
                    ' msb 1 and lsb 44, which Hex writes as "1" and "2C". The split fits two bytes
                    ' only for values from 0 to 65535.
                    msb = rate >> 8
                    lsb = rate Mod 256

                    strMSB = Hex(msb)
                    strParams &= AddZeroes(strMSB.ToString, 2)
                    strMSB = Hex(lsb)
                    strParams &= AddZeroes(strMSB.ToString, 2)

                    rate = tap.Rate
                    msb = rate >> 8
                    lsb = rate Mod 256
                    strMSB = Hex(msb)
                    strParams &= AddZeroes(strMSB.ToString, 2)
                    strMSB = Hex(lsb)
                    strParams &= AddZeroes(strMSB.ToString, 2)
                Case action.LocalToLevel
                    strParams = ""
                    ' Here level and rate come first and the zero-filled id slot comes last, the
                    ' reverse of RemoteToLevel, where the id leads.
                    rate = tap.Level
                    msb = rate >> 8
                    lsb = rate Mod 256

                    strMSB = Hex(msb)
                    strParams &= AddZeroes(strMSB.ToString, 2)
                    strMSB = Hex(lsb)
                    strParams &= AddZeroes(strMSB.ToString, 2)

                    rate = tap.Rate
                    msb = rate >> 8
                    lsb = rate Mod 256
                    strMSB = Hex(msb)
                    strParams &= AddZeroes(strMSB.ToString, 2)
                    strMSB = Hex(lsb)
                    strParams &= AddZeroes(strMSB.ToString, 2)
                    strParams &= "0000000000000000" 'remote ID
                Case action.SceneToLevel
                    strParams = ""
                    ' Assigning the String RemoteID to the Integer tempid converts it, so for
                    ' scene actions RemoteID must hold numeric text; the scene number then takes
                    ' two bytes instead of the 16-character text slot.
                    tempid = tap.RemoteID
                    msb = tempid >> 8
                    lsb = tempid Mod 256

                    strMSB = Hex(msb)
                    strParams &= AddZeroes(strMSB.ToString, 2)
                    strMSB = Hex(lsb)
                    strParams &= AddZeroes(strMSB.ToString, 2)

                    rate = tap.Level
                    msb = rate >> 8
                    lsb = rate Mod 256

                    strMSB = Hex(msb)
                    strParams &= AddZeroes(strMSB.ToString, 2)
                    strMSB = Hex(lsb)
                    strParams &= AddZeroes(strMSB.ToString, 2)

                    rate = tap.Rate
                    msb = rate >> 8
                    lsb = rate Mod 256
                    strMSB = Hex(msb)
                    strParams &= AddZeroes(strMSB.ToString, 2)
                    strMSB = Hex(lsb)
                    strParams &= AddZeroes(strMSB.ToString, 2)
                    strParams &= "000000000000" 'remote ID, rate
                Case action.SceneToggle, action.SceneActivate
                    strParams = ""
                    tempid = tap.RemoteID
                    msb = tempid >> 8
                    lsb = tempid Mod 256
                    ' Day mode adds &H40 and night mode &H80 to the high byte of the scene number,
                    ' and only day mode counts if both are set. Scene 5 with night mode gives msb
                    ' &H80 and lsb 5, written "80" and "5". Scene numbers of &H4000 or more would
                    ' already use those bits.
                    If tap.ActivateDayMode Then
                        msb += &H40
                    ElseIf tap.ActivateNightMode Then
                        msb += &H80
                    End If

                    strMSB = Hex(msb)
                    strParams &= AddZeroes(strMSB.ToString, 2)
                    strMSB = Hex(lsb)
                    strParams &= AddZeroes(strMSB.ToString, 2)

                    ' SceneTimeout is split the same way into the second two-byte field, after the
                    ' flagged scene number.
                    timeout = tap.SceneTimeout
                    msb = timeout >> 8
                    lsb = timeout Mod 256

                    strMSB = Hex(msb)
                    strParams &= AddZeroes(strMSB.ToString, 2)
                    strMSB = Hex(lsb)
                    strParams &= AddZeroes(strMSB.ToString, 2)

                    strParams &= "0000000000000000" 'Remote timeout, remote ID
                Case action.LocalToggle, action.RemoteToggle
                    ' Toggles carry no level or rate, so the RemoteID text is followed by eight
                    ' zeros; local and remote toggle produce the same layout.
                    strParams = tap.RemoteID
                    strParams = AddZeroes(strParams, 16)
                    strParams &= "00000000"
                Case Else
                    ' Any other code, including null and the three Dim actions, yields all zeros.
                    strParams = "000000000000000000000000"
            End Select
            Return strParams
        End Get
    End Property

    ''' <summary>
    ''' Builds the press-and-hold parameters. Unlike the tap and double-tap getters, every non-null
    ''' branch starts with RemoteID converted to a number and split into two bytes, and it uses the
    ''' shared tempid field because no local tempid is declared here.
    ''' </summary>
    Public ReadOnly Property GetPressandHoldParams() As String
        Get
            Dim strMSB As String
            Dim strParams As String
            Dim intAction As Integer
            intAction = pressandhold.BtnAction
            Select Case intAction
                ' All three ToLevel actions share one layout here: id, level and rate as two-byte
                ' fields. Id 3, level 255 and rate 10 give the Hex pieces "0", "3", "0", "FF", "0"
                ' and "A".
                Case action.SceneToLevel, action.LocalToLevel, action.RemoteToLevel
                    strParams = ""
                    tempid = pressandhold.RemoteID
                    msb = tempid >> 8
                    lsb = tempid Mod 256
                    strMSB = Hex(msb)
                    strParams &= AddZeroes(strMSB.ToString, 2)
                    strMSB = Hex(lsb)
                    strParams &= AddZeroes(strMSB.ToString, 2)
            
                    rate = pressandhold.Level
                    msb = rate >> 8
                    lsb = rate Mod 256
                    strMSB = Hex(msb)
                    strParams &= AddZeroes(strMSB.ToString, 2)
                    strMSB = Hex(lsb)
                    strParams &= AddZeroes(strMSB.ToString, 2)
                   
                    rate = pressandhold.Rate
                    msb = rate >> 8
                    lsb = rate Mod 256
                    strMSB = Hex(msb)
                    strParams &= AddZeroes(strMSB.ToString, 2)
                    strMSB = Hex(lsb)
                    strParams &= AddZeroes(strMSB.ToString, 2)
                    
                Case action.null
                    ' BtnAction 0, the value a new ButtonFunction holds, lands here.
                    strParams = "00000000"
                Case Else
                    ' Every other action, including the toggles, dims and scene activate, sends
                    ' only the numeric id followed by eight zeros, so RemoteID must be numeric
                    ' text here too.
                    strParams = ""
                    tempid = pressandhold.RemoteID
                    msb = tempid >> 8
                    lsb = tempid Mod 256
                    strMSB = Hex(msb)
                    strParams &= AddZeroes(strMSB.ToString, 2)
                    strMSB = Hex(lsb)
                    strParams &= AddZeroes(strMSB.ToString, 2)

                    strParams &= "00000000"
            End Select
            Return strParams
        End Get
    End Property
    ''' <summary>
    ''' Builds the double-tap parameters with the same branches and layouts as GetTapParams, reading
    ''' doubletap instead of tap, so a layout change in one belongs in the other as well.
    ''' </summary>
    Public ReadOnly Property GetDoubleTapParams() As String
        Get
            Dim strMSB As String
            Dim strParams As String
            Dim intAction As Integer
            Dim tempid As Integer
            Dim timeout As Integer
            intAction = doubletap.BtnAction
            Select Case intAction
                Case action.RemoteToLevel
                    strParams = doubletap.RemoteID
                    strParams = AddZeroes(strParams, 16)
                    rate = doubletap.Level
                    msb = rate >> 8
                    lsb = rate Mod 256

                    strMSB = Hex(msb)
                    strParams &= AddZeroes(strMSB.ToString, 2)
                    strMSB = Hex(lsb)
                    strParams &= AddZeroes(strMSB.ToString, 2)

                    rate = doubletap.Rate
                    msb = rate >> 8
                    lsb = rate Mod 256
                    strMSB = Hex(msb)
                    strParams &= AddZeroes(strMSB.ToString, 2)
                    strMSB = Hex(lsb)
                    strParams &= AddZeroes(strMSB.ToString, 2)
                Case action.LocalToLevel
                    strParams = ""
                    rate = doubletap.Level
                    msb = rate >> 8
                    lsb = rate Mod 256

                    strMSB = Hex(msb)
                    strParams &= AddZeroes(strMSB.ToString, 2)
                    strMSB = Hex(lsb)
                    strParams &= AddZeroes(strMSB.ToString, 2)

                    rate = doubletap.Rate
                    msb = rate >> 8
                    lsb = rate Mod 256
                    strMSB = Hex(msb)
                    strParams &= AddZeroes(strMSB.ToString, 2)
                    strMSB = Hex(lsb)
                    strParams &= AddZeroes(strMSB.ToString, 2)
                    strParams &= "0000000000000000" 'remote ID
                Case action.SceneToLevel
                    strParams = ""
                    tempid = doubletap.RemoteID
                    msb = tempid >> 8
                    lsb = tempid Mod 256

                    strMSB = Hex(msb)
                    strParams &= AddZeroes(strMSB.ToString, 2)
                    strMSB = Hex(lsb)
                    strParams &= AddZeroes(strMSB.ToString, 2)

                    rate = doubletap.Level
                    msb = rate >> 8
                    lsb = rate Mod 256

                    strMSB = Hex(msb)
                    strParams &= AddZeroes(strMSB.ToString, 2)
                    strMSB = Hex(lsb)
                    strParams &= AddZeroes(strMSB.ToString, 2)

                    rate = doubletap.Rate
                    msb = rate >> 8
                    lsb = rate Mod 256
                    strMSB = Hex(msb)
                    strParams &= AddZeroes(strMSB.ToString, 2)
                    strMSB = Hex(lsb)
                    strParams &= AddZeroes(strMSB.ToString, 2)
                    strParams &= "000000000000" 'remote ID & rate
                Case action.SceneToggle, action.SceneActivate
                    strParams = ""
                    tempid = doubletap.RemoteID
                    msb = tempid >> 8
                    lsb = tempid Mod 256
                    ' Same flag rule as the tap case: day mode wins when both flags are set.
                    If doubletap.ActivateDayMode Then
                        msb += &H40
                    ElseIf doubletap.ActivateNightMode Then
                        msb += &H80
                    End If
                    strMSB = Hex(msb)
                    strParams &= AddZeroes(strMSB.ToString, 2)
                    strMSB = Hex(lsb)
                    strParams &= AddZeroes(strMSB.ToString, 2)

                    timeout = doubletap.SceneTimeout
                    msb = timeout >> 8
                    lsb = timeout Mod 256

                    strMSB = Hex(msb)
                    strParams &= AddZeroes(strMSB.ToString, 2)
                    strMSB = Hex(lsb)
                    strParams &= AddZeroes(strMSB.ToString, 2)


                    strParams &= "0000000000000000" 'Remote timeout, remote ID
                Case action.LocalToggle, action.RemoteToggle
                    strParams = doubletap.RemoteID
                    strParams = AddZeroes(strParams, 16)
                    strParams &= "00000000"
                Case Else
                    strParams = "000000000000000000000000"
            End Select

            Return strParams
        End Get
    End Property
    ''' <summary>
    ''' Creates the three gesture objects so the getters can read them without a Nothing check; the
    ''' masks stay at zero until CreateMasks.
    ''' </summary>
    Public Sub New()
        tap = New ButtonFunction
        pressandhold = New ButtonFunction
        doubletap = New ButtonFunction
    End Sub
    ''' <summary>
    ''' Sets every element of both mask arrays to 1. It loops over SceneDeActMask's length and
    ''' indexes SceneActMask with the same i, which works because both are declared with 128
    ''' elements.
    ''' </summary>
    Public Sub CreateMasks()
        Dim i As Integer
        For i = 0 To SceneDeActMask.Length - 1
            SceneDeActMask(i) = 1
            SceneActMask(i) = 1
        Next
    End Sub

    
End Class
