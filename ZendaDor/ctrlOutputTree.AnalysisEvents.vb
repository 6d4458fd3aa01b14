' Declares, as part of the ctrlOutputTree user control, the events it exposes to its host for
' analysis output, drop-down lists, summaries and search-tree requests, with each event typed by
' the argument class its handlers receive.
Option Strict Off
Option Explicit On
Imports ZendaDor.GlobalClass
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Partial Public Class ctrlOutputTree
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' AP8 has only victim and interferer output events, with no drop-down event beside them.
    ''' </summary>
    Public Event SRSAnalysisAP8OutputVictim As EventHandler(Of FormEventArgs)
    Public Event SRSAnalysisAP8OutputInterferer As EventHandler(Of FormEventArgs)

    ''' <summary>
    ''' Each drop-down event here passes FormListEventArgs, while the paired victim and interferer
    ''' output events pass FormEventArgs.
    ''' </summary>
    Public Event SRSAnalysisAP30B_A4DropDown As EventHandler(Of FormListEventArgs)
    Public Event SRSAnalysisAP30B_A4OutputVictim As EventHandler(Of FormEventArgs)
    Public Event SRSAnalysisAP30B_A4OutputInterferer As EventHandler(Of FormEventArgs)

    Public Event SRSAnalysisCIDropDown As EventHandler(Of FormListEventArgs)
    Public Event SRSAnalysisCIOutputVictim As EventHandler(Of FormEventArgs)
    Public Event SRSAnalysisCIOutputInterferer As EventHandler(Of FormEventArgs)

    Public Event SpaceTrackTLEDropDown As EventHandler(Of FormListEventArgs)
    Public Event SpaceTrackTLESummary As EventHandler(Of FormEventArgs)

    ''' <summary>
    ''' The UCS output event and both Art5 summary events pass CriteriaEventArgs rather than form
    ''' arguments.
    ''' </summary>
    Public Event SpaceTrackUCSOutput As EventHandler(Of CriteriaEventArgs)
    
    Public Event Art5SummaryFiltered As EventHandler(Of CriteriaEventArgs)
    Public Event Art5Summary As EventHandler(Of CriteriaEventArgs)
    Public Event RequestSearchTree As EventHandler(Of SearchTreeEventArgs)

End Class
