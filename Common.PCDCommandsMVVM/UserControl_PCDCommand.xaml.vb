Imports System.Windows.Controls

''' <summary>
''' Code-behind for the XAML; checkbox fields come from their Name attributes.
''' </summary>
Public Class UserControl_PCDCommand

End Class
