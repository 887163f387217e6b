' Stand-in for the text editor library's FileReader (not served by NuGet here), written from its caller
' 001 (AvalonDockLayoutViewModel.LoadDockingManagerLayout): OpenStream opens a text stream with its
' encoding detected from the byte-order mark; without one, valid UTF-8 is read as UTF-8 and anything
' else with the given default encoding.
Imports System.IO
Imports System.Text

Namespace ICSharpCode.AvalonEdit.Utils

    Public NotInheritable Class FileReader

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Reads the whole stream and returns a reader over its text in the detected encoding.
        ''' </summary>
        Public Shared Function OpenStream(stream As Stream, defaultEncoding As Encoding) As StreamReader
            Dim ms As New MemoryStream()
            stream.CopyTo(ms)
            Dim bytes As Byte() = ms.ToArray()
            ms.Position = 0

            ' With a byte-order mark (UTF-8, UTF-16 LE/BE, UTF-32 LE/BE) the StreamReader below
            ' detects the encoding itself and skips the mark.
            Dim enc As Encoding = defaultEncoding
            If Not HasByteOrderMark(bytes) Then
                Try
                    Dim strictUtf8 As New UTF8Encoding(False, True)
                    strictUtf8.GetCharCount(bytes)
                    enc = New UTF8Encoding(False)
                Catch ex As DecoderFallbackException
                    enc = defaultEncoding
                End Try
            End If

            Return New StreamReader(ms, enc, True)
        End Function

        Private Shared Function HasByteOrderMark(b As Byte()) As Boolean
            If b.Length >= 3 AndAlso b(0) = &HEF AndAlso b(1) = &HBB AndAlso b(2) = &HBF Then Return True
            If b.Length >= 2 AndAlso ((b(0) = &HFF AndAlso b(1) = &HFE) OrElse (b(0) = &HFE AndAlso b(1) = &HFF)) Then Return True
            If b.Length >= 4 AndAlso b(0) = 0 AndAlso b(1) = 0 AndAlso b(2) = &HFE AndAlso b(3) = &HFF Then Return True
            Return False
        End Function

    End Class

End Namespace
