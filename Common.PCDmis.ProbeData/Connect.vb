''' <summary>
''' One "connect" line of a probe item, split on single spaces (8 fields, the first is the word
''' "connect"). Type is the first value after it: the kind of component that is connected.
''' </summary>
Public Class Connect
    Public Sub New(fields As String())
        Me.Fields = fields
        If fields IsNot Nothing AndAlso fields.Length > 1 Then Type = fields(1)
    End Sub

    Public ReadOnly Property Fields As String()
    Public ReadOnly Property Type As String
End Class
