Imports Common.ProcessINSFile
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.WriteToPCD.WriteFeaturesToPP
Imports PCDLRN
Imports Xunit

' IXVIVAN IPP plans: the company that reads them is the one their write rules name.
Public Class IXVIVANIppTests

    ' The writer labels a feature that the IXVIVAN reader read from an IPP CSV as an IPP group
    ' feature; a feature of the company from another source keeps the TELRILIN group.
    <Fact>
    Public Sub FeatureOfAnIppCsvIsWrittenUnderTheIppGroupLabel()
        Dim plan = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(ClsCSVFeatures)), ClsCSVFeatures)
        plan.CSVSettings = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(oCSVSettings)), oCSVSettings)
        plan.CSVSettings.Firma = Common.CommonEnumerations.ENUM_COMPANIES.IXVIVAN
        Dim feature = Function(importType As ENUM_IMPORT_FROM)
                          Dim f = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(ClsCSVFeature)), ClsCSVFeature)
                          f.Parent = plan
                          f.CSVFeatureName = "P1"
                          f.ImportType = importType
                          Return f
                      End Function

        Dim ipp = feature(ENUM_IMPORT_FROM.BMWIPP).FeatureLabel
        Assert.Equal("P1_GROUP", ipp.Label_Group)
        Assert.Equal("BMWIPP_P1", ipp.Label_BWMIppFeature)
        Assert.Equal("P1_TELRILIN", feature(ENUM_IMPORT_FROM.IPPDMS).FeatureLabel.Label_Group)
    End Sub

    ' A symmetry point SYP1 of the written FPT1 and KRE1 is their midpoint, written with no message
    ' box (under Mono a message box throws, as no display is open). Its dimensions, written when
    ' the feature has a TG, add to 015's PCDCommandClass, whose body names WPF: not reached here.
    <Fact>
    Public Sub SymmetryPointIsWrittenAsTheMidpointOfItsTwoFeatures()
        Dim cmds = New Application().ActivePartProgram.Commands
        cmds.Add(OBTYPE.AUTO_VECTOR_POINT, True).ID = "FPT1"
        Dim cmd = cmds.Add(OBTYPE.AUTO_CIRCLE, True)
        cmd.ID = "KRE1"
        Dim plan = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(ClsCSVFeatures)), ClsCSVFeatures)
        plan.CSVSettings = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(oCSVSettings)), oCSVSettings)
        plan.CSVSettings.Firma = Common.CommonEnumerations.ENUM_COMPANIES.IXVIVAN
        plan.CSVSettings.CreateDimensions = True
        Dim feature = Function(name As String)
                          Dim f = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(ClsCSVFeature)), ClsCSVFeature)
                          f.Parent = plan
                          f.CSVFeatureName = name
                          Return f
                      End Function
        ' CSV_OPR's constructor reaches WPF types through its field initializers.
        Dim opr = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(CSV_OPR)), CSV_OPR)
        opr.Name = "SYP1"
        opr.OperationType = "SYM"
        opr.CSVFeature = feature("SYP1")
        opr.FeatureInExecutionOrder = New CollectionOfCSVFeature From {feature("FPT1"), feature("KRE1")}

        Call New ClsSchreibeOPR().Schreibe_PitchPunkt(cmd, opr)

        Assert.Equal({"FPT1", "KRE1", "SYP1"}, cmds.Cast(Of Command).SkipWhile(Function(c) c.ID <> "FPT1").Select(Function(c) c.ID).ToArray())
        Assert.Equal(OBTYPE.PCD_CMD_MODULMIDDLE, cmd.Type)
        Assert.Equal("SYP1", cmd.ID)
    End Sub

End Class
