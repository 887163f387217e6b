' Fetches two localized message strings from PC-DMIS once, when the object is built, by evaluating
' GETSETTING expressions through the supplied command, and exposes them as read-only properties.
Imports System.Windows
Imports Common.BasisKlassen.Basic

Public Class ClsPCDLangStrings

#Region "Declarations"
    Private Const ConstClassName As String = "ClsPCDLangStrings"

    Private _PathLinesCreatedMessage As Object
    Private _HideProbePathLinesMessage As Object

    Public ReadOnly Property PathLinesCreatedMessage() As Object
        Get
            Return _PathLinesCreatedMessage
        End Get
    End Property

    Public ReadOnly Property HideProbePathLinesMessage() As Object
        Get
            Return _HideProbePathLinesMessage
        End Get
    End Property
#End Region

    ''' <summary>
    ''' With a Nothing command, or when an expression fails, any property not yet assigned stays
    ''' Nothing. A failure is shown in a message box captioned with this procedure's name instead of
    ''' being thrown to the caller.
    ''' </summary>
    Public Sub New(_cmd As PCDLRN.Command)

        Dim s_ThisProcedure As String = $"{ConstClassName} - Sub New()"

        Try
            If Not _cmd Is Nothing Then
                With _cmd
                    _PathLinesCreatedMessage = .SolveExpression("GETSETTING(""LangStr(2518)"")").StringValue
                    _HideProbePathLinesMessage = .SolveExpression("GETSETTING(""LangStr(33000)"")").StringValue
                End With
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, s_ThisProcedure, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

    End Sub

End Class
