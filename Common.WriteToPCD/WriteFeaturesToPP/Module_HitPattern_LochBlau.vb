' Computes probe touch points and approach moves for hole-edge measurements. It works from a
' feature's hit pattern and the CAD model of the PCDLRN part program that owns the given command.
' Both public functions follow the same path: read the probe radius and prehit, build an approach
' plane above the feature center, then turn each calculated feature hit into an edge point with a
' feature touch, a surface touch and two approach moves. After that they rewrite the VAP,
' position-finding and alignment points of the hit pattern in place. Both read m_FeatureCenter and
' m_FeatureNormalVector, which must hold the current feature's values before the call, and both
' share the cached m_TheoProbeRad. Any CAD lookup that fails ends the feature with a Nothing
' result and a stored reason.
Imports Common.Math.WAI
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.ProcessINSFile.VWLochmessung
Imports Common.WriteToPCD.Schreibe_DMISLikeToPP
Imports PCDLRN

Namespace WriteFeaturesToPP
Module Module_HitPattern_LochBlau
    '' Punkt B ist nun die Oberfläche, Punkt A. VecOrient variable anpassen!

    'Nur für die Testausgabe
    Public Function Berechne_DieVWEdgePointsForLochBlauMeasurment(ByVal cmd As PCDLRN.Command, ByRef curCSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature) As List(Of Common.ProcessINSFile.VWLochmessung.clsVWEdgePoint)

        ' Result list, one edge point per hole hit or per calculated feature hit. It is replaced
        ' by Nothing when anything in the Try block throws.
        Dim r_VWEdgePoints As New List(Of Common.ProcessINSFile.VWLochmessung.clsVWEdgePoint)
        Try
            ' Declarations
            Dim PCD As PCDLRN.Application
            Dim PP As PCDLRN.PartProgram
            ' The command's grandparent is the part program, and the program's grandparent is the
            ' application; both are needed, the first for its CAD model and the second for the
            ' version check in Get_CAD_GeometryFilter.
            PP = cmd.Parent.Parent
            PCD = PP.Parent.Parent
            Dim theCADModel As PCDLRN.CadModel
            theCADModel = PP.CadModel

            Dim m_CADHandle As PCDLRN.CadHandle
            ' A single empty CAD handle is passed to every intersect and project call below.
            m_CADHandle = theCADModel.GetEmptyCadHandle()
            ' The filter is resolved once and used for every CAD call, so all lookups in one run
            ' see the same geometry selection.
            Dim _CAD_GeometryFilter As PCDLRN.ENUM_CAD_GEOMETRY_FILTER_FLAGS = Get_CAD_GeometryFilter(PCD, PCDLRN.ENUM_CAD_GEOMETRY_FILTER_FLAGS.CalculatedFeatures)
            Dim Res As PCDLRN.ENUM_CAD_RESULT

            ' The strategy name chooses the branch for every point group below; only the exact
            ' strings TELRILIN_HD and TELRILIN_II get special handling, and every other name goes
            ' through the CAD-based path.
            Dim curMessStrategiName As String = curCSVFeature.GetMessStrategyName

            ' The probe radius is cached at module level and fetched only while it is zero. If the
            ' part program also reports zero, a warning is shown and the calculation goes on with
            ' a radius of zero, so every offset below loses the radius term.
            If m_TheoProbeRad = 0 Then
                m_TheoProbeRad = Schreibe_DMISLikeToPP.GetCurrentTheoProbeRad(cmd)
                If m_TheoProbeRad = 0 Then
                    MessageBox.Show(" m_TheoProbeRad = 0", "Berechne_DieVWEdgePointsForLochBlauMeasurment", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            End If

            ' Example: a largest prehit/retract of 4 and a radius of 1 give 5; this distance pulls
            ' each feature touch back along its own vector before the approach move is built.
            Dim maxPrehitAndRetract As Double = GetMaximumPrehitAndRetract(cmd, curCSVFeature) + m_TheoProbeRad
            ' Example: a prehit of 2 and a radius of 1 give 3; this is the clearance added on top
            ' of each touch to form the approach moves.
            Dim curPrehit As Double = GetCurrentPrehit(cmd) + m_TheoProbeRad

            ' MeasDepth only lifts the approach plane. Only a negative MeasureDepth counts, by its
            ' size, and a flipped feature adds its thickness. Example: MeasureDepth -2, flipped,
            ' Thick 1.5 gives 3.5; MeasureDepth 2, not flipped, gives 0.
            Dim MeasDepth As Double = 0
            If curCSVFeature.MeasureDepth < 0 Then
                MeasDepth = -curCSVFeature.MeasureDepth
            End If
            If curCSVFeature.IsMarkedForFlipVector Then
                MeasDepth += curCSVFeature.Thick
            End If

            ' The plane lies on the feature normal above the feature center, at prehit + radius +
            ' MeasDepth. Example: 2 + 1 + 3.5 puts it 6.5 above the center. VAP approach points
            ' are found by intersecting with this plane.
            Dim theFeatureApproachPlane As New Plane(m_FeatureCenter + (GetCurrentPrehit(cmd) + m_TheoProbeRad + MeasDepth) * m_FeatureNormalVector, m_FeatureNormalVector)
            Dim VecOrient As New Vektor3
            VecOrient = m_FeatureNormalVector      'zeigt Richtung A -> B

            ' MeasurementSpace is used only by the TELRILIN_HD and TELRILIN_II branches; the CAD
            ' path reads MeasureDepth directly.
            Dim MeasurementSpace As Double = curCSVFeature.MeasureDepth

            If curMessStrategiName = "TELRILIN_HD" Then
                If curCSVFeature.IsMarkedForFlipVector = True Then
                End If
            ElseIf curMessStrategiName = "TELRILIN_II" Then
                If curCSVFeature.IsMarkedForFlipVector = True Then
                    ' For a flipped TELRILIN_II feature the offset direction is reversed. A flipped
                    ' TELRILIN_HD feature keeps its sign.
                    MeasurementSpace = MeasurementSpace * -1
                End If
            End If
            '
            Dim theHitOnFeature As New Common.Math.WAI.Point
            Dim theHitOnFeatureOffset As New Common.Math.WAI.Point
            Dim theMoveToMeasureSurfaceHit As New Common.Math.WAI.Point

            r_VWEdgePoints.Clear()
            ' The hit-pattern lists read and rewritten below come from this object: FeatHits and
            ' SurfHits (markup path), FeatHitsCALC, VapHits, LagebestHitsCALC, LagebestHits and
            ' AlignHits.
            Dim localHitpattern As ClsVWLochMessung = curCSVFeature.Hitpattern.VWLochMessung

            'Anzeige zum Testen der OPR-Geometry
            Dim MarkUpOPRZiehVektor As Boolean = False

            ' Only MarkUpMeasurementVector has a case here; every other value leaves
            ' MarkUpOPRZiehVektor False and is handled by the calculated-hit loop further down.
            Select Case curCSVFeature.EnumVWMP

                'Herkunft theHitOnFeatureOffset bestimmen
                'Ziehvektor MarkUpMeasurementVector           A
                'Tastweg über cls.oPair                       B
                'Tastweg über magic Number                    C
                Case ENUM_VWMP.MarkUpMeasurementVector
                    ' A flipped markup feature skips this block, so it falls through to the
                    ' FeatHitsCALC loop like any other feature.
                    If curCSVFeature.IsMarkedForFlipVector = False Then
                        MarkUpOPRZiehVektor = True

                        ' Both lists are emptied before refilling, so calling the function again
                        ' on the same feature does not pile up hits from an earlier run.
                        localHitpattern.FeatHits.Clear()
                        localHitpattern.SurfHits.Clear()

                        Dim _oPRClass As CSV_OPR = curCSVFeature.OPR
                        Dim _ClsCSVFeature1 As ClsCSVFeatures = curCSVFeature.Parent()
                        ' Pairs are sorted only by role-name prefix; a pair whose name starts with
                        ' neither TELRILIN_SUR_PT nor TELRILIN_HOLE_PT is ignored. The order of
                        ' the OPR pairs becomes the order of the hits.
                        For Each op As oPair In _oPRClass.Pairs
                            If op.RoleName.StartsWith("TELRILIN_SUR_PT") Then
                                localHitpattern.SurfHits.Add(New clsVWHit(op.CSVFeature))
                            ElseIf op.RoleName.StartsWith("TELRILIN_HOLE_PT") Then
                                localHitpattern.FeatHits.Add(New clsVWHit(op.CSVFeature))
                            End If
                        Next

                        ' One edge point per hole hit; with no TELRILIN_HOLE_PT pairs the result
                        ' list stays empty. HitOnFeature1 is not set on this path.
                        For ictr1 As Integer = 0 To localHitpattern.FeatHits.Count - 1
                            Dim mxVWEdgePoint As New ProcessINSFile.VWLochmessung.clsVWEdgePoint
                            Dim curFeatHit As ProcessINSFile.VWLochmessung.clsVWHit = localHitpattern.FeatHits(ictr1)
                            mxVWEdgePoint.HitOnFeature = curFeatHit.VP
                            mxVWEdgePoint.HitOnFeatureID = curFeatHit.ID

                            ' Surface hits are paired with hole hits by position, so the OPR must
                            ' provide at least as many TELRILIN_SUR_PT pairs as TELRILIN_HOLE_PT pairs, in
                            ' matching order.
                            Dim curSurfHit As ProcessINSFile.VWLochmessung.clsVWHit = localHitpattern.SurfHits(ictr1)
                            mxVWEdgePoint.HitOnSurface = curSurfHit.VP
                            mxVWEdgePoint.HitOnSurfaceID = curSurfHit.ID

                            ' The feature touch is pulled back along its own vector by
                            ' maxPrehitAndRetract, then raised along the feature normal by
                            ' curPrehit. Example: hit (0,10,0) with vector (0,1,0), 5 and 3,
                            ' normal (0,0,1): (0,15,0), then (0,15,3).
                            theHitOnFeature = mxVWEdgePoint.HitOnFeature.Point + maxPrehitAndRetract * mxVWEdgePoint.HitOnFeature.Vector
                            theHitOnFeatureOffset = theHitOnFeature + curPrehit * VecOrient
                            ' The surface approach sits curPrehit out along the surface hit's own
                            ' vector. Example: surface hit (0,8,0) with vector (0,0,1) and
                            ' curPrehit 3 gives (0,8,3).
                            theMoveToMeasureSurfaceHit = mxVWEdgePoint.HitOnSurface.Point + curPrehit * mxVWEdgePoint.HitOnSurface.Vector

                            ' Copies are stored, not the working variables that the next iteration
                            ' reuses.
                            mxVWEdgePoint.MoveToMeasureSurfaceHit = theMoveToMeasureSurfaceHit.Clone
                            mxVWEdgePoint.MoveBetweenSurfaceAndFeatureHit = theHitOnFeatureOffset.Clone
                            r_VWEdgePoints.Add(mxVWEdgePoint)
                            If 0 = 1 Then
                                Schreibe_AutoVectorFeature(curCSVFeature, cmd, mxVWEdgePoint.MoveBetweenSurfaceAndFeatureHit.X, mxVWEdgePoint.MoveBetweenSurfaceAndFeatureHit.Y, mxVWEdgePoint.MoveBetweenSurfaceAndFeatureHit.Z, 0, 0, 1, "<Current Alignment>", Nothing)
                            End If
                        Next
                    End If

            End Select


            ' The calculated-hit loop runs only when the markup path did not build the edge
            ' points, so a feature never gets both sets.
            If Not MarkUpOPRZiehVektor Then
                ' One edge point per entry of FeatHitsCALC, in list order. On the CAD path each
                ' entry's Point is overwritten during its iteration, so a second call starts from
                ' the CAD points and not from the original list.
                For Each theFeatHit As VectorPoint In localHitpattern.FeatHitsCALC
                    If 0 = 1 Then
                        Schreibe_AutoVectorFeature(curCSVFeature, cmd, theFeatHit.Point.X, theFeatHit.Point.Y, theFeatHit.Point.Z, theFeatHit.Vector.I, theFeatHit.Vector.J, theFeatHit.Vector.K, "<Current Alignment>", Nothing)
                    End If

                    '''''
                    Dim mxVWEdgePoint As New ProcessINSFile.VWLochmessung.clsVWEdgePoint

                    ' TELRILIN_HD offsets the first touch along the feature normal and the second along
                    ' the unflipped surface vector. Neither is checked against the CAD model.
                    If curMessStrategiName = "TELRILIN_HD" Then
                        ' Example: MeasurementSpace 2 and normal (0,0,1) put the first touch 2
                        ' below the listed hit. The second touch moves by the same amount along
                        ' UnflippedSurfaceVector, and both keep the listed hit's vector.
                        mxVWEdgePoint.HitOnFeature.Point = theFeatHit.Point - MeasurementSpace * VecOrient
                        mxVWEdgePoint.HitOnFeature.Vector = theFeatHit.Vector 'Normalenvektor
                        mxVWEdgePoint.HitOnFeature1.Point = theFeatHit.Point - MeasurementSpace * curCSVFeature.UnflippedSurfaceVector
                        mxVWEdgePoint.HitOnFeature1.Vector = theFeatHit.Vector 'Normalenvektor

                    ElseIf curMessStrategiName = "TELRILIN_II" Then
                        ''Vektor der von unten kommt
                        mxVWEdgePoint.HitOnFeature.Point = theFeatHit.Point - MeasurementSpace * curCSVFeature.UnflippedSurfaceVector
                        ' Together with the assignment below, TELRILIN_II gives two touches
                        ' mirrored about the listed hit along UnflippedSurfaceVector. Example:
                        ' space 1.5 gives -1.5 and +1.5. For a flipped feature the earlier sign
                        ' change swaps the two.
                        mxVWEdgePoint.HitOnFeature.Vector = theFeatHit.Vector 'Normalenvektor

                        ''Vektor der von oben kommt
                        mxVWEdgePoint.HitOnFeature1.Point = theFeatHit.Point + MeasurementSpace * curCSVFeature.UnflippedSurfaceVector
                        mxVWEdgePoint.HitOnFeature1.Vector = theFeatHit.Vector 'Normalenvektor
                    Else                        'Hitpattern Bestimmen

                        ''here the razoulte pointer is calculated
                        Dim PointOnBoundaryPlusHalfSphere As Common.Math.WAI.Point = theFeatHit.Point - 0.5 * theFeatHit.Vector + 6 * VecOrient

                        ''intersection of ray with Part
                        Dim theIntersectPnt As New Common.Math.WAI.VectorPoint
                        If 0 = 1 Then
                            Schreibe_AutoVectorFeature(curCSVFeature, cmd, PointOnBoundaryPlusHalfSphere.X, PointOnBoundaryPlusHalfSphere.Y, PointOnBoundaryPlusHalfSphere.Z, -1 * VecOrient.I, -1 * VecOrient.J, -1 * VecOrient.K, "<Current Alignment>", Nothing)
                        End If

                        ' The ray ignores surface boundaries and keeps only its first hit, so it
                        ' lands on whichever face it meets first from the raised start point.
                        Res = theCADModel.CADIntersectLine(PointOnBoundaryPlusHalfSphere.X, PointOnBoundaryPlusHalfSphere.Y, PointOnBoundaryPlusHalfSphere.Z, -1 * VecOrient.I, -1 * VecOrient.J, -1 * VecOrient.K, _CAD_GeometryFilter, ENUM_CAD_VECTOR_OPTION.CAD_VEC_CAD, ENUM_CAD_SURFACE_BOUNDARY_OPTION.CAD_DONT_USE_SURFACE_BOUNDARIES, ENUM_CAD_LINE_INTERSECT_FLAGS.CAD_LINE_INTERSECT_FIRST_ONLY, theIntersectPnt.Point.X, theIntersectPnt.Point.Y, theIntersectPnt.Point.Z, theIntersectPnt.Vector.I, theIntersectPnt.Vector.J, theIntersectPnt.Vector.K, m_CADHandle)
                        ' Any result other than 2 stops the whole feature through the Catch block.
                        If Res <> 2 Then
                            Throw New Exception("Couldn't find InterSectPoint Point 0.5 mm behind Boundary - " & curCSVFeature.CSVFeatureName & Environment.NewLine & Environment.NewLine &
                                        "Please verify that a CAD model is loaded")
                        End If
                        If 0 = 1 Then
                            'Hitpattern intersectPoint -0,5mm - HemiSphereCenter 
                            Schreibe_AutoVectorFeature(curCSVFeature, cmd, theIntersectPnt.Point.X, theIntersectPnt.Point.Y, theIntersectPnt.Point.Z, theIntersectPnt.Vector.I, theIntersectPnt.Vector.J, theIntersectPnt.Vector.K, "<Current Alignment>", Nothing)
                        End If
                        ' The intersection point is then projected onto the model with surface
                        ' boundaries respected, which gives the point and CAD normal that the rest
                        ' of this branch uses.
                        Dim PointOnCADMPartFromTheoSurface As New Common.Math.WAI.VectorPoint
                        ''WAI dropt den Hit-Point überf die Tol-ToleranceBand-Boundaries aufs Teil 
                        Res = theCADModel.CADProjectPoint(theIntersectPnt.Point.X, theIntersectPnt.Point.Y, theIntersectPnt.Point.Z, _CAD_GeometryFilter, ENUM_CAD_VECTOR_OPTION.CAD_VEC_CAD, ENUM_CAD_SURFACE_BOUNDARY_OPTION.CAD_USE_SURFACE_BOUNDARIES, PointOnCADMPartFromTheoSurface.Point.X, PointOnCADMPartFromTheoSurface.Point.Y, PointOnCADMPartFromTheoSurface.Point.Z, PointOnCADMPartFromTheoSurface.Vector.I, PointOnCADMPartFromTheoSurface.Vector.J, PointOnCADMPartFromTheoSurface.Vector.K, m_CADHandle)
                        ' As with the intersection, any result other than 2 aborts the feature.
                        If Res <> 2 Then
                            Throw New Exception("Couldn't find Dropped Boundary Point - " & curCSVFeature.CSVFeatureName & Environment.NewLine & Environment.NewLine &
                                        "Please verify that a CAD model is loaded")
                        End If

                        'Hitpattern intersectPoint -0,5mm projected back on Part-ToleranceBand-Boundaries"
                        If 0 = 1 Then
                            Schreibe_AutoVectorFeature(curCSVFeature, cmd, PointOnCADMPartFromTheoSurface.Point.X, PointOnCADMPartFromTheoSurface.Point.Y, PointOnCADMPartFromTheoSurface.Point.Z, PointOnCADMPartFromTheoSurface.Vector.I, PointOnCADMPartFromTheoSurface.Vector.J, PointOnCADMPartFromTheoSurface.Vector.K, "<Current Alignment>", Nothing)
                        End If
                        ' The plane passes through the CAD point and is square to the feature
                        ' normal. Projecting the listed hit onto it keeps the hit's position
                        ' across the feature and takes its height from the model.
                        Dim theCADPointPlane As New Plane(PointOnCADMPartFromTheoSurface.Point, m_FeatureNormalVector)
                        Dim theProjectedFeatHitToFeatureCenter As Common.Math.WAI.Point = Common.Math.WAI.Structures.Point3.ProjectPointToPlane(theFeatHit.Point, theCADPointPlane)

                        '--------------------------------------------------------
                        'Von hier wird der Vektor gesetzt
                        '--------------------------------------------------------
                        mxVWEdgePoint.HitOnFeature.Point = theProjectedFeatHitToFeatureCenter - curCSVFeature.MeasureDepth * VecOrient
                        mxVWEdgePoint.HitOnFeature.Vector = theFeatHit.Vector
                        ' The feature touch lies MeasureDepth below that plane along the normal.
                        ' Example: plane height 10, MeasureDepth 1 and normal (0,0,1) give height
                        ' 9. A negative depth moves it above the plane instead.
                        Dim curMeasureDepth As Double = curCSVFeature.MeasureDepth
                        If curCSVFeature.IsMarkedForFlipVector Then
                        End If
                        ' curMeasureDepth equals MeasureDepth, so HitOnFeature1 gets the same
                        ' point and vector as HitOnFeature on this path.
                        mxVWEdgePoint.HitOnFeature1.Point = theProjectedFeatHitToFeatureCenter - curMeasureDepth * VecOrient

                        mxVWEdgePoint.HitOnFeature1.Vector = theFeatHit.Vector
                        ' From here on the listed hit is replaced by the CAD point, so the surface
                        ' point, the spacer offset and the approach moves below start from the
                        ' model surface. In the TELRILIN_HD and TELRILIN_II branches they start from the
                        ' unprojected hit instead. Keep this line before the OrgPt and rwOrgPt
                        ' calculations.
                        theFeatHit.Point = PointOnCADMPartFromTheoSurface.Point

                    End If

                    If 0 = 1 Then
                        Dim mxHitOnFeature As Common.Math.WAI.VectorPoint = mxVWEdgePoint.HitOnFeature
                        Schreibe_AutoVectorFeature(curCSVFeature, cmd, mxHitOnFeature.Point.X, mxHitOnFeature.Point.Y, mxHitOnFeature.Point.Z, mxHitOnFeature.Vector.I, mxHitOnFeature.Vector.J, mxHitOnFeature.Vector.K, "<Current Alignment>", Nothing)
                    End If
                    ''''
                    Dim OrgPtInverseVekt As New VectorPoint
                    Dim OrgPt As Common.Math.WAI.Point
                    OrgPt = theFeatHit.Point - curCSVFeature.MeasureSpacer * theFeatHit.Vector
                    OrgPt = theFeatHit.Point - curCSVFeature.MeasureSpacer * theFeatHit.Vector + 5 * VecOrient

                    If 0 = 1 Then
                        Schreibe_AutoVectorFeature(curCSVFeature, cmd, OrgPt.X, OrgPt.Y, OrgPt.Z, VecOrient.I, VecOrient.J, VecOrient.K, "<Current Alignment>", Nothing)
                    End If
                    'Rückwärtz start point ist OrgPt
                    Dim rwOrgPt As Common.Math.WAI.Point = theFeatHit.Point - curCSVFeature.MeasureSpacer * theFeatHit.Vector + 3 * VecOrient

                    '   Vektor von rwOrgPt aus gesehen ist: -VecOrient

                    '   Der intersect Point der dabei rauskommt: InvVecPt[]
                    Res = theCADModel.CADIntersectLine(rwOrgPt.X, rwOrgPt.Y, rwOrgPt.Z, -VecOrient.I, -VecOrient.J, -VecOrient.K, _CAD_GeometryFilter, ENUM_CAD_VECTOR_OPTION.CAD_VEC_CAD, ENUM_CAD_SURFACE_BOUNDARY_OPTION.CAD_DONT_USE_SURFACE_BOUNDARIES, ENUM_CAD_LINE_INTERSECT_FLAGS.CAD_LINE_INTERSECT_FIRST_ONLY, OrgPtInverseVekt.Point.X, OrgPtInverseVekt.Point.Y, OrgPtInverseVekt.Point.Z, OrgPtInverseVekt.Vector.I, OrgPtInverseVekt.Vector.J, OrgPtInverseVekt.Vector.K, m_CADHandle)
                    ' The surface touch comes from a ray cast down the feature normal. It starts
                    ' at the hit pulled back by MeasureSpacer against its own vector and raised 3
                    ' along the normal. Example: hit (0,10,0), vector (0,1,0), spacer 2 gives a
                    ' start at (0,8,3), and the first CAD face below it becomes the surface touch.
                    ' The error message gives the hit's position in FeatHitsCALC.
                    If Res <> 2 Then
                        Throw New Exception("CADIntersectLine failed for Surfacepoint at index: " & localHitpattern.FeatHitsCALC.IndexOf(theFeatHit) & " for " & curCSVFeature.CSVFeatureName & Environment.NewLine & Environment.NewLine &
                                            "Please verify that a CAD model is loaded")
                    End If

                    ''unentschieden, ob oben nur Norm projected werden soll oder auf TolBand.Traversebene
                    OrgPtInverseVekt.Vector = Common.Math.WAI.Structures.Vektor3.GetOrthoganalProjectedVector(VecOrient, OrgPtInverseVekt.Vector).Normalize
                    ' The surface touch keeps the CAD point. Its vector is replaced by the
                    ' normalized result of GetOrthoganalProjectedVector applied to the feature
                    ' normal and the CAD normal.
                    mxVWEdgePoint.HitOnSurface = OrgPtInverseVekt
                    If 0 = 1 Then
                        Schreibe_AutoVectorFeature(curCSVFeature, cmd, OrgPtInverseVekt.Point.X, OrgPtInverseVekt.Point.Y, OrgPtInverseVekt.Point.Z, OrgPtInverseVekt.Vector.I, OrgPtInverseVekt.Vector.J, OrgPtInverseVekt.Vector.K, "<Current Alignment>", Nothing)
                    End If
                    ' Same construction as on the markup path, but from the current hit. On the
                    ' CAD path that is the CAD point, on the TELRILIN paths the listed point.
                    theHitOnFeature = theFeatHit.Point + maxPrehitAndRetract * theFeatHit.Vector
                    Dim theHitOnFeatureLine As New Common.Math.WAI.Line(theHitOnFeature, VecOrient)
                    Dim theCADPointLine As New Common.Math.WAI.Line(OrgPtInverseVekt.Point, OrgPtInverseVekt.Vector)

                    ' MoveBetweenSurfaceAndFeatureHit gets this position written into the object
                    ' the new edge point already holds.
                    theHitOnFeatureOffset = theHitOnFeature + curPrehit * VecOrient
                    ' The surface approach starts at the surface touch and goes curPrehit out
                    ' along its adjusted vector.
                    theMoveToMeasureSurfaceHit = theCADPointLine.Point + curPrehit * theCADPointLine.Vector
                    If theHitOnFeatureOffset IsNot Nothing Then
                        mxVWEdgePoint.MoveBetweenSurfaceAndFeatureHit.XYZ(theHitOnFeatureOffset.X, theHitOnFeatureOffset.Y, theHitOnFeatureOffset.Z)
                    Else
                        Throw New Exception("MPBetweenSurfaceHitAndFeatureHit at Index=" & localHitpattern.FeatHitsCALC.IndexOf(theFeatHit) & " is nothing for " & curCSVFeature.CSVFeatureName & Environment.NewLine & Environment.NewLine &
                                            "Please verify that a CAD model is loaded")
                    End If

                    If theMoveToMeasureSurfaceHit IsNot Nothing Then
                        ' A new move object is created here around the computed point, instead of
                        ' writing into an existing one.
                        mxVWEdgePoint.MoveToMeasureSurfaceHit = New ProcessINSFile.VWLochmessung.ClsMove(theMoveToMeasureSurfaceHit)
                    Else
                        Throw New Exception("MPToApproachTheSurfaceHit at Index = " & localHitpattern.FeatHitsCALC.IndexOf(theFeatHit) & " is nothing for " & curCSVFeature.CSVFeatureName & Environment.NewLine & Environment.NewLine &
                         "Please verify that a CAD model is loaded")
                    End If

                    ' The edge point is added only after all its CAD lookups succeeded; a failure
                    ' part-way through adds nothing for that hit.
                    r_VWEdgePoints.Add(mxVWEdgePoint)
                Next
            End If

            ' Each VAP hit is moved onto the CAD model and gets a new vector. This runs for every
            ' strategy, including TELRILIN_HD and TELRILIN_II.
            For Each avp As Common.ProcessINSFile.VWLochmessung.clsVWHit In localHitpattern.VapHits
                Dim theAuswertewinkel As New Common.Math.WAI.VectorPoint
                '  VecOrient, wegen der wirklichen Richtung vom Hitpoint zum HemiSphereEndPoint
                Dim PointOnBoundaryPlusHalfSphere As Common.Math.WAI.Point = avp.VP.Point + 6 * VecOrient

                Dim ShowMeHemiSphereEndPoint As Boolean = False
                ' HemiSphereEndPoint
                If ShowMeHemiSphereEndPoint Then
                    Schreibe_AutoVectorFeature(curCSVFeature, cmd, PointOnBoundaryPlusHalfSphere.X, PointOnBoundaryPlusHalfSphere.Y, PointOnBoundaryPlusHalfSphere.Z, VecOrient.I, VecOrient.J, VecOrient.K, "<Current Alignment>", Nothing)
                End If

                'Der Hemipoint The right moving Direction wird berechnet PointOnBoundaryPlusHalfSphere
                Res = theCADModel.CADIntersectLine(PointOnBoundaryPlusHalfSphere.X, PointOnBoundaryPlusHalfSphere.Y, PointOnBoundaryPlusHalfSphere.Z, -1 * VecOrient.I, -1 * VecOrient.J, -1 * VecOrient.K, _CAD_GeometryFilter, ENUM_CAD_VECTOR_OPTION.CAD_VEC_CAD, ENUM_CAD_SURFACE_BOUNDARY_OPTION.CAD_DONT_USE_SURFACE_BOUNDARIES, ENUM_CAD_LINE_INTERSECT_FLAGS.CAD_LINE_INTERSECT_FIRST_ONLY, theAuswertewinkel.Point.X, theAuswertewinkel.Point.Y, theAuswertewinkel.Point.Z, theAuswertewinkel.Vector.I, theAuswertewinkel.Vector.J, theAuswertewinkel.Vector.K, m_CADHandle)

                'Point on Surfaces befor Prepocesing
                If Res = 2 Then
                    '' HitPoint und VapPoint aufs CadTeil projezieren Der VapVector aufs 
                    '
                    ' Die VectorpointAChse wird projiziert heißt
                    ' Punkt A wird auf das Kuugelende und Punkt B ohne Projektion zurückgegeben
                    'Die  Vap.A  muss noch originalisiert werden.
                    'Testen mit Schleifen oder Cylinder oder Kuge
                    theAuswertewinkel.Vector = Common.Math.WAI.Structures.Vektor3.GetOrthoganalProjectedVector(avp.VP.Vector, theAuswertewinkel.Vector).Normalize

                    If ShowMeHemiSphereEndPoint Then
                        Schreibe_AutoVectorFeature(curCSVFeature, cmd, theAuswertewinkel.Point.X, theAuswertewinkel.Point.Y, theAuswertewinkel.Point.Z, theAuswertewinkel.Vector.I, theAuswertewinkel.Vector.J, theAuswertewinkel.Vector.K, "<Current Alignment>", Nothing)
                    End If
                    ShowMeHemiSphereEndPoint = False
                    If ShowMeHemiSphereEndPoint Then
                        Schreibe_AutoVectorFeature(curCSVFeature, cmd, theAuswertewinkel.Point.X, theAuswertewinkel.Point.Y, theAuswertewinkel.Point.Z, theAuswertewinkel.Vector.I, theAuswertewinkel.Vector.J, theAuswertewinkel.Vector.K, "<Current Alignment>", Nothing)
                    End If
                    ' The VAP hit is replaced by the CAD point with its adjusted vector, so later
                    ' readers of VapHits see the model position, not the listed one.
                    avp.VP = theAuswertewinkel
                    Dim theVAPLine As New Common.Math.WAI.Line(avp.VP.Point, avp.VP.Vector)
                    Dim theApproachVAPPoint As New Common.Math.WAI.Point
                    ' The approach point is where the line through the new VAP point, along its
                    ' new vector, crosses the approach plane built from the feature center.
                    theApproachVAPPoint = Common.Math.WAI.Structures.Point3.IntersectLinePlane(theVAPLine, theFeatureApproachPlane)
                    ' MoveToApproachVAP is replaced on every VAP hit, so after the loop it holds
                    ' the point from the last VAP. With no VAP hits it keeps its earlier value.
                    localHitpattern.MoveToApproachVAP = New Common.Math.WAI.Point
                    localHitpattern.MoveToApproachVAP.XYZ(theApproachVAPPoint.X, theApproachVAPPoint.Y, theApproachVAPPoint.Z)
                Else
                    ' A VAP with no CAD face under it aborts the whole feature, even when the
                    ' strategy uses no CAD for its feature hits.
                    Throw New Exception("Couldn't find VAP for: " & curCSVFeature.CSVFeatureName & Environment.NewLine & Environment.NewLine &
                                        "Please verify that a CAD model is loaded")
                End If
            Next

            ' ?? wie Scharf ist der Vap
            For Each avector_Pnt As VectorPoint In localHitpattern.LagebestHitsCALC

                ' The slot to rewrite is found with IndexOf, which returns the first matching
                ' entry.
                Dim localIndex As Integer = localHitpattern.LagebestHitsCALC.IndexOf(avector_Pnt)

                Dim theProj_PntB_CurMeasPoint As New Common.ProcessINSFile.VWLochmessung.clsVWHit
                ' For TELRILIN_HD and TELRILIN_II the position-finding points are neither moved
                ' nor written back.
                If curMessStrategiName = "TELRILIN_HD" Then

                ElseIf curMessStrategiName = "TELRILIN_II" Then

                Else
                    Dim mPt As New VectorPoint
                    ''Gibt die Hullträgerlänge vor und die richtung um mit dem Messpunkt TP aufs Teil zu messen
                    If curCSVFeature.MeasureDepth < 0 Then
                        ' Both branches move the point by the size of MeasureDepth up the feature
                        ' normal. Example: -2 and 2 each give +2. The shifted point is stored back
                        ' into the same LagebestHitsCALC entry.
                        avector_Pnt.Point = avector_Pnt.Point - curCSVFeature.MeasureDepth * VecOrient
                    Else
                        avector_Pnt.Point = avector_Pnt.Point + curCSVFeature.MeasureDepth * VecOrient
                    End If

                    ''TP MP FP anzeigen
                    If 0 = 1 Then
                        Schreibe_AutoVectorFeature(curCSVFeature, cmd, avector_Pnt.Point.X, avector_Pnt.Point.Y, avector_Pnt.Point.Z, avector_Pnt.Vector.I, avector_Pnt.Vector.J, avector_Pnt.Vector.K, "<Current Alignment>", Nothing)
                    End If

                    'MPto Project To Surface

                    Res = theCADModel.CADProjectPoint(avector_Pnt.Point.X, avector_Pnt.Point.Y, avector_Pnt.Point.Z, _CAD_GeometryFilter, ENUM_CAD_VECTOR_OPTION.CAD_VEC_CAD, ENUM_CAD_SURFACE_BOUNDARY_OPTION.CAD_USE_SURFACE_BOUNDARIES, mPt.Point.X, mPt.Point.Y, mPt.Point.Z, mPt.Vector.I, mPt.Vector.J, mPt.Vector.K, m_CADHandle)
                    ' Any result other than 2 from the projection aborts the feature.
                    If Res <> 2 Then
                        Throw New Exception("Couldn't find Pierced Boundary Point for LageBest - " & curCSVFeature.CSVFeatureName & Environment.NewLine & Environment.NewLine &
                                            "Please verify that a CAD model is loaded")
                    End If

                    'avectorpoint zeigt den Pfad an!
                    If 0 = 1 Then
                        Schreibe_AutoVectorFeature(curCSVFeature, cmd, mPt.Point.X, mPt.Point.Y, mPt.Point.Z, mPt.Vector.I, mPt.Vector.J, mPt.Vector.K, "<Current Alignment>", Nothing)
                    End If


                    ''beschreibe das altenative Vorwärts punkteverschieben
                    ''Ebene durch Punkt auf Boundary in Lagebestimmungsrichtung
                    Dim theCADPointPlane As New Plane(mPt.Point, m_FeatureNormalVector)

                    ''projeziere Leispunkt auf genau diese Ebene mit dem Vektor
                    Dim theProjectedFeatHitToFeatureCenter As Common.Math.WAI.Point = Common.Math.WAI.Structures.Point3.ProjectPointToPlane(avector_Pnt.Point, theCADPointPlane)

                    '--------------------------------------------------------
                    'Von hier wird der Vektor gesetzt
                    '--------------------------------------------------------
                    theProj_PntB_CurMeasPoint.VP.Point = theProjectedFeatHitToFeatureCenter - curCSVFeature.MeasureDepth_LageErkennung * VecOrient
                    ' The shifted point is projected onto a plane through the CAD point, square to
                    ' the feature normal, then moved MeasureDepth_LageErkennung down the normal.
                    ' Example: plane height 10 and depth 3.5 give height 6.5. The result is
                    ' written into LagebestHits at the same index, so that list must be at least
                    ' as long as LagebestHitsCALC and in the same order.
                    theProj_PntB_CurMeasPoint.VP.Vector = avector_Pnt.Vector


                    'Den Punkt oben überchreiben in dem Array
                    localHitpattern.LagebestHits(localIndex) = theProj_PntB_CurMeasPoint

                End If

                If 0 = 1 Then
                    Schreibe_AutoVectorFeature(curCSVFeature, cmd, theProj_PntB_CurMeasPoint.VP.Point.X, theProj_PntB_CurMeasPoint.VP.Point.Y, theProj_PntB_CurMeasPoint.VP.Point.Z, theProj_PntB_CurMeasPoint.VP.Vector.I, theProj_PntB_CurMeasPoint.VP.Vector.J, theProj_PntB_CurMeasPoint.VP.Vector.K, "<Current Alignment>", Nothing)
                End If
            Next

            ' Alignment points are handled only on the CAD path.
            For Each curAlignPnt As clsVWHit In localHitpattern.AlignHits

                If curMessStrategiName = "TELRILIN_HD" Then
                ElseIf curMessStrategiName = "TELRILIN_II" Then
                Else
                    Dim kf As New Common.Math.WAI.VectorPoint
                    ' An alignment point is only replaced when a CAD point is returned. Otherwise
                    ' the original point is kept. TELRILIN_HD and TELRILIN_II leave alignment points
                    ' untouched.
                    kf = Get_HitOnFeatureFromCAD(curAlignPnt.VP, VecOrient, cmd, curCSVFeature)
                    If kf IsNot Nothing Then
                        curAlignPnt.VP = kf
                    End If
                End If
            Next


        Catch ex As Exception
            ' Errors are reported, and the message is stored on the feature as the reason it did
            ' not import. Hit-pattern points already rewritten before the failure stay rewritten.
            GenericExeptionMessage(ex, "Berechne_DieVWEdgePointsForFeatureMeasurment")
            curCSVFeature.ReasonWhyTheCSVFeatureDidntImport = ex.Message
            r_VWEdgePoints = Nothing
        End Try
        ' Nothing on failure, otherwise the list, which may be empty.
        Return r_VWEdgePoints
    End Function

    ''' <summary>
    ''' Liest Messstrategie del Feature und berechnet fehlende Punkte
    ''' </summary>
    ''' <param name="curCSVFeature"></param>
    ''' <returns></returns>
    Public Function GetFromFeature_DieVWEdgePoints(ByVal cmd As PCDLRN.Command, ByRef curCSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature) As List(Of Common.ProcessINSFile.VWLochmessung.clsVWEdgePoint)

        ' Builds one edge point per calculated feature hit and rewrites the VAP, position-finding
        ' and alignment points of the feature's hit pattern in place. For strategies other than
        ' TELRILIN_HD and TELRILIN_II every point is found on the loaded CAD model. A point that cannot be
        ' found aborts the whole feature.
        Dim r_VWEdgePoints As New List(Of Common.ProcessINSFile.VWLochmessung.clsVWEdgePoint)
        ' Apart from the markup path, the steps match the test variant: settings, approach plane,
        ' edge points, VAP, position-finding points, alignment points.
        Try
            ' Declarations
            Dim PCD As PCDLRN.Application
            Dim PP As PCDLRN.PartProgram
            ' The command's grandparent gives the part program and its CAD model; the program's
            ' grandparent gives the application for the version check.
            PP = cmd.Parent.Parent
            PCD = PP.Parent.Parent
            Dim theCADModel As PCDLRN.CadModel
            theCADModel = PP.CadModel

            Dim m_CADHandle As PCDLRN.CadHandle
            ' One empty CAD handle serves every CAD call in this run.
            m_CADHandle = theCADModel.GetEmptyCadHandle()
            Dim _CAD_GeometryFilter As PCDLRN.ENUM_CAD_GEOMETRY_FILTER_FLAGS = Get_CAD_GeometryFilter(PCD, PCDLRN.ENUM_CAD_GEOMETRY_FILTER_FLAGS.CalculatedFeatures)
            Dim Res As PCDLRN.ENUM_CAD_RESULT

            Dim curMessStrategiName As String = curCSVFeature.GetMessStrategyName

            ' Uses the shared cached radius; it is fetched only while zero, and a zero result only
            ' warns, leaving the radius term out of all offsets.
            If m_TheoProbeRad = 0 Then
                m_TheoProbeRad = Schreibe_DMISLikeToPP.GetCurrentTheoProbeRad(cmd)
                If m_TheoProbeRad = 0 Then
                    MessageBox.Show(" m_TheoProbeRad = 0", "GetFromFeature_DieVWEdgePoints", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            End If

            ' Example: 4 + 1 = 5 for the pull-back along each hit vector, and 2 + 1 = 3 for the
            ' clearance added to each approach move.
            Dim maxPrehitAndRetract As Double = GetMaximumPrehitAndRetract(cmd, curCSVFeature) + m_TheoProbeRad
            Dim curPrehit As Double = GetCurrentPrehit(cmd) + m_TheoProbeRad

            ' Example: MeasureDepth -2 on a flipped part of thickness 1.5 lifts the approach plane
            ' by 3.5; a positive MeasureDepth on an unflipped part adds nothing.
            Dim MeasDepth As Double = 0
            If curCSVFeature.MeasureDepth < 0 Then
                MeasDepth = -curCSVFeature.MeasureDepth
            End If
            If curCSVFeature.IsMarkedForFlipVector Then
                MeasDepth += curCSVFeature.Thick
            End If

            Dim theFeatureApproachPlane As New Plane(m_FeatureCenter + (GetCurrentPrehit(cmd) + m_TheoProbeRad + MeasDepth) * m_FeatureNormalVector, m_FeatureNormalVector)
            Dim VecOrient As New Vektor3
            VecOrient = m_FeatureNormalVector      'zeigt Richtung A -> B
            ' The position-finding depth is set to 3.5 on every call, overwriting whatever the
            ' feature held; the LagebestHits step below moves each point this far down the normal.
            curCSVFeature.MeasureDepth_LageErkennung = 3.5
            Dim MeasurementSpace As Double = curCSVFeature.MeasureDepth


            If curMessStrategiName = "TELRILIN_HD" Then
                If curCSVFeature.IsMarkedForFlipVector = True Then
                End If
            ElseIf curMessStrategiName = "TELRILIN_II" Then
                If curCSVFeature.IsMarkedForFlipVector = True Then
                    ' For a flipped TELRILIN_II feature the depth offset is reversed. A flipped TELRILIN_HD
                    ' feature keeps its sign.
                    MeasurementSpace = MeasurementSpace * -1
                End If
            End If

            ' The hit pattern read and rewritten below: FeatHitsCALC, VapHits, LagebestHitsCALC,
            ' LagebestHits and AlignHits.
            Dim localHitpattern As ClsVWLochMessung = curCSVFeature.Hitpattern.VWLochMessung

            ' One edge point per entry of FeatHitsCALC; an empty list gives an empty result. There
            ' is no markup path here, so OPR pairs are not consulted.
            For Each theFeatHit As VectorPoint In localHitpattern.FeatHitsCALC
                If 0 = 1 Then
                    Schreibe_AutoVectorFeature(curCSVFeature, cmd, theFeatHit.Point.X, theFeatHit.Point.Y, theFeatHit.Point.Z, theFeatHit.Vector.I, theFeatHit.Vector.J, theFeatHit.Vector.K, "<Current Alignment>", Nothing)
                End If
                'Punkt nch oben oder unten Versetzten 

                Dim mxVWEdgePoint As New ProcessINSFile.VWLochmessung.clsVWEdgePoint

                ' TELRILIN_HD offsets the first touch along the feature normal and the second along the
                ' unflipped surface vector. Neither uses the CAD model.
                If curMessStrategiName = "TELRILIN_HD" Then
                    mxVWEdgePoint.HitOnFeature.Point = theFeatHit.Point - MeasurementSpace * VecOrient
                    ' Example: MeasurementSpace 2 and normal (0,0,1) put the first touch 2 below
                    ' the listed hit; the second touch moves by the same amount along
                    ' UnflippedSurfaceVector.
                    mxVWEdgePoint.HitOnFeature.Vector = theFeatHit.Vector 'Normalenvektor
                    mxVWEdgePoint.HitOnFeature1.Point = theFeatHit.Point - MeasurementSpace * curCSVFeature.UnflippedSurfaceVector
                    mxVWEdgePoint.HitOnFeature1.Vector = theFeatHit.Vector 'Normalenvektor

                ElseIf curMessStrategiName = "TELRILIN_II" Then
                    ''Vektor der von unten kommt
                    mxVWEdgePoint.HitOnFeature.Point = theFeatHit.Point - MeasurementSpace * curCSVFeature.UnflippedSurfaceVector
                    ' The two TELRILIN_II touches mirror each other about the listed hit along
                    ' UnflippedSurfaceVector, and the flip handling above swaps them.
                    mxVWEdgePoint.HitOnFeature.Vector = theFeatHit.Vector 'Normalenvektor

                    ''Vektor der von oben kommt
                    mxVWEdgePoint.HitOnFeature1.Point = theFeatHit.Point + MeasurementSpace * curCSVFeature.UnflippedSurfaceVector
                    mxVWEdgePoint.HitOnFeature1.Vector = theFeatHit.Vector 'Normalenvektor
                Else
                    'weiter Prob des Punkts on boundar plus halb sphärenkugel
                    'hier Verschieben + halbe Sphärenkugel 0.5*aVektor+6*VecOrient
                    Dim PointOnBoundaryPlusHalfSphere As Common.Math.WAI.Point = theFeatHit.Point - 0.5 * theFeatHit.Vector + 6 * VecOrient

                    'Die Leitlinie für den Tastweg das normale Messen wird berechnet
                    Dim theIntersectPnt As New Common.Math.WAI.VectorPoint
                    If 0 = 1 Then
                        Schreibe_AutoVectorFeature(curCSVFeature, cmd, PointOnBoundaryPlusHalfSphere.X, PointOnBoundaryPlusHalfSphere.Y, PointOnBoundaryPlusHalfSphere.Z, -VecOrient.I, -VecOrient.J, -VecOrient.K, "<Current Alignment>", Nothing)
                    End If

                    ' The ray starts 0.5 back against the hit vector and 6 up the normal, runs
                    ' down the normal, ignores surface boundaries and keeps only the first CAD
                    ' face it meets.
                    Res = theCADModel.CADIntersectLine(PointOnBoundaryPlusHalfSphere.X, PointOnBoundaryPlusHalfSphere.Y, PointOnBoundaryPlusHalfSphere.Z, -1 * VecOrient.I, -1 * VecOrient.J, -1 * VecOrient.K, _CAD_GeometryFilter, ENUM_CAD_VECTOR_OPTION.CAD_VEC_CAD, ENUM_CAD_SURFACE_BOUNDARY_OPTION.CAD_DONT_USE_SURFACE_BOUNDARIES, ENUM_CAD_LINE_INTERSECT_FLAGS.CAD_LINE_INTERSECT_FIRST_ONLY, theIntersectPnt.Point.X, theIntersectPnt.Point.Y, theIntersectPnt.Point.Z, theIntersectPnt.Vector.I, theIntersectPnt.Vector.J, theIntersectPnt.Vector.K, m_CADHandle)

                    ' Any result other than 2 aborts the feature.
                    If Res <> 2 Then
                        Throw New Exception("Berechne_DieVWEdgePointsForLochBlauMeasurment - Couldn't find InterSectPoint Point 0.5 mm behind Boundary " & curCSVFeature.CSVFeatureName)
                    End If
                    If 0 = 1 Then
                        Schreibe_AutoVectorFeature(curCSVFeature, cmd, theIntersectPnt.Point.X, theIntersectPnt.Point.Y, theIntersectPnt.Point.Z, theIntersectPnt.Vector.I, theIntersectPnt.Vector.J, theIntersectPnt.Vector.K, "<Current Alignment>", Nothing)
                    End If

                    ' The intersection point is projected onto the model with surface boundaries
                    ' respected, giving the point and normal used below.
                    Dim PointOnCADMPartFromTheoSurface As New Common.Math.WAI.VectorPoint
                    ''WAI dropt den Hitpoint auf die Boundaries
                    Res = theCADModel.CADProjectPoint(theIntersectPnt.Point.X, theIntersectPnt.Point.Y, theIntersectPnt.Point.Z, _CAD_GeometryFilter, ENUM_CAD_VECTOR_OPTION.CAD_VEC_CAD, ENUM_CAD_SURFACE_BOUNDARY_OPTION.CAD_USE_SURFACE_BOUNDARIES, PointOnCADMPartFromTheoSurface.Point.X, PointOnCADMPartFromTheoSurface.Point.Y, PointOnCADMPartFromTheoSurface.Point.Z, PointOnCADMPartFromTheoSurface.Vector.I, PointOnCADMPartFromTheoSurface.Vector.J, PointOnCADMPartFromTheoSurface.Vector.K, m_CADHandle)
                    If Res <> 2 Then
                        Throw New Exception("Berechne_DieVWEdgePointsForLochBlauMeasurment - Couldn't find Dropped Boundary Point for " & curCSVFeature.CSVFeatureName)
                    End If
                    If 0 = 1 Then
                        Schreibe_AutoVectorFeature(curCSVFeature, cmd, PointOnCADMPartFromTheoSurface.Point.X, PointOnCADMPartFromTheoSurface.Point.Y, PointOnCADMPartFromTheoSurface.Point.Z, PointOnCADMPartFromTheoSurface.Vector.I, PointOnCADMPartFromTheoSurface.Vector.J, PointOnCADMPartFromTheoSurface.Vector.K, "<Current Alignment>", Nothing)
                    End If

                    'Ebene durch diesen Punkt mit orientirung der Ebene etablieren
                    Dim theCADPointPlane As New Plane(PointOnCADMPartFromTheoSurface.Point, m_FeatureNormalVector)

                    'Punkt von der Ebene radial auf die line projeckzieren
                    Dim theProjectedFeatHitToFeatureCenter As Common.Math.WAI.Point = Common.Math.WAI.Structures.Point3.ProjectPointToPlane(theFeatHit.Point, theCADPointPlane)

                    '--------------------------------------------------------
                    'Von hier wird der Vektor gesetzt
                    '--------------------------------------------------------
                    mxVWEdgePoint.HitOnFeature.Point = theProjectedFeatHitToFeatureCenter - curCSVFeature.MeasureDepth * VecOrient
                    ' The feature touch lies MeasureDepth below the plane through the CAD point.
                    ' Example: plane height 10 and MeasureDepth 1 give height 9.
                    mxVWEdgePoint.HitOnFeature.Vector = theFeatHit.Vector
                    Dim curMeasureDepth As Double = curCSVFeature.MeasureDepth
                    If curCSVFeature.IsMarkedForFlipVector Then
                    End If
                    ' With curMeasureDepth equal to MeasureDepth, HitOnFeature1 ends up identical
                    ' to HitOnFeature on this path.
                    mxVWEdgePoint.HitOnFeature1.Point = theProjectedFeatHitToFeatureCenter - curMeasureDepth * VecOrient

                    mxVWEdgePoint.HitOnFeature1.Vector = theFeatHit.Vector
                    ' From here on the listed hit is replaced by the CAD point, so the surface
                    ' point and both approach moves below start from the model surface. In the
                    ' TELRILIN_HD and TELRILIN_II branches they still start from the listed hit. This line
                    ' must stay before rwOrgPt is built.
                    theFeatHit.Point = PointOnCADMPartFromTheoSurface.Point

                End If

                If 0 = 1 Then
                    Dim mxHitOnFeature As Common.Math.WAI.VectorPoint = mxVWEdgePoint.HitOnFeature
                    Schreibe_AutoVectorFeature(curCSVFeature, cmd, mxHitOnFeature.Point.X, mxHitOnFeature.Point.Y, mxHitOnFeature.Point.Z, mxHitOnFeature.Vector.I, mxHitOnFeature.Vector.J, mxHitOnFeature.Vector.K, "<Current Alignment>", Nothing)
                End If
                ''''
                Dim OrgPtInverseVekt As New VectorPoint
                Dim OrgPt As Common.Math.WAI.Point
                OrgPt = theFeatHit.Point - curCSVFeature.MeasureSpacer * theFeatHit.Vector
                OrgPt = theFeatHit.Point - curCSVFeature.MeasureSpacer * theFeatHit.Vector + 5 * VecOrient

                If 1 = 0 Then
                    Schreibe_AutoVectorFeature(curCSVFeature, cmd, OrgPt.X, OrgPt.Y, OrgPt.Z, VecOrient.I, VecOrient.J, VecOrient.K, "<Current Alignment>", Nothing)
                End If

                ' Start of the downward ray for the surface touch: the hit pulled back by
                ' MeasureSpacer against its vector, then raised 3 along the normal. Example: hit
                ' (0,10,0), vector (0,1,0), spacer 2 gives (0,8,3).
                Dim rwOrgPt As Common.Math.WAI.Point = theFeatHit.Point - curCSVFeature.MeasureSpacer * theFeatHit.Vector + 3 * VecOrient


                ' The first CAD face under rwOrgPt along the normal becomes the surface touch.
                Res = theCADModel.CADIntersectLine(rwOrgPt.X, rwOrgPt.Y, rwOrgPt.Z, -VecOrient.I, -VecOrient.J, -VecOrient.K, _CAD_GeometryFilter, ENUM_CAD_VECTOR_OPTION.CAD_VEC_CAD, ENUM_CAD_SURFACE_BOUNDARY_OPTION.CAD_DONT_USE_SURFACE_BOUNDARIES, ENUM_CAD_LINE_INTERSECT_FLAGS.CAD_LINE_INTERSECT_FIRST_ONLY, OrgPtInverseVekt.Point.X, OrgPtInverseVekt.Point.Y, OrgPtInverseVekt.Point.Z, OrgPtInverseVekt.Vector.I, OrgPtInverseVekt.Vector.J, OrgPtInverseVekt.Vector.K, m_CADHandle)

                ' The message gives the hit's position in FeatHitsCALC.
                If Res <> 2 Then
                    Throw New Exception("Berechne_DieVWEdgePointsForLochBlauMeasurment - CADIntersectLine failed for Surfacepoint at index: " & localHitpattern.FeatHitsCALC.IndexOf(theFeatHit) & " for " & curCSVFeature.CSVFeatureName)
                End If

                ''unentschieden, ob oben nur Norm projected werden soll oder auf TolBand.Traversebene
                OrgPtInverseVekt.Vector = Common.Math.WAI.Structures.Vektor3.GetOrthoganalProjectedVector(VecOrient, OrgPtInverseVekt.Vector).Normalize
                ' The surface touch keeps the CAD point and the vector adjusted against the
                ' feature normal.
                mxVWEdgePoint.HitOnSurface = OrgPtInverseVekt
                If 0 = 1 Then
                    Schreibe_AutoVectorFeature(curCSVFeature, cmd, OrgPtInverseVekt.Point.X, OrgPtInverseVekt.Point.Y, OrgPtInverseVekt.Point.Z, OrgPtInverseVekt.Vector.I, OrgPtInverseVekt.Vector.J, OrgPtInverseVekt.Vector.K, "<Current Alignment>", Nothing)
                End If

                ' Example: hit (0,10,0), vector (0,1,0) and pull-back 5 give (0,15,0); adding
                ' curPrehit 3 along normal (0,0,1) gives the move point (0,15,3).
                Dim theHitOnFeature As Common.Math.WAI.Point = theFeatHit.Point + maxPrehitAndRetract * theFeatHit.Vector
                Dim theHitOnFeatureLine As New Common.Math.WAI.Line(theHitOnFeature, VecOrient)
                Dim theCADPointLine As New Common.Math.WAI.Line(OrgPtInverseVekt.Point, OrgPtInverseVekt.Vector)
                Dim theHitOnFeatureOffset As New Common.Math.WAI.Point
                Dim theMoveToMeasureSurfaceHit As New Common.Math.WAI.Point
                theHitOnFeatureOffset = theHitOnFeature + curPrehit * VecOrient
                ' The surface approach is the surface touch moved curPrehit out along its adjusted
                ' vector.
                theMoveToMeasureSurfaceHit = theCADPointLine.Point + curPrehit * theCADPointLine.Vector

                If theHitOnFeatureOffset IsNot Nothing Then
                    mxVWEdgePoint.MoveBetweenSurfaceAndFeatureHit.XYZ(theHitOnFeatureOffset.X, theHitOnFeatureOffset.Y, theHitOnFeatureOffset.Z)
                Else
                    Throw New Exception("Berechne_DieVWEdgePointsForLochBlauMeasurment - MPBetweenSurfaceHitAndFeatureHit at Index=" & localHitpattern.FeatHitsCALC.IndexOf(theFeatHit) & " is nothing for " & curCSVFeature.CSVFeatureName)
                End If
                If theMoveToMeasureSurfaceHit IsNot Nothing Then
                    ' Written into the move object the new edge point already holds, which must
                    ' therefore exist when the edge point is created.
                    mxVWEdgePoint.MoveToMeasureSurfaceHit.XYZ(theMoveToMeasureSurfaceHit.X, theMoveToMeasureSurfaceHit.Y, theMoveToMeasureSurfaceHit.Z)
                Else
                    Throw New Exception("Berechne_DieVWEdgePointsForLochBlauMeasurment - MPToApproachTheSurfaceHit at Index=" & localHitpattern.FeatHitsCALC.IndexOf(theFeatHit) & " is nothing for " & curCSVFeature.CSVFeatureName)
                End If

                ' Added only after every lookup for this hit succeeded.
                r_VWEdgePoints.Add(mxVWEdgePoint)
            Next

            ' Runs for every strategy: each VAP hit is replaced by the CAD face below it, and its
            ' approach point is taken from the approach plane.
            For Each avp As Common.ProcessINSFile.VWLochmessung.clsVWHit In localHitpattern.VapHits
                Dim theAuswertewinkel As New Common.Math.WAI.VectorPoint
                ' Start 6 up the normal, so the downward ray finds the CAD face under the VAP.
                Dim PointOnBoundaryPlusHalfSphere As Common.Math.WAI.Point = avp.VP.Point + 6 * VecOrient

                Res = theCADModel.CADIntersectLine(PointOnBoundaryPlusHalfSphere.X, PointOnBoundaryPlusHalfSphere.Y, PointOnBoundaryPlusHalfSphere.Z, -1 * VecOrient.I, -1 * VecOrient.J, -1 * VecOrient.K, _CAD_GeometryFilter, ENUM_CAD_VECTOR_OPTION.CAD_VEC_CAD, ENUM_CAD_SURFACE_BOUNDARY_OPTION.CAD_DONT_USE_SURFACE_BOUNDARIES, ENUM_CAD_LINE_INTERSECT_FLAGS.CAD_LINE_INTERSECT_FIRST_ONLY, theAuswertewinkel.Point.X, theAuswertewinkel.Point.Y, theAuswertewinkel.Point.Z, theAuswertewinkel.Vector.I, theAuswertewinkel.Vector.J, theAuswertewinkel.Vector.K, m_CADHandle)
                If Res = 2 Then
                    '' HitPoint und VapPoint aufs CadTeil projezieren Der VapVector aufs 
                    '
                    ' Die VectorpointAChse wird projiziert heißt
                    ' Punkt A wird auf das Kuugelende und Punkt B ohne Projektion zurückgegeben
                    'Die  Vap.A  muss noch originalisiert werden.
                    'Testen mit Schleifen oder Cylinder oder Kuge
                    theAuswertewinkel.Vector = Common.Math.WAI.Structures.Vektor3.GetOrthoganalProjectedVector(avp.VP.Vector, theAuswertewinkel.Vector).Normalize
                    If 0 = 1 Then
                        Schreibe_AutoVectorFeature(curCSVFeature, cmd, theAuswertewinkel.Point.X, theAuswertewinkel.Point.Y, theAuswertewinkel.Point.Z, theAuswertewinkel.Vector.I, theAuswertewinkel.Vector.J, theAuswertewinkel.Vector.K, "<Current Alignment>", Nothing)

                        Schreibe_AutoVectorFeature(curCSVFeature, cmd, theAuswertewinkel.Point.X, theAuswertewinkel.Point.Y, theAuswertewinkel.Point.Z, theAuswertewinkel.Vector.I, theAuswertewinkel.Vector.J, theAuswertewinkel.Vector.K, "<Current Alignment>", Nothing)

                    End If
                    ' The VAP entry now holds the CAD point with the adjusted vector.
                    avp.VP = theAuswertewinkel
                    Dim theVAPLine As New Common.Math.WAI.Line(avp.VP.Point, avp.VP.Vector)
                    Dim theApproachVAPPoint As New Common.Math.WAI.Point
                    ' Where the VAP line meets the approach plane gives the approach move.
                    theApproachVAPPoint = Common.Math.WAI.Structures.Point3.IntersectLinePlane(theVAPLine, theFeatureApproachPlane)
                    ' Overwritten for each VAP hit, so only the last one's approach point remains;
                    ' with no VAP hits the earlier value stays.
                    localHitpattern.MoveToApproachVAP = New Common.Math.WAI.Point
                    localHitpattern.MoveToApproachVAP.XYZ(theApproachVAPPoint.X, theApproachVAPPoint.Y, theApproachVAPPoint.Z)
                Else
                    ' A VAP with no CAD face aborts the feature, whatever the strategy.
                    Throw New Exception("Couldn't find VAP for: " & curCSVFeature.CSVFeatureName)
                End If
            Next

            ' ?? wie Scharf ist der Vap
            Dim localIndex As Integer
            ' Position-finding points are rewritten only on the CAD path; TELRILIN_HD and
            ' TELRILIN_II leave both lists as they are.
            For Each avector_Pnt As VectorPoint In localHitpattern.LagebestHitsCALC

                ' IndexOf gives the first matching entry, and that index is used for the write
                ' into LagebestHits.
                localIndex = localHitpattern.LagebestHitsCALC.IndexOf(avector_Pnt)

                Dim theProj_PntB_CurMeasPoint As New Common.ProcessINSFile.VWLochmessung.clsVWHit

                If curMessStrategiName = "TELRILIN_HD" Then

                ElseIf curMessStrategiName = "TELRILIN_II" Then

                Else
                    Dim mPt As New VectorPoint
                    ' Both branches raise the point by the size of MeasureDepth; -2 and 2 each
                    ' give +2. The shifted point stays in LagebestHitsCALC.
                    If curCSVFeature.MeasureDepth < 0 Then
                        avector_Pnt.Point = avector_Pnt.Point - curCSVFeature.MeasureDepth * VecOrient
                    Else
                        avector_Pnt.Point = avector_Pnt.Point + curCSVFeature.MeasureDepth * VecOrient
                    End If

                    If 0 = 1 Then
                        Schreibe_AutoVectorFeature(curCSVFeature, cmd, avector_Pnt.Point.X, avector_Pnt.Point.Y, avector_Pnt.Point.Z, avector_Pnt.Vector.I, avector_Pnt.Vector.J, avector_Pnt.Vector.K, "<Current Alignment>", Nothing)
                    End If

                    'MPto Project To Surface

                    Res = theCADModel.CADProjectPoint(avector_Pnt.Point.X, avector_Pnt.Point.Y, avector_Pnt.Point.Z, _CAD_GeometryFilter, ENUM_CAD_VECTOR_OPTION.CAD_VEC_CAD, ENUM_CAD_SURFACE_BOUNDARY_OPTION.CAD_USE_SURFACE_BOUNDARIES, mPt.Point.X, mPt.Point.Y, mPt.Point.Z, mPt.Vector.I, mPt.Vector.J, mPt.Vector.K, m_CADHandle)
                    ' Any result other than 2 from projecting the shifted point aborts the
                    ' feature.
                    If Res <> 2 Then
                        Throw New Exception("Berechne_DieVWEdgePointsForLochBlauMeasurment - Couldn't find Pierced Boundary Point for LageBest" & curCSVFeature.CSVFeatureName)
                    End If
                    If 0 = 1 Then
                        Schreibe_AutoVectorFeature(curCSVFeature, cmd, mPt.Point.X, mPt.Point.Y, mPt.Point.Z, mPt.Vector.I, mPt.Vector.J, mPt.Vector.K, "<Current Alignment>", Nothing)
                    End If
                    ''Ebene durch Punkt auf Boundary in Lagebestimmungsrichtung
                    Dim theCADPointPlane As New Plane(mPt.Point, m_FeatureNormalVector)

                    ''projeziere Leispunkt auf genau diese Ebene mit dem Vektor
                    Dim theProjectedFeatHitToFeatureCenter As Common.Math.WAI.Point = Common.Math.WAI.Structures.Point3.ProjectPointToPlane(avector_Pnt.Point, theCADPointPlane)

                    '--------------------------------------------------------
                    'Von hier wird der Vektor gesetzt
                    '--------------------------------------------------------
                    theProj_PntB_CurMeasPoint.VP.Point = theProjectedFeatHitToFeatureCenter - curCSVFeature.MeasureDepth_LageErkennung * VecOrient
                    ' The point lies 3.5 (the value set above) below the plane through the CAD
                    ' point. Example: plane height 10 gives 6.5. Its vector is copied from the
                    ' calculated point.
                    theProj_PntB_CurMeasPoint.VP.Vector = avector_Pnt.Vector
                    ' LagebestHits must have an entry at every index of LagebestHitsCALC, in the
                    ' same order.
                    localHitpattern.LagebestHits(localIndex) = theProj_PntB_CurMeasPoint

                End If

                If 0 = 1 Then
                    Schreibe_AutoVectorFeature(curCSVFeature, cmd, theProj_PntB_CurMeasPoint.VP.Point.X, theProj_PntB_CurMeasPoint.VP.Point.Y, theProj_PntB_CurMeasPoint.VP.Point.Z, theProj_PntB_CurMeasPoint.VP.Vector.I, theProj_PntB_CurMeasPoint.VP.Vector.J, theProj_PntB_CurMeasPoint.VP.Vector.K, "<Current Alignment>", Nothing)
                End If

            Next

            ' Alignment points are looked up on the CAD model only for strategies other than
            ' TELRILIN_HD and TELRILIN_II.
            For Each curAlignPnt As clsVWHit In localHitpattern.AlignHits

                If curMessStrategiName = "TELRILIN_HD" Then
                ElseIf curMessStrategiName = "TELRILIN_II" Then
                Else
                    Dim kf As New Common.Math.WAI.VectorPoint
                    ' The alignment point is replaced only when a CAD point comes back. Otherwise
                    ' it stays as given. TELRILIN_HD and TELRILIN_II leave it untouched.
                    kf = Get_HitOnFeatureFromCAD(curAlignPnt.VP, VecOrient, cmd, curCSVFeature)
                    If kf IsNot Nothing Then
                        curAlignPnt.VP = kf
                    End If
                End If
            Next


        Catch ex As Exception
            ' The error is reported, and its message becomes the feature's import failure reason.
            ' Points rewritten before the error keep their new values.
            GenericExeptionMessage(ex, "Berechne_DieVWEdgePointsForFeatureMeasurment")
            curCSVFeature.ReasonWhyTheCSVFeatureDidntImport = ex.Message
            r_VWEdgePoints = Nothing
        End Try
        ' The list of edge points, or Nothing after a failure.
        Return r_VWEdgePoints
    End Function

    ''' <summary>
    ''' Returns the CAD geometry filter to use with the running application. Only CalculatedFeatures
    ''' is ever changed, and only for older versions.
    ''' </summary>
    Public Function Get_CAD_GeometryFilter(ByVal PCD As PCDLRN.Application, ByVal _CAD_GeometryFilter As PCDLRN.ENUM_CAD_GEOMETRY_FILTER_FLAGS) As PCDLRN.ENUM_CAD_GEOMETRY_FILTER_FLAGS
        ' The requested flag is the default result, so any other flag, or a failed version query,
        ' passes through unchanged.
        Dim r_GeometryFilter As PCDLRN.ENUM_CAD_GEOMETRY_FILTER_FLAGS = _CAD_GeometryFilter
        Try
            Dim majorVersion As Integer = PCD.MajorVersion
            Dim minorVersion As Integer = PCD.MinorVersion
            ' Example: version 9.x or exactly 10.0 swaps the flag; 10.1 and any later version keep
            ' it.
            If majorVersion < 10 Or (majorVersion = 10 AndAlso minorVersion = 0) Then
                Select Case _CAD_GeometryFilter
                    Case PCDLRN.ENUM_CAD_GEOMETRY_FILTER_FLAGS.CalculatedFeatures
                        ' For those versions CalculatedFeatures is replaced by the raw enum value
                        ' 2.
                        r_GeometryFilter = CType(2, PCDLRN.ENUM_CAD_GEOMETRY_FILTER_FLAGS)
                End Select
            End If
        Catch ex As Exception
            ' If reading the version fails, a message is shown and the unchanged flag is returned.
            MessageBox.Show(ex.Message, "Get_CAD_GeometryFilter()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        Return r_GeometryFilter
    End Function

End Module
End Namespace
