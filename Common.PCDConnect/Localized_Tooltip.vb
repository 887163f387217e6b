' Supplies the connect-switch tooltip text, looked up with the current thread's UI culture rather
' than i_Culture.
Imports System.Threading

Public Class Localized_Tooltip
    Public Shared ReadOnly Property PCDConnectSwitch As String
        Get
            Return i_Res.Read_ResX(Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName, "PCDConnectSwitch.Tooltip")
        End Get
    End Property
End Class
