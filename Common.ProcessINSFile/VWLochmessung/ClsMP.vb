' Turns one hole feature from the CSV input into measuring points and PCDLRN part-program
' commands. The constructor copies the feature's CAD centre, normal, orientation vector and
' alignment matrix. The Get…BoundaryPoints methods then place vector points around circles,
' hexagons, round and square slots by turning the orientation vector inside that matrix. The hit
' methods project those points along the normal onto planes held by the shared ClsVWLochMessung
' object, or pierce them through the loaded CAD model.
' IsPlungedHoleDefinedInDurchzugsrichtungFromBP or FromVap has to run before the slice and
' selection steps, because it sets IsFeatureVektorGleichDurchzugsVektor, which picks the normal or
' the flipped hit sets that SchreibeFeatureMessungFlipDependent finally writes. Most methods catch
' their own exceptions, show them in a MessageBox and return whatever result they had built so
' far.
Imports System.Windows

Namespace VWLochmessung

''' <summary>
''' Klasse ClsMP listet im Header die physikalischen Masse des Features auf,
''' die Klasse ist eine abstract Klasse.
''' Die Klasse dient der Berechnung und Speicherung der Messpunkte.
''' Es existieren die abgeleiteten Klassen ClsRundloch, ClsSackloch, ClsSchlitz, ClsRechteck.
''' </summary>
''' <remarks></remarks>
Public MustInherit Class ClsMP
    Implements ICloneable

#Region "Properties"
    Public Property VWEdgePoints As clsVWEdgePoints
    ''' <summary>
    ''' Shared measurement state: the hit methods read boundary-point sets, planes, prehit and probe
    ''' radius from this object and write their hit sets and the direction flag back into it, so
    ''' calls on ClsMP act on it in sequence and their order matters.
    ''' </summary>
    Public Property VWLochmessung As ClsVWLochMessung
    ''' <summary>
    ''' The constructor leaves this unset; it has to be assigned before
    ''' SchreibeFeatureMessungFlipDependent runs, which calls
    ''' GetCentralMoveToApproachFeatureFlipDependent on it five times.
    ''' </summary>
    Public Property Moves As ClsFeatureMoves
    Public Property SchreibeVonMPNachPCD As ClsSchreibeHitPatternForMP

    ''' <summary>
    ''' Set once in the constructor from the CAD feature vector; Get_RotatedVectorInCADRefernce maps
    ''' it to the PCDLRN plane used for rotating KS, so it decides the plane in which every
    ''' generated boundary direction is turned.
    ''' </summary>
    Public Property FeaturePCDLevelAxis As PCDLRN.ENUM_AXIS_TYPE
    ''' <summary>
    ''' The in-plane direction that the boundary-point methods rotate by their angles; the slot
    ''' methods also shift their side centres along it.
    ''' </summary>
    Public Property FeatureOrientVector As Common.Math.WAI.Vektor3
    ''' <summary>
    ''' Copied from the CAD feature vector; the hit methods use it as the direction of the lines
    ''' they intersect with the surface planes.
    ''' </summary>
    Public Property FeatureNormalVector As Common.Math.WAI.Vektor3
    ''' <summary>
    ''' Centre that every boundary-point method offsets from; it comes from the same CAD centre that
    ''' ToString prints.
    ''' </summary>
    Public Property FeatureCenter As Common.Math.WAI.Point

    Public Property CSVFeature As ProcessINSFile.ClsCSVFeature
    Public Property ID As String
    ''' <summary>
    ''' Alignment matrix passed as LocalKS into Get_RotatedVectorInCADRefernce, which rotates it and
    ''' rotates it back within each call, so it is briefly modified during every boundary-point
    ''' computation.
    ''' </summary>
    Public Property KS As PCDWrapper.ClsDmisMatrixWrapper
    'Base Durchmesser des Rundlochs oder das Mass Rechteck oder Quadratschlitz
    Public Property D As Double = Double.NaN
    'Innendurchmesser des Hexagonlochs
    Public ReadOnly Property DInnen As Double
        Get
            ' Same value as D, so the even-indexed hexagon points lie at D / 2 from the centre.
            Return D
        End Get
    End Property
    'Aussendurchmesser des Hexagonlochs
    Public Property DAussen As Double = Double.NaN

    ''' <summary>
    ''' W and L start as NaN like D; a slot or rectangle method run before they are assigned
    ''' produces NaN coordinates instead of raising an error.
    ''' </summary>
    Public Property W As Double = Double.NaN
    Public Property L As Double = Double.NaN
    ''' <summary>
    ''' The command that was current when the object was built; later methods read
    ''' CSVFeature.Cmds.CurrentCommand afresh rather than this value.
    ''' </summary>
    Public Property Cmd As PCDLRN.Command

    ''' <summary>
    ''' MemberwiseClone makes a shallow copy, so a clone shares VWLochmessung, CSVFeature, KS, Moves
    ''' and the other reference-typed properties with the original, and hit computations on the
    ''' clone change the same measurement state.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

    ''' <summary>
    ''' Set to True by CADIntersectLine whenever an exception is caught there; nothing in this class
    ''' sets it back to False, so it reports whether any CAD access failed during the object's
    ''' lifetime.
    ''' </summary>
    Public Property HasErrorsDuringAccessCAD As Boolean = False
