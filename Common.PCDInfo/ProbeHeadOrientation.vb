' Holds the two axis-type values of a probe head orientation and prints them separated by a space.
Imports PCDLRN

Public Class ProbeHeadOrientation
    ''  HeadAxis
    Public Property M00 As ENUM_AXIS_TYPE = 0
    Public Property M90180 As ENUM_AXIS_TYPE = 0

    Public Overrides Function ToString() As String
        Return $"{M00.ToString} {M90180.ToString}"
    End Function

End Class
