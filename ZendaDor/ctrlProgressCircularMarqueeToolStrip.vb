' Wraps a new ctrlProgressCircularMarquee in a ToolStripControlHost so the spinner can be placed
' on any kind of tool strip in the designer. ProgressControl casts the hosted Control back to the
' spinner type, and the preferred size comes from the spinner itself.
Imports System.ComponentModel
Imports System.Windows.Forms.Design

<ToolStripItemDesignerAvailability(ToolStripItemDesignerAvailability.All)>
Public Class ctrlProgressCircularMarqueeToolStrip
    Inherits ToolStripControlHost

    ''' <summary>
    ''' Content visibility makes the designer serialize the spinner's own properties rather than the
    ''' property itself.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    <RefreshProperties(RefreshProperties.All)>
    Public ReadOnly Property ProgressControl() As ctrlProgressCircularMarquee
        Get
            Return DirectCast(Control, ctrlProgressCircularMarquee)
        End Get
    End Property

    Public Sub New()
        MyBase.New(New ctrlProgressCircularMarquee())
    End Sub

    Public Overrides Function GetPreferredSize(constrainingSize As Size) As Size
        Return ProgressControl.GetPreferredSize(constrainingSize)
    End Function

    Protected Overrides Sub OnSubscribeControlEvents(control As Control)
        MyBase.OnSubscribeControlEvents(control)
    End Sub

    Protected Overrides Sub OnUnsubscribeControlEvents(control As Control)
        MyBase.OnUnsubscribeControlEvents(control)
    End Sub

End Class
