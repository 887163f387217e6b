' Stand-in for the docking library's DockingManager control (not served by NuGet here), written from its
' callers: 001's LoadLayoutCommand only checks that its parameter is a DockingManager; the layout itself
' reaches the view through LayoutLoadMessage.
Imports System.Windows.Controls

Namespace Xceed.Wpf.AvalonDock

    ''' <summary>
    ''' The control that hosts the docking layout of a window.
    ''' </summary>
    Public Class DockingManager
        Inherits Control

    End Class

End Namespace