#End Region

    ''' <summary>
    ''' Copies the feature's identity, current command, alignment matrix and CAD geometry into the
    ''' properties, then hands Me to a new ClsSchreibeHitPatternForMP after those values are set.
    ''' The ByRef parameter is only read, so the caller's variable is not changed.
    ''' </summary>
    Public Sub New(_CSVFeature As ProcessINSFile.ClsCSVFeature,
                   ByRef _VWLochmessung As ClsVWLochMessung)
        Dim CurrentMethod As String = $"{NameOf(ClsMP)} - {"Sub New()"}"
        Try

            ' MAPCD spezifische Klassen
            Me.CSVFeature = _CSVFeature
            Me.VWLochmessung = _VWLochmessung
            Me.ID = _CSVFeature.CSVFeatureName
            ' Taken from the command list's cursor at construction; if CSVFeature.Cmds is Nothing
            ' here the exception is caught below and the remaining properties stay unset.
            Me.Cmd = CSVFeature.Cmds.CurrentCommand

            'mathematische Matrix
            Me.KS = CSVFeature.AlignmentMatrix.NominalFeatureKSWrapped
            'Base Punkt
            Me.FeatureCenter = CSVFeature.MathAttibutesMTA.FeatureCenterCAD
            'um welche Achse bewegt sich MP
            Me.FeaturePCDLevelAxis = Common.Math.WAI.Structures.Vektor3.GetPCDLevelAxisForVW(CSVFeature.MathAttibutesMTA.FeatureVektorCAD, False)
            ' The same CAD vector also selects FeaturePCDLevelAxis above, so the normal and the
            ' rotation plane always come from one source.
            Me.FeatureNormalVector = CSVFeature.MathAttibutesMTA.FeatureVektorCAD
            Me.FeatureOrientVector = CSVFeature.MathAttibutesMTA.FeatureOrientVektorCAD

            'Init Klasse ClsSchreibeHitPatternForMP
            Me.SchreibeVonMPNachPCD = New ClsSchreibeHitPatternForMP(Me)

        Catch ex As Exception
            ' A failure during construction is only shown to the user; the object still exists
            ' with the properties assigned up to the failing step, and Moves, KS or
            ' SchreibeVonMPNachPCD can stay Nothing.
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Formats as "ID = &lt;ID&gt; - &lt;centre&gt;", reading the centre straight from the CSV
    ''' feature's CAD attributes rather than from FeatureCenter.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("ID = {0} - {1}", ID, CSVFeature.MathAttibutesMTA.FeatureCenterCAD)
    End Function

    ''' <summary>
    ''' Turns VectorToRotate by Angle inside the plane chosen from FeaturePCDLevelAxis. LocalKS is
    ''' rotated by Angle, the vector is transformed forward through it, LocalKS is rotated back by
    ''' -Angle, and the intermediate vector is transformed backward through the restored matrix. The
    ''' result is the input turned in that plane, expressed again in the unrotated reference. On an
    ''' exception the freshly constructed Vektor3 is returned.
    ''' </summary>
    Public Function Get_RotatedVectorInCADRefernce(LocalKS As PCDLRN.DmisMatrix,
                                             VectorToRotate As Common.Math.WAI.Vektor3,
                                             Angle As Double) As Common.Math.WAI.Vektor3
        Dim Result As New Common.Math.WAI.Vektor3
        Dim CurrentMethod As String = $"{NameOf(ClsMP)} - {NameOf(Get_RotatedVectorInCADRefernce)}"
        Try
            'rotiert Bezugskoordinatensystem um angle siehe Struktur WAI.Vektor3

            'rotate Nominal KS Local KS only
            'adjust angle, depending on Plane normal vector
            'CAD to Part only - do not rotate Point
            'back rotate KS
            'Return rotated Vector

            Dim PCDPlaneForRotateKS As PCDLRN.ENUM_PLANE_TYPE = 0 '= Rotation um Z-Achse
            ' Each of the six level axes maps to one PCDLRN plane; a value outside these six keeps
            ' plane 0 from the declaration above.
            Select Case FeaturePCDLevelAxis
                Case PCDLRN.ENUM_AXIS_TYPE.AXIS_I 'PCD LEVEL AXIS_I 90 = PLAN 4 für FIXEN
                    PCDPlaneForRotateKS = PCDLRN.ENUM_PLANE_TYPE.PLN_4
                Case PCDLRN.ENUM_AXIS_TYPE.AXIS_J 'PCD LEVEL AXIS_J 180 = PLAN 1 für FIXEN
                    PCDPlaneForRotateKS = PCDLRN.ENUM_PLANE_TYPE.PLN_1
                Case PCDLRN.ENUM_AXIS_TYPE.AXIS_K 'PCD LEVEL AXIS_K 270 = PLAN 2 für FIXEN
                    PCDPlaneForRotateKS = PCDLRN.ENUM_PLANE_TYPE.PLN_2
                Case PCDLRN.ENUM_AXIS_TYPE.AXIS_J_NEG 'PCD LEVEL AXIS_J_NEG 0 = PLAN 5
                    PCDPlaneForRotateKS = PCDLRN.ENUM_PLANE_TYPE.PLN_5
                Case PCDLRN.ENUM_AXIS_TYPE.AXIS_I_NEG
                    PCDPlaneForRotateKS = PCDLRN.ENUM_PLANE_TYPE.PLN_0
                Case PCDLRN.ENUM_AXIS_TYPE.AXIS_K_NEG
                    PCDPlaneForRotateKS = PCDLRN.ENUM_PLANE_TYPE.PLN_3
            End Select

            ' Mutates the matrix passed in, which the boundary-point methods pass as the shared KS
            ' property.
            LocalKS.RotateByAngle(Angle, PCDPlaneForRotateKS)

            Dim VectorRChandGotRotated As New Common.Math.WAI.Vektor3
            ' Forward transform through the rotated matrix applies the extra rotation to the
            ' direction.
            VectorRChandGotRotated = Transform_VectorForward_CADToPart(LocalKS, VectorToRotate)
            ' Undoing the rotation before the backward step restores LocalKS for the next angle;
            ' without it the rotations would add up, e.g. angles 90 then 180 in a loop would give
            ' 90 and 270.
            LocalKS.RotateByAngle(-Angle, PCDPlaneForRotateKS)

            ' Backward through the unrotated matrix returns the direction to the original
            ' reference, so only the net rotation by Angle remains.
            Result = Transform_VectorBackward_CADToPart(LocalKS, VectorRChandGotRotated)


        Catch ex As Exception
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return Result
    End Function

    ''' <summary>
    ''' Transforms only the IJK components, so the matrix's translation has no effect and the result
    ''' is a pure direction. curVector is ByRef but is only read.
    ''' </summary>
    Public Function Transform_VectorForward_CADToPart(curCADToPartDMISMatrix As PCDLRN.DmisMatrix,
                                                      ByRef curVector As Common.Math.WAI.Vektor3) As Common.Math.WAI.Vektor3
        Dim Result As New Common.Math.WAI.Vektor3
        Dim CurrentMethod As String = $"{NameOf(ClsMP)} - {NameOf(Transform_VectorForward_CADToPart)}"
        Try
            ' A PCDLRN PointData object is created through COM as a carrier, because the matrix
            ' transform works on PointData rather than on Vektor3.
            Dim pcdPointData As PCDLRN.PointData = CType(CreateObject("PCDLRN.PointData"), PCDLRN.PointData)
            pcdPointData.IJK(curVector.I, curVector.J, curVector.K)
            ' TRANSFORM_IJK with PLN_0 transforms the direction forward from the matrix's source
            ' frame into its target frame.
            curCADToPartDMISMatrix.TransformDataForward(pcdPointData, PCDLRN.ENUM_TRANSFORMATION_TYPES.TRANSFORM_IJK, PCDLRN.ENUM_PLANE_TYPE.PLN_0)
            Result.IJK(pcdPointData.I, pcdPointData.J, pcdPointData.K)
        Catch ex As Exception
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Counterpart of Transform_VectorForward_CADToPart using TransformDataBack; for one unchanged
    ''' matrix, forward followed by backward returns the input direction.
    ''' </summary>
    Public Function Transform_VectorBackward_CADToPart(curCADToPartDMISMatrix As PCDLRN.DmisMatrix,
                                                       ByRef curVector As Common.Math.WAI.Vektor3) As Common.Math.WAI.Vektor3
        Dim Result As New Common.Math.WAI.Vektor3
        Dim CurrentMethod As String = $"{NameOf(ClsMP)} - {NameOf(Transform_VectorBackward_CADToPart)}"
        Try
            Dim pcdPointData As PCDLRN.PointData = CType(CreateObject("PCDLRN.PointData"), PCDLRN.PointData)
            pcdPointData.IJK(curVector.I, curVector.J, curVector.K)
            curCADToPartDMISMatrix.TransformDataBack(pcdPointData, PCDLRN.ENUM_TRANSFORMATION_TYPES.TRANSFORM_IJK, PCDLRN.ENUM_PLANE_TYPE.PLN_0)
            Result.IJK(pcdPointData.I, pcdPointData.J, pcdPointData.K)
        Catch ex As Exception
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Decides from the given boundary points whether the hole's pull-through direction matches the
    ''' CAD feature vector. Hits are placed 0.1 behind each boundary point on planes 12 above and 12
    ''' below the feature centre, pierced through the CAD, and the side whose farthest hit lies
    ''' further along the hole axis wins. It sets the direction flag, IsDefinedGegenläufig,
    ''' PlungedHoleHeight and PlungedHoleSaveDistance on the shared objects and returns the flag, or
    ''' False on an exception.
    ''' </summary>
    Public Function IsPlungedHoleDefinedInDurchzugsrichtungFromBP(_BoundaryPoints As clsVectorPoints) As Boolean
        Dim Result As Boolean = False
        Dim CurrentMethod As String = $"ClsIG - {NameOf(IsPlungedHoleDefinedInDurchzugsrichtungFromVap)}"
        Try
            ' Two planes through the CAD centre with opposite normals, so the same search runs
            ' once in each direction along the feature axis.
            Dim PlaneFeature As New Common.Math.WAI.Plane(CSVFeature.MathAttibutesMTA.FeatureCenterCAD, CSVFeature.MathAttibutesMTA.FeatureVektorCAD)
            Dim PlaneFeatureFlipped As New Common.Math.WAI.Plane(CSVFeature.MathAttibutesMTA.FeatureCenterCAD, -CSVFeature.MathAttibutesMTA.FeatureVektorCAD)
            ' OffsetVerschiebung(12) shifts each plane along its own normal, so the two pierce
            ' planes lie on opposite sides of the centre.
            Dim PierceDistancePlane As Common.Math.WAI.Plane = PlaneFeature.OffsetVerschiebung(12)
            Dim PierceDistancePlaneFlipped As Common.Math.WAI.Plane = PlaneFeatureFlipped.OffsetVerschiebung(12)

            Dim HitsNullEinsInPierceDistance As New clsVWSurfaceHits(CSVFeature, PlaneFeature, "HitsNullEinsInPierceDistance")
            Dim HitsNullEinsFlippedInPierceDistance As New clsVWSurfaceHits(CSVFeature, PlaneFeatureFlipped, "HitsNullEinsFlippedInPierceDistance")

            ' Fills the two hit sets by dropping each boundary point 0.1 against its vector onto
            ' the respective pierce plane; the hit vectors are the pierce plane's normal.
            GetHitsInDistanceBehindBoundary(_BoundaryPoints, HitsNullEinsInPierceDistance, PierceDistancePlane, "HitsNullEinsInPierceDistance", 0.1)
            GetHitsInDistanceBehindBoundary(_BoundaryPoints, HitsNullEinsFlippedInPierceDistance, PierceDistancePlaneFlipped, "HitsNullEinsFlippedInPierceDistance", 0.1)

            Dim HitsNullEinsPierced As New clsVWHits(CSVFeature, PlaneFeature, "HitsNullEinsPierced")
            Dim HitsNullEinsFlippedPierced As New clsVWHits(CSVFeature, PlaneFeatureFlipped, "HitsNullEinsFlippedPierced")
            ' The two-argument overload pierces each hit through the CAD model along the reversed
            ' hit vector, replacing the local sets built above.
            HitsNullEinsPierced = PierceHitsByLine(HitsNullEinsInPierceDistance, "HitsNullEinsPierced")
            HitsNullEinsFlippedPierced = PierceHitsByLine(HitsNullEinsFlippedInPierceDistance, "HitsNullEinsFlippedPierced")

            ' Index of the pierced hit furthest from the feature centre; the same index is used
            ' for both pierced sets.
            Dim IndexMaxDistance As Integer = HitsNullEinsPierced.FindPointWithMaxDistanceToCenter(PlaneFeature.Point)
            ' Projecting the hit onto LineInSolllochRichtungCAD and subtracting the centre leaves
            ' only its offset along the hole axis, e.g. a hit projecting to centre + 3 along the
            ' axis gives a vector of length 3.
            Dim VectorToCenter As Common.Math.WAI.Point = HitsNullEinsPierced(IndexMaxDistance).Point.ProjectToLine(CSVFeature.MathAttibutesMTA.LineInSolllochRichtungCAD) - PlaneFeature.Point
            Dim VectorToCenterFlipped As Common.Math.WAI.Point = HitsNullEinsFlippedPierced(IndexMaxDistance).Point.ProjectToLine(CSVFeature.MathAttibutesMTA.LineInSolllochRichtungCAD) - PlaneFeature.Point
            Dim LengthToCenter As Double = VectorToCenter.Lenght
            Dim LengthToCenterFlipped As Double = VectorToCenterFlipped.Lenght
            ' The side with the longer axial offset is taken as the pull-through side; on equal
            ' lengths the flipped side is chosen.
            Dim LongerVector As Common.Math.WAI.Point = If(LengthToCenter > LengthToCenterFlipped, VectorToCenter, VectorToCenterFlipped)
            ' Projecting onto the plane normal reduces the offset to its component along the
            ' feature vector, whose sign tells the direction.
            Dim DurchzugsVektor As Common.Math.WAI.Vektor3 = LongerVector.ToVector.ProjectedToVector(PlaneFeature.Vector)

            ' The flag is true when the pull-through direction equals the CAD feature vector; the
            ' later slice and selection steps branch on it.
            Me.VWLochmessung.IsFeatureVektorGleichDurchzugsVektor = Common.Math.WAI.Structures.Vektor3.SindVektorenIdentisch(DurchzugsVektor, PlaneFeature.Vector)
            ' IsDefinedGegenläufig is stored as the negation, so the two values always disagree
            ' after this line.
            CSVFeature.MathAttibutesMTA.IsDefinedGegenläufig = (Not Me.VWLochmessung.IsFeatureVektorGleichDurchzugsVektor).Value
            Me.VWLochmessung.PlungedHoleHeight = LongerVector.Lenght

            Dim CurrentPrehit As Double = Me.VWLochmessung.GetCurrentPrehit(CSVFeature.Cmds.CurrentCommand)
            Dim CurrentTheoProbeRad As Double = Me.VWLochmessung.GetCurrentTheoProbeRad(CSVFeature.Cmds.CurrentCommand)
            ' Safety distance = prehit + theoretical probe radius + plunged height, e.g. 2 + 1.5 +
            ' 3 = 6.5.
            Me.VWLochmessung.PlungedHoleSaveDistance = CurrentPrehit + CurrentTheoProbeRad + LongerVector.Lenght

            Result = Me.VWLochmessung.IsFeatureVektorGleichDurchzugsVektor.Value
        Catch ex As Exception
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Same decision as IsPlungedHoleDefinedInDurchzugsrichtungFromBP, but it starts from
    ''' VWLochmessung.VapBP, publishes both pierced sets to VWHitsObservableCollection, and measures
    ''' from each set's Mittelpunkt instead of the farthest hit. Returns the direction flag, or
    ''' False on an exception.
    ''' </summary>
    Public Function IsPlungedHoleDefinedInDurchzugsrichtungFromVap() As Boolean
        Dim Result As Boolean = False
        Dim CurrentMethod As String = $"ClsIG - {NameOf(IsPlungedHoleDefinedInDurchzugsrichtungFromVap)}"
        Try
            Dim PlaneFeature As New Common.Math.WAI.Plane(CSVFeature.MathAttibutesMTA.FeatureCenterCAD, CSVFeature.MathAttibutesMTA.FeatureVektorCAD)
            Dim PlaneFeatureFlipped As New Common.Math.WAI.Plane(CSVFeature.MathAttibutesMTA.FeatureCenterCAD, -CSVFeature.MathAttibutesMTA.FeatureVektorCAD)
            Dim PierceDistancePlane As Common.Math.WAI.Plane = PlaneFeature.OffsetVerschiebung(12)
            Dim PierceDistancePlaneFlipped As Common.Math.WAI.Plane = PlaneFeatureFlipped.OffsetVerschiebung(12)

            Dim VapHitsNullEinsInPierceDistance As New clsVWSurfaceHits(CSVFeature, PlaneFeature, "VapHitsNullEinsInPierceDistance")
            Dim VapHitsNullEinsFlippedInPierceDistance As New clsVWSurfaceHits(CSVFeature, PlaneFeatureFlipped, "VapHitsNullEinsFlippedInPierceDistance")

            ' The shared VapBP points are read here, not modified, so this can run before
            ' GetVAPHits rewrites them.
            GetHitsInDistanceBehindBoundary(Me.VWLochmessung.VapBP, VapHitsNullEinsInPierceDistance, PierceDistancePlane, "VapHitsNullEinsInPierceDistance", 0.1)
            GetHitsInDistanceBehindBoundary(Me.VWLochmessung.VapBP, VapHitsNullEinsFlippedInPierceDistance, PierceDistancePlaneFlipped, "VapHitsNullEinsFlippedInPierceDistance", 0.1)

            Dim VapHitsNullEinsPierced As New clsVWHits(CSVFeature, PlaneFeature, "VapHitsNullEinsPierced")
            Dim VapHitsNullEinsFlippedPierced As New clsVWHits(CSVFeature, PlaneFeatureFlipped, "VapHitsNullEinsFlippedPierced")
            VapHitsNullEinsPierced = PierceHitsByLine(VapHitsNullEinsInPierceDistance, "VapHitsNullEinsPierced")
            VapHitsNullEinsFlippedPierced = PierceHitsByLine(VapHitsNullEinsFlippedInPierceDistance, "VapHitsNullEinsFlippedPierced")

            ' Both pierced sets are appended to the shared collection in the order normal,
            ' flipped.
            Me.VWLochmessung.VWHitsObservableCollection.Add(VapHitsNullEinsPierced)
            Me.VWLochmessung.VWHitsObservableCollection.Add(VapHitsNullEinsFlippedPierced)

            ' The centre point of each pierced set stands for that side, so single outlying hits
            ' weigh less than in the farthest-hit variant.
            Dim VectorToCenter As Common.Math.WAI.Point = VapHitsNullEinsPierced.Mittelpunkt.ProjectToLine(CSVFeature.MathAttibutesMTA.LineInSolllochRichtungCAD) - PlaneFeature.Point
            Dim VectorToCenterFlipped As Common.Math.WAI.Point = VapHitsNullEinsFlippedPierced.Mittelpunkt.ProjectToLine(CSVFeature.MathAttibutesMTA.LineInSolllochRichtungCAD) - PlaneFeature.Point
            Dim LengthToCenter As Double = VectorToCenter.Lenght
            Dim LengthToCenterFlipped As Double = VectorToCenterFlipped.Lenght
            Dim LongerVector As Common.Math.WAI.Point = If(LengthToCenter > LengthToCenterFlipped, VectorToCenter, VectorToCenterFlipped)
            Dim DurchzugsVektor As Common.Math.WAI.Vektor3 = LongerVector.ToVector.ProjectedToVector(PlaneFeature.Vector)

            Me.VWLochmessung.IsFeatureVektorGleichDurchzugsVektor = Common.Math.WAI.Structures.Vektor3.SindVektorenIdentisch(DurchzugsVektor, PlaneFeature.Vector)
            CSVFeature.MathAttibutesMTA.IsDefinedGegenläufig = (Not Me.VWLochmessung.IsFeatureVektorGleichDurchzugsVektor).Value
            Me.VWLochmessung.PlungedHoleHeight = LongerVector.Lenght

            Dim CurrentPrehit As Double = Me.VWLochmessung.GetCurrentPrehit(CSVFeature.Cmds.CurrentCommand)
            Dim CurrentTheoProbeRad As Double = Me.VWLochmessung.GetCurrentTheoProbeRad(CSVFeature.Cmds.CurrentCommand)
            Me.VWLochmessung.PlungedHoleSaveDistance = CurrentPrehit + CurrentTheoProbeRad + LongerVector.Lenght

            Result = Me.VWLochmessung.IsFeatureVektorGleichDurchzugsVektor.Value
        Catch ex As Exception
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Builds every hit set of a plunged hole in a fixed order: first the direction from
    ''' SurfHitsBP, then the Vap and surface slices, feature hits shifted from the radius run-out,
    ''' and Lagebest and Align hits picked by the direction flag. Each stage appends its sets to
    ''' VWHitsObservableCollection. Returns the direction flag, or False if an exception interrupts
    ''' the sequence.
    ''' </summary>
    Public Function IsPlungedHoleIsDefinedInDurchzugsrichtung() As Boolean
        Dim Result As Boolean = False
        Dim CurrentMethod As String = $"{NameOf(ClsMP)} - {NameOf(IsPlungedHoleIsDefinedInDurchzugsrichtung)}"
        Try
            Dim PlaneFeature As New Common.Math.WAI.Plane(CSVFeature.MathAttibutesMTA.FeatureCenterCAD, CSVFeature.MathAttibutesMTA.FeatureVektorCAD)
            Dim PlaneFeatureFlipped As New Common.Math.WAI.Plane(CSVFeature.MathAttibutesMTA.FeatureCenterCAD, -CSVFeature.MathAttibutesMTA.FeatureVektorCAD)
            Dim PierceDistancePlane As Common.Math.WAI.Plane = PlaneFeature.OffsetVerschiebung(12)
            Dim PierceDistancePlaneFlipped As Common.Math.WAI.Plane = PlaneFeatureFlipped.OffsetVerschiebung(12)

            ' Called for its side effects only: it sets IsFeatureVektorGleichDurchzugsVektor,
            ' which the slice calls and selections below need; its return value is discarded.
            IsPlungedHoleDefinedInDurchzugsrichtungFromBP(Me.VWLochmessung.SurfHitsBP)

            'Vap Hits
            Me.VWLochmessung.VapHits = GetCADSliceFromBoundaryPoints("VapHits", Me.VWLochmessung.VapHits, Me.VWLochmessung.VapHitsFlipped,
                                                                     Me.VWLochmessung.VAPHitsNullEins, Me.VWLochmessung.VAPHitsNullEinsFlipped,
                                                                     Me.VWLochmessung.VapBP, 5)
            ' The preceding slice call used distance 5 for the Vap points; the surface slice below
            ' uses 2. Each call returns its set and also writes the flipped and NullEins sets back
            ' into VWLochmessung through its ByRef arguments.
            Me.VWLochmessung.VWHitsObservableCollection.Add(Me.VWLochmessung.VapHits)
            Me.VWLochmessung.VWHitsObservableCollection.Add(Me.VWLochmessung.VapHitsFlipped)

            'Surface Hits
            Me.VWLochmessung.SurfHits = GetCADSliceFromBoundaryPoints("SurfHits", Me.VWLochmessung.SurfHits, Me.VWLochmessung.SurfHitsFlipped,
                                                                      Me.VWLochmessung.SurfHitsNullEins, Me.VWLochmessung.SurfHitsNullEinsFlipped,
                                                                      Me.VWLochmessung.SurfHitsBP, 2)
            Me.VWLochmessung.VWHitsObservableCollection.Add(Me.VWLochmessung.SurfHits)
            Me.VWLochmessung.VWHitsObservableCollection.Add(Me.VWLochmessung.SurfHitsFlipped)

            'Feature Hits
            Dim PointsOnRadienAusLauf As clsVWHits = Nothing
            ' With matching counts the surface hits already carry one radius run-out point per
            ' feature hit, so no separate feature slice is needed.
            If Me.VWLochmessung.SurfHits.Count = Me.VWLochmessung.FeatHits.Count Then
                ' Collects the run-out point of every surface hit in order, giving one target
                ' position per existing feature hit.
                PointsOnRadienAusLauf = New clsVWHits(Me.VWLochmessung.SurfHits.Select(Function(x) x.PointOnRadienauslaufForFeatureHit).ToList, CSVFeature, "PointsOnRadienAusLaufForFeature")
            Else
                ' The feature slice is computed into a local variable, so VWLochmessung.FeatHits
                ' keeps its own entries for the index-wise update below, while the NullEins and
                ' flipped feature sets are still written back into VWLochmessung.
                Dim FeatHits As clsVWHits = CType(Me.VWLochmessung.FeatHits.Clone, clsVWHits)
                FeatHits = GetCADSliceFromBoundaryPoints("FeatHits", FeatHits, Me.VWLochmessung.FeatHitsFlipped,
                                                         Me.VWLochmessung.FeatHitsNullEins, Me.VWLochmessung.FeatHitsNullEinsFlipped,
                                                         Me.VWLochmessung.FeatHitsBP, 2)
                Me.VWLochmessung.VWHitsObservableCollection.Add(Me.VWLochmessung.FeatHitsNullEins)
                PointsOnRadienAusLauf = New clsVWHits(FeatHits.Select(Function(x) x.PointOnRadienauslaufForFeatureHit).ToList, CSVFeature, "PointsOnRadienAusLaufForFeature")
            End If

            ' Feature hits sit 0.5 from the run-out along the hole axis, towards the pull-through
            ' side: for a run-out point (0,0,10) and axis (0,0,1) the flag True gives (0,0,10.5),
            ' False gives (0,0,9.5).
            Dim Offset As Double = 0.5
            If Not Me.VWLochmessung.IsFeatureVektorGleichDurchzugsVektor Then
                Offset *= -1
            End If

            ' FeatHits has to hold at least as many entries as PointsOnRadienAusLauf, because each
            ' run-out point overwrites the feature hit with the same index.
            If PointsOnRadienAusLauf IsNot Nothing Then
                For Each Hit As clsVWHit In PointsOnRadienAusLauf
                    Dim HitIndex As Integer = PointsOnRadienAusLauf.IndexOf(Hit)
                    ' IndexOf returns the first matching entry, so the target index follows the
                    ' run-out set's order.
                    Me.VWLochmessung.FeatHits(HitIndex).Point = Hit.Point + Offset * CSVFeature.MathAttibutesMTA.LineInSolllochRichtungCAD.Vector
                Next
            End If
            Me.VWLochmessung.VWHitsObservableCollection.Add(Me.VWLochmessung.FeatHits)

            'Lagebest Hits
            Dim LageHitsNullEinsInPierceDistance As New clsVWSurfaceHits(CSVFeature, PlaneFeature, "LageHitsNullEinsInPierceDistance")
            ' Both Lagebest distance sets use the unflipped PlaneFeature only as their stored
            ' plane; the points themselves land on the offset pierce planes.
            Dim LageHitsNullEinsFlippedInPierceDistance As New clsVWSurfaceHits(CSVFeature, PlaneFeature, "LageHitsNullEinsFlippedInPierceDistance")
            Dim LagebestHitsNullEins As New clsVWHits(CSVFeature, PlaneFeature, "LagebestHitsNullEins")
            Dim LagebestHitsNullEinsFlipped As New clsVWHits(CSVFeature, PlaneFeatureFlipped, "LagebestHitsNullEinsFlipped")

            ' The ID strings passed here name the individual hits, while the set IDs come from the
            ' constructors above.
            GetHitsInDistanceBehindBoundary(Me.VWLochmessung.LagebestHitsBP, LageHitsNullEinsInPierceDistance, PierceDistancePlane, "LageHitsNullEinsPierced", 0.1)
            GetHitsInDistanceBehindBoundary(Me.VWLochmessung.LagebestHitsBP, LageHitsNullEinsFlippedInPierceDistance, PierceDistancePlaneFlipped, "LageHitsNullEinsFlippedPierced", 0.1)

            ' The plane overload stores SurfPlane as the result's plane; the piercing itself goes
            ' through CADIntersectLine along each hit's reversed vector, and a missed hit makes
            ' the result Nothing.
            LagebestHitsNullEins = PierceHitsByLine(Me.VWLochmessung.SurfPlane, LageHitsNullEinsInPierceDistance, "LageHitsNullEinsPierced")
            LagebestHitsNullEinsFlipped = PierceHitsByLine(Me.VWLochmessung.SurfPlane, LageHitsNullEinsFlippedInPierceDistance, "LageHitsNullEinsFlippedPierced")
            ' The set IDs are overwritten because the plane overload names its result after the
            ' method.
            LagebestHitsNullEins.sHitsId = "LageHitsNullEinsPierced"
            LagebestHitsNullEinsFlipped.sHitsId = "LageHitsNullEinsFlippedPierced"

            ' Wrapping as clsVWSurfaceHits with a Nothing plane gives access to
            ' FeatureHitsNullFünfBelowRadienauslauf and PiercePlungedHoleFromNullEinsHits used
            ' below.
            Me.VWLochmessung.LagebestHitsNullEins = New clsVWSurfaceHits(LagebestHitsNullEins, CType(Nothing, Common.Math.WAI.Plane))
            Me.VWLochmessung.LagebestHitsNullEinsFlipped = New clsVWSurfaceHits(LagebestHitsNullEinsFlipped, CType(Nothing, Common.Math.WAI.Plane))

            ' For Lagebest, a True flag takes the flipped pierced set and False the normal one,
            ' which is the opposite pairing to GetCADSliceFromBoundaryPoints.
            If Me.VWLochmessung.IsFeatureVektorGleichDurchzugsVektor Then
                Me.VWLochmessung.LagebestHits = Me.VWLochmessung.LagebestHitsNullEinsFlipped.FeatureHitsNullFünfBelowRadienauslauf(Me.VWLochmessung, Me.VWLochmessung.LagebestHitsBP, "LagebestHits")
                Me.VWLochmessung.VWHitsObservableCollection.Add(Me.VWLochmessung.LagebestHits)
            Else
                Me.VWLochmessung.LagebestHits = Me.VWLochmessung.LagebestHitsNullEins.FeatureHitsNullFünfBelowRadienauslauf(Me.VWLochmessung, Me.VWLochmessung.LagebestHitsBP, "LagebestHits")
                Me.VWLochmessung.VWHitsObservableCollection.Add(Me.VWLochmessung.LagebestHits)
            End If

            'Align Hits
            Dim AlignHitsNullEinsInPierceDistance As New clsVWSurfaceHits(CSVFeature, PlaneFeature, "AlignHitsNullEinsInPierceDistance")
            ' Set up like the Lagebest sets; AlignSurfHits and AlignSurfHitsFlipped declared below
            ' are replaced by the stored results.
            Dim AlignHitsNullEinsFlippedInPierceDistance As New clsVWSurfaceHits(CSVFeature, PlaneFeature, "AlignHitsNullEinsFlippedInPierceDistance")
            Dim AlignHitsNullEins As New clsVWHits(CSVFeature, PlaneFeature, "AlignHitsNullEins")
            Dim AlignHitsNullEinsFlipped As New clsVWHits(CSVFeature, PlaneFeatureFlipped, "AlignHitsNullEinsFlipped")
            Dim AlignSurfHits As New clsVWHits(CSVFeature, PlaneFeature, "AlignSurfHits")
            Dim AlignSurfHitsFlipped As New clsVWHits(CSVFeature, PlaneFeature, "AlignSurfHitsFlipped")

            ' Drops the align boundary points 0.1 against their vectors onto the two pierce planes
            ' before piercing them through the CAD.
            GetHitsInDistanceBehindBoundary(Me.VWLochmessung.AlignHitsBP, AlignHitsNullEinsInPierceDistance, PierceDistancePlane, "AlignHitsNullEinsPierced", 0.1)
            GetHitsInDistanceBehindBoundary(Me.VWLochmessung.AlignHitsBP, AlignHitsNullEinsFlippedInPierceDistance, PierceDistancePlaneFlipped, "AlignHitsNullEinsFlippedPierced", 0.1)

            AlignHitsNullEins = PierceHitsByLine(Me.VWLochmessung.SurfPlane, AlignHitsNullEinsInPierceDistance, "AlignHitsNullEinsPierced")
            AlignHitsNullEinsFlipped = PierceHitsByLine(Me.VWLochmessung.SurfPlane, AlignHitsNullEinsFlippedInPierceDistance, "AlignHitsNullEinsFlippedPierced")
            AlignHitsNullEins.sHitsId = "AlignHitsNullEinsPierced"
            AlignHitsNullEinsFlipped.sHitsId = "AlignHitsNullEinsFlippedPierced"

            Me.VWLochmessung.AlignHitsNullEins = New clsVWSurfaceHits(AlignHitsNullEins, CType(Nothing, Common.Math.WAI.Plane))
            Me.VWLochmessung.AlignHitsNullEinsFlipped = New clsVWSurfaceHits(AlignHitsNullEinsFlipped, CType(Nothing, Common.Math.WAI.Plane))

            ' AlignHits come from one pierced side and AlignSurfHits from the other: True takes
            ' AlignHits from the flipped set and the surface hits from the normal set, False the
            ' reverse; the surface hits use distance 2.
            If Me.VWLochmessung.IsFeatureVektorGleichDurchzugsVektor Then
                Me.VWLochmessung.AlignHits = Me.VWLochmessung.AlignHitsNullEinsFlipped.FeatureHitsNullFünfBelowRadienauslauf(Me.VWLochmessung, Me.VWLochmessung.AlignHitsBP, "AlignHits")
                Me.VWLochmessung.VWHitsObservableCollection.Add(Me.VWLochmessung.AlignHits)
                Me.VWLochmessung.AlignSurfHits = Me.VWLochmessung.AlignHitsNullEins.PiercePlungedHoleFromNullEinsHits(Me.VWLochmessung, Me.VWLochmessung.AlignHitsBP, "AlignSurfHits", 2)
            Else
                Me.VWLochmessung.AlignHits = Me.VWLochmessung.AlignHitsNullEins.FeatureHitsNullFünfBelowRadienauslauf(Me.VWLochmessung, Me.VWLochmessung.AlignHitsBP, "AlignHits")
                Me.VWLochmessung.VWHitsObservableCollection.Add(Me.VWLochmessung.AlignHits)
                Me.VWLochmessung.AlignSurfHits = Me.VWLochmessung.AlignHitsNullEinsFlipped.PiercePlungedHoleFromNullEinsHits(Me.VWLochmessung, Me.VWLochmessung.AlignHitsBP, "AlignSurfHits", 2)
            End If
            Me.VWLochmessung.VWHitsObservableCollection.Add(Me.VWLochmessung.AlignSurfHits)
            ' The flipped surface hits are derived from the chosen AlignSurfHits, so they follow
            ' the same branch.
            Me.VWLochmessung.AlignSurfHitsFlipped = Me.VWLochmessung.AlignSurfHits.PierceFlippedHitsOnCAD(Me.VWLochmessung, "AlignSurfHitsFlipped")
            Me.VWLochmessung.VWHitsObservableCollection.Add(Me.VWLochmessung.AlignSurfHitsFlipped)

            ' If the flag is Nothing, .Value raises an exception here, which is caught and turns
            ' the result into False.
            Result = Me.VWLochmessung.IsFeatureVektorGleichDurchzugsVektor.Value
        Catch ex As Exception
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Builds one CAD-pierced slice of hits for a boundary-point set. Hits are placed 0.1 behind
    ''' each boundary point on planes 12 above and below the centre, pierced through the CAD and
    ''' stored as NullEins and NullEinsFlipped sets through the ByRef arguments.
    ''' PiercePlungedHoleFromNullEinsHits is then applied with _Distance to the set chosen by the
    ''' direction flag, and the flipped counterpart is derived from that result. It needs
    ''' IsFeatureVektorGleichDurchzugsVektor to be set by an earlier direction call.
    ''' </summary>
    Public Function GetCADSliceFromBoundaryPoints(PointsID As String,
                                                  ByRef _VWHits As clsVWHits,
                                                  ByRef _VWHitsFlipped As clsVWHits,
                                                  ByRef _PointsNullEins As clsVWSurfaceHits,
                                                  ByRef _PointsNullEinsFlipped As clsVWSurfaceHits,
                                                  _BoundaryPoints As clsVectorPoints,
                                                  _Distance As Double) As clsVWHits
        Dim Result As New clsVWHits
        Dim CurrentMethod As String = String.Format("{0} - {1}", NameOf(ClsMP), NameOf(GetCADSliceFromBoundaryPoints))
        Try
            Dim PlaneFeature As New Common.Math.WAI.Plane(CSVFeature.MathAttibutesMTA.FeatureCenterCAD, CSVFeature.MathAttibutesMTA.FeatureVektorCAD)
            Dim PlaneFeatureFlipped As New Common.Math.WAI.Plane(CSVFeature.MathAttibutesMTA.FeatureCenterCAD, -CSVFeature.MathAttibutesMTA.FeatureVektorCAD)
            Dim PierceDistancePlane As Common.Math.WAI.Plane = PlaneFeature.OffsetVerschiebung(12)
            Dim PierceDistancePlaneFlipped As Common.Math.WAI.Plane = PlaneFeatureFlipped.OffsetVerschiebung(12)

            ' IDs are built by appending suffixes to PointsID, e.g. "VapHits" gives
            ' "VapHitsNullEinsInPierceDistance", "VapHitsNullEins" and "VapHitsNullEinsFlipped".
            Dim IDNullEinsInPierceDistance As String = String.Format("{0}{1}", PointsID, "NullEinsInPierceDistance")
            Dim IDNullEinsFlippedInPierceDistance As String = String.Format("{0}{1}", PointsID, "NullEinsFlippedInPierceDistance")
            Dim IDNullEins As String = String.Format("{0}{1}", PointsID, "NullEins")
            Dim IDNullEinsFlipped As String = String.Format("{0}{1}", PointsID, "NullEinsFlipped")

            Dim HitsNullEinsInPierceDistance As New clsVWSurfaceHits(CSVFeature, PlaneFeature, IDNullEinsInPierceDistance)
            Dim HitsNullEinsFlippedInPierceDistance As New clsVWSurfaceHits(CSVFeature, PlaneFeature, IDNullEinsFlippedInPierceDistance)
            Dim HitsNullEins As New clsVWHits(CSVFeature, PlaneFeature, IDNullEins)
            Dim HitsNullEinsFlipped As New clsVWHits(CSVFeature, PlaneFeatureFlipped, IDNullEinsFlipped)
            Dim IDFlipped As String

            ' Individual hit IDs here take the NullEins names plus a 0-based index, e.g.
            ' "VapHitsNullEins_0".
            GetHitsInDistanceBehindBoundary(_BoundaryPoints, HitsNullEinsInPierceDistance, PierceDistancePlane, IDNullEins, 0.1)
            GetHitsInDistanceBehindBoundary(_BoundaryPoints, HitsNullEinsFlippedInPierceDistance, PierceDistancePlaneFlipped, IDNullEinsFlipped, 0.1)

            ' CADIntersectLine pierces each hit; a miss makes the set Nothing and the following
            ' sHitsId assignment raises an exception, which ends the method with the empty initial
            ' result.
            HitsNullEins = PierceHitsByLine(Me.VWLochmessung.SurfPlane, HitsNullEinsInPierceDistance, IDNullEins)
            HitsNullEinsFlipped = PierceHitsByLine(Me.VWLochmessung.SurfPlane, HitsNullEinsFlippedInPierceDistance, IDNullEinsFlipped)
            HitsNullEins.sHitsId = IDNullEins
            HitsNullEinsFlipped.sHitsId = IDNullEinsFlipped

            ' Written back through ByRef, so the caller's VWLochmessung properties receive the new
            ' NullEins sets even though the method returns only _VWHits.
            _PointsNullEins = New clsVWSurfaceHits(HitsNullEins, CType(Nothing, Common.Math.WAI.Plane))
            _PointsNullEinsFlipped = New clsVWSurfaceHits(HitsNullEinsFlipped, CType(Nothing, Common.Math.WAI.Plane))

            ' True pierces from the normal-side NullEins hits, False from the flipped side; a
            ' Nothing flag is treated as False by If.
            If Me.VWLochmessung.IsFeatureVektorGleichDurchzugsVektor Then
                _VWHits = _PointsNullEins.PiercePlungedHoleFromNullEinsHits(Me.VWLochmessung, _BoundaryPoints, PointsID, _Distance)
            Else
                _VWHits = _PointsNullEinsFlipped.PiercePlungedHoleFromNullEinsHits(Me.VWLochmessung, _BoundaryPoints, PointsID, _Distance)
            End If

            ' The flipped slice gets PointsID plus "Flipped", e.g. "VapHitsFlipped".
            IDFlipped = String.Format("{0}{1}", PointsID, "Flipped")
            _VWHitsFlipped = _VWHits.PierceFlippedHitsOnCAD(Me.VWLochmessung, IDFlipped)
            ' The same object is handed back through _VWHits and as the return value.
            Result = _VWHits
        Catch ex As Exception
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Result
    End Function


    ''' <summary>
    ''' Zeichenrichtung 2
    ''' Rotation eines WinkelArrays, 
    ''' wo die Punkte im Uhrzeigersinn orientiert sind.
    ''' </summary>
    ''' <param name="WinkelArray"></param>
    ''' <returns></returns>
    Public Function GetFeatureBoundaryPointsForCircle(WinkelArray As Double()) As clsVectorPoints
        ' One point per angle on a circle of diameter D around FeatureCenter, its vector pointing
        ' back towards the centre. With D = 10 and angles 0 and 90, the points lie 5 from the
        ' centre along the orientation vector and along that vector turned by 90. An empty angle
        ' array gives an empty set.
        Dim Result As New clsVectorPoints
        Dim CurrentMethod As String = $"{NameOf(ClsMP)} - {NameOf(GetFeatureBoundaryPointsForCircle)}"
        Try
            'WAI.Vektor fest
            'rotiert Bezugskoordinatensystem um angle siehe Struktur WAI.Vektor3
            '-> Durchmesser

            Dim RotatedVectorInRChand As New Common.Math.WAI.Vektor3
            Dim RotatedPointOnCircle As New Common.Math.WAI.Point
            For Each Angle In WinkelArray
                RotatedVectorInRChand = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, Angle)
                ' Radius is D / 2, so a D left at NaN makes every point NaN.
                RotatedPointOnCircle = New Common.Math.WAI.Point(FeatureCenter + D / 2 * RotatedVectorInRChand)
                ' Negating the radial direction makes each vector point inwards, which separates
                ' feature boundary points from the surface points of
                ' GetSurfaceBoundaryPointsForCircle.
                Result.Add(New Common.Math.WAI.VectorPoint(RotatedPointOnCircle, -RotatedVectorInRChand))
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Zeichenrichtung 2
    ''' Rotation eines WinkelArrays, 
    ''' wo die Punkte im Uhrzeigersinn orientiert sind.
    ''' </summary>
    ''' <param name="WinkelArray"></param>
    ''' <returns></returns>
    Public Function GetFeatureBoundaryPointsForHexagon(WinkelArray As Double()) As clsVectorPoints
        ' Like GetFeatureBoundaryPointsForCircle, but the radius alternates by position in
        ' WinkelArray between DInnen / 2 and DAussen / 2, and the vectors point inwards.
        Dim Result As New clsVectorPoints
        Dim CurrentMethod As String = $"{NameOf(ClsMP)} - {NameOf(GetFeatureBoundaryPointsForHexagon)}"
        Try
            'WAI.Vektor fest
            'rotiert Bezugskoordinatensystem um angle siehe Struktur WAI.Vektor3
            '-> Durchmesser

            Dim RotatedVectorInRChand As New Common.Math.WAI.Vektor3
            Dim RotatedPointOnCircle As New Common.Math.WAI.Point

            Dim Index = 0
            For Each Angle In WinkelArray
                RotatedVectorInRChand = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, Angle)
                ' Even positions use DInnen and odd ones DAussen: with D = 10 and DAussen = 11.5,
                ' positions 0 to 5 get radii 5, 5.75, 5, 5.75, 5, 5.75.
                If Index Mod 2 = 0 Then
                    RotatedPointOnCircle = New Common.Math.WAI.Point(FeatureCenter + DInnen / 2 * RotatedVectorInRChand)
                Else
                    RotatedPointOnCircle = New Common.Math.WAI.Point(FeatureCenter + DAussen / 2 * RotatedVectorInRChand)
                End If

                Result.Add(New Common.Math.WAI.VectorPoint(RotatedPointOnCircle, -RotatedVectorInRChand))
                Index += 1
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Result
    End Function
    ''' <summary>
    ''' Zeichenrichtung 2
    ''' Rotation eines WinkelArrays, 
    ''' wo die Punkte im Simmunrichtung orientiert sind.
    ''' </summary>
    ''' <param name="WinkelArray"></param>
    ''' <returns></returns>
    Public Function GetSurfaceBoundaryPointsForCircle(WinkelArray As Double()) As clsVectorPoints

        ' Same points as GetFeatureBoundaryPointsForCircle for the same angles, but each vector
        ' keeps the outward radial direction.
        Dim Result As New clsVectorPoints
        Dim CurrentMethod As String = $"{NameOf(ClsMP)} - {NameOf(GetSurfaceBoundaryPointsForCircle)}"
        Try
            'WAI.Vektor fest
            'rotiert Bezugskoordinatensystem um angle siehe Struktur WAI.Vektor3
            '-> Durchmesser

            Dim RotatedVectorInRChand As New Common.Math.WAI.Vektor3
            Dim RotatedPointOnCircle As New Common.Math.WAI.Point
            For Each Angle In WinkelArray
                RotatedVectorInRChand = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, Angle)
                RotatedPointOnCircle = New Common.Math.WAI.Point(FeatureCenter + D / 2 * RotatedVectorInRChand)
                ' The outward vector is the only difference from the feature variant, so
                ' GetHitsInDistanceBehindBoundary moves these points inwards when it steps against
                ' the vector.
                Result.Add(New Common.Math.WAI.VectorPoint(RotatedPointOnCircle, RotatedVectorInRChand))
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Result
    End Function

    Public Function GetSixSurfaceBoundaryPointsForRoundSlot(WinkelArray As Double()) As clsVectorPoints

        ' Places up to six outward-pointing points on the two end circles of a round slot: the
        ' first three angles around the centre shifted +(L - W) / 2 along the orientation, the
        ' next three around the one shifted -(L - W) / 2, all at radius W / 2. Angles beyond six
        ' are ignored and fewer angles give fewer points.
        Dim Result As New clsVectorPoints
        Dim CurrentMethod As String = $"{NameOf(ClsMP)} - {NameOf(GetSixSurfaceBoundaryPointsForRoundSlot)}"
        Try
            Dim RotatedVectorInRChand As New Common.Math.WAI.Vektor3
            Dim RotatedPointOnCircle As New Common.Math.WAI.Point

            Dim RotatedVectorInRChand1 As New Common.Math.WAI.Vektor3
            Dim RotatedVectorInRChand2 As New Common.Math.WAI.Vektor3
            Dim RotatedVectorInRChand3 As New Common.Math.WAI.Vektor3
            Dim RotatedVectorInRChand4 As New Common.Math.WAI.Vektor3
            Dim RotatedVectorInRChand5 As New Common.Math.WAI.Vektor3
            Dim RotatedVectorInRChand6 As New Common.Math.WAI.Vektor3
            ' With L = 20 and W = 8 the end-circle centres lie 6 on either side of FeatureCenter
            ' and the points 4 from them.
            Dim CircleCenterLeftPoint As Common.Math.WAI.Point = FeatureCenter + (L - W) / 2 * FeatureOrientVector
            Dim CircleCenterRightPoint As Common.Math.WAI.Point = FeatureCenter - (L - W) / 2 * FeatureOrientVector

            ' Each point is guarded by the array length, so a short array stops early without an
            ' index error.
            If WinkelArray.Length >= 1 Then
                RotatedVectorInRChand1 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, WinkelArray(0))
                Dim VectorPoint1 As New Common.Math.WAI.VectorPoint(CircleCenterLeftPoint + W / 2 * RotatedVectorInRChand1, RotatedVectorInRChand1)
                Result.Add(VectorPoint1)

            End If

            If WinkelArray.Length >= 2 Then
                RotatedVectorInRChand2 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, WinkelArray(1))
                Dim VectorPoint2 As New Common.Math.WAI.VectorPoint(CircleCenterLeftPoint + W / 2 * RotatedVectorInRChand2, RotatedVectorInRChand2)
                Result.Add(VectorPoint2)

            End If
            If WinkelArray.Length >= 3 Then
                RotatedVectorInRChand3 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, WinkelArray(2))
                Dim VectorPoint3 As New Common.Math.WAI.VectorPoint(CircleCenterLeftPoint + W / 2 * RotatedVectorInRChand3, RotatedVectorInRChand3)
                Result.Add(VectorPoint3)
            End If

            If WinkelArray.Length >= 4 Then
                RotatedVectorInRChand4 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, WinkelArray(3))
                ' Points four to six switch to the other end circle while keeping W / 2 as radius.
                Dim VectorPoint4 As New Common.Math.WAI.VectorPoint(CircleCenterRightPoint + W / 2 * RotatedVectorInRChand4, RotatedVectorInRChand4)
                Result.Add(VectorPoint4)

            End If
            If WinkelArray.Length >= 5 Then
                RotatedVectorInRChand5 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, WinkelArray(4))
                Dim VectorPoint5 As New Common.Math.WAI.VectorPoint(CircleCenterRightPoint + W / 2 * RotatedVectorInRChand5, RotatedVectorInRChand5)
                Result.Add(VectorPoint5)

            End If
            If WinkelArray.Length >= 6 Then
                RotatedVectorInRChand6 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, WinkelArray(5))
                Dim VectorPoint6 As New Common.Math.WAI.VectorPoint(CircleCenterRightPoint + W / 2 * RotatedVectorInRChand6, RotatedVectorInRChand6)
                Result.Add(VectorPoint6)

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Builds the feature boundary points of a rectangle or square slot from W, L and the probe
    ''' radius, with vectors pointing inwards. A short rectangle gets four points, one on each side.
    ''' A long one gets six: two along each long side, placed ExpandedCenter = L / 2 - 1 -
    ''' TheoProbeRad from the centre, plus one at each end. No angles are taken; the directions are
    ''' fixed rotations of the orientation vector.
    ''' </summary>
    Public Function GetFeatureBoundaryPointsForSquareSlot() As clsVectorPoints
        Dim Result As New clsVectorPoints
        Dim CurrentMethod As String = $"{NameOf(ClsMP)} - {NameOf(GetFeatureBoundaryPointsForSquareSlot)}"
        Try

            Dim D_2 = W / 2
            Dim TheoProbeRad As Double = VWLochmessung.TheoProbeRad
            'Mittelpunkt des Quadratschlitzes gestreckt um Orientrichtung, aber um 1mmKorrektur
            Dim ExpandedCenter = L / 2 - 1 - VWLochmessung.TheoProbeRad
            Dim ExpandedCenter_RoundSlot = (L - W) / 2

            ' Example for the long branch: L = 30 and TheoProbeRad = 1 give ExpandedCenter = 15 -
            ' 1 - 1 = 13, so the side points sit 13 either way along the orientation and W / 2 to
            ' the side.
            If CSVFeature.IsLangesRechteckloch = False Then
                'Langes Rechteck
                'Berechne die gedrehten Vektoren
                '        q               p     o 
                '      -----------------------
                '    r |           ^         |
                '      |           x -- >    |
                '      |                     |  n
                '      -----------------------
                '    s       t     u          m

                Dim RotatedVectorInRChand1 As Common.Math.WAI.Vektor3 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, 90)
                ' Turns of 90 and -90 give the two side directions, -180 and 0 the two ends along
                ' the orientation.
                Dim RotatedVectorInRChand2 As Common.Math.WAI.Vektor3 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, -90)
                Dim RotatedVectorInRChand3 As Common.Math.WAI.Vektor3 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, -180)
                Dim RotatedVectorInRChand4 As Common.Math.WAI.Vektor3 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, 0)
                ' Sides are W / 2 from the centre and ends L / 2, so W = 10 and L = 30 put them at
                ' 5 and 15.
                Dim PointLeft As Common.Math.WAI.Point = FeatureCenter + W / 2 * RotatedVectorInRChand1
                Dim PointRight As Common.Math.WAI.Point = FeatureCenter + W / 2 * RotatedVectorInRChand2
                Dim PointBack As Common.Math.WAI.Point = FeatureCenter + L / 2 * RotatedVectorInRChand3
                Dim PointFront As Common.Math.WAI.Point = FeatureCenter + L / 2 * RotatedVectorInRChand4

                'Erzeuge VectorPunkte
                Dim VectorPointLeft As New Common.Math.WAI.VectorPoint(PointLeft, -RotatedVectorInRChand1)
                Dim VectorPointRight As New Common.Math.WAI.VectorPoint(PointRight, -RotatedVectorInRChand2)
                Dim VectorPointBack As New Common.Math.WAI.VectorPoint(PointBack, -RotatedVectorInRChand3)
                Dim VectorPointFront As New Common.Math.WAI.VectorPoint(PointFront, -RotatedVectorInRChand4)

                'FeatureBoundaryPoints
                Result.Add(VectorPointLeft)
                Result.Add(VectorPointRight)
                Result.Add(VectorPointBack)
                Result.Add(VectorPointFront)
                ' The short branch leaves the method here with four points; the long branch falls
                ' through to the common return.
                Return Result

            ElseIf CSVFeature.IsLangesRechteckloch = True Then

                'Langer Quadratschlitz
                'Berechne die gedrehten Vektoren
                '        q               p     o 
                '      -----------------------
                '    r |     x  -- > ^         | 
                '      |--------            |n |
                '      -----------------------
                '    s       t     u          m

                Dim RotatedVectorInRChand1 As Common.Math.WAI.Vektor3 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, -90)
                ' Both points on one side use the same -90 turn and the other side uses -270, so
                ' each pair shares a surface direction and differs only in the shift along the
                ' orientation.
                Dim RotatedVectorInRChand2 As Common.Math.WAI.Vektor3 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, -90)
                Dim RotatedVectorInRChand3 As Common.Math.WAI.Vektor3 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, 0)
                Dim RotatedVectorInRChand4 As Common.Math.WAI.Vektor3 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, -270)
                Dim RotatedVectorInRChand5 As Common.Math.WAI.Vektor3 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, -270)
                Dim RotatedVectorInRChand6 As Common.Math.WAI.Vektor3 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, -180)

                ' Each side point is FeatureCenter, shifted ±ExpandedCenter along the orientation,
                ' plus W / 2 in the side direction.
                Dim PointLeft_BackSide As Common.Math.WAI.Point = FeatureCenter - ExpandedCenter * FeatureOrientVector + W / 2 * RotatedVectorInRChand1
                Dim PointLeft_FrontSide As Common.Math.WAI.Point = FeatureCenter + ExpandedCenter * FeatureOrientVector + W / 2 * RotatedVectorInRChand2
                ' End points are placed straight along the orientation at ±L / 2, while their
                ' vectors come from the 0 and -180 turns.
                Dim PointBack As Common.Math.WAI.Point = FeatureCenter + L / 2 * FeatureOrientVector
                Dim PointRight_BackSide As Common.Math.WAI.Point = FeatureCenter + ExpandedCenter * FeatureOrientVector + W / 2 * RotatedVectorInRChand4
                Dim PointRight_FrontSide As Common.Math.WAI.Point = FeatureCenter - ExpandedCenter * FeatureOrientVector + W / 2 * RotatedVectorInRChand5
                Dim PointFront As Common.Math.WAI.Point = FeatureCenter - L / 2 * FeatureOrientVector


                Dim VectorPointLeft_BackSide As New Common.Math.WAI.VectorPoint(PointLeft_BackSide, -RotatedVectorInRChand1)
                Dim VectorPointLeft_FrontSide As New Common.Math.WAI.VectorPoint(PointLeft_FrontSide, -RotatedVectorInRChand2)
                Dim VectorPointBack As New Common.Math.WAI.VectorPoint(PointBack, -RotatedVectorInRChand3)
                Dim VectorPointRight_BackSide As New Common.Math.WAI.VectorPoint(PointRight_BackSide, -RotatedVectorInRChand4)
                Dim VectorPointRight_FrontSide As New Common.Math.WAI.VectorPoint(PointRight_FrontSide, -RotatedVectorInRChand5)
                Dim VectorPointFront As New Common.Math.WAI.VectorPoint(PointFront, -RotatedVectorInRChand6)

                'FeatureBoundaryPoints
                Result.Add(VectorPointLeft_BackSide)
                Result.Add(VectorPointLeft_FrontSide)
                Result.Add(VectorPointBack)
                Result.Add(VectorPointRight_BackSide)
                Result.Add(VectorPointRight_FrontSide)
                Result.Add(VectorPointFront)

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Six inward-pointing points on the two end circles of a round slot at radius W / 2. Angles
    ''' one to three belong to the circle shifted +(L - W) / 2 along the orientation and four to six
    ''' to the circle shifted the other way. WinkelArray needs at least six entries; with fewer, the
    ''' index error is caught and an empty set is returned.
    ''' </summary>
    Public Function GetFeatureBoundaryPointsForRoundSlot(WinkelArray As Double()) As clsVectorPoints

        Dim Result As New clsVectorPoints
        Dim CurrentMethod As String = $"{NameOf(ClsMP)} - {NameOf(GetFeatureBoundaryPointsForRoundSlot)}"
        Try

            ' With L = 20 and W = 8 each end-circle centre is 6 from FeatureCenter.
            Dim ExpandedWidth = (L - W) / 2
            Dim RotatedVectorInRChand1 As New Common.Math.WAI.Vektor3
            Dim RotatedVectorInRChand2 As New Common.Math.WAI.Vektor3
            Dim RotatedVectorInRChand3 As New Common.Math.WAI.Vektor3
            Dim RotatedVectorInRChand4 As New Common.Math.WAI.Vektor3
            Dim RotatedVectorInRChand5 As New Common.Math.WAI.Vektor3
            Dim RotatedVectorInRChand6 As New Common.Math.WAI.Vektor3

            ' All six rotations are computed up front, so the array length is checked implicitly
            ' by the indexing.
            RotatedVectorInRChand1 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, WinkelArray(0))
            RotatedVectorInRChand2 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, WinkelArray(1))
            RotatedVectorInRChand3 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, WinkelArray(2))
            RotatedVectorInRChand4 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, WinkelArray(3))
            RotatedVectorInRChand5 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, WinkelArray(4))
            RotatedVectorInRChand6 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, WinkelArray(5))
            ' A measured plane only changes the order: the -(L - W) / 2 circle comes first,
            ' otherwise the + side does; positions and vectors stay the same.
            If CSVFeature.HasMeasuredPlane = True Then
                'Arbeiten mit Ebene
                Result.Add(New Common.Math.WAI.VectorPoint(FeatureCenter - ExpandedWidth * FeatureOrientVector + W / 2 * RotatedVectorInRChand4, -RotatedVectorInRChand4))
                Result.Add(New Common.Math.WAI.VectorPoint(FeatureCenter - ExpandedWidth * FeatureOrientVector + W / 2 * RotatedVectorInRChand5, -RotatedVectorInRChand5))
                Result.Add(New Common.Math.WAI.VectorPoint(FeatureCenter - ExpandedWidth * FeatureOrientVector + W / 2 * RotatedVectorInRChand6, -RotatedVectorInRChand6))
                Result.Add(New Common.Math.WAI.VectorPoint(FeatureCenter + ExpandedWidth * FeatureOrientVector + W / 2 * RotatedVectorInRChand1, -RotatedVectorInRChand1))
                Result.Add(New Common.Math.WAI.VectorPoint(FeatureCenter + ExpandedWidth * FeatureOrientVector + W / 2 * RotatedVectorInRChand2, -RotatedVectorInRChand2))
                Result.Add(New Common.Math.WAI.VectorPoint(FeatureCenter + ExpandedWidth * FeatureOrientVector + W / 2 * RotatedVectorInRChand3, -RotatedVectorInRChand3))
            Else
                Result.Add(New Common.Math.WAI.VectorPoint(FeatureCenter + ExpandedWidth * FeatureOrientVector + W / 2 * RotatedVectorInRChand1, -RotatedVectorInRChand1))
                Result.Add(New Common.Math.WAI.VectorPoint(FeatureCenter + ExpandedWidth * FeatureOrientVector + W / 2 * RotatedVectorInRChand2, -RotatedVectorInRChand2))
                Result.Add(New Common.Math.WAI.VectorPoint(FeatureCenter + ExpandedWidth * FeatureOrientVector + W / 2 * RotatedVectorInRChand3, -RotatedVectorInRChand3))
                Result.Add(New Common.Math.WAI.VectorPoint(FeatureCenter - ExpandedWidth * FeatureOrientVector + W / 2 * RotatedVectorInRChand4, -RotatedVectorInRChand4))
                Result.Add(New Common.Math.WAI.VectorPoint(FeatureCenter - ExpandedWidth * FeatureOrientVector + W / 2 * RotatedVectorInRChand5, -RotatedVectorInRChand5))
                Result.Add(New Common.Math.WAI.VectorPoint(FeatureCenter - ExpandedWidth * FeatureOrientVector + W / 2 * RotatedVectorInRChand6, -RotatedVectorInRChand6))
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Returns a single outward-pointing point W / 2 from FeatureCenter in the direction of the
    ''' first angle; further angles are ignored and an empty array yields an empty set after the
    ''' caught index error.
    ''' </summary>
    Public Function GetVAPBoundaryPointForRoundSlot(WinkelArray As Double()) As clsVectorPoints
        Dim Result As New clsVectorPoints
        Dim CurrentMethod As String = $"{NameOf(ClsMP)} - {NameOf(GetVAPBoundaryPointForRoundSlot)}"
        Try

            Dim RotatedVectorInRChand As New Common.Math.WAI.Vektor3
            Dim RotatedPointOnCircle As New Common.Math.WAI.Point
            Dim RotatedVectorInRChand1 As New Common.Math.WAI.Vektor3

            RotatedVectorInRChand1 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, WinkelArray(0))

            Dim VectorPointForEbene1Hits As New Common.Math.WAI.VectorPoint(FeatureCenter + W / 2 * RotatedVectorInRChand1, RotatedVectorInRChand1)
            Result.Add(VectorPointForEbene1Hits)

        Catch ex As Exception
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return Result
    End Function

    ''' <summary>
    ''' Up to four outward-pointing points on a square slot, with radii alternating L / 2, W / 2, L
    ''' / 2, W / 2 by position in WinkelArray. With angles 0, 90, 180, 270 and L = 30, W = 10 the
    ''' points lie 15, 5, 15, 5 from the centre. Missing angles end the list early.
    ''' </summary>
    Public Function GetSurfaceBoundaryPointsForSquareSlot(WinkelArray As Double()) As clsVectorPoints
        Dim Result As New clsVectorPoints
        Dim CurrentMethod As String = $"{NameOf(ClsMP)} - {NameOf(GetFourSurfaceBoundaryPointsForRoundSlot)}"
        Try

            Dim RotatedVectorInRChand As New Common.Math.WAI.Vektor3
            Dim RotatedPointOnCircle As New Common.Math.WAI.Point
            Dim RotatedVectorInRChand1 As New Common.Math.WAI.Vektor3
            Dim RotatedVectorInRChand2 As New Common.Math.WAI.Vektor3
            Dim RotatedVectorInRChand3 As New Common.Math.WAI.Vektor3
            Dim RotatedVectorInRChand4 As New Common.Math.WAI.Vektor3
            If WinkelArray.Length >= 1 Then
                RotatedVectorInRChand1 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, WinkelArray(0))
                ' First and third angles use L / 2, second and fourth W / 2, so the angle order
                ' has to match the slot's long and short axes.
                Dim VectorPoint1 As New Common.Math.WAI.VectorPoint(FeatureCenter + L / 2 * RotatedVectorInRChand1, RotatedVectorInRChand1)
                Result.Add(VectorPoint1)

            End If


            If WinkelArray.Length >= 2 Then
                RotatedVectorInRChand2 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, WinkelArray(1))
                Dim VectorPoint2 As New Common.Math.WAI.VectorPoint(FeatureCenter + W / 2 * RotatedVectorInRChand2, RotatedVectorInRChand2)
                Result.Add(VectorPoint2)

            End If
            If WinkelArray.Length >= 3 Then
                RotatedVectorInRChand3 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, WinkelArray(2))
                Dim VectorPoint3 As New Common.Math.WAI.VectorPoint(FeatureCenter + L / 2 * RotatedVectorInRChand3, RotatedVectorInRChand3)
                Result.Add(VectorPoint3)
            End If
            If WinkelArray.Length >= 4 Then
                RotatedVectorInRChand4 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, WinkelArray(3))
                Dim VectorPoint4 As New Common.Math.WAI.VectorPoint(FeatureCenter + W / 2 * RotatedVectorInRChand4, RotatedVectorInRChand4)
                Result.Add(VectorPoint4)

            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Same computation as GetSurfaceBoundaryPointsForSquareSlot: up to four outward points with
    ''' radii L / 2, W / 2, L / 2, W / 2 taken in the order of WinkelArray.
    ''' </summary>
    Public Function GetFourSurfaceBoundaryPointsForRoundSlot(WinkelArray As Double()) As clsVectorPoints

        Dim Result As New clsVectorPoints
        Dim CurrentMethod As String = $"{NameOf(ClsMP)} - {NameOf(GetFourSurfaceBoundaryPointsForRoundSlot)}"
        Try

            Dim RotatedVectorInRChand As New Common.Math.WAI.Vektor3
            Dim RotatedPointOnCircle As New Common.Math.WAI.Point
            Dim RotatedVectorInRChand1 As New Common.Math.WAI.Vektor3
            Dim RotatedVectorInRChand2 As New Common.Math.WAI.Vektor3
            Dim RotatedVectorInRChand3 As New Common.Math.WAI.Vektor3
            Dim RotatedVectorInRChand4 As New Common.Math.WAI.Vektor3
            If WinkelArray.Length >= 1 Then
                RotatedVectorInRChand1 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, WinkelArray(0))
                Dim VectorPoint1 As New Common.Math.WAI.VectorPoint(FeatureCenter + L / 2 * RotatedVectorInRChand1, RotatedVectorInRChand1)
                Result.Add(VectorPoint1)

            End If


            If WinkelArray.Length >= 2 Then
                RotatedVectorInRChand2 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, WinkelArray(1))
                Dim VectorPoint2 As New Common.Math.WAI.VectorPoint(FeatureCenter + W / 2 * RotatedVectorInRChand2, RotatedVectorInRChand2)
                Result.Add(VectorPoint2)

            End If
            If WinkelArray.Length >= 3 Then
                RotatedVectorInRChand3 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, WinkelArray(2))
                Dim VectorPoint3 As New Common.Math.WAI.VectorPoint(FeatureCenter + L / 2 * RotatedVectorInRChand3, RotatedVectorInRChand3)
                Result.Add(VectorPoint3)
            End If
            If WinkelArray.Length >= 4 Then
                RotatedVectorInRChand4 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, WinkelArray(3))
                Dim VectorPoint4 As New Common.Math.WAI.VectorPoint(FeatureCenter + W / 2 * RotatedVectorInRChand4, RotatedVectorInRChand4)
                Result.Add(VectorPoint4)

            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Four inward-pointing points with radii W / 2, L / 2, W / 2, L / 2 for the first four angles.
    ''' Fewer than four angles raise an index error that is caught, leaving the set empty because
    ''' the points are added only after all four rotations.
    ''' </summary>
    Public Function GetLageBestBoundaryPointsForRoundSlot(WinkelArray As Double()) As clsVectorPoints
        Dim Result As New clsVectorPoints
        Dim CurrentMethod As String = $"{NameOf(ClsMP)} - {NameOf(GetLageBestBoundaryPointsForRoundSlot)}"
        Try

            Dim RotatedVectorInRChand As New Common.Math.WAI.Vektor3
            Dim RotatedPointOnCircle As New Common.Math.WAI.Point
            Dim RotatedVectorInRChand1 As New Common.Math.WAI.Vektor3
            Dim RotatedVectorInRChand2 As New Common.Math.WAI.Vektor3
            Dim RotatedVectorInRChand3 As New Common.Math.WAI.Vektor3
            Dim RotatedVectorInRChand4 As New Common.Math.WAI.Vektor3

            RotatedVectorInRChand1 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, WinkelArray(0))
            RotatedVectorInRChand2 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, WinkelArray(1))
            RotatedVectorInRChand3 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, WinkelArray(2))
            RotatedVectorInRChand4 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, WinkelArray(3))
            Dim VectorPoint1 As New Common.Math.WAI.VectorPoint(FeatureCenter + W / 2 * RotatedVectorInRChand1, -RotatedVectorInRChand1)
            Dim VectorPoint2 As New Common.Math.WAI.VectorPoint(FeatureCenter + L / 2 * RotatedVectorInRChand2, -RotatedVectorInRChand2)
            Dim VectorPoint3 As New Common.Math.WAI.VectorPoint(FeatureCenter + W / 2 * RotatedVectorInRChand3, -RotatedVectorInRChand3)
            Dim VectorPoint4 As New Common.Math.WAI.VectorPoint(FeatureCenter + L / 2 * RotatedVectorInRChand4, -RotatedVectorInRChand4)

            Result.Add(VectorPoint1)
            Result.Add(VectorPoint2)
            Result.Add(VectorPoint3)
            Result.Add(VectorPoint4)

        Catch ex As Exception
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Lagebest boundary points for a square slot with inward vectors. A long slot gets six points:
    ''' four 2 from the centre along the orientation at W / 2 to either side, plus two at L / 2 in
    ''' the -180 and 0 directions. A short one gets four points at 90, 180, 270 and 0 with radii W /
    ''' 2, L / 2, W / 2, L / 2. The angles are fixed in code.
    ''' </summary>
    Public Function GetLageBestBoundaryPointsForSquareSlot() As clsVectorPoints
        Dim Result As New clsVectorPoints
        Dim CurrentMethod As String = $"{NameOf(ClsMP)} - {NameOf(GetLageBestBoundaryPointsForRoundSlot)}"
        Try
            If CSVFeature.IsLangesRechteckloch Then
                Dim RotatedVectorInRChand1 As Common.Math.WAI.Vektor3 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, -90)
                Dim RotatedVectorInRChand2 As Common.Math.WAI.Vektor3 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, -270)
                Dim RotatedVectorInRChand3 As Common.Math.WAI.Vektor3 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, -270)
                Dim RotatedVectorInRChand4 As Common.Math.WAI.Vektor3 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, -90)
                Dim RotatedVectorInRChand5 As Common.Math.WAI.Vektor3 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, -180)
                Dim RotatedVectorInRChand6 As Common.Math.WAI.Vektor3 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, 0)
                ' Pairs sit at +2 and -2 along the orientation; with W = 10 each point is 5
                ' sideways from that shifted centre.
                Result.Add(New Common.Math.WAI.VectorPoint(FeatureCenter + 2 * FeatureOrientVector + W / 2 * RotatedVectorInRChand1, -RotatedVectorInRChand1))
                Result.Add(New Common.Math.WAI.VectorPoint(FeatureCenter + 2 * FeatureOrientVector + W / 2 * RotatedVectorInRChand2, -RotatedVectorInRChand2))
                Result.Add(New Common.Math.WAI.VectorPoint(FeatureCenter - 2 * FeatureOrientVector + W / 2 * RotatedVectorInRChand3, -RotatedVectorInRChand3))
                Result.Add(New Common.Math.WAI.VectorPoint(FeatureCenter - 2 * FeatureOrientVector + W / 2 * RotatedVectorInRChand4, -RotatedVectorInRChand4))
                Result.Add(New Common.Math.WAI.VectorPoint(FeatureCenter + L / 2 * RotatedVectorInRChand5, -RotatedVectorInRChand5))
                Result.Add(New Common.Math.WAI.VectorPoint(FeatureCenter + L / 2 * RotatedVectorInRChand6, -RotatedVectorInRChand6))
            End If

            ' A separate If rather than Else, so the two blocks are chosen independently by the
            ' same flag.
            If CSVFeature.IsLangesRechteckloch = False Then
                Dim RotatedVectorInRChand1 As Common.Math.WAI.Vektor3 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, 90)
                Dim RotatedVectorInRChand2 As Common.Math.WAI.Vektor3 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, 180)
                Dim RotatedVectorInRChand3 As Common.Math.WAI.Vektor3 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, 270)
                Dim RotatedVectorInRChand4 As Common.Math.WAI.Vektor3 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, 0)
                Dim VectorPoint1 As New Common.Math.WAI.VectorPoint(FeatureCenter + W / 2 * RotatedVectorInRChand1, -RotatedVectorInRChand1)
                Dim VectorPoint2 As New Common.Math.WAI.VectorPoint(FeatureCenter + L / 2 * RotatedVectorInRChand2, -RotatedVectorInRChand2)
                Dim VectorPoint3 As New Common.Math.WAI.VectorPoint(FeatureCenter + W / 2 * RotatedVectorInRChand3, -RotatedVectorInRChand3)
                Dim VectorPoint4 As New Common.Math.WAI.VectorPoint(FeatureCenter + L / 2 * RotatedVectorInRChand4, -RotatedVectorInRChand4)

                Result.Add(VectorPoint1)
                Result.Add(VectorPoint2)
                Result.Add(VectorPoint3)
                Result.Add(VectorPoint4)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try


        Return Result
    End Function


    ''' <summary>
    ''' Four inward alignment points on a round slot. Two side points are shifted ±DifferenzLR along
    ''' the orientation, at W / 2 in the directions of the first two angles. Two end points lie at
    ''' ±L / 2 straight along the orientation, while their vectors come from the third and fourth
    ''' angles. WinkelArray needs four entries.
    ''' </summary>
    Public Function GetOrientationAlignmentPointsForRoundSlot(WinkelArray As Double()) As clsVectorPoints
        Dim Result As New clsVectorPoints
        Dim CurrentMethod As String = $"{NameOf(ClsMP)} - {NameOf(GetOrientationAlignmentPointsForRoundSlot)}"
        Try

            Dim RotatedVectorInRChand0 As New Common.Math.WAI.Vektor3
            Dim RotatedVectorInRChand1 As New Common.Math.WAI.Vektor3
            Dim RotatedVectorInRChand2 As New Common.Math.WAI.Vektor3
            Dim RotatedVectorInRChand3 As New Common.Math.WAI.Vektor3

            RotatedVectorInRChand0 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, WinkelArray(0))
            RotatedVectorInRChand1 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, WinkelArray(1))
            RotatedVectorInRChand2 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, WinkelArray(2))
            RotatedVectorInRChand3 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, WinkelArray(3))
            ' DifferenzLR = (L - W) / 2 - 1; L = 20 and W = 8 give 5, so the side points sit 1
            ' inside the end-circle centres.
            Dim DifferenzLR As Double = (L - W) / 2 - 1
            Result.Add(New Common.Math.WAI.VectorPoint(FeatureCenter + (DifferenzLR * FeatureOrientVector) + W / 2 * RotatedVectorInRChand0, -RotatedVectorInRChand0))
            Result.Add(New Common.Math.WAI.VectorPoint(FeatureCenter - (DifferenzLR * FeatureOrientVector) + W / 2 * RotatedVectorInRChand1, -RotatedVectorInRChand1))
            ' End point positions ignore the rotated vectors; only the vectors stored with them
            ' depend on the angles.
            Result.Add(New Common.Math.WAI.VectorPoint(FeatureCenter + L / 2 * FeatureOrientVector, -RotatedVectorInRChand2))
            Result.Add(New Common.Math.WAI.VectorPoint(FeatureCenter - L / 2 * FeatureOrientVector, -RotatedVectorInRChand3))

        Catch ex As Exception
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Square-slot counterpart of GetOrientationAlignmentPointsForRoundSlot with fixed turns: both
    ''' side points use -90, and the end vectors come from 0 and 180.
    ''' </summary>
    Public Function GetOrientationAlignmentPointsForSquareSlot() As clsVectorPoints
        Dim Result As New clsVectorPoints

        Dim CurrentMethod As String = $"{NameOf(ClsMP)} - {NameOf(GetOrientationAlignmentPointsForSquareSlot)}"
        Try
            'Titel senkrecht, aber nur um 1mm Lernen Abweichungen

            Dim RotatedVectorInRChand1 As Common.Math.WAI.Vektor3 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, -90)
            Dim RotatedVectorInRChand2 As Common.Math.WAI.Vektor3 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, -90)
            Dim RotatedVectorInRChand3 As Common.Math.WAI.Vektor3 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, 0)
            Dim RotatedVectorInRChand4 As Common.Math.WAI.Vektor3 = Get_RotatedVectorInCADRefernce(KS, FeatureOrientVector, 180)

            ' DifferenzLR = L / 2 - 1 - TheoProbeRad; L = 30 and a probe radius of 1 give 13.
            Dim DifferenzLR As Double = L / 2 - 1 - VWLochmessung.TheoProbeRad
            Result.Add(New Common.Math.WAI.VectorPoint(FeatureCenter - DifferenzLR * FeatureOrientVector + W / 2 * RotatedVectorInRChand1, -RotatedVectorInRChand1))
            Result.Add(New Common.Math.WAI.VectorPoint(FeatureCenter + DifferenzLR * FeatureOrientVector + W / 2 * RotatedVectorInRChand2, -RotatedVectorInRChand2))
            Result.Add(New Common.Math.WAI.VectorPoint(FeatureCenter + L / 2 * FeatureOrientVector, -RotatedVectorInRChand3))
            Result.Add(New Common.Math.WAI.VectorPoint(FeatureCenter - L / 2 * FeatureOrientVector, -RotatedVectorInRChand4))


        Catch ex As Exception
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Rebuilds VWLochmessung.SurfHits from SurfHitsBP. Each boundary point is shifted by
    ''' MeasureSpacer along its vector and dropped along the feature normal onto SurfPlane; the same
    ''' line on SurfPlaneFlipped gives the flipped hit. The boundary points themselves are
    ''' rewritten: moved onto SurfPlane, with their vector pointing from the new hit back to them.
    ''' IstEbene1Hits and IstEbene1HitsFlipped are appended to, not cleared.
    ''' </summary>
    Public Function GetSurfaceHits() As clsVWSurfaceHits
        ' Result is the shared SurfHits object itself, so clearing it empties the stored surface
        ' hits before they are refilled.
        Dim Result As clsVWSurfaceHits = CType(Me.VWLochmessung.SurfHits, clsVWSurfaceHits)
        Result.Clear()
        Dim CurrentMethod As String = $"{NameOf(ClsMP)} - {NameOf(GetSurfaceHits)}"
        Try
            'get hits IstEbene1Hits 

            Dim IndexOfSurfaceHit As Integer
            For Each f In VWLochmessung.SurfHitsBP
                ' Hit numbers are 1-based, giving IDs "Surf_1", "Surf_2" and so on.
                IndexOfSurfaceHit = VWLochmessung.SurfHitsBP.IndexOf(f) + 1

                ' This line is built from the boundary point before it is moved below, so the
                ' spacer is applied to the original position.
                Dim NullEinsLineWithMeasure_Spacer As New Common.Math.WAI.Line(f.Point + CSVFeature.MeasureSpacer * f.Vector, FeatureNormalVector)
                Dim NullEinsLineWithOUTMeasure_Spacer As New Common.Math.WAI.Line(f.Point, FeatureNormalVector)
                ' Moves the boundary point onto SurfPlane; after the loop SurfHitsBP holds these
                ' projected points, and a second call would start from them.
                f.Point = NullEinsLineWithOUTMeasure_Spacer.Intersect(VWLochmessung.SurfPlane)

                Dim hitSurf = New clsVWHit
                hitSurf.VP.Point = NullEinsLineWithMeasure_Spacer.Intersect(VWLochmessung.SurfPlane)
                hitSurf.VP.Vector = VWLochmessung.SurfPlane.Vector
                hitSurf.ID = "Surf_" & IndexOfSurfaceHit
                Result.Add(hitSurf)
                VWLochmessung.IstEbene1Hits.Add(hitSurf)
                'Flipped Hits
                f.Vector = (f.Point - hitSurf.VP.Point).ToVector.Normalize

                ' The flipped hit uses the same spacer line, so it differs from the surface hit
                ' only by the plane it is intersected with. The boundary vector was just replaced
                ' by the normalized direction from the hit to the projected point: a point at
                ' (10,0,0) with vector (1,0,0), spacer 2 and plane z = 0 gives a hit at (12,0,0)
                ' and a new vector (-1,0,0).
                Dim hitFlip = New clsVWHit
                hitFlip.VP.Point = NullEinsLineWithMeasure_Spacer.Intersect(VWLochmessung.SurfPlaneFlipped)
                hitFlip.VP.Vector = VWLochmessung.SurfPlaneFlipped.Vector
                hitFlip.ID = "SurfFlipped_" & IndexOfSurfaceHit
                VWLochmessung.IstEbene1HitsFlipped.Add(hitFlip)

            Next
            ' On success the shared SurfHits object is returned; after an exception the partly
            ' filled set is returned instead.
            Return Result
        Catch ex As Exception
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Returns one entry per FeatHitsBP point, each being the object returned by Clone with its
    ''' vector multiplied by -1, turning inward feature boundary vectors into outward surface ones.
    ''' </summary>
    Public Function GetSurfaceBoundaryPointsFromFeatureBoundaryPoints() As clsVectorPoints
        Dim Result As New clsVectorPoints
        Dim CurrentMethod As String = $"{NameOf(ClsMP)} - {NameOf(GetSurfaceBoundaryPointsFromFeatureBoundaryPoints)}"
        Try

            For Each f In VWLochmessung.FeatHitsBP
                Dim FeatBP As Common.Math.WAI.VectorPoint = f.Clone
                FeatBP.Vector *= -1
                Result.Add(FeatBP)
            Next
            Return Result
        Catch ex As Exception
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Align counterpart of GetSurfaceHits with a fixed shift of 2 against each boundary vector
    ''' instead of MeasureSpacer along it. It appends to VWLochmessung.AlignSurfHits and
    ''' AlignSurfHitsFlipped without clearing them and rewrites AlignHitsBP in place. Returns True
    ''' when the loop completes and False after an exception.
    ''' </summary>
    Public Function GetAlignmentSurfaceHits() As Boolean
        Dim Result As Boolean = False
        Dim CurrentMethod As String = $"{NameOf(ClsMP)} - {NameOf(GetAlignmentSurfaceHits)}"
        Try


            Dim IndexOfSurfaceHit As Integer
            For Each f In VWLochmessung.AlignHitsBP
                IndexOfSurfaceHit = VWLochmessung.AlignHitsBP.IndexOf(f) + 1

                ' The shift is against the vector here, while GetSurfaceHits shifts along it.
                Dim NullEinsLineWithMeasure_Spacer As New Common.Math.WAI.Line(f.Point - 2 * f.Vector, FeatureNormalVector)
                Dim NullEinsLineWithOUTMeasure_Spacer As New Common.Math.WAI.Line(f.Point, FeatureNormalVector)
                f.Point = NullEinsLineWithOUTMeasure_Spacer.Intersect(VWLochmessung.SurfPlane)

                Dim hitSurf = New clsVWHit
                hitSurf.VP.Point = NullEinsLineWithMeasure_Spacer.Intersect(VWLochmessung.SurfPlane)
                hitSurf.VP.Vector = VWLochmessung.SurfPlane.Vector
                hitSurf.ID = "AlignSurfHits_" & IndexOfSurfaceHit
                ' Hit numbers are 1-based, e.g. "AlignSurfHits_1".
                VWLochmessung.AlignSurfHits.Add(hitSurf)
                'Flipped Hits
                f.Vector = (f.Point - hitSurf.VP.Point).ToVector.Normalize

                Dim hitFlip = New clsVWHit
                hitFlip.VP.Point = NullEinsLineWithMeasure_Spacer.Intersect(VWLochmessung.SurfPlaneFlipped)
                hitFlip.VP.Vector = VWLochmessung.SurfPlaneFlipped.Vector
                hitFlip.ID = "AlignSurfHitsFlipped_" & IndexOfSurfaceHit
                VWLochmessung.AlignSurfHitsFlipped.Add(hitFlip)

            Next
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Fills SurfHitsNullEins and SurfHitsNullEinsFlipped from SurfHitsBP by dropping each point
    ''' 0.1 against its vector onto SurfPlane and SurfPlaneFlipped. The sets are appended to, not
    ''' cleared. Returns True unless an exception is caught.
    ''' </summary>
    Public Function GetSurfaceHitsNullEinsToPierceFeatureBoundaryHits() As Boolean
        Dim Result As Boolean = False
        Dim CurrentMethod As String = $"{NameOf(ClsMP)} - {NameOf(GetSurfaceHitsNullEinsToPierceFeatureBoundaryHits)}"
        Try

            ' NameOf on the member access yields just the last name, so the hits are called
            ' "SurfHitsNullEins_1", "SurfHitsNullEins_2" and so on.
            GetHitsNullEinsBehindBoundary(Me.VWLochmessung.SurfHitsBP, Me.VWLochmessung.SurfHitsNullEins, Me.VWLochmessung.SurfPlane, NameOf(Me.VWLochmessung.SurfHitsNullEins))
            GetHitsNullEinsBehindBoundary(Me.VWLochmessung.SurfHitsBP, Me.VWLochmessung.SurfHitsNullEinsFlipped, Me.VWLochmessung.SurfPlaneFlipped, NameOf(Me.VWLochmessung.SurfHitsNullEinsFlipped))
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Projects every hit of VWHits onto the given plane while keeping its vector. IDs are sHitID
    ''' plus the 0-based position, e.g. "Lage_0". An empty input gives an empty set carrying the
    ''' plane.
    ''' </summary>
    Public Function GetHitsInPlane(ByVal SurfaceHitsInDistancePlane As Common.Math.WAI.Plane,
                       ByVal VWHits As clsVWHits, ByVal sHitID As String) As clsVWHits
        Dim Result As New clsVWHits(CSVFeature, SurfaceHitsInDistancePlane, NameOf(SurfaceHitsInDistancePlane))
        Dim CurrentMethod As String = $"{NameOf(clsVWEdgePoints)} - {NameOf(GetHitsInPlane)}"
        Try

            Dim NewHitPoint As New Common.Math.WAI.Point
            NewHitPoint = New Common.Math.WAI.Point

            Result.Plane = SurfaceHitsInDistancePlane

            For Each Hit As clsVWHit In VWHits
                NewHitPoint = Hit.Point.ProjectToPlane(SurfaceHitsInDistancePlane)
                ' IndexOf gives the first matching position, so equal hits would share an ID.
                Result.Add(New clsVWHit(NewHitPoint, Hit.Vector, sHitID & "_" & VWHits.IndexOf(Hit)))
            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Align version of the NullEins step: AlignHitsBP points go 0.1 against their vectors onto
    ''' SurfPlane and SurfPlaneFlipped, appended to AlignHitsNullEins and its flipped set.
    ''' </summary>
    Public Function GetAlignHitsNullEinsToPierceFeatureBoundaryHits() As Boolean
        Dim Result As Boolean = False
        Dim CurrentMethod As String = $"{NameOf(ClsMP)} - {NameOf(GetAlignHitsNullEinsToPierceFeatureBoundaryHits)}"
        Try

            GetHitsNullEinsBehindBoundary(Me.VWLochmessung.AlignHitsBP, Me.VWLochmessung.AlignHitsNullEins, Me.VWLochmessung.SurfPlane, NameOf(Me.VWLochmessung.AlignHitsNullEins))
            GetHitsNullEinsBehindBoundary(Me.VWLochmessung.AlignHitsBP, Me.VWLochmessung.AlignHitsNullEinsFlipped, Me.VWLochmessung.SurfPlaneFlipped, NameOf(Me.VWLochmessung.AlignHitsNullEinsFlipped))
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Lagebest version of the NullEins step, filling LagebestHitsNullEins and
    ''' LagebestHitsNullEinsFlipped from LagebestHitsBP on SurfPlane and SurfPlaneFlipped.
    ''' </summary>
    Public Function GetLagebestHitsNullEinsToPierceFeatureBoundaryHits() As Boolean
        Dim Result As Boolean = False
        Dim CurrentMethod As String = $"{NameOf(ClsMP)} - {NameOf(GetLagebestHitsNullEinsToPierceFeatureBoundaryHits)}"
        Try

            GetHitsNullEinsBehindBoundary(Me.VWLochmessung.LagebestHitsBP, Me.VWLochmessung.LagebestHitsNullEins, Me.VWLochmessung.SurfPlane, NameOf(Me.VWLochmessung.LagebestHitsNullEins))
            GetHitsNullEinsBehindBoundary(Me.VWLochmessung.LagebestHitsBP, Me.VWLochmessung.LagebestHitsNullEinsFlipped, Me.VWLochmessung.SurfPlaneFlipped, NameOf(Me.VWLochmessung.LagebestHitsNullEinsFlipped))
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Rebuilds VWLochmessung.VapHits from VapBP with a shift of Dist along each boundary vector,
    ''' dropped along the feature normal onto SurfPlane; the flipped hits go onto SurfPlaneFlipped
    ''' and are appended to VapHitsFlipped. Like GetSurfaceHits, it moves each VapBP point onto
    ''' SurfPlane and replaces its vector.
    ''' </summary>
    Public Function GetVAPHits(ByVal Dist As Double) As clsVWHits
        ' The shared VapHits object is cleared and refilled, so earlier Vap hits are lost even if
        ' an exception occurs in the loop.
        Dim Result As clsVWHits = Me.VWLochmessung.VapHits
        Result.Clear()
        Dim CurrentMethod As String = $"{NameOf(ClsMP)} - {NameOf(GetVAPHits)}"
        Try

            Dim IndexOfVapHit As Integer
            For Each f In VWLochmessung.VapBP
                IndexOfVapHit = VWLochmessung.VapBP.IndexOf(f) + 1
                Dim NullEinsLineWithMeasure_Spacer As New Common.Math.WAI.Line(f.Point + Dist * f.Vector, FeatureNormalVector)
                Dim NullEinsLineWithOUTMeasure_Spacer As New Common.Math.WAI.Line(f.Point, FeatureNormalVector)
                f.Point = NullEinsLineWithOUTMeasure_Spacer.Intersect(VWLochmessung.SurfPlane)

                Dim PNullEinsWithOUTMeasureSpacerForMantelHits = New Common.Math.WAI.Line(f.Point, FeatureNormalVector)


                Dim hitVapHit = New clsVWHit
                ' IntersectAsVectorPoint supplies both point and vector, so the hit vector comes
                ' from that call rather than being set from the plane as in GetSurfaceHits.
                hitVapHit.VP = NullEinsLineWithMeasure_Spacer.IntersectAsVectorPoint(VWLochmessung.SurfPlane)

                hitVapHit.ID = "Vap_" & IndexOfVapHit

                Result.Add(hitVapHit)
                'Flipped Hits
                f.Vector = (f.Point - hitVapHit.VP.Point).ToVector.Normalize

                Dim hitVapHitFlip = New clsVWHit
                hitVapHitFlip.VP = NullEinsLineWithMeasure_Spacer.IntersectAsVectorPoint(VWLochmessung.SurfPlaneFlipped)
                hitVapHitFlip.ID = "VapFlipped_" & IndexOfVapHit
                VWLochmessung.VapHitsFlipped.Add(hitVapHitFlip)

            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Rebuilds VWLochmessung.FeatHits by dropping each FeatHitsBP point along the feature normal
    ''' onto SurfPlaneAtMeasureDepth, keeping the boundary vector. The same line on the flipped
    ''' measuring-depth plane gives the flipped hits. Both are also appended to the
    ''' FeatureHitsAtMeasureDepth sets without clearing those. The boundary points are not changed
    ''' here.
    ''' </summary>
    Public Function GetFeatHits() As clsVWHits
        Dim Result As clsVWHits = Me.VWLochmessung.FeatHits
        Result.Clear()
        Dim CurrentMethod As String = $"{NameOf(ClsMP)} - {NameOf(GetFeatHits)}"
        Try


            Dim FeatureNormalLine As New Common.Math.WAI.Line(FeatureCenter, FeatureNormalVector)

            Dim IndexOfFeatHit As Integer
            For Each f In VWLochmessung.FeatHitsBP
                IndexOfFeatHit = VWLochmessung.FeatHitsBP.IndexOf(f) + 1

                Dim FeatLine As New Common.Math.WAI.Line(f.Point, FeatureNormalVector)

                Dim hitFeat = New clsVWHit
                hitFeat.ID = "Feat_" & IndexOfFeatHit
                ' Points are numbered from 1, so IDs read "Feat_1", "FeatFlipped_1" and so on.
                hitFeat.VP.Point = FeatLine.Intersect(VWLochmessung.SurfPlaneAtMeasureDepth)
                hitFeat.VP.Vector = f.Vector

                VWLochmessung.FeatureHitsAtMeasureDepth.Add(hitFeat)
                Result.Add(hitFeat)

                Dim hitFeatFlip = New clsVWHit
                hitFeatFlip.ID = "FeatFlipped_" & IndexOfFeatHit
                hitFeatFlip.VP.Point = FeatLine.Intersect(VWLochmessung.SurfPlaneAtMeasureDepthFlipped)
                hitFeatFlip.VP.Vector = f.Vector

                VWLochmessung.FeatureHitsAtMeasureDepthFlipped.Add(hitFeatFlip)
            Next

            Return Result
        Catch ex As Exception
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Rebuilds the align hits at measuring depth from AlignHitsBP, keeping each boundary vector;
    ''' flipped hits on the flipped measuring-depth plane are appended to AlignHitsFlipped without
    ''' clearing it.
    ''' </summary>
    Public Function GetAlignHits() As clsVWHits
        Dim Result As clsVWHits = Me.VWLochmessung.AlignHits
        Result.Clear()
        Dim CurrentMethod As String = $"{NameOf(ClsMP)} - {NameOf(GetAlignHits)}"
        Try

            Dim FeatureNormalLine As New Common.Math.WAI.Line(FeatureCenter, FeatureNormalVector)

            Dim IndexOfAlignHit As Integer
            For Each f In VWLochmessung.AlignHitsBP
                IndexOfAlignHit = VWLochmessung.AlignHitsBP.IndexOf(f) + 1
                Dim AlignLine As New Common.Math.WAI.Line(f.Point, FeatureNormalVector)

                Dim hitAlign = New clsVWHit
                hitAlign.ID = "AlgnHit_" & IndexOfAlignHit
                hitAlign.VP.Point = AlignLine.Intersect(VWLochmessung.SurfPlaneAtMeasureDepth)
                hitAlign.VP.Vector = f.Vector

                ' Result refers to VWLochmessung.AlignHits, so adding to that property fills the
                ' returned set as well.
                VWLochmessung.AlignHits.Add(hitAlign)
                'Flipped Hits
                Dim hitAlignFlip = New clsVWHit
                hitAlignFlip.ID = "AlgnHitFlipped_" & IndexOfAlignHit
                hitAlignFlip.VP.Point = AlignLine.Intersect(VWLochmessung.SurfPlaneAtMeasureDepthFlipped)
                hitAlignFlip.VP.Vector = f.Vector
                VWLochmessung.AlignHitsFlipped.Add(hitAlignFlip)

            Next

            Return Result
        Catch ex As Exception
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Builds Lagebest hits at the Lage-detection depth. Each LagebestHitsBP point is also cloned
    ''' into LagebestHitsCALC, then dropped along the feature normal onto
    ''' SurfPlaneAtMeasureDepthLageErkennung and its flipped plane. Each vector is the boundary
    ''' vector with its component along that plane's normal removed. The target sets are appended
    ''' to, not cleared; returns True unless an exception is caught.
    ''' </summary>
    Public Function GetLageBestHits() As Boolean
        Dim Result As Boolean = False
        Dim CurrentMethod As String = $"{NameOf(ClsMP)} - {NameOf(GetLageBestHits)}"
        Try


            Dim LageBestNormalPlane As Common.Math.WAI.Plane = Nothing

            Dim IndexOfLagebestHit As Integer
            For Each f In VWLochmessung.LagebestHitsBP

                IndexOfLagebestHit = VWLochmessung.LagebestHitsBP.IndexOf(f) + 1

                'For calculation the hits are needed, but not for G Code
                VWLochmessung.LagebestHitsCALC.Add(f.Clone)


                ' The line runs through the unchanged boundary point, so normal and flipped hits
                ' lie directly above each other.
                Dim LageLine As New Common.Math.WAI.Line(f.Point, FeatureNormalVector)
                Dim hitLage As New clsVWHit
                hitLage.ID = "LagebestHits_" & IndexOfLagebestHit
                hitLage.VP.Point = LageLine.Intersect(VWLochmessung.SurfPlaneAtMeasureDepthLageErkennung)
                LageBestNormalPlane = New Common.Math.WAI.Plane(hitLage.VP.Point, VWLochmessung.SurfPlaneAtMeasureDepthLageErkennung.Vector)
                ' Projecting into the plane removes the normal component: a vector (0.6,0,0.8)
                ' against a plane normal (0,0,1) becomes (0.6,0,0), possibly normalized by
                ' ProjectIntoPlane.
                hitLage.VP.Vector = f.Vector.ProjectIntoPlane(LageBestNormalPlane)

                VWLochmessung.LagebestHits.Add(hitLage)
                'Flipped Hits
                Dim hitLageFlip As New clsVWHit
                hitLageFlip.ID = "LagebestHitsFlipped_" & IndexOfLagebestHit
                hitLageFlip.VP.Point = LageLine.Intersect(VWLochmessung.SurfPlaneAtMeasureDepthLageErkennungFlipped)
                ' The plane for the flipped vector uses the flipped plane's normal, which changes
                ' only the direction removed from the vector.
                LageBestNormalPlane = New Common.Math.WAI.Plane(hitLage.VP.Point, VWLochmessung.SurfPlaneAtMeasureDepthLageErkennungFlipped.Vector)
                hitLageFlip.VP.Vector = f.Vector.ProjectIntoPlane(LageBestNormalPlane)
                VWLochmessung.LagebestHitsFlipped.Add(hitLageFlip)
            Next
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Writes the flip-dependent measurement of the feature into the part program. It places two
    ''' DETERMINE commands after the feature's "&lt;ID&gt;_SK" label, then writes moves, the VAP
    ''' point, Lagebest, IstEbene1 and feature hits behind the command that was current on entry,
    ''' with a move after each group. Returns the end DETERMINE command, or Nothing after any
    ''' failure. Moves has to be set beforehand.
    ''' </summary>
    Public Function SchreibeFeatureMessungFlipDependent() As PCDLRN.Command
        Dim Result As PCDLRN.Command
        Dim CurrentMethod As String = $"{NameOf(clsVWEdgePoints)} - {NameOf(SchreibeFeatureMessungFlipDependent)}"
        Result = Nothing

        Try

            ' Without a command list nothing can be inserted, so this fails early and the method
            ' returns Nothing.
            If CSVFeature.Cmds Is Nothing Then Throw New Exception("CSVFeature.Cmds Is Nothing")

            With CSVFeature.Cmds
                Dim StartAtCommand As PCDLRN.Command = .CurrentCommand

                Dim CurCmdUid As New PCDWrapper.ClsUID(StartAtCommand)
                ' Remembered by UID so the cursor can be put back behind this command after the
                ' label inserts move the insertion point.
                .InsertionPointAfter(StartAtCommand)

                Dim uidLineStart As New PCDWrapper.ClsUID
                Dim uidLineEnd As New PCDWrapper.ClsUID

                ' The label "<ID>_SK" has to exist in the program; without it the method stops
                ' before inserting anything.
                Dim pcdLabelPtr As PCDLRN.Command = .Item(CSVFeature.ID & "_SK")
                If pcdLabelPtr Is Nothing Then Throw New Exception(CSVFeature.ID & "_SK not found")
                ' Prev is called on the label command before the insertion point is placed after
                ' the label.
                pcdLabelPtr.Prev()
                .InsertionPointAfter(pcdLabelPtr)
                'Start Feature
                '<Determine>
                Dim LineStartPtr As PCDLRN.Command = .Add(PCDLRN.OBTYPE.TYPE_GEOMENT_DETERMINE, True)
                ' UIDs of the two DETERMINE commands are kept so they can be found again after the
                ' hits are written.
                uidLineStart = New PCDWrapper.ClsUID(LineStartPtr)
                '</Determine>
                '<Determine>
                Dim EndOfSurfaceHitsLine As PCDLRN.Command = .Add(PCDLRN.OBTYPE.TYPE_GEOMENT_DETERMINE, True)
                ' The second DETERMINE is added directly after the first, giving a start and an
                ' end marker.
                uidLineEnd = New PCDWrapper.ClsUID(EndOfSurfaceHitsLine)
                '</Determine>
                LineStartPtr.ID = "SchreibeFeatureMessungFlipDependent_" & CSVFeature.ID


                '####################################################
                'solange starten, bis ich auf eine Surface Cmd stoße
                '###################################################
                'Move
                CurCmdUid.FindCommandAndPositionCursorBehindIt()
                ' FindCommandAndPositionCursorBehindIt returns the insertion point to the entry
                ' command, so the moves and hits are written there rather than at the label.
                Me.Moves.GetCentralMoveToApproachFeatureFlipDependent.WriteMoveCommand(StartAtCommand)

                '#######################
                'Vap schreiben
                '######################


                'vap schreiben. 
                Dim Vap As clsVWHit = VWLochmessung.GetVAPFlipDependent
                ' GetVAPFlipDependent may return Nothing, in which case only the surrounding moves
                ' are written.
                If Not Vap Is Nothing Then Vap.SchreibeVectorpunkt(StartAtCommand)
                'Move
                Me.Moves.GetCentralMoveToApproachFeatureFlipDependent.WriteMoveCommand(StartAtCommand)

                '########################
                'LageBestHits schreiben.
                '#######################
                CSVFeature.Schreibe.PrehitRetract.ResetPrehitAndRetractToMaxValues(StartAtCommand)
                ' Lagebest and feature hits are written with prehit and retract raised to their
                ' maximum and restored afterwards, so these two groups are bracketed; the
                ' IstEbene1 hits use the values in force.
                Dim SurfaceHits As clsVWHits = VWLochmessung.GetLageBestHitsFlipDependent
                For Each SurfaceHit As clsVWHit In SurfaceHits
                    SurfaceHit.SchreibeVectorpunkt(StartAtCommand)
                Next
                CSVFeature.Schreibe.PrehitRetract.SetPrehitAndRetractToPreviousValues(StartAtCommand)
                'Move
                Me.Moves.GetCentralMoveToApproachFeatureFlipDependent.WriteMoveCommand(StartAtCommand)


                '###################
                'Istebene1 Hits schreiben
                '##################
                Dim IstEbene1Hits As clsVWHits = VWLochmessung.GetIstebene1HitsFlipDependent
                ' GetIstebene1HitsFlipDependent chooses the normal or flipped surface hits; the
                ' choice is made in VWLochmessung.
                For Each Hit As clsVWHit In IstEbene1Hits
                    Hit.SchreibeVectorpunkt(StartAtCommand)
                Next
                'Move
                Me.Moves.GetCentralMoveToApproachFeatureFlipDependent.WriteMoveCommand(StartAtCommand)

                '###################
                'FeatureHitsAtMeasureDepth schreiben. 
                '##################
                CSVFeature.Schreibe.PrehitRetract.ResetPrehitAndRetractToMaxValues(StartAtCommand)
                ' Feature hits at measuring depth get the same prehit and retract bracket as the
                ' Lagebest hits.
                Dim FeatureHits As clsVWHits = VWLochmessung.GetFeatureHitsAtMeasureDepthFlipDependent
                For Each FeatureHit As clsVWHit In FeatureHits
                    FeatureHit.SchreibeVectorpunkt(StartAtCommand)
                Next
                CSVFeature.Schreibe.PrehitRetract.SetPrehitAndRetractToPreviousValues(StartAtCommand)

                'Move
                Me.Moves.GetCentralMoveToApproachFeatureFlipDependent.WriteMoveCommand(StartAtCommand)


                '###################
                'do Anschluss in front uid line start anschlussuid
                '##################
                StartAtCommand = uidLineStart.FindCommandAndPositionCursorBehindIt()
                ' After the hits are written, the start DETERMINE is found again and its ANSCHLUSS
                ' toggle field is set to 0.
                StartAtCommand.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.FT_GEOMENT_ANSCHLUSS, 0)

                ' The cursor ends behind the end DETERMINE, and that command is returned to the
                ' caller.
                StartAtCommand = uidLineEnd.FindCommandAndPositionCursorBehindIt()
                'do G für alle geschriebenen cmds
                Result = StartAtCommand
            End With

        Catch ex As Exception
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Durchstoßt eine Gruppe von Hits (Array) mit einer Ebene in Hit Richtung
    ''' und gibt die durchstoßenen Hits zurück
    ''' </summary>
    ''' <param name="Plane">Die Ebene, die zum Durchstoßen verwendet wird</param>
    ''' <param name="VWHits">Gruppe von Hits (Array) deren Punkte durchstoßen werden.</param>
    ''' <param name="sPlaneID">ID für die Gruppe von Hits (Array)</param>
    ''' <returns>Array von durchstoßenen Hits</returns>
    Public Function PierceHitsByLine(ByVal Plane As Common.Math.WAI.Plane,
                               ByVal VWHits As clsVWHits, ByVal sPlaneID As String) As clsVWHits
        ' Pierces every hit through the CAD model via CADIntersectLine, which searches along the
        ' reversed hit vector; the Plane argument only becomes the result's stored plane. Hit IDs
        ' are sPlaneID plus the 0-based position. If any hit misses, the whole result becomes
        ' Nothing and the loop stops.
        Dim Result As New clsVWHits(CSVFeature, Plane, NameOf(PierceHitsByLine))
        Dim CurrentMethod As String = $"{NameOf(clsVWEdgePoints)} - {NameOf(PierceHitsByLine)}"
        Try

            For Each Hit As clsVWHit In VWHits
                Dim HitIndex = VWHits.IndexOf(Hit)
                Dim PieceHit As New clsVWHit
                ' With the throw flag True a miss raises inside CADIntersectLine, which catches
                ' it, shows it, sets HasErrorsDuringAccessCAD and returns Nothing, so the check
                ' below sees Nothing.
                PieceHit = CADIntersectLine(Hit, True)
                If PieceHit Is Nothing Then
                    ' Discards the hits gathered so far; callers then receive Nothing instead of a
                    ' partial set.
                    Result = Nothing
                    Exit For
                End If
                PieceHit.ID = sPlaneID & "_" & HitIndex
                Result.Add(PieceHit)
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Same piercing as the plane overload, but with an empty Plane for the result and without a
    ''' Nothing check. A missed hit makes the ID assignment raise; the exception is shown and the
    ''' hits gathered before it are returned.
    ''' </summary>
    Public Function PierceHitsByLine(ByVal VWHits As clsVWHits, ByVal sHitsID As String) As clsVWHits
        Dim Result As New clsVWHits(CSVFeature, New Common.Math.WAI.Plane(), sHitsID)
        Dim CurrentMethod As String = $"{NameOf(clsVWEdgePoints)} - {NameOf(PierceHitsByLine)}"
        Try
            For Each Hit As clsVWHit In VWHits
                Dim HitIndex = VWHits.IndexOf(Hit)
                Dim PieceHit As New clsVWHit
                PieceHit = CADIntersectLine(Hit, True)
                ' IDs use the 0-based position, e.g. "HitsNullEinsPierced_0".
                PieceHit.ID = sHitsID & "_" & HitIndex
                Result.Add(PieceHit)
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Intersects a line through the hit, running against the hit vector, with the loaded CAD model
    ''' and returns the far-side surface point with its face normal, wrapped with the CAD handle. A
    ''' miss returns Nothing; when IsThrowExceptionOnCADHitMissed is True the miss is also shown as
    ''' an error and marks HasErrorsDuringAccessCAD. _HitID, if given, names the result and prefixes
    ''' the error text.
    ''' </summary>
    Public Function CADIntersectLine(ByVal VWHitItem As clsVWHit, ByVal IsThrowExceptionOnCADHitMissed As Boolean, Optional ByVal _HitID As String = Nothing) As clsVWHit
        Dim CurrentMethod As String = $"{NameOf(clsVWEdgePoints)} - {NameOf(CADIntersectLine)}"
        Dim Result As New clsVWHit

        Try

            If CSVFeature.Cmds Is Nothing Then Throw New Exception("CSVFeature.Cmds")
            ' The part program is the parent of the command list, and the application two parents
            ' above the program.
            Dim pcdPartProgram As PCDLRN.PartProgram = CSVFeature.Cmds.Parent
            Dim pcdMP As PCDLRN.Application = pcdPartProgram.Parent.Parent
            Dim pcdCADModel As PCDLRN.CadModel = pcdPartProgram.CadModel
            Dim pcdCADHitHandle As PCDLRN.CadHandle = pcdCADModel.GetEmptyCadHandle

            Dim retval As PCDLRN.ENUM_CAD_RESULT
            Dim CAD_GeometryFilter As PCDLRN.ENUM_CAD_GEOMETRY_FILTER_FLAGS
            ' GetCADGeometryFilter substitutes EF_CURVE for EF_POINT on older application
            ' versions.
            CAD_GeometryFilter = GetCADGeometryFilter(pcdMP, PCDLRN.ENUM_CAD_GEOMETRY_FILTER_FLAGS.EF_POINT)

            Dim FeatMeasPtInWorldCoords As Common.Math.WAI.Point = VWHitItem.Point
            Dim FeatMeasVecInWorldCoords As Common.Math.WAI.Vektor3 = VWHitItem.Vector

            Dim hitID As String

            If _HitID Is Nothing Then
                hitID = String.Empty
            Else
                hitID = _HitID
            End If

            ' The vector components are negated, so the search runs opposite to the hit vector;
            ' LI_FARSIDE and CBO_NONE are passed as the intersection and boundary options,
            ' CV_FACE_NORMAL as the vector option.
            retval = pcdCADModel.CADIntersectLine(FeatMeasPtInWorldCoords.X,
                                FeatMeasPtInWorldCoords.Y,
                                FeatMeasPtInWorldCoords.Z,
                                -FeatMeasVecInWorldCoords.I,
                                -FeatMeasVecInWorldCoords.J,
                                -FeatMeasVecInWorldCoords.K,
                                CAD_GeometryFilter,
                                PCDLRN.ENUM_CAD_VECTOR_OPTION.CV_FACE_NORMAL,
                                PCDLRN.ENUM_CAD_SURFACE_BOUNDARY_OPTION.CBO_NONE,
                                PCDLRN.ENUM_CAD_LINE_INTERSECT_FLAGS.LI_FARSIDE,
                                Result.Point.X,
                                Result.Point.Y,
                                Result.Point.Z,
                                Result.Vector.I,
                                Result.Vector.J,
                                Result.Vector.K,
                                pcdCADHitHandle)

            ' Text for the error message: hit ID, point with three decimals, line break, reversed
            ' vector with six decimals.
            Dim strCadMsg As String = String.Format("{7} XYZ=({0:F3}, {1:F3}, {2:F3}){6} IJK=({3:F6}, {4:F6}, {5:F6})",
                                     FeatMeasPtInWorldCoords.X, FeatMeasPtInWorldCoords.Y, FeatMeasPtInWorldCoords.Z,
                                     -FeatMeasVecInWorldCoords.I, -FeatMeasVecInWorldCoords.J, -FeatMeasVecInWorldCoords.K,
                                     Environment.NewLine, hitID)
            ' With CAD_VERSION_ERROR the result is neither accepted nor rejected here and keeps
            ' whatever the call wrote into it.
            If retval <> PCDLRN.ENUM_CAD_RESULT.CAD_VERSION_ERROR Then
                Select Case retval
                    Case PCDLRN.ENUM_CAD_RESULT.CAD_SUCCESS
                        ' A successful intersection is still discarded when any coordinate is
                        ' exactly 0, e.g. a hit at (12.5, 0, 40) counts as missed.
                        If Result.Point.X = 0 OrElse Result.Point.Y = 0 OrElse Result.Point.Z = 0 Then
                            Result = Nothing
                        End If
                    Case Else
                        Result = Nothing
                End Select

                'HIT muss gefunden werden außer Kreis, Quadrat und Schlitz
                If Result Is Nothing Then
                    ' With the flag False a miss stays silent and just returns Nothing.
                    If IsThrowExceptionOnCADHitMissed Then
                        Throw New Exception(String.Format("Couldn't find a interection point on CAD for line at {2}{2}{0}{2}{2} for feature - {1}{2}{2}Please verify that a CAD model is loaded.",
                                                          strCadMsg, CSVFeature.CSVFeatureName, Environment.NewLine))
                    Else
                        'throw no exception because of the feature type circle, square or slot
                    End If
                End If
            End If

            ' Exit Function returns the function's implicit return value, which is not assigned,
            ' so the caller receives Nothing.
            If Result Is Nothing Then
                Result = Nothing
                Exit Function
            End If

            ' The CAD handle filled by the intersection call is kept with the hit.
            Result.WCadHandle = New PCDWrapper.ClsWrapperCadHandle(pcdCADHitHandle)
            If Not _HitID Is Nothing Then Result.ID = _HitID
        Catch ex As Exception
            ' Any exception, including the deliberate miss exception, lands here, marks the CAD
            ' error flag and returns Result as it stands.
            HasErrorsDuringAccessCAD = True
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Keeps the requested filter on newer versions and replaces EF_POINT with EF_CURVE when the
    ''' major version is below 10, or equal to 10 with minor 0. Example: 9.x and 10.0 give EF_CURVE;
    ''' 10.1 and 11.0 keep EF_POINT. Other filter values are returned unchanged.
    ''' </summary>
    Private Function GetCADGeometryFilter(PCD As PCDLRN.Application,
                                          ByVal _CAD_GeometryFilter As PCDLRN.ENUM_CAD_GEOMETRY_FILTER_FLAGS) As PCDLRN.ENUM_CAD_GEOMETRY_FILTER_FLAGS
        Dim CurrentMethod As String = $"{NameOf(clsVWEdgePoints)} - {NameOf(GetCADGeometryFilter)}"
        Dim Result As PCDLRN.ENUM_CAD_GEOMETRY_FILTER_FLAGS = _CAD_GeometryFilter
        Try

            Dim major As Integer = PCD.MajorVersion
            Dim minor As Integer = PCD.MinorVersion

            'filter nur ab 10,0 verwenden
            If major < 10 Or (major = 10 AndAlso minor = 0) Then
                Select Case _CAD_GeometryFilter
                    Case PCDLRN.ENUM_CAD_GEOMETRY_FILTER_FLAGS.EF_POINT
                        Result = PCDLRN.ENUM_CAD_GEOMETRY_FILTER_FLAGS.EF_CURVE
                    Case Else
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Appends one hit per boundary point to the given set: the point is moved 0.1 against its
    ''' vector, dropped along the feature normal onto Plane, and given the plane's normal as vector.
    ''' The set is not cleared first. Returns that same set, or Nothing after an exception.
    ''' </summary>
    Private Function GetHitsNullEinsBehindBoundary(ByVal BoundaryPoints As clsVectorPoints, ByRef HitsNullEinsBehindBoundary As clsVWHits,
                                        ByVal Plane As Common.Math.WAI.Plane, ByVal sHitsID As String) As clsVWHits
        Dim Result As clsVWHits = Nothing
        Dim CurrentMethod As String = $"{NameOf(ClsMP)} - {NameOf(GetHitsNullEinsBehindBoundary)}"
        Try

            For Each Boundary In BoundaryPoints
                Dim BoundaryIndex = BoundaryPoints.IndexOf(Boundary)
                ' Stepping against the vector moves the start point: point (5,0,0) with vector
                ' (-1,0,0) starts the line at (5.1,0,0).
                Dim NullEinsLine As New Common.Math.WAI.Line(Boundary.Point - (0.1) * Boundary.Vector, FeatureNormalVector)
                Dim NullEinsHit As New clsVWHit

                NullEinsHit.VP.Point = NullEinsLine.Intersect(Plane)
                NullEinsHit.VP.Vector = Plane.Vector
                ' Hit numbers here are 1-based, unlike GetHitsInDistanceBehindBoundary.
                NullEinsHit.ID = sHitsID & "_" & (BoundaryIndex + 1)
                HitsNullEinsBehindBoundary.Add(NullEinsHit)
            Next

            Result = HitsNullEinsBehindBoundary
        Catch ex As Exception
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Like GetHitsNullEinsBehindBoundary but with a caller-supplied distance, 0-based hit numbers,
    ''' and a Boolean result: True once every boundary point has been placed, False after an
    ''' exception.
    ''' </summary>
    Public Function GetHitsInDistanceBehindBoundary(ByVal BoundaryPoints As clsVectorPoints, ByRef VWHits As clsVWHits,
                                        ByVal Plane As Common.Math.WAI.Plane, ByVal sHitsID As String, ByVal Distance As Double) As Boolean
        Dim Result As Boolean = False
        Dim CurrentMethod As String = $"{NameOf(ClsMP)} - {NameOf(GetHitsInDistanceBehindBoundary)}"
        Try

            For Each Boundary As Common.Math.WAI.VectorPoint In BoundaryPoints
                Dim BoundaryIndex As Integer = BoundaryPoints.IndexOf(Boundary)
                ' With Distance 0.1, point (5,0,0) and vector (-1,0,0) the line starts at
                ' (5.1,0,0) and runs along FeatureNormalVector to the plane.
                Dim HitLine As New Common.Math.WAI.Line(Boundary.Point - (Distance) * Boundary.Vector, FeatureNormalVector)
                Dim Hit As New clsVWHit
                Hit.VP.Point = HitLine.Intersect(Plane)
                Hit.VP.Vector = Plane.Vector
                ' IDs are sHitsID plus the 0-based position, e.g.
                ' "HitsNullEinsInPierceDistance_0".
                Hit.ID = sHitsID & "_" & BoundaryIndex
                VWHits.Add(Hit)
            Next

            Result = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Result
    End Function
    ''' <summary>
    ''' Implemented by each derived class; no code in this class calls it.
    ''' </summary>
    Public MustOverride Function BerechneMesspunkte() As Boolean

    ''' <summary>
    ''' Implemented by each derived class; no code in this class calls it.
    ''' </summary>
    Public MustOverride Function BerechneMoves() As Boolean


End Class
End Namespace
