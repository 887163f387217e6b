''' <summary>
''' One "autojoint" line of a probe item, e.g. "autojoint A ...": AngleName is the word after
''' "autojoint" (A, B or C), Values the words after it. New() is an autojoint that the item does
''' not define (no angle name, no values).
''' </summary>
Public Class Autojoint
    Public Sub New()
        AngleName = ""
        Values = New String() {}
    End Sub

    Public Sub New(line As String)
        Dim fields As String() = line.Trim.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        AngleName = If(fields.Length > 1, fields(1), "")
        Values = fields.Skip(2).ToArray
    End Sub

    Public ReadOnly Property AngleName As String
    Public ReadOnly Property Values As String()
End Class
