Option Explicit On
Option Strict Off

Imports System.Globalization

''' <summary>Time stamps for log and trace lines.</summary>
Public Class DateHelper

    ''' <summary>
    ''' The text behind the current local time, e.g. "2024-05-17 14:03:21.123 Logfile created".
    ''' </summary>
    Public Shared Function GetTimeStampedString(ByVal text As String) As String
        Return String.Format(CultureInfo.InvariantCulture, "{0:yyyy-MM-dd HH:mm:ss.fff} {1}", DateTime.Now, text)
    End Function

End Class
