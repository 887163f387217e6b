Imports System.Windows

Namespace Global.Common.WPFMessageBox

    Public Class MessageBoxUtils

        ''' <summary>
        ''' The message box of the WPF views (IXVIVANIppExport shows its errors with it).
        ''' </summary>
        Public Class WPFMessageBox
            Public Shared Function Show(messageBoxText As String, caption As String, button As MessageBoxButton, icon As MessageBoxImage) As MessageBoxResult
                Return MessageBox.Show(messageBoxText, caption, button, icon)
            End Function
        End Class

    End Class

End Namespace
