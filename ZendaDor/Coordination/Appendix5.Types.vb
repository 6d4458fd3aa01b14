' Declares Appendix5's shared types: a result contract that pairs an interference direction with a
' Frequencies value, and byte-backed enumerations for that direction and for rule selection.
Imports ZendaDor.Web.Database
Imports ZendaDor.Web.DB

Namespace Coordination

    Partial Public Class Appendix5

        Public Interface DataResult
            Property blnType() As typInterference
            Property freq() As Frequencies
        End Interface

        ''' <summary>
        ''' Qué tipos de interferencia se están evaluando.
        ''' </summary>
        Public Enum typInterference As Byte
            ''' <summary>
            ''' Zero is the default of any typInterference variable, so an unassigned value reads as
            ''' typNone.
            ''' </summary>
            typNone = 0
            typCausing = 1
            typReceiving = 2
        End Enum

        Public Enum WRCRules As Byte
            Automatic = 0
            WRC12 = 1
            WRC15 = 2
            WRC19 = 3
        End Enum

    End Class

End Namespace
