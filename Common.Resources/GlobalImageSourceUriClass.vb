Option Explicit On
Option Strict Off

''' <summary>
''' The shared icon Uris of the features, operations and dimensions shown in the lists
''' (PCDFeatureBitmapSourceUri). Each points to an image of this assembly:
''' pack://application:,,,/Common.Resources;component/Images/&lt;name&gt;.png
''' </summary>
Public NotInheritable Class GlobalImageSourceUriClass

    Private Const ConstImageFolder As String = "pack://application:,,,/Common.Resources;component/Images/"

    ' Must stay the first shared field: the Uris below need the "pack" scheme.
    Private Shared ReadOnly IsPackSchemeKnown As Boolean = RegisterPackScheme()

    Public Shared ReadOnly auto_circle_feature As Uri = ImageUri("auto_circle_feature.png")
    Public Shared ReadOnly auto_cone_feature As Uri = ImageUri("auto_cone_feature.png")
    Public Shared ReadOnly auto_cylinder_feature As Uri = ImageUri("auto_cylinder_feature.png")
    Public Shared ReadOnly auto_edge_feature As Uri = ImageUri("auto_edge_feature.png")
    Public Shared ReadOnly auto_ellipse_feature As Uri = ImageUri("auto_ellipse_feature.png")
    Public Shared ReadOnly auto_line_feature As Uri = ImageUri("auto_line_feature.png")
    Public Shared ReadOnly auto_plane_feature As Uri = ImageUri("auto_plane_feature.png")
    Public Shared ReadOnly auto_polygon_feature As Uri = ImageUri("auto_polygon_feature.png")
    Public Shared ReadOnly auto_roundslot_feature As Uri = ImageUri("auto_roundslot_feature.png")
    Public Shared ReadOnly auto_sphere_feature As Uri = ImageUri("auto_sphere_feature.png")
    Public Shared ReadOnly auto_squareslot_feature As Uri = ImageUri("auto_squareslot_feature.png")
    Public Shared ReadOnly auto_vector_feature As Uri = ImageUri("auto_vector_feature.png")
    Public Shared ReadOnly Const_Circle As Uri = ImageUri("Const_Circle.png")
    Public Shared ReadOnly Const_Line As Uri = ImageUri("Const_Line.png")
    Public Shared ReadOnly const_plane As Uri = ImageUri("const_plane.png")
    Public Shared ReadOnly const_point As Uri = ImageUri("const_point.png")
    Public Shared ReadOnly const_set As Uri = ImageUri("const_set.png")
    Public Shared ReadOnly Const_Slot As Uri = ImageUri("Const_Slot.png")
    Public Shared ReadOnly dimension_angle As Uri = ImageUri("dimension_angle.png")
    Public Shared ReadOnly dimension_distance As Uri = ImageUri("dimension_distance.png")
    Public Shared ReadOnly dimension_location As Uri = ImageUri("dimension_location.png")
    Public Shared ReadOnly dimension_profile As Uri = ImageUri("dimension_profile.png")
    Public Shared ReadOnly dimension_symmetry As Uri = ImageUri("dimension_symmetry.png")
    Public Shared ReadOnly empty As Uri = ImageUri("empty.png")
    Public Shared ReadOnly error_png As Uri = ImageUri("error.png")
    Public Shared ReadOnly Konturpunkt As Uri = ImageUri("Konturpunkt.png")
    Public Shared ReadOnly remove As Uri = ImageUri("remove.png")
    Public Shared ReadOnly userdefined_feature As Uri = ImageUri("userdefined_feature.png")
    Public Shared ReadOnly vw1 As Uri = ImageUri("vw1.png")

    Private Sub New()
    End Sub

    Private Shared Function ImageUri(ByVal fileName As String) As Uri
        Return New Uri(ConstImageFolder & fileName, UriKind.Absolute)
    End Function

    ''' <summary>
    ''' A WPF application registers the "pack" scheme itself; without one (a library or test
    ''' host) the scheme is registered here the same way, so the Uris can be built.
    ''' </summary>
    Private Shared Function RegisterPackScheme() As Boolean
        If Not UriParser.IsKnownScheme("pack") Then
            UriParser.Register(New GenericUriParser(GenericUriParserOptions.GenericAuthority), "pack", -1)
        End If
        Return True
    End Function

End Class
