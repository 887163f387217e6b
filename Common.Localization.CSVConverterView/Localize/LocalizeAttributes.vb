Imports System.ComponentModel
Imports System.Threading

Namespace Localize
    ''' <summary>
    ''' Property grid category, display name and description given as a key of the string table
    ''' (m_Res); the text is read in the language of the thread's UI culture ("de", "en" -> gb,
    ''' "cs" -> cz, others English). A key without text shows as the key itself.
    ''' </summary>
    Friend Module LocText
        Friend Function Read(key As String) As String
            Dim s As String = m_Res.Read_ResX(Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName, key)
            Return If(String.IsNullOrEmpty(s), key, s)
        End Function
    End Module

    <AttributeUsage(AttributeTargets.All)>
    Public Class LocCategoryAttribute
        Inherits CategoryAttribute
        Public Sub New(ByVal Key As String)
            MyBase.New(Key)
        End Sub
        Protected Overrides Function GetLocalizedString(value As String) As String
            Return LocText.Read(value)
        End Function
    End Class

    <AttributeUsage(AttributeTargets.All)>
    Public Class LocDisplaynameAttribute
        Inherits DisplayNameAttribute
        Public Sub New(ByVal Key As String)
            MyBase.New(Key)
        End Sub
        Public Overrides ReadOnly Property DisplayName As String
            Get
                Return LocText.Read(DisplayNameValue)
            End Get
        End Property
    End Class

    <AttributeUsage(AttributeTargets.All)>
    Public Class LocDescriptionAttribute
        Inherits DescriptionAttribute
        Public Sub New(ByVal Key As String)
            MyBase.New(Key)
        End Sub
        Public Overrides ReadOnly Property Description As String
            Get
                Return LocText.Read(DescriptionValue)
            End Get
        End Property
    End Class
End Namespace
