Partial Public Class UserControl_PCDMove
    Inherits System.Windows.Controls.UserControl
    ''' <summary>
    ''' Builds the XAML content; code that touches named elements must follow InitializeComponent.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

End Class
