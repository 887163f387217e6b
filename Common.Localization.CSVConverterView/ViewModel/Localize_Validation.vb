' Gives validation error messages in the language chosen at construction. Each property reads its
' text through m_Res.Read_ResX on every access, so nothing is cached.
Imports System.ComponentModel
Imports System.Windows

Namespace ViewModel


    Public Class Localize_Validation

        Private sLanguage As String

        Public Sub New(SelectedLanguage As String)
            Dim strFunktionsname As String
            ' Used only as the caption of the message box if the constructor fails.
            strFunktionsname = String.Format("{0} - {1}", "Localize_Validation", "Sub New()")

            Try
                sLanguage = SelectedLanguage

            Catch ex As Exception
                MessageBox.Show(ex.Message, strFunktionsname, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub


        ''' <summary>
        ''' Browsable(False) hides the property from designer property grids; the key is the
        ''' property name plus ".ErrorMessage".
        ''' </summary>
        <Browsable(False)>
        Public ReadOnly Property SternIstKeinGültigesZeichen As String
            Get
                Return m_Res.Read_ResX(sLanguage, "SternIstKeinGültigesZeichen.ErrorMessage")
            End Get
        End Property

        <Browsable(False)>
        Public ReadOnly Property DiesesNormteilIstBereitsVorhanden As String
            Get
                Return m_Res.Read_ResX(sLanguage, "DiesesNormteilIstBereitsVorhanden.ErrorMessage")
            End Get
        End Property

    End Class
End Namespace
