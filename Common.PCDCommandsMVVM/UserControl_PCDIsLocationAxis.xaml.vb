Partial Public Class UserControl_PCDIsLocationAxis
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Builds the XAML content; named elements stay Nothing until InitializeComponent has run.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

End Class
