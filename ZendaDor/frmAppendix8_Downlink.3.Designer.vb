Partial Class frmAppendix8_Downlink
    Inherits ZendaDor.frmDock

End Class
