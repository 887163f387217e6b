Namespace Messages

    ''' <summary>
    ''' Asks the view for its current docking layout: the recipient writes the layout XML into
    ''' LayoutXmlString, which the sender reads after Send returns.
    ''' </summary>
    Public Class GetXmlLayoutStringMessage

        Public Sub New(xmlLayoutString As String)
            LayoutXmlString = xmlLayoutString
        End Sub

        Public Property LayoutXmlString As String

    End Class

End Namespace
