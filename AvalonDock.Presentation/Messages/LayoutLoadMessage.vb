Namespace Messages

    ''' <summary>
    ''' Hands a docking layout (XML) to the view, which applies it; LayoutFileName names the file
    ''' it was read from, or is empty for a layout kept in memory.
    ''' </summary>
    Public Class LayoutLoadMessage

        Public Sub New(xmlLayoutString As String, layoutFileName As String)
            Me.LayoutXmlString = xmlLayoutString
            Me.LayoutFileName = layoutFileName
        End Sub

        Public ReadOnly Property LayoutXmlString As String

        Public ReadOnly Property LayoutFileName As String

    End Class

End Namespace
