' Computes the measurement points for one GK-type feature on top of ClsMP, with Var1 read into D
' and Var2 into DAussen. Unlike ClsGA and ClsGB, the surface uses six points, and the
' position-finding points come from a hexagon boundary with a fixed four-point set whatever the
' diameter. Two extra steps relate the surface and position-finding hits to the feature boundary.
' After all hits exist, it builds a clsVWEdgePoints from the feature, the shared ClsVWLochMessung
' and this instance. Calculation and writer methods trap exceptions, show them in a message box
' and return False.
Imports System.Windows

#Region "Imports"

Imports Common.Math.WAI
Imports Common.ProcessINSFile.VWLochmessung
#End Region ' Imports

Namespace VWLochmessung
Public Class ClsGK
    Inherits ClsMP

#Region "Constructor"
    Public Sub New(ByVal _CSVFeature As ProcessINSFile.ClsCSVFeature, ByRef _VWLochMessung As ClsVWLochMessung)

        MyBase.New(_CSVFeature, _VWLochMessung)

        Dim aErrorString = String.Format(System.Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsCK", "Sub New()")

    End Sub
#End Region ' Constructor

#Region "Methods"

    ''' <summary>
    ''' Returns True only if every step completes. An unconvertible Var1 or Var2 makes CDbl throw,
    ''' which shows a message and returns False.
    ''' </summary>
    Public Overrides Function BerechneMesspunkte() As Boolean
        Dim bRet As Boolean = False

        Dim aErrorString = String.Format(System.Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "BerechneMesspunkte")

        Try

            If Not String.IsNullOrEmpty(Me.CSVFeature.Var1) Then
                Me.D = CDbl(Me.CSVFeature.Var1)
            End If

            ' Same rule as for Var1: an empty value keeps the previous DAussen, otherwise it is
            ' converted using the current culture.
            If Not String.IsNullOrEmpty(Me.CSVFeature.Var2) Then
                Me.DAussen = CDbl(Me.CSVFeature.Var2)
            End If

            ' GK Alle Messpunkte (30° Schritte)
            Dim FeatHitsBP() = New Double() {30, -30, -90, -150, -210, -270}
            ' Six surface points 60 degrees apart, at the same angles as the feature points.
            Me.VWLochmessung.SurfHitsBP = Me.GetSurfaceBoundaryPointsForCircle(FeatHitsBP)

            FeatHitsBP = New Double() {30, -30, -90, -150, -210, -270}
            Me.VWLochmessung.FeatHitsBP = Me.GetFeatureBoundaryPointsForCircle(FeatHitsBP)

            FeatHitsBP = New Double() {30}
            Me.VWLochmessung.VapBP = Me.GetSurfaceBoundaryPointsForCircle(FeatHitsBP)

            FeatHitsBP = New Double() {30, -60, -150, -240} ' letzte beide Kommas nur zur Kontrolle 
            ' There is no diameter threshold here: the four angles, 90 degrees apart, always go
            ' through the hexagon boundary routine, and IsDurchmesserGGZehn is not touched.
            Me.VWLochmessung.LagebestHitsBP = Me.GetFeatureBoundaryPointsForHexagon(FeatHitsBP)

            ' Für GK sind Kreismesspunkte gleich den Punkten für die Durchmessererkennung möglich

            ' die hier berechneten Durchmessermessunkte sind auch die Punkte zum Upsetzen
            ' da kein Versatz des Messkreises, da keine Überlappung mit bestehenden Löchern
            ' würde die beliebige Platzierung in einer Bohrgruppe nicht erlauben


            For Each aPoint In Me.VWLochmessung.FeatHitsBP
                ' Clones are appended to FeatHitsCALC without clearing it first.
                Me.VWLochmessung.FeatHitsCALC.Add(aPoint.Clone)
            Next

            Me.VWLochmessung.VapHits = Me.GetVAPHits(5.0)
            Me.VWLochmessung.SurfHits = Me.GetSurfaceHits()
            Me.VWLochmessung.FeatHits = Me.GetFeatHits()

            ' Runs after the boundary lists are set, and the two pierce steps below follow it.
            Me.GetLageBestHits()

            ' Unlike ClsGA and ClsGB, no VerifyPlaneHitsDirection call is made on the surface
            ' hits.
            Me.GetSurfaceHitsNullEinsToPierceFeatureBoundaryHits()

            Me.GetLagebestHitsNullEinsToPierceFeatureBoundaryHits()

            ' Created only after every hit collection above is assigned, and handed this object as
            ' its third argument.
            Me.VWEdgePoints = New clsVWEdgePoints(Me.CSVFeature, Me.VWLochmessung, Me)

            Dim aCmd As PCDLRN.Command = Me.CSVFeature.Cmds.CurrentCommand

            If False Then
                Me.VWLochmessung.VapHits.SchreibeHitsAlsVektorpunkt(aCmd)

                Me.VWLochmessung.IstEbene1Hits.SchreibeHitsAlsVektorpunkt(aCmd)
                Me.VWLochmessung.FeatureHitsAtMeasureDepth.SchreibeHitsAlsVektorpunkt(aCmd)
                Me.VWLochmessung.SurfPlaneAtMeasureDepthLageErkennung.InsMessprogrammSchreiben(aCmd, "VWLochmessung.SurfPlaneAtMeasureDepthLageErkennung")
                Me.VWLochmessung.LagebestHits.SchreibeHitsAlsVektorpunkt(aCmd)
            End If

            If False Then
                Me.VWLochmessung.SurfPlaneFlipped.InsMessprogrammSchreiben(aCmd, "SurfPlaneFlipped")
                Me.VWLochmessung.SurfPlaneAtMeasureDepthFlipped.InsMessprogrammSchreiben(aCmd, "SurfPlaneAtMeasureDepthFlipped")

                Me.VWLochmessung.SurfPlaneAtMeasureDepthLageErkennungFlipped.InsMessprogrammSchreiben(aCmd, "SurfPlaneAtMeasureDepthLageErkennungFlipped")

                Me.VWLochmessung.VapHitsFlipped.SchreibeHitsAlsVektorpunkt(aCmd)
                Me.VWLochmessung.IstEbene1HitsFlipped.SchreibeHitsAlsVektorpunkt(aCmd)
                Me.VWLochmessung.FeatureHitsAtMeasureDepthFlipped.SchreibeHitsAlsVektorpunkt(aCmd)

                Me.VWLochmessung.LagebestHitsFlipped.SchreibeHitsAlsVektorpunkt(aCmd)
            End If

            If False Then
                Me.SchreibeGKFeature()
            End If

            If False Then
                Me.SchreibeGKFeatureFlipped()
            End If

            bRet = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, aErrorString, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Builds ClsFeatureMoves for this feature. Its constructor swallows its own exceptions, so
    ''' True does not prove the central moves were set.
    ''' </summary>
    Public Overrides Function BerechneMoves() As Boolean
        Dim bRet As Boolean = False

        Dim aErrorString = String.Format(System.Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "BerechneMoves")

        Try

            Me.Moves = New ClsFeatureMoves(Me.CSVFeature)
            bRet = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, aErrorString, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return bRet


    End Function

#Region "Schreibe Punkte"
    ''' <summary>
    ''' Emits VapHits as vector points into the current command, then IstEbene1 as a plane and
    ''' Suchlauf1 and Element as circles.
    ''' </summary>
    Public Function SchreibeGKFeature() As Boolean
        Dim bRet As Boolean = False


        Dim aErrorString = String.Format(System.Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsGK", "SchreibeGKFeature")

        Try
            Dim aCmd As PCDLRN.Command = Me.CSVFeature.Cmds.CurrentCommand

            Me.VWLochmessung.VapHits.SchreibeHitsAlsVektorpunkt(aCmd)
            Me.VWLochmessung.IstEbene1Hits.SchreibeMeasPlane("IstEbene1")
            Me.VWLochmessung.LagebestHits.SchreibeMeasCircke("Suchlauf1")
            Me.VWLochmessung.FeatureHitsAtMeasureDepth.SchreibeMeasCircke("Element")

            bRet = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, aErrorString, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return bRet
    End Function

    ''' <summary>
    ''' Flipped counterpart over the same four collections, with element names suffixed with
    ''' Flipped.
    ''' </summary>
    Public Function SchreibeGKFeatureFlipped() As Boolean
        Dim bRet As Boolean = False

        Dim aErrorString = String.Format(System.Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "SchreibeGKFeatureFlipped")

        Try
            Dim aCmd As PCDLRN.Command = Me.CSVFeature.Cmds.CurrentCommand

            Me.VWLochmessung.VapHitsFlipped.SchreibeHitsAlsVektorpunkt(aCmd)
            Me.VWLochmessung.IstEbene1HitsFlipped.SchreibeMeasPlane("IstEbene1Flipped")
            Me.VWLochmessung.LagebestHitsFlipped.SchreibeMeasCircke("Suchlauf1Flipped")
            Me.VWLochmessung.FeatureHitsAtMeasureDepthFlipped.SchreibeMeasCircke("ElementFlipped")

            bRet = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, aErrorString, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return bRet
    End Function

#End Region ' Schreibe Punkte

    ''' <summary>
    ''' Gives the ID plus the CAD centre of the feature. Nothing is caught, so a Nothing CSVFeature
    ''' throws to the caller.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("ID = {0} - {1}", Me.ID, Me.CSVFeature.MathAttibutesMTA.FeatureCenterCAD)
    End Function

#End Region ' Methods

End Class

End Namespace
