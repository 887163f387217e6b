' Wraps a single HasChanged flag in a message object. The constructor stores the given value, and
' the property keeps a public setter, so the flag can still be changed after construction.
Imports System.Windows
Imports Common.BasisKlassen.Basic

Namespace Messages

#Region "Messages"
    Public Class PPHasChangedMessage
        Sub New(_HasChanged As Boolean)
            Dim s_ThisProcedure As String = "Messages - PPHasChangedMessage"
            Try

                Me.HasChanged = _HasChanged

            Catch ex As Exception
                MessageBox.Show(ex.Message, s_ThisProcedure, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub

        Property HasChanged As Boolean
    End Class
#End Region

End Namespace
