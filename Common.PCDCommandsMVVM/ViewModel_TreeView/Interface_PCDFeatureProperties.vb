' Declares a read-only contract for feature geometry: depth, angles, offsets, indent, spacer, row
' and hit counts, and theoretical angle, diameter, height and length. It exposes only getters, so
' each implementer decides where the values come from.
Namespace ViewModel_TreeView


    Public Interface Interface_PCDFeatureProperties
        ReadOnly Property Depth As Double
        ReadOnly Property EndAngle As Double
        ReadOnly Property EndOffset As Double
        ReadOnly Property Indent As Double

        ''' <summary>
        ''' The counts are Integer while every other member is Double.
        ''' </summary>
        ReadOnly Property NumRows As Integer
        ReadOnly Property NumHits As Integer
        ReadOnly Property NumHitsPerRow As Integer

        ReadOnly Property Spacer As Double

        ReadOnly Property StartAngle As Double
        ReadOnly Property TheoAngle As Double

        ReadOnly Property TheoDiam As Double
        ReadOnly Property TheoHeight As Double
        ReadOnly Property TheoLength As Double

    End Interface

End Namespace
