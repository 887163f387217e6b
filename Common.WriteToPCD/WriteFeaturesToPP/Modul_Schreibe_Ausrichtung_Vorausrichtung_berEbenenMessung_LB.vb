' Writes into the part program, after the passed command, a measured plane whose hits come from
' the hole pattern's plane-on-top CAD points. It then writes an alignment that levels on that
' plane, sets the origin on it and shifts the origin to the disk centre. Every CAD point and
' vector is first moved into part coordinates with the shared m_CadToPartDMISMatrix. At the end,
' that matrix's offset is refreshed from the newly written alignment, so later writers transform
' against it. Along the way it sets m_AddedFeatures, m_IDAlignmentPlane, m_AlignmentID_LearnMode
' and m_LastAlignmentUID, and it returns the plane ID, or an empty string if any step throws.
Option Explicit On
Option Infer Off
Imports PCDLRN
Imports Common.Math.WAI
Imports Common.ProcessThePPCommands.ProcessThePPCommands
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.ProcessINSFile.VWLochmessung

Namespace WriteFeaturesToPP
    Public Module Module_VorausrichtungÜberEbenenMessung_LB
        ''' <summary>
        ''' Schreibt die Ausrichtung für Vorausrichtung über Ebenen Messung
        ''' </summary>
        ''' <param name="cmd">Kommando</param>
        ''' <param name="curCSVFeature">CSV-Feature</param>
        ''' <param name="PlaneOnTopHits">Hits für die Ebenen Messung</param>
        ''' <param name="sMeasPlaneID">Ebenen ID der Ebenen Messung</param>
        ''' <returns>ID der gemessenen Ebene</returns>
        Public Function Schreibe_Ausrichtung_VorausrichtungÜberEbenenMessung_LB(ByRef cmd As Command, _
                                                                               ByVal curCSVFeature As ClsCSVFeature, _
                                                                               ByRef PlaneOnTopHits As clsVWHits, _
                                                                               ByVal sMeasPlaneID As String) As String
            ' This stays empty unless every step through the final lookup succeeds, so an empty
            ' return tells the caller the sequence failed. Commands added before the failure are
            ' left in place.
            Dim sPlaneOnTopID As String = String.Empty
            Try
                Dim cmds As Commands = cmd.Parent
                Dim Offest As Double                                 'Offset zur Bestimmung der Scheibenmitte
                Dim PlaneCenter As Common.Math.WAI.Point             'Punkt auf der Scheibe im Nennsystem
                Dim CADPlaneAxis As Vektor3
                Dim CADOrientAxis As Vektor3
                Dim CADNormalAxis As Vektor3

                Dim Loop_HitPoints As Common.Math.WAI.Point          'Hitpunkte, die gemessen werden
                Dim CADPoint As Common.Math.WAI.Point

                Dim PlaneOnTopCADCoords As List(Of Common.Math.WAI.Point)    'CAD-Punkte der Ebenen Hits

                Offest = 0.0
                Dim OffsetZ As Object = m_CurM2PKS.Offset.Z
                ' This is the distance along the normal to the disk centre. It is the cylinder
                ' height, or the cone's H+T+R whenever a cone is present, because the cone check
                ' runs second and overwrites it. With neither, it stays 0.
                If curCSVFeature.Normteil IsNot Nothing AndAlso curCSVFeature.Normteil.Zylinder IsNot Nothing Then
                    Offest = curCSVFeature.Normteil.Zylinder.H
                End If
                If curCSVFeature.Normteil IsNot Nothing AndAlso curCSVFeature.Normteil.Kegel IsNot Nothing Then
                    Offest = curCSVFeature.Normteil.Kegel.H + curCSVFeature.Normteil.Kegel.T + curCSVFeature.Normteil.Kegel.R
                End If

                Schreibe_KommentarNoReport(cmd, "$$ BEFEHLSFOLGE LAGEBESTIMMUNG EBENEN_MESSUNG FUER " & curCSVFeature.CSVFeatureName, curCSVFeature.ArmAssignment)

                CADNormalAxis = New Vektor3
                CADOrientAxis = New Vektor3
                CADPlaneAxis = New Vektor3

                CADNormalAxis = Transform_VectorForward_CADToPart(m_CadToPartDMISMatrix, m_PlaneNormalVector)
                CADOrientAxis = Transform_VectorForward_CADToPart(m_CadToPartDMISMatrix, m_PlaneOrientVector)
                CADPlaneAxis = Transform_VectorForward_CADToPart(m_CadToPartDMISMatrix, m_PlaneVector)

                ' Scales the part-side normal by the offset. For example, an offset of 5 and a
                ' normal of (0,0,1) give the centre (0,0,5), and one component of this point is
                ' negated later for the origin shift.
                PlaneCenter = New Common.Math.WAI.Point((Offest * CADNormalAxis).ToPoint())

                ' These points are in CAD coordinates and each is transformed in the loop below.
                ' An empty list yields a plane with a hit count of 0 and no hit commands.
                PlaneOnTopCADCoords = curCSVFeature.Hitpattern.VWLochMessung.GetPointsForPlaneOnTop()

                ' ID der gemessenen Ebene
                sMeasPlaneID = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.PLANE)       'IDPlane

                '---Ebene: Zentrumpunkt einsetzen
                cmd = cmds.Add(207, True)
                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)   '10.01.2017: AssignArm jetzt in der Routine selbst
                cmd.Marked = True
                ' Both coordinate groups (7-9 and 22-24) and both normal groups (16-18 and 25-27)
                ' receive identical values, each formatted with ten decimals.
                cmd.PutText(PlaneCenter.X.ToString("F10"), 7, 0)
                cmd.PutText(PlaneCenter.Y.ToString("F10"), 8, 0)
                cmd.PutText(PlaneCenter.Z.ToString("F10"), 9, 0)
                cmd.PutText(CADNormalAxis.I.ToString("F10"), 16, 0)
                cmd.PutText(CADNormalAxis.J.ToString("F10"), 17, 0)
                cmd.PutText(CADNormalAxis.K.ToString("F10"), 18, 0)
                cmd.PutText(PlaneCenter.X.ToString("F10"), 22, 0)
                cmd.PutText(PlaneCenter.Y.ToString("F10"), 23, 0)
                cmd.PutText(PlaneCenter.Z.ToString("F10"), 24, 0)
                cmd.PutText(CADNormalAxis.I.ToString("F10"), 25, 0)
                cmd.PutText(CADNormalAxis.J.ToString("F10"), 26, 0)
                cmd.PutText(CADNormalAxis.K.ToString("F10"), 27, 0)
                cmd.PutText(sMeasPlaneID, 2, 0)
                cmd.SetToggleString(1, 39, 0)    'vorsichtshalber unbedingt setzen
                cmd.SetToggleString(1, 185, 0)   'Einsetzpunkte werden als extern definiert

                'Hier die Punkte einzeln einfügen ------------------------------------------------------------------------
                cmd.PutText(PlaneOnTopCADCoords.Count, 70, 0)       'Anzahl: Gibt die Anzahl der gemessenen Punkte an

                ' The hit count was written into the plane before the hits exist, so it must match
                ' PlaneOnTopCADCoords.Count. Each hit gets its own transformed position but shares
                ' the plane normal.
                For Each CADPoint In PlaneOnTopCADCoords 'Hits des Nennpattern
                    Loop_HitPoints = New Common.Math.WAI.Point
                    Loop_HitPoints = Transform_PointForward_CADToPart(m_CadToPartDMISMatrix, CADPoint)      'Transformiere auf entsprechende Seite

                    cmd = cmds.Add(104, True)
                    Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)   '10.01.2017: AssignArm jetzt in der Routine selbst
                    cmd.Marked = True
                    cmd.PutText(Loop_HitPoints.X.ToString("F10"), 7, 0)
                    cmd.PutText(Loop_HitPoints.Y.ToString("F10"), 8, 0)
                    cmd.PutText(Loop_HitPoints.Z.ToString("F10"), 9, 0)
                    cmd.PutText(CADNormalAxis.I.ToString("F10"), 16, 0)
                    cmd.PutText(CADNormalAxis.J.ToString("F10"), 17, 0)
                    cmd.PutText(CADNormalAxis.K.ToString("F10"), 18, 0)
                    cmd.PutText(Loop_HitPoints.X.ToString("F10"), 22, 0)
                    cmd.PutText(Loop_HitPoints.Y.ToString("F10"), 23, 0)
                    cmd.PutText(Loop_HitPoints.Z.ToString("F10"), 24, 0)
                    cmd.PutText(CADNormalAxis.I.ToString("F10"), 25, 0)
                    cmd.PutText(CADNormalAxis.J.ToString("F10"), 26, 0)
                    cmd.PutText(CADNormalAxis.K.ToString("F10"), 27, 0)
                    cmd.SetToggleString(1, 232, 0)       'vorsichtshalber unbedingt setzen
                    cmd.SetToggleString(2, 281, 0)       'vorsichtshalber unbedingt setzen
                Next

                '---Abschluss der Ebenen Messung
                cmd = cmds.Add(213, True)
                cmd.Marked = True
                ' The plane's unique ID is recorded in m_AddedFeatures alongside the other
                ' commands this writer creates.
                Dim PlaneUID As New ProcessThePPCommands.ProcessThePPCommands.oCmdUid
                cmd.GetUniqueID(PlaneUID.Hi, PlaneUID.Lo)
                m_AddedFeatures.Add(PlaneUID)

                'Note#388 Short Shaft Leveling
                Dim LangStrVar As Variable = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
                ' The alignment start gets two reference entries: a setting string read through
                ' the expression evaluator, and the ID of the alignment currently active for this
                ' feature.
                Dim sIDPlane() As String
                sIDPlane = {LangStrVar.StringValue, GetID.GetCurrentAlignmentID(curCSVFeature)}

                ' A fresh alignment ID is drawn for this feature and also copied to the learn-mode
                ' alignment ID.
                m_IDAlignmentPlane = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)
                'MX_Conv... : necessary to read and write to the PCD file
                m_AlignmentID_LearnMode = m_IDAlignmentPlane

                '--- Initialer Add für Ausrichtungs Eingabe
                cmds.InsertionPointAfter(cmd)
                ' Each alignment step below is inserted right after the previous command through
                ' InsertionPointAfter. This keeps start, level, origin and offset in that order
                ' after the plane's end command.
                cmd = cmds.Add(1, True)
                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)   '10.01.2017: AssignArm jetzt in der Routine selbst
                cmd.Marked = True
                cmd.PutText(m_IDAlignmentPlane, 2, 0)
                cmd.PutText(sIDPlane(0), 3, 1)
                cmd.PutText(sIDPlane(1), 3, 2)
                cmd.SetToggleString(2, 153, 0)
                ' The unique ID of the alignment start is kept so that this command can be found
                ' again once the alignment is closed.
                cmd.GetUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)

                '--- Ausrichten an der gemessenen Ebene
                cmds.InsertionPointAfter(cmd)
                cmd = cmds.Add(2, True)
                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)   '10.01.2017: AssignArm jetzt in der Routine selbst
                cmd.Marked = True
                ' The level toggle index is m_FeaturePCDLevelAxis plus one, and the level refers
                ' to the measured plane by its ID.
                cmd.SetToggleString(1 + m_FeaturePCDLevelAxis, 132, 0)
                cmd.PutText(sMeasPlaneID, 3, 0)

                '--- Nullpunkt auf die gemessene Ebene
                cmds.InsertionPointAfter(cmd)
                cmd = cmds.Add(4, True)
                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)   '10.01.2017: AssignArm jetzt in der Routine selbst
                cmd.Marked = True
                ' The level-axis code maps pairwise onto toggle values: 0 or 3 gives 1, 1 or 4
                ' gives 2, and 2 or 5 gives 3. Any other value leaves the toggle as the command
                ' was added.
                Select Case m_PlanePCDLevelAxis
                    Case 1, 4
                        cmd.SetToggleString(2, 132, 0)
                    Case 2, 5
                        cmd.SetToggleString(3, 132, 0)
                    Case 0, 3
                        cmd.SetToggleString(1, 132, 0)
                End Select
                cmd.PutText(sMeasPlaneID, 3, 0)

                '--- Offset zur Scheibenmitte
                cmds.InsertionPointAfter(cmd)
                cmd = cmds.Add(5, True)
                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)   '10.01.2017: AssignArm jetzt in der Routine selbst
                cmd.Marked = True
                ' The same mapping picks which component of PlaneCenter is negated as the offset.
                ' For example, code 0 with centre (0,0,5) writes -5.0000000000 into field 74. A
                ' code outside 0 to 5 writes no offset at all.
                Select Case m_PlanePCDLevelAxis
                    Case 1, 4
                        cmd.SetToggleString(2, 132, 0)
                        cmd.PutText((-PlaneCenter.X).ToString("F10"), 74, 0)

                    Case 2, 5
                        cmd.SetToggleString(3, 132, 0)
                        cmd.PutText((-PlaneCenter.Y).ToString("F10"), 74, 0)

                    Case 0, 3
                        cmd.SetToggleString(1, 132, 0)
                        cmd.PutText((-PlaneCenter.Z).ToString("F10"), 74, 0)

                End Select
                cmds.InsertionPointAfter(cmd)

                '--- Ausrichtung abschliessen
                cmd = cmds.Add(19, True)
                Dim updateID As New ProcessThePPCommands.ProcessThePPCommands.oCmdUid
                cmd.GetUniqueID(updateID.Hi, updateID.Lo)

                ' Once the end command exists, the alignment start is looked up by its stored
                ' unique ID. Its CAD-to-part offset is then copied into the shared matrix; only
                ' the offset is taken, and the rest of the matrix stays as it was.
                cmd = cmds.FindByUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)        'gewünschtes Kommando suchen

                m_CadToPartDMISMatrix.Offset = cmd.AlignmentCommand.CadToPartMatrix.Offset
                cmd.ReDraw()
                ' cmd is passed ByRef, so the caller is left holding the end-alignment command,
                ' found again by the unique ID read when it was added.
                cmd = cmds.FindByUniqueID(updateID.Hi, updateID.Lo)        'gewünschtes Kommando suchen

                sPlaneOnTopID = sMeasPlaneID
            Catch ex As Exception
                ' Any exception is reported with the function name and then swallowed, so the
                ' caller sees only the empty return.
                GenericExeptionMessage(ex, "Schreibe_Ausrichtung_VorausrichtungÜberEbenenMessung_LB")

            End Try
            Return sPlaneOnTopID
        End Function

    End Module
End Namespace
