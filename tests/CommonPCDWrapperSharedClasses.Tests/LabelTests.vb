Imports Common.PCDWrapper.SharedClasses
Imports Xunit

' The label names the converter writes around a feature and an alignment section
' (ReadFromMeasurementRoutine shows a WPF message box on errors, so it does not run here).
Public Class LabelTests

    <Fact>
    Public Sub FeatureLabelsAreBuiltFromTheID()
        Dim l As New ClsFeatureLabel("", "MRREF1200_RVBA", "TELRILIN")
        Assert.Equal("MRREF1200_RVBA_S", l.Label_S)
        Assert.Equal("TMP_MRREF1200_RVBA_E", l.Label_Tmp_E)
        Assert.Equal("MRREF1200_RVBA_TELRILIN", l.Label_Group)
        Assert.Equal("DEFINITION_MRREF1200_RVBA", l.Group_Definition)
        ' A 14-character ID gives the seven characters from index 2.
        Assert.Equal("ESP_REF1200", l.Label_ESPDimension)
        ' The IPP prefix keeps the full ID.
        Assert.Equal("ESP_P1", New ClsFeatureLabel("BMWIPP", "P1", "GROUP").Label_ESPDimension)
        Assert.Equal("BMWIPP_P1", New ClsFeatureLabel("BMWIPP", "P1", "GROUP").Label_BWMIppFeature)
    End Sub

    <Fact>
    Public Sub AlignmentLabelsUseThePrefixOnlyForTheSectionLabels()
        Dim l As New ClsAlignmentLabel("P", "A1", "G")
        Assert.Equal("P_A1_S", l.Label_S)
        Assert.Equal("P_A1_G", l.Label_Group)
        Assert.Equal("A1_DONE", l.Label_ALG_Done)
        Assert.Equal("A1.ALN", l.ALG_ExternalFilename)
    End Sub
End Class
