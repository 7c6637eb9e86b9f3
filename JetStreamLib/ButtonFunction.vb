''' <summary>
''' Holds the settings of one button gesture, as used for the tap, pressandhold and doubletap fields
''' of Button. Button's parameter getters choose a layout from BtnAction, a Button.action value
''' stored as a plain Integer, and read RemoteID, Level, Rate, SceneTimeout and the day and night
''' flags from here. Load is set by Device.CreateButtons, and Toggle is only stored. RemoteID is a
''' String: the toggle and RemoteToLevel layouts use it as text, while scene layouts convert it to a
''' number, so its content must suit the chosen action. No property checks its range.
''' </summary>
Public Class ButtonFunction
    Private intLevel, intRate As Integer
    Private boolLoad, boolToggle, boolDimming As Boolean
    Private intAction, intscenetimeout As Integer
    Private strRemoteID As String
    Private actNightModebool, actDayModebool As Boolean

    Public Property BtnAction() As Integer
        Get
            Return intAction
        End Get
        Set(ByVal value As Integer)
            intAction = value
        End Set
    End Property

    Public Property RemoteID() As String
        Get
            Return strRemoteID
        End Get
        Set(ByVal value As String)
            strRemoteID = value
        End Set
    End Property

   
    Public Property Level() As Integer
        Get
            Return intLevel
        End Get
        Set(ByVal value As Integer)
            intLevel = value
        End Set
    End Property

    Public Property Rate() As Integer
        Get
            Return intRate
        End Get
        Set(ByVal value As Integer)
            intRate = value
        End Set
    End Property

    Public Property Load() As Boolean
        Get
            Return boolLoad
        End Get
        Set(ByVal value As Boolean)
            boolLoad = value
        End Set
    End Property

    Public Property Toggle() As Boolean
        Get
            Return boolToggle
        End Get
        Set(ByVal value As Boolean)
            boolToggle = value
        End Set
    End Property

    Public Property ActivateNightMode() As Boolean
        Get
            Return actNightModebool
        End Get
        Set(ByVal value As Boolean)
            actNightModebool = value
        End Set
    End Property

    Public Property ActivateDayMode() As Boolean
        Get
            Return actDayModebool
        End Get
        Set(ByVal value As Boolean)
            actDayModebool = value
        End Set
    End Property

    Public Property SceneTimeout() As Integer
        Get
            Return intscenetimeout
        End Get
        Set(ByVal value As Integer)
            intscenetimeout = value
        End Set
    End Property

End Class
