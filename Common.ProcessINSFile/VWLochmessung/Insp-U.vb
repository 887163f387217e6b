' Builds probe hit sets for a hole measurement from CAD geometry and writes them out as PCDLRN
' commands. clsVWSurfaceHits is a hit collection that, for each of its hits, walks across the CAD
' model inside a profile plane until three distinct CAD surfaces are met, then derives boundary
' points and a pierced hit at a set distance beyond them; a second method places hits 0.5 beside
' the projected boundary. ClsCA fills the shared ClsVWLochMessung object with boundary points at
' fixed angles and with the hit sets derived from them, and writes collections held there, which
' must already be filled. Most methods catch exceptions, show them in a message box and return
' False or whatever was gathered so far.
Imports Common.Math.SOLLETIX
Imports System.Globalization
Imports System.Windows
Imports PCDLRN
Imports Common.ProcessThePPCommands


Namespace VWLochmessung

  Public Class clsVWSurfaceHits
    Inherits clsVWHits

    ''' <summary>
    ''' Only stored and returned by the property; the methods below receive their boundary points as
    ''' a parameter, which shadows this field inside them.
    ''' </summary>
    Private _BoundaryPoints As clsVWSurfaceHits

    Public Sub New(_CSVFeature As ProcessINSFile.ClsCSVFeature, _Plane As Math.SOLLETIX.Plane, sHitsID As String)
      MyBase.New(_CSVFeature, _Plane, sHitsID)
    End Sub

    ''' <summary>
    ''' Copies feature, plane and id from the source collection and adds each of its hits; a plane
    ''' passed in replaces the copied one.
    ''' </summary>
    Public Sub New(_VWHits As clsVWHits, Optional _Plane As Math.SOLLETIX.Plane = Nothing)
      MyBase.New(_VWHits.CSVFeature, _VWHits.Plane, _VWHits.sHitsId)
      If _Plane IsNot Nothing Then Plane = _Plane
      For Each Hit As clsVWHit In _VWHits
        Add(Hit)
      Next
    End Sub

    Public Property BoundaryPoints() As clsVWSurfaceHits
      Get
        Return _BoundaryPoints
      End Get
      Set(value As clsVWSurfaceHits)
        _BoundaryPoints = value
      End Set
    End Property

    ''' <summary>
    ''' Returns one pierced hit per surface hit whose profile walk met exactly three CAD surfaces,
    ''' so the result can be shorter than this collection; ids keep the numbering of the source
    ''' index.
    ''' </summary>
    Public Function PiercePlungedHoleFromNullEinsHits(_VWLochmessung As ClsVWLochMessung, _BoundaryPoints As clsVectorPoints, sHitsId As String, Distance As Double) As clsVWHits
      Dim VWHits As New clsVWHits
      Dim Name As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWSurfaceHits", "PiercePlungedHoleFromNullEinsHits")
      Try
        Dim Multiplikator = 1.0
        ' Step length along the surface per probe, e.g. dVar1 = 5 gives 0.5.
        Dim Offset2 = CSVFeature.dVar1 / 10
        VWHits.sHitsId = sHitsId
        VWHits.CSVFeature = CSVFeature

        Dim PointsOnRadienAuslauf As New clsVWHits(CSVFeature, New Math.SOLLETIX.Plane, String.Format("{0}_{1}", sHitsId, "PointsOnRadienAuslauf"))
        Dim PointsInDistanceBehindRadienauslauf As New clsVWHits(CSVFeature, New Math.SOLLETIX.Plane, String.Format("{0}_{1}", sHitsId, "PointsInDistanceBehindRadienauslauf"))
        Dim PiercedPoints As New clsVWHits(CSVFeature, New Math.SOLLETIX.Plane, String.Format("{0}_{1}", sHitsId, "PiercedPoints"))

        Dim FeatureCenter = CSVFeature.MathAttibutesMTA.FeatureCenterCAD
        Dim FeatureOrient = CSVFeature.MathAttibutesMTA.FeatureOrientVektorCAD
        Dim LochBohrung = CSVFeature.MathAttibutesMTA.LineInSolllochRichtungCAD
        Dim OOP = Vektor3.Cross(FeatureOrient, LochBohrung.Vector)
        Dim SurfPlane As New Math.SOLLETIX.Plane(FeatureCenter, OOP)

        For Each Hit As clsVWHit In Me
          Dim Index = IndexOf(Hit)
          Dim sHitCounter As String = String.Format("{0}_{1}_Profile_", Me.sHitsId, Index + 1)
          Dim sHitOppCounter As String = String.Format("OPP_{0}_{1}_Profile_", Me.sHitsId, Index + 1)

          ' The boundary point with the same index as the hit is projected into the hit's plane,
          ' so _BoundaryPoints needs at least as many entries as this collection; IndexOf returns
          ' the first match, so duplicate hits share one index.
          Dim ProjectedPoint = _BoundaryPoints(Index).ProjectIntoToPlane(Hit.VP.ToPlane)

          Dim SurfaceHitPlane As Math.SOLLETIX.Plane = ProjectedPoint.ToPlane
          Dim SurfaceOOP = Vektor3.Cross(ProjectedPoint.Vector, CSVFeature.MathAttibutesMTA.LineInSolllochRichtungCAD.Vector)
          ' The normal is perpendicular to both the projected normal and the hole direction, so
          ' this profile plane contains both of them.
          Dim GetFeatureHitPlane As New Math.SOLLETIX.Plane(ProjectedPoint.Point, SurfaceOOP)
          Dim FeatureProfileHits As New clsVWHits(CSVFeature, GetFeatureHitPlane, sHitCounter)
          Dim FeatureOppProfileHits As New clsVWHits(CSVFeature, GetFeatureHitPlane, sHitOppCounter)
          Dim FeatureHitVektor = ProjectedPoint.Vector
          Dim Count As Integer = 0
          Dim IP As Vektor3

          ' Each pass probes one step further along the surface; the loop ends when no CAD
          ' intersection is found, after 15 probes, or once the profile hits span three distinct
          ' CAD sequences.
          Do
            'Artifical intersectionpoint with Offset and non Offset Hitvektor
            Count += 1
            ' The cross product of the two plane normals lies in both planes, i.e. it runs along
            ' the surface inside the profile plane.
            IP = Vektor3.Cross(SurfaceHitPlane.Vector, GetFeatureHitPlane.Vector)

            ' Reverses the walking direction when the feature vector differs from the Durchzug
            ' vector.
            If _VWLochmessung.IsFeatureVektorGleichDurchzugsVektor = False Then
              IP *= -1
            End If

            ' Lifts the surface point by Multiplikator along the surface normal, then moves it
            ' Offset2 along IP; e.g. point (0,0,0), normal (0,0,1), IP (1,0,0), Offset2 0.5 gives
            ' (0.5,0,1).
            Dim ShiftedPlane = New Math.SOLLETIX.Plane(SurfaceHitPlane.OffsetVerschiebung(Multiplikator).Point, IP).OffsetVerschiebung(Offset2)

            Dim ArtificalHit = New clsVWHit(ShiftedPlane.Point, FeatureHitVektor, String.Format("{0}{1}", sHitCounter, Count))
            Dim MatchCadVPHit = ArtificalHit.CADIntersectLine(CType(CSVFeature.Cmds, ICommands).Parent.CadModel, ArtificalHit.ID)

            ' A hit is kept only if its normal turns by at most 40 from the previous probe
            ' direction; rejected hits still advance the walk.
            If MatchCadVPHit IsNot Nothing AndAlso IsWinkelÄnderungInExpectedRange(MatchCadVPHit.Vector, FeatureHitVektor, 40) Then
              MatchCadVPHit.Winkel = Vektor3.WinkelZwischen(CSVFeature.MathAttibutesMTA.LineInSolllochRichtungCAD.Vector, MatchCadVPHit.Vector)
              FeatureProfileHits.Add(MatchCadVPHit)
            End If

            If MatchCadVPHit Is Nothing Then Exit Do

            ' The found hit becomes the next starting point, flattened into the profile plane so
            ' the walk does not drift sideways.
            MatchCadVPHit.VP = MatchCadVPHit.VP.ProjectIntoToPlane(GetFeatureHitPlane)

            SurfaceHitPlane = MatchCadVPHit.VP.ToPlane
            IP = Vektor3.Cross(SurfaceHitPlane.Vector, GetFeatureHitPlane.Vector)
            FeatureHitVektor = MatchCadVPHit.VP.Vector

            If Count = 15 Then Exit Do

          Loop While FeatureProfileHits.GroupBy(Function(x) x.WCadHandle.CadSequence).Count <> 3

          Dim GroupByHandle = FeatureProfileHits.GroupBy(Function(x) x.WCadHandle.CadSequence)
          Const SeqNoCadHandleTrippel As Integer = 1
          ' GroupBy keeps the order in which sequences first appear, so index 1 is the second
          ' surface met and index 2 the third; with any other count no hit is produced for this
          ' index.
          If GroupByHandle.Count = 3 Then
            Dim SeqNoCadHandle = GroupByHandle.ElementAt(SeqNoCadHandleTrippel)
            Dim FirstHitSeqNoCadHandle = SeqNoCadHandle.First
            Dim LastHitSeqNoCadHandle = SeqNoCadHandle.Last

            Dim LineFirstHitSeqNoCadHandle = FirstHitSeqNoCadHandle.VP.ToLine
            Dim LineLastHitSeqNoCadHandle = LastHitSeqNoCadHandle.VP.ToLine

            Dim PointOfIntersection = Point3.IntersectLineLine(LineFirstHitSeqNoCadHandle, LineLastHitSeqNoCadHandle)

            Dim ListDistance As New List(Of Double)
            For Each ProfileHit As clsVWHit In SeqNoCadHandle
              ListDistance.Add((PointOfIntersection - ProfileHit.Point).Lenght)
            Next

            Dim Mittelwert = System.Math.Round(ListDistance.Sum / ListDistance.Count, 5)

            ' The first hit of the second and of the third surface are each projected onto the CAD
            ' boundary.
            Dim PointOnRadienauslaufForFeatureHit As clsVWHit = GroupByHandle.ElementAt(SeqNoCadHandleTrippel).First.CADProjectPointOnBoundary(CType(CSVFeature.Cmds, ICommands).Parent.CadModel, "PointOnRadienauslaufForFeatureHit")
            Dim PointOnRadienauslaufForSurfaceHit As clsVWHit = GroupByHandle.ElementAt(SeqNoCadHandleTrippel + 1).First.CADProjectPointOnBoundary(CType(CSVFeature.Cmds, ICommands).Parent.CadModel, "PointOnRadienauslaufForSurfaceHit")
            PointsOnRadienAuslauf.Add(PointOnRadienauslaufForSurfaceHit)
            ' E.g. boundary point (10,0,0), projected normal (1,0,0), Distance 3, dThick 1, hole
            ' direction (0,0,1) gives (7,0,2): back off against the normal and lift two
            ' thicknesses along the hole.
            Dim PointOffset = PointOnRadienauslaufForSurfaceHit.Point + Distance * -(ProjectedPoint.Vector) + 2.0 * CSVFeature.dThick * CSVFeature.MathAttibutesMTA.LineInSolllochRichtungCAD.Vector
            ' The probe line points against the hole direction, so it runs back through the
            ' material from the lifted point.
            Dim PointInDistanceBehindRadienauslaufHit = New clsVWHit(PointOffset, -CSVFeature.MathAttibutesMTA.LineInSolllochRichtungCAD.Vector, "PointInDistanceBehindRadienauslauf")
            PointsInDistanceBehindRadienauslauf.Add(PointInDistanceBehindRadienauslaufHit)
            Dim PiercedHit = PointInDistanceBehindRadienauslaufHit.CADIntersectLine(CType(CSVFeature.Cmds, ICommands).Parent.CadModel, PointInDistanceBehindRadienauslaufHit.ID)
            ' Without a CAD intersection this index is skipped; found hits are renamed sHitsId_n
            ' and keep links to both boundary points.
            If PiercedHit IsNot Nothing Then
              PiercedHit.ID = String.Format("{0}_{1}", sHitsId, Index + 1)
              VWHits.Add(PiercedHit)
              PiercedPoints.Add(PiercedHit)
              PiercedHit.PointOnRadienauslaufForFeatureHit = PointOnRadienauslaufForFeatureHit
              PiercedHit.PointOnRadienauslaufForSurfaceHit = PointOnRadienauslaufForSurfaceHit
            End If
          End If

        Next Hit


      Catch ex As Exception
        ' Hits gathered before the failure are still returned.
        MessageBox.Show(ex.Message, Name, MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try
      Return VWHits
    End Function

    ''' <summary>
    ''' For each surface hit, projects it onto the CAD boundary, shifts the result 0.5 along the
    ''' hole direction and gives it the normal of the matching boundary point; ids are sHitsId_n
    ''' with n counted from 1.
    ''' </summary>
    Public Function FeatureHitsNullFünfBelowRadienauslauf(_VWLochmessung As ClsVWLochMessung, _BoundaryHits As clsVectorPoints, sHitsId As String) As clsVWHits
      Dim VWHits As New clsVWHits
      Dim Name As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWSurfaceHits", "FeatureHitsNullFünfBelowRadienauslauf")
      Try
        Dim Offset2 = CSVFeature.dVar1 / 10
        VWHits.sHitsId = sHitsId
        VWHits.CSVFeature = CSVFeature

        For Each Hit As clsVWHit In Me ' Iterate surfacehits
          Dim Index = IndexOf(Hit)
          Dim HitCounter As String = String.Format("{0}_{1}", sHitsId, Index + 1)

          Dim ProjectedPoint = _BoundaryHits(Index)

          Dim PointOnRadienauslaufForFeatureHit = Hit.CADProjectPointOnBoundary(CType(CSVFeature.Cmds, ICommands).Parent.CadModel, HitCounter)

          If _VWLochmessung.IsFeatureVektorGleichDurchzugsVektor = True Then
            ' E.g. hole direction (0,0,1) and projected point (10,0,0) give (10,0,0.5) here and
            ' (10,0,-0.5) in the other branch.
            PointOnRadienauslaufForFeatureHit.Point += 0.5 * CSVFeature.MathAttibutesMTA.LineInSolllochRichtungCAD.Vector
          Else
            PointOnRadienauslaufForFeatureHit.Point -= 0.5 * CSVFeature.MathAttibutesMTA.LineInSolllochRichtungCAD.Vector
          End If

          PointOnRadienauslaufForFeatureHit.Vector = ProjectedPoint.Vector

          VWHits.Add(PointOnRadienauslaufForFeatureHit)
        Next Hit

      Catch ex As Exception
        ' If a projection yields Nothing, the resulting exception ends the loop and the hits
        ' collected so far are returned.
        MessageBox.Show(ex.Message, Name, MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try
      Return VWHits
    End Function

    ''' <summary>
    ''' Returns a boxed Boolean: True when the absolute angle between the vectors is at most the
    ''' range, e.g. 35 against 40 is True and 45 is False; False on exception.
    ''' </summary>
    Private Function IsWinkelÄnderungInExpectedRange(_V1 As Math.SOLLETIX.Vektor3, _V2 As Math.SOLLETIX.Vektor3, _ExpectedRange As Double) As Object
      Dim Result As Object = False
      Try
        Dim Winkeldifferenz = Vektor3.WinkelZwischen(_V1, _V2)
        If System.Math.Abs(Winkeldifferenz) <= _ExpectedRange Then Result = True
      Catch ex As Exception
        Dim Name As String = String.Format("{0} - {1}", "clsVWSurfaceHits", "IsWinkelÄnderungInExpectedRange")
        MessageBox.Show(ex.Message, Name, MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try
      Return Result
    End Function

  End Class

  ''' <summary>
  ''' Hole feature whose measuring points, moves and output commands are derived through the base
  ''' class into the shared ClsVWLochMessung.
  ''' </summary>
  Public Class ClsCA : Inherits ClsMP

    Public Sub New(_CSVFeature As ProcessINSFile.ClsCSVFeature, ByRef _VWLochMessung As ClsVWLochMessung)
      MyBase.New(_CSVFeature, _VWLochMessung)
      Dim Name As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "Sub New()")
    End Sub

    ''' <summary>
    ''' Fills the shared object in a fixed order: boundary points first, then the hit sets built
    ''' from them, then the direction check; True only if every step completed.
    ''' </summary>
    Public Overrides Function BerechneMesspunkte() As Boolean
      Dim Result As Boolean = False
      Dim Name As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "BerechneMesspunkte")
      Try
        If String.IsNullOrEmpty(CSVFeature.Var1) = False Then
          ' CDbl parses with the current culture; if Var1 is empty, D keeps its existing value.
          D = CDbl(CSVFeature.Var1)
        End If

        Dim Winkel() As Double
        Winkel = {0, -120, -240}
        ' Three surface boundary points 120 apart and four feature boundary points 90 apart.
        VWLochmessung.SurfHitsBP = GetSurfaceBoundaryPointsForCircle(Winkel)

        Winkel = {0, -90, -180, -270}
        VWLochmessung.FeatHitsBP = GetFeatureBoundaryPointsForCircle(Winkel)

        ' ReDim gives one element with value 0, so a single VAP boundary point at angle 0.
        ReDim Winkel(0 To 0)
        VWLochmessung.VapBP = GetSurfaceBoundaryPointsForCircle(Winkel)

        ' E.g. D = 12 sets the flag and uses three points; D = 8 uses four and leaves the flag
        ' unchanged here.
        If D >= 10 Then
          CSVFeature.IsDurchmesserGGZehn = True
          Winkel = {0, -120, -240}
          VWLochmessung.LagebestHitsBP = GetFeatureBoundaryPointsForCircle(Winkel)
        Else
          Winkel = {0, -90, -180, -270}
          VWLochmessung.LagebestHitsBP = GetFeatureBoundaryPointsForCircle(Winkel)
        End If

        ' FeatHitsCALC receives clones, not the same VectorPoint objects held in FeatHitsBP.
        For Each VectorPoint As Math.SOLLETIX.VectorPoint In VWLochmessung.FeatHitsBP
          VWLochmessung.FeatHitsCALC.Add(VectorPoint.Clone)
        Next

        ' The hit sets are built after all boundary point sets exist; GetLageBestHits stores its
        ' result itself.
        VWLochmessung.VapHits = GetVAPHits(5)
        VWLochmessung.SurfHits = GetSurfaceHits()
        VWLochmessung.FeatHits = GetFeatHits()
        GetLageBestHits()

        ' Runs last, after SurfHits has been assigned.
        VWLochmessung.SurfHits.VerifyPlaneHitsDirection()
        Result = True

      Catch ex As Exception
        MessageBox.Show(ex.Message, Name, MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try
      Return Result
    End Function

    Public Overrides Function BerechneMoves() As Boolean
      Dim Result As Boolean = False
      Dim Name As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "BerechneMoves")
      Try
        Moves = New ClsFeatureMoves(CSVFeature)
        Result = True
      Catch ex As Exception
        MessageBox.Show(ex.Message, Name, MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try
      Return Result
    End Function

    ''' <summary>
    ''' Writes, in this order, the VAP hits relative to the current command, the measured plane and
    ''' the two measured circles; each collection must already be set on the shared object.
    ''' </summary>
    Public Function SchreibeCAFeature() As Boolean
      Dim Result As Boolean = False
      Dim Name As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "SchreibeCAFeature")
      Try
        Dim Cmd As PCDLRN.Command = CType(CSVFeature.Cmds, ICommands).CurrentCommand
        VWLochmessung.VapHits.SchreibeHitsAlsVektorpunkt(Cmd)
        VWLochmessung.IstEbene1Hits.SchreibeMeasPlane("IstEbene1")
        VWLochmessung.LagebestHits.SchreibeMeasCircke("Suchlauf1")
        VWLochmessung.FeatureHitsAtMeasureDepth.SchreibeMeasCircke("Element")
        Result = True
      Catch ex As Exception
        MessageBox.Show(ex.Message, Name, MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try
      Return Result
    End Function

    ''' <summary>
    ''' Same sequence as SchreibeCAFeature, using the flipped collections and names with a Flipped
    ''' suffix.
    ''' </summary>
    Public Function SchreibeCAFeatureFlipped() As Boolean
      Dim Result As Boolean = False
      Dim Name As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "SchreibeCAFeatureFlipped")
      Try
        Dim Cmd As PCDLRN.Command = CType(CSVFeature.Cmds, ICommands).CurrentCommand
        VWLochmessung.VapHitsFlipped.SchreibeHitsAlsVektorpunkt(Cmd)
        VWLochmessung.IstEbene1HitsFlipped.SchreibeMeasPlane("IstEbene1Flipped")
        VWLochmessung.LagebestHitsFlipped.SchreibeMeasCircke("Suchlauf1Flipped")
        VWLochmessung.FeatureHitsAtMeasureDepthFlipped.SchreibeMeasCircke("ElementFlipped")
        Result = True
      Catch ex As Exception
        MessageBox.Show(ex.Message, Name, MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try
      Return Result
    End Function

    ''' <summary>
    ''' Identifies the feature by its id and CAD center.
    ''' </summary>
    Public Overrides Function ToString() As String
      Return String.Format("ID = {0} - {1}", ID, CSVFeature.MathAttibutesMTA.FeatureCenterCAD)
    End Function

  End Class

End Namespace
