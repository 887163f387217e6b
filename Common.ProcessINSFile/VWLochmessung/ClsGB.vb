' Computes the measurement points for one GB-type hole on top of ClsMP, using exactly the same
' angle sets, diameter threshold and derivation order as ClsGA. Boundary points at fixed angles
' are stored on the shared ClsVWLochMessung, the VAP, surface, feature and position-finding hits
' are derived from them, and the surface hit direction is verified last. BerechneMoves wraps the
' feature in a ClsFeatureMoves, and two writer methods emit the normal or flipped hit collections
' into the measurement program. Calculation and writer methods trap exceptions, show a message box
' and return False instead of throwing.
Imports System.Windows

#Region "Imports"

Imports Common.Math.WAI
#End Region ' Imports

Namespace VWLochmessung
Public Class ClsGB
    Inherits ClsMP

#Region "Constructor"
    Public Sub New(ByVal _CSVFeature As ProcessINSFile.ClsCSVFeature, ByRef _VWLochMessung As ClsVWLochMessung)

        MyBase.New(_CSVFeature, _VWLochMessung)

        Dim aErrorString = String.Format(System.Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "Sub New()")

    End Sub
#End Region ' Constructor

#Region "Methods"

    ''' <summary>
    ''' True only when all steps succeed. A failure partway, for example a Var1 that CDbl rejects,
    ''' returns False with earlier assignments kept.
    ''' </summary>
    Public Overrides Function BerechneMesspunkte() As Boolean
        Dim bRet As Boolean = False

        Dim aErrorString = String.Format(System.Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "BerechneMesspunkte")

        Try

            ' Leaving Var1 empty keeps the previous D, so the threshold test below then uses that
            ' value. The conversion follows the current culture.
            If Not String.IsNullOrEmpty(Me.CSVFeature.Var1) Then
                Me.D = CDbl(Me.CSVFeature.Var1)
            End If

            ' GB Alle Messpunkte (30° Schritte)
            Dim FeatHitsBP() = New Double() {30, -90, -210} ' {30, -90, -210} Oberfläche
            ' Three surface points, evenly spaced 120 degrees round the hole.
            Me.VWLochmessung.SurfHitsBP = Me.GetSurfaceBoundaryPointsForCircle(FeatHitsBP)

            FeatHitsBP = New Double() {30, -30, -90, -150, -210, -270}
            ' Six feature points every 60 degrees cover the whole circle.
            Me.VWLochmessung.FeatHitsBP = Me.GetFeatureBoundaryPointsForCircle(FeatHitsBP)

            FeatHitsBP = New Double() {30}
            ' The single VAP point shares the 30-degree start angle with every other set.
            Me.VWLochmessung.VapBP = Me.GetSurfaceBoundaryPointsForCircle(FeatHitsBP)

            Dim aTreshold As Double = 10.0
            ' The threshold is inclusive: D = 10 yields three position-finding points and sets
            ' IsDurchmesserGGZehn, while D = 6 yields four points 90 degrees apart and leaves the
            ' flag as it was.
            If Me.D >= aTreshold Then
                CSVFeature.IsDurchmesserGGZehn = True
                FeatHitsBP = New Double() {30, -90, -210}
                Me.VWLochmessung.LagebestHitsBP = Me.GetFeatureBoundaryPointsForCircle(FeatHitsBP)
            Else
                FeatHitsBP = New Double() {30, -60, -150, -240} ' letzte beide Kommas nur zur Kontrolle 
                Me.VWLochmessung.LagebestHitsBP = Me.GetFeatureBoundaryPointsForCircle(FeatHitsBP)
            End If

            ' Für GA sind Kreismesspunkte gleich den Punkten für die Durchmessererkennung möglich

            ' die hier berechneten Durchmessermessunkte sind auch die Punkte zum Upsetzen
            ' da kein Versatz des Messkreises, da keine Überlappung mit bestehenden Löchern
            ' würde die beliebige Platzierung in einer Bohrgruppe nicht erlauben


            For Each aPoint In Me.VWLochmessung.FeatHitsBP
                ' Appends without clearing, so FeatHitsCALC grows by six each time this runs.
                Me.VWLochmessung.FeatHitsCALC.Add(aPoint.Clone)
            Next

            ' Derived hits are computed only once the boundary lists above are in place.
            Me.VWLochmessung.VapHits = Me.GetVAPHits(5.0)
            Me.VWLochmessung.SurfHits = Me.GetSurfaceHits()
            Me.VWLochmessung.FeatHits = Me.GetFeatHits()

            Me.GetLageBestHits()

            ' In den Fällen wenn wir eine gefeinte Oberfläche oder VAP als Rohpunkt übergeben bekommen
            ' sollten wir den Strahl noch mal umdrehen
            Me.VWLochmessung.SurfHits.VerifyPlaneHitsDirection()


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
                Me.SchreibeGBFeature()
            End If

            If False Then
                Me.SchreibeGAFeatureFlipped()
            End If

            bRet = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, aErrorString, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Constructs the approach moves for this feature. Because ClsFeatureMoves swallows its own
    ''' exceptions, True here does not guarantee its central moves were computed.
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
    ''' Emits the VAP hits as vector points into the current command, and the plane and circles
    ''' under the names IstEbene1, Suchlauf1 and Element.
    ''' </summary>
    Public Function SchreibeGBFeature() As Boolean
        Dim bRet As Boolean = False


        Dim aErrorString = String.Format(System.Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsGB", "SchreibeGBFeature")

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
    ''' Writes the flipped counterparts of the same four collections, with names ending in Flipped.
    ''' </summary>
    Public Function SchreibeGAFeatureFlipped() As Boolean
        Dim bRet As Boolean = False

        Dim aErrorString = String.Format(System.Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "SchreibeGAFeatureFlipped")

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
    ''' Formats the ID and the feature's CAD centre. A Nothing CSVFeature throws here, as nothing is
    ''' caught.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("ID = {0} - {1}", Me.ID, Me.CSVFeature.MathAttibutesMTA.FeatureCenterCAD)
    End Function

#End Region ' Methods

End Class


End Namespace
