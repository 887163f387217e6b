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
    ''' <summary>
    ''' Round hole that uses four points 90° apart for the surface, feature and position sets,
    ''' whatever the diameter.
    ''' </summary>
    Public Class ClsCK
        Inherits ClsMP

        Public Sub New(_CSVFeature As ClsCSVFeature, ByRef _VWLochMessung As ClsVWLochMessung)
            MyBase.New(_CSVFeature, _VWLochMessung)

            Dim methodName As String = String.Format(Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "Sub New()")

        End Sub

#Region "Overridden Methods"

        ''' <summary>
        ''' Berechnet die Messpunkte gemäß der Punktoffsetdefinition
        ''' für Cylinder
        ''' </summary>
        ''' <returns></returns>
        Public Overrides Function BerechneMesspunkte() As Boolean
            ' Any exception, including a non-numeric Var1, stops at the failing step and is shown
            ' in a message box instead of being rethrown.
            Dim result As Boolean = False

            Dim methodName As String = String.Format(Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "BerechneMesspunkte")
            Dim anglesInDegree() As Double

            Try
                ' A null or empty Var1 keeps the previous D. CDbl parses with the current culture.
                If Not String.IsNullOrEmpty(Me.CSVFeature.Var1) Then
                    Me.D = CDbl(Me.CSVFeature.Var1)
                End If


                'Erstelle die Surface Messpunkte auf dem BP
                anglesInDegree = New Double() {0.0, -90.0, -180.0, -270.0}
                ' The surface and feature boundary points share the same four angles.
                VWLochmessung.SurfHitsBP = GetSurfaceBoundaryPointsForCircle(anglesInDegree)


                'Erstelle die Feature Messpunkte auf dem BP
                anglesInDegree = New Double() {0.0, -90.0, -180.0, -270.0}
                VWLochmessung.FeatHitsBP = GetFeatureBoundaryPointsForCircle(anglesInDegree)

                'Erstellen die ANgle for Surface ANlign und Flip auf dem BP
                anglesInDegree = New Double() {0.0}
                VWLochmessung.VapBP = GetSurfaceBoundaryPointsForCircle(anglesInDegree)

                'Erstellt die ANgle for Lagebestimmung auf dem BP
                anglesInDegree = New Double() {0.0, -90.0, -180.0, -270.0}
                ' There is no diameter split here. Four position points are used even for D >= 10,
                ' and IsDurchmesserGGZehn is not touched.
                VWLochmessung.LagebestHitsBP = GetFeatureBoundaryPointsForCircle(anglesInDegree)

                'Kopiere die Featuremesspunkt
                For Each FeatPoint As VectorPoint In Me.VWLochmessung.FeatHitsBP
                    ' Clones are appended to FeatHitsCALC. The list is not cleared first, so
                    ' earlier entries remain.
                    Me.VWLochmessung.FeatHitsCALC.Add(FeatPoint.Clone())
                Next

                Me.VWLochmessung.VapHits = GetVAPHits(5.0)

                Me.VWLochmessung.SurfHits = GetSurfaceHits()

                'Features Hits berechnen und verifizieren
                Me.VWLochmessung.FeatHits = GetFeatHits()

                'Lagebest Hits berechnen
                GetLageBestHits()

                ' These two calls come after every hit set above has been calculated.
                GetSurfaceHitsNullEinsToPierceFeatureBoundaryHits()
                GetLagebestHitsNullEinsToPierceFeatureBoundaryHits()

                Dim cmd As PCDLRN.Command = Me.CSVFeature.Cmds.CurrentCommand

                ' Created last, after all hit sets of this method, and given this instance as its
                ' owner.
                Me.VWEdgePoints = New clsVWEdgePoints(Me.CSVFeature, Me.VWLochmessung, Me)
                result = True

            Catch ex As Exception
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
                ' Moves is replaced on each call. The result is True only when the constructor
                ' does not throw.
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
        Public Function SchreibeCAFeature() As Boolean
            ' Writes VAP vector points, actual plane, search circle and element circle in that
            ' order; no surface plane is written here. Items written before a failing step remain.
            Dim result As Boolean = False

            Dim methodName As String = String.Format(Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "SchreibeCAFeature")


            Try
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
        Public Function SchreibeCAFeatureFlipped() As Boolean
            ' Uses the same order with the flipped hit sets and "Flipped" element names.
            Dim result As Boolean = False

            Dim methodName As String = String.Format(Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "SchreibeCAFeatureFlipped")


            Try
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
            ' Gives "ID = <ID> - <centre>" using the CAD feature centre.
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
