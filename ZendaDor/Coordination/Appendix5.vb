' Declares the reporting events, working fields and Appendix8 helper shared by the parts of this
' partial Appendix5 class, all marked NonSerialized so none of them is written out with the class.
Imports System.Threading

Namespace Coordination
<Serializable>
Partial Public Class Appendix5

#Region "Privates"

    ''' <summary>
    ''' NonSerialized on an event applies to its hidden delegate field, so subscribed handlers are
    ''' dropped on serialization.
    ''' </summary>
    <NonSerialized> Public Event ErrorOccurred As EventHandler(Of InterfaceDataEventArgs)
    <NonSerialized> Public Event WarningOccurred As EventHandler(Of InterfaceDataEventArgs)
    <NonSerialized> Public Event MessageOccurred As EventHandler(Of InterfaceDataEventArgs)

    'AP8 events
    <NonSerialized> Public Event No9_7_Arc As EventHandler(Of GroupResultEventArgs)
    <NonSerialized> Public Event No9_7_Res554 As EventHandler(Of Res554ResultEventArgs)

    <NonSerialized> Public Event No9_7_AP8_Downlink As EventHandler(Of AP8ResultEventArgs)
    <NonSerialized> Public Event No9_7_AP8_Uplink As EventHandler(Of AP8ResultEventArgs)
    <NonSerialized> Public Event No9_7_AP8_CaseI_Overall As EventHandler(Of AP8ResultEventArgs)

    <NonSerialized> Public Event No9_7_AP8_CaseII As EventHandler(Of AP8ResultEventArgs)
    <NonSerialized> Public Event No9_7_AP8_CaseII_Overall As EventHandler(Of AP8ResultEventArgs)

    'Others
    <NonSerialized> Public Event No9_7_FO As EventHandler(Of GroupResultEventArgs)
    <NonSerialized> Public Event No9_7A As EventHandler(Of Group2ResultEventArgs)
    <NonSerialized> Public Event No9_7B As EventHandler(Of Group2ResultEventArgs)

    <NonSerialized> Public Event No9_12 As EventHandler(Of GroupExResultEventArgs)
    <NonSerialized> Public Event No9_12A As EventHandler(Of GroupExResultEventArgs)
    <NonSerialized> Public Event No9_13 As EventHandler(Of GroupExResultEventArgs)

#End Region

    <NonSerialized> Private Data As New DataCache
    ''' <summary>
    ''' After deserialization the token and progress reporter hold default values until assigned
    ''' again.
    ''' </summary>
    <NonSerialized> Private ct As CancellationToken
    <NonSerialized> Private objProgress As IProgress(Of ProgressEventArgs)

    <NonSerialized> Private Const ORB_SEP_LIMIT As Single = 163 '[degree]

    ''' <summary>
    ''' WithEvents lets methods declared with Handles clsAP8 receive Appendix8's events, and
    ''' assigning a new instance moves those handlers to it.
    ''' </summary>
    <NonSerialized> Private WithEvents clsAP8 As New Appendix8

End Class
End Namespace
