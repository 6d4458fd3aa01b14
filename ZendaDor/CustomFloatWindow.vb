' Gives the docking library floating windows that can be resized freely and show in the taskbar.
' Once registered as the dock panel's float-window factory, either overload builds a
' CustomFloatWindow, with or without starting bounds. Each constructor runs the base FloatWindow
' setup first, then applies its own settings.
Imports WeifenLuo.WinFormsUI.Docking

Public Class CustomFloatWindowFactory
    Implements DockPanelExtender.IFloatWindowFactory

    Public Function CreateFloatWindow(ByVal dockPanel As DockPanel, ByVal pane As DockPane) As FloatWindow Implements DockPanelExtender.IFloatWindowFactory.CreateFloatWindow
        Return New CustomFloatWindow(dockPanel, pane)
    End Function

    Public Function CreateFloatWindow(ByVal dockPanel As DockPanel, ByVal pane As DockPane, ByVal bounds As System.Drawing.Rectangle) As FloatWindow Implements DockPanelExtender.IFloatWindowFactory.CreateFloatWindow
        Return New CustomFloatWindow(dockPanel, pane, bounds)
    End Function
End Class

Public Class CustomFloatWindow
Inherits FloatWindow

    Public Sub New(ByVal dockpanel As DockPanel, ByVal pane As DockPane)
        MyBase.New(dockpanel, pane)
        ' Set after MyBase.New so these values replace whatever the base constructor assigned to
        ' border style and taskbar visibility.
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.ShowInTaskbar = True
    End Sub

    Public Sub New(ByVal dockpanel As DockPanel, ByVal pane As DockPane, ByVal bounds As System.Drawing.Rectangle)
        MyBase.New(dockpanel, pane, bounds)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.ShowInTaskbar = True
    End Sub
End Class
