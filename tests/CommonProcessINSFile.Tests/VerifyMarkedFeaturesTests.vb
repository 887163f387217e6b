Imports Common.ProcessINSFile.ProcessINSFile
Imports Xunit

Public Class VerifyMarkedFeaturesTests

    ' A marked feature passes the mirror check of Verify_All until its mirror already exists.
    <WhereWpfLoadsFact>
    Public Sub MirrorCheckPassesUntilAMarkedFeatureClashes()
        Dim all As New ClsCSVFeatures()
        Dim f As New ClsCSVFeature With {.ID = "MLABC1234_LAVA", .IsMarkedForWriteIt = True}
        all.AllCSVFeaturesAndOperationsInExecutionOrder.Add(f)
        Assert.True(all.Verify_ThatFeaturesThatWereMarkedToMirrorDidntExists())
        f.IsMarkedForMirrorButExistsAlreadyInCSVList = True
        Assert.False(all.Verify_ThatFeaturesThatWereMarkedToMirrorDidntExists())
        Assert.Single(all.StatusFeatures)
    End Sub
End Class
