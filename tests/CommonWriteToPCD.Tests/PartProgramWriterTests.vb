Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.WriteToPCD
Imports Common.WriteToPCD.WriteFeaturesToPP
Imports PCDLRN
Imports Xunit

' The writers share My.Settings, whose first load under Mono is not thread-safe: the classes run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The writers that add commands to a part program (the stand-in PCDLRN holds it in memory).
Public Class PartProgramWriterTests

    Private Shared Function NeuesProgramm() As Commands
        Return New Application().ActivePartProgram.Commands
    End Function

    ' ClsCSVFeature's constructor and its Y setter reach constructors whose bodies name WPF types
    ' (not loadable under Mono), so the feature is made without them; the writers read only the
    ' members set here.
    Private Shared Function Merkmal(y As String, cmds As Commands) As ClsCSVFeature
        Dim f = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(ClsCSVFeature)), ClsCSVFeature)
        GetType(ClsCSVFeature).GetField("_Y", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(f, y)
        f.Cmds = cmds
        Return f
    End Function

    ' Every generated ID is new in the program: taken numbers are skipped, and the side follows Y.
    <Fact>
    Public Sub NextIDSkipsTheIDsTheProgramAlreadyHolds()
        Dim cmds = NeuesProgramm()
        Dim cmd = cmds.Add(OBTYPE.START_ALIGN, True)
        Dim f = Merkmal("-5", cmds)
        Common.WriteToPCD.My.MySettings.Default.CounterPoint_L = 0
        cmds.Add(OBTYPE.kPoint, True).ID = "LPZ1"
        cmds.Add(OBTYPE.kPoint, True).ID = "LPZ2"
        Assert.Equal("LPZ3", GetID.GetNextID(f, GetID.ENUM_GETNEXTID_TYPE.POINT))
        Assert.Equal(3, Common.WriteToPCD.My.MySettings.Default.CounterPoint_L)
        f = Merkmal("5", cmds)
        Common.WriteToPCD.My.MySettings.Default.CounterPlane_R = 0
        Assert.Equal("RFZ1", GetID.GetNextID(f, GetID.ENUM_GETNEXTID_TYPE.PLANE))
    End Sub

    ' A toolkit's alignment is copied under a new ID, and a later alignment that refers to the
    ' toolkit's temporary ID refers to the new one.
    <Fact>
    Public Sub CopiedAlignmentTakesANewIDThatLaterReferencesFollow()
        Dim toolkit = NeuesProgramm()
        Dim inner1 = toolkit.Add(OBTYPE.START_ALIGN, True)
        inner1.ID = "AUTO040"
        Dim inner2 = toolkit.Add(OBTYPE.START_ALIGN, True)
        inner2.ID = "AUTO070"
        inner2.PutText("AUTO040", ENUM_FIELD_TYPES.REF_ID, 2)

        Dim cmds = NeuesProgramm()
        Dim cmd = cmds.Item("STARTUP")
        Module_GlobalDeclarations.m_AlignmentID = Nothing
        Module_PublicProperties._ListAliasesForTempIDs.Clear()
        Dim first = Schreibe_DMISLikeToPP.Schreibe_AlignmentCommand(cmd, inner1, ENUM_ARMASSIGNMENT.ARM_L)
        Dim second = Schreibe_DMISLikeToPP.Schreibe_AlignmentCommand(cmd, inner2, ENUM_ARMASSIGNMENT.ARM_L)

        Assert.Equal(OBTYPE.START_ALIGN, first.Type)
        Assert.StartsWith("LDZ", first.ID)
        Assert.NotEqual(first.ID, second.ID)
        Assert.Equal("STARTUP", first.GetText(ENUM_FIELD_TYPES.REF_ID, 2))
        Assert.Equal(first.ID, second.GetText(ENUM_FIELD_TYPES.REF_ID, 2))
        Assert.Equal({"STARTUP", first.ID, second.ID}, cmds.Cast(Of Command).Take(3).Select(Function(c) c.ID).ToArray())
    End Sub

    ' A constructed offset point refers to its feature, gets the arm's next point ID and keeps
    ' the offset as its X, Y and Z components.
    <Fact>
    Public Sub OffsetPointTakesTheNextPointIDAndTheOffset()
        Dim cmds = NeuesProgramm()
        Dim cmd = cmds.Add(OBTYPE.kPoint, True)
        cmd.ID = "LPZ1"
        Dim count = cmds.Count
        Dim f = Merkmal("-5", cmds)
        f.ArmAssignment = ENUM_ARMASSIGNMENT.Left
        Common.WriteToPCD.My.MySettings.Default.CounterPoint_L = 0
        Dim offset As New Common.Math.WAI.Point(1.5, 0, -2)
        Dim pt = Schreibe_DMISLikeToPP.Schreibe_CONST_OFFSET_POINT(cmd, New List(Of String) From {"LPZ1"}, ENUM_ARMASSIGNMENT.Left, "", f, offset, New List(Of PutTextItem))
        Assert.Same(pt, cmd)
        Assert.Equal(OBTYPE.kPoint, pt.Type)
        Assert.Equal("LPZ2", pt.GetText(ENUM_FIELD_TYPES.dhyphstr01))
        Assert.Equal("LPZ1", pt.GetText(ENUM_FIELD_TYPES.dhypstr01, 1))
        Assert.Equal({1.5, 0.0, -2.0}, {1, 2, 3}.Select(Function(i) CDbl(pt.GetText(ENUM_FIELD_TYPES.dpointcomp_sx1, i))).ToArray())
        Assert.Equal(count + 1, cmds.Count)
    End Sub

    ' The feature comment carries the plan line behind the marker the comment readers look for.
    <Fact>
    Public Sub FeatureCommentCarriesThePlanLine()
        Dim cmds = NeuesProgramm()
        Dim cmd = cmds.Add(OBTYPE.kPoint, True)
        Dim f = Merkmal("-5", cmds)
        Dim plan = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(ClsCSVFeatures)), ClsCSVFeatures)
        plan.CSVSettings = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(oCSVSettings)), oCSVSettings)
        plan.CSVSettings.Firma = Common.CommonEnumerations.ENUM_COMPANIES.VW
        f.Parent = plan
        f.CSVInputLine = "P1;10;20;30"
        Dim writer As New Common.WriteToPCD.NS_WritePCDCommandsFromCSVFeature.ClsWritePCDCommandsFromCSVFeature(f, Nothing)
        Dim comment = writer.Schreibe_FeatureComment(cmd)
        Assert.Equal(OBTYPE.COMMENTCMD, comment.Type)
        Assert.Equal("FIDES P1;10;20;30", comment.CommentCommand.GetLine(1))
    End Sub

    ' The German and English texts are written as resource files and read back by key; an
    ' unknown language reads the English ones.
    <Fact>
    Public Sub ResourceTextsAreWrittenAndReadBackPerLanguage()
        Dim res As New Common.WriteToPCD.PMPLocalization.StringRes()
        Assert.Equal("AUDIPLAN/PMP Konverter", res.Read_ResX("de", "frmMainText"))
        Assert.Equal("AUDIPLAN/PMP Converter", res.Read_ResX("gb", "frmMainText"))
        Assert.Equal("AUDIPLAN/PMP Converter", res.Read_ResX("fr", "frmMainText"))
    End Sub

    ' A hit vector is turned about the level axis in the local frame, and the frame is handed
    ' back unturned for the next hit.
    <Fact>
    Public Sub HitVectorIsTurnedAboutTheLevelAxisAndTheFrameIsLeftAsItWas()
        Module_GlobalDeclarations.m_FeaturePCDLevelAxis = CType(0, ENUM_AXIS_TYPE)
        Dim ks As New DmisMatrix()
        Dim v = Module_HitPatternCaluclated.Get_RotatedVectorInCADRefernce(ks, New Common.Math.WAI.Vektor3(1, 0, 0), 90)
        Assert.Equal(0.0, v.I, 9)
        Assert.Equal(1.0, System.Math.Abs(v.J), 9)
        Assert.Equal(0.0, v.K, 9)
        Dim probe As New PointData With {.I = 1, .J = 0, .K = 0}
        ks.TransformDataForward(probe, ENUM_TRANSFORMATION_TYPES.TV_VECTOR)
        Assert.Equal({1.0, 0.0, 0.0}, {probe.I, probe.J, probe.K})
    End Sub

    ' The workpiece alignment is written once after the cursor, as an alignment with a zero
    ' offset in each of the three axes; a second call finds it and writes nothing.
    <Fact>
    Public Sub WorkpieceAlignmentIsWrittenOnceWithZeroOffsets()
        Dim cmds = NeuesProgramm()
        cmds.Add(OBTYPE.START_ALIGN, True).ID = "STARTUP"
        Dim cmd = cmds.Add(OBTYPE.END_ALIGN, True)
        Dim writer As New Common.WriteToPCD.NS_WritePCDCommandsFromOPR.ClsWriteAlignment()
        writer.WKSIfNotYetPresent(cmd, "WKS", Common.CommonEnumerations.ENUM_COMPANIES.GM)

        Dim wks = cmds.Item("WKS")
        Assert.True(wks.IsAlignment)
        Dim offsets = Enumerable.Range(cmds.IndexOf(wks) + 1, 3).Select(Function(i) cmds.Item(i)).ToList()
        Assert.All(offsets, Sub(o) Assert.Equal(5, CInt(o.Type)))
        Assert.Equal({2, 3, 1}, offsets.Select(Function(o) o.GetToggleValue(CType(132, ENUM_FIELD_TYPES))).ToArray())
        Assert.All(offsets, Sub(o) Assert.Equal("0", o.GetText(CType(74, ENUM_FIELD_TYPES))))
        Assert.Equal(19, CInt(cmds.Item(cmds.IndexOf(wks) + 4).Type))

        Dim count = cmds.Count
        writer.WKSIfNotYetPresent(cmds.LastCommand, "WKS", Common.CommonEnumerations.ENUM_COMPANIES.GM)
        Assert.Equal(count, cmds.Count)
    End Sub

    ' With a WKS_ALIGNMENT_TELRILIN in the program, the workpiece alignment is written in front of it,
    ' not behind the caller's command further down, and the cursor goes back to the caller's command.
    <Fact>
    Public Sub WorkpieceAlignmentGoesInFrontOfTheTelrilinAlignment()
        Dim cmds = NeuesProgramm()
        cmds.Add(OBTYPE.START_ALIGN, True).ID = "WKS_ALIGNMENT_TELRILIN"
        cmds.Add(OBTYPE.END_ALIGN, True)
        Dim cmd = cmds.Add(OBTYPE.kPoint, True)
        Dim writer As New Common.WriteToPCD.NS_WritePCDCommandsFromOPR.ClsWriteAlignment()
        writer.WKSIfNotYetPresent(cmd, "WKS", Common.CommonEnumerations.ENUM_COMPANIES.GM)

        Assert.True(cmds.IndexOf(cmds.Item("WKS")) < cmds.IndexOf(cmds.Item("WKS_ALIGNMENT_TELRILIN")))
        Assert.Equal(cmds.IndexOf(cmds.LastCommand), cmds.IndexOf(cmd))
        Assert.Equal(cmds.IndexOf(cmd), cmds.IndexOf(cmds.CurrentCommand))
    End Sub

    ' A GOTO keeps its target; the jump mark written after it is the label (type 72, as 002's import
    ' checks its marker) that its name finds; a comment line written as field F_LINE is the comment's line 1.
    <Fact>
    Public Sub JumpMarkIsTheLabelItsNameFindsAndTheCommentLineReadsBack()
        Dim cmds = NeuesProgramm()
        Dim cmd = cmds.CurrentCommand
        Dim jump = Write_FlowControlCommands.Schreibe_GOTO_COMMAND(cmd, "L1", "Goto")
        Schreibe_DMISLikeToPP.Schreibe_Sprungmarke(cmd, "L1", ENUM_ARMASSIGNMENT.NOTDEFINED)
        Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, "Name;Ticks", ENUM_ARMASSIGNMENT.NOTDEFINED)

        Assert.Equal("L1", jump.FlowControlCommand.Label)
        Assert.Equal(CType(72, OBTYPE), cmds.Item("L1").Type)
        Assert.Equal("Name;Ticks", cmd.CommentCommand.GetLine(1))
    End Sub

    ' The PMP writer's constructors name WPF types, so it is made without them; its methods work on
    ' the program and the cursor command set here, and leave the cursor on the last command written.
    Private Shared Function PMPSchreiber(cmds As Commands) As ClsWriteFeaturesToPP
        Dim writer = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(ClsWriteFeaturesToPP)), ClsWriteFeaturesToPP)
        GetType(ClsWriteFeaturesToPP).GetField("cmds", Flags).SetValue(writer, cmds)
        GetType(ClsWriteFeaturesToPP).GetField("cmd", Flags).SetValue(writer, cmds.CurrentCommand)
        Return writer
    End Function

    Private Const Flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance

    Private Shared Function LetzterBefehl(writer As ClsWriteFeaturesToPP) As Command
        Return CType(GetType(ClsWriteFeaturesToPP).GetField("cmd", Flags).GetValue(writer), Command)
    End Function

    ' A PMP plan feature's texts go into one comment after the cursor; a feature without a part
    ' ID (T1) still gets its topic (T2) and name (T3).
    <Fact>
    Public Sub CommentOfAPMPFeatureWithoutPartIDHoldsTopicAndName()
        Dim cmds = NeuesProgramm()
        Dim writer = PMPSchreiber(cmds)
        Dim count = cmds.Count

        writer.SchreibeKommentareZeile(New PMPFeature With {.T1 = "", .T2 = "Spaltmass", .T3 = "R16003139"}, False)

        Assert.Equal(count + 1, cmds.Count)
        Dim comment = LetzterBefehl(writer)
        Assert.Equal(OBTYPE.obComment, comment.Type)
        Assert.Equal("Spaltmass", comment.CommentCommand.GetLine(1))
        Assert.Equal("R16003139", comment.CommentCommand.GetLine(2))
    End Sub

    ' A functional dimension with the rule E is the spatial distance between its two references,
    ' checked against the D nominal.
    <Fact>
    Public Sub FunctionalDimensionERuleIsASpatialDistance()
        Dim cmds = NeuesProgramm()
        Dim writer = PMPSchreiber(cmds)

        writer.SubSchreibeFunktionsMass(New PMPFeature With {.Erule = "E", .Ref1 = "P1", .Ref2 = "P2", .DVal = 25}, False)

        Dim dist = LetzterBefehl(writer)
        Assert.Equal(OBTYPE.obDistance3D, dist.Type)
        Assert.Equal("P2", dist.DimensionCommand.Feat2)
        Assert.Equal(25.0, dist.DimensionCommand.NOMINAL)
    End Sub

End Class
