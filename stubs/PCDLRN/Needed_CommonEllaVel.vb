' PCDLRN stand-in: the members Common.EllaVel (002, IXVIVANIppExport) needs of the stand-in beyond
' those written for the other callers.

Namespace PCDLRN

    Partial Public Class PartProgram
        ''' The value of a variable of the program by name: solved at the program's last command, so
        ''' every assignment of the program counts. An empty program gives Nothing.
        Public Function GetVariableValue(Name As String) As Variable
            Dim last As Command = Commands.LastCommand
            If last Is Nothing Then Return Nothing
            Return last.GetVariableValue(Name)
        End Function
    End Class

End Namespace
