' Writes the PC-DMIS commands for a pre-alignment built from probe hits on a hole or edge feature.
' The single public function branches on the number of hits in LageBestHits (3, 4 or 6). Depending
' on that count it appends measured points, constructed mid points, a point projection, and
' origin, rotation, positioning and translation commands after the given command. The CAD-to-part
' matrix, feature normal, axis choices and prehit/retract flags are shared m_ members that the
' function reads, and it writes the last alignment's unique ID and the learn-mode alignment name
' back into them. Prehit and retract are read first, may be changed by helpers in the 4- and 6-hit
' paths, and are written back at the end, before the insertion point moves behind the last
' command.
Imports Common.BasisKlassen
Imports Common.Math.SOLLETIX
Imports Common.Math.SOLLETIX.Structures
Imports Common.ProcessINSFile.VWLochmessung
Imports Common.ProcessThePPCommands.ProcessThePPCommands
Imports Common.WriteToPCD.WriteFeaturesToPP
Imports Common.WriteToPCD.NS_WritePCDCommandsFromCSVFeature

Namespace WriteFeaturesToPP
  ''' <summary>
  ''' Writes one pre-alignment per call. Its only state is the FeatureMessungLochHellgruen writer,
  ''' which every 3-hit hole measurement uses.
  ''' </summary>
  Public Class ClsVorausrichtungÜberLochmessung
    ''' <summary>
    ''' Created once in the constructor and reused for every call; only the 3-hit branches use it.
    ''' </summary>
    Private ReadOnly FeatureMessungLochHellgruen As ClsFeatureMessungLochHellgruen

    Public Sub New()
      Dim strProcName As String = String.Format("{0} - {1}", "ClsVorausrichtungÜberLochmessung", "Sub New()")
      Try
        FeatureMessungLochHellgruen = New ClsFeatureMessungLochHellgruen
      Catch ex As Exception
        ' If creating the writer throws, the error is only shown here and the field stays Nothing.
        ' A later 3-hit call that reaches SchreibeMeasFeature then throws inside the function's
        ' own Try and is reported by its handler.
        System.Windows.MessageBox.Show(ex.Message, strProcName, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
      End Try
    End Sub

    ''' <summary>
    ''' cmd is ByRef and is moved onto each command written, so the caller ends up holding the last
    ''' one. The count of the LageBestHits parameter picks the branch, while the 3-hit measurements
    ''' read the hitpattern's own LagebestHits list.
    ''' </summary>
    Public Function Schreibe_Ausrichtung_VorausrichtungÜberLochmessung(ByRef cmd As PCDLRN.Command, curCSVFeature As ProcessINSFile.ProcessINSFile.ClsCSVFeature, ByRef LageBestHits As clsVWHits) As String
      ' Never assigned afterwards, so every return path, including the early 3-hit returns and the
      ' exception path, yields String.Empty.
      Dim strTmp As String = String.Empty
      Dim cmds As PCDLRN.Commands

      Try
        ' All new commands are added through this collection, and it is also used to look commands
        ' up again by unique ID.
        cmds = cmd.Parent
        Dim curWritePCDCommandsFromCSVFeature As New ClsWritePCDCommandsFromCSVFeature(curCSVFeature, curCSVFeature.AsyncBackgroundWorker)

        ' Inside this block a leading dot means the hitpattern's VWLochMessung, so .LagebestHits
        ' is a different list from the LageBestHits parameter.
        With curCSVFeature.Hitpattern.VWLochMessung
          Select Case curCSVFeature.EnumVWMP
            Case ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr,
                 ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_HIT,
                 ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_LSR_KST,
                 ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr_HA,
                 ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr_LB,
                 ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_HandMessuhr_zylinder3Punkt
            Case Else
              ' Only methods not in the list above get this heading naming the feature. It is
              ' written before the count is checked, so it stays in the program even when no
              ' geometry follows.
              Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, "$$ LAGEBESTIMMUNG FUER " & curCSVFeature.CSVFeatureName, curCSVFeature.ArmAssignment)
          End Select

          ' Captured before any helper can change them, so the restore at the end writes back the
          ' original distances.
          Dim dblTmpCurrentPrehit As Double = Schreibe_DMISLikeToPP.GetCurrentPrehit(cmd)
          Dim dblTmpCurrentRetract As Double = Schreibe_DMISLikeToPP.GetCurrentRetract(cmd)

          ' mstName controls the matrix choice and the extra point shifts in the 4-hit path. The
          ' 3-hit branch switches on MST.StrategyName instead.
          Dim mstName = curCSVFeature.GetMessStrategyName()
          Dim dmTmpCadToPartMatrix As PCDLRN.DmisMatrix
          If curCSVFeature.IsMarkedForFlipVector Then
            dmTmpCadToPartMatrix = m_CadToPartDMISMatrix
          Else
            dmTmpCadToPartMatrix = cmds.CurrentAlignment.AlignmentCommand.CadToPartMatrix
          End If
          dmTmpCadToPartMatrix = m_CadToPartDMISMatrix
          ' After this check the matrix used for every CAD-to-part transform is the shared
          ' m_CadToPartDMISMatrix. Only these six strategy names use the CadToPartMatrix of the
          ' current alignment in the command list.
          If mstName = "TELRILIN_HA" OrElse mstName = "TELRILIN_HB" OrElse mstName = "TELRILIN_HD" OrElse
             mstName = "TELRILIN_IG" OrElse mstName = "TELRILIN_IH" OrElse mstName = "TELRILIN_II" Then
            dmTmpCadToPartMatrix = cmds.CurrentAlignment.AlignmentCommand.CadToPartMatrix
          End If

          ' Only counts of exactly 3, 4 or 6 write geometry, and each branch indexes LageBestHits
          ' up to Count - 1. Any other count writes nothing here but still runs the restore and
          ' insertion-point steps at the end.
          Select Case LageBestHits.Count
            Case 3
              'Kreisgeometrie zur Lageerkennung mit 3 Punkten vermessen
              Dim strTmpCircleUID As String = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.CIRCLE)

              ' Only the strategy names listed below write a measurement. Names routed to the LD
              ' routine return right after it, and unlisted names return at once.
              Select Case curCSVFeature.MST.StrategyName
                Case "TELRILIN_CA", "TELRILIN_CB", "TELRILIN_GA"
                  Select Case curCSVFeature.EnumVWMP
                    Case ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_HIT, ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_LSR_KST
                      Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 16: Messung des Rundloches als Kreis mit 3 Punkten bei einer Eintauchtiefe von", "0,3 mm bei Stahl, 0,5 mm bei Aluminium "}, curCSVFeature, ProcessINSFile.ProcessINSFile.ENUM_SCHRITT.Schritt_16)
                  End Select

                  ' Probes the hole at LochSuchlauftiefe and stores the result under the circle ID
                  ' reserved above, which the positioning commands later refer to.
                  FeatureMessungLochHellgruen.SchreibeMeasFeature(cmd, curCSVFeature, curCSVFeature.LochSuchlauftiefe, .LagebestHits, strTmpCircleUID)
                Case "TELRILIN_HA"
                  ' TELRILIN_HA probes at the feature's measure depth instead.
                  FeatureMessungLochHellgruen.SchreibeMeasFeature(cmd, curCSVFeature, curCSVFeature.MeasureDepth, .LagebestHits, strTmpCircleUID)
                ' Builds the circle differently: it measures the hole, projects the measured
                ' points into the nominal plane, then fits a 3D circle through the projected
                ' points.
                Case "TELRILIN_GB"
                  Schreibe_DMISLikeToPP.Schreibe_FeatureMessungLochDunkelgruen_DMISLike(cmd, curCSVFeature)

                  Schreibe_DMISLikeToPP.Schreibe_ProjektionDerLochGruenPunkteInSollebene(cmd, "$$ PUNKTFROJETKION IN SOLLEBENE", curCSVFeature, .LagebestHits, Nothing)

                  ' The constructed circle draws a fresh CIRCLE ID and uses the point IDs held in
                  ' ProjectedPointsOnPlaneID.
                  Schreibe_DMISLikeToPP.Schreibe_ConstructedCircle_Festfit3D(cmd, GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.CIRCLE), curCSVFeature, .ProjectedPointsOnPlaneID)
                Case "TELRILIN_LD", "TELRILIN_LA", "TELRILIN_LF", "TELRILIN_HM"
                  ' Hands the whole alignment to the LD routine and returns immediately. The
                  ' origin commands, the prehit/retract restore and the insertion-point move below
                  ' are all skipped for these names.
                  Schreibe_Ausrichtung_VorausrichtungLagebestimmung_LD(cmd, curCSVFeature, LageBestHits)
                  Return strTmp
                Case "TELRILIN_LB", "TELRILIN_LG"
                  ' Depth is two thirds of Normteil.Zylinder.H, negated; for example, H = 6 gives
                  ' -(6 * 2 / 3) = -4.
                  FeatureMessungLochHellgruen.SchreibeMeasFeature(cmd, curCSVFeature, -(curCSVFeature.Normteil.Zylinder.H * 2 / 3), .LagebestHits, strTmpCircleUID)
                Case Else
                  ' Unlisted strategy names return without a measurement; only the heading written
                  ' earlier may remain.
                  Return strTmp
              End Select

              'Verschiebe KS in das Loch 1
              Dim strTmpKSForVW_HLUID As PCDLRN.Variable = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
              ' The new origin gets two parent references: the setting string just read from
              ' PC-DMIS, and the ID of the alignment currently active for this feature.
              Dim strTmpParentRefs As String() = New String() {strTmpKSForVW_HLUID.StringValue, GetID.GetCurrentAlignmentID(curCSVFeature)}

              ' A fresh AUSRICHTUNG ID names the new coordinate system.
              Dim strTmpSystemName = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)

              Select Case curCSVFeature.EnumVWMP
                Case ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_HIT, ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_LSR_KST
                  Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 17: Verschiebung des aktuellen KS in den Mittelpunkt des Istkreises 1 in Richtung",
                                                                                      "der beiden relevanten Ebenenachsen "}, curCSVFeature, ProcessINSFile.ProcessINSFile.ENUM_SCHRITT.Schritt_17)
              End Select

              'Neues Koordinatensystem erzeugen
              cmd = cmds.Add(PCDLRN.OBTYPE.cmdOrigin)
              Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
              cmd.Marked = True
              cmd.PutText(strTmpSystemName, PCDLRN.ENUM_FIELD_TYPES.FIELD_NAME)
              cmd.PutText(strTmpKSForVW_HLUID.StringValue, PCDLRN.ENUM_FIELD_TYPES.Field_ParentReference, 1)
              cmd.PutText(strTmpParentRefs(1), PCDLRN.ENUM_FIELD_TYPES.Field_ParentReference, 2)
              ' Preferred origin system direction is toggle 2, the same value used by every origin
              ' command in this function.
              cmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.Field_PreferredOriginSysDir)

              ' Stored in the shared m_LastAlignmentUID so that, once the following commands
              ' exist, this origin can be found again and redrawn.
              cmd.GetUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)

              'Calculate Position Command
              cmd = cmds.Add(PCDLRN.OBTYPE.cmdPositioning)
              Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
              cmd.Marked = True
              ' The axis toggle is the shared m_FeaturePCDRotateAxis value plus one, the same +1
              ' mapping the 6-hit branch uses. The position is taken from the measured circle.
              cmd.SetToggleString(m_FeaturePCDRotateAxis + 1, PCDLRN.ENUM_FIELD_TYPES.Field_Axis, 0)
              cmd.PutText(strTmpCircleUID, PCDLRN.ENUM_FIELD_TYPES.Field_Position_Name)

              'Position only Position Command
              cmd = cmds.Add(PCDLRN.OBTYPE.cmdPositioning)
              Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
              cmd.Marked = True
              ' The sign of the shared origin axis is ignored: X maps to toggle 1, Y to 2 and Z to
              ' 3, so ENUM_AXIS_TYPE_Z_Neg gives 3. Any other value leaves the axis toggle as the
              ' command created it.
              Select Case m_FeaturePCDOriginAxis
                Case PCDLRN.ENUM_AXIS_TYPE.ENUM_AXIS_TYPE_Y_Pos, PCDLRN.ENUM_AXIS_TYPE.ENUM_AXIS_TYPE_Y_Neg
                  cmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.Field_Axis)
                Case PCDLRN.ENUM_AXIS_TYPE.ENUM_AXIS_TYPE_Z_Pos, PCDLRN.ENUM_AXIS_TYPE.ENUM_AXIS_TYPE_Z_Neg
                  cmd.SetToggleString(3, PCDLRN.ENUM_FIELD_TYPES.Field_Axis)
                Case PCDLRN.ENUM_AXIS_TYPE.ENUM_AXIS_TYPE_X_Pos, PCDLRN.ENUM_AXIS_TYPE.ENUM_AXIS_TYPE_X_Neg
                  cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.Field_Axis)
              End Select
              cmd.ReDraw()
              cmd.PutText(strTmpCircleUID, PCDLRN.ENUM_FIELD_TYPES.Field_Position_Name)

              'Alle Befehle die auf die SYstem ID verweisen aktualisieren
              cmd = cmds.Add(PCDLRN.OBTYPE.cmdParTrans)
              Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
              cmd.Marked = True
              Dim TmpSystemUID As New oCmdUid
              ' The translation command's ID is kept because cmd is moved to the origin for the
              ' redraw and must come back here afterwards.
              cmd.GetUniqueID(TmpSystemUID.Hi, TmpSystemUID.Lo)

              'ReDraw the last Alignment Command
              cmd = cmds.FindByUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)
              ' The origin is redrawn only after the positioning and translation commands that
              ' follow it have been written.
              cmd.ReDraw()

              ' cmd ends on the translation command, so the restore steps and the insertion point
              ' that follow come after it rather than after the origin.
              cmd = cmds.FindByUniqueID(TmpSystemUID.Hi, TmpSystemUID.Lo)
            'Lageerkennung mit 4 Punkten vermessen
            Case 4
              ' The shared flags record whether each helper changed prehit or retract. The restore
              ' after the count switch reads them, not a local value.
              m_IsPrehitWasSetToASmalerValue = Schreibe_DMISLikeToPP.Schreibe_PrehitToItsMaximumPossibleValueIfNeeded(cmd, curCSVFeature)
              m_IsRetractWasSetToASmalerValue = Schreibe_DMISLikeToPP.Schreibe_RetractToItsMaximumPossibleValueIfNeeded(cmd, curCSVFeature)

              'Step 6
              Select Case curCSVFeature.EnumVWMP
                Case ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_HIT,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_LSR_KST,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr_HA,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr_LB,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_HandMessuhr_zylinder3Punkt
                  Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 6: Messung Punkt 2 bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"}, curCSVFeature, ProcessINSFile.ProcessINSFile.ENUM_SCHRITT.Schritt_6)
              End Select

              'Message Point 2
              Dim clsVWHitTmpPoint2 = New clsVWHit With {
                  .VP = Schreibe_DMISLikeToPP.Transform_VectorPointForward_CADToPart(dmTmpCadToPartMatrix, LageBestHits(0).VP)
              }
              ' For these methods the matrix-transformed point is replaced by the raw CAD hit
              ' taken in the current local system. VW_Messuhr_LB and any other method keep the
              ' transformed point.
              Select Case curCSVFeature.EnumVWMP
                Case ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_HIT,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_LSR_KST,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr_HA,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_HandMessuhr_zylinder3Punkt
                  clsVWHitTmpPoint2.VP = LageBestHits(0).VP.ToLocalCoordinates(cmd)
              End Select
              ' Each probed point gets its own POINT ID because the mid-point constructions refer
              ' to points by ID.
              clsVWHitTmpPoint2.ID = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
              ' Hit order in this branch: point 2 is hit 0, point 3 is hit 2, point 4 is hit 1 and
              ' point 5 is hit 3. The pairs (0,2) and (1,3) are averaged into the two symmetry
              ' points.
              ClsSharedSchreibeFeature.ContactVectorPoint(cmd, clsVWHitTmpPoint2.VP, curCSVFeature.ArmAssignment, clsVWHitTmpPoint2.ID)
              ' This shift depends only on the strategy name, not on the measuring method. For
              ' TELRILIN_CD, TELRILIN_HA and TELRILIN_HB combined with a method listed at 195, point 2 therefore
              ' gets two translation offsets.
              If mstName = "TELRILIN_CD" OrElse mstName = "TELRILIN_HA" OrElse mstName = "TELRILIN_HB" Then
                Schreibe_AusrichtungTransOffset_VW_HIT(cmd, curCSVFeature, clsVWHitTmpPoint2, TRANS_OFFSET_MODE.POINT_MODE)
              End If

              'Step 7
              Select Case curCSVFeature.EnumVWMP
                Case ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_HIT,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_LSR_KST,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr_HA,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr_LB,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_HandMessuhr_zylinder3Punkt
                  Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 7: Verschiebung des aktuellen KS in den Istpunkt 2 in Richtung der relevanten Ebenenachse "}, curCSVFeature, ProcessINSFile.ProcessINSFile.ENUM_SCHRITT.Schritt_7)
              End Select
              'verschiebe KS in P2
              Select Case curCSVFeature.EnumVWMP
                ' This list adds the two Fensterkante methods to the usual ones. Methods outside
                ' it keep the current system when point 3 is probed.
                Case ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_HIT,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_LSR_KST,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr_HA,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr_LB,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_HandMessuhr_zylinder3Punkt,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Fensterkante_loch_oval_VL,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Fensterkante_Nut_VL
                  Schreibe_AusrichtungTransOffset_VW_HIT(cmd, curCSVFeature, clsVWHitTmpPoint2, TRANS_OFFSET_MODE.POINT_MODE)
              End Select

              'Step 8
              Select Case curCSVFeature.EnumVWMP
                ' The hand method gets a differently worded step-8 heading for point 3. Methods
                ' not listed get no heading, but point 3 is still probed.
                Case ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_HIT,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_LSR_KST,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr_HA,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr_LB
                  Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 8: Messung Punkt 3 bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"}, curCSVFeature, ProcessINSFile.ProcessINSFile.ENUM_SCHRITT.Schritt_8)
                Case ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_HandMessuhr_zylinder3Punkt
                  Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 8: Messung Punkt 3 in der Mitte der zweiten langen Seite,",
                                                                                      "bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"}, curCSVFeature, ProcessINSFile.ProcessINSFile.ENUM_SCHRITT.Schritt_8)
              End Select

              'messe Punkt 3
              Dim clsVWHitTmpPoint3 = New clsVWHit With {
                  .VP = Schreibe_DMISLikeToPP.Transform_VectorPointForward_CADToPart(dmTmpCadToPartMatrix, LageBestHits(2).VP)
              }
              ' Same rule as for point 2: these methods take the raw hit in local coordinates, and
              ' the rest keep the matrix result.
              Select Case curCSVFeature.EnumVWMP
                Case ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_HIT,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_LSR_KST,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr_HA,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_HandMessuhr_zylinder3Punkt
                  clsVWHitTmpPoint3.VP = LageBestHits(2).VP.ToLocalCoordinates(cmd)
              End Select
              clsVWHitTmpPoint3.ID = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
              ClsSharedSchreibeFeature.ContactVectorPoint(cmd, clsVWHitTmpPoint3.VP, curCSVFeature.ArmAssignment, clsVWHitTmpPoint3.ID)

              ' Nominal midpoint of points 2 and 3; for example, (10, 0, 0) and (20, 4, 0) give
              ' (15, 2, 0). It is used for the constructed point and for the hit the system is
              ' shifted into.
              Dim P23Mid As Point = 0.5 * (clsVWHitTmpPoint2.VP.Point + clsVWHitTmpPoint3.VP.Point)
              Dim strTmsVWHitMid1UID As String = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
              'Construct Point with use of the relevant VL Feature Points 2-3
              Select Case curCSVFeature.EnumVWMP
                Case ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_HIT,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_LSR_KST,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr_HA,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr_LB,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_HandMessuhr_zylinder3Punkt
                  Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 9: Erzeugung Symmetriepunkt 1 aus den Istpunkten 2 und 3"}, curCSVFeature, ProcessINSFile.ProcessINSFile.ENUM_SCHRITT.Schritt_9)
              End Select

              ' The feature normal is converted into the local system once, after the shift into
              ' point 2. The same KippVek is reused unchanged for the second symmetry point.
              Dim KippVek = m_FeatureNormalVector.ToLocalCoordinates(cmd)
              ' Constructs symmetry point 1 from the IDs of points 2 and 3, named
              ' strTmsVWHitMid1UID, with P23Mid and KippVek as its nominal location and vector.
              ClsSharedSchreibeFeature.CONST_MID_POINT(cmd, P23Mid, KippVek, clsVWHitTmpPoint2.ID, clsVWHitTmpPoint3.ID, strTmsVWHitMid1UID, curCSVFeature.ArmAssignment)

              'Verschiebe KS in den Mittelpunkt
              Select Case curCSVFeature.EnumVWMP
                ' Whatever the method, the code after this heading builds a hit from P23Mid with
                ' point 3's vector and shifts the system into it. Only the heading depends on the
                ' method.
                Case ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_HIT,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_LSR_KST,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr_HA,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr_LB,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_HandMessuhr_zylinder3Punkt
                  Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 10: Verschiebung des aktuellen KS in den Symmetriepunkt 1 in Richtung der relevanten Ebenenachse"}, curCSVFeature, ProcessINSFile.ProcessINSFile.ENUM_SCHRITT.Schritt_10)
              End Select
              'Construct Point with use of the relevant VL Feature Points 2-3
              Dim clsVWHitMid1 As New clsVWHit(P23Mid, clsVWHitTmpPoint3.VP.Vector, strTmsVWHitMid1UID)

              'verschiebe KS in den Symmetriepunkt 1
              Schreibe_AusrichtungTransOffset_VW_HIT(cmd, curCSVFeature, clsVWHitMid1, TRANS_OFFSET_MODE.POINT_MODE)

              'Schritt 11
              Select Case curCSVFeature.EnumVWMP
                Case ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_HIT,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_LSR_KST,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr_HA,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr_LB
                  Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 11: Messung Punkt 4 bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"}, curCSVFeature, ProcessINSFile.ProcessINSFile.ENUM_SCHRITT.Schritt_11)
                Case ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_HandMessuhr_zylinder3Punkt
                  ' For the hand method the step-18 heading is written only when
                  ' IsLangesRechteckloch is False. Point 4 is probed in either case.
                  If curCSVFeature.IsLangesRechteckloch = False Then
                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 18: Messung Punkt 6 bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"}, curCSVFeature, ProcessINSFile.ProcessINSFile.ENUM_SCHRITT.Schritt_18)
                  End If
              End Select
              ' Point 4 comes from hit 1, so it pairs with point 5 from hit 3.
              Dim clsVWHitTmpPoint4 = New clsVWHit With {
                  .VP = Schreibe_DMISLikeToPP.Transform_VectorPointForward_CADToPart(dmTmpCadToPartMatrix, LageBestHits(1).VP)
              }
              Select Case curCSVFeature.EnumVWMP
                Case ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_HIT,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_LSR_KST,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr_HA,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_HandMessuhr_zylinder3Punkt
                  clsVWHitTmpPoint4.VP = LageBestHits(1).VP.ToLocalCoordinates(cmd)
              End Select
              clsVWHitTmpPoint4.ID = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
              ClsSharedSchreibeFeature.ContactVectorPoint(cmd, clsVWHitTmpPoint4.VP, curCSVFeature.ArmAssignment, clsVWHitTmpPoint4.ID)
              ' The same strategy-only extra shift as for point 2. For CD, HA and HB with a method
              ' in the list below, the system is shifted into point 4 twice.
              If mstName = "TELRILIN_CD" OrElse mstName = "TELRILIN_HA" OrElse mstName = "TELRILIN_HB" Then
                Schreibe_AusrichtungTransOffset_VW_HIT(cmd, curCSVFeature, clsVWHitTmpPoint4, TRANS_OFFSET_MODE.POINT_MODE)
              End If

              'Verschiebe KS in P4
              Select Case curCSVFeature.EnumVWMP
                ' The hand method gets step numbers 19 to 22 from here on, while the other listed
                ' methods keep 12 to 15.
                Case ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_HIT,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_LSR_KST,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr_HA,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr_LB
                  Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 12: Verschiebung des aktuellen KS in den Istpunkt 4 in Richtung der relevanten Ebenenachse"}, curCSVFeature, ProcessINSFile.ProcessINSFile.ENUM_SCHRITT.Schritt_12)
                Case ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_HandMessuhr_zylinder3Punkt
                  Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 19: Verschiebung des aktuellen KS in den Istpunkt 6 in Richtung der relevanten Ebenenachse"}, curCSVFeature, ProcessINSFile.ProcessINSFile.ENUM_SCHRITT.Schritt_19)
              End Select

              ' Same extended method list as the shift into point 2, so the Fensterkante methods
              ' are shifted here without getting a heading.
              Select Case curCSVFeature.EnumVWMP
                Case ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_HIT,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_LSR_KST,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr_HA,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr_LB,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_HandMessuhr_zylinder3Punkt,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Fensterkante_loch_oval_VL,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Fensterkante_Nut_VL
                  Schreibe_AusrichtungTransOffset_VW_HIT(cmd, curCSVFeature, clsVWHitTmpPoint4, TRANS_OFFSET_MODE.POINT_MODE)
              End Select

              'step 13
              Select Case curCSVFeature.EnumVWMP
                Case ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_HIT,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_LSR_KST,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr_HA,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr_LB
                  Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 13: Messung Punkt 5 bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"}, curCSVFeature, ProcessINSFile.ProcessINSFile.ENUM_SCHRITT.Schritt_13)
                Case ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_HandMessuhr_zylinder3Punkt
                  Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 20: Messung Punkt 7 bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"}, curCSVFeature, ProcessINSFile.ProcessINSFile.ENUM_SCHRITT.Schritt_20)
              End Select

              'messe Punkt 5
              Dim clsVWHitTmpPoint5 = New clsVWHit With {
                  .VP = Schreibe_DMISLikeToPP.Transform_VectorPointForward_CADToPart(dmTmpCadToPartMatrix, LageBestHits(3).VP)
              }
              ' Same local-coordinate rule as for the earlier points.
              Select Case curCSVFeature.EnumVWMP
                Case ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_HIT,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_LSR_KST,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr_HA,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_HandMessuhr_zylinder3Punkt
                  clsVWHitTmpPoint5.VP = LageBestHits(3).VP.ToLocalCoordinates(cmd)
              End Select
              clsVWHitTmpPoint5.ID = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
              ClsSharedSchreibeFeature.ContactVectorPoint(cmd, clsVWHitTmpPoint5.VP, curCSVFeature.ArmAssignment, clsVWHitTmpPoint5.ID)

              ' P23Mid is reused for the midpoint of points 4 and 5. Rebinding the variable does
              ' not change clsVWHitMid1, which was built from the earlier value.
              P23Mid = 0.5 * (clsVWHitTmpPoint4.VP.Point + clsVWHitTmpPoint5.VP.Point)
              ' This ID names symmetry point 2, which the final shift targets.
              Dim strTmsVWHitMid2UID As String = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
              Select Case curCSVFeature.EnumVWMP
                Case ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_HIT,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_LSR_KST,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr_HA,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr_LB
                  Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 14: Erzeugung Symmetriepunkt 2 aus den Istpunkten 4 und 5"}, curCSVFeature, ProcessINSFile.ProcessINSFile.ENUM_SCHRITT.Schritt_14)
                Case ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_HandMessuhr_zylinder3Punkt
                  Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 21: Erzeugung Symmetriepunkt 3 aus den Istpunkten 6 und 7"}, curCSVFeature, ProcessINSFile.ProcessINSFile.ENUM_SCHRITT.Schritt_21)
              End Select

              'Construct Point with use of the relevant VL Feature Points 4-5
              ClsSharedSchreibeFeature.CONST_MID_POINT(cmd, P23Mid, KippVek, clsVWHitTmpPoint4.ID, clsVWHitTmpPoint5.ID, strTmsVWHitMid2UID, curCSVFeature.ArmAssignment)

              'Verschiebe KS in den Mittelpunkt
              Select Case curCSVFeature.EnumVWMP
                Case ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_HIT,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_LSR_KST,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr_HA,
                     ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_Messuhr_LB
                  Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 15: Verschiebung des aktuellen KS in den Symmetriepunkt 2 in Richtung der relevanten Ebenenachse"}, curCSVFeature, ProcessINSFile.ProcessINSFile.ENUM_SCHRITT.Schritt_15)
                Case ProcessINSFile.ProcessINSFile.ENUM_VWMP.VW_HandMessuhr_zylinder3Punkt
                  Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 22: Verschiebung des aktuellen KS in den Symmetriepunkt 3 in Richtung der relevanten Ebenenachse"}, curCSVFeature, ProcessINSFile.ProcessINSFile.ENUM_SCHRITT.Schritt_22)
              End Select
              ' Symmetry point 2 takes point 5's vector, just as symmetry point 1 took point 3's.
              Dim clsVWHitTmpMid2 As New clsVWHit(P23Mid, clsVWHitTmpPoint5.VP.Vector, strTmsVWHitMid2UID)

              ' This final shift runs for every method, so the 4-hit branch always ends with the
              ' system moved into symmetry point 2.
              Schreibe_AusrichtungTransOffset_VW_HIT(cmd, curCSVFeature, clsVWHitTmpMid2, TRANS_OFFSET_MODE.POINT_MODE)

            ' The six hits form three pairs: hits 0 and 1 give mid M3, hits 2 and 3 give M6, and
            ' hits 4 and 5 give M9. M3 and M6 fix the rotation and the first origin, and M9 fixes
            ' the second origin.
            Case 6
              'Bei allen anderen Merkmalstypengilt:
              '--------------------------------------
              'Mit 1.hit als "Vor" Ebene 6Punkte messen.

              'Step 6
              m_IsPrehitWasSetToASmalerValue = Schreibe_DMISLikeToPP.Schreibe_PrehitToItsMaximumPossibleValueIfNeeded(cmd, curCSVFeature)
              ' Unlike the 4-hit path, this branch writes no step headings and never replaces a
              ' point with local coordinates; every point uses the matrix transform.
              m_IsRetractWasSetToASmalerValue = Schreibe_DMISLikeToPP.Schreibe_RetractToItsMaximumPossibleValueIfNeeded(cmd, curCSVFeature)

              'Messe Punkt 1 auf der Messuhrebene
              'Message Point 1
              Dim clsVWHitTmpPoint1 As clsVWHit = CType(LageBestHits(0).Clone(), clsVWHit)
              ' VP and ID are overwritten on the clone with the part-space position and a new
              ' point ID.
              clsVWHitTmpPoint1.VP = Schreibe_DMISLikeToPP.Transform_VectorPointForward_CADToPart(dmTmpCadToPartMatrix, LageBestHits(0).VP)
              clsVWHitTmpPoint1.ID = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
              ClsSharedSchreibeFeature.ContactVectorPoint(cmd, clsVWHitTmpPoint1.VP, curCSVFeature.ArmAssignment, clsVWHitTmpPoint1.ID)

              'Message Point 2
              Dim clsVWHitTmpPoint2 As clsVWHit = CType(LageBestHits(1).Clone(), clsVWHit)
              clsVWHitTmpPoint2.VP = Schreibe_DMISLikeToPP.Transform_VectorPointForward_CADToPart(dmTmpCadToPartMatrix, LageBestHits(1).VP)
              clsVWHitTmpPoint2.ID = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
              ClsSharedSchreibeFeature.ContactVectorPoint(cmd, clsVWHitTmpPoint2.VP, curCSVFeature.ArmAssignment, clsVWHitTmpPoint2.ID)

              'Mittelpunkt 3 aus Punkt 1 und 2
              Dim P12MidVec_M3 = 0.5 * (clsVWHitTmpPoint1.VP.Point + clsVWHitTmpPoint2.VP.Point)

              'Construct Point with use of the relevant VL Feature Points 1-2 in measure plane
              Dim strTmsVWHitMid3UID As String = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
              ' Mid points here use m_FeatureNormalVector as stored, without the local-coordinate
              ' conversion used in the 4-hit path.
              ClsSharedSchreibeFeature.CONST_MID_POINT(cmd, P12MidVec_M3, m_FeatureNormalVector, clsVWHitTmpPoint1.ID, clsVWHitTmpPoint2.ID, strTmsVWHitMid3UID, curCSVFeature.ArmAssignment)

              'Step 7
              'Messe Punkt 4 auf der Messuhrebene
              Dim clsVWHitTmpPoint4 As clsVWHit = CType(LageBestHits(2).Clone(), clsVWHit)
              clsVWHitTmpPoint4.VP = Schreibe_DMISLikeToPP.Transform_VectorPointForward_CADToPart(dmTmpCadToPartMatrix, LageBestHits(2).VP)
              clsVWHitTmpPoint4.ID = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
              ClsSharedSchreibeFeature.ContactVectorPoint(cmd, clsVWHitTmpPoint4.VP, curCSVFeature.ArmAssignment, clsVWHitTmpPoint4.ID)

              'Message Point 5
              Dim clsVWHitTmpPoint5 As clsVWHit = CType(LageBestHits(3).Clone(), clsVWHit)
              clsVWHitTmpPoint5.VP = Schreibe_DMISLikeToPP.Transform_VectorPointForward_CADToPart(dmTmpCadToPartMatrix, LageBestHits(3).VP)
              clsVWHitTmpPoint5.ID = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
              ClsSharedSchreibeFeature.ContactVectorPoint(cmd, clsVWHitTmpPoint5.VP, curCSVFeature.ArmAssignment, clsVWHitTmpPoint5.ID)

              'Mittelpunkt 6 aus Punkt 4 und 5
              Dim P45MidVec_M6 = 0.5 * (clsVWHitTmpPoint4.VP.Point + clsVWHitTmpPoint5.VP.Point)

              'Construct Point with use of the relevant VL Feature Points 4-5 in measure plane
              Dim strTmsVWHitMid6UID As String = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
              ClsSharedSchreibeFeature.CONST_MID_POINT(cmd, P45MidVec_M6, m_FeatureNormalVector, clsVWHitTmpPoint4.ID, clsVWHitTmpPoint5.ID, strTmsVWHitMid6UID, curCSVFeature.ArmAssignment)

              ' A PLANE-type ID names the projection command below. The rotate command later uses
              ' that name as its position reference.
              Dim strTmsPLANE_VL_Points12UID As String = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.PLANE)

              'Erstelle Befehl Auswerte Ebene
              cmd = cmds.Add(PCDLRN.OBTYPE.cmdProjectPoint)
              ' The projection places M6 as the point and M3 as the plane origin, with the feature
              ' normal as both the point vector and the plane vector. Its references list mid 6
              ' first and mid 3 second.
              Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
              cmd.Marked = True
              cmd.PutText(strTmsPLANE_VL_Points12UID, PCDLRN.ENUM_FIELD_TYPES.FIELD_NAME)
              cmd.PutText(P45MidVec_M6.X.ToString, PCDLRN.ENUM_FIELD_TYPES.Field_ProjectPoint_Xp)
              cmd.PutText(P45MidVec_M6.Y.ToString, PCDLRN.ENUM_FIELD_TYPES.Field_ProjectPoint_Yp)
              cmd.PutText(P45MidVec_M6.Z.ToString, PCDLRN.ENUM_FIELD_TYPES.Field_ProjectPoint_Zp)
              cmd.PutText(P12MidVec_M3.X.ToString, PCDLRN.ENUM_FIELD_TYPES.Field_ProjectPoint_PLXp)
              cmd.PutText(P12MidVec_M3.Y.ToString, PCDLRN.ENUM_FIELD_TYPES.Field_ProjectPoint_PLYp)
              cmd.PutText(P12MidVec_M3.Z.ToString, PCDLRN.ENUM_FIELD_TYPES.Field_ProjectPoint_PLZp)
              ' Vector components are written with ten decimals, for example 0.7071067812, while
              ' point coordinates use the default ToString.
              cmd.PutText(m_FeatureNormalVector.I.ToString("F10"), PCDLRN.ENUM_FIELD_TYPES.Field_ProjectPoint_Vx)
              cmd.PutText(m_FeatureNormalVector.J.ToString("F10"), PCDLRN.ENUM_FIELD_TYPES.Field_ProjectPoint_Vy)
              cmd.PutText(m_FeatureNormalVector.K.ToString("F10"), PCDLRN.ENUM_FIELD_TYPES.Field_ProjectPoint_Vz)
              cmd.PutText(m_FeatureNormalVector.I.ToString("F10"), PCDLRN.ENUM_FIELD_TYPES.Field_ProjectPoint_PLVx)
              cmd.PutText(m_FeatureNormalVector.J.ToString("F10"), PCDLRN.ENUM_FIELD_TYPES.Field_ProjectPoint_PLVy)
              cmd.PutText(m_FeatureNormalVector.K.ToString("F10"), PCDLRN.ENUM_FIELD_TYPES.Field_ProjectPoint_PLVz)
              cmd.PutText(strTmsVWHitMid6UID, PCDLRN.ENUM_FIELD_TYPES.Field_Reference_Name, 1)
              cmd.PutText(strTmsVWHitMid3UID, PCDLRN.ENUM_FIELD_TYPES.Field_Reference_Name, 2)
              cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.Field_DefinedBy)
              cmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.Field_Output)
              cmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.Field_Location)
              cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.Field_Create_Object)
              cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.Field_Create_New_Name)
              cmd.PutText("3", PCDLRN.ENUM_FIELD_TYPES.Field_Sect_Plane_checks)
              cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.Field_Sect_Plane_checked)
              cmd.PutText("0", PCDLRN.ENUM_FIELD_TYPES.Field_Analysis_Evaluation_Type)
              ' The command is redrawn once all of its fields are set.
              cmd.ReDraw()

              Dim tmpPoint As New Point
              ' Po5aro is the rotate axis derived from the unit direction pointing from M6 to M3.
              Dim Po5aro As PCDLRN.ENUM_AXIS_TYPE
              ' Po5abb is the origin axis, taken from point 1's vector for the first alignment and
              ' recomputed from point 7's vector for the second.
              Dim Po5abb As PCDLRN.ENUM_AXIS_TYPE


              '--------------------------------------------------------------------------
              'Calculate Position Command frist Alignment

              'Get the Main Axis (Achse zum Drehen)

              Po5aro = Vektor3.GetPCDRotateAxisForVW((P12MidVec_M3 - P45MidVec_M6).ToVector.Normalize(), Nothing)

              'Get Horizontal Axis (Achse zum Verschieben)
              Po5abb = Vektor3.GetPCDOriginAxisForVW((clsVWHitTmpPoint1.VP).Vector)

              'Neues Koordinatensystem erzeugen
              Dim strTmpKSForVW_HLUID = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
              ' Both origin commands in this branch use the setting string read here once. Only
              ' the current-alignment reference is rebuilt before the second origin.
              Dim strTmpParentRefs As String() = New String() {strTmpKSForVW_HLUID.StringValue, GetID.GetCurrentAlignmentID(curCSVFeature)}
              ' The shared learn-mode alignment name is overwritten again by the second origin, so
              ' after this branch it holds the second name.
              m_AlignmentID_LearnMode = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)
              cmd = cmds.Add(PCDLRN.OBTYPE.cmdOrigin)
              Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
              cmd.Marked = True
              ' The unique ID is stored in m_LastAlignmentUID so this origin can be found and
              ' redrawn after its translation command.
              cmd.GetUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)
              cmd.PutText(m_AlignmentID_LearnMode, PCDLRN.ENUM_FIELD_TYPES.FIELD_NAME)
              cmd.PutText(strTmpParentRefs(0), PCDLRN.ENUM_FIELD_TYPES.Field_ParentReference, 1)
              cmd.PutText(strTmpParentRefs(1), PCDLRN.ENUM_FIELD_TYPES.Field_ParentReference, 2)
              cmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.Field_PreferredOriginSysDir)

              'Drehung des KS
              cmd = cmds.Add(PCDLRN.OBTYPE.cmdRotate)
              ' The rotate command takes Po5aro + 1 in axis slot 1 and the shared
              ' m_FeaturePCDLevelAxis + 1 in slot 2, and is positioned on the projection named
              ' below.
              Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
              cmd.Marked = True

              'Set rotation axis value
              cmd.SetToggleString(CInt(Po5aro) + 1, PCDLRN.ENUM_FIELD_TYPES.Field_Axis, 1)

              'offset axis
              cmd.SetToggleString(CInt(m_FeaturePCDLevelAxis) + 1, PCDLRN.ENUM_FIELD_TYPES.Field_Axis, 2)
              cmd.PutText(strTmsPLANE_VL_Points12UID, PCDLRN.ENUM_FIELD_TYPES.Field_Position_Name)

              cmd = cmds.Add(PCDLRN.OBTYPE.cmdPositioning)
              Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
              cmd.Marked = True
              ' The first origin is set on mid 3 along the axis derived from point 1's vector.
              cmd.SetToggleString(CInt(Po5abb) + 1, PCDLRN.ENUM_FIELD_TYPES.Field_Axis, 0)
              cmd.PutText(strTmsVWHitMid3UID, PCDLRN.ENUM_FIELD_TYPES.Field_Position_Name)

              'Calculate Position Command
              cmd = cmds.Add(PCDLRN.OBTYPE.cmdParTrans)
              Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
              cmd.Marked = True
              Dim TmpSystemUID1 As New oCmdUid
              ' Kept so cmd can return to this translation command after the origin redraw.
              cmd.GetUniqueID(TmpSystemUID1.Hi, TmpSystemUID1.Lo)

              'ReDraw the last Alignment Command
              cmd = cmds.FindByUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)
              ' The redraw happens only after the rotation, positioning and translation commands
              ' follow the origin.
              cmd.ReDraw()

              ' Points 7 and 8 are written after this translation command, so they come after the
              ' first alignment in the program.
              cmd = cmds.FindByUniqueID(TmpSystemUID1.Hi, TmpSystemUID1.Lo)

              'Message Point 7
              Dim clsVWHitTmpPoint7 As clsVWHit = CType(LageBestHits(4).Clone(), clsVWHit)
              ' Hits 4 and 5 become points 7 and 8 and are averaged into M9.
              clsVWHitTmpPoint7.VP = Schreibe_DMISLikeToPP.Transform_VectorPointForward_CADToPart(dmTmpCadToPartMatrix, LageBestHits(4).VP)
              clsVWHitTmpPoint7.ID = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
              ClsSharedSchreibeFeature.ContactVectorPoint(cmd, clsVWHitTmpPoint7.VP, curCSVFeature.ArmAssignment, clsVWHitTmpPoint7.ID)

              'Message Point 8
              Dim clsVWHitTmpPoint8 As clsVWHit = CType(LageBestHits(5).Clone(), clsVWHit)
              clsVWHitTmpPoint8.VP = Schreibe_DMISLikeToPP.Transform_VectorPointForward_CADToPart(dmTmpCadToPartMatrix, LageBestHits(5).VP)
              clsVWHitTmpPoint8.ID = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
              ClsSharedSchreibeFeature.ContactVectorPoint(cmd, clsVWHitTmpPoint8.VP, curCSVFeature.ArmAssignment, clsVWHitTmpPoint8.ID)

              'Mittelpunkt 9 aus Punkt 7 und 8
              Dim P78MidVec_M9 = 0.5 * (clsVWHitTmpPoint7.VP.Point + clsVWHitTmpPoint8.VP.Point)

              'Construct Point with use of the relevant VL Feature Points 7-8 in measure plane
              Dim strTmsVWHitMid9UID As String = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
              ' Mid 9 is built like mids 3 and 6, with the feature normal as its vector.
              ClsSharedSchreibeFeature.CONST_MID_POINT(cmd, P78MidVec_M9, m_FeatureNormalVector, clsVWHitTmpPoint7.ID, clsVWHitTmpPoint8.ID, strTmsVWHitMid9UID, curCSVFeature.ArmAssignment)

              'Neues Koordinatensystem erzeugen
              strTmpParentRefs = New String() {strTmpKSForVW_HLUID.StringValue, GetID.GetCurrentAlignmentID(curCSVFeature)}
              ' The new name replaces the first alignment's name in the shared field.
              m_AlignmentID_LearnMode = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)

              ' The origin axis of the second alignment comes from point 7's vector, so it may
              ' differ from the first.
              Po5abb = Vektor3.GetPCDOriginAxisForVW(clsVWHitTmpPoint7.VP.Vector)

              cmd = cmds.Add(PCDLRN.OBTYPE.cmdOrigin)
              Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
              cmd.Marked = True
              cmd.PutText(m_AlignmentID_LearnMode, PCDLRN.ENUM_FIELD_TYPES.FIELD_NAME)
              cmd.PutText(strTmpParentRefs(0), PCDLRN.ENUM_FIELD_TYPES.Field_ParentReference, 1)
              cmd.PutText(strTmpParentRefs(1), PCDLRN.ENUM_FIELD_TYPES.Field_ParentReference, 2)
              cmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.Field_PreferredOriginSysDir)
              ' m_LastAlignmentUID now points to the second origin, which the redraw below
              ' targets.
              cmd.GetUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)

              'Calculate Position Command
              '------------------------
              'Set selected origin axis (SUV Achse) to Zero
              cmd = cmds.Add(PCDLRN.OBTYPE.cmdPositioning)
              Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
              cmd.Marked = True
              ' Sets the chosen origin axis to zero at mid 9.
              cmd.SetToggleString(CInt(Po5abb) + 1, PCDLRN.ENUM_FIELD_TYPES.Field_Axis, 0)
              cmd.PutText(strTmsVWHitMid9UID, PCDLRN.ENUM_FIELD_TYPES.Field_Position_Name)

              'Calculate Position Command
              cmd = cmds.Add(PCDLRN.OBTYPE.cmdParTrans)
              Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
              cmd.Marked = True
              Dim TmpSystemUID2 As New oCmdUid
              ' Kept so cmd can return here after the second origin is redrawn.
              cmd.GetUniqueID(TmpSystemUID2.Hi, TmpSystemUID2.Lo)

              'ReDraw the last Alignment Command
              cmd = cmds.FindByUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)
              ' The second origin is redrawn after its positioning and translation commands exist.
              cmd.ReDraw()

              ' cmd ends on the second translation command, so the restore steps and the insertion
              ' point follow it.
              cmd = cmds.FindByUniqueID(TmpSystemUID2.Hi, TmpSystemUID2.Lo)
          End Select

          ' Writes back the prehit captured at the start only when the flag shows it was changed.
          ' Resetting the flag stops a later call from restoring it again.
          If m_IsPrehitWasSetToASmalerValue = True Then
            Schreibe_DMISLikeToPP.Schreibe_PrehitDistance(cmd, dblTmpCurrentPrehit, curCSVFeature.ArmAssignment)
            m_IsPrehitWasSetToASmalerValue = False
          End If

          ' The same rule for retract, using the value captured at the start.
          If m_IsRetractWasSetToASmalerValue = True Then
            Schreibe_DMISLikeToPP.Schreibe_RetractDistance(cmd, dblTmpCurrentRetract, curCSVFeature.ArmAssignment)
            m_IsRetractWasSetToASmalerValue = False
          End If

        End With
        ' Moves the insertion point behind the last command written, so the caller's next commands
        ' follow this alignment. The early returns in the 3-hit branch do not reach this line.
        cmds.InsertionPointAfter(cmd)

      Catch ex As Exception
        ' Any exception is passed to the generic handler, and the function still returns
        ' String.Empty below.
        Schreibe_DMISLikeToPP.GenericExeptionMessage(ex, "Schreibe_Ausrichtung_VorausrichtungÜberLochmessung")
      End Try
      Return strTmp
    End Function

  End Class
End Namespace
