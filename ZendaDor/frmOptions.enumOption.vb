' Nests a byte-backed enumeration in the options form that names each options category.
Imports ZendaDor.Database

Partial Public Class frmOptions
    Inherits frmDock
    Implements frmDockInterface

#Region "Type"
    Enum enumOption As Byte
        ''' <summary>
        ''' None gets value 0, which is the default for any unassigned variable of this type.
        ''' </summary>
        None
        Analysis
        Browse
        Freq
        General
        Grid
        IFIC
        Licence
        Report
    End Enum
#End Region

End Class
