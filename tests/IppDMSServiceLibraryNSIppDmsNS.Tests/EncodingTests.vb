Imports System.IO
Imports System.Text
Imports System.Xml
Imports IppDMSServiceLibraryNS.IppDmsNS
Imports Xunit

' The encoding passed to Serialize and SaveToFile is the one the text is read back in and the
' one the file is written in, so the XML declaration and the bytes agree.
Public Class EncodingTests
    Private Const Text As String = "Ma" & ChrW(&HDF) & " " & ChrW(&HD8)

    ' A single-byte encoding has no byte order mark; its bytes must not be read back as UTF-8.
    <Fact>
    Public Sub SerializeKeepsNonAsciiTextInASingleByteEncoding()
        Dim latin1 As Encoding = Encoding.GetEncoding("iso-8859-1")
        Assert.Contains(Text, (New Textual_Attribute With {.Value = Text}).Serialize(latin1))
        Assert.Contains(Text, (New Sender With {.AppID = Text}).Serialize(latin1))
        Assert.Contains(Text, (New ReturnStatus With {.Message = Text}).Serialize(latin1))
        Assert.Contains(Text, (New History With {.Comment = Text}).Serialize(latin1))
    End Sub

    ' XmlDocument decodes a file by its byte order mark and XML declaration.
    <Theory>
    <InlineData("iso-8859-1")>
    <InlineData("utf-16")>
    Public Sub SaveToFileWritesTheEncodingItDeclares(encodingName As String)
        Dim saves As New List(Of Action(Of String, Encoding)) From {
            Sub(f, e) Call New QC_Group().SaveToFile(f, e),
            Sub(f, e) Call New IPE_Point().SaveToFile(f, e),
            Sub(f, e) Call (New Sender With {.AppID = "x"}).SaveToFile(f, e),
            Sub(f, e) Call (New ReturnStatus With {.Message = Text}).SaveToFile(f, e)}
        For Each save In saves
            Dim file As String = Path.Combine(Path.GetTempPath(), "IppDmsEnc_" & Guid.NewGuid().ToString("N") & ".xml")
            Try
                save(file, Encoding.GetEncoding(encodingName))
                Dim doc As New XmlDocument()
                doc.Load(file)
                Dim message As XmlElement = doc.DocumentElement("Message")
                If message IsNot Nothing Then Assert.Equal(Text, message.InnerText)
            Finally
                IO.File.Delete(file)
            End Try
        Next
    End Sub
End Class
