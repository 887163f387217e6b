' Builds move commands for a PCDLRN part program from feature and hit data. Each method works out
' a target point, usually offset from the part by the prehit distance plus the theoretical probe
' radius, and adds command type 150 to the Commands collection that owns cmd. It assigns an arm,
' marks the command and writes X, Y and Z into fields 7, 8 and 9. Because cmd is passed ByRef and
' replaced by the new command, the caller's reference moves forward to what was just written. The
' calculations share module state: m_Prehit, m_TheoProbeRad, m_CadToPartDMISMatrix, the feature
' and plane vectors, and the XML output switch. Exceptions go to GenericExeptionMessage, and cmd
' stays unchanged if the failure happens before Add.
Imports System.Collections.Generic
Imports System.Linq
Imports Common.ProcessINSFile.VWLochmessung
Imports Common.ProcessINSFile.ProcessINSFile
Imports PCDLRN

Namespace WriteFeaturesToPP
    Partial Public Module Schreibe_DMISLikeToPP

#Region "Construction"
#End Region

#Region "Sub"
#Region "MoveCommands"
        ''' <summary>
        ''' Fahre entlang der Featurenormalen bis zum aktuell angegebenen Punkt. 
        ''' </summary>
        Public Sub Schreibe_MoveCommandToFeatureCenterAlongFeatureNormalVectorWithDistance(ByRef cmd As Command, ByVal Distance As Double, ByVal curCSVFeature As ClsCSVFeature)
            Try
                Dim curCommands As PCDLRN.Commands = cmd.Parent
                ' The prehit is read from the command currently referenced, not from module state
                ' as the other methods do.
                Dim Prehit As Double = GetCurrentPrehit(cmd)

                'momentanen Punkt bestimmen
                Dim BohrVektor As New Vektor3(curCSVFeature.dI, curCSVFeature.dJ, curCSVFeature.dK)
                ' The bore direction is moved from CAD into part coordinates, and the position
                ' into cmd's local coordinates, so both share one frame before they are combined.
                BohrVektor = Vektor3.TransformCadToPart.VectorForward(cmd, BohrVektor)
                Dim LocalPoint As Point = Point3.ToLocalCoordinates(New Point(curCSVFeature.dX, curCSVFeature.dY, curCSVFeature.dZ), cmd)
                ' Raises the distance to at least prehit plus probe radius. With prehit 2 and
                ' radius 0.5, a requested 1 becomes 2.5, while a requested 3 stays 3.
                If (Prehit + m_TheoProbeRad) >= Distance Then Distance = (Prehit + m_TheoProbeRad)
                ' Steps out from the feature centre along the bore vector. For example, centre
                ' (10,0,0), vector (0,0,1) and distance 2.5 give (10,0,2.5).
                Dim M As Point = LocalPoint + (BohrVektor * Distance)

                'Setze Teachbefehl
                curCommands.InsertionPointAfter(cmd)
                ' The insertion point set just before this places the new command directly after
                ' the original one.
                cmd = curCommands.Add(150, True)
                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                cmd.Marked = True
                cmd.SetToggleString(1, 232, 0)
                cmd.SetToggleString(1, 39, 0)
                ' X, Y and Z go into fields 7, 8 and 9 as text formatted with F.
                cmd.PutText(M.X.ToString(F), 7, 0)
                cmd.PutText(M.Y.ToString(F), 8, 0)
                cmd.PutText(M.Z.ToString(F), 9, 0)

            Catch ex As Exception
                GenericExeptionMessage(ex, "Schreibe_MoveCommandToFeatureCenterAlongFeatureNormalVectorWithDistance")
            End Try
        End Sub

        ''' <summary>
        ''' Writes the given coordinates as they are, with no transformation or probe offset.
        ''' </summary>
        Public Sub Schreibe_MoveCommandToPointByXYZ(ByRef cmd As Command, ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal ArmAssignment As ENUM_ARMASSIGNMENT)
            Try
                ' kein Reposition writing, if laserprobing active
                If VerifyIf.IsLaserProbeActive(cmd) Then
                    ' Returns before any command is added, so cmd still refers to the caller's
                    ' command.
                    Return
                End If

                Dim curCommands As PCDLRN.Commands = cmd.Parent

                ' No insertion point is set here, so the command lands wherever the collection's
                ' insertion point currently is.
                cmd = curCommands.Add(150, True)
                Sub_AssignArm(cmd, ArmAssignment, False)
                cmd.Marked = True
                cmd.SetToggleString(1, 232, 0)
                cmd.SetToggleString(1, 39, 0)
                cmd.PutText(X.ToString(F), 7, 0)
                cmd.PutText(Y.ToString(F), 8, 0)
                cmd.PutText(Z.ToString(F), 9, 0)

            Catch ex As Exception
                GenericExeptionMessage(ex, "Schreibe_MoveCommandToPointByXYZ")
            End Try
        End Sub

        Public Sub Schreibe_MoveCommandVWEdgePoint(ByRef cmd As Command, ByVal curPoint As Point, ByVal ArmAssignment As ENUM_ARMASSIGNMENT)
            Try
                Dim LocalPoint As Point = curPoint

                ''Punkt ist in DMIS / CAM Koordinaten gegeben
                Point3.CreatePointData(LocalPoint)

                Dim curCommands As PCDLRN.Commands = cmd.Parent
                ' The edge point is converted into cmd's local coordinates before it is written.
                LocalPoint = Point3.ToLocalCoordinates(curPoint, cmd)

                cmd = curCommands.Add(150, True)
                Sub_AssignArm(cmd, ArmAssignment, False)
                cmd.Marked = True


                ' Unlike the other writers, default ToString is used instead of F, and no toggle
                ' strings are set.
                cmd.PutText(LocalPoint.X.ToString, 7, 0)
                cmd.PutText(LocalPoint.Y.ToString, 8, 0)
                cmd.PutText(LocalPoint.Z.ToString, 9, 0)
                cmd.ReDraw()

            Catch ex As Exception
                GenericExeptionMessage(ex, "Schreibe_MoveCommandVWEdgePoint")
            End Try
        End Sub

        ''' <summary>
        ''' Needs at least three entries in LageBestHits, because items 0, 1 and 2 are read.
        ''' </summary>
        Public Sub Schreibe_MoveCommand_LB_BetweenVAPAnd1stLageerkennungspunktOnCircle(ByRef cmd As Command, ByVal LageBestHits As List(Of clsVWHit), ByVal VAPHits As List(Of clsVWHit), ByVal curCSVFeature As ClsCSVFeature)
            Try
                Dim HelpHit3 As New clsVWHit
                HelpHit3.VP = LageBestHits.Item(0).VP
                ' Each hit's point and vector are moved from CAD into part coordinates with the
                ' shared DMIS matrix.
                HelpHit3.VP = Transform_VectorPointForward_CADToPart(m_CadToPartDMISMatrix, LageBestHits.Item(0).VP)
                Dim HelpHit4 As New clsVWHit
                HelpHit4.VP = LageBestHits.Item(2).VP
                HelpHit4.VP = Transform_VectorPointForward_CADToPart(m_CadToPartDMISMatrix, LageBestHits.Item(2).VP)
                Dim HelpHit5 As New clsVWHit
                HelpHit5.VP = LageBestHits.Item(1).VP
                HelpHit5.VP = Transform_VectorPointForward_CADToPart(m_CadToPartDMISMatrix, LageBestHits.Item(1).VP)

                'Punkt auf Kreis  bestimmen
                Dim Norm As Vektor3 = Vektor3.Cross(m_PlaneNormalVector, m_PlaneOrientVector).Normalize
                ' The in-plane direction perpendicular to the orient vector is transformed the
                ' same way, so the lines below are built in one frame.
                Dim NVTransformed As Vektor3 = Transform_VectorForward_CADToPart(m_CadToPartDMISMatrix, Norm)
                Dim OVTransformed As Vektor3 = Transform_VectorForward_CADToPart(m_CadToPartDMISMatrix, m_PlaneOrientVector)
                ' Each hit is lifted off the surface along its own vector by prehit plus probe
                ' radius.
                Dim P1R As New Point(HelpHit3.VP.Point + ((m_Prehit + m_TheoProbeRad) * HelpHit3.VP.Vector))
                Dim P2R As New Point(HelpHit4.VP.Point + ((m_Prehit + m_TheoProbeRad) * HelpHit4.VP.Vector))
                Dim P3R As New Point(HelpHit5.VP.Point + ((m_Prehit + m_TheoProbeRad) * HelpHit5.VP.Vector))
                ' L1 runs from lifted hit 0 along the orient direction, and L2 from lifted hit 1
                ' along the perpendicular direction. Their intersection is the move target.
                Dim L1 As New Line(P1R, OVTransformed)
                Dim L2 As New Line(P3R, NVTransformed)
                Dim M As New Point
                M = Point3.IntersectLineLine(L1, L2)

                ' Delegating means the laser-probe check applies here as well, and cmd is advanced
                ' by that call.
                Schreibe_MoveCommandToPointByXYZ(cmd, M.X, M.Y, M.Z, curCSVFeature.ArmAssignment)

            Catch ex As Exception
                GenericExeptionMessage(ex, "Schreibe_MoveCommand_LB_BetweenVAPAnd1stLageerkennungspunktOnCircle")
            End Try
        End Sub


        Public Sub Schreibe_MoveCommand_LB_Between3rdstLageerkennungspunktOnCircleAndPlaneOnTop(ByRef cmd As Command, ByVal curCSVFeature As ClsCSVFeature, ByRef LageBestHits As clsVWHits, ByRef SurfHits As clsVWHits, ByVal IsAddThickness As Boolean)
            Try
                Dim clsHitToActOn As clsVWHit = Nothing
                ' The strategy name picks which positioning hit to use. Any other name leaves
                ' clsHitToActOn as Nothing, so the first access to it throws and no command is
                ' written.
                Select Case curCSVFeature.GetMessStrategyName
                    Case "TELRILIN_LB", "TELRILIN_LG"
                        clsHitToActOn = LageBestHits.Item(2)
                    Case "TELRILIN_LA", "TELRILIN_LF"
                        clsHitToActOn = LageBestHits.Item(1)
                    Case Else
                End Select

                Dim VK3 As Vektor3 = m_FeatureNormalVector    'Vektor von Bauteil zur Leiterkarte

                'Punkt auf Kreis  bestimmen
                Dim P1 As New Point
                Dim HitPointTransformed As Point = Transform_PointForward_CADToPart(m_CadToPartDMISMatrix, clsHitToActOn.VP.Point)
                ' The line starts at the lifted hit and runs along the feature normal VK3 toward
                ' the top plane.
                Dim L4 As New Line(clsHitToActOn.VP.Point + ((m_Prehit + m_TheoProbeRad) * clsHitToActOn.VP.Vector), VK3) 'Gerade von Sondierstartposition 3 zur Leiterplatte
                ' The plane lies parallel to the surface through the first surface hit, offset
                ' along VK3 by prehit plus probe radius.
                Dim PL12 As New Plane(SurfHits.Item(0).VP.Point + ((m_Prehit + m_TheoProbeRad) * VK3), VK3)
                If curCSVFeature.IsMarkedForFlipVector Then
                    If IsAddThickness Then
                        Dim curThick As Double = 0.0
                        ' An empty Thick counts as zero, and a non-numeric Thick makes CDbl throw.
                        If Not String.IsNullOrEmpty(curCSVFeature.Thick) Then curThick = CDbl(curCSVFeature.Thick)
                        PL12 = New Plane(SurfHits.Item(0).VP.Point + ((m_Prehit + m_TheoProbeRad + curThick) * VK3), VK3)
                    End If
                End If
                ' The intersection is computed in CAD coordinates and only then transformed
                ' forward into part coordinates.
                P1 = Point3.IntersectLinePlane(L4, PL12)
                Dim pdRefPoint As PointData = Point3.CreatePointData(P1)
                CType(m_CadToPartDMISMatrix, IDmisMatrix).TransformDataForward(pdRefPoint, 0, 5)
                P1 = Point3.ConvertPointData(pdRefPoint)
                ' In XML mode the move is written to the XML writer instead, and cmd is left
                ' unchanged.
                If m_IsXMLFileAskedFor Then
                    Schreibe_PCDCommandsInXMLDatei.XMLSchreibe_Move(m_XMLTextWriter, P1.X.ToString(F), P1.Y.ToString(F), P1.Z.ToString(F))
                Else
                    Dim curCommands As PCDLRN.Commands = cmd.Parent
                    cmd = curCommands.Add(150, True)
                    Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                    cmd.Marked = True
                    cmd.PutText(P1.X.ToString(F), 7, 0)
                    cmd.PutText(P1.Y.ToString(F), 8, 0)
                    cmd.PutText(P1.Z.ToString(F), 9, 0)
                    cmd.ReDraw()
                End If
            Catch ex As Exception
                GenericExeptionMessage(ex, "Schreibe_MoveCommand_LB_Between3rdstLageerkennungspunktOnCircleAndPlaneOnTop")
            End Try
        End Sub

        Public Sub Schreibe_MoveCommand_LB_FromLastHitAboveTheFeature(ByRef cmd As Command, ByVal curCSVFeature As ClsCSVFeature, ByRef FeatHits As List(Of clsVWHit), ByRef SurfHits As List(Of clsVWHit))
            Try
                Dim clsHitToActOn As clsVWHit = Nothing
                Select Case curCSVFeature.GetMessStrategyName
                    Case "TELRILIN_LB", "TELRILIN_LG"
                        ' LB and LG use the last feature hit, or the first one when the feature is
                        ' flagged for a flipped vector. LA and LF use the third from last, which
                        ' needs at least three hits.
                        clsHitToActOn = FeatHits.Item(FeatHits.Count - 1)
                        If curCSVFeature.IsMarkedForFlipVector Then
                            clsHitToActOn = FeatHits.Item(0)
                        End If
                    Case "TELRILIN_LA", "TELRILIN_LF"
                        clsHitToActOn = FeatHits.Item(FeatHits.Count - 3)
                    Case Else
                End Select

                'Bohrlochtiefe bestimmen
                Dim dDepth As Double = 0.0
                ' Thickness is added only for flipped features. Prehit 2, radius 0.5 and Thick 1.5
                ' put the plane 4.0 above the first surface hit.
                If curCSVFeature.IsMarkedForFlipVector Then
                    If Not String.IsNullOrEmpty(curCSVFeature.Thick) Then dDepth = CDbl(curCSVFeature.Thick)
                End If
                ' Same line-plane construction as the previous method, using m_FeatureNormalVector
                ' directly.
                Dim L4 As New Line(clsHitToActOn.VP.Point + ((m_Prehit + m_TheoProbeRad) * clsHitToActOn.VP.Vector), m_FeatureNormalVector)
                Dim PL12 As New Plane(SurfHits.Item(0).VP.Point + ((m_Prehit + m_TheoProbeRad + dDepth) * m_FeatureNormalVector), m_FeatureNormalVector)
                Dim P1 As New Point
                P1 = Point3.IntersectLinePlane(L4, PL12)
                Dim pdRefPoint As PointData = Point3.CreatePointData(P1)
                CType(m_CadToPartDMISMatrix, IDmisMatrix).TransformDataForward(pdRefPoint, 0, 5)
                P1 = Point3.ConvertPointData(pdRefPoint)
                ' As above, XML mode bypasses the part program, so cmd keeps pointing at the
                ' caller's command.
                If m_IsXMLFileAskedFor Then
                    Schreibe_PCDCommandsInXMLDatei.XMLSchreibe_Move(m_XMLTextWriter, P1.X.ToString(F), P1.Y.ToString(F), P1.Z.ToString(F))
                Else
                    Dim curCommands As PCDLRN.Commands = cmd.Parent
                    cmd = curCommands.Add(150, True)
                    Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                    cmd.Marked = True
                    cmd.PutText(P1.X.ToString(F), 7, 0)
                    cmd.PutText(P1.Y.ToString(F), 8, 0)
                    cmd.PutText(P1.Z.ToString(F), 9, 0)
                    cmd.ReDraw()
                End If
            Catch ex As Exception
                GenericExeptionMessage(ex, "Schreibe_MoveCommand_LB_FromLastHitAboveTheFeature")
            End Try
        End Sub

#End Region
#End Region

#Region "Functions"
#End Region

    End Module
End Namespace
