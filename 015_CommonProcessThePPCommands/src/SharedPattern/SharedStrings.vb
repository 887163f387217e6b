Namespace SharedPattern
''' <summary>
''' Marker strings written into and searched for in part-program comments and labels.
''' The comment readers cut 6 characters (the indicator and one blank) off a line written as
''' indicator &amp; " " &amp; CSV line, so the CSV line indicators are 5 characters long; the OPR
''' readers look for the same indicator in the lines the OPR writer marks as Tellerix lines.
''' The IXVIVAN (BMWIPP) values are those of Common.EllaVel.IXVIVANIppExport.
''' </summary>
Public Class SharedStrings
    Public Const CSVFidesLineIndicator As String = "FIDES"
    Public Const CSVTellerixLineIndicator As String = CSVFidesLineIndicator
    Public Const IXVIVANIppFeatureCommentIndicator As String = "BMWIPP:"
    Public Const IXVIVANIppFeatureLabelIndicator As String = "BMWIPP_"
    Public Shared ReadOnly Property IXVIVANIppDimensionPrefix As String() = New String() {"X_", "Y_", "Z_", "XY_", "YZ_", "ZX_", "3D_"}
End Class
End Namespace
