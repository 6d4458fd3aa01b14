Namespace Options
    Public Module GlobalRoutines
        ''' <summary>How the licence is registered: with the licence server, or by e-mail and a registration code.</summary>
        Public Enum enumLicenceMethod As Byte
            Online = 0
            Email = 1
        End Enum
    End Module
End Namespace
