Imports System.Windows.Controls

Partial Public Class UserControl_PCDCommands
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Builds the controls declared in the XAML; named elements are Nothing before this call.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

End Class
