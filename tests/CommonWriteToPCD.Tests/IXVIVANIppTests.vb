Imports Common.ProcessINSFile
Imports Common.ProcessINSFile.ProcessINSFile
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

End Class
