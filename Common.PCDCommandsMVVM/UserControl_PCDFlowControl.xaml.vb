Imports System.Windows.Controls
Imports System.Xaml
Imports Xceed.Wpf.Toolkit.PropertyGrid.Attributes

Partial Public Class UserControl_PCDFlowControl
    Inherits UserControl

    ''' <summary>
    ''' Builds the XAML content; named elements are usable only after InitializeComponent returns.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub



End Class
