Option Explicit On
Option Strict Off

Imports System.Globalization
Imports System.Runtime.CompilerServices

''' <summary>Extension methods shared by the parts.</summary>
Public Module ExtensionMethods

    ''' <summary>
    ''' String.Format with the string as format, culture-independent (used for command IDs),
    ''' e.g. "{0}_{1}".Frmt("HITS", 3) gives "HITS_3".
    ''' </summary>
    <Extension()>
    Public Function Frmt(ByVal format As String, ByVal ParamArray args As Object()) As String
        Return String.Format(CultureInfo.InvariantCulture, format, args)
    End Function

End Module
