Imports Common.ProcessINSFile.ProcessINSFile
Imports Xunit

''' <summary>
''' The check names System.Windows.MessageBox, which Mono cannot load: the test runs where WPF
''' loads (Windows) and is skipped elsewhere.
''' </summary>
Public NotInheritable Class WhereWpfLoadsFactAttribute
    Inherits FactAttribute
    Public Sub New()
        If Type.GetType("System.Windows.MessageBox, PresentationFramework, Version=4.0.0.0, Culture=neutral, PublicKeyToken=31bf3856ad364e35") Is Nothing Then
            Skip = "WPF (PresentationFramework) does not load here"
        End If
    End Sub
End Class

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
