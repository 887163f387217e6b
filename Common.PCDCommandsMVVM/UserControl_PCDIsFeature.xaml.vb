Imports System.Windows.Controls

Partial Public Class UserControl_PCDIsFeature

    ''' <summary>
    ''' Builds the XAML content; anything using named elements belongs after InitializeComponent.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub


End Class
