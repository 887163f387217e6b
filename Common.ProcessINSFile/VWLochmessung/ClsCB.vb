' ClsCB derives from ClsMP and turns one CSV feature into the boundary points and hit sets kept on
' the shared ClsVWLochmessung object. BerechneMesspunkte reads D from Var1 and builds surface,
' feature, VAP and Lagebestimmung boundary points at fixed angles. It then calls GetVAPHits,
' GetSurfaceHits, GetFeatHits and GetLageBestHits, which fill the hit collections in that order.
' SchreibeCBFeature and SchreibeCBFeatureFlipped write those collections into the measuring
' program, so BerechneMesspunkte must have run first. Each method shows any exception in a message
' box and returns False.
Imports Common.BasisKlassen.Basis

Imports System.Globalization
Imports Common.CommonEnumerations
Imports Common.Math.WAI
Imports Microsoft.Win32
Imports PCDLRN
Imports Common.Helper.PCDStringHelper
Imports Common.Math
Imports Common.PCDWrapper
Imports System.Windows
Imports Common.ProcessINSFile.ProcessINSFile

Imports Common.BasisKlassen
Imports Common.SerializableCommentClasses
Namespace VWLochmessung
    Public Class ClsCB
        Inherits ClsMP

        ''' <summary>
        ''' The feature and the shared measurement object go straight to the ClsMP constructor, so
        ''' every hit set computed later lands on that shared ClsVWLochmessung instance.
        ''' </summary>
        Public Sub New(_CSVFeature As ClsCSVFeature, ByRef _VWLochMessung As ClsVWLochMessung)
            MyBase.New(_CSVFeature, _VWLochMessung)

            Dim methodName As String = String.Format(Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsCB", "Sub New()")

        End Sub

#Region "Overridden Methods"

        ''' <summary>
        ''' Berechnet die Messpunkte gemäß der Punktoffsetdefinition
        ''' für Cylinder
        ''' </summary>
        ''' <returns></returns>
        Public Overrides Function BerechneMesspunkte() As Boolean
            ' result only becomes True after the last step has run without an exception.
            Dim result As Boolean = False

            Dim methodName As String = String.Format(Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsCB", "BerechneMesspunkte")
            Dim anglesInDegree() As Double

            Try
                ' An empty Var1 keeps the current D. CDbl parses with the current culture and
                ' throws on non-numeric text, which the Catch below turns into a False result.
                If Not String.IsNullOrEmpty(Me.CSVFeature.Var1) Then
                    Me.D = CDbl(Me.CSVFeature.Var1)
                End If

                'Erstelle die Surface Messpunkte auf dem BP
                anglesInDegree = New Double() {0.0, -120.0, -240.0}
                VWLochmessung.SurfHitsBP = GetSurfaceBoundaryPointsForCircle(anglesInDegree)

                'Erstelle die Feature Messpunkte auf dem BP
                anglesInDegree = New Double() {0.0, -90.0, -180.0, -270.0}
                VWLochmessung.FeatHitsBP = GetFeatureBoundaryPointsForCircle(anglesInDegree)

                'Erstellen die ANgle for Surface ANlign und Flip auf dem BP
                anglesInDegree = New Double() {0.0}
                VWLochmessung.VapBP = GetSurfaceBoundaryPointsForCircle(anglesInDegree)

                ' For D = 12 the flag is set and three Lagebestimmung points at 120 degree spacing
                ' are used. For D = 8 the Else branch uses four points at 90 degree spacing. The
                ' flag is only ever set here, never cleared, so it keeps any value it had before.
                If Me.D >= 10 Then

                    Me.CSVFeature.IsDurchmesserGGZehn = True
                    'Erstellt die ANgle for Lagebestimmung auf dem BP
                    anglesInDegree = New Double() {0.0, -120.0, -240.0}
                    VWLochmessung.LagebestHitsBP = GetFeatureBoundaryPointsForCircle(anglesInDegree)

                Else
                    'Erstellt die ANgle for Lagebestimmung auf dem BP
                    anglesInDegree = New Double() {0.0, -90.0, -180.0, -270.0}
                    VWLochmessung.LagebestHitsBP = GetFeatureBoundaryPointsForCircle(anglesInDegree)

                End If


                'Kopiere die Featuremesspunkt
                For Each FeatPoint As VectorPoint In Me.VWLochmessung.FeatHitsBP
                    Me.VWLochmessung.FeatHitsCALC.Add(FeatPoint.Clone())
                Next

                ' This runs before the surface and feature hits are computed. The 5.0 argument is
                ' passed unchanged to GetVAPHits.
                Me.VWLochmessung.VapHits = GetVAPHits(5.0)

                Me.VWLochmessung.SurfHits = GetSurfaceHits()

                'Features Hits berechnen und verifizieren
                Me.VWLochmessung.FeatHits = GetFeatHits()

                'Lagebest Hits berechnen
                GetLageBestHits()

                Me.VWLochmessung.SurfHits.VerifyPlaneHitsDirection()

                ' This is the command currently selected in the CSV feature's command collection.
                Dim cmd As PCDLRN.Command = Me.CSVFeature.Cmds.CurrentCommand

#Region "ins Mesprogramm schreiben"

                If False Then
                    Me.VWLochmessung.SurfPlane.InsMessprogrammSchreiben(cmd, "SurfPlane")
                    Me.VWLochmessung.SurfPlaneAtMeasureDepth.InsMessprogrammSchreiben(cmd, "SurfPlaneAtMeasureDepth")
                    Me.VWLochmessung.SurfPlaneAtMeasureDepthLageErkennung.InsMessprogrammSchreiben(cmd,
                                                                                                   "SurfPlaneAtMeasureDepthLageErkennung")
                    Me.VWLochmessung.VapHits.SchreibeHitsAlsVektorpunkt(cmd)
                    Me.VWLochmessung.IstEbene1Hits.SchreibeHitsAlsVektorpunkt(cmd)
                    Me.VWLochmessung.FeatureHitsAtMeasureDepth.SchreibeHitsAlsVektorpunkt(cmd)
                    Me.VWLochmessung.SurfPlaneAtMeasureDepthLageErkennung.InsMessprogrammSchreiben(cmd,
                                                                                                   "VWLochmessung.SurfPlaneAtMeasureDepthLageErkennung")
                    Me.VWLochmessung.LagebestHits.SchreibeHitsAlsVektorpunkt(cmd)

                End If
                If False Then
                    Me.VWLochmessung.SurfPlaneFlipped.InsMessprogrammSchreiben(cmd, "SurfPlaneFlipped")
                    Me.VWLochmessung.SurfPlaneAtMeasureDepthFlipped.InsMessprogrammSchreiben(cmd,
                                                                                             "SurfPlaneAtMeasureDepthFlipped")
                    Me.VWLochmessung.SurfPlaneAtMeasureDepthLageErkennungFlipped.InsMessprogrammSchreiben(cmd,
                                                                                                         "SurfPlaneAtMeasureDepthLageErkennungFlipped")
                    Me.VWLochmessung.VapHitsFlipped.SchreibeHitsAlsVektorpunkt(cmd)
                    Me.VWLochmessung.IstEbene1HitsFlipped.SchreibeHitsAlsVektorpunkt(cmd)
                    Me.VWLochmessung.FeatureHitsAtMeasureDepthFlipped.SchreibeHitsAlsVektorpunkt(cmd)
                    Me.VWLochmessung.LagebestHitsFlipped.SchreibeHitsAlsVektorpunkt(cmd)

                End If

#End Region

                'Schreibe Feature Circle

                If False Then
                    Me.SchreibeCBFeature()

                End If

                If False Then Me.SchreibeCBFeatureFlipped()

                ' This line is reached only if every calculation above completed.
                result = True


            Catch ex As Exception
                ' The caption names the failing method. The dialog blocks until it is confirmed,
                ' and then False is returned.
                MessageBox.Show(ex.Message, methodName, MessageBoxButton.OK, MessageBoxImage.Exclamation)

            End Try

            Return result
        End Function

        ''' <summary>
        '''  berechnet die Anfahr und die Lagebestimmung-Moves
        ''' </summary>
        ''' <returns></returns>
        Public Overrides Function BerechneMoves() As Boolean
            Dim result As Boolean = False

            Dim methodName As String = String.Format(Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "BerechneMoves")

            Try
                ' Each call replaces Moves with a new ClsFeatureMoves built from the same CSV
                ' feature.
                Me.Moves = New ClsFeatureMoves(Me.CSVFeature)
                result = True

            Catch ex As Exception
                MessageBox.Show(ex.Message, methodName, MessageBoxButton.OK, MessageBoxImage.Exclamation)

            End Try

            Return result
        End Function


        ''' <summary>
        ''' Die sub schreibt die Messprunkte in das Messprograramm.
        ''' </summary>
        ''' <returns></returns>
        Public Function SchreibeCBFeature() As Boolean
            ' Every collection used here must already be filled by BerechneMesspunkte. If one of
            ' them is Nothing, the Catch reports the error and the method returns False.
            Dim result As Boolean = False

            Dim methodName As String = String.Format(Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsCB", "SchreibeCBFeature")


            Try
                ' The write order is surface plane, VAP vector points, measured plane IstEbene1,
                ' search circle Suchlauf1 from the Lagebestimmung hits, and finally circle Element
                ' at measuring depth. Writing goes through Me.Cmd, not through a local command.
                Me.VWLochmessung.SurfPlane.InsMessprogrammSchreiben(Me.Cmd, "SurfPlane")

                Me.VWLochmessung.VapHits.SchreibeHitsAlsVektorpunkt(Me.Cmd)
                Me.VWLochmessung.IstEbene1Hits.SchreibeMeasPlane("IstEbene1")
                Me.VWLochmessung.LagebestHits.SchreibeMeasCircke("Suchlauf1")

                'Beim ausrichten der Ebenen im Programm wird die Ebene soweit gedreht, dass die 
                'MessEbene "genau" so ausgefachtet ist wie der Quader bzw die FaceFeatureMEßEbene
                Me.VWLochmessung.FeatureHitsAtMeasureDepth.SchreibeMeasCircke("Element")

                result = True

            Catch ex As Exception
                MessageBox.Show(ex.Message, methodName, MessageBoxButton.OK, MessageBoxImage.Exclamation)

            End Try

            Return result
        End Function


        ''' <summary>
        ''' Die sub schreibt die Messprunkte in das Messprograramm.
        ''' </summary>
        ''' <returns></returns>
        Public Function SchreibeCBFeatureFlipped() As Boolean
            ' This mirrors SchreibeCBFeature, but reads the Flipped collections and adds the
            ' suffix Flipped to every written name.
            Dim result As Boolean = False

            Dim methodName As String = String.Format(Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsCB", "SchreibeCBFeatureFlipped")


            Try
                Me.VWLochmessung.SurfPlaneFlipped.InsMessprogrammSchreiben(Me.Cmd, "SurfPlaneFlipped")
                Me.VWLochmessung.VapHitsFlipped.SchreibeHitsAlsVektorpunkt(Me.Cmd)
                Me.VWLochmessung.IstEbene1HitsFlipped.SchreibeMeasPlane("IstEbene1Flipped")
                Me.VWLochmessung.LagebestHitsFlipped.SchreibeMeasCircke("Suchlauf1Flipped")

                'Beim ausrichten der Ebenen im Programm wird die Ebene soweit gedreht, dass die 
                'MessEbene "genau" so ausgefachtet ist wie der Quader bzw die FaceFeatureMEßEbene

                Me.VWLochmessung.FeatureHitsAtMeasureDepthFlipped.SchreibeMeasCircke("ElementFlipped")

                result = True

            Catch ex As Exception
                MessageBox.Show(ex.Message, methodName, MessageBoxButton.OK, MessageBoxImage.Exclamation)

            End Try

            Return result
        End Function

        Public Overrides Function ToString() As String
            ' The text combines the ID with the CAD feature centre from the feature's math
            ' attributes.
            Return String.Format("ID = {0} - {1}", Me.ID, Me.CSVFeature.MathAttibutesMTA.FeatureCenterCAD)

        End Function

#End Region

#Region "Properties"
#End Region

#Region "private Fields"
#End Region

#Region "Methods"


#End Region

    End Class
End Namespace
