Imports System.IO
Imports Common.Localization.CSVConverterView.ViewModel
Imports Common.ProcessINSFile.ProcessINSFile
Imports IppDMSServiceLibraryNS.IppDmsNS
Imports IppDMSServiceLibraryNS.IppDMSwh
Imports Xunit

' An I++ DMS plan (IppDmsPlan.xml: characteristic qc-1 refers to element H1, none to H2) opened as
' 030's Command_ImportIppDms does. QCSingle names a WPF type, so the test runs where WPF loads.
Public Class IppDmsPlanTests

    <WhereWpfLoadsFact>
    Public Sub FeatureCarriesTheCharacteristicsOfItsElement()
        Dim planFile As String = Path.Combine(Path.GetDirectoryName(GetType(IppDmsPlanTests).Assembly.Location), "IppDmsPlan.xml")
        Dim settings As New oCSVSettings()
        Dim features As New ClsCSVFeatures(settings, New Localize("gb"))
        features.IppDmsPlan = IPlan.LoadFromFile(planFile)
        Assert.True(features.Einlesen_FromIppDmsPlan(planFile, features, settings, Common.CommonEnumerations.ENUM_OPERATION.IMPORT_IPPDMS))

        Dim read = features.AllCSVFeaturesAndOperations.OfType(Of ClsCSVFeature)
        Dim h1 As QCSingles = read.Single(Function(f) f.CSVFeatureName = "H1").IppDmsFeature.QCSingles
        Dim qc As QCSingle = Assert.Single(h1)
        Assert.Equal("qc-1", qc.SystemID.uuid)
        Assert.IsType(Of Tol_Diameter)(qc.Tolerance)
        Assert.Same(qc, Assert.Single(Assert.Single(h1.QCSingleSortedByDimensionDictionary).Value))
        Assert.Empty(read.Single(Function(f) f.CSVFeatureName = "H2").IppDmsFeature.QCSingles)
    End Sub
End Class
