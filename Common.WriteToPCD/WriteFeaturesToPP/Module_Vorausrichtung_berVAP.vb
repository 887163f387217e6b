' Writes the pre-alignment step that probes a single VAP point into the part program and then
' shifts the coordinate system onto it. Working forward from the given command, it writes a step-4
' comment, approach moves, the contact point and retract moves. It then writes a step-5 comment
' and a translation alignment through the feature's alignment writer. The point and vector are
' first converted to part coordinates, using a transform chosen by the feature's EnumVWMP and, for
' flip-marked features, by its measuring strategy name. Any exception is shown in a message box,
' and the function always returns an empty string.
Imports System.Windows
Imports Common.BasisKlassen
Imports Common.CommonEnumerations
Imports Common.Math
Imports Common.Math.WAI
Imports Common.ProcessIPDFile
Imports Common.ProcessINSFile
Imports Common.ProcessINSFile.VWLochmessung
Imports Common.ProcessThePPCommands
Imports Common.WriteToPCD.WriteFeaturesToPP
Imports Common.WriteToPCD.Schreibe_DMISLikeToPP
Imports PCDLRN

Namespace WriteFeaturesToPP
Public Module Module_VorausrichtungÜberVAP
    Public Function Schreibe_Ausrichtung_VorausrichtungÜberVAP(ByRef cmd As PCDLRN.Command, ByVal curCSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature, ByVal VAPPoints As VWLochmessung.clsVWHits) As String
        Dim returnValue As String = String.Empty
        Dim CommandName As String = $"{NameOf(Module_VorausrichtungÜberVAP)} - {NameOf(Schreibe_Ausrichtung_VorausrichtungÜberVAP)}"
        Try
            ' Anything other than exactly one point, an empty collection included, writes nothing
            ' and returns the empty string.
            If VAPPoints.Count <> 1 Then
                Return returnValue
            Else
                Dim oVAP As clsVWHit = VAPPoints.Item(0)

                'einfügepunkt für weitere Kommentarausgaben, nach dem aktuellen Cmd
                Dim cmds0 = cmd.Parent
                ' Sets the command list's insertion point right after cmd, so the commands written
                ' below follow it.
                cmds0.InsertionPointAfter(cmd)

                Dim cmdsppCADToPart As PCDLRN.DmisMatrix = Nothing
                ' The matrix of the alignment active at cmd is read before anything is inserted.
                ' Only the TELRILIN_CD family below uses it.
                cmdsppCADToPart = cmds0.CurrentAlignment.AlignmentCommand.CadToPartMatrix

                Dim oTempVAP As WAI.VectorPoint
                Dim oHitsVw As Common.ProcessINSFile.VWLochmessung.ClsVWLochMessung

                ' EnumVWMP 3, 18 and values outside 1 to 20 match neither case and get no step-4
                ' comment.
                Select Case curCSVFeature.EnumVWMP
                    Case 1, 2, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13  'Lage in CAD Vorzeichen beachten
                        Schreibe_KommentarNoReport(cmd, {"Schritt 4: Messung von Punkt 1 auf der Ebene im Abstand zum Lochrand von 5 mm"}, curCSVFeature, ENUM_SCHRITT.SCHRITT4)
                    Case 14, 15, 16, 17, 19, 20 'Lage in CAD, Vorzeichen beachten
                        Schreibe_KommentarNoReport(cmd, {"Schritt 4: Messung von Punkt 1 auf der Ebene im Abstand zum Lochrand von 5 mm", "vom Radienauslauf der Lochung"}, curCSVFeature, ENUM_SCHRITT.SCHRITT4)
                End Select

                'oTempVAP enthält die verrechnete Lage in CAD und muss verbogen werden
                oTempVAP = New WAI.VectorPoint
                oHitsVw = curCSVFeature.Hitpattern.VWLochMessung

                ' This default conversion uses the global CAD-to-part matrix. It stays the result
                ' only for values in Case Else whose feature is not marked for flip, or whose
                ' strategy matches none of the names below.
                oTempVAP.Vector = oVAP.VP.Vector.ToLocalCoordinates(Module_GlobalDeclarations.m_CadToPartDMISMatrix)
                oTempVAP.Point = oVAP.VP.Point.ToLocalCoordinates(Module_GlobalDeclarations.m_CadToPartDMISMatrix)


                Select Case curCSVFeature.EnumVWMP
                    Case 1, 2, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 19, 20
                        ' The default is discarded here, and the hit pattern's flip-dependent VAP,
                        ' converted relative to cmd, is used instead. For example, EnumVWMP 5
                        ' takes this path, while 3 goes to Case Else.
                        oTempVAP = curCSVFeature.Hitpattern.VWLochMessung.GetVAPFlipDependent.VP.ToLocalCoordinates(cmd)
                    Case Else
                        If curCSVFeature.IsMarkedForFlipVector Then
                            Select Case curCSVFeature.GetOriginalMessStrategyName
                                ' The first strategy group uses the global matrix, while the
                                ' second group uses the matrix read from the alignment at cmd.
                                Case "TELRILIN_CA", "TELRILIN_DG", "TELRILIN_EG", "TELRILIN_GA", "TELRILIN_HA", "TELRILIN_IG", "TELRILIN_CB", "TELRILIN_DH", "TELRILIN_EH", "TELRILIN_GB", "TELRILIN_HB", "TELRILIN_IH"
                                    oTempVAP.Vector = Transform_VectorForward_CADToPart(Module_GlobalDeclarations.m_CadToPartDMISMatrix, oVAP.VP.Vector)
                                    oTempVAP.Point = Transform_PointForward_CADToPart(Module_GlobalDeclarations.m_CadToPartDMISMatrix, oVAP.VP.Point)
                                Case "TELRILIN_CD", "TELRILIN_DI", "TELRILIN_EI", "TELRILIN_GD", "TELRILIN_HD", "TELRILIN_II"
                                    oTempVAP.Vector = Transform_VectorForward_CADToPart(cmdsppCADToPart, oVAP.VP.Vector)
                                    oTempVAP.Point = Transform_PointForward_CADToPart(cmdsppCADToPart, oVAP.VP.Point)
                            End Select
                            ' This check runs after the one above, so for TELRILIN_LB or TELRILIN_LA it
                            ' overrides whatever that one set.
                            Select Case curCSVFeature.Get_MessStrategyFromStandardPart
                                Case "TELRILIN_LB", "TELRILIN_LA"
                                    oTempVAP.Vector = Transform_VectorForward_CADToPart(Module_GlobalDeclarations.m_CadToPartDMISMatrix, oVAP.VP.Vector)
                                    oTempVAP.Point = Transform_PointForward_CADToPart(Module_GlobalDeclarations.m_CadToPartDMISMatrix, oVAP.VP.Point)
                            End Select
                        End If
                End Select
                ' This new point ID names the contact point, the command and the hit that the
                ' alignment is built on.
                oVAP.ID = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)

                ' Declared as Object, so WriteMove is resolved at run time. It stays Nothing when
                ' the measurement has no move plan.
                Dim oPreMove As Object = Nothing
                If oHitsVw.MP IsNot Nothing AndAlso oHitsVw.MP.Moves IsNot Nothing Then
                    oPreMove = oHitsVw.MP.Moves.MoveToApproachVapFlipDependent
                End If
                ' On approach the pre-move comes first and then the approach move. After the
                ' contact the same moves are written in reverse, so the probe leaves along its
                ' path.
                If oPreMove IsNot Nothing Then
                    oPreMove.WriteMove(cmd)
                End If
                If oHitsVw.MoveToApproachVAP IsNot Nothing Then
                    Schreibe_MoveCommandVWEdgePoint(cmd, oHitsVw.MoveToApproachVAP, curCSVFeature.ArmAssignment)
                End If

                ' The contact uses oTempVAP, the converted position and vector, not the raw CAD
                ' values in oVAP.
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, oTempVAP, curCSVFeature.ArmAssignment, oVAP.ID)

                ' The ID goes to whatever cmd refers to after the contact call, since cmd is
                ' passed by reference.
                cmd.ID = oVAP.ID

                Dim uniqueCmdId As New Common.ProcessThePPCommands.ProcessThePPCommands.oCmdUid
                cmd.GetUniqueID(uniqueCmdId.Hi, uniqueCmdId.Lo)
                ' Records the command's unique ID in the shared list of added features.
                Module_GlobalDeclarations.m_AddedFeatures.Add(uniqueCmdId)

                If oHitsVw.MoveToApproachVAP IsNot Nothing Then
                    Schreibe_MoveCommandVWEdgePoint(cmd, oHitsVw.MoveToApproachVAP, curCSVFeature.ArmAssignment)
                End If
                If oPreMove IsNot Nothing Then
                    oPreMove.WriteMove(cmd)
                End If

                Select Case curCSVFeature.EnumVWMP
                    Case 1, 2, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 19, 20
                        Schreibe_KommentarNoReport(cmd, {"Schritt 5: Verschiebung des aktuellen KS in den Istpunkt 1 in Richtung der Raumachse"}, curCSVFeature, ENUM_SCHRITT.SCHRITT5)
                End Select

                ' The alignment writer receives a new hit built from the converted point and
                ' vector with the same ID, and writes the translation offset onto it after cmd.
                Dim oAusrichtung As New NS_WritePCDCommandsFromCSVFeature.ClsWritePCDCommandsFromCSVFeature(curCSVFeature, curCSVFeature.AsyncBackgroundWorker)
                Dim oVapHitInPart As New clsVWHit(oTempVAP.Point, oTempVAP.Vector, oVAP.ID)
                oAusrichtung.SchreibeVWAusrichtung.AusrichtungTransOffsetAufVWHIT(cmd, oVapHitInPart)
            End If
        Catch ex As Exception
            ' Errors are only shown, not rethrown. Callers get the empty string either way, and
            ' any commands written before the failure remain.
            System.Windows.MessageBox.Show(ex.Message, CommandName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try


        Return returnValue
    End Function
End Module
End Namespace
