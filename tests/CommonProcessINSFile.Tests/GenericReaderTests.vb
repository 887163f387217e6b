Imports System.Runtime.Serialization
Imports Common.CommonEnumerations
Imports Common.ProcessINSFile.ProcessINSFile
Imports Xunit

' The generic CSV reader is chosen by Einlesen_VonStringList for company Generisch; IsFeatureSupported
' judges its features under the company's other name, Generic.
Public Class GenericReaderTests

    ' The reader's entries and ClsCSVFeature's constructor name WPF types (not loadable under Mono), so
    ' the feature is made as Generic_CSV leaves it: name and type, in a plan of company Generisch.
    Private Shared Function GenericFeature(name As String) As ClsCSVFeature
        Dim plan = CType(FormatterServices.GetUninitializedObject(GetType(ClsCSVFeatures)), ClsCSVFeatures)
        plan.CSVSettings = New oCSVSettings With {.Firma = ENUM_COMPANIES.Generisch}
        Dim f = CType(FormatterServices.GetUninitializedObject(GetType(ClsCSVFeature)), ClsCSVFeature)
        f.Parent = plan
        f.CSVFeatureName = name
        f.CSVFeatureType = "PT"
        Return f
    End Function

    ' A generic feature is supported by its check ID alone, so the write takes it.
    <Fact>
    Public Sub GenericFeatureWithACheckIDIsSupported()
        Assert.True(GenericFeature("CK_05").IsFeatureSupported)
        Assert.False(GenericFeature("P2").IsFeatureSupported)
    End Sub

End Class
