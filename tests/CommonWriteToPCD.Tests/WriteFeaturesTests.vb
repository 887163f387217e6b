Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.WriteToPCD
Imports Common.WriteToPCD.WriteFeaturesToPP
Imports PCDLRN
Imports Xunit

' Writers of WriteFeaturesToPP on plain plan input.
Public Class WriteFeaturesTests

    ' A feature of the mobile arm in a program whose only tip command is the master arm's: the walk
    ' back finds no tip for the feature's arm, ends at the first command, and the turned alignment
    ' is written.
    <Fact>
    Public Sub RotationToTheTipEndsWhenNoTipOfTheFeaturesArmIsAbove()
        Dim cmds = New Application().ActivePartProgram.Commands
        Dim cmd = cmds.Add(OBTYPE.kPoint, True)
        Dim f = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(ClsCSVFeature)), ClsCSVFeature)
        GetType(ClsCSVFeature).GetField("_Y", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(f, "5")
        f.Cmds = cmds
        f.I = "0" : f.J = "0" : f.K = "1"
        f.ArmAssignment = ENUM_ARMASSIGNMENT.ENUM_ARM_MOBIL
        Module_GlobalDeclarations.m_FeatureNormalVector = New Common.Math.WAI.Vektor3(0, 0, 1)
        Module_GlobalDeclarations.m_FeatureOrientVector = New Common.Math.WAI.Vektor3(1, 0, 0)
        Dim count = cmds.Count

        Dim run = Threading.Tasks.Task.Run(Function() Module_RotateAusrichtung.Schreibe_RotationDesAchsensytemsAufTastspitze(cmd, ENUM_AXIS_TYPE.ENUM_AXIS_Z_POS, f))
        Assert.True(run.Wait(10000), "the walk back to a tip command does not end")
        Assert.True(run.Result)
        Assert.True(cmds.Count > count)
    End Sub

    ' The edge option saved as "Kante" while the program ran in German still means the edge in
    ' English: the point vector is the surface vector (type 1) and the secondary vector type 19.
    <Fact>
    Public Sub EdgeOptionSavedInGermanKeepsThePointVectorAsSurfaceVectorInEnglish()
        Dim cmds = New Application().ActivePartProgram.Commands
        Dim cmd = cmds.Add(OBTYPE.EDGEPTCMD, True)
        Dim w = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(ClsWriteFeaturesToPP)), ClsWriteFeaturesToPP)
        Dim field = Function(n As String) GetType(ClsWriteFeaturesToPP).GetField(n, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        field("myVALVIVIAPlanProperties").SetValue(w, New AudiplanProperties With {.KantenPunktVektorIsEdgeVector = "Kante"})
        field("cmd").SetValue(w, cmd)
        Module_GlobalDeclarations.m_Language = "gb"
        Module_GlobalDeclarations.m_DefAutoEdge = New Common.ProcessIPDFile.ProcessIPDFile.PCDAutoEdge With {
            .F_AutoMove = "0", .F_Thickness = "0", .F_EdgeThickness = "0", .F_Spacer = "0", .F_Indent = "0", .F_Depth = "0"}
        Dim el As New PMPFeature With {.PCDFeaturetyp = PCDObjektTyp.Kante_642, .ZVec = 1, .XNebenachseVec = 1}

        w.UpdateAutoElementKoordinatenUndVektor(el, cmd)
        Dim i, j, k As Double
        Assert.True(cmd.FeatureCommand.GetVector(CType(1, FVECTOR_TYPES), CType(100, FDATA_DATASET), i, j, k))
        Assert.Equal({0.0, 0.0, 1.0}, {i, j, k})
    End Sub

    ' An alignment with no declaration among the ten commands after it gets the saved alignment
    ' (WKS.aln) right behind it.
    <Fact>
    Public Sub AlignmentWithoutADeclarationBehindItGetsTheSavedAlignmentBehindIt()
        Dim cmds = New Application().ActivePartProgram.Commands
        Dim cmd = cmds.Add(OBTYPE.START_ALIGN, True)
        cmd.ID = "WKS"
        cmds.Add(OBTYPE.END_ALIGN, True)

        Dim saved = ClsWriteFeaturesToPP.Schreibe_WKS_SaveAlignment(cmd, "WKS")
        Assert.NotNull(saved)
        Assert.Equal("WKS.aln", saved.GetText(ENUM_FIELD_TYPES.PCDFLD_ALIGNMENT_SAVE_ALIGNMENT_NAME, 0))
        Dim behind = cmds.Item("WKS")
        behind.Next()
        Assert.Equal("WKS.aln", behind.GetText(ENUM_FIELD_TYPES.PCDFLD_ALIGNMENT_SAVE_ALIGNMENT_NAME, 0))
    End Sub

    ' X and Z are to be adjusted; X is out of tolerance and Z, assigned last, is in: the check
    ' variable stays 0, so the repeat loop still runs for X.
    <Fact>
    Public Sub RepeatCheckKeepsAnEarlierAxisOutOfToleranceWhenTheLastIsIn()
        Dim cmds = New Application().ActivePartProgram.Commands
        Dim w = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(ClsWriteFeaturesToPP)), ClsWriteFeaturesToPP)
        Dim field = Function(n As String) GetType(ClsWriteFeaturesToPP).GetField(n, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        field("cmds").SetValue(w, cmds)
        field("cmd").SetValue(w, cmds.Add(OBTYPE.OB_COMMENT, True))
        Dim el As New PMPFeature With {.ID = "R1", .PCD_DimensionID = "LOC1", .AlnInfo = New PMPAlnInfo With {
            .AdjustFeature_f = New PMPAlnAxis With {.X = True, .Z = True}, .AdjustFeature_h = New PMPAlnAxis}}

        w.SchreibeWiederHolschleifeFürHilfRPSPunkte(el, True)

        Dim outOfTol As New Dictionary(Of String, Boolean) From {{"X", True}, {"Z", False}}
        Dim vars As New Dictionary(Of String, Integer)
        Dim loopExpression As String = Nothing
        For i = 1 To cmds.Count
            Dim c = cmds.Item(i)
            If c.Type = OBTYPE.OB_REP Then loopExpression = c.FlowControlCommand.Expression : Exit For
            If c.Type <> OBTYPE.OB_FLOWCTL Then Continue For
            Dim m = Text.RegularExpressions.Regex.Match(c.FlowControlCommand.GetRightSideOfExpression(), "^If\(LOC1\.([XYZ])\.OUTTOL,0,(\w+)\)$")
            Assert.True(m.Success, c.FlowControlCommand.GetRightSideOfExpression())
            Dim inTol = If(m.Groups(2).Value = "1", 1, vars(m.Groups(2).Value))
            vars(c.FlowControlCommand.GetLeftSideOfExpression()) = If(outOfTol(m.Groups(1).Value), 0, inTol)
        Next
        Assert.Equal("CHK_R1 == 0", loopExpression)
        Assert.Equal(0, vars("CHK_R1"))
    End Sub

    ' A corner point from three and from two features: the corner's dependent plane follows the
    ' finished corner point it refers to, and no two written commands share an ID.
    <Fact>
    Public Sub CornerPointPrecedesItsDependentPlaneAndIDsStayUnique()
        Dim el = Function(id As String, i As Double, j As Double, k As Double) New PMPFeature With {.ID = id, .PCDFeaturetyp = 1, .XVec = i, .YVec = j, .ZVec = k, .Erule = "NONE", .RMEASFeatureIDs = {id}}
        Dim writers As New List(Of Action(Of ClsWriteFeaturesToPP)) From {
            Sub(w) w.SchreibenDerVierCornerpunktElemente(New PMPFeatures From {el("R0", 0, 0, 1), el("R1", 1, 0, 0), el("R2", 0, 1, 0)}, el("C1", 0, 0, 0)),
            Sub(w) w.SchreibenDerDreiCornerpunktElemente(New PMPFeatures From {el("R0", 1, 0, 0), el("R1", 0, 1, 0)}, el("C1", 5, 5, 5))}
        For Each schreibe In writers
            Dim cmds = New Application().ActivePartProgram.Commands
            Dim w = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(ClsWriteFeaturesToPP)), ClsWriteFeaturesToPP)
            Dim field = Function(n As String) GetType(ClsWriteFeaturesToPP).GetField(n, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            field("myVALVIVIAPlanProperties").SetValue(w, New AudiplanProperties)
            field("cmds").SetValue(w, cmds)
            field("cmd").SetValue(w, cmds.Add(OBTYPE.OB_COMMENT, True))
            Module_GlobalDeclarations.m_Language = "gb"

            schreibe(w)
            Dim ids = cmds.Cast(Of Command).Select(Function(c) c.ID).Where(Function(id) id <> "").ToList()
            Assert.True(ids.IndexOf("C1") >= 0 AndAlso ids.IndexOf("C1") < ids.LastIndexOf("PLANE_C1"), String.Join(" ", ids))
            Assert.Equal(ids.Count, ids.Distinct().Count())
        Next
    End Sub

End Class
