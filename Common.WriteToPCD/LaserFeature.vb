''' <summary>
''' Exposes one shared method that takes a CSV feature, a command and IPD defaults, and returns
''' Nothing without changing the passed command.
''' </summary>
Public Class LaserFeature

    Public Shared Function Write_FeatureCommand(ByRef CSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature, ByRef cmd As PCDLRN.Command, ByVal IPDDefaults As Common.ProcessIPDFile.ProcessIPDFile.IPDDefaults) As PCDLRN.Command

        Write_FeatureCommand = Nothing

        Return Write_FeatureCommand
    End Function

End Class
