' PCDLRN stand-in: the members Common.PCDCommandsMVVM (009) needs of the stand-in beyond those written for
' the other callers (its auto cone and feature view models read them).

Namespace PCDLRN

    Partial Public Class FeatCmd
        Public Property EndOffset As Double
        Public Property TheoAngle As Double
        Public Property TheoHeight As Double
    End Class

    ''' Values of a toggle field (GetToggleValue), as 009's feature view names them.
    Public Enum ENUM_TOGGLE_VALUE
        TOGGLE_2D
        TOGGLE_3D_Real
        TOGGLE_ASSOC
        TOGGLE_WP_Specific
        TOGGLE_ZPLS
        TOGGLE_XPLS
        TOGGLE_YPLS
        TOGGLE_ZMIN
        TOGGLE_XMIN
        TOGGLE_YMIN
    End Enum

    ''' The texts of a field that holds several (GetText's type index).
    Public Enum ENUM_FIELD_TEXTS
        TEXT1 = 1
        TEXT2 = 2
        TEXT3 = 3
    End Enum

End Namespace
