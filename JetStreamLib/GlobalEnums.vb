''' <summary>
''' Named values shared by the library and the program.
''' </summary>
Public Module GlobalEnums

    ''' <summary>
    ''' The gateway generations that Comm can talk to; the value is Comm.SystemType. A JetStream
    ''' gateway answers the getHardwareInfo probe at 115200 baud.
    ''' </summary>
    Public Enum SystemTypes
        JetStream = 0
    End Enum

End Module
