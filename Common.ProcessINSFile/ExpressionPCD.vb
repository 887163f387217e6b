' Evaluates a GETSETTING expression through the given PCDLRN command and returns its string value;
' on any exception it shows a warning box and returns an empty string.
Imports System.Windows
Imports PCDLRN

Public Class ExpressionPCD

    Public Shared Function UseActiveAlignmentLocalized(cmd As PCDLRN.Command) As String
        UseActiveAlignmentLocalized = String.Empty
        Try
            UseActiveAlignmentLocalized = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")").StringValue
        Catch ex As Exception
            Windows.MessageBox.Show(ex.Message, "ExpressionPCD - UseActiveAlignmentLocalized()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Function

End Class
