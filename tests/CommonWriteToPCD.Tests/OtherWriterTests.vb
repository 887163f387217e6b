Imports System.IO
Imports System.Xml
Imports Common.WriteToPCD
Imports Common.WriteToPCD.WriteFeaturesToPP
Imports PCDLRN
Imports Xunit

Public Class OtherWriterTests

    ' With no relative-measure features given, the fields name the current alignment itself, not
    ' its escaped text (the writer escapes once on its own).
    <Fact>
    Public Sub DefaultRelativeMeasureIsTheCurrentAlignment()
        Dim sw As New StringWriter()
        Dim w As New XmlTextWriter(sw)
        Module_GlobalDeclarations.m_XMLTextWriter = w
        w.WriteStartElement("Commands")
        Schreibe_PCDCommandsInXMLDatei.XMLSchreibe_RMEASLines(w, Nothing)
        w.WriteEndElement()
        w.Flush()
        Dim values = XElement.Parse(sw.ToString()).Elements("DataField").Select(Function(f) f.@Value).ToArray()
        Assert.Equal({"<Current Alignment>", "<Current Alignment>", "<Current Alignment>"}, values)
    End Sub

    ' A GOTO to a plain label keeps it even when the label's end label exists; only a dotted label
    ' (never written as a label) goes to its prefix's end label.
    <Fact>
    Public Sub GotoKeepsAPlainLabelAndSendsADottedOneToItsEndLabel()
        Dim cmds = New Application().ActivePartProgram.Commands
        Dim cmd = cmds.CurrentCommand
        Write_FlowControlCommands.Schreibe_LABEL_CMD(cmd, "M1")
        Write_FlowControlCommands.Schreibe_LABEL_CMD(cmd, "M1_E")
        Assert.Equal("M1", Write_FlowControlCommands.Schreibe_GOTO_COMMAND(cmd, "M1", "Goto").FlowControlCommand.Label)
        Assert.Equal("M1_E", Write_FlowControlCommands.Schreibe_GOTO_COMMAND(cmd, "M1.3", "Goto").FlowControlCommand.Label)
    End Sub

End Class
