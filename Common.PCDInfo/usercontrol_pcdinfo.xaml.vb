Imports System.Windows.Controls

Public Class UserControl_PCDInfo
    Inherits UserControl
    ''' <summary>
    ''' The panel holds only an empty Grid, with no logic of its own.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub
End Class
