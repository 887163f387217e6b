''' <summary>
''' Defaults of one auto feature type as read from the IPD file. The *_Type values hold the file
''' value + 1 (0 = not in the file), the hit counts the number of the file (0 = not in the file),
''' the other values the text of the file (empty = not in the file). Write_Defaults writes the values that the file gave into a feature command.
''' </summary>
Public MustInherit Class PCDAutoFeatureDefaults
    ''' <summary>
    ''' Display_Hits, Show_Details and Void_Detect go through Toggle like the *_Type values, so for
    ''' them too 0 leaves the command's field as it is.
    ''' </summary>
    Public Property Display_Hits As Integer
    Public Property Show_Details As Integer
    Public Property Coord_Type As Integer
    Public Property Snap_Type As Integer
    Public Property Display_Type As Integer
    Public Property Measure_Order_Type As Integer
    Public Property Slot_MinMax_Type As Integer
    Public Property TheoBF_Type As Integer
    Public Property Bound_Type As Integer
    Public Property FoundHole_Type As Integer
    Public Property Circ_Type As Integer
    Public Property BF_Math_Type As Integer
    Public Property Move_Type As Integer
    Public Property ReadPos_Type As Integer
    Public Property UsePin_Type As Integer
    Public Property Auto_Onerror_Type As Integer
    Public Property Thickness_Type As Integer
    Public Property EdgeThickness_type As Integer
    Public Property Pattern_Type As Integer
    Public Property Void_Detect As Integer
    Public Property N_Hits As Integer
    Public Property N_Rows As Integer
    Public Property Init_Hits As Integer
    Public Property Perm_Hits As Integer
    ''' <summary>
    ''' Meas_Angle is written as field text as it stands, while the other strings here are converted
    ''' with Val before they are written.
    ''' </summary>
    Public Property Meas_Angle As String = ""
    Public Property F_AutoMove As String = ""
    Public Property F_Thickness As String = ""
    Public Property F_EdgeThickness As String = ""
    Public Property F_Spacer As String = ""
    Public Property F_Pitch As String = ""
    Public Property F_Depth As String = ""
    Public Property F_Indent As String = ""
    Public Property F_Corner_Radius As String = ""
    Public Property Start_Ang As String = ""
    Public Property Start_Ang2 As String = ""
    Public Property End_Ang As String = ""
    Public Property End_Ang2 As String = ""

    ''' <summary>
    ''' Toggle fields are written first, then the hit counts, then the numeric strings, then the
    ''' measure angle text. Each value that the file did not give is skipped, so the command keeps
    ''' its current setting for it. One ReDraw at the end shows all changes together.
    ''' </summary>
    Public Sub Write_Defaults(cmd As PCDLRN.Command)
        ' FeatCmd is fetched once, and the hit counts, distances and angles below are set on it.
        ' The toggles and the measure angle go through cmd itself.
        Dim FeatCmd As PCDLRN.FeatCmd = cmd.FeatureCommand
        Toggle(cmd, Display_Hits, PCDLRN.ENUM_FIELD_TYPES.Fth_AutoFeature_Display)
        Toggle(cmd, Show_Details, PCDLRN.ENUM_FIELD_TYPES.Fth_show_details)
        Toggle(cmd, Coord_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_coord_type)
        Toggle(cmd, Snap_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_snap_type)
        Toggle(cmd, ReadPos_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_Readnow)
        Toggle(cmd, FoundHole_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_UseFoundHoleData)
        Toggle(cmd, Circ_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_circ_type)
        Toggle(cmd, BF_Math_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_Best_Fit)
        Toggle(cmd, Move_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_move_type)
        Toggle(cmd, UsePin_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_Use_Pin)
        Toggle(cmd, Auto_Onerror_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_Auto_onerror)
        Toggle(cmd, Measure_Order_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_order_type)
        Toggle(cmd, Thickness_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_thickness_type)
        Toggle(cmd, EdgeThickness_type, PCDLRN.ENUM_FIELD_TYPES.Fth_EdgeThickness_type)
        Toggle(cmd, Void_Detect, PCDLRN.ENUM_FIELD_TYPES.Fth_Void_Detect)
        ' A zero or negative count leaves the command's count unchanged. For example, N_Hits = 8
        ' sets NumHits to 8, and N_Hits = 0 writes nothing.
        If N_Hits > 0 Then FeatCmd.NumHits = N_Hits
        If N_Rows > 0 Then FeatCmd.NumHitsPerRow = N_Rows
        If Init_Hits > 0 Then FeatCmd.InitHits = Init_Hits
        If Perm_Hits > 0 Then FeatCmd.PermHits = Perm_Hits
        ' Val reads only the leading number and always takes "." as the decimal sign, whatever the
        ' culture. So "2.5" gives 2.5, "2,5" gives 2, and text with no leading digits gives 0,
        ' which is still written.
        If F_AutoMove <> "" Then FeatCmd.AutoMoveDistance = Val(F_AutoMove)
        If F_Thickness <> "" Then FeatCmd.Thickness = Val(F_Thickness)
        If F_EdgeThickness <> "" Then FeatCmd.EdgeThickness = Val(F_EdgeThickness)
        If F_Spacer <> "" Then FeatCmd.Spacer = Val(F_Spacer)
        If F_Indent <> "" Then FeatCmd.Indent = Val(F_Indent)
        If F_Depth <> "" Then FeatCmd.Depth = Val(F_Depth)
        If Start_Ang <> "" Then FeatCmd.StartAngle = Val(Start_Ang)
        If End_Ang <> "" Then FeatCmd.EndAngle = Val(End_Ang)
        If Start_Ang2 <> "" Then FeatCmd.StartAngle2 = Val(Start_Ang2)
        If End_Ang2 <> "" Then FeatCmd.EndAngle2 = Val(End_Ang2)
        If Meas_Angle <> "" Then cmd.PutText(Meas_Angle, PCDLRN.ENUM_FIELD_TYPES.Fth_circ_meas_angle)
        ' The redraw runs even when no value was written.
        cmd.ReDraw()
    End Sub

    ''' <summary>
    ''' value is passed on unchanged, so with the +1 rule a stored 2 sets the toggle to 2, which is
    ''' file value 1. A value of 0 or below writes nothing.
    ''' </summary>
    Private Shared Sub Toggle(cmd As PCDLRN.Command, value As Integer, field As PCDLRN.ENUM_FIELD_TYPES)
        If value > 0 Then cmd.SetToggleString(value, field)
    End Sub
End Class

''' <summary>
''' These subclasses add no members. Each one only gives its feature type a separate defaults object
''' of the same shape.
''' </summary>
Public Class PCDAutoLine : Inherits PCDAutoFeatureDefaults : End Class
Public Class PCDAutoPlane : Inherits PCDAutoFeatureDefaults : End Class
Public Class PCDAutoCircle : Inherits PCDAutoFeatureDefaults : End Class
Public Class PCDAutoCylinder : Inherits PCDAutoFeatureDefaults : End Class
Public Class PCDAutoRoundSlot : Inherits PCDAutoFeatureDefaults : End Class
Public Class PCDAutoSphere : Inherits PCDAutoFeatureDefaults : End Class
Public Class PCDAutoSquareSlot : Inherits PCDAutoFeatureDefaults : End Class
Public Class PCDAutoEdge : Inherits PCDAutoFeatureDefaults : End Class
Public Class PCDAutoSurfacePoint : Inherits PCDAutoFeatureDefaults : End Class
Public Class PCDAutoVectorPoint : Inherits PCDAutoFeatureDefaults : End Class
Public Class PCDAutoPolygon : Inherits PCDAutoFeatureDefaults : End Class
