Imports Common.Math.WAI
Imports Common.ProcessINSFile.VWLochmessung

Namespace WriteFeaturesToPP
    ''' <summary>
    ''' Writes the complete measuring routine for a standard-part hole after a given command.
    ''' </summary>
    Public Class ClsSchreibeStandardpart

        ''' <summary>
        ''' One search-run writer is reused for every call on this instance.
        ''' </summary>
        Private ReadOnly SchreibeSuchlauf1 As New ClsSchreibeSuchlauf1
        Public Sub New()
            Dim MethodBase As String = $"{"ClsSchreibeTELRILINHellgruen"} - {"Sub New()"}"
        End Sub

        Public Sub Schreibe_TELRILIN_Standardpart(ByRef cmd As PCDLRN.Command, ByVal curCSVFeature As ProcessINSFile.ProcessINSFile.ClsCSVFeature)
            Try
                'vorsichtshalber nochmal nachsehen ob was  in dem Kreis steckt
                Dim cmds As PCDLRN.Commands = cmd.Parent
                ' Every command below is inserted after cmd in the order written, so the sequence
                ' of these calls is the sequence in the part program.
                cmds.InsertionPointAfter(cmd)

                Dim parts = cmds.Parent.Parent.Parent

                Dim deltaTiefe As Double

                ' A standard part with an ID but an undefined type stops here, before anything is
                ' inserted.
                If curCSVFeature.Normteil IsNot Nothing AndAlso Not String.IsNullOrEmpty(curCSVFeature.Normteil.ID) Then
                    If curCSVFeature.Normteil.Typ = ProcessINSFile.ProcessINSFile.NORMTEILTYP.UNDEFINIERT Then
                        Throw New Exception("Standard part not found : " & curCSVFeature.Normteil.ID)
                    End If
                End If


                'berechne ich hier alle punkte
                Dim clsVWLochHitMeas As ClsVWLochMessung = Module_HitPatternCaluclated.Berechne_AlleVWLochPunkteInCADReference(curCSVFeature, cmd)

                Dim doSomeTesting As Boolean = False
                If doSomeTesting Then
                    Schreibe_DMISLikeToPP.Schreibe_Alle_VW_PointsForLochGruen_ToPPAsAutoVectorPoints(cmd, curCSVFeature)
                End If

                ' The zero point is moved into the nominal centre before any alignment is rotated.
                WriteAusrichtungNS.Module_NPVerschiebungAufCSVFeature.Schreibe_NPVerschiebungInDenSollmittelpunktDesFeatures(cmd, curCSVFeature)

                Dim EindrehUeberWinkelAufCAD As String = String.Empty
                ' A setting chooses between rotating by the angle between the two matrices and
                ' rotating by generic features onto a plane.
                If My.Settings.IsEinDrehenUeberWinkel Then
                    EindrehUeberWinkelAufCAD = Schreibe_DMISLikeToPP.Schreibe_Ausrichten_EindrehenÜberWinkelVonMatrix1AufMatrix2_DMISLike(cmd, Module_GlobalDeclarations.m_CADKS, Module_GlobalDeclarations.m_FeatureKS, curCSVFeature)
                Else
                    EindrehUeberWinkelAufCAD = Schreibe_DMISLikeToPP.Schreibe_Ausrichtung_EindrehenÜberGenericFeaturesAufPlane_DMISLike(cmd, curCSVFeature)
                End If

                ' Flipped features get a thickness offset so the approach depths below start from
                ' the far side. TELRILIN_LC gets no offset.
                If curCSVFeature.IsMarkedForFlipVector Then
                    Select Case curCSVFeature.MST.StrategyName
                        Case "TELRILIN_LC"

                        Case Else
                            Module_OffsetAusrichtung.Schreibe_Ausrichtung_Offset_Thickness(cmd, curCSVFeature, True, False, True)
                    End Select
                End If

                ' The axis system is rotated onto the probe tip after the offset, so the offset is
                ' applied in the unrotated system.
                Module_RotateAusrichtung.Schreibe_RotationDesAchsensytemsAufTastspitze(cmd, Module_GlobalDeclarations.m_FeaturePCDLevelAxis, curCSVFeature)


                'schreib jetzt die messsrategie

                Dim isTestMesssegment As Boolean = False
                Dim bPermuteHitsSphereSphere As Boolean = False

                Dim messstrategy As String

                messstrategy = curCSVFeature.Get_MessStrategyFromStandardPart()
                ' The approach depth is prehit plus theoretical probe radius plus the height of
                ' the part element. For example, prehit 2, radius 1.5 and H 10 give 13.5. TELRILIN_HM
                ' uses H2 plus a further 10. Any other strategy, TELRILIN_LC included, leaves it at 0.
                ' A missing Normteil fails here and ends in the handler below.
                Select Case messstrategy
                    Case "TELRILIN_LD"
                        deltaTiefe = Module_GlobalDeclarations.m_Prehit + Schreibe_DMISLikeToPP.GetCurrentTheoProbeRad(cmd) + curCSVFeature.Normteil.Gewindestift.H
                    Case "TELRILIN_LG"
                        deltaTiefe = Module_GlobalDeclarations.m_Prehit + Schreibe_DMISLikeToPP.GetCurrentTheoProbeRad(cmd) + curCSVFeature.Normteil.Zylinder.H
                    Case "TELRILIN_LB"
                        deltaTiefe = Module_GlobalDeclarations.m_Prehit + Schreibe_DMISLikeToPP.GetCurrentTheoProbeRad(cmd) + curCSVFeature.Normteil.Zylinder.H
                    Case "TELRILIN_LA", "TELRILIN_LF"
                        bPermuteHitsSphereSphere = True
                        deltaTiefe = Module_GlobalDeclarations.m_Prehit + Schreibe_DMISLikeToPP.GetCurrentTheoProbeRad(cmd) + curCSVFeature.Normteil.Kegel.H
                    Case "TELRILIN_HM"
                        deltaTiefe = Module_GlobalDeclarations.m_Prehit + Schreibe_DMISLikeToPP.GetCurrentTheoProbeRad(cmd) + curCSVFeature.Normteil.Hutmutter.H2 + 10
                End Select

                ' This stays empty for TELRILIN_LC, which writes no pierce point.
                Dim mstAlignmentID_SL1_2 As String = String.Empty

                '############# jetzt kommt alignment 1 _^für die schaftantstung
                If Not String.Equals(messstrategy, "TELRILIN_LC") Then

                    'go to first circle
                    Move_ToApproachHit_ByOffset(cmd, curCSVFeature, clsVWLochHitMeas.FeatHits(1).VP, deltaTiefe)

                    isTestMesssegment = True
                    SchreibeSuchlauf1.Schreibe_Suchlauf1_VariableSL1(cmd, curCSVFeature, isTestMesssegment)

                    Dim isFirstAlignment As Boolean = False
                    ' The shaft alignment ID is stored globally. The local ID passed in is still
                    ' empty at this point.
                    Module_GlobalDeclarations.m_AlignmentID_SL1_2 = SchreibeSuchlauf1.Schreibe_Suchlauf1_Schaftantastung(cmd, curCSVFeature, mstAlignmentID_SL1_2, isFirstAlignment)
                End If
                '############# jetzt kommt dann alignment 2 .. also für die tastkugelantstung

                Dim lochMittelPK_1_2 As VectorPoint = Nothing
                Dim rotationsPunkt_1_2 As VectorPoint = Nothing

                ' The rotation point exists only when there are at least two position hits.
                ' Otherwise TELRILIN_LA and TELRILIN_LF pass Nothing to their last approach move.
                If clsVWLochHitMeas.LagebestHits.Count > 1 Then
                    rotationsPunkt_1_2 = clsVWLochHitMeas.LagebestHits(1).VP
                End If

                Dim letzterAbzugsCircleOderPlanePunkt_1_2 As VectorPoint = Nothing

                'die rotation ist auch klar 1. lagebestimmung oder am loch
                Dim verasKoordinatensystem As PCDLRN.ENUM_AXIS_TYPE = curCSVFeature.Get_FeaturePCDLevelAxis()

                ' Which hit is the hole centre and which is the retract point depends on the axis
                ' kind. For X, Y or Z the unpermuted case takes hit 0 as centre and hit 2 as
                ' retract point; for object-plane axes the two are swapped, and the permute flag
                ' swaps them again. FeatHits needs at least three entries. Any other axis kind
                ' leaves both points Nothing.
                If Not String.Equals(messstrategy, "TELRILIN_LC") Then
                    Select Case verasKoordinatensystem
                        Case PCDLRN.ENUM_AXIS_TYPE.ENUM_AXIS_X, PCDLRN.ENUM_AXIS_TYPE.ENUM_AXIS_Y, PCDLRN.ENUM_AXIS_TYPE.ENUM_AXIS_Z

                            If bPermuteHitsSphereSphere Then
                                lochMittelPK_1_2 = clsVWLochHitMeas.FeatHits(2).VP
                                letzterAbzugsCircleOderPlanePunkt_1_2 = clsVWLochHitMeas.FeatHits(0).VP
                                Dim letzterAbzugsHit As clsVWHit = clsVWLochHitMeas.FeatHits(0)
                            Else
                                lochMittelPK_1_2 = clsVWLochHitMeas.FeatHits(0).VP
                                letzterAbzugsCircleOderPlanePunkt_1_2 = clsVWLochHitMeas.FeatHits(2).VP
                                Dim letzterAbzugsHit As clsVWHit = clsVWLochHitMeas.FeatHits(2)
                            End If


                        Case PCDLRN.ENUM_AXIS_TYPE.ENUM_AXIS_OBJECT_PLANE_NEGATIVE, PCDLRN.ENUM_AXIS_TYPE.ENUM_AXIS_OBJECT_PLANE_POSITIVE, PCDLRN.ENUM_AXIS_TYPE.ENUM_AXIS_OBJECT_PLANE_XY

                            'dann ist die lagebestimmung nach direkt gemessen punkt
                            If bPermuteHitsSphereSphere Then
                                lochMittelPK_1_2 = clsVWLochHitMeas.FeatHits(0).VP
                                letzterAbzugsCircleOderPlanePunkt_1_2 = clsVWLochHitMeas.FeatHits(2).VP
                                Dim letzterAbzugsHit As clsVWHit = clsVWLochHitMeas.FeatHits(2)
                            Else
                                lochMittelPK_1_2 = clsVWLochHitMeas.FeatHits(2).VP
                                letzterAbzugsCircleOderPlanePunkt_1_2 = clsVWLochHitMeas.FeatHits(0).VP
                                Dim letzterAbzugsHit As clsVWHit = clsVWLochHitMeas.FeatHits(0)
                            End If
                    End Select
                End If

                '###################### jetzt kommt das kegelloch oder der kegel dazu ########################
                Dim autoCylinder_1_ID As String = String.Empty
                Dim AutoSphereMeasurement As String = String.Empty

                'und dann den kegel oder das loch
                Select Case messstrategy

                    ' For TELRILIN_LC the sphere ID is kept in the cylinder variable. No approach
                    ' moves, thickness offset or pierce point are written for it.
                    Case "TELRILIN_LC"

                        autoCylinder_1_ID = Schreibe_DMISLikeToPP.Schreibe_FeatureMessung_AutoSphere_DMISLike(cmd, curCSVFeature, clsVWLochHitMeas.FeatHits, curCSVFeature.CSVFeatureName)
                    Case "TELRILIN_LD" 'gewindebauteil mit standard part
                        'lochmittelpunkt an deltaTiefe abheben
                        deltaTiefe = Module_GlobalDeclarations.m_Prehit + Schreibe_DMISLikeToPP.GetCurrentTheoProbeRad(cmd) + curCSVFeature.Normteil.Gewindestift.H
                        Move_ToApproachHit_ByOffset(cmd, curCSVFeature, letzterAbzugsCircleOderPlanePunkt_1_2, deltaTiefe)

                        'zunächst der zylunder
                        autoCylinder_1_ID = ClsSharedSchreibeFeature.Schreibe_TELRILIN_Cylinder_Cone(cmd, curCSVFeature, clsVWLochHitMeas.FeatHits, GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.CYLINDER))

                        'die ausrichtung muss gemacht werden und zwar rücksprung anstatt ausrichtung aufheben
                        Schreibe_DMISLikeToPP.Schreibe_Ausrichtung_Trans(cmd, curCSVFeature, autoCylinder_1_ID)

                        ' These retract moves run after the translation onto the cylinder, so they
                        ' use the new origin.
                        Move_ToApproachHit_ByOffset(cmd, curCSVFeature, letzterAbzugsCircleOderPlanePunkt_1_2, deltaTiefe)
                        Move_ToApproachHit_ByOffset(cmd, curCSVFeature, clsVWLochHitMeas.FeatHits(1).VP, deltaTiefe)


                        '-------------------------------erste cylinder ist fertig-----------------------------------------------

                    Case "TELRILIN_LB" 'gewindebauteil mit standard part
                        'lochmittelpunkt an deltaTiefe abheben
                        deltaTiefe = Module_GlobalDeclarations.m_Prehit + Schreibe_DMISLikeToPP.GetCurrentTheoProbeRad(cmd) + curCSVFeature.Normteil.Zylinder.H
                        Move_ToApproachHit_ByOffset(cmd, curCSVFeature, letzterAbzugsCircleOderPlanePunkt_1_2, deltaTiefe)

                        'zunächst der zylunder
                        autoCylinder_1_ID = ClsSharedSchreibeFeature.Schreibe_TELRILIN_Cylinder_Cone(cmd, curCSVFeature, clsVWLochHitMeas.FeatHits, GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.CYLINDER))

                        'die ausrichtung muss gemacht werden und zwar rücksprung anstatt ausrichtung aufheben
                        Schreibe_DMISLikeToPP.Schreibe_Ausrichtung_Trans(cmd, curCSVFeature, autoCylinder_1_ID)

                        Move_ToApproachHit_ByOffset(cmd, curCSVFeature, lochMittelPK_1_2, deltaTiefe)
                        Move_ToApproachHit_ByOffset(cmd, curCSVFeature, clsVWLochHitMeas.FeatHits(1).VP, deltaTiefe)


                        '-------------------------------erste cylinder ist fertig-----------------------------------------------


                    Case "TELRILIN_LG"

                        deltaTiefe = Module_GlobalDeclarations.m_Prehit + Schreibe_DMISLikeToPP.GetCurrentTheoProbeRad(cmd) + curCSVFeature.Normteil.Zylinder.H

                        ' A flipped feature is approached through the sheet, so its thickness is
                        ' added. For example, 13.5 plus a thickness of 2 gives 15.5. A Thick value
                        ' that cannot convert to Double throws, and the handler shows it.
                        If curCSVFeature.IsMarkedForFlipVector Then
                            deltaTiefe = deltaTiefe + CType(curCSVFeature.Thick, Double)
                        End If

                        Move_ToApproachHit_ByOffset(cmd, curCSVFeature, lochMittelPK_1_2, deltaTiefe)

                        autoCylinder_1_ID = ClsSharedSchreibeFeature.Schreibe_TELRILIN_Cylinder_Cone(cmd, curCSVFeature, clsVWLochHitMeas.FeatHits, GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.CYLINDER))

                        Move_ToApproachHit_ByOffset(cmd, curCSVFeature, lochMittelPK_1_2, deltaTiefe)
                        Move_ToApproachHit_ByOffset(cmd, curCSVFeature, clsVWLochHitMeas.FeatHits(1).VP, deltaTiefe)


                    Case "TELRILIN_LA"

                        deltaTiefe = Module_GlobalDeclarations.m_Prehit + Schreibe_DMISLikeToPP.GetCurrentTheoProbeRad(cmd) + curCSVFeature.Normteil.Kegel.H
                        If curCSVFeature.IsMarkedForFlipVector Then
                            deltaTiefe = deltaTiefe + CType(curCSVFeature.Thick, Double)
                        End If

                        Move_ToApproachHit_ByOffset(cmd, curCSVFeature, letzterAbzugsCircleOderPlanePunkt_1_2, deltaTiefe)

                        autoCylinder_1_ID = ClsSharedSchreibeFeature.Schreibe_TELRILIN_Cylinder_Cone(cmd, curCSVFeature, clsVWLochHitMeas.FeatHits, GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.CONE))
                        Schreibe_DMISLikeToPP.Schreibe_Ausrichtung_Trans(cmd, curCSVFeature, autoCylinder_1_ID) 'das Koordiantensystem wird auf die Mitte des Kreises verschoben
                        Move_ToApproachHit_ByOffset(cmd, curCSVFeature, lochMittelPK_1_2, deltaTiefe)
                        Move_ToApproachHit_ByOffset(cmd, curCSVFeature, rotationsPunkt_1_2, deltaTiefe)

                    Case "TELRILIN_LF"

                        deltaTiefe = Module_GlobalDeclarations.m_Prehit + Schreibe_DMISLikeToPP.GetCurrentTheoProbeRad(cmd) + curCSVFeature.Normteil.Kegel.H

                        ' Unlike the other strategies, TELRILIN_LF first moves to the rotation point,
                        ' because the plane alignment is measured before the cone.
                        Move_ToApproachHit_ByOffset(cmd, curCSVFeature, rotationsPunkt_1_2, deltaTiefe)
                        'kegel kreis punkt sollte abziehrichtung sein, auch beim 2punkte loch ohne kegel?

                        'die lage bestimmungssebne liegt fest und kann nicht verändert werden
                        'Vorgehensweise LF 2 Punkte Alingnment Punkt 1 unwichtig, Punkt 2 kreis mitte 
                        '    Ausrichtung der Achse zwischen den alignment punkten rotation jetzt kommt der kegel der kreis messen

                        'die lagebestimmung für den kegel in der mitte 
                        Dim ID_ConstructAlignment As String = Module_VorausrichtungÜberEbenenMessung_LB.Schreibe_Ausrichtung_VorausrichtungÜberEbenenMessung_LB(cmd, curCSVFeature, clsVWLochHitMeas.PlaneOnTopHits, GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.PLANE))
                        ' TELRILIN_LF is not TELRILIN_LC, so this plane alignment ID is replaced by the
                        ' constructed plane alignment before the pierce point is built.
                        mstAlignmentID_SL1_2 = ID_ConstructAlignment

                        Move_ToApproachHit_ByOffset(cmd, curCSVFeature, lochMittelPK_1_2, deltaTiefe)
                        autoCylinder_1_ID = ClsSharedSchreibeFeature.Schreibe_TELRILIN_Cylinder_Cone(cmd, curCSVFeature, clsVWLochHitMeas.FeatHits, GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.CONE))
                        Move_ToApproachHit_ByOffset(cmd, curCSVFeature, lochMittelPK_1_2, deltaTiefe)
                        Move_ToApproachHit_ByOffset(cmd, curCSVFeature, rotationsPunkt_1_2, deltaTiefe)
                        'jetzt wird dir ausrichtung eingedreht
                        Schreibe_Ausrichtung_RaumacheAufFeatureAchseEindrehen(cmd, curCSVFeature, autoCylinder_1_ID)

                End Select

                'zurück zum auftgara koordinatensystem!
                If messstrategy <> "TELRILIN_LC" Then

                    ' The thickness offset set before the strategy is taken back here. Both steps
                    ' skip TELRILIN_LC, so they always come in pairs.
                    If curCSVFeature.IsMarkedForFlipVector Then
                        Module_OffsetAusrichtung.Schreibe_Ausrichtung_Offset_Thickness(cmd, curCSVFeature, False, False, False)
                    End If


                    ' The pierce point uses this plane alignment together with the cylinder or
                    ' cone.
                    Dim hollowCylinderAlignmentID As String = Schreibe_DMISLikeToPP.Schreibe_ConstructedAlignment_Plane(cmd, curCSVFeature)

                    mstAlignmentID_SL1_2 = hollowCylinderAlignmentID

                End If


                ' Every strategy returns to the part coordinate system before the pierce point and
                ' quality criterion are written. This means both are reported there.
                Schreibe_DMISLikeToPP.Schreibe_RecallAlignment_RücksprungInsAKS_DMISLike(cmd, curCSVFeature)

                If Not (messstrategy = "TELRILIN_LC") Then
                    Schreibe_DMISLikeToPP.Schreibe_ConstructedPoint_Pierced(cmd, curCSVFeature, autoCylinder_1_ID, mstAlignmentID_SL1_2, curCSVFeature.CSVFeatureName)

                End If

                ' Every strategy, TELRILIN_LC included, gets its quality criterion, written
                ' dimensionless.
                Schreibe_DMISLikeToPP.Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, curCSVFeature, Nothing, PCDLRN.ENUM_DIM_OUTPUTTYPE.DIMENTIONLESS)

            Catch ex As Exception
                ' Errors are only shown. Commands already inserted stay in the part program, and
                ' the caller is not told.
                System.Windows.MessageBox.Show(ex.Message, NameOf(Schreibe_TELRILIN_Standardpart), System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
            End Try
        End Sub
    End Class
End Namespace
