Partial Public Class UserControl_XYZ
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Builds the XAML content; named elements are usable only after InitializeComponent returns.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

End Class
