Namespace IFIC_Processing

    ''' <summary>
    ''' Asks the IFIC processing form to browse to a home notice of the home data set at Index.
    ''' </summary>
    Public Class HomeDataEventArgs
        Inherits EventArgs
        Public strName As String
        Public NoticeID As Integer?
        Public Index As Integer
        Public Sub New(strName As String, NoticeID As Integer?, Index As Integer)
            Me.strName = strName : Me.NoticeID = NoticeID : Me.Index = Index
        End Sub
    End Class

    ''' <summary>
    ''' Asks the IFIC processing form to browse to the interfering (publication) data, of one group
    ''' when GroupID has a value.
    ''' </summary>
    Public Class InterfererDataEventArgs
        Inherits EventArgs
        Public strName As String
        Public GroupID As Integer?
        Public Sub New(strName As String, GroupID As Integer?)
            Me.strName = strName : Me.GroupID = GroupID
        End Sub
    End Class

    ''' <summary>
    ''' The handler fills lstNetworks with the form's home data sets.
    ''' </summary>
    Public Class RequestAllHomeDataEventArgs
        Inherits EventArgs
        Public lstNetworks As List(Of FilingData)
        Public Sub New(lstNetworks As List(Of FilingData))
            Me.lstNetworks = lstNetworks
        End Sub
    End Class

    ''' <summary>
    ''' The handler sets Notice to the home notice NoticeID of the home data set at Index, or
    ''' leaves it as given when there is none.
    ''' </summary>
    Public Class RequestHomeDataEventArgs
        Inherits EventArgs
        Public Index As Integer
        Public NoticeID As Integer?
        Public Notice As FilingData.NoticeData
        Public Sub New(Index As Integer, NoticeID As Integer?, Notice As FilingData.NoticeData)
            Me.Index = Index : Me.NoticeID = NoticeID : Me.Notice = Notice
        End Sub
    End Class

    ''' <summary>
    ''' The handler fills lstIndex with the indices of the home data sets that hold notice NoticeID.
    ''' </summary>
    Public Class RequestIndexDataEventArgs
        Inherits EventArgs
        Public NoticeID As Integer?
        Public lstIndex As List(Of Integer)
        Public Sub New(NoticeID As Integer?, lstIndex As List(Of Integer))
            Me.NoticeID = NoticeID : Me.lstIndex = lstIndex
        End Sub
    End Class

    ''' <summary>
    ''' Asks the IFIC processing form to open frm in its dock panel, initialised with objInit.
    ''' </summary>
    Public Class ShowFormEventArgs
        Inherits EventArgs
        Public frm As frmDock
        Public objInit As Object
        Public Sub New(frm As frmDock, objInit As Object)
            Me.frm = frm : Me.objInit = objInit
        End Sub
    End Class

    Public Class StateChangedEventArgs
        Inherits EventArgs
        Public State As tabState
        Public Sub New(State As tabState)
            Me.State = State
        End Sub
    End Class

End Namespace
