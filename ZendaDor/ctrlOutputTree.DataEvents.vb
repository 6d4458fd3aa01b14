Partial Class ctrlOutputTree
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Each event uses the EventHandler(Of T) pattern, so handlers receive a sender plus an
    ''' argument of the named type; RaiseEvent with no handler attached does nothing.
    ''' </summary>
    Public Event SNLSUSDataSummary As EventHandler(Of CriteriaEventArgs)

    Public Event SNLRes40DataSummary As EventHandler(Of CriteriaEventArgs)

    Public Event UCSDataSummary As EventHandler(Of CriteriaEventArgs)

    ''' <summary>
    ''' This summary carries FormEventArgs, not CriteriaEventArgs, so its handlers need a different
    ''' signature.
    ''' </summary>
    Public Event UCSTLESummary As EventHandler(Of FormEventArgs)

    Public Event SRSSNLBOutput As EventHandler(Of CriteriaEventArgs)

    Public Event SRSArt5Output As EventHandler(Of CriteriaEventArgs)

    Public Event SRSBeamOutput As EventHandler(Of FormEventArgs)

    ''' <summary>
    ''' DropDown events pass FormListEventArgs, unlike their matching Output events.
    ''' </summary>
    Public Event SRSBeamDropDown As EventHandler(Of FormListEventArgs)

    Public Event SRSFreqOutput As EventHandler(Of FormEventArgs)

    Public Event SRSFreqDropDown As EventHandler(Of FormListEventArgs)

    Public Event SRSAntennaOutput As EventHandler(Of FormEventArgs)

    Public Event SRSAntennaDropDown As EventHandler(Of FormListEventArgs)

    Public Event SRSRemove As EventHandler(Of CriteriaEventArgs)

    Public Event SRSExportNew As EventHandler(Of CriteriaEventArgs)

    Public Event SRSExportExisting As EventHandler(Of CriteriaEventArgs)

    Public Event SRSAnalysisPFDDownDropDown As EventHandler(Of FormListEventArgs)

    ''' <summary>
    ''' Victim and Interferer are separate events, so a listener must attach to each.
    ''' </summary>
    Public Event SRSAnalysisPFDDownOutputVictim As EventHandler(Of FormEventArgs)

    Public Event SRSAnalysisPFDDownOutputInterferer As EventHandler(Of FormEventArgs)

    ''' <summary>
    ''' Handlers take FormListEventArgs, like the other DropDown events.
    ''' </summary>
    Public Event SRSAnalysisAP8DropDown As EventHandler(Of FormListEventArgs)

End Class
