' Fills an automatic-feature command from the PCDLRN automation library with values held in one
' default object per feature kind, and brackets commands with a group start/end pair. Each filler
' works on the shared field cmd, which the caller must first point at a feature command of the
' matching kind. It writes toggle fields through SetToggleString and numeric settings through the
' feature sub-object, then redraws. CreateGroupCommand inserts two commands through the shared
' cmds collection and leaves cmd on the last one inserted. Exceptions in these methods go to
' GenericExeptionMessage instead of being rethrown.
Imports Common.CommonEnumerations
Imports Common.Math.Vectors


Namespace WriteFeaturesToPP
    Partial Public Class ClsWriteFeaturesToPP

        ''' <summary>
        ''' Copies the round slot defaults in two blocks, the configuration dialogue and the
        ''' autofeature tab, and calls ReDraw after each block. If any call throws, the remaining
        ''' settings are skipped, but fields already written keep their new values.
        ''' </summary>
        Public Sub Auto_RoundslotMitIPDDefaultsFüllen()
            Try
                With cmd
                    ' The feature sub-object is fetched once, before any writes, and every numeric
                    ' setting below goes through it.
                    Dim FeatCmd As PCDLRN.FeatCmd = cmd.FeatureCommand
                    ' Configuration dialogue
                    .SetToggleString(m_DefAutoRoundSlot.Display_Hits, PCDLRN.ENUM_FIELD_TYPES.Fth_AutoFeature_Display)
                    .SetToggleString(m_DefAutoRoundSlot.Show_Details, PCDLRN.ENUM_FIELD_TYPES.Fth_show_details)
                    .SetToggleString(m_DefAutoRoundSlot.Coord_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_coord_type)
                    .SetToggleString(m_DefAutoRoundSlot.ReadPos_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_Readnow)
                    .SetToggleString(m_DefAutoRoundSlot.FoundHole_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_UseFoundHoleData)
                    FeatCmd.NumHits = m_DefAutoRoundSlot.N_Hits
                    FeatCmd.InitHits = m_DefAutoRoundSlot.Init_Hits
                    FeatCmd.PermHits = m_DefAutoRoundSlot.Perm_Hits
                    .ReDraw()

                    ' New autofeature tab
                    .SetToggleString(m_DefAutoRoundSlot.Auto_Onerror_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_Auto_onerror)
                    .SetToggleString(m_DefAutoRoundSlot.Move_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_move_type)
                    FeatCmd.AutoMoveDistance = m_DefAutoRoundSlot.F_AutoMove
                    .SetToggleString(m_DefAutoRoundSlot.Thickness_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_thickness_type)
                    FeatCmd.Thickness = m_DefAutoRoundSlot.F_Thickness
                    .SetToggleString(m_DefAutoCircle.UsePin_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_Use_Pin)
                    ' UsePin is set directly after the pin toggle is written, so the pin option
                    ' always ends up False, whatever the toggle default held.
                    .FeatureCommand.UsePin = False
                    ' The measure angle is written as text with PutText rather than as a toggle or
                    ' a numeric property.
                    .PutText(m_DefAutoRoundSlot.Meas_Angle, PCDLRN.ENUM_FIELD_TYPES.Fth_circ_meas_angle)
                    FeatCmd.Spacer = m_DefAutoRoundSlot.F_Spacer
                    FeatCmd.Depth = m_DefAutoRoundSlot.F_Depth
                    .SetToggleString(m_DefAutoRoundSlot.Void_Detect, PCDLRN.ENUM_FIELD_TYPES.Fth_Void_Detect)
                    .ReDraw()
                End With
            Catch ex As Exception
                GenericExeptionMessage(ex, "Auto_RoundslotMitIPDDefaultsFüllen")
            End Try
        End Sub
        ''' <summary>
        ''' Circle variant. Besides the round slot fields it sets circle type and best fit math.
        ''' Here the hit counts come after the pin setting, and there is only one ReDraw, at the
        ''' end.
        ''' </summary>
        Public Sub Auto_CircleMitIPDDefaultsFüllen()
            Try
                With cmd
                    Dim FeatCmd As PCDLRN.FeatCmd = cmd.FeatureCommand
                    ' Configuration dialogue
                    .SetToggleString(m_DefAutoCircle.Display_Hits, PCDLRN.ENUM_FIELD_TYPES.Fth_AutoFeature_Display)
                    .SetToggleString(m_DefAutoCircle.Show_Details, PCDLRN.ENUM_FIELD_TYPES.Fth_show_details)
                    .SetToggleString(m_DefAutoCircle.Coord_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_coord_type)
                    .SetToggleString(m_DefAutoCircle.FoundHole_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_UseFoundHoleData)
                    .SetToggleString(m_DefAutoCircle.Circ_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_circ_type)
                    .SetToggleString(m_DefAutoCircle.BF_Math_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_Best_Fit)
                    .SetToggleString(m_DefAutoCircle.Move_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_move_type)
                    .SetToggleString(m_DefAutoCircle.ReadPos_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_Readnow)
                    FeatCmd.AutoMoveDistance = m_DefAutoCircle.F_AutoMove
                    .SetToggleString(m_DefAutoCircle.UsePin_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_Use_Pin)
                    ' As in the round slot filler, UsePin is forced to False after its toggle is
                    ' written.
                    .FeatureCommand.UsePin = False
                    FeatCmd.NumHits = m_DefAutoCircle.N_Hits
                    FeatCmd.InitHits = m_DefAutoCircle.Init_Hits
                    FeatCmd.PermHits = m_DefAutoCircle.Perm_Hits
                    ' New autofeature tab
                    .SetToggleString(m_DefAutoCircle.Auto_Onerror_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_Auto_onerror)
                    .SetToggleString(m_DefAutoCircle.Thickness_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_thickness_type)
                    FeatCmd.Thickness = m_DefAutoCircle.F_Thickness
                    FeatCmd.Spacer = m_DefAutoCircle.F_Spacer
                    FeatCmd.Depth = m_DefAutoCircle.F_Depth
                    .SetToggleString(m_DefAutoCircle.Void_Detect, PCDLRN.ENUM_FIELD_TYPES.Fth_Void_Detect)
                    .ReDraw()
                End With
            Catch ex As Exception
                GenericExeptionMessage(ex, "Auto_CircleMitIPDDefaultsFüllen")
            End Try
        End Sub
        ''' <summary>
        ''' Polygon variant. It sets the same fields as the circle filler, except for the pin
        ''' settings and InitHits. NumHits and PermHits are the only hit counts written.
        ''' </summary>
        Public Sub Auto_PolygonMitIPDDefaultsFüllen()
            Try
                With cmd
                    Dim FeatCmd As PCDLRN.FeatCmd = cmd.FeatureCommand
                    ' Configuration dialogue
                    .SetToggleString(m_DefAutoPolygon.Display_Hits, PCDLRN.ENUM_FIELD_TYPES.Fth_AutoFeature_Display)
                    .SetToggleString(m_DefAutoPolygon.Show_Details, PCDLRN.ENUM_FIELD_TYPES.Fth_show_details)
                    .SetToggleString(m_DefAutoPolygon.Coord_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_coord_type)
                    .SetToggleString(m_DefAutoPolygon.FoundHole_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_UseFoundHoleData)
                    .SetToggleString(m_DefAutoPolygon.Circ_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_circ_type)
                    .SetToggleString(m_DefAutoPolygon.BF_Math_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_Best_Fit)
                    .SetToggleString(m_DefAutoPolygon.Move_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_move_type)
                    .SetToggleString(m_DefAutoPolygon.ReadPos_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_Readnow)
                    FeatCmd.AutoMoveDistance = m_DefAutoPolygon.F_AutoMove
                    FeatCmd.NumHits = m_DefAutoPolygon.N_Hits
                    FeatCmd.PermHits = m_DefAutoPolygon.Perm_Hits
                    ' New autofeature tab
                    .SetToggleString(m_DefAutoPolygon.Auto_Onerror_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_Auto_onerror)
                    .SetToggleString(m_DefAutoPolygon.Thickness_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_thickness_type)
                    FeatCmd.Thickness = m_DefAutoPolygon.F_Thickness
                    FeatCmd.Spacer = m_DefAutoPolygon.F_Spacer
                    FeatCmd.Depth = m_DefAutoPolygon.F_Depth
                    .SetToggleString(m_DefAutoPolygon.Void_Detect, PCDLRN.ENUM_FIELD_TYPES.Fth_Void_Detect)
                    .ReDraw()
                End With
            Catch ex As Exception
                GenericExeptionMessage(ex, "Auto_CircleMitIPDDefaultsFüllen")
            End Try
        End Sub
        ''' <summary>
        ''' Sphere variant. It has no found-hole, read-position or on-error toggles. It adds hits
        ''' per row and two angle ranges, with a ReDraw after the hit counts and another at the end.
        ''' </summary>
        Public Sub Auto_SphereMitIPDDefaultsFüllen()
            Try
                With cmd
                    Dim FeatCmd As PCDLRN.FeatCmd = cmd.FeatureCommand
                    .SetToggleString(m_DefAutoSphere.Display_Hits, PCDLRN.ENUM_FIELD_TYPES.Fth_AutoFeature_Display)
                    .SetToggleString(m_DefAutoSphere.Show_Details, PCDLRN.ENUM_FIELD_TYPES.Fth_show_details)
                    .SetToggleString(m_DefAutoSphere.Coord_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_coord_type)
                    .SetToggleString(m_DefAutoSphere.Move_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_move_type)
                    FeatCmd.AutoMoveDistance = m_DefAutoSphere.F_AutoMove
                    FeatCmd.NumHits = m_DefAutoSphere.N_Hits
                    ' NumHitsPerRow receives the N_Rows default as stored, with no conversion.
                    FeatCmd.NumHitsPerRow = m_DefAutoSphere.N_Rows
                    FeatCmd.InitHits = m_DefAutoSphere.Init_Hits
                    FeatCmd.PermHits = m_DefAutoSphere.Perm_Hits
                    .ReDraw()
                    ' New autofeature tab
                    .SetToggleString(m_DefAutoSphere.Thickness_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_thickness_type)
                    FeatCmd.Thickness = m_DefAutoSphere.F_Thickness
                    FeatCmd.Spacer = m_DefAutoSphere.F_Spacer
                    ' Both start/end angle pairs are copied as given. Nothing here checks that a
                    ' start angle lies below its end angle.
                    FeatCmd.StartAngle = m_DefAutoSphere.Start_Ang
                    FeatCmd.EndAngle = m_DefAutoSphere.End_Ang
                    FeatCmd.StartAngle2 = m_DefAutoSphere.Start_Ang2
                    FeatCmd.EndAngle2 = m_DefAutoSphere.End_Ang2
                    .SetToggleString(m_DefAutoSphere.Void_Detect, PCDLRN.ENUM_FIELD_TYPES.Fth_Void_Detect)
                    .ReDraw()
                End With
            Catch ex As Exception
                GenericExeptionMessage(ex, "Auto_SphereMitIPDDefaultsFüllen")
            End Try
        End Sub
        ''' <summary>
        ''' Surface point variant. It is written as a single block and, unlike every other filler,
        ''' never calls ReDraw. Its snap toggle appears in no other filler.
        ''' </summary>
        Public Sub Auto_Surface_FeatureMitIPDDefaultsFüllen()
            Try
                With cmd
                    Dim FeatCmd As PCDLRN.FeatCmd = cmd.FeatureCommand
                    ' Configuration dialogue
                    .SetToggleString(m_DefAutoSurfacePoint.Show_Details, PCDLRN.ENUM_FIELD_TYPES.Fth_show_details)
                    .SetToggleString(m_DefAutoSurfacePoint.Coord_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_coord_type)
                    .SetToggleString(m_DefAutoSurfacePoint.Snap_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_snap_type)
                    FeatCmd.InitHits = m_DefAutoSurfacePoint.Init_Hits
                    FeatCmd.PermHits = m_DefAutoSurfacePoint.Perm_Hits
                    FeatCmd.AutoMoveDistance = m_DefAutoSurfacePoint.F_AutoMove
                    .SetToggleString(m_DefAutoSurfacePoint.Move_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_move_type)
                    .SetToggleString(m_DefAutoSurfacePoint.Thickness_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_thickness_type)
                    FeatCmd.Thickness = m_DefAutoSurfacePoint.F_Thickness
                    FeatCmd.Spacer = m_DefAutoSurfacePoint.F_Spacer
                    .SetToggleString(m_DefAutoSurfacePoint.Void_Detect, PCDLRN.ENUM_FIELD_TYPES.Fth_Void_Detect)
                End With
            Catch ex As Exception
                GenericExeptionMessage(ex, "Auto_Surface_FeatureMitIPDDefaultsFüllen")
            End Try
        End Sub
        ''' <summary>
        ''' Edge variant. Of the hit counts only PermHits is set. Measure order, edge thickness and
        ''' indent appear in no other filler.
        ''' </summary>
        Public Sub Auto_Edge_Feature_MitIPDDefaultsFüllen()
            Try
                With cmd
                    Dim FeatCmd As PCDLRN.FeatCmd = cmd.FeatureCommand

                    ' Configuration dialogue
                    .SetToggleString(m_DefAutoEdge.Show_Details, PCDLRN.ENUM_FIELD_TYPES.Fth_show_details)
                    .SetToggleString(m_DefAutoEdge.Coord_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_coord_type)
                    .SetToggleString(m_DefAutoEdge.Move_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_move_type)
                    FeatCmd.AutoMoveDistance = m_DefAutoEdge.F_AutoMove
                    FeatCmd.PermHits = m_DefAutoEdge.Perm_Hits
                    .SetToggleString(m_DefAutoEdge.Auto_Onerror_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_Auto_onerror)  ' New autofeature tab
                    .SetToggleString(m_DefAutoEdge.Measure_Order_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_order_type)  ' New autofeature tab
                    .SetToggleString(m_DefAutoEdge.Thickness_Type, PCDLRN.ENUM_FIELD_TYPES.Fth_thickness_type)
                    FeatCmd.Thickness = m_DefAutoEdge.F_Thickness
                    ' As with Thickness above, the type toggle is written first, then its numeric
                    ' value.
                    .SetToggleString(m_DefAutoEdge.EdgeThickness_type, PCDLRN.ENUM_FIELD_TYPES.Fth_EdgeThickness_type)  ' New autofeature tab
                    FeatCmd.EdgeThickness = m_DefAutoEdge.F_EdgeThickness
                    FeatCmd.Spacer = m_DefAutoEdge.F_Spacer
                    FeatCmd.Indent = m_DefAutoEdge.F_Indent
                    FeatCmd.Depth = m_DefAutoEdge.F_Depth
                    .SetToggleString(m_DefAutoEdge.Void_Detect, PCDLRN.ENUM_FIELD_TYPES.Fth_Void_Detect)
                    .ReDraw()
                End With
            Catch ex As Exception
                GenericExeptionMessage(ex, "Auto_SpherAuto_Edge_Feature_MitIPDDefaultsFüllen")
            End Try
        End Sub
        ''' <summary>
        ''' Inserts an empty group after CurCmd and returns True on success. Example: for a command
        ''' sequence A, B with CurCmd = A, the result is A, GROUP sGroupID, GROUP_END, B. The two
        ''' new commands are returned by reference, and both are marked. Commands meant to sit
        ''' inside the group must later be added after Start_GroupCmd.
        ''' </summary>
        Public Function CreateGroupCommand(ByVal CurCmd As PCDLRN.Command, ByVal sGroupID As String, ByRef Start_GroupCmd As PCDLRN.Command, ByRef End_GroupCmd As PCDLRN.Command) As Boolean
            CreateGroupCommand = False
            Try

                ' This overwrites the shared cmd. On success it ends on the GROUP_END command, so
                ' a filler called next must first have cmd pointed at a feature again.
                cmd = CurCmd
                cmds.InsertionPointAfter(cmd)
                cmd = cmds.Add(PCDLRN.OBTYPE.GROUP_COMMAND, True)
                cmd.ID = sGroupID
                cmd.Marked = True
                cmd.ReDraw()
                Start_GroupCmd = cmd
                ' Moving the insertion point to the new group command places the end command
                ' directly after it, rather than at the earlier position after CurCmd.
                cmds.InsertionPointAfter(cmd)
                cmd = cmds.Add(PCDLRN.OBTYPE.GROUP_END_COMMAND, True)
                cmd.Marked = True
                cmd.ReDraw()
                ' If the second Add throws, Start_GroupCmd has already been assigned while
                ' End_GroupCmd keeps its previous value, and the function returns False.
                End_GroupCmd = cmd

                ' The result becomes True only after both commands have been created and assigned.
                CreateGroupCommand = True
            Catch ex As Exception
                GenericExeptionMessage(ex, "CreateGroupCommands")
            End Try
        End Function

        ''' <summary>
        ''' Shows a warning box with an OK button and returns normally, so every caller just
        ''' continues after its Catch block.
        ''' </summary>
        Public Sub GenericExeptionMessage(ByVal locEx As Exception, ByVal sSubOrFunctionName As String)
            Try
                ' The box text is the exception message, a blank line, then the caller's label,
                ' for example "Object not set" followed by the label "CreateGroupCommands". The
                ' caption is the application's product name.
                Dim ll As System.Windows.Forms.DialogResult = Windows.Forms.MessageBox.Show(locEx.Message + vbNewLine + vbNewLine + sSubOrFunctionName, My.Application.Info.ProductName, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning)
            Catch ex As Exception
                ' If the first box fails, a second one reports that failure under the label
                ' GenericExeptionMessage. An exception raised here is not caught and leaves the
                ' method.
                Dim ll As System.Windows.Forms.DialogResult = Windows.Forms.MessageBox.Show(ex.Message + vbNewLine + vbNewLine + "GenericExeptionMessage", My.Application.Info.ProductName, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning)
            End Try
        End Sub

    End Class
End Namespace
