Imports System.IO
Imports System.Xml
Imports Common.Math.WAI
Imports Common.WriteToPCD
Imports Common.WriteToPCD.WriteFeaturesToPP
Imports Xunit

' The part-program commands written as XML. Many fields go to the shared m_XMLTextWriter, so
' the tests hand the same writer in both ways, as the writers do.
Public Class XmlWriterTests

    ''' <summary>
    ''' Schreibe points the shared m_XMLTextWriter at the same writer it passes in, so fields
    ''' written through the module variable and fields written through the parameter land in one
    ''' stream. The extra Commands root lets several sibling Command elements parse as one XElement.
    ''' </summary>
    Private Shared Function Schreibe(write As Action(Of XmlTextWriter)) As XElement
        Dim sw As New StringWriter()
        Dim w As New XmlTextWriter(sw)
        Module_GlobalDeclarations.m_XMLTextWriter = w
        w.WriteStartElement("Commands")
        write(w)
        w.WriteEndElement()
        ' Flush pushes any buffered text into the StringWriter before it is read, so the parse
        ' sees the whole document.
        w.Flush()
        Return XElement.Parse(sw.ToString())
    End Function

    Private Shared Function Feld(cmd As XElement, description As String) As String
        ' Only the first DataField below the command whose Description matches is read, at any
        ' depth. First throws if no field matches, which fails the test.
        Return cmd.Descendants("DataField").First(Function(f) f.@Description = description).@Value
    End Function

    <Fact>
    Public Sub StartAlignmentListsItsReferencesWithTheirIndex()
        Dim root = Schreibe(Sub(w)
                                Schreibe_PCDCommandsInXMLDatei.XMLSchreibe_StartAlignment(w, "LDZ1", {"WKS", "LDZ0"}, New Point(0, 0, 0))
                                Schreibe_PCDCommandsInXMLDatei.XMLSchreibe_EndAlignment(w)
                            End Sub)
        Dim cmds = root.Elements("Command").ToList()
        ' The commands are checked in the order they were written.
        Assert.Equal({"Start Alignment", "End Alignment"}, cmds.Select(Function(c) c.@Type).ToArray())
        Assert.Equal("LDZ1", Feld(cmds(0), "Id"))
        Dim refs = cmds(0).Element("DataArray").Elements("DataField").ToList()
        Assert.Equal({"WKS", "LDZ0"}, refs.Select(Function(f) f.@Value).ToArray())
        ' Each reference gets an Index that counts from 1 in the order of the array passed in.
        Assert.Equal({"1", "2"}, refs.Select(Function(f) f.@Index).ToArray())
    End Sub

    <Fact>
    Public Sub BestFitLineRunsFromStartToEnd()
        Dim root = Schreibe(Sub(w) Schreibe_PCDCommandsInXMLDatei.XMLSchreibe_ConstructedBestFitLine(w, New Point(1, 1, 0), New Point(4, 5, 0), "P1", "P2", "LN1"))
        Dim cmd = root.Element("Command")
        Assert.Equal("541", cmd.@CTN)
        ' From (1,1,0) to (4,5,0) the difference is (3,4,0), so the length is 5 and the direction
        ' is (0.6,0.8). The values are compared to 9 decimal places.
        Assert.Equal(0.6, CDbl(Feld(cmd, "Theoretical I")), 9)
        Assert.Equal(0.8, CDbl(Feld(cmd, "Theoretical J")), 9)
        Assert.Equal(5.0, CDbl(Feld(cmd, "Theoretical Length")), 9)
        ' The end point is compared as text, so "4" means it is written without decimal places.
        Assert.Equal("4", Feld(cmd, "Theoretical End X"))
        Assert.Equal({"P1", "P2"}, cmd.Element("DataArray").Elements("DataField").Select(Function(f) f.@Value).ToArray())
    End Sub

End Class
