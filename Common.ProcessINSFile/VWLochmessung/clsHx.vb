' Three hole-measurement classes derived from ClsMP share one flow: compute nominal boundary
' points around a circular hole, turn them into hit sets, build moves, then write the hits into
' the current measurement command. Every result lands in the ClsVWLochMessung object passed in by
' reference, so the point sets, hit sets and flipped variants form state shared with the rest of
' the measurement. A caller runs BerechneMesspunkte before BerechneMoves and the Schreibe methods,
' because the Schreibe methods only read hit collections already stored on that object. ClsHK
' differs in doing its point layout once, in the constructor. Every method catches its own
' exceptions, shows them in a message box and returns False instead of rethrowing.
Imports Common.Math.SOLLETIX
Imports PCDLRN
Imports Common.CommonEnumerations.ProgrammTyp
Imports Common.HelperClass
Imports Common.Resources
Imports Common.SerializableCommentClasses
Imports System.Globalization
Imports System.Windows
Namespace VWLochmessung
''' <summary>
''' Hole measurement that picks a three- or four-point circle search by diameter and leaves the
''' direction check of the surface plane hits to the end of point calculation.
''' </summary>
Public Class ClsHA
    Inherits ClsMP
    ''' <summary>
    ''' ClsHA
    ''' </summary>
    ''' <param name="_CSVFeature"></param>
    ''' <param name="_VWLochMessung"></param>
    Public Sub New(_CSVFeature As ProcessINSFile.ClsCSVFeature, ByRef _VWLochMessung As ClsVWLochMessung)
        ' The base constructor stores the feature and the shared measurement object, which every
        ' method below reads through CSVFeature and VWLochmessung.
        MyBase.New(_CSVFeature, _VWLochMessung)
        Dim Methode As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "Sub New()")
    End Sub
    ''' <summary>
    ''' BerechneMesspunkte
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function BerechneMesspunkte() As Boolean
        Dim isrOK As Boolean = False
        Dim Methode As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "BerechneMesspunkte")
        Try
            ' Var1 overrides the diameter only when present; CDbl parses with the current culture,
            ' and a non-numeric value throws, which the Catch turns into a False result. An empty
            ' Var1 leaves D at whatever value it already had.
            If Not String.IsNullOrEmpty(CSVFeature.Var1) Then D = CDbl(CSVFeature.Var1)
            Dim MinimumDurchmesserHA As Double = 10.0
            Dim AnzahlVAPS As Integer = 1
            ' Three angles 120 degrees apart give three surface boundary points; the feature
            ' boundary below uses four angles 90 degrees apart.
            Dim VapAngles1() As Double = {0, -120, -240}
            VWLochmessung.SurfHitsBP = GetSurfaceBoundaryPointsForCircle(VapAngles1)
            VapAngles1 = {0, -90, -180, -270}
            VWLochmessung.FeatHitsBP = GetFeatureBoundaryPointsForCircle(VapAngles1) 'Drehung um 180 Grad
            ' With AnzahlVAPS = 1 this creates a one-element array holding 0.0, so exactly one VAP
            ' boundary point is produced at angle 0.
            VapAngles1 = New Double(AnzahlVAPS - 1) {}
            VWLochmessung.VapBP = GetSurfaceBoundaryPointsForCircle(VapAngles1)
            ' The limit is inclusive: D = 10 or D = 12 gives three Lagebest points and sets
            ' IsDurchmesserGGZehn, D = 8 gives four. The flag is only ever set to True here, never
            ' reset.
            If D >= MinimumDurchmesserHA Then
                CSVFeature.IsDurchmesserGGZehn = True
                VapAngles1 = {0, -120, -240}
                VWLochmessung.LagebestHitsBP = GetFeatureBoundaryPointsForCircle(VapAngles1) 'Drehung um 180 Grad
            Else
                VapAngles1 = {0, -90, -180, -270}
                VWLochmessung.LagebestHitsBP = GetFeatureBoundaryPointsForCircle(VapAngles1) 'Drehung um 180 Grad
            End If
            ''---------------------
            '' für die berechnung der Featurehits gibt's keine richtunungsänderung wegen drehung
            '' flipped wird geben ob das Feature in Fertigungsrichtung oder
            '' entgegengesetzt weil o drehen!!! --> siehe Instanzvariablen
            ''--------------------
            '' Pushen wegen Berechnung bei denen die Durchzugsrichtung geändert wurde zb. rechts auf
            '' links
            For Each FeatPoint As Math.SOLLETIX.VectorPoint In VWLochmessung.FeatHitsBP
                ' Each feature boundary point goes into FeatHitsCALC through Clone rather than as
                ' the same object. The list is appended to, not cleared first.
                VWLochmessung.FeatHitsCALC.Add(FeatPoint.Clone)
            Next
            ' The count-like argument is MeasureSpacer plus 2; a MeasureSpacer of 3 passes 5, the
            ' value ClsHK hard-codes.
            VWLochmessung.VapHits = GetVAPHits(CSVFeature.MeasureSpacer + 2)
            VWLochmessung.SurfHits = GetSurfaceHits()
            VWLochmessung.FeatHits = GetFeatHits()
            ' GetLageBestHits stores its result itself and runs after LagebestHitsBP was assigned
            ' in both diameter branches above.
            GetLageBestHits()
            ' The direction check runs last, after SurfHits has been replaced by the freshly
            ' computed hits.
            VWLochmessung.SurfHits.VerifyPlaneHitsDirection()
            ''----------------
            Dim CAFeature As Command = CSVFeature.Cmds.CurrentCommand
            ' True is reached only if every step above completed without an exception.
            isrOK = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, Methode, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return isrOK
    End Function
    ''' <summary>
    ''' BerechneMoves
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function BerechneMoves() As Boolean
        Dim isrOK As Boolean = False
        Dim Methode As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "BerechneMoves")
        Try
            ' Each call replaces Moves with a new ClsFeatureMoves built from the feature; a
            ' constructor exception leaves the previous Moves in place and returns False.
            Moves = New ClsFeatureMoves(CSVFeature)
            isrOK = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, Methode, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return isrOK
    End Function
    ''' <summary>
    ''' SchreibeCAFeature
    ''' </summary>
    ''' <returns></returns>
    Public Function SchreibeCAFeature() As Boolean
        Dim isrOK As Boolean = False
        Dim Methode As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "SchreibeCAFeature")
        Try
            ' The VAP hits are written into the feature's current command, while the plane and
            ' circles are written under the fixed names below.
            Dim CAFeature As Command = CSVFeature.Cmds.CurrentCommand
            '' Vap
            VWLochmessung.VapHits.SchreibeHitsAlsVektorpunkt(CAFeature)
            ' IstEbene1Hits, LagebestHits and FeatureHitsAtMeasureDepth must already be filled; a
            ' Nothing collection raises an exception that ends in False, with anything written
            ' before it kept.
            VWLochmessung.IstEbene1Hits.SchreibeMeasPlane("IstEbene1")
            VWLochmessung.LagebestHits.SchreibeMeasCircke("Suchlauf1")
            VWLochmessung.FeatureHitsAtMeasureDepth.SchreibeMeasCircke("Element")
            isrOK = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, Methode, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return isrOK
    End Function
    ''' <summary>
    ''' SchreibeCAFeatureFlipped
    ''' </summary>
    ''' <returns></returns>
    Public Function SchreibeCAFeatureFlipped() As Boolean
        Dim isrOK As Boolean = False
        Dim Methode As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "SchreibeCAFeatureFlipped")
        Try
            Dim CAFeature As Command = CSVFeature.Cmds.CurrentCommand
            '' Vap
            VWLochmessung.VapHitsFlipped.SchreibeHitsAlsVektorpunkt(CAFeature)
            ' Mirrors SchreibeCAFeature but reads the Flipped hit collections and appends Flipped
            ' to each written name, so both orientations can exist side by side.
            VWLochmessung.IstEbene1HitsFlipped.SchreibeMeasPlane("IstEbene1Flipped")
            VWLochmessung.LagebestHitsFlipped.SchreibeMeasCircke("Suchlauf1Flipped")
            VWLochmessung.FeatureHitsAtMeasureDepthFlipped.SchreibeMeasCircke("ElementFlipped")
            isrOK = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, Methode, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return isrOK
    End Function
#Region "Overrides"
    ''' <summary>
    ''' ToString
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function ToString() As String
        ' Produces text such as "ID = 7 - " followed by the CAD feature centre, for lists and
        ' debugging.
        Return String.Format("ID = {0} - {1}", ID, CSVFeature.MathAttibutesMTA.FeatureCenterCAD)
    End Function
#End Region
End Class
''' <summary>
''' Same point layout and diameter rule as ClsHA; unlike ClsHA, BerechneMesspunkte does not push
''' cloned feature points into FeatHitsCALC.
''' </summary>
Public Class ClsHB
    Inherits ClsMP
    ''' <summary>
    ''' ClsHB
    ''' </summary>
    ''' <param name="_CSVFeature"></param>
    ''' <param name="_VWLochMessung"></param>
    Public Sub New(_CSVFeature As ProcessINSFile.ClsCSVFeature, ByRef _VWLochMessung As ClsVWLochMessung)
        MyBase.New(_CSVFeature, _VWLochMessung)
        Dim Methode As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "Sub New()")
    End Sub
    ''' <summary>
    ''' BerechneMesspunkte
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function BerechneMesspunkte() As Boolean
        Dim isrOK As Boolean = False
        Dim Methode As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "BerechneMesspunkte")
        Try
            ' An empty Var1 keeps the existing D; an unparsable one ends in False through the
            ' Catch.
            If Not String.IsNullOrEmpty(CSVFeature.Var1) Then D = CDbl(CSVFeature.Var1)
            Dim MinimumDurchmesserHA As Double = 10.0
            Dim AnzahlVAPS As Integer = 1
            Dim VapAngles1() As Double = {0, -120, -240}
            VWLochmessung.SurfHitsBP = GetSurfaceBoundaryPointsForCircle(VapAngles1)
            VapAngles1 = {0, -90, -180, -270}
            VWLochmessung.FeatHitsBP = GetFeatureBoundaryPointsForCircle(VapAngles1) 'Drehung um 180 Grad
            VapAngles1 = New Double(AnzahlVAPS - 1) {}
            VWLochmessung.VapBP = GetSurfaceBoundaryPointsForCircle(VapAngles1)
            If D >= MinimumDurchmesserHA Then
                CSVFeature.IsDurchmesserGGZehn = True
                VapAngles1 = {0, -120, -240}
                VWLochmessung.LagebestHitsBP = GetFeatureBoundaryPointsForCircle(VapAngles1) 'Drehung um 180 Grad
            Else
                VapAngles1 = {0, -90, -180, -270}
                VWLochmessung.LagebestHitsBP = GetFeatureBoundaryPointsForCircle(VapAngles1) 'Drehung um 180 Grad
            End If
            ''---------------------
            '' für die berechnung der Featurehits gibt's keine richtunungsänderung wegen drehung
            '' flipped wird geben ob das Feature in Fertigungsrichtung oder
            '' entgegengesetzt weil o drehen!!! --> siehe Instanzvariablen
            VWLochmessung.VapHits = GetVAPHits(CSVFeature.MeasureSpacer + 2)
            ' Surface and feature hits are computed after the VAP hits, with GetVAPHits given
            ' MeasureSpacer plus 2.
            VWLochmessung.SurfHits = GetSurfaceHits()
            VWLochmessung.FeatHits = GetFeatHits()
            GetLageBestHits()
            VWLochmessung.SurfHits.VerifyPlaneHitsDirection()
            ''----------------
            Dim CAFeature As Command = CSVFeature.Cmds.CurrentCommand
            isrOK = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, Methode, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return isrOK
    End Function
    ''' <summary>
    ''' BerechneMoves
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function BerechneMoves() As Boolean
        Dim isrOK As Boolean = False
        Dim Methode As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "BerechneMoves")
        Try
            ' Each call replaces Moves; a failure returns False and keeps the old value.
            Moves = New ClsFeatureMoves(CSVFeature)
            isrOK = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, Methode, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return isrOK
    End Function
    ''' <summary>
    ''' SchreibeCAFeature
    ''' </summary>
    ''' <returns></returns>
    Public Function SchreibeCAFeature() As Boolean
        Dim isrOK As Boolean = False
        Dim Methode As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "SchreibeCAFeature")
        Try
            ' The VAP hits go into the current command; the plane and circle hits are written
            ' under IstEbene1, Suchlauf1 and Element.
            Dim CAFeature As Command = CSVFeature.Cmds.CurrentCommand
            '' Vap
            VWLochmessung.VapHits.SchreibeHitsAlsVektorpunkt(CAFeature)
            VWLochmessung.IstEbene1Hits.SchreibeMeasPlane("IstEbene1")
            VWLochmessung.LagebestHits.SchreibeMeasCircke("Suchlauf1")
            VWLochmessung.FeatureHitsAtMeasureDepth.SchreibeMeasCircke("Element")
            isrOK = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, Methode, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return isrOK
    End Function
    ''' <summary>
    ''' SchreibeCAFeatureFlipped
    ''' </summary>
    ''' <returns></returns>
    Public Function SchreibeCAFeatureFlipped() As Boolean
        Dim isrOK As Boolean = False
        Dim Methode As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "SchreibeCAFeatureFlipped")
        Try
            Dim CAFeature As Command = CSVFeature.Cmds.CurrentCommand
            '' Vap
            VWLochmessung.VapHitsFlipped.SchreibeHitsAlsVektorpunkt(CAFeature)
            VWLochmessung.IstEbene1HitsFlipped.SchreibeMeasPlane("IstEbene1Flipped")
            VWLochmessung.LagebestHitsFlipped.SchreibeMeasCircke("Suchlauf1Flipped")
            VWLochmessung.FeatureHitsAtMeasureDepthFlipped.SchreibeMeasCircke("ElementFlipped")
            isrOK = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, Methode, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return isrOK
    End Function
