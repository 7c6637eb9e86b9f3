' Module-wide state shared by the communication helper functions.
Option Strict Off
Option Explicit On

Imports JalreLix.Communications
Module Comm_Data

    Public DebugMode As Boolean = True
    Public serport As New Comm

    ''' <summary>
    ''' CalcSunRise fills rows 1–12, columns 1 (sunrise) and 2 (sunset), as minutes after midnight.
    ''' </summary>
    Public arrSunriseTable(12, 2) As Integer

End Module
