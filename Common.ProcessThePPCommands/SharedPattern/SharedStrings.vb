Namespace SharedPattern
''' <summary>
''' Marker strings written into and searched for in part-program comments and labels.
''' The comment readers cut 6 characters (the indicator and one blank) off a line written as
''' indicator &amp; " " &amp; CSV line, so the CSV line indicators are 5 characters long; the OPR
''' readers look for the same indicator in the lines the OPR writer marks as Tellerix lines.
''' The IXVIVAN (BMWIPP) values are read from Common.EllaVel.IXVIVANIppExport, which holds them.
''' </summary>
Public Class SharedStrings
    Public Const CSVFidesLineIndicator As String = "FIDES"
    Public Const CSVTellerixLineIndicator As String = CSVFidesLineIndicator
    Public Shared ReadOnly Property IXVIVANIppFeatureCommentIndicator As String
        Get
            Return Common.EllaVel.IXVIVANIppExport.IXVIVANIppFeatureCommentIndicator
        End Get
    End Property
    Public Shared ReadOnly Property IXVIVANIppFeatureLabelIndicator As String
        Get
            Return Common.EllaVel.IXVIVANIppExport.IXVIVANIppFeatureLabelIndicator
        End Get
    End Property
    Public Shared ReadOnly Property IXVIVANIppDimensionPrefix As String()
        Get
            Return Common.EllaVel.IXVIVANIppExport.IXVIVANIppDimensionPrefix
        End Get
    End Property
End Class
End Namespace
