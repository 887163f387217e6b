''' <summary>
''' Code-behind for a WPF user control, with no logic of its own.
''' </summary>
Public Class UserControl_FeatureBasicOthers

End Class
