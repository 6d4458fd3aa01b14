' Declares the designer-side fields of a Windows Forms user control: WithEvents references to menu
' items, toolbar buttons, split buttons, tool strips and context menus, plus the undo and redo
' stacks, a data source and a root tree node. The components container holds designer-created
' components so they can be disposed together. None of these fields is created here, so each stays
' Nothing until it is assigned.
Imports System.Windows.Forms
Imports ZendaDor.OutputTreeObjects

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ctrlOutputTree
    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control field is declared WithEvents, so any Handles clause on it stays connected when
    ''' a new instance is assigned to the field. Many controls come in pairs, such as mnuSort with
    ''' toolEditSort and mnuArt5Summary with toolArt5Summary.
    ''' </summary>
    Friend WithEvents mnuUCSTLE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUCSTLEDummy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolEditSort As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuSort As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolSpaceTrackTLE As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents toolSpaceTrackTLEDummy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolUCSTLE As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents toolUCSTLEDummy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolSpaceTrackUCS As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuSpaceTrackUCS As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents contextArt5 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuArt5SummaryFiltered As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolArt5 As System.Windows.Forms.ToolStrip
    Friend WithEvents toolArt5SummaryFiltered As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuSRSArt5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolSRSArt5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolArt5Summary As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuArt5Summary As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents contextSNLBIU As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuSNLBIUDataSummary As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolSNLBIU As System.Windows.Forms.ToolStrip
    Friend WithEvents toolSNLBIUNetwork As System.Windows.Forms.ToolStripButton
    Friend WithEvents contextSNLSUS As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuSNLSUSDataSummary As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolSNLSUS As System.Windows.Forms.ToolStrip
    Friend WithEvents toolSNLSUSNetwork As System.Windows.Forms.ToolStripButton
    Friend WithEvents contextSNLRes40 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuSNLRes40DataSummary As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolSNLRes40 As System.Windows.Forms.ToolStrip
    Friend WithEvents toolSNLRes40Network As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolEditShowLongForm As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuShowLongFormSearchOutput As System.Windows.Forms.ToolStripMenuItem

#Region "Events"

#End Region

#Region "Global Variables"

#End Region

#Region "Variables"

    ''' <summary>
    ''' Undo and redo history are two separate stacks holding the same UNDO_ITEM type, and each is
    ''' Nothing until it is created.
    ''' </summary>
    Private UNDO_COLLECTION As LimitedStack(Of UNDO_ITEM)
    Private REDO_COLLECTION As LimitedStack(Of UNDO_ITEM)
    ''' <summary>
    ''' Declared as a public field rather than a property, so outside code can read or replace it
    ''' directly and no notification is raised when it changes.
    ''' </summary>
    Public objDataSource As DataSourceItem
    ''' <summary>
    ''' Holds a TreeNode reference and starts as Nothing.
    ''' </summary>
    Private _rootNode As TreeNode

#End Region

End Class
