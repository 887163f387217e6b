Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.WriteToPCD.NS_WritePCDCommandsFromCSVFeature
Imports Common.WriteToPCD.WriteFeaturesToPP
Imports PCDLRN
Imports Xunit

' The writers at the cursor of the part program PC-DMIS has open (startup alignment, mode, probe
' and tip), as the converter's write starts there.
Public Class StandInWriteTests

    ' The feature comment is a message comment whose attribute is set to 1 (SetToggleString
    ' with idx:=1), and a hole of 3 mm, too small for the prehit with the loaded 4 mm tip, gets a
    ' prehit shortened by the tip's radius (PROBEDATA("TDIAM")).
    <Fact>
    Public Sub FeatureAtTheOpenProgramsCursorGetsItsCommentAttributeAndAPrehitForTheTip()
        Dim cmds = New Application().ActivePartProgram.Commands
        Dim cmd = cmds.CurrentCommand
        Dim f = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(ClsCSVFeature)), ClsCSVFeature)
        Dim plan = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(ClsCSVFeatures)), ClsCSVFeatures)
        plan.CSVSettings = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(oCSVSettings)), oCSVSettings)
        plan.CSVSettings.Firma = Common.CommonEnumerations.ENUM_COMPANIES.DAIMLER
        f.Parent = plan
        f.Cmds = cmds
        f.CSVInputLine = "CIR,H1,10,20,30,0,0,1,,3"
        f.Var1 = "3"

        Dim writer As New ClsWritePCDCommandsFromCSVFeature(f, Nothing)
        writer.Schreibe_FeatureComment(cmd)
        Assert.Equal(OBTYPE.COMMENTCMD, cmd.Type)
        Assert.Equal(1, cmd.GetToggleValue(ENUM_FIELD_TYPES.FT_COMMENT_ATTRIBUTE))

        Assert.True(Schreibe_DMISLikeToPP.Schreibe_PrehitToItsMaximumPossibleValueIfNeeded(cmd, f))
        Assert.Equal(OBTYPE.PREHIT_DISTANCE, cmd.Type)
        Assert.Equal(1.5 - 2.0, CDbl(cmd.GetText(ENUM_FIELD_TYPES.FLD_VALUE)))
    End Sub

    ' A prehit of 2 in the part program is the current prehit at a command below it; a hole of 6 mm is too small for it
    ' with the 2 mm radius of the loaded tip, and gets the largest prehit that fits, 3 - 2 = 1.
    <Fact>
    Public Sub PrehitOfTheProgramAboveTheCursorIsShortenedForASmallHole()
        Dim cmds = New Application().ActivePartProgram.Commands
        cmds.Add(OBTYPE.PREHIT_DISTANCE).PutText("2", ENUM_FIELD_TYPES.DISTANCE)
        Dim cmd = cmds.Add(OBTYPE.COMMENTCMD)
        Dim f = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(ClsCSVFeature)), ClsCSVFeature)
        f.Var1 = "6"
        Assert.Equal(2.0, Schreibe_DMISLikeToPP.GetCurrentPrehit(cmd))

        Assert.True(Schreibe_DMISLikeToPP.Schreibe_PrehitToItsMaximumPossibleValueIfNeeded(cmd, f))
        Assert.Equal(OBTYPE.PREHIT_DISTANCE, cmd.Type)
        Assert.Equal(1.0, CDbl(cmd.GetText(ENUM_FIELD_TYPES.FLD_VALUE)))
    End Sub

End Class
