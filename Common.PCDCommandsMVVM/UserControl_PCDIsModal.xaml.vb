Imports System.Windows
Imports System.Windows.Controls

Partial Public Class UserControl_PCDIsModal

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

End Class
