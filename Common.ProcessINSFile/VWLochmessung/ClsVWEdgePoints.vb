' Computes, for one CSV feature, the surface, feature, alignment, VAP and Lagebest hit lists of a
' hole measurement, each in a normal and a Flipped variant, and writes the resulting measurement
' commands into a PCDLRN part program. The full constructor runs the whole pipeline: it takes
' edge-point pairs from the CSV, corrects the VAP hit against CAD, derives the remaining lists
' through calls on MP and the local CAD projection functions, computes approach moves in the
' prehit planes, and finally copies every list back into ClsVWLochMessung and assembles the
' TELRILIN edge-point collections. State is shared with the ClsVWLochMessung owner in both
' directions: planes and raw hits are read from it, and it is then overwritten with the derived
' lists. The writing methods depend on that finished state and on the feature's command list. Most
' methods catch their own exceptions, show them in a message box and hand back partial or default
' results instead of throwing.
Imports System.Collections.ObjectModel
Imports System.Globalization
Imports Common.Math.WAI
Imports Common.ProcessINSFile.ProcessINSFile
Imports MessageBox = System.Windows.MessageBox
Imports MessageBoxButton = System.Windows.MessageBoxButton
Imports MessageBoxImage = System.Windows.MessageBoxImage

Namespace VWLochmessung
Public Class clsVWEdgePoints
    Inherits ObservableCollection(Of clsVWEdgePoint)
    ''' <summary>
    ''' Set from the constructor arguments and read by every pipeline step; the parameterless
    ''' constructor leaves all three unset, and AssembleVWEdgePoints fills only CSVFeature and
    ''' VWLochMessung on the collections it builds.
    ''' </summary>
    Private _MP As ClsMP
    Private _CSVFeature As ProcessINSFile.ClsCSVFeature
    Private _VWLochMessung As ClsVWLochMessung
    ''' <summary>
    ''' Each hit list below has a Flipped counterpart, computed from the matching Flipped planes of
    ''' VWLochMessung.
    ''' </summary>
    Private _VapHitsInDistance As clsVWHits
    Private _VapHitsInDistanceFlipped As clsVWHits
    ''' <summary>
    ''' These containers hold the intermediate stages of one hit family (InDistance, NullEins,
    ''' AtBoundary) next to the final Hits and HitsFlipped.
    ''' </summary>
    Private _AlignFeatHits As clsVWEdgePointsHits
    Private _AlignSurfHits As clsVWEdgePointsHits
    Private _SurfaceHits As clsVWEdgePointsHits
    Private _FeatureHits As clsVWHits
    Private _FeatureHitsFlipped As clsVWHits
    ''' <summary>
    ''' The MovesToApproach lists hold one approach point per hit, in the same order as the hits
    ''' they serve, so AssembleVWEdgePoints can pair them by index.
    ''' </summary>
    Private _MovesToApproachVapHits As clsVWHits
    Private _MovesToApproachVapHitsFlipped As clsVWHits
    Private _MovesToApproachSurfaceHits As clsVWHits
    Private _MovesToApproachSurfaceHitsFlipped As clsVWHits
    Private _MovesToApproachFeatureHits As clsVWHits
    Private _MovesToApproachFeatureHitsFlipped As clsVWHits
    Private _MovesToApproachAlignFeatureHits As clsVWHits
    Private _MovesToApproachAlignFeatureHitsFlipped As clsVWHits
    Private _MovesToApproachAlignSurfaceHits As clsVWHits
    Private _MovesToApproachAlignSurfaceHitsFlipped As clsVWHits
    Private _VapHits As clsVWHits
    Private _VapHitsFlipped As clsVWHits
    Private _LageBestHits As clsVWEdgePointsHits
    ''' <summary>
    ''' The full constructor adds no items to this instance itself; the edge points land in these
    ''' four separate collections, built by AssembleVWEdgePoints.
    ''' </summary>
    Private _TELRILINEdgePoints As clsVWEdgePoints
    Private _TELRILINEdgePointsFlipped As clsVWEdgePoints
    Private _TELRILINEdgePointsAlign As clsVWEdgePoints
    Private _TELRILINEdgePointsAlignFlipped As clsVWEdgePoints


    ''' <summary>
    ''' Only creates the four hit containers and runs none of the pipeline; AssembleVWEdgePoints
    ''' uses it to get plain edge-point collections.
    ''' </summary>
    Public Sub New()
        AlignFeatHits = New clsVWEdgePointsHits()
        AlignSurfHits = New clsVWEdgePointsHits()
        SurfaceHits = New clsVWEdgePointsHits()
        LageBestHits = New clsVWEdgePointsHits()
    End Sub

    ''' <summary>
    ''' Order matters here. CSV edge points are read first because they fill SurfaceHits.Hits, which
    ''' GetVapHitFromSurfHit indexes into. Every derived list must exist before the approach moves
    ''' are computed. CreateTELRILINEdgePoints must run last because it copies all lists into
    ''' VWLochMessung.
    ''' </summary>
    Public Sub New(_CSVFeature As ProcessINSFile.ClsCSVFeature,
                   _VWLochMessung As ClsVWLochMessung, _MP As ClsMP)
        'Alle Treffpunkte werden hier gemessen und gespeichert
        AlignFeatHits = New clsVWEdgePointsHits()
        ' The containers must exist before CreateEdgePointHitsFromCSVFeature runs, since it
        ' assigns into SurfaceHits and LageBestHits instead of creating them.
        AlignSurfHits = New clsVWEdgePointsHits()
        SurfaceHits = New clsVWEdgePointsHits()
        LageBestHits = New clsVWEdgePointsHits()
        Dim msgHeader As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWEdgePoints", "Sub New()")
        Try
            ' Stored first because every helper called afterwards reads CSVFeature, VWLochMessung
            ' and MP through the properties.
            CSVFeature = _CSVFeature
            VWLochMessung = _VWLochMessung
            MP = _MP
            ' Registered before any computation, so the owner already points at this instance even
            ' when construction stops at one of the early exits.
            VWLochMessung.TELRILINEdgePoints = Me
            Dim HasEdgePointHits As Boolean = False
            ' True only when the CSV supplied matched, non-empty pairs; it decides below whether
            ' the VAP and surface lists are taken as given or recomputed from the planes.
            HasEdgePointHits = CreateEdgePointHitsFromCSVFeature() 'Edge Points und Hits aus der CSV korrigieren
            ' The CAD error flag is checked after each step that queries CAD; an early exit leaves
            ' the later lists Nothing and skips CreateTELRILINEdgePoints, so VWLochMessung keeps
            ' its previous lists.
            If _MP.HasErrorsDuringAccessCAD Then Exit Sub
            ' Needs SurfaceHits.Hits to be filled, except for the IG type, which returns True
            ' without touching it.
            If Not GetVapHitFromSurfHit() Then Exit Sub
            If _MP.HasErrorsDuringAccessCAD Then Exit Sub
            ' Recomputation runs in two stages: hits are first placed in the plane at pierce
            ' distance, then pierced onto the surface plane; the Flipped run uses the Flipped
            ' planes and the Flipped source lists throughout.
            If (Not HasEdgePointHits) AndAlso (Not CSVFeature.IsVWPlungedHole) Then
                VapHitsInDistance = MP.GetHitsInPlane(VWLochMessung.SurfPlaneInPierceDistance, VWLochMessung.VapHits, "VapHitsInDistance")
                VapHitsInDistanceFlipped = MP.GetHitsInPlane(VWLochMessung.SurfPlaneInPierceDistanceFlipped, VWLochMessung.VapHitsFlipped, "VapHitsInDistanceFlipped")
                VapHits = MP.PierceHitsByLine(VWLochMessung.SurfPlane, VapHitsInDistance, "VapHits")
                VapHitsFlipped = MP.PierceHitsByLine(VWLochMessung.SurfPlaneFlipped, VapHitsInDistanceFlipped, "VapHitsFlipped")
            Else
                ' With CSV pairs or a plunged hole the owner's VAP lists are adopted unchanged.
                VapHits = VWLochMessung.VapHits
                VapHitsFlipped = VWLochMessung.VapHitsFlipped
            End If

            ' The align chain for non-plunged holes: place in the pierce-distance plane, pierce
            ' onto the surface plane, project onto the CAD boundary, then shift by MeasureDepth in
            ' ComputeFeatureHitsFromHitsAtBoundary.
            If Not CSVFeature.IsVWPlungedHole Then
            'Bei AaufA ist nur noch einen AlignPoint
                AlignFeatHits.InDistance = MP.GetHitsInPlane(VWLochMessung.SurfPlaneInPierceDistance, VWLochMessung.AlignHits, "AlignFeatHitsInDistance")
                AlignFeatHits.InDistanceFlipped = MP.GetHitsInPlane(VWLochMessung.SurfPlaneInPierceDistanceFlipped, VWLochMessung.AlignHitsFlipped, "AlignFeatHitsInDistanceFlipped")

                AlignFeatHits.NullEinsInDistance = MP.GetHitsInPlane(VWLochMessung.SurfPlaneInPierceDistance, VWLochMessung.AlignHitsNullEins, "AlignFeatHitsNullEinsInDistance")
                AlignFeatHits.NullEinsInDistanceFlipped = MP.GetHitsInPlane(VWLochMessung.SurfPlaneInPierceDistanceFlipped, VWLochMessung.AlignHitsNullEinsFlipped, "AlignFeatHitsNullEinsInDistanceFlipped")
                AlignFeatHits.NullEins = MP.PierceHitsByLine(VWLochMessung.SurfPlane, AlignFeatHits.NullEinsInDistance, "AlignFeatHitsNullEins")
                AlignFeatHits.NullEinsFlipped = MP.PierceHitsByLine(VWLochMessung.SurfPlaneFlipped, AlignFeatHits.NullEinsInDistanceFlipped, "AlignFeatHitsNullEinsFlipped")
                ' NOTDEFINED keeps the vectors that CADProjectPointToBoundary returned instead of
                ' projecting them into the plane.
                AlignFeatHits.AtBoundary = ProjectedHitsAtBoundary(VWLochMessung.SurfPlane, AlignFeatHits.NullEins, ENUM_PROJECTVECTOR.NOTDEFINED, "AlignFeatHitsAtBoundary")
                AlignFeatHits.AtBoundaryFlipped = ProjectedHitsAtBoundary(VWLochMessung.SurfPlaneFlipped, AlignFeatHits.NullEinsFlipped, ENUM_PROJECTVECTOR.NOTDEFINED, "AlignFeatHitsAtBoundaryFlipped")
                ' The ID prefix works out as "AlignFeat" plus "Hits", i.e. "AlignFeatHits"; the
                ' Flipped call below gives "AlignFeatHitsFlipped".
                AlignFeatHits.Hits = ComputeFeatureHitsFromHitsAtBoundary(VWLochMessung.SurfPlane, AlignFeatHits.AtBoundary, VWLochMessung.AlignHits, "AlignFeatHits".Replace("Hits", String.Empty) + "Hits")
                ' The Flipped result also takes its vectors from the unflipped
                ' VWLochMessung.AlignHits, matched by index.
                AlignFeatHits.HitsFlipped = ComputeFeatureHitsFromHitsAtBoundary(VWLochMessung.SurfPlaneFlipped, AlignFeatHits.AtBoundaryFlipped, VWLochMessung.AlignHits, "AlignFeatHits".Replace("Hits", String.Empty) + "HitsFlipped")
            Else
                ' For plunged holes no geometry is derived: the normal and Flipped slots hold the
                ' very same AlignHits list object.
                AlignFeatHits.Hits = VWLochMessung.AlignHits
                AlignFeatHits.HitsFlipped = VWLochMessung.AlignHits
            End If

            ' Surface-side align hits need only the pierce step; there is no boundary projection
            ' or depth shift as for the feature side.
            If Not CSVFeature.IsVWPlungedHole Then
                AlignSurfHits.InDistance = MP.GetHitsInPlane(VWLochMessung.SurfPlaneInPierceDistance, VWLochMessung.AlignSurfHits, "AlignSurfHitsInDistance")
                AlignSurfHits.InDistanceFlipped = MP.GetHitsInPlane(VWLochMessung.SurfPlaneInPierceDistanceFlipped, VWLochMessung.AlignSurfHitsFlipped, "AlignSurfHitsInDistanceFlipped")
                AlignSurfHits.Hits = MP.PierceHitsByLine(VWLochMessung.SurfPlane, AlignSurfHits.InDistance, "AlignSurfHits".Replace("Hits", String.Empty) + "Hits")
                AlignSurfHits.HitsFlipped = MP.PierceHitsByLine(VWLochMessung.SurfPlaneFlipped, AlignSurfHits.InDistanceFlipped, "AlignSurfHits".Replace("Hits", String.Empty) + "HitsFlipped")
            Else
                AlignSurfHits.Hits = VWLochMessung.AlignSurfHits
                AlignSurfHits.HitsFlipped = VWLochMessung.AlignSurfHitsFlipped
            End If

            ' Same condition as for the VAP hits: with CSV pairs, SurfaceHits was already set by
            ' CreateEdgePointHitsFromCSVFeature and must not be overwritten here.
            If (Not HasEdgePointHits) AndAlso (Not CSVFeature.IsVWPlungedHole) Then
                SurfaceHits.InDistance = MP.GetHitsInPlane(VWLochMessung.SurfPlaneInPierceDistance, VWLochMessung.IstEbene1Hits, "SurfaceHitsInDistance")
                SurfaceHits.InDistanceFlipped = MP.GetHitsInPlane(VWLochMessung.SurfPlaneInPierceDistanceFlipped, VWLochMessung.IstEbene1HitsFlipped, "SurfaceHitsInDistanceFlipped")
                SurfaceHits.Hits = MP.PierceHitsByLine(VWLochMessung.SurfPlane, SurfaceHits.InDistance, "SurfaceHits".Replace("Hits", String.Empty) + "Hits")
                ' A Nothing result ends construction silently, without a message, and the later
                ' steps and CreateTELRILINEdgePoints never run.
                If SurfaceHits.Hits Is Nothing Then Exit Sub
                SurfaceHits.HitsFlipped = MP.PierceHitsByLine(VWLochMessung.SurfPlaneFlipped, SurfaceHits.InDistanceFlipped, "SurfaceHits".Replace("Hits", String.Empty) + "HitsFlipped")
                If SurfaceHits.HitsFlipped Is Nothing Then Exit Sub
                ' IDs are generated only on this recompute path; hits taken from the CSV keep
                ' their own IDs.
                SurfaceHits.CreateVWSurfaceHitIds(CSVFeature)

                ' The NullEins lists are the source for FeatureHits below, so they must be built
                ' before the feature step.
                SurfaceHits.NullEinsInDistance = MP.GetHitsInPlane(VWLochMessung.SurfPlaneInPierceDistance, VWLochMessung.SurfHitsNullEins, "SurfaceHitsNullEinsInDistance")
                SurfaceHits.NullEinsInDistanceFlipped = MP.GetHitsInPlane(VWLochMessung.SurfPlaneInPierceDistanceFlipped, VWLochMessung.SurfHitsNullEinsFlipped, "SurfaceHitsNullEinsInDistanceFlipped")
                SurfaceHits.NullEins = MP.PierceHitsByLine(VWLochMessung.SurfPlane, SurfaceHits.NullEinsInDistance, "SurfaceHitsNullEins")
                If SurfaceHits.NullEins Is Nothing Then Exit Sub
                SurfaceHits.NullEinsFlipped = MP.PierceHitsByLine(VWLochMessung.SurfPlaneFlipped, SurfaceHits.NullEinsInDistanceFlipped, "SurfaceHitsNullEinsFlipped")
                If SurfaceHits.NullEinsFlipped Is Nothing Then Exit Sub
            End If

            If Not CSVFeature.IsVWPlungedHole Then
                ' Skipped when CreateEdgePointHitsFromCSVFeature already filled LageBestHits,
                ' which it does for the HK type.
                If (LageBestHits.Hits Is Nothing OrElse LageBestHits.HitsFlipped Is Nothing) Then
                    LageBestHits.InDistance = MP.GetHitsInPlane(VWLochMessung.SurfPlaneInPierceDistance, VWLochMessung.LagebestHits, "LageBestHitsInDistance")
                    LageBestHits.InDistanceFlipped = MP.GetHitsInPlane(VWLochMessung.SurfPlaneInPierceDistanceFlipped, VWLochMessung.LagebestHitsFlipped, "LageBestHitsInDistanceFlipped")

                    LageBestHits.NullEinsInDistance = MP.GetHitsInPlane(VWLochMessung.SurfPlaneInPierceDistance, VWLochMessung.LagebestHitsNullEins, "LageBestHitsNullEinsInDistance")
                    LageBestHits.NullEinsInDistanceFlipped = MP.GetHitsInPlane(VWLochMessung.SurfPlaneInPierceDistanceFlipped, VWLochMessung.LagebestHitsNullEinsFlipped, "LageBestHitsNullEinsInDistanceFlipped")

                    LageBestHits.NullEins = MP.PierceHitsByLine(VWLochMessung.SurfPlane, LageBestHits.NullEinsInDistance, "LageBestHitsNullEins")
                    If LageBestHits.NullEins Is Nothing Then Exit Sub
                    LageBestHits.NullEinsFlipped = MP.PierceHitsByLine(VWLochMessung.SurfPlaneFlipped, LageBestHits.NullEinsInDistanceFlipped, "LageBestHitsNullEinsFlipped")
                    If LageBestHits.NullEinsFlipped Is Nothing Then Exit Sub

                    ' Vectors come from VWLochMessung.LagebestHits by index for both variants,
                    ' then are projected into the respective plane.
                    LageBestHits.Hits = ComputeLageBestHitsFromHitsAtBoundary(VWLochMessung.SurfPlane, LageBestHits.NullEins, VWLochMessung.LagebestHits, "LageBestHits".Replace("Hits", String.Empty) + "Hits")
                    LageBestHits.HitsFlipped = ComputeLageBestHitsFromHitsAtBoundary(VWLochMessung.SurfPlaneFlipped, LageBestHits.NullEinsFlipped, VWLochMessung.LagebestHits, "LageBestHits".Replace("Hits", String.Empty) + "HitsFlipped")
                End If
            Else
                ' In the plunged case HK with CSV pairs reuses the feature hits as Lagebest hits;
                ' every other case takes the owner's LagebestHits, and in both cases normal and
                ' Flipped share one list.
                Dim IsHK As Boolean = False
                If HasEdgePointHits Then
                    Select Case CSVFeature.EnumVWMP

                        Case ENUM_VWMP.HK
                            IsHK = True
                    End Select
                End If
                If IsHK Then
                    LageBestHits.Hits = FeatureHits
                    LageBestHits.HitsFlipped = FeatureHits
                Else
                    LageBestHits.Hits = VWLochMessung.LagebestHits
                    LageBestHits.HitsFlipped = VWLochMessung.LagebestHits
                End If
            End If

            ' Feature hits are derived from the surface NullEins hits shifted by MeasureDepth;
            ' with CSV pairs they were already set from the CSV.
            If (Not HasEdgePointHits) AndAlso (Not CSVFeature.IsVWPlungedHole) Then
                FeatureHits = ComputeFeatureHitsFromHitsAtBoundary(VWLochMessung.SurfPlane, SurfaceHits.NullEins, VWLochMessung.FeatHits, "FeatureHits")
                ' The Flipped run reads its vectors from a clone of FeatHits rather than from the
                ' list itself.
                FeatureHitsFlipped = ComputeFeatureHitsFromHitsAtBoundary(VWLochMessung.SurfPlaneFlipped, SurfaceHits.NullEinsFlipped, DirectCast(VWLochMessung.FeatHits.Clone, clsVWHits), "FeatureHitsFlipped")
            End If

            ' For plunged holes the prehit plane is moved to FeatureCenterCAD plus
            ' PlungedHoleSaveDistance along the plane vector, e.g. centre (0,0,0), distance 10,
            ' vector (0,0,1) gives (0,0,10); only the plane on the side chosen by
            ' IsFeatureVektorGleichDurchzugsVektor is moved, and it must happen before the
            ' approach moves below are intersected with it.
            If CSVFeature.IsVWPlungedHole Then
                If VWLochMessung.IsFeatureVektorGleichDurchzugsVektor Then
                    VWLochMessung.SurfPlaneInPrehitDistance.Point = CSVFeature.MathAttibutesMTA.FeatureCenterCAD + VWLochMessung.PlungedHoleSaveDistance * VWLochMessung.SurfPlaneInPrehitDistance.Vector
                Else
                    VWLochMessung.SurfPlaneInPrehitDistanceFlipped.Point = CSVFeature.MathAttibutesMTA.FeatureCenterCAD + VWLochMessung.PlungedHoleSaveDistance * VWLochMessung.SurfPlaneInPrehitDistanceFlipped.Vector
                End If
            End If
            ' Approach moves for the align hits are computed in every case, plunged or not.
            MovesToApproachAlignFeatureHits = ComputeMovesToApprachFeatureHits(VWLochMessung.SurfPlaneInPrehitDistance, AlignFeatHits.Hits, "MovesToApproachAlignFeatureHits")
            MovesToApproachAlignFeatureHitsFlipped = ComputeMovesToApprachFeatureHits(VWLochMessung.SurfPlaneInPrehitDistanceFlipped, AlignFeatHits.HitsFlipped, "MovesToApproachAlignFeatureHitsFlipped")
            MovesToApproachAlignSurfaceHits = ComputeMovesToApprachSurfaceHits(VWLochMessung.SurfPlaneInPrehitDistance, AlignSurfHits.Hits, "MovesToApproachAlignSurfaceHits")
            MovesToApproachAlignSurfaceHitsFlipped = ComputeMovesToApprachSurfaceHits(VWLochMessung.SurfPlaneInPrehitDistanceFlipped, AlignSurfHits.HitsFlipped, "MovesToApproachAlignSurfaceHitsFlipped")

            ' Surface and VAP approach moves exist only for plunged holes; elsewhere
            ' MovesToApproachSurfaceHits stays Nothing and AssembleVWEdgePoints attaches no
            ' surface move to the edge points.
            If CSVFeature.IsVWPlungedHole Then
                MovesToApproachSurfaceHits = ComputeMovesToApprachSurfaceHits(VWLochMessung.SurfPlaneInPrehitDistance, SurfaceHits.Hits, "MovesToApproachSurfaceHits")
                MovesToApproachSurfaceHitsFlipped = ComputeMovesToApprachSurfaceHits(VWLochMessung.SurfPlaneInPrehitDistanceFlipped, SurfaceHits.HitsFlipped, "MovesToApproachSurfaceHitsFlipped")
                MovesToApproachVapHits = ComputeMovesToApprachSurfaceHits(VWLochMessung.SurfPlaneInPrehitDistance, VapHits, "MovesToApproachVapHits")
                MovesToApproachVapHitsFlipped = ComputeMovesToApprachSurfaceHits(VWLochMessung.SurfPlaneInPrehitDistanceFlipped, VapHitsFlipped, "MovesToApproachVapHitsFlipped")
            End If
            ' FeatureHits may be Nothing here; the helper then returns an empty list.
            MovesToApproachFeatureHits = ComputeMovesToApprachFeatureHits(VWLochMessung.SurfPlaneInPrehitDistance, FeatureHits, "MovesToApproachFeatureHits")
            MovesToApproachFeatureHitsFlipped = ComputeMovesToApprachFeatureHits(VWLochMessung.SurfPlaneInPrehitDistanceFlipped, FeatureHitsFlipped, "MovesToApproachFeatureHitsFlipped")

            ' Runs last so it copies the final lists into VWLochMessung and can pair hits with
            ' their approach moves.
            CreateTELRILINEdgePoints()
        Catch ex As Exception
            ' Any exception leaves the instance holding whatever was assigned before the failure.
            MessageBox.Show(ex.Message, msgHeader, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    Public Property MP As ClsMP
        Set(value As ClsMP)
            _MP = value
        End Set
        Get
            Return _MP
        End Get
    End Property

    Public Property CSVFeature() As ProcessINSFile.ClsCSVFeature
        Set(ByVal value As ProcessINSFile.ClsCSVFeature)
            _CSVFeature = value
        End Set
        Get
            Return _CSVFeature
        End Get
    End Property

    Public Property VWLochMessung() As ClsVWLochMessung
        Set(ByVal value As ClsVWLochMessung)
            _VWLochMessung = value
        End Set
        Get
            Return _VWLochMessung
        End Get
    End Property
    Public Property VapHitsInDistance() As clsVWHits
        Set(ByVal value As clsVWHits)
            _VapHitsInDistance = value
        End Set
        Get
            Return _VapHitsInDistance
        End Get
    End Property
    Public Property VapHitsInDistanceFlipped() As clsVWHits
        Set(ByVal value As clsVWHits)
            _VapHitsInDistanceFlipped = value
        End Set
        Get
            Return _VapHitsInDistanceFlipped
        End Get
    End Property
    Public Property AlignFeatHits() As clsVWEdgePointsHits
        Set(ByVal value As clsVWEdgePointsHits)
            _AlignFeatHits = value
        End Set
        Get
            Return _AlignFeatHits
        End Get
    End Property
    Public Property AlignSurfHits() As clsVWEdgePointsHits
        Set(ByVal value As clsVWEdgePointsHits)
            _AlignSurfHits = value
        End Set
        Get
            Return _AlignSurfHits
        End Get
    End Property
    Public Property SurfaceHits() As clsVWEdgePointsHits
        Set(ByVal value As clsVWEdgePointsHits)
            _SurfaceHits = value
        End Set
        Get
            Return _SurfaceHits
        End Get
    End Property
    Public Property FeatureHits() As clsVWHits
        Set(ByVal value As clsVWHits)
            _FeatureHits = value
        End Set
        Get
            Return _FeatureHits
        End Get
    End Property
    Public Property FeatureHitsFlipped() As clsVWHits
        Set(ByVal value As clsVWHits)
            _FeatureHitsFlipped = value
        End Set
        Get
            Return _FeatureHitsFlipped
        End Get
    End Property
    ''' <summary>
    ''' Gives the first VAP approach move, or Nothing when the list was never set; the full
    ''' constructor fills that list only for plunged holes.
    ''' </summary>
    Public ReadOnly Property MoveToApproachVapHit() As clsVWHit
        Get
            If MovesToApproachVapHits Is Nothing Then
                Return Nothing
            Else
                Return MovesToApproachVapHits(0)
            End If

        End Get
    End Property
    Public ReadOnly Property MoveToApproachVapHitFlipped() As clsVWHit
        Get
            If MovesToApproachVapHitsFlipped Is Nothing Then
                Return Nothing
            Else
                Return MovesToApproachVapHitsFlipped(0)
            End If

        End Get
    End Property

    Public Property MovesToApproachVapHits() As clsVWHits
        Set(ByVal value As clsVWHits)
            _MovesToApproachVapHits = value
        End Set
        Get
            Return _MovesToApproachVapHits
        End Get
    End Property
    Public Property MovesToApproachVapHitsFlipped() As clsVWHits
        Set(ByVal value As clsVWHits)
            _MovesToApproachVapHitsFlipped = value
        End Set
        Get
            Return _MovesToApproachVapHitsFlipped
        End Get
    End Property
    Public Property MovesToApproachSurfaceHits() As clsVWHits
        Set(ByVal value As clsVWHits)
            _MovesToApproachSurfaceHits = value
        End Set
        Get
            Return _MovesToApproachSurfaceHits
        End Get
    End Property
    Public Property MovesToApproachSurfaceHitsFlipped() As clsVWHits
        Set(ByVal value As clsVWHits)
            _MovesToApproachSurfaceHitsFlipped = value
        End Set
        Get
            Return _MovesToApproachSurfaceHitsFlipped
        End Get
    End Property

    Public Property MovesToApproachFeatureHits() As clsVWHits
        Set(ByVal value As clsVWHits)
            _MovesToApproachFeatureHits = value
        End Set
        Get
            Return _MovesToApproachFeatureHits
        End Get
    End Property

    Public Property MovesToApproachFeatureHitsFlipped() As clsVWHits
        Set(ByVal value As clsVWHits)
            _MovesToApproachFeatureHitsFlipped = value
        End Set
        Get
            Return _MovesToApproachFeatureHitsFlipped
        End Get
    End Property
    Public Property MovesToApproachAlignFeatureHits() As clsVWHits
        Set(ByVal value As clsVWHits)
            _MovesToApproachAlignFeatureHits = value
        End Set
        Get
            Return _MovesToApproachAlignFeatureHits
        End Get
    End Property
    Public Property MovesToApproachAlignFeatureHitsFlipped() As clsVWHits
        Set(ByVal value As clsVWHits)
            _MovesToApproachAlignFeatureHitsFlipped = value
        End Set
        Get
            Return _MovesToApproachAlignFeatureHitsFlipped
        End Get
    End Property
    Public Property MovesToApproachAlignSurfaceHits() As clsVWHits
        Set(ByVal value As clsVWHits)
            _MovesToApproachAlignSurfaceHits = value
        End Set
        Get
            Return _MovesToApproachAlignSurfaceHits
        End Get
    End Property
    Public Property MovesToApproachAlignSurfaceHitsFlipped() As clsVWHits
        Set(ByVal value As clsVWHits)
            _MovesToApproachAlignSurfaceHitsFlipped = value
        End Set
        Get
            Return _MovesToApproachAlignSurfaceHitsFlipped
        End Get
    End Property

    Public Property VapHits() As clsVWHits
        Set(ByVal value As clsVWHits)
            _VapHits = value
        End Set
        Get
            Return _VapHits
        End Get
    End Property
    Public Property VapHitsFlipped() As clsVWHits
        Set(ByVal value As clsVWHits)
            _VapHitsFlipped = value
        End Set
        Get
            Return _VapHitsFlipped
        End Get
    End Property
    Public Property LageBestHits() As clsVWEdgePointsHits
        Set(ByVal value As clsVWEdgePointsHits)
            _LageBestHits = value
        End Set
        Get
            Return _LageBestHits
        End Get
    End Property
    Public Property TELRILINEdgePoints() As clsVWEdgePoints
        Set(ByVal value As clsVWEdgePoints)
            _TELRILINEdgePoints = value
        End Set
        Get
            Return _TELRILINEdgePoints
        End Get
    End Property
    Public Property TELRILINEdgePointsFlipped() As clsVWEdgePoints
        Set(ByVal value As clsVWEdgePoints)
            _TELRILINEdgePointsFlipped = value
        End Set
        Get
            Return _TELRILINEdgePointsFlipped
        End Get
    End Property
    Public Property TELRILINEdgePointsAlign() As clsVWEdgePoints
        Set(ByVal value As clsVWEdgePoints)
            _TELRILINEdgePointsAlign = value
        End Set
        Get
            Return _TELRILINEdgePointsAlign
        End Get
    End Property
    Public Property TELRILINEdgePointsAlignFlipped() As clsVWEdgePoints
        Set(ByVal value As clsVWEdgePoints)
            _TELRILINEdgePointsAlignFlipped = value
        End Set
        Get
            Return _TELRILINEdgePointsAlignFlipped
        End Get
    End Property


    ''' <summary>
    ''' Same IDs as FeatureHitsIDList, in collection order, but without error handling.
    ''' </summary>
    Public ReadOnly Property FeatureHitsList As List(Of String)
        Get
            'Return ID of FeatureHitsList
            FeatureHitsList = (From X As clsVWEdgePoint In Me Select X.HitOnFeatureID).ToList

            Return FeatureHitsList
        End Get
    End Property
    ''' <summary>
    ''' Returns TELRILINEdgePointsFlipped when the feature is marked for vector flip, otherwise
    ''' TELRILINEdgePoints. Either one is Nothing for a feature with a measured plane, because
    ''' CreateTELRILINEdgePoints builds neither in that case.
    ''' </summary>
    Public ReadOnly Property GetTELRILINEdgePointHitsListFlipDependent As clsVWEdgePoints
        Get
            GetTELRILINEdgePointHitsListFlipDependent = TELRILINEdgePoints
            If CSVFeature.IsMarkedForFlipVector Then
                GetTELRILINEdgePointHitsListFlipDependent = TELRILINEdgePointsFlipped
            End If
            Return GetTELRILINEdgePointHitsListFlipDependent
        End Get
    End Property
    ''' <summary>
    ''' Copies the items into a new list, so adding to or removing from the result does not change
    ''' this collection.
    ''' </summary>
    Public ReadOnly Property ToList() As List(Of clsVWEdgePoint)
        Get

            ToList = New List(Of clsVWEdgePoint)
            For Each Item As clsVWEdgePoint In Me
                ToList.Add(Item)
            Next
            Return ToList
        End Get
    End Property

    ''' <summary>
    ''' On an exception the message is shown and the IDs collected up to that point are returned.
    ''' </summary>
    Public Function SurfaceHitsIDList() As List(Of String)
        'Return ID of SurfaceHitsList
        Dim msgHeader As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWEdgePoints", "SurfaceHitsIDList")
        SurfaceHitsIDList = New List(Of String)

        Try
            For Each Item As clsVWEdgePoint In Me
                SurfaceHitsIDList.Add(Item.HitOnSurfaceID)
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, msgHeader, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return SurfaceHitsIDList
    End Function
    Public Function FeatureHitsIDList() As List(Of String)

        'Return ID of FeatureHitsList
        Dim msgHeader As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWEdgePoints", "FeatureHitsIDList")
        FeatureHitsIDList = New List(Of String)

        Try
            For Each Item As clsVWEdgePoint In Me
                FeatureHitsIDList.Add(Item.HitOnFeatureID)
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, msgHeader, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return FeatureHitsIDList
    End Function

    ''' <summary>
    ''' Expects the full pipeline to have run on VWLochMessung and CSVFeature.Cmds to be set. The
    ''' command sequence is VAP vector point, move, prehit/retract reset, Lagebest hits, move, align
    ''' edge points, then surface and feature measurement, then prehit/retract restore. Returns the
    ''' second anchor command, or Nothing when anything fails.
    ''' </summary>
    Public Function SchreibeFeatureMessungFlipDependent() As PCDLRN.Command
        'Bild2 KK-Messung im DDD.rtf
        'Feature(VAP) An Banknullebene Punkte Messen
        Dim msgHeader As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWEdgePoints", "SchreibeFeatureMessungFlipDependent")
        SchreibeFeatureMessungFlipDependent = Nothing
        Try

            ' Checked first because every insertion below goes through this command list.
            If CSVFeature.Cmds Is Nothing Then Throw New Exception("CSVFeature.Cmds Is Nothing")

            Dim cmds As PCDLRN.Commands = CSVFeature.Cmds
            Dim cmdOnEntry As PCDLRN.Command = cmds.CurrentCommand
            Dim uidCmdOnEntry As New Common.PCDWrapper.ClsUID(cmdOnEntry)

            cmds.InsertionPointAfter(cmdOnEntry)

            Dim vwEdgePointID As New Common.PCDWrapper.ClsUID
            Dim cmdGoToFirstHit As PCDLRN.Command
            Dim uidGoToFirstHit As New Common.PCDWrapper.ClsUID

            ' The anchor is looked up by ID, e.g. feature ID "F1" looks for "F1_SK"; without it an
            ' exception is thrown and Nothing is returned.
            Dim CMD As PCDLRN.Command = cmds.Item(String.Concat(CSVFeature.ID, "_SK"))
            If CMD Is Nothing Then Throw New Exception(String.Concat(CSVFeature.ID, "_SK not found"))

            CMD.Prev()
            cmds.InsertionPointAfter(CMD)

            ' The first added command is an anchor: its ClsUID is kept so the cursor can be put
            ' back behind it after the measurement has been written.
            cmdGoToFirstHit = cmds.Add(CType(752, PCDLRN.OBTYPE), True)
            vwEdgePointID = New Common.PCDWrapper.ClsUID(cmdGoToFirstHit)

            Dim cmdSetPrehitDistanceAndRetractDistAndLageBestSTart As PCDLRN.Command
            Dim uidSetPrehitDistanceAndRetractDistAndLageBestSTart As Common.PCDWrapper.ClsUID

            ' The second anchor; the method ends by placing the cursor behind it and returning it.
            cmdSetPrehitDistanceAndRetractDistAndLageBestSTart = cmds.Add(CType(753, PCDLRN.OBTYPE), True)
            uidSetPrehitDistanceAndRetractDistAndLageBestSTart = New Common.PCDWrapper.ClsUID(cmdSetPrehitDistanceAndRetractDistAndLageBestSTart)

            'Edges auf Bauteiloberfläche messen RF_KK_A06_34_HK_1_EDG1----------------------------------------------------------------
            cmdGoToFirstHit.ID = String.Concat("SchreibeFeatureMessungFlipDependent_", CSVFeature.ID)

            'Auf FeatureVektor (Ermittel der Bauteiloberfläche oder Banknullebene) fahren
            cmdOnEntry = vwEdgePointID.FindCommandAndPositionCursorBehindIt
            ' One move is fetched and written twice, before the Lagebest hits and again before the
            ' edge points, so both blocks start from the same position.
            Dim cmdMWA As ClsMove = VWLochMessung.MP.Moves.GetCentralMoveToApproachFeatureFlipDependent 'KK

            'VAP_RF_KK_A01_15_HK_1(BOU) F(D) 
            VWLochMessung.GetVAPFlipDependent.SchreibeVectorpunkt(cmdOnEntry)
            ' Written right after the VAP point, so the move follows the VAP measurement.
            cmdMWA.WriteMoveCommand(cmdOnEntry)

            'Bei PlungedHole muss vor der LageBest Messung wieder auf Retract und Prehit Default Values gesetzt werden
            CSVFeature.Schreibe.PrehitRetract.ResetPrehitAndRetractToMaxValues(cmdOnEntry)

            '2. Lagebest
            VWLochMessung.GetLageBestHitsFlipDependent.SchreibeHitsAlsVektorpunkt(cmdOnEntry)

            'TELRILIN-KEI
            cmdMWA.WriteMoveCommand(cmdOnEntry)


            ' The align edge points come from VWLochMessung, i.e. the TELRILINEdgePointsAlign
            ' lists that CreateTELRILINEdgePoints assembled.
            VWLochMessung.GetVWEdgePointsAlignFlipDependent.SchreibeEdgePointHitsMessung(cmdOnEntry)


            ' This branch must match CreateTELRILINEdgePoints. With a measured plane no TELRILIN edge points
            ' are built, so the surface and feature hits are written as vector points instead.
            If CSVFeature.HasMeasuredPlane Then
                VWLochMessung.GetSurfHitsFlipDependent.SchreibeHitsAlsVektorpunkt(cmdOnEntry)
                VWLochMessung.GetFeatfHitsFlipDependent.SchreibeHitsAlsVektorpunkt(cmdOnEntry)
            Else
                VWLochMessung.GetVWEdgePointsFlipDependent.SchreibeEdgePointHitsMessung(cmdOnEntry)
            End If
            ' Undoes the reset made before the Lagebest hits, so commands after this block run
            ' with the earlier prehit and retract values.
            CSVFeature.Schreibe.PrehitRetract.SetPrehitAndRetractToPreviousValues(cmdOnEntry)

            'This command is for better reading of the NCF-Files It has not any effect on the program itself
            Dim _FeaturehitList As List(Of String) = (From x As clsVWHit In FeatureHits Select x.ID).ToList
            ' Goes back to the first anchor to change one of its fields after the whole sequence
            ' exists.
            cmdOnEntry = vwEdgePointID.FindCommandAndPositionCursorBehindIt

            cmdOnEntry.SetToggleString(1, CType(136, PCDLRN.ENUM_FIELD_TYPES), 0)
            ' Ends behind the second anchor; that command becomes the return value, so the caller
            ' carries on inserting after it.
            cmdOnEntry = uidSetPrehitDistanceAndRetractDistAndLageBestSTart.FindCommandAndPositionCursorBehindIt


            SchreibeFeatureMessungFlipDependent = cmdOnEntry

        Catch ex As Exception
            MessageBox.Show(ex.Message, msgHeader, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return SchreibeFeatureMessungFlipDependent

    End Function
    ''' <summary>
    ''' Inserts one marked command after cmd for each edge point of this collection; cmd is ByRef,
    ''' so the caller's variable ends on the last inserted command. With an empty collection cmd is
    ''' returned unchanged.
    ''' </summary>
    Public Function SchreibeProjecktionFeaturHitsInSollebene1(ByRef cmd As PCDLRN.Command, sSollebene1 As String) As PCDLRN.Command
        Dim msgHeader As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWEdgePoints", "SchreibeFeatureMessungFlipDependent")
        SchreibeProjecktionFeaturHitsInSollebene1 = cmd
        Dim cmds As PCDLRN.Commands
        Try

            If cmd Is Nothing Then Throw New Exception("cmd Is Nothing")

            ' The command list comes from cmd itself, not from CSVFeature.Cmds.
            cmds = cmd.Cmds
            cmds.InsertionPointAfter(cmd)

            For Each eP As clsVWEdgePoint In Me

                cmd = cmds.Add(CType(512, PCDLRN.OBTYPE), True)
                cmd.Marked = True
                cmd.SetToggleString(2, CType(131, PCDLRN.ENUM_FIELD_TYPES), 0)
                If cmd.FeatureCommand Is Nothing Then

                End If
            Next


            SchreibeProjecktionFeaturHitsInSollebene1 = cmd

        Catch ex As Exception
            MessageBox.Show(ex.Message, msgHeader, MessageBoxButton.OK, MessageBoxImage.Exclamation)

        End Try

    End Function
    ''' <summary>
    ''' Corrects VWLochMessung.VapHit against CAD and derives VapHitFlipped from it. The distance of
    ''' a surface hit from the centre of the feature plane at pierce distance sets how far the
    ''' search start lies from that centre. Returns False when CAD reports errors or an exception
    ''' occurs; the constructor then stops.
    ''' </summary>
    Public Function GetVapHitFromSurfHit() As Boolean
        Dim bOK As Boolean = False
        Dim msgHeader As String = String.Format("{0} - {1}", "clsVWEdgePoints", "GetVapHitFromSurfHit")
        Try
            Dim VapHitsOnEntry As clsVWHits = VWLochMessung.VapHits
            Dim sollEbene1OnBF As Vektor3
            Dim lenVAPofFeaturePlane As Double = 0
            Select Case CSVFeature.EnumVWMP

                ' For IG the VAP is left as it is and the method reports success.
                Case ENUM_VWMP.IG 'kein CAD möglich
                    bOK = True
                    Return bOK
                Case ENUM_VWMP.CK, ENUM_VWMP.GK, ENUM_VWMP.HK
                    ' These types use the first surface hit, so SurfaceHits.Hits needs at least
                    ' one entry.
                    Dim EP1ProjectedToFeaturePlaneInPierceDistance As Point = SurfaceHits.Hits(0).Point.ProjectToPlane(VWLochMessung.FeaturePlaneInPierceDistance)
                    sollEbene1OnBF = (EP1ProjectedToFeaturePlaneInPierceDistance - VWLochMessung.FeaturePlaneInPierceDistance.Point).ToNormalizedVector
                    lenVAPofFeaturePlane = (EP1ProjectedToFeaturePlaneInPierceDistance - VWLochMessung.FeaturePlaneInPierceDistance.Point).Lenght
                Case ENUM_VWMP.DK, ENUM_VWMP.EK, ENUM_VWMP.II, ENUM_VWMP.IK
                    ' These types use the second surface hit, so at least two entries are needed.
                    Dim EP2ProjectedToFeaturePlaneInPierceDistance As Point = SurfaceHits.Hits(1).Point.ProjectToPlane(VWLochMessung.FeaturePlaneInPierceDistance)
                    sollEbene1OnBF = (EP2ProjectedToFeaturePlaneInPierceDistance - VWLochMessung.FeaturePlaneInPierceDistance.Point).ToNormalizedVector
                    lenVAPofFeaturePlane = (EP2ProjectedToFeaturePlaneInPierceDistance - VWLochMessung.FeaturePlaneInPierceDistance.Point).Lenght
                    ' For example a length of 20 with MP.L = 8 and MP.W = 4 gives 20 - 4 + 2 = 18.
                    lenVAPofFeaturePlane = lenVAPofFeaturePlane - MP.L / 2 + MP.W / 2

                ' These types set no distance, so the offset below reduces to 2 along the reversed
                ' VapBP(0) vector.
                Case ENUM_VWMP.GA 'RF_KK_A08_14_GA_1
                Case ENUM_VWMP.GB 'TELRILIN_KK_A01_19_GB_1_DOM_Loch Dim Toleranz WIL auto
                Case ENUM_VWMP.HA 'TELRILIN_KK_A08_01_HA_1_DOM_EL_030 36    mm RBD 0,05 P4200 Loch Dim Toleranz EL_030_HA_1 wil auto
                Case ENUM_VWMP.HB 'DDD VERBINDUNG Testmessung
                Case ENUM_VWMP.IH 'Nuten
            End Select

            ' The offset is the distance plus 2 along the reversed first VapBP vector, e.g.
            ' distance 8 gives 10 units; the two candidates lie symmetric about the plane centre.
            Dim Prop As Point = ((lenVAPofFeaturePlane + 2) * -VWLochMessung.VapBP(0).Vector).ToPoint
            Dim VAPInPlus As Point = VWLochMessung.FeaturePlaneInPierceDistance.Point + Prop
            Dim VAPInMinus As Point = VWLochMessung.FeaturePlaneInPierceDistance.Point - Prop
            ' The search runs against the feature plane vector and keeps the current VAP hit's ID.
            Dim hit As New ClsVWHit(VAPInPlus, -VWLochMessung.FeaturePlane.Vector, VWLochMessung.VapHit.ID)
            'Master in der Distanz zur Bank ohne Berührung schneiden
            Dim VAPOnCADBoundary As ClsVWHit = MP.CADIntersectLine(hit, False, String.Format("VAP_{0}", CSVFeature.ID))
            ' When the plus side finds no CAD intersection, the mirrored start point on the minus
            ' side is tried with the other flag value.
            If VAPOnCADBoundary Is Nothing Then
                hit = New ClsVWHit(VAPInMinus, -VWLochMessung.FeaturePlane.Vector, VWLochMessung.VapHit.ID)
                VAPOnCADBoundary = MP.CADIntersectLine(hit, True, String.Format("VAP_OTHERSIDE_{0}", CSVFeature.ID))
            End If
            ' When neither side hits CAD, the existing VapHit stays in place and is still flipped
            ' below.
            If VAPOnCADBoundary IsNot Nothing Then VWLochMessung.VapHit = VAPOnCADBoundary
            If _MP.HasErrorsDuringAccessCAD Then Return bOK
            ' The Flipped VAP always derives from the final VapHit, so it is computed after the
            ' correction.
            VWLochMessung.VapHitFlipped = GetFlippeHitFromCAD(VWLochMessung.VapHit, String.Format("VAPFLIPPED_{0}", CSVFeature.ID))

            bOK = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, msgHeader, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bOK
    End Function

    ''' <summary>
    ''' Returns True only when the CSV holds the same, non-zero number of surface and feature pairs.
    ''' With zero pairs the owner's SurfHits and FeatHits are used instead and False is returned.
    ''' With unequal counts it returns False before any list is stored, leaving FeatureHits and
    ''' SurfaceHits.Hits unchanged.
    ''' </summary>
    Public Function CreateEdgePointHitsFromCSVFeature() As Boolean
        'Hole EdgePoints aus CSV
        'Imports all EdgePoints in CSV_OPR.Pairs 
        'Selektiere die TELRILIN-Hitpoints aus allen Punkten, die ID "TELRILIN_HOLE_PT" im Namen hat
        'Erstelle eine HitList aus den ausgewählten Punkten und 
        'Selektiere die TELRILIN-Surfacehitpoints aus allen Punkten, die ID "TELRILIN_SUR_PT" im Namen hat
        'Erstelle eine HitList aus den ausgewählten Punkten und
        'Vergleiche beide Listen, ob diese die GLEICHE Anzahl von Elementen enthalten
        'Der Rest ist von jeder Messroutine abhängig:
        Dim msgHeader As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWEdgePoints", "CreateEdgePointHitsFromCSVFeature")
        CreateEdgePointHitsFromCSVFeature = False
        Try
            Dim FeatureHitList As New clsVWHits(CSVFeature, VWLochMessung.FeaturePlane, "FeatHits")
            Dim SurfaceHitList As New clsVWHits(CSVFeature, VWLochMessung.SurfPlane, "SurfHits")

            Dim OPR As CSV_OPR = CSVFeature.OPR
            Dim ParentFeature = CSVFeature.Parent

            ' Pairs are taken in OPR.Pairs order, and that order alone links a surface hit to its
            ' feature hit later, since every pairing is by index.
            For Each oPair As oPair In OPR.Pairs
                'Aus Edge IDs die EdgePoints raussuchen
                'Die Texte müssen mit dem Text der Kondensierungsprogramme übereinstimmen
                If oPair.RoleName.StartsWith("TELRILIN_SUR_PT") Then
                    'Erstelle und St. Punkte an der zu messenden Banknullebene
                    Dim HitPoint As clsVWHit = New clsVWHit(oPair.CSVFeature)
                    HitPoint.Point -= CSVFeature.MeasureDepth * CSVFeature.MathAttibutesMTA.FeatureCenterCAD
                    ' The surface list gets a fresh hit built from the pair's CSV feature.
                    SurfaceHitList.Add(New clsVWHit(oPair.CSVFeature))
                ElseIf oPair.RoleName.StartsWith("TELRILIN_HOLE_PT") Then
                    FeatureHitList.Add(New clsVWHit(oPair.CSVFeature))
                End If
            Next


            ' Three outcomes: unequal counts end the method, two empty lists fall back to the
            ' owner's lists, and matched non-empty lists mark the result True.
            If FeatureHitList.Count <> SurfaceHitList.Count Then
                Exit Function
            ElseIf SurfaceHitList.Count = 0 Then
                'Keine EdgePoints in der AssocationsListe
                SurfaceHitList = Me.VWLochMessung.SurfHits
                FeatureHitList = Me.VWLochMessung.FeatHits
            Else
                ' Only this case counts as CSV edge points, which makes the constructor skip
                ' recomputing the VAP and surface lists.
                CreateEdgePointHitsFromCSVFeature = True
                'SurfaceHits Sortieren für alle Lochkreis Lösungen
                For i As Integer = 0 To FeatureHitList.Count - 1
                    Dim VWEP As New clsVWEdgePoint
                    Dim HitOnFeature As clsVWHit = FeatureHitList.Item(i)
                    VWEP.HitOnFeature = HitOnFeature.VP
                    VWEP.HitOnFeatureID = HitOnFeature.ID
                    Dim HitOnSurface As clsVWHit = SurfaceHitList(i)
                    VWEP.HitOnSurface = HitOnSurface.VP
                    VWEP.HitOnSurfaceID = HitOnSurface.ID
                Next
            End If

            ' From here on the lists are stored, both for the CSV case and for the fallback case.
            FeatureHits = FeatureHitList
            FeatureHitsFlipped = DirectCast(FeatureHitList.Clone, clsVWHits)
            SurfaceHits.Hits = SurfaceHitList
            ' Created empty; it is filled only when the feature is marked for vector flip, and
            ' otherwise stays an empty list rather than Nothing.
            SurfaceHits.HitsFlipped = New clsVWHits(CSVFeature, VWLochMessung.SurfPlaneFlipped, "SurfHits")

            If CSVFeature.IsMarkedForFlipVector Then
                For Each _VWHitItem As clsVWHit In SurfaceHits.Hits
                    ' Each flipped hit is found in CAD by GetFlippeHitFromCAD; a failed search
                    ' adds the empty hit that method returns on failure.
                    Dim HitOnSurfaceFlipped As clsVWHit = GetFlippeHitFromCAD(_VWHitItem)
                    SurfaceHits.HitsFlipped.Add(HitOnSurfaceFlipped)

                Next
            End If
            ' Setting LageBestHits here makes the constructor skip its own Lagebest computation,
            ' which runs only while Hits or HitsFlipped is Nothing.
            If CSVFeature.EnumVWMP = ENUM_VWMP.HK Then
                LageBestHits.Hits = FeatureHitList
                LageBestHits.HitsFlipped = FeatureHitList
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, msgHeader, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Function
    ''' <summary>
    ''' Writes each edge point after cmd in collection order; the returned value is cmd as it was
    ''' passed in, captured before any writing.
    ''' </summary>
    Public Function SchreibeEdgePointHitsMessung(ByRef cmd As PCDLRN.Command) As PCDLRN.Command
        Dim msgHeader As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWEdgePoints", "SchreibeEdgePointHitsMessung")
        SchreibeEdgePointHitsMessung = cmd
        Try

            If cmd Is Nothing Then Throw New Exception("cmd Is Nothing")

            cmd.Parent.InsertionPointAfter(cmd)
            For Each EP As clsVWEdgePoint In Me
                EP.SchreibeEdgePointHitMessung(cmd)
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, msgHeader, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Function
    ''' <summary>
    ''' The ID prefix comes from the parameter, not from the CSVFeature property. Numbers grow by
    ''' two per hit: with ID "F1" three hits become F1_02, F1_04, F1_06, since HitIndex rises by one
    ''' and IndexOf adds the position. The Flipped list restarts at the same count, so matching hits
    ''' get the same IDs.
    ''' </summary>
    Public Function CreateVWFeatureHitIds(CSVFeature As ProcessINSFile.ClsCSVFeature) As Boolean
        Dim msgHeader As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWEdgePointsHits", "CreateVWFeatureHitIds")
        CreateVWFeatureHitIds = False
        Try

            Dim HitIndex As Integer = 1
            HitIndex = 1
            For Each _VWHitItem As clsVWHit In FeatureHits
                HitIndex += 1
                Dim Index As Integer = FeatureHits.IndexOf(_VWHitItem)
                Dim FeatureID As Integer = HitIndex + Index
                ' The 00 format pads to at least two digits; values from 100 on print with three.
                _VWHitItem.ID = String.Format(CultureInfo.CurrentCulture, "{0}_{1:00}", CSVFeature.ID, FeatureID)
            Next
            HitIndex = 1
            Dim FeatureIDFlipped As Integer

            ' A Nothing Flipped list is skipped and still counts as success.
            If FeatureHitsFlipped IsNot Nothing Then
                For Each _VWHitItem As clsVWHit In FeatureHitsFlipped
                    HitIndex += 1
                    Dim Index As Integer = FeatureHitsFlipped.IndexOf(_VWHitItem)
                    FeatureIDFlipped = HitIndex + Index
                    _VWHitItem.ID = String.Format(CultureInfo.CurrentCulture, "{0}_{1:00}", CSVFeature.ID, FeatureIDFlipped)
                Next
            End If
            CreateVWFeatureHitIds = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, msgHeader, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Function
    ''' <summary>
    ''' Looks for the matching hit on the opposite side of the part by searching CAD from behind the
    ''' hit in the reversed direction. When no hit is found the message is shown and the caller
    ''' receives the empty hit created at entry, not Nothing.
    ''' </summary>
    Public Function GetFlippeHitFromCAD(ByVal _VWHitItem As clsVWHit, Optional _HitID As String = Nothing) As ClsVWHit
        Dim msgHeader As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWEdgePoints", "GetFlippeHitFromCAD")
        GetFlippeHitFromCAD = New clsVWHit

        Try
            Dim _HitPrimaerVWHit As clsVWHit = _VWHitItem
            ' The start lies twice the part thickness behind the hit, e.g. point z = 0, vector
            ' (0,0,1), dThick 1.5 gives z = -3 with direction (0,0,-1).
            Dim IntersectPointFlipped As Point = _HitPrimaerVWHit.Point - 2 * CSVFeature.dThick * _HitPrimaerVWHit.Vector
            Dim HitFlipped As New ClsVWHit(IntersectPointFlipped, -_HitPrimaerVWHit.Vector, _HitPrimaerVWHit.ID)

            'HitFlipped und HitWithIntersectPoint gegeneinander mitteln
            Dim _HitWithIntersectPoint As New ClsVWHit
            _HitWithIntersectPoint = MP.CADIntersectLine(HitFlipped, True, Nothing)
            If _HitWithIntersectPoint Is Nothing Then
                Throw New ArgumentNullException(String.Format("Flipped hit not found for {0}", _HitPrimaerVWHit.ID))
            End If
            ' An explicit ID wins; otherwise the flipped hit keeps the ID of the original.
            If _HitID IsNot Nothing Then
                _HitWithIntersectPoint.ID = _HitID
            Else
                _HitWithIntersectPoint.ID = _HitPrimaerVWHit.ID
            End If

            Return _HitWithIntersectPoint
        Catch ex As Exception
            MessageBox.Show(ex.Message, msgHeader, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Function
    ''' <summary>
    ''' Asks the CAD model for the intersection of a line through the hit along the reversed hit
    ''' vector. A CAD result other than 2 sets the return value to Nothing and reports an error;
    ''' other exceptions leave the empty hit created at entry.
    ''' </summary>
    Private Function CADIntersectLineForCADBoundary(ByVal VWHitItem As clsVWHit) As ClsVWHit
        Dim msgHeader As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWEdgePoints", "CADIntersectLineForCADBoundary")

        CADIntersectLineForCADBoundary = New clsVWHit
        Try

            If CSVFeature.Cmds Is Nothing Then Throw New Exception("CSVFeature.Cmds")

            Dim PP As PCDLRN.PartProgram = CSVFeature.Cmds.Parent
            Dim PCD As PCDLRN.Application = PP.Parent.Parent
            Dim cad As PCDLRN.CadModel = PP.CadModel
            Dim ch As PCDLRN.CadHandle = cad.GetEmptyCadHandle()
            ' The filter value is adjusted to the running application version by
            ' GetCADGeometryFilter.
            Dim cadFilter As PCDLRN.ENUM_CAD_GEOMETRY_FILTER_FLAGS = GetCADGeometryFilter(PCD, CType(4, PCDLRN.ENUM_CAD_GEOMETRY_FILTER_FLAGS))
            Dim ergebnis As PCDLRN.ENUM_CAD_RESULT

            Dim _PointOnBoundary As Point = VWHitItem.Point
            Dim _VectorOfLine As Vektor3 = VWHitItem.Vector
            Dim _PointOnBoundaryResult = CADIntersectLineForCADBoundary.Point
            Dim _VektorOnBoundaryResult = CADIntersectLineForCADBoundary.Vector
            ergebnis = cad.CADIntersectLine(_PointOnBoundary.X, _PointOnBoundary.Y, _PointOnBoundary.Z, -_VectorOfLine.I, -_VectorOfLine.J, -_VectorOfLine.K, cadFilter, CType(1, PCDLRN.ENUM_CAD_VECTOR_OPTION),
            CType(1, PCDLRN.ENUM_CAD_SURFACE_BOUNDARY_OPTION), CType(1, PCDLRN.ENUM_CAD_LINE_INTERSECT_FLAGS),
             _PointOnBoundaryResult.X, _PointOnBoundaryResult.Y, _PointOnBoundaryResult.Z, _VektorOnBoundaryResult.I, _VektorOnBoundaryResult.J, _VektorOnBoundaryResult.K,
                                                ch)
            If ergebnis <> CType(2, PCDLRN.ENUM_CAD_RESULT) Then
                CADIntersectLineForCADBoundary = Nothing
                Throw New Exception("Couldn't find InterSectPoint Point 0.5 mm behind Boundary - " + CSVFeature.CSVFeatureName & Environment.NewLine & Environment.NewLine &
                 "Please verify that a CAD model is loaded.")
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, msgHeader, MessageBoxButton.OK, MessageBoxImage.Exclamation)

        End Try
    End Function
    ''' <summary>
    ''' Projects the hit point onto the CAD model. On success the returned vector is replaced by the
    ''' unit vector from the input point to the projected point, e.g. input (0,0,5) and result
    ''' (0,0,0) give (0,0,-1). On failure it returns Nothing, which ProjectedHitsAtBoundary skips.
    ''' </summary>
    Private Function CADProjectPointToBoundary(ByVal VWHitItem As clsVWHit) As ClsVWHit
        'Liefert den Punkt auf der Geometry, an dem der übergebene Punkt beim Fallen des zugehörigen Vektors auftrifft
        Dim msgHeader As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWEdgePoints", "CADProjectPointToBoundary")

        CADProjectPointToBoundary = New clsVWHit
        Try

            If CSVFeature.Cmds Is Nothing Then Throw New Exception("CSVFeature.Cmds")

            Dim PP As PCDLRN.PartProgram = CSVFeature.Cmds.Parent
            Dim PCD As PCDLRN.Application = PP.Parent.Parent
            Dim cad As PCDLRN.CadModel = PP.CadModel
            Dim ch As PCDLRN.CadHandle = cad.GetEmptyCadHandle()
            Dim cadFilter As PCDLRN.ENUM_CAD_GEOMETRY_FILTER_FLAGS = GetCADGeometryFilter(PCD, CType(4, PCDLRN.ENUM_CAD_GEOMETRY_FILTER_FLAGS))


            Dim _Point As Point = VWHitItem.Point
            Dim _Vector As Vektor3 = VWHitItem.Vector

            Dim ergebnis As PCDLRN.ENUM_CAD_RESULT = cad.CADProjectPoint(_Point.X, _Point.Y, _Point.Z, cadFilter,
                                                CType(1, PCDLRN.ENUM_CAD_VECTOR_OPTION),
                                                CType(1, PCDLRN.ENUM_CAD_SURFACE_BOUNDARY_OPTION),
                                                CADProjectPointToBoundary.Point.X, CADProjectPointToBoundary.Point.Y, CADProjectPointToBoundary.Point.Z,
                                                CADProjectPointToBoundary.Vector.I, CADProjectPointToBoundary.Vector.J, CADProjectPointToBoundary.Vector.K,
                                                ch)


            If ergebnis = CType(2, PCDLRN.ENUM_CAD_RESULT) Then
                CADProjectPointToBoundary.Vector = (CADProjectPointToBoundary.Point - _Point).ToNormalizedVector
            Else
                ' Cleared before the throw, so the caught exception ends the method with Nothing.
                CADProjectPointToBoundary = Nothing 'Projektion auf Bauteiloberfläche fehlgeschlagen
                Throw New Exception("Couldn't find dropped Boundary Point - " + CSVFeature.CSVFeatureName & Environment.NewLine & Environment.NewLine &
                       "Please verify that a CAD model is loaded")
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, msgHeader, MessageBoxButton.OK, MessageBoxImage.Exclamation)

        End Try

    End Function

    ''' <summary>
    ''' Returns the given filter unless the application is older than 10.1: for major versions below
    ''' 10, or exactly 10.0, the value 4 is replaced by 2; e.g. 9.x and 10.0 get 2, while 10.1 and
    ''' 11.0 keep 4. On an exception the original filter is returned.
    ''' </summary>
    Private Function GetCADGeometryFilter(ByVal PCD As PCDLRN.Application, ByVal _CAD_GeometryFilter As PCDLRN.ENUM_CAD_GEOMETRY_FILTER_FLAGS) As PCDLRN.ENUM_CAD_GEOMETRY_FILTER_FLAGS
        Dim msgHeader As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWEdgePoints", "GetCADGeometryFilter")
        GetCADGeometryFilter = _CAD_GeometryFilter
        Try

            Dim major As Integer = PCD.MajorVersion
            Dim minor As Integer = PCD.MinorVersion
            If major < 10 Or (major = 10 AndAlso minor = 0) Then
                Select Case _CAD_GeometryFilter
                    Case CType(4, PCDLRN.ENUM_CAD_GEOMETRY_FILTER_FLAGS) 'Version 10.00 and lower

                        GetCADGeometryFilter = CType(2, PCDLRN.ENUM_CAD_GEOMETRY_FILTER_FLAGS)
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, msgHeader, MessageBoxButton.OK, MessageBoxImage.Exclamation)

        End Try
    End Function

    ''' <summary>
    ''' Hands all final lists to VWLochMessung, replacing the raw lists it held, and then assembles
    ''' the edge-point collections from surface hits, feature hits and approach moves.
    ''' </summary>
    Private Function CreateTELRILINEdgePoints() As Boolean
        Dim msgHeader As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWEdgePoints", "CreateTELRILINEdgePoints")
        CreateTELRILINEdgePoints = False
        Try

            ' After this step the owner's lists are the derived ones, which the writing methods
            ' read through VWLochMessung.
            VWLochMessung.VapHits = VapHits
            VWLochMessung.VapHitsFlipped = VapHitsFlipped
            VWLochMessung.LagebestHits = LageBestHits.Hits
            VWLochMessung.LagebestHitsFlipped = LageBestHits.HitsFlipped
            VWLochMessung.AlignHits = AlignFeatHits.Hits
            VWLochMessung.AlignHitsFlipped = AlignFeatHits.HitsFlipped
            VWLochMessung.AlignSurfHits = AlignSurfHits.Hits
            VWLochMessung.AlignSurfHitsFlipped = AlignSurfHits.HitsFlipped
            VWLochMessung.SurfHits = SurfaceHits.Hits
            VWLochMessung.SurfHitsFlipped = SurfaceHits.HitsFlipped
            VWLochMessung.FeatHits = FeatureHits
            VWLochMessung.FeatHitsFlipped = FeatureHitsFlipped

            ' With a measured plane, TELRILINEdgePoints and TELRILINEdgePointsFlipped stay Nothing. In that
            ' case SchreibeFeatureMessungFlipDependent writes hits instead of edge points.
            If Not CSVFeature.HasMeasuredPlane Then
                ' Normal and Flipped collections are built from the same-named lists of each
                ' variant, so the lists of a variant must align index by index.
                TELRILINEdgePoints = AssembleVWEdgePoints(SurfaceHits.Hits, FeatureHits, MovesToApproachFeatureHits, MovesToApproachSurfaceHits)
                TELRILINEdgePointsFlipped = AssembleVWEdgePoints(SurfaceHits.HitsFlipped, FeatureHitsFlipped, MovesToApproachFeatureHitsFlipped, MovesToApproachSurfaceHitsFlipped)
            End If

            ' Align collections are built in every case, measured plane or not.
            TELRILINEdgePointsAlign = AssembleVWEdgePoints(AlignSurfHits.Hits, AlignFeatHits.Hits, MovesToApproachAlignFeatureHits, MovesToApproachAlignSurfaceHits)
            TELRILINEdgePointsAlignFlipped = AssembleVWEdgePoints(AlignSurfHits.HitsFlipped, AlignFeatHits.HitsFlipped, MovesToApproachAlignFeatureHitsFlipped, MovesToApproachAlignSurfaceHitsFlipped)

            CreateTELRILINEdgePoints = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, msgHeader, MessageBoxButton.OK, MessageBoxImage.Exclamation)

        End Try

    End Function

    ''' <summary>
    ''' Builds a new collection that shares CSVFeature and VWLochMessung with this one. Missing
    ''' surface or feature hits give an empty collection, and types outside the listed group produce
    ''' no edge points.
    ''' </summary>
    Private Function AssembleVWEdgePoints(SurHits As clsVWHits, FeatHits As clsVWHits, MovesToApproachFeatHits As clsVWHits, MovesToApproachSurfHits As clsVWHits) As clsVWEdgePoints
        Dim msgHeader As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWEdgePoints", "AssembleVWEdgePoints")
        Dim _VWEdgePoints As New clsVWEdgePoints
        Try
            _VWEdgePoints.CSVFeature = CSVFeature
            _VWEdgePoints.VWLochMessung = VWLochMessung
            If (SurHits Is Nothing) OrElse (FeatHits Is Nothing) Then Return _VWEdgePoints

            Select Case CSVFeature.EnumVWMP

                Case ENUM_VWMP.CK, ENUM_VWMP.DK, ENUM_VWMP.EK, ENUM_VWMP.GK, ENUM_VWMP.HK, ENUM_VWMP.II, ENUM_VWMP.IK
                    For Each _VWSurfHit As clsVWHit In SurHits
                        Dim Index As Integer = SurHits.IndexOf(_VWSurfHit)
                        ' Pairing is by the surface hit's index, so FeatHits and
                        ' MovesToApproachFeatHits need an entry for each surface index; otherwise
                        ' the exception is shown and the edge points added so far are returned.
                        Dim _VWFeatHit As clsVWHit = FeatHits(Index)
                        Dim MoveToApproachFeatHit As clsVWHit = MovesToApproachFeatHits(Index)
                        Dim EdgePoint As New clsVWEdgePoint
                        EdgePoint.HitOnFeature = _VWFeatHit.VP
                        EdgePoint.HitOnSurface = _VWSurfHit.VP
                        EdgePoint.HitOnFeatureID = _VWFeatHit.ID
                        EdgePoint.HitOnSurfaceID = _VWSurfHit.ID
                        ' Surface approach moves are optional; without them the edge point gets no
                        ' MoveToMeasureSurfaceHit.
                        If MovesToApproachSurfHits IsNot Nothing Then
                            Dim MoveToApproachSurfaceHit As clsVWHit = MovesToApproachSurfHits(Index)
                            EdgePoint.MoveToMeasureSurfaceHit = New ClsMove(MoveToApproachSurfaceHit.Point)
                        End If

                        ' The feature approach point serves as the intermediate move between the
                        ' surface hit and the feature hit.
                        EdgePoint.MoveBetweenSurfaceAndFeatureHit = MoveToApproachFeatHit.Point
                        _VWEdgePoints.Add(EdgePoint)
                    Next

                Case ENUM_VWMP.GA 'KK
                Case ENUM_VWMP.GB
                Case ENUM_VWMP.HA 'VWLochmessung
                Case ENUM_VWMP.HB 'Kreis an Nut
                Case ENUM_VWMP.IH

            End Select
            Dim MovesToApproachVap As ClsMove = VWLochMessung.MoveToApproachVAP
        Catch ex As Exception
            MessageBox.Show(ex.Message, msgHeader, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return _VWEdgePoints

    End Function
    ''' <summary>
    ''' Projects each hit onto the CAD boundary through CADProjectPointToBoundary. Failed
    ''' projections are left out, so the result can be shorter than the input.
    ''' </summary>
    Private Function ProjectedHitsAtBoundary(Plane As Plane, VWHits As clsVWHits, enumVectorProjection As ENUM_PROJECTVECTOR, sPlaneID As String) As clsVWHits
        'Ziel dieser Funktion: In der übergebenen Ebene (Plane) eine Lochkreismittel finden, die sich bei
        'Unsymetrisch liegenden Lochkreisen ändert
        'aber bei Kegelstift (DK,GK) die Koordinaten der Treffpunkte an der Nullebene ändern.
        Dim _ProjectedHitsAtBoundary As New clsVWHits(CSVFeature, Plane, "ProjectedHitsAtBoundary")
        Dim msgHeader As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWEdgePoints", "ProjectedHitsAtBoundary")
        Try
            For Each _VWHitItem As clsVWHit In VWHits
                Dim HitOnCADBoundary As New clsVWHit
                HitOnCADBoundary = CADProjectPointToBoundary(_VWHitItem)
                If HitOnCADBoundary IsNot Nothing Then
                    ' IDs keep the input index, so a skipped hit leaves a gap, e.g.
                    ' "AlignFeatHitsAtBoundaryHit_0" followed by "...Hit_2".
                    HitOnCADBoundary.ID = sPlaneID & "Hit_" & CStr(VWHits.IndexOf(_VWHitItem))
                    ' With TOPLANE the CAD vector is projected into the plane; NOTDEFINED leaves
                    ' it unchanged.
                    If enumVectorProjection = ENUM_PROJECTVECTOR.TOPLANE Then
                        HitOnCADBoundary.Vector = HitOnCADBoundary.Vector.ProjectIntoPlane(Plane)
                    End If
                    _ProjectedHitsAtBoundary.Add(HitOnCADBoundary)
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, msgHeader, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return _ProjectedHitsAtBoundary
    End Function
    ''' <summary>
    ''' Shifts each hit by MeasureDepth against the vector that ProjectedToVector yields for the
    ''' plane and the CAD feature vector, and takes the new hit vector from ComputedFeatureHits at
    ''' the same index, which must therefore be at least as long as VWHits.
    ''' </summary>
    Private Function ComputeFeatureHitsFromHitsAtBoundary(Plane As Plane, VWHits As clsVWHits, ComputedFeatureHits As clsVWHits, sHitID As String) As clsVWHits
        'Ziel dieser Funktion: In der übergebenen Ebene (Plane) eine Lochkreismittel finden, die sich bei
        'Unsymetrisch liegenden Lochkreisen ändert
        'aber bei Kegelstift (DK,GK) die Koordinaten der Treffpunkte an der Nullebene ändern.
        Dim _ComputedFeatureHits As New clsVWHits(CSVFeature, Plane, sHitID)

        Dim msgHeader As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWEdgePoints", "ComputeFeatureHitsFromHitsAtBoundary")

        Try
            Dim FeatureVektorInPlane As Vektor3 = Plane.Vector.ProjectedToVector(CSVFeature.MathAttibutesMTA.FeatureVektorCAD) '(NDH)
            For Each _VWHitItem As clsVWHit In VWHits
                Dim Index As Integer = VWHits.IndexOf(_VWHitItem)

                ' IDs are sHitID, an underscore and the input index, e.g. "FeatureHits_0".
                Dim hit = New clsVWHit(_VWHitItem.Point, _VWHitItem.Vector, sHitID & "_" & CStr(Index))

                ' For example point (10,0,0), MeasureDepth 2 and vector (1,0,0) give (8,0,0).
                hit.Point -= CSVFeature.MeasureDepth * FeatureVektorInPlane
                hit.Vector = ComputedFeatureHits(Index).Vector
                _ComputedFeatureHits.Add(hit)
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, msgHeader, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return _ComputedFeatureHits
    End Function


    ''' <summary>
    ''' Works like ComputeFeatureHitsFromHitsAtBoundary but shifts by LochSuchlauftiefe instead of
    ''' MeasureDepth and projects the borrowed vector into the plane.
    ''' </summary>
    Private Function ComputeLageBestHitsFromHitsAtBoundary(Plane As Plane, VWHits As clsVWHits, ComputedLageBestHits As clsVWHits, sPlaneID As String) As clsVWHits
        'Ziel dieser Funktion: In der übergebenen Ebene (Plane) eine Lochkreismittel finden, die sich bei
        'Unsymetrisch liegenden Lochkreisen ändert
        'aber bei Kegelstift (DK,GK) die Koordinaten der Treffpunkte an der Nullebene ändern.
        Dim _ComputedLageBestHits As New clsVWHits(CSVFeature, Plane, sPlaneID)

        Dim msgHeader As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWEdgePoints", "ComputeLageBestHitsFromHitsAtBoundary")

        Try

            Dim FeatureVektorInPlane As Vektor3 = Plane.Vector.ProjectedToVector(CSVFeature.MathAttibutesMTA.FeatureVektorCAD) '(NDH)
            For Each _VWHitItem As clsVWHit In VWHits
                Dim Index As Integer = VWHits.IndexOf(_VWHitItem)

                ' IDs join the prefix, "Hit_" and the index, e.g. "LageBestHitsHit_0".
                Dim hit = New clsVWHit(_VWHitItem.Point, _VWHitItem.Vector, sPlaneID & "Hit_" & CStr(Index))
                hit.Point -= CSVFeature.LochSuchlauftiefe * FeatureVektorInPlane

                Dim VWHitItemVector As Vektor3 = ComputedLageBestHits(Index).Vector
                hit.Vector = VWHitItemVector.ProjectIntoPlane(Plane)
                _ComputedLageBestHits.Add(hit)
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, msgHeader, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return _ComputedLageBestHits
    End Function


    ''' <summary>
    ''' Gives one approach point per hit and also stores it on the hit itself as MoveToApproachHit,
    ''' so the input hits change. A Nothing list gives an empty result.
    ''' </summary>
    Private Function ComputeMovesToApprachFeatureHits(Plane As Plane, VWHits As clsVWHits, sPlaneID As String) As clsVWHits
        Dim _MoveToApproachFeatureVWHits = New clsVWHits(CSVFeature, Plane, sPlaneID)
        Dim msgHeader As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWEdgePoints", "ComputeMovesToApprachFeatureHits")
        Try
            Dim Prehit As Nullable(Of Double) = VWLochMessung.Prehit
            Dim TheoProbeRad As Double = VWLochMessung.TheoProbeRad
            ' The offset is the largest prehit or retract value reported for the current command
            ' of the feature.
            Dim dPrehitAndRetract As Double = CSVFeature.GetMaximumPrehitAndRetract(CSVFeature.Cmds.CurrentCommand)
            If VWHits IsNot Nothing Then
                For Each VWHitItem As clsVWHit In VWHits
                    ' For example hit (0,0,0) with vector (0,0,1) and offset 5 gives (0,0,5); the
                    ' move is where the line through that point along the plane vector meets the
                    ' plane, as returned by Line.Intersect.
                    Dim FeatureHit As Point = VWHitItem.Point + dPrehitAndRetract * VWHitItem.Vector 'Vorhalt probeRadius

                    Dim LineOfFeatureVektor As New Line(FeatureHit, Plane.Vector)
                    Dim MoveToApproachFeatureVWHit As New clsVWHit With {
                      .Point = LineOfFeatureVektor.Intersect(Plane),
                      .ID = sPlaneID & "Hit_" & CStr(VWHits.IndexOf(VWHitItem))
                    }
                    _MoveToApproachFeatureVWHits.Add(MoveToApproachFeatureVWHit)
                    VWHitItem.MoveToApproachHit = New ClsMove(MoveToApproachFeatureVWHit.Point)
                Next
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, msgHeader, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return _MoveToApproachFeatureVWHits

    End Function

    ''' <summary>
    ''' Variant for plunged holes that pairs surface hits with feature hits by index and rebuilds
    ''' the plane point for each pair, so every move lies in a plane through its own surface hit.
    ''' VWHits needs an entry for each surface index.
    ''' </summary>
    Private Function ComputeMovesToApprachFeatureHits(Plane As Plane, SurfHits As clsVWHits, VWHits As clsVWHits, sPlaneID As String) As clsVWHits
        Dim _MoveToApproachFeatureVWHits = New clsVWHits(CSVFeature, New Plane, sPlaneID)
        Dim msgHeader As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWEdgePoints", "ComputeMovesToApprachFeatureHits")
        Try
            Dim Prehit As Nullable(Of Double)
            Dim TheoProbeRad As Double
            Prehit = VWLochMessung.Prehit
            TheoProbeRad = VWLochMessung.TheoProbeRad

            Dim dPrehitAndRetract As Double = CSVFeature.GetMaximumPrehitAndRetract(CSVFeature.Cmds.CurrentCommand)

            ' Starts equal to the general offset and is replaced by the plunged-hole height when
            ' the feature is not measured in Durchzug direction; PlungedHoleHeight must then have
            ' a value.
            Dim dPrehitAndRetractPlunged As Double = dPrehitAndRetract

            'Abfolge der Messungen an der Plunged Hole
            'Ändere die Lage der Surfaceplane 
            For Each VWHitItem As clsVWHit In SurfHits
                Dim Index As Integer = SurfHits.IndexOf(VWHitItem)
                Dim VWHitItemInPlungedHole As clsVWHit = VWHits(Index)

                If Not CSVFeature.IsMeasuredInDurchzugsRichtung Then
                    dPrehitAndRetractPlunged = VWLochMessung.PlungedHoleHeight.Value
                End If

                ' For example surface hit (0,0,0), plane vector (0,0,1) and offset 3 put the plane
                ' point at (0,0,3).
                Plane.Point = VWHitItem.Point + dPrehitAndRetractPlunged * Plane.Vector
                ' The feature side keeps the general offset even when the plane uses the
                ' plunged-hole height.
                Dim FeaturePoint As Point = VWHitItemInPlungedHole.Point + dPrehitAndRetract * VWHitItemInPlungedHole.Vector 'Vorhalt probeRadius
                Dim LineOfFeatureVektor As New Line(FeaturePoint, Plane.Vector)
                Dim MoveToApproachFeatureVWHit As New clsVWHit With {
                  .Point = LineOfFeatureVektor.Intersect(Plane),
                  .ID = sPlaneID & "Hit_" & CStr(Index)
                }
                _MoveToApproachFeatureVWHits.Add(MoveToApproachFeatureVWHit)

                ' As in the other overload, the feature hit keeps its computed approach move.
                VWHitItemInPlungedHole.MoveToApproachHit = New ClsMove(MoveToApproachFeatureVWHit.Point)

            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message, msgHeader, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return _MoveToApproachFeatureVWHits

    End Function

    ''' <summary>
    ''' Returns Nothing unless exactly one of IsFeatureVektorGleichDurchzugsVektor and
    ''' IsMarkedForFlipVector is True; e.g. True/False or False/True compute moves, while True/True
    ''' and False/False do not. AssembleVWEdgePoints treats Nothing as "no surface move".
    ''' </summary>
    Private Function ComputeMovesToApprachSurfaceHits(Plane As Plane, VWHits As clsVWHits, sPlaneID As String) As clsVWHits
        Dim _MovesToApproachSurfaceHits As New clsVWHits(CSVFeature, Plane, sPlaneID)
        Dim msgHeader As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWEdgePoints", "ComputeMovesToApprachSurfaceHits")
        Try
            Dim Prehit As Nullable(Of Double)
            Dim TheoProbeRad As Double

            If (VWLochMessung.IsFeatureVektorGleichDurchzugsVektor And Not CSVFeature.IsMarkedForFlipVector) OrElse
                (Not VWLochMessung.IsFeatureVektorGleichDurchzugsVektor And CSVFeature.IsMarkedForFlipVector) Then

                Prehit = VWLochMessung.Prehit
                TheoProbeRad = VWLochMessung.TheoProbeRad



                Dim dPrehitAndRetract As Double = CSVFeature.GetMaximumPrehitAndRetract(CSVFeature.Cmds.CurrentCommand)
                If VWHits IsNot Nothing Then
                    For Each VWHitItem As clsVWHit In VWHits
                        ' The offset runs along each hit's own vector before the point is carried
                        ' onto the plane along the plane vector, e.g. hit (0,0,0), vector (0,0,1)
                        ' and offset 5 give (0,0,5).
                        Dim SurfacePoint As Point = VWHitItem.Point + dPrehitAndRetract * VWHitItem.Vector 'Vorhalt probeRadius

                        Dim LineOfSurfaceVektor As New Line(SurfacePoint, Plane.Vector)
                        Dim MoveToApproachSurfaceVWHit As New clsVWHit With {
                      .Point = LineOfSurfaceVektor.Intersect(Plane),
                      .ID = sPlaneID & "Hit_" & CStr(VWHits.IndexOf(VWHitItem))
                    }
                        _MovesToApproachSurfaceHits.Add(MoveToApproachSurfaceVWHit)
                        ' Like the feature version, each input hit keeps its approach move.
                        VWHitItem.MoveToApproachHit = New ClsMove(MoveToApproachSurfaceVWHit.Point)
                    Next
                End If
                Return _MovesToApproachSurfaceHits
            Else 'Gehört eigentlich nicht zu MovesToApprachFeatureHits, 
                Return Nothing
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, msgHeader, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return _MovesToApproachSurfaceHits
    End Function

    ''' <summary>
    ''' Controls whether ProjectedHitsAtBoundary projects the CAD vector into the plane (TOPLANE) or
    ''' keeps it (NOTDEFINED).
    ''' </summary>
    Public Enum ENUM_PROJECTVECTOR
        TOPLANE
        NOTDEFINED
    End Enum
End Class
End Namespace
