''' <summary>
''' Holds plain per-feature values with no behaviour or validation.
''' </summary>
Public Class ClsVWFeatureBase
    Public Property SetID As String
    Public Property MP As String
    Public Property ActlThickness As Double
    Public Property ThicknessToggle As Integer
    Public Property Symmetrical As String
End Class
