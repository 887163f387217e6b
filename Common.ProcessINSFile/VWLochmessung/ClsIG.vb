' Three hole-measurement classes (ClsIG, ClsII, ClsIK) and one move-point class live here. The
' three hole classes share the same flow: the constructor reads the feature's width and length and
' decides whether the slot counts as a long slot. It then lays out boundary points at fixed
' rotation angles and turns them into hit sets stored on the shared ClsVWLochMessung object.
' BerechneMesspunkte, BerechneMoves and the Schreibe* methods are then called on that stored
' state, so layout must have succeeded before writing. ClsMove adds one move-point command after a
' given PCDLRN command.
Option Explicit On

Imports System.Globalization
Imports System.Windows
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.Math.WAI


Namespace VWLochmessung
    ''' <summary>
    ''' Hole variant that samples the surface at four boundary points spaced 90 degrees apart; it is
    ''' the only one of the three classes that builds the plane hit sets in BerechneMesspunkte.
    ''' </summary>
    Public Class ClsIG
        Inherits ClsMP
        ''' <summary>
        ''' Records whether layout succeeded in the constructor, so BerechneMesspunkte repeats the
        ''' layout only after a failed first attempt.
        ''' </summary>
        Dim IsDoneLayoutMesspunkte As Boolean = False


        ''' <summary>
        ''' The base constructor runs first, so CSVFeature and VWLochmessung are set before the
        ''' layout reads and writes them; any exception is shown in a message box and the object is
        ''' still created.
        ''' </summary>
        Public Sub New(ByVal _CSVFeature As ClsCSVFeature, ByRef _VWLochMessung As ClsVWLochMessung)
            MyBase.New(_CSVFeature, _VWLochMessung)
            Dim msg As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", NameOf(ClsMP), "Sub New()")
            Try
                ' Layout runs before the direction test; if layout throws inside its own handler
                ' it returns False and the direction test still runs here.
                IsDoneLayoutMesspunkte = LayoutMesspunkte()
                ' The flag is stored as the negation of the base-class test, so True here means
                ' the plunged hole is not defined in the draw-through direction.
                CSVFeature.MathAttibutesMTA.IsDefinedGegenläufig = Not IsPlungedHoleIsDefinedInDurchzugsrichtung()
            Catch ex As Exception

                MessageBox.Show(ex.Message, msg, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Sub

        ''' <summary>
        ''' Returns True only when every step below finishes; an exception part way leaves the
        ''' earlier hit sets already written to VWLochmessung and the later ones unchanged.
        ''' </summary>
        Public Function LayoutMesspunkte() As Boolean
            Dim IsDone As Boolean = False
            Dim msg As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", NameOf(ClsMP), NameOf(LayoutMesspunkte))
            Try
                ' An empty or missing Var1/Var2 keeps the previous W or L; CDbl converts using the
                ' current culture, so a non-numeric text throws and ends the layout with False.
                If String.IsNullOrEmpty(CSVFeature.Var1) = False Then W = CDbl(CSVFeature.Var1)
                If String.IsNullOrEmpty(CSVFeature.Var2) = False Then L = CDbl(CSVFeature.Var2)
                CSVFeature.IsLangesLangloch = False
                ' The slot's straight part is L minus W. Example: W = 8, L = 16 gives 8, which is
                ' not greater than W but is at least 7 with W below 10, so it is long; W = 12, L =
                ' 23 gives 11, which fails all three tests.
                Dim Langloch = L - W
                If Langloch > W Then
                    CSVFeature.IsLangesLangloch = True
                ElseIf (Langloch >= 7.0 AndAlso W < 10.0) Then
                    CSVFeature.IsLangesLangloch = True
                ElseIf (Langloch >= 12.0 AndAlso W >= 10.0) Then
                    CSVFeature.IsLangesLangloch = True
                End If

                ' Angles are in degrees and each array is passed to one boundary-point builder;
                ' the count of angles sets how many points that builder is asked for.
                Dim ArrayOfRotationAngels = New Double() {0, -90, -180, -270}

                ' Four surface points at 0, -90, -180 and -270 degrees, i.e. one every quarter
                ' turn.
                VWLochmessung.SurfHitsBP = GetFourSurfaceBoundaryPointsForRoundSlot(ArrayOfRotationAngels)

                ' Six feature points arranged symmetrically around the 90/-90 axis (±70 and ±110
                ' degrees plus 0 and 180).
                ArrayOfRotationAngels = New Double() {-70, 0, 70, 110, 180, -110}
                VWLochmessung.FeatHitsBP = GetFeatureBoundaryPointsForRoundSlot(ArrayOfRotationAngels)

                ArrayOfRotationAngels = New Double() {90}
                ' A single VAP point at 90 degrees.
                VWLochmessung.VapBP = GetVAPBoundaryPointForRoundSlot(ArrayOfRotationAngels)

                ArrayOfRotationAngels = New Double() {90, 180, -90, 0}
                ' Four points for the position search, one every quarter turn starting at 90
                ' degrees.
                VWLochmessung.LagebestHitsBP = GetLageBestBoundaryPointsForRoundSlot(ArrayOfRotationAngels)

                ' Alignment points exist only for a long slot; otherwise AlignHitsBP keeps
                ' whatever value it had before. The angle 90 appears twice in the list, so two
                ' points are requested at that angle.
                If CSVFeature.IsLangesLangloch Then
                    ArrayOfRotationAngels = New Double() {90, 90, 0, 180}
                    VWLochmessung.AlignHitsBP = GetOrientationAlignmentPointsForRoundSlot(ArrayOfRotationAngels)
                End If

                'feature hits
                For Each BP In VWLochmessung.FeatHitsBP
                Next


                ' The hit sets are built after all boundary points, because each Get*Hits call
                ' works from the boundary points stored above; 5 is the argument passed for the
                ' VAP hits.
                VWLochmessung.VapHits = GetVAPHits(5)
                VWLochmessung.SurfHits = GetSurfaceHits()
                VWLochmessung.FeatHits = GetFeatHits()
                VWLochmessung.AlignHits = GetAlignHits()
                ' The return value, if any, is not stored here.
                GetLageBestHits()
                IsDone = True
            Catch ex As Exception

                MessageBox.Show(ex.Message, msg, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return IsDone
        End Function
        ''' <summary>
        ''' Re-runs layout if the constructor's attempt failed, then builds the edge points and the
        ''' measured-plane hit sets; the result reports layout success, but an exception here still
        ''' forces False.
        ''' </summary>
        Public Overrides Function BerechneMesspunkte() As Boolean
            'Messung Beine
            Dim IsDone As Boolean = False
            Dim msg As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", NameOf(ClsMP), NameOf(BerechneMesspunkte))
            Try
                ' A False layout result is retried on every call; a True one is never recomputed,
                ' so changes to Var1/Var2 after construction are not picked up.
                If IsDoneLayoutMesspunkte = False Then
                    IsDoneLayoutMesspunkte = LayoutMesspunkte()

                End If
                Dim CurrentCommand = CSVFeature.Cmds.CurrentCommand
                'create points from surface boundary points

                VWEdgePoints = New clsVWEdgePoints(CSVFeature, VWLochmessung, Me)
                ' Normal and flipped plane hit sets are built from their own surface hits and
                ' prehit distances, which SchreibeCAFeature and SchreibeCAFeatureFlipped later
                ' write.
                VWLochmessung.IstEbene1Hits = New clsVWSurfaceHits(VWLochmessung.SurfHits, VWLochmessung.SurfPlaneInPrehitDistance)
                VWLochmessung.IstEbene1HitsFlipped = New clsVWSurfaceHits(VWLochmessung.SurfHitsFlipped, VWLochmessung.SurfPlaneInPrehitDistanceFlipped)
                IsDone = IsDoneLayoutMesspunkte

            Catch ex As Exception

                MessageBox.Show(ex.Message, msg, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return IsDone
        End Function

        ''' <summary>
        ''' Creates a fresh move set from the feature each call, replacing any previous Moves.
        ''' </summary>
        Public Overrides Function BerechneMoves() As Boolean
            Dim IsDone As Boolean = False
            Dim msg As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", NameOf(ClsMP), NameOf(BerechneMoves))
            Try
                Moves = New ClsFeatureMoves(CSVFeature)
                IsDone = True

            Catch ex As Exception

                MessageBox.Show(ex.Message, msg, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return IsDone
        End Function

        ''' <summary>
        ''' Writes the VAP hits, the measured plane, the search circle and the element circle in
        ''' that order; an exception in any step skips the remaining writes and returns False.
        ''' </summary>
        Public Function SchreibeCAFeature() As Boolean
            Dim IsDone As Boolean = False
            Dim msg As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", NameOf(ClsMP), NameOf(SchreibeCAFeature))
            Try
                'write hits
                VWLochmessung.VapHits.SchreibeHitsAlsVektorpunkt(Me.Cmd)
                VWLochmessung.IstEbene1Hits.SchreibeMeasPlane("IstEbene1")
                VWLochmessung.LagebestHits.SchreibeMeasCircke("Suchlauf1")
                VWLochmessung.FeatureHitsAtMeasureDepth.SchreibeMeasCircke("Element")
                IsDone = True
            Catch ex As Exception

                MessageBox.Show(ex.Message, msg, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return IsDone
        End Function
        ''' <summary>
        ''' Same sequence as SchreibeCAFeature but on the flipped hit sets, with "Flipped" appended
        ''' to each name so the two sets do not share names.
        ''' </summary>
        Public Function SchreibeCAFeatureFlipped() As Boolean
            Dim IsDone As Boolean = False
            Dim msg As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", NameOf(ClsMP), NameOf(SchreibeCAFeatureFlipped))
            Try
                'write hits
                VWLochmessung.VapHitsFlipped.SchreibeHitsAlsVektorpunkt(Me.Cmd)
                VWLochmessung.IstEbene1HitsFlipped.SchreibeMeasPlane("IstEbene1Flipped")
                VWLochmessung.LagebestHitsFlipped.SchreibeMeasCircke("Suchlauf1Flipped")
                VWLochmessung.FeatureHitsAtMeasureDepthFlipped.SchreibeMeasCircke("ElementFlipped")
                IsDone = True
            Catch ex As Exception

                MessageBox.Show(ex.Message, msg, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return IsDone
        End Function
        ''' <summary>
        ''' Shows the ID and the CAD feature centre, e.g. for lists or debugging.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return $"ID = {Me.ID} - {Me.CSVFeature.MathAttibutesMTA.FeatureCenterCAD}"
        End Function

    End Class

    ''' <summary>
    ''' Hole variant that samples the surface at six boundary points at the same angles as the
    ''' feature points; its BerechneMesspunkte does not build the plane hit sets.
    ''' </summary>
    Public Class ClsII
        Inherits ClsMP
        Dim IsDoneLayoutMesspunkte As Boolean = False
        Public Sub New(ByVal _CSVFeature As ClsCSVFeature, ByRef _VWLochMessung As ClsVWLochMessung)
            MyBase.New(_CSVFeature, _VWLochMessung)
            Dim msg As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", NameOf(ClsMP), "Sub New()")
            Try
                IsDoneLayoutMesspunkte = LayoutMesspunkte()
                CSVFeature.MathAttibutesMTA.IsDefinedGegenläufig = Not IsPlungedHoleIsDefinedInDurchzugsrichtung()
            Catch ex As Exception

                MessageBox.Show(ex.Message, msg, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Sub

        ''' <summary>
        ''' Same size parsing, long-slot test and hit-set order as ClsIG; the surface step differs.
        ''' </summary>
        Public Function LayoutMesspunkte() As Boolean
            Dim IsDone As Boolean = False
            Dim msg As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", NameOf(ClsMP), NameOf(LayoutMesspunkte))
            Try
                If String.IsNullOrEmpty(CSVFeature.Var1) = False Then W = CDbl(CSVFeature.Var1)
                If String.IsNullOrEmpty(CSVFeature.Var2) = False Then L = CDbl(CSVFeature.Var2)
                CSVFeature.IsLangesLangloch = False
                Dim Langloch = L - W
                If Langloch > W Then
                    CSVFeature.IsLangesLangloch = True
                ElseIf (Langloch >= 7.0 AndAlso W < 10.0) Then
                    CSVFeature.IsLangesLangloch = True
                ElseIf (Langloch >= 12.0 AndAlso W >= 10.0) Then
                    CSVFeature.IsLangesLangloch = True
                End If

                ' Six surface points at the feature-point angles, built by the six-point method
                ' instead of ClsIG's four-point one.
                Dim ArrayOfRotationAngels = New Double() {-70, 0, 70, 110, 180, -110}
                VWLochmessung.SurfHitsBP = GetSixSurfaceBoundaryPointsForRoundSlot(ArrayOfRotationAngels)

                ArrayOfRotationAngels = New Double() {-70, 0, 70, 110, 180, -110}
                VWLochmessung.FeatHitsBP = GetFeatureBoundaryPointsForRoundSlot(ArrayOfRotationAngels)

                ArrayOfRotationAngels = New Double() {90}
                VWLochmessung.VapBP = GetVAPBoundaryPointForRoundSlot(ArrayOfRotationAngels)

                ArrayOfRotationAngels = New Double() {90, 180, -90, 0}
                VWLochmessung.LagebestHitsBP = GetLageBestBoundaryPointsForRoundSlot(ArrayOfRotationAngels)

                If CSVFeature.IsLangesLangloch Then
                    ArrayOfRotationAngels = New Double() {90, 90, 0, 180}
                    VWLochmessung.AlignHitsBP = GetOrientationAlignmentPointsForRoundSlot(ArrayOfRotationAngels)
                End If

                'feature hits
                For Each BP In VWLochmessung.FeatHitsBP
                Next


                VWLochmessung.VapHits = GetVAPHits(5)
                VWLochmessung.SurfHits = GetSurfaceHits()
                VWLochmessung.FeatHits = GetFeatHits()
                VWLochmessung.AlignHits = GetAlignHits()
                GetLageBestHits()
                IsDone = True
            Catch ex As Exception

                MessageBox.Show(ex.Message, msg, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return IsDone
        End Function
        ''' <summary>
        ''' Only builds the edge points; IstEbene1Hits and IstEbene1HitsFlipped are not assigned by
        ''' this method.
        ''' </summary>
        Public Overrides Function BerechneMesspunkte() As Boolean
            'Messung Beine
            Dim IsDone As Boolean = False
            Dim msg As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", NameOf(ClsMP), NameOf(BerechneMesspunkte))
            Try
                If IsDoneLayoutMesspunkte = False Then
                    IsDoneLayoutMesspunkte = LayoutMesspunkte()

                End If
                Dim CurrentCommand = CSVFeature.Cmds.CurrentCommand
                'create points from surface boundary points
                VWEdgePoints = New clsVWEdgePoints(CSVFeature, VWLochmessung, Me)
                IsDone = IsDoneLayoutMesspunkte

            Catch ex As Exception

                MessageBox.Show(ex.Message, msg, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return IsDone
        End Function

        Public Overrides Function BerechneMoves() As Boolean
            Dim IsDone As Boolean = False
            Dim msg As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", NameOf(ClsMP), NameOf(BerechneMoves))
            Try
                Moves = New ClsFeatureMoves(CSVFeature)
                IsDone = True

            Catch ex As Exception

                MessageBox.Show(ex.Message, msg, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return IsDone
        End Function
        ''' <summary>
        ''' Writes in the same order and with the same names as ClsIG, using whatever hit sets
        ''' VWLochmessung holds at the time of the call.
        ''' </summary>
        Public Function SchreibeCAFeature() As Boolean
            Dim IsDone As Boolean = False
            Dim msg As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", NameOf(ClsMP), NameOf(SchreibeCAFeature))
            Try
                'write hits
                VWLochmessung.VapHits.SchreibeHitsAlsVektorpunkt(Me.Cmd)
                VWLochmessung.IstEbene1Hits.SchreibeMeasPlane("IstEbene1")
                VWLochmessung.LagebestHits.SchreibeMeasCircke("Suchlauf1")
                VWLochmessung.FeatureHitsAtMeasureDepth.SchreibeMeasCircke("Element")
                IsDone = True
            Catch ex As Exception

                MessageBox.Show(ex.Message, msg, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return IsDone
        End Function
        ''' <summary>
        ''' Flipped counterpart of SchreibeCAFeature for this variant.
        ''' </summary>
        Public Function SchreibeCAFeatureFlipped() As Boolean
            Dim IsDone As Boolean = False
            Dim msg As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", NameOf(ClsMP), NameOf(SchreibeCAFeatureFlipped))
            Try
                'write hits
                VWLochmessung.VapHitsFlipped.SchreibeHitsAlsVektorpunkt(Me.Cmd)
                VWLochmessung.IstEbene1HitsFlipped.SchreibeMeasPlane("IstEbene1Flipped")
                VWLochmessung.LagebestHitsFlipped.SchreibeMeasCircke("Suchlauf1Flipped")
                VWLochmessung.FeatureHitsAtMeasureDepthFlipped.SchreibeMeasCircke("ElementFlipped")
                IsDone = True
            Catch ex As Exception

                MessageBox.Show(ex.Message, msg, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return IsDone
        End Function
        Public Overrides Function ToString() As String
            Return $"ID = {Me.ID} - {Me.CSVFeature.MathAttibutesMTA.FeatureCenterCAD}"
        End Function

    End Class


    ''' <summary>
    ''' Hole variant whose layout, measurement and write steps match ClsII line for line; the two
    ''' differ only in type name.
    ''' </summary>
    Public Class ClsIK
        Inherits ClsMP
        Dim IsDoneLayoutMesspunkte As Boolean = False
        Public Sub New(ByVal _CSVFeature As ClsCSVFeature, ByRef _VWLochMessung As ClsVWLochMessung)
            MyBase.New(_CSVFeature, _VWLochMessung)
            Dim msg As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", NameOf(ClsMP), "Sub New()")
            Try
                IsDoneLayoutMesspunkte = LayoutMesspunkte()
                CSVFeature.MathAttibutesMTA.IsDefinedGegenläufig = Not IsPlungedHoleIsDefinedInDurchzugsrichtung()
            Catch ex As Exception

                MessageBox.Show(ex.Message, msg, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Sub

        ''' <summary>
        ''' Six surface points and six feature points share one angle set here, as in ClsII.
        ''' </summary>
        Public Function LayoutMesspunkte() As Boolean

            Dim IsDone As Boolean = False
            Dim msg As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", NameOf(ClsMP), NameOf(LayoutMesspunkte))
            Try
                If String.IsNullOrEmpty(CSVFeature.Var1) = False Then W = CDbl(CSVFeature.Var1)
                If String.IsNullOrEmpty(CSVFeature.Var2) = False Then L = CDbl(CSVFeature.Var2)
                CSVFeature.IsLangesLangloch = False
                Dim Langloch = L - W
                If Langloch > W Then
                    CSVFeature.IsLangesLangloch = True
                ElseIf (Langloch >= 7.0 AndAlso W < 10.0) Then
                    CSVFeature.IsLangesLangloch = True
                ElseIf (Langloch >= 12.0 AndAlso W >= 10.0) Then
                    CSVFeature.IsLangesLangloch = True
                End If

                Dim ArrayOfRotationAngels = New Double() {-70, 0, 70, 110, 180, -110}
                VWLochmessung.SurfHitsBP = GetSixSurfaceBoundaryPointsForRoundSlot(ArrayOfRotationAngels)

                ArrayOfRotationAngels = New Double() {-70, 0, 70, 110, 180, -110}
                VWLochmessung.FeatHitsBP = GetFeatureBoundaryPointsForRoundSlot(ArrayOfRotationAngels)

                ArrayOfRotationAngels = New Double() {90}
                VWLochmessung.VapBP = GetVAPBoundaryPointForRoundSlot(ArrayOfRotationAngels)

                ArrayOfRotationAngels = New Double() {90, 180, -90, 0}
                VWLochmessung.LagebestHitsBP = GetLageBestBoundaryPointsForRoundSlot(ArrayOfRotationAngels)

                If CSVFeature.IsLangesLangloch Then
                    ArrayOfRotationAngels = New Double() {90, 90, 0, 180}
                    VWLochmessung.AlignHitsBP = GetOrientationAlignmentPointsForRoundSlot(ArrayOfRotationAngels)
                End If

                'feature hits
                For Each BP In VWLochmessung.FeatHitsBP
                Next


                VWLochmessung.VapHits = GetVAPHits(5)
                VWLochmessung.SurfHits = GetSurfaceHits()
                VWLochmessung.FeatHits = GetFeatHits()
                VWLochmessung.AlignHits = GetAlignHits()
                GetLageBestHits()
                IsDone = True
            Catch ex As Exception

                MessageBox.Show(ex.Message, msg, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return IsDone
        End Function
        ''' <summary>
        ''' As in ClsII, only the edge points are built after the layout check.
        ''' </summary>
        Public Overrides Function BerechneMesspunkte() As Boolean
            'Messung Beine
            Dim IsDone As Boolean = False
            Dim msg As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", NameOf(ClsMP), NameOf(BerechneMesspunkte))
            Try
                If IsDoneLayoutMesspunkte = False Then
                    IsDoneLayoutMesspunkte = LayoutMesspunkte()

                End If
                Dim CurrentCommand = CSVFeature.Cmds.CurrentCommand
                'create points from surface boundary points
                VWEdgePoints = New clsVWEdgePoints(CSVFeature, VWLochmessung, Me)
                IsDone = IsDoneLayoutMesspunkte
            Catch ex As Exception

                MessageBox.Show(ex.Message, msg, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return IsDone
        End Function

        Public Overrides Function BerechneMoves() As Boolean
            Dim IsDone As Boolean = False
            Dim msg As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", NameOf(ClsMP), NameOf(BerechneMoves))
            Try
                Moves = New ClsFeatureMoves(CSVFeature)
                IsDone = True

            Catch ex As Exception

                MessageBox.Show(ex.Message, msg, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return IsDone
        End Function
        ''' <summary>
        ''' Writes the four hit sets under the unflipped names; it returns False if any set is
        ''' missing or fails to write.
        ''' </summary>
        Public Function SchreibeCAFeature() As Boolean
            Dim IsDone As Boolean = False
            Dim msg As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", NameOf(ClsMP), NameOf(SchreibeCAFeature))
            Try
                'write hits
                VWLochmessung.VapHits.SchreibeHitsAlsVektorpunkt(Me.Cmd)
                VWLochmessung.IstEbene1Hits.SchreibeMeasPlane("IstEbene1")
                VWLochmessung.LagebestHits.SchreibeMeasCircke("Suchlauf1")
                VWLochmessung.FeatureHitsAtMeasureDepth.SchreibeMeasCircke("Element")
                IsDone = True
            Catch ex As Exception

                MessageBox.Show(ex.Message, msg, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return IsDone
        End Function
        ''' <summary>
        ''' Uses the flipped hit sets and the "Flipped" names.
        ''' </summary>
        Public Function SchreibeCAFeatureFlipped() As Boolean
            Dim IsDone As Boolean = False
            Dim msg As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", NameOf(ClsMP), NameOf(SchreibeCAFeatureFlipped))
            Try
                'write hits
                VWLochmessung.VapHitsFlipped.SchreibeHitsAlsVektorpunkt(Me.Cmd)
                VWLochmessung.IstEbene1HitsFlipped.SchreibeMeasPlane("IstEbene1Flipped")
                VWLochmessung.LagebestHitsFlipped.SchreibeMeasCircke("Suchlauf1Flipped")
                VWLochmessung.FeatureHitsAtMeasureDepthFlipped.SchreibeMeasCircke("ElementFlipped")
                IsDone = True
            Catch ex As Exception

                MessageBox.Show(ex.Message, msg, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return IsDone
        End Function
        Public Overrides Function ToString() As String
            Return $"ID = {Me.ID} - {Me.CSVFeature.MathAttibutesMTA.FeatureCenterCAD}"
        End Function

    End Class


    ''' <summary>
    ''' A point that can write itself into a PCDLRN command list as a move command.
    ''' </summary>
    Public Class ClsMove
        Inherits Common.Math.WAI.Point

        ''' <summary>
        ''' Copies the given point through the base constructor.
        ''' </summary>
        Public Sub New(ByVal _Point As Common.Math.WAI.Point)
            MyBase.New(_Point)

            Dim msg As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", NameOf(clsVWHits), "Sub New()")

        End Sub
        ''' <summary>
        ''' Adds a move command after cmd and returns it; because cmd is ByRef, the caller's
        ''' variable is also replaced by the new command. It returns Nothing on failure, though cmd
        ''' may already point to the new command if the failure came after Add.
        ''' </summary>
        Public Function WriteMove(ByRef cmd As PCDLRN.Command) As PCDLRN.Command
            Dim NewCommand As PCDLRN.Command = Nothing
            Dim msg As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", NameOf(clsVWHits), NameOf(WriteMove))
            Try
                ' Coordinates are converted into the local system of the reference command before
                ' the Add call replaces cmd.
                Dim LocalPoint = Me.ToLocalCoordinates(cmd)
                ' Command type code passed to Add for the new command.
                Dim MovePointType = 150
                Dim Parent As PCDLRN.Commands = cmd.Parent
                ' The new command is taken from the reference command's parent collection, so it
                ' belongs to the same program.
                cmd = Parent.Add(MovePointType, True)
                cmd.Marked = True
                ' Each coordinate is written as text with Double.ToString, which follows the
                ' current culture's number format.
                cmd.PutText(LocalPoint.X.ToString, PCDLRN.ENUM_FIELD_TYPES.XPart, 0)
                cmd.PutText(LocalPoint.Y.ToString, PCDLRN.ENUM_FIELD_TYPES.YPart, 0)
                cmd.PutText(LocalPoint.Z.ToString, PCDLRN.ENUM_FIELD_TYPES.ZPart, 0)
                cmd.ReDraw()
                ' Moves the insertion point behind the new command, so a following WriteMove call
                ' passing the returned command adds its move after this one.
                Parent.InsertionPointAfter(cmd)

                NewCommand = cmd
            Catch ex As Exception

                MessageBox.Show(ex.Message, msg, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            ' Holds the same command as cmd on success and Nothing after an exception.
            Return NewCommand
        End Function

    End Class

End Namespace