#Region "Overrides"
    ''' <summary>
    ''' ToString
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function ToString() As String
        ' Same text form as the other classes: ID followed by the CAD feature centre.
        Return String.Format("ID = {0} - {1}", ID, CSVFeature.MathAttibutesMTA.FeatureCenterCAD)
    End Function
#End Region
End Class
''' <summary>
''' ClsHK
''' </summary>
Public Class ClsHK
    Inherits ClsMP
    ''' <summary>
    ''' ClsHK
    ''' </summary>
    ''' <param name="_CSVFeature"></param>
    ''' <param name="_VWLochMessung"></param>
    Public Sub New(_CSVFeature As ProcessINSFile.ClsCSVFeature, ByRef _VWLochMessung As ClsVWLochMessung)
        ' Hole measurement whose point layout is computed once at construction, with results held
        ' on the shared VWLochmessung object.
        MyBase.New(_CSVFeature, _VWLochMessung)
        Dim Methode As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "Sub New()")
        Try
            ' VB runs the field initializer of IsDoneLayoutMesspunkte right after MyBase.New, so
            ' this assignment is not overwritten by the False default.
            IsDoneLayoutMesspunkte = LayoutMesspunkte()
            ' Stores the inverse of the direction test: True when the plunged hole is not defined
            ' in the pull-through direction.
            CSVFeature.MathAttibutesMTA.IsDefinedGegenläufig = Not IsPlungedHoleIsDefinedInDurchzugsrichtung()
        Catch ex As Exception
            MessageBox.Show(ex.Message, Methode, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

    End Sub
    ''' <summary>
    ''' Records whether LayoutMesspunkte succeeded, so BerechneMesspunkte repeats the layout only
    ''' after a failure.
    ''' </summary>
    Private IsDoneLayoutMesspunkte As Boolean = False
    ''' <summary>
    ''' LayoutMesspunkte
    ''' </summary>
    ''' <returns></returns>
    Public Function LayoutMesspunkte() As Boolean
        Dim isrOK As Boolean = False
        Dim Methode As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "LayoutMesspunkte")
        Try
            ' An empty Var1 leaves D unchanged; an unparsable value throws and the layout returns
            ' False.
            If Not String.IsNullOrEmpty(CSVFeature.Var1) Then D = CDbl(CSVFeature.Var1)

            Dim AnzahlVAPS As Integer = 1
            ' Unlike ClsHA and ClsHB, surface points use four angles 90 degrees apart, and
            ' Lagebest points always use four, whatever the diameter.
            Dim VapAngles1() As Double = {0, -90, -180, -270}
            VWLochmessung.SurfHitsBP = GetSurfaceBoundaryPointsForCircle(VapAngles1)
            VapAngles1 = {0, -90, -180, -270}
            VWLochmessung.FeatHitsBP = GetFeatureBoundaryPointsForCircle(VapAngles1)
            ' AnzahlVAPS = 1 yields a single 0.0 angle, so one VAP boundary point at angle 0.
            VapAngles1 = New Double(AnzahlVAPS - 1) {}
            VWLochmessung.VapBP = GetSurfaceBoundaryPointsForCircle(VapAngles1)
            VapAngles1 = {0, -90, -180, -270}
            VWLochmessung.LagebestHitsBP = GetFeatureBoundaryPointsForCircle(VapAngles1) 'Drehung um 180 Grad

            ''---------------------
            '' für die berechnung der Featurehits gibt's keine richtunungsänderung wegen drehung
            '' flipped wird geben ob das Feature in Fertigungsrichtung oder
            '' entgegengesetzt weil o drehen!!! --> siehe Instanzvariablen
            ''--------------------
            '' Pushen wegen Berechnung bei denen die Durchzugsrichtung geändert wurde zb. rechts auf
            '' links
            For Each FeatPoint As Math.SOLLETIX.VectorPoint In VWLochmessung.FeatHitsBP
                ' Feature boundary points are pushed into FeatHitsCALC through Clone; a second
                ' successful layout call would append another set.
                VWLochmessung.FeatHitsCALC.Add(FeatPoint.Clone)
            Next
            ' The VAP hit argument is fixed at 5 here instead of MeasureSpacer plus 2.
            VWLochmessung.VapHits = GetVAPHits(5)
            VWLochmessung.SurfHits = GetSurfaceHits()
            VWLochmessung.FeatHits = GetFeatHits()
            GetLageBestHits()
            ' These two steps run after the surface and Lagebest hits exist, since both take those
            ' hit sets toward the pierce feature boundary.
            GetSurfaceHitsNullEinsToPierceFeatureBoundaryHits()
            GetLagebestHitsNullEinsToPierceFeatureBoundaryHits()
            isrOK = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, Methode, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return isrOK
    End Function
    ''' <summary>
    ''' BerechneMesspunkte
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function BerechneMesspunkte() As Boolean
        Dim isrOK As Boolean = False
        Dim Methode As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "BerechneMesspunkte")
        Try
            ' A constructor layout that failed is retried here; a successful one is not repeated.
            If Not IsDoneLayoutMesspunkte Then
                IsDoneLayoutMesspunkte = LayoutMesspunkte()
            End If
            Dim CAFeature As Command = CSVFeature.Cmds.CurrentCommand

            ' A new clsVWEdgePoints receives this instance, so it can read the layout results
            ' above; GetVAPFromFirstSurfaceHit relies on this object for its flipped hit.
            VWEdgePoints = New clsVWEdgePoints(CSVFeature, VWLochmessung, Me)
            ' The result follows the layout flag: if the layout failed both times, False is
            ' returned even though the edge points were built.
            isrOK = IsDoneLayoutMesspunkte

        Catch ex As Exception
            MessageBox.Show(ex.Message, Methode, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return isrOK
    End Function
    ''' <summary>
    ''' BerechneMoves
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function BerechneMoves() As Boolean
        Dim isrOK As Boolean = False
        Dim Methode As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "BerechneMoves")
        Try
            Moves = New ClsFeatureMoves(CSVFeature)
            isrOK = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, Methode, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return isrOK
    End Function
    ''' <summary>
    ''' SchreibeCAFeature
    ''' </summary>
    ''' <returns></returns>
    Public Function SchreibeCAFeature() As Boolean
        Dim isrOK As Boolean = False
        Dim Methode As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "SchreibeCAFeature")
        Try
            '' Vap
            VWLochmessung.VapHits.SchreibeHitsAlsVektorpunkt(Cmd)
            ' The VAP hits go into Cmd from the base class, not into
            ' CSVFeature.Cmds.CurrentCommand as in ClsHA and ClsHB.
            VWLochmessung.IstEbene1Hits.SchreibeMeasPlane("IstEbene1")
            VWLochmessung.LagebestHits.SchreibeMeasCircke("Suchlauf1")
            VWLochmessung.FeatureHitsAtMeasureDepth.SchreibeMeasCircke("Element")
            isrOK = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, Methode, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return isrOK
    End Function
    ''' <summary>
    ''' SchreibeCAFeatureFlipped
    ''' </summary>
    ''' <returns></returns>
    Public Function SchreibeCAFeatureFlipped() As Boolean
        Dim isrOK As Boolean = False
        Dim Methode As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "SchreibeCAFeatureFlipped")
        Try
            '' Vap
            VWLochmessung.VapHitsFlipped.SchreibeHitsAlsVektorpunkt(Cmd)
            ' Flipped counterpart of SchreibeCAFeature, using the Flipped collections and Flipped
            ' names.
            VWLochmessung.IstEbene1HitsFlipped.SchreibeMeasPlane("IstEbene1Flipped")
            VWLochmessung.LagebestHitsFlipped.SchreibeMeasCircke("Suchlauf1Flipped")
            VWLochmessung.FeatureHitsAtMeasureDepthFlipped.SchreibeMeasCircke("ElementFlipped")
            isrOK = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, Methode, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return isrOK
    End Function
    ''' <summary>
    ''' GetVAPFromFirstSurfaceHit
    ''' </summary>
    ''' <returns></returns>
    Private Function GetVAPFromFirstSurfaceHit() As Boolean
        Dim isrOK As Boolean = False
        Dim Methode As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", Me.GetType.Name, "GetVAPFromFirstSurfaceHit")
        Try
            Dim _VAPHits As clsVWHits = VWLochmessung.VapHits

            ' Needs at least one surface hit; the first one is projected onto the plane lying at
            ' pierce distance.
            Dim PointOnPlaneInPierceDistance As Common.Math.WAI.Point = VWLochmessung.SurfHits.Item(0).Point.ProjectToPlane(VWLochmessung.FeaturePlaneInPierceDistance)

            ' Direction from the plane's reference point to the projected hit. Example: plane
            ' point (0,0,0) and projection (3,4,0) give (0.6,0.8,0).
            Dim DurchzugRichtung As Common.Math.WAI.Vektor3 = (PointOnPlaneInPierceDistance - VWLochmessung.FeaturePlaneInPierceDistance.Point).ToNormalizedVector
            ' Moves 2.0 units further along that direction; the example gives (4.2,5.6,0).
            Dim PointInDistance As Common.Math.WAI.Point = PointOnPlaneInPierceDistance + 2.0 * DurchzugRichtung
            ' The new hit points against the feature plane normal, with the existing VapHit ID
            ' kept.
            Dim NeueNormale As Vektor3 = VWLochmessung.FeaturePlane.Vector * -1
            Dim VAPHit As New clsVWHit(PointInDistance, NeueNormale, VWLochmessung.VapHit.ID)

            ' The CAD intersection replaces VapHit, tagged VAP_ followed by the feature ID.
            VWLochmessung.VapHit = CADIntersectLine(VAPHit, $"VAP_{CSVFeature.ID}")
            ' The flipped VAP comes from VWEdgePoints, so BerechneMesspunkte must have created it
            ' first; if not, an exception ends in False.
            VWLochmessung.VapHitFlipped = VWEdgePoints.GetFlippeHitFromCAD(VWLochmessung.VapHit, $"VAPFLIPPED_{CSVFeature.ID}")


            isrOK = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, Methode, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return isrOK
    End Function

#Region "Overrides"
    ''' <summary>
    ''' ToString
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function ToString() As String
        ' Text form "ID = n - " followed by the CAD feature centre, same as the other classes.
        Return String.Format("ID = {0} - {1}", ID, CSVFeature.MathAttibutesMTA.FeatureCenterCAD)
    End Function
#End Region
End Class
End Namespace
