Imports System.IO
Imports System.Xml
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.WriteToPCD
Imports Common.WriteToPCD.WriteFeaturesToPP
Imports PCDLRN
Imports Xunit

' Writers of Schreibe_DMISLikeToPP that build constructions and alignments.
Public Class DMISLikeWriterTests

    Private Const Flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance

    ' ClsCSVFeature's constructor and coordinate setters reach WPF types, so the feature is made
    ' without them and its coordinates go straight into their fields.
    Private Shared Function Merkmal(cmds As Commands, name As String, xyz As String(), ijk As String()) As ClsCSVFeature
        Dim f = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(ClsCSVFeature)), ClsCSVFeature)
        For Each kv In {"_X", "_Y", "_Z", "_I", "_J", "_K"}.Zip(xyz.Concat(ijk), Function(n, v) New KeyValuePair(Of String, String)(n, v))
            GetType(ClsCSVFeature).GetField(kv.Key, Flags).SetValue(f, kv.Value)
        Next
        f.CSVFeatureName = name
        f.Cmds = cmds
        f.ArmAssignment = ENUM_ARMASSIGNMENT.Left
        Return f
    End Function

    ' Runs the writers with XML output asked for and gives back the written Commands element.
    Private Shared Function InXml(write As Action) As XElement
        Dim sw As New StringWriter()
        Module_GlobalDeclarations.m_XMLTextWriter = New XmlTextWriter(sw)
        Module_GlobalDeclarations.m_XMLTextWriter.WriteStartElement("Commands")
        Module_GlobalDeclarations.m_IsXMLFileAskedFor = True
        Try
            write()
        Finally
            Module_GlobalDeclarations.m_IsXMLFileAskedFor = False
        End Try
        Module_GlobalDeclarations.m_XMLTextWriter.WriteEndElement()
        Module_GlobalDeclarations.m_XMLTextWriter.Flush()
        Return XElement.Parse(sw.ToString())
    End Function

    Private Shared Sub ZaehlerAufNull()
        With Common.WriteToPCD.My.MySettings.Default
            .CounterPoint_L = 0
            .CounterPlane_L = 0
            .CounterLine_L = 0
            .CounterAlignment_L = 0
        End With
    End Sub

    ' The second nominal plane takes the next free plane ID, and its point on the measured plane
    ' the next point ID: no ID is drawn and thrown away in either kind of construction (the
    ' projection from the nominal XYZ/IJK draws its projected point first).
    <Fact>
    Public Sub SecondNominalPlaneTakesTheNextFreeIDs()
        Module_GlobalDeclarations.m_IsXMLFileAskedFor = False
        Module_GlobalDeclarations.m_PlaneNormalVector = New Common.Math.WAI.Vektor3(0, 0, 1)
        For Each fall In {(ENUM_VWMP.VWMP_Ebene_Parallelebene, "LPZ1"), (ENUM_VWMP.BOHRUNG, "LPZ2")}
            Dim cmds = New Application().ActivePartProgram.Commands
            Dim cmd = cmds.CurrentCommand
            Dim f = Merkmal(cmds, "H1", {"10", "-5", "0"}, {"0", "0", "1"})
            f.EnumVWMP = fall.Item1
            ZaehlerAufNull()

            Assert.Equal("LFZ1", Schreibe_DMISLikeToPP.Schreibe_Sollebene2Festlegen(cmd, "SL1", "EB1", f))
            Assert.Equal({"LFZ1", "EB1", fall.Item2}, {cmd.ID, cmd.GetText(ENUM_FIELD_TYPES.REF_ID, 1), cmd.GetText(ENUM_FIELD_TYPES.REF_ID, 2)})
        Next
    End Sub

    ' With XML output asked for, the projection circle and the vector point go into the XML only:
    ' the projection circle returns its own name, and the vector point neither renames the
    ' caller's program command nor returns that command's ID.
    <Fact>
    Public Sub XmlOutputNamesTheWrittenFeatureAndLeavesTheProgramAlone()
        Dim cmds = New Application().ActivePartProgram.Commands
        Dim cmd = cmds.Add(OBTYPE.kPoint, True)
        cmd.ID = "P1"
        Dim f = Merkmal(cmds, "KP1", {"10", "-5", "0"}, {"0", "0", "1"})
        Dim written = InXml(Sub()
                                Assert.Equal("KP1", Schreibe_DMISLikeToPP.Schreibe_ConstructedCircle_Projection(cmd, "KR1", f, "EB1"))

                                cmd = cmds.Item("P1")
                                Dim count = cmds.Count
                                Dim id = Schreibe_DMISLikeToPP.Schreibe_AutoVectorFeature_OhneACTLThickness(f, cmd, 1, 2, 3, 0, 0, 1, Nothing, "LPZ9")
                                Assert.NotEqual("P1", id)
                                Assert.Equal("P1", cmd.ID)
                                Assert.Equal(count, cmds.Count)
                            End Sub).Elements("Command").ToList()
        Assert.Equal({"Constructed Projection Circle", "VECTOR POINT (CONTACT)"}, written.Select(Function(c) c.@Type).ToArray())
        Assert.Equal("LPZ9", written(1).Descendants("DataField").First(Function(d) d.@Description = "Id").@Value)
    End Sub

    ' Turning into the nominal position over the plane levels on the plane normal and rotates onto
    ' the helper feature that carries the feature's orientation, not the plane's.
    <Fact>
    Public Sub TurningOverThePlaneRotatesOntoTheFeatureOrientation()
        Dim cmds = New Application().ActivePartProgram.Commands
        Dim cmd = cmds.CurrentCommand
        Dim f = Merkmal(cmds, "H1", {"10", "-5", "0"}, {"0", "0", "1"})
        ZaehlerAufNull()
        Module_GlobalDeclarations.m_CadToPartDMISMatrix = New DmisMatrix()
        Module_GlobalDeclarations.m_FeatureCenter = New Common.Math.WAI.Point(10, -5, 0)
        Module_GlobalDeclarations.m_FeatureNormalVector = New Common.Math.WAI.Vektor3(0, 0, 1)
        Module_GlobalDeclarations.m_PlaneNormalVector = New Common.Math.WAI.Vektor3(0, 0, 1)
        Module_GlobalDeclarations.m_FeatureOrientVector = New Common.Math.WAI.Vektor3(1, 0, 0)
        Module_GlobalDeclarations.m_PlaneOrientVector = New Common.Math.WAI.Vektor3(0, 1, 0)

        Dim orientID = Schreibe_DMISLikeToPP.Schreibe_Ausrichtung_EindrehenÜberGenericFeaturesAufPlane_DMISLike(cmd, f)

        Dim rotate = cmds.Cast(Of Command).Single(Function(c) CInt(c.Type) = 3)
        Assert.Equal(orientID, rotate.GetText(CType(3, ENUM_FIELD_TYPES), 0))
        Dim helper = cmds.Item(orientID)
        Assert.Equal({1.0, 0.0, 0.0}, {16, 17, 18}.Select(Function(t) CDbl(helper.GetText(CType(t, ENUM_FIELD_TYPES), 0))).ToArray())
    End Sub

    ' A constructed slot without a given ID gets the arm's next slot ID, as cones and cylinders do.
    <Fact>
    Public Sub ConstructedSlotWithoutIDGetsTheNextSlotID()
        Dim cmds = New Application().ActivePartProgram.Commands
        Dim cmd = cmds.Add(OBTYPE.kPoint, True)
        Dim f = Merkmal(cmds, "SL1", {"10", "-5", "0"}, {"0", "0", "1"})
        f.UnflippedSurfaceVector = New Common.Math.WAI.Vektor3(0, 0, 1)
        Common.WriteToPCD.My.MySettings.Default.CounterSlot_L = 0

        Dim slot = Schreibe_DMISLikeToPP.Schreibe_CONST_FEATURE(cmd, OBTYPE.kSlot, New List(Of String) From {"KR1", "KR2"}, ENUM_ARMASSIGNMENT.Left, "", f, New List(Of PutTextItem))

        Assert.Equal(OBTYPE.kSlot, slot.Type)
        Assert.Equal("L" & Common.WriteToPCD.My.MySettings.Default.ConstSlotID & "1", slot.GetText(ENUM_FIELD_TYPES.dhyphstr01))
    End Sub

    ' A best-fit line carries the two direction vectors it is given, not the feature normal.
    <Fact>
    Public Sub BestFitLineTakesTheGivenDirections()
        Dim cmds = New Application().ActivePartProgram.Commands
        Dim cmd = cmds.CurrentCommand
        Module_GlobalDeclarations.m_FeatureNormalVector = New Common.Math.WAI.Vektor3(0, 0, 1)
        Dim args As Object() = {cmd, New Common.Math.WAI.Point(0, 0, 0), New Common.Math.WAI.Point(4, 0, 0),
            New Common.Math.WAI.Vektor3(1, 0, 0), New Common.Math.WAI.Vektor3(0, 1, 0), "P1", "P2", "LN1", ENUM_ARMASSIGNMENT.Left}
        Dim id = GetType(Schreibe_DMISLikeToPP).GetMethod("Schreibe_CONST_BF_LINE", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, args)

        Assert.Equal("LN1", id)
        Dim line = CType(args(0), Command)
        Assert.Equal({1.0, 0.0, 0.0, 0.0, 1.0, 0.0}, {310, 311, 312, 313, 314, 315}.Select(Function(t) CDbl(line.GetText(CType(t, ENUM_FIELD_TYPES), 0))).ToArray())
    End Sub

    ' The translated check alignment names the alignment before it as its previous alignment, as
    ' the offset check alignment does, and takes the new ID as its own.
    <Fact>
    Public Sub TranslatedCheckAlignmentReferencesThePreviousAlignment()
        Dim cmds = New Application().ActivePartProgram.Commands
        Dim cmd = cmds.CurrentCommand
        Dim f = Merkmal(cmds, "H1", {"10", "-5", "0"}, {"0", "0", "1"})
        ZaehlerAufNull()
        Module_GlobalDeclarations.m_AlignmentID_LearnMode = "LDZ7"

        Schreibe_DMISLikeToPP.Schreibe_Ausrichtung_Trans(cmd, f, "ZY1")

        Dim check = cmds.Cast(Of Command).Single(Function(c) c.Type = OBTYPE.T_TB_CHECK_ALIGNMENT)
        Assert.Equal("LDZ7", check.GetText(ENUM_FIELD_TYPES.ENUM_FIELD_OTHER_PARAMETER, 2))
        Assert.NotEqual("LDZ7", Module_GlobalDeclarations.m_AlignmentID_LearnMode)
        Assert.Equal(Module_GlobalDeclarations.m_AlignmentID_LearnMode, check.GetText(ENUM_FIELD_TYPES.ENUM_FIELD_REMARK, 0))
    End Sub

    ' In XML output the [name]_ZZ offset point is named after the current feature and offsets
    ' from the reference feature, whose coordinates it starts from.
    <Fact>
    Public Sub XmlOffsetPointNamesTheCurrentFeatureAndRefersToTheReference()
        Dim cmds = New Application().ActivePartProgram.Commands
        Dim cmd = cmds.Add(OBTYPE.kPoint, True)
        Dim f = Merkmal(cmds, "P1_ZZ", {"10", "5", "0"}, {"0", "0", "1"})
        Dim r = Merkmal(cmds, "P1", {"8", "5", "1"}, {"0", "0", "1"})
        Dim written = InXml(Sub() Assert.Equal("P1_ZZ", Schreibe_DMISLikeToPP.Schreibe_ConstructedPoint_Offset_TELRILIN_ZZ(cmd, f, r))).Element("Command")
        Dim feld = Function(d As String) written.Descendants("DataField").First(Function(x) x.@Description = d).@Value
        Assert.Equal("Constructed Offset Point", written.@Type)
        Assert.Equal({8.0, 5.0, 1.0}, {"Theoretical X", "Theoretical Y", "Theoretical Z"}.Select(Function(d) CDbl(feld(d))).ToArray())
        Assert.Equal("P1", feld("Reference Id"))
        Assert.Equal({2.0, 0.0, -1.0}, written.Descendants("DataField").Where(Function(x) x.@Description = "Offset").Select(Function(x) CDbl(x.@Value)).ToArray())
        Assert.Equal("P1_ZZ", feld("Id"))
    End Sub

End Class
