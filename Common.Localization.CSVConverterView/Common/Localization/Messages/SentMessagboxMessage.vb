' Carries the four values a WPF message box needs (text, caption, button set and icon) as one
' object, so they can be passed around together.
Imports Common.Localization.CSVConverterView
Imports System.Windows

Namespace Global.Common.Localization.Messages

    Public Class SentMessagboxMessage

        ''' <summary>
        ''' Only copies its arguments. The properties stay writable, so a receiver can still change
        ''' any of them.
        ''' </summary>
        Public Sub New(ByVal _Message As String,
                       ByVal _Caption As String,
                       ByVal _MessageBoxButon As MessageBoxButton,
                       ByVal _MessageBoxImage As MessageBoxImage)
            Message = _Message
            Caption = _Caption
            MessageBoxButton = _MessageBoxButon
            MessageBoxImage = _MessageBoxImage
        End Sub

        Public Property Message As String
        Public Property Caption As String
        Public Property MessageBoxButton As MessageBoxButton
        Public Property MessageBoxImage As MessageBoxImage

    End Class

End Namespace
