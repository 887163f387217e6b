Imports Common.CommonEnumerations
Imports Common.Localization.CSVConverterView.ViewModel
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

    ' A keyword file whose SYM operation SYP1 of FPT1 and KRE1 refers to the tolerance group TG1,
    ' read through 006 as the converter opens a file: 008 writes SYP1 as the midpoint of the written
    ' FPT1 and KRE1 and its dimension behind it, with no message box. The reader, the cursor
    ' placement and the dimension lists name WPF, so the test runs where WPF loads.
    <WhereWpfLoadsFact>
    Public Sub SymmetryPointOfAKeywordFileIsWrittenWithItsDimension()
        Dim file = IO.Path.GetTempFileName()
        IO.File.WriteAllLines(file, {"PT,FPT1,10,0,0,0,0,1", "CIR,KRE1,20,0,0,0,0,1", "OPR,SYP1,SYM,2,FPT1,KRE1",
                                     "PT,SYP1,15,0,0,0,0,1,,,,,,,,TG1", "TG,TG1,1,T1", "TOL,T1,10,-0.5,0.5"})
        Dim settings As New oCSVSettings With {.Firma = ENUM_COMPANIES.AUDI, .CreateDimensions = True, .IsMirrorDuringImport = False}
        Dim features As New ClsCSVFeatures(settings, New Localize("gb"))
        Assert.True(features.Einlesen_CSVDatei(file, features, settings, ENUM_OPERATION.ViewFromNativeImportFile, Nothing, Nothing))
        IO.File.Delete(file)
        features.Operation = ENUM_OPERATION.FBHE_AW
        features.Create_TheExecutionOrderedLists(Nothing, Nothing)
        Dim cmds = New Application().ActivePartProgram.Commands
        cmds.Add(OBTYPE.AUTO_VECTOR_POINT, True).ID = "FPT1"
        Dim cmd = cmds.Add(OBTYPE.AUTO_CIRCLE, True)
        cmd.ID = "KRE1"

        Call New ClsSchreibeOPR().Schreibe_PitchPunkt(cmd, features.AllCSVFeaturesAndOperationsInExecutionOrder.OfType(Of CSV_OPR).Single())

        Dim written = cmds.Cast(Of Command).SkipWhile(Function(c) c.ID <> "SYP1").ToArray()
        Assert.Equal({OBTYPE.PCD_CMD_MODULMIDDLE, OBTYPE.BEGINDIMENSION, OBTYPE.DIMENSIONXLOCATION, OBTYPE.ENDDIMENSION}, written.Select(Function(c) c.Type).ToArray())
        Assert.Equal("SYP1", written(1).DimensionCommand.Feat1)
        Assert.Equal(0.5, written(2).DimensionCommand.Plus)
    End Sub

End Class
