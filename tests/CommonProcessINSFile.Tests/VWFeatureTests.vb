Imports System.Runtime.Serialization
Imports Common.ProcessINSFile.ProcessINSFile
Imports Xunit

Public Class VWFeatureTests

    ' ClsVWFeature's constructors name WPF types (not loadable under Mono), so the feature is made
    ' without one; the contour point's own fields are all set by the conversion.
    <Fact>
    Public Sub ContourPointFromTextCoordinatesReportsSuccess()
        Dim f = CType(FormatterServices.GetUninitializedObject(GetType(ClsVWFeature)), ClsVWFeature)
        Assert.True(f.ConvertCSVToVWContourPoint("12", "3", "4", "0", "0", "1"))
        Assert.Equal(12.0, f.THEO.X)
        Assert.Equal(1.0, f.ACTL.K)
    End Sub

End Class
