' ClsDG derives from ClsMP and computes the measuring points for a Langloch from one CSV feature,
' storing them on the shared ClsVWLochmessung object. BerechneMesspunkte reads W and L from Var1
' and Var2 and uses L - W to decide IsLangesLangloch. It builds round-slot boundary points for
' surface, feature, VAP and Lagebestimmung hits, plus alignment points when that flag is set. It
' then calls GetVAPHits, GetSurfaceHits, GetFeatHits, GetAlignHits and GetLageBestHits.
' SchreibeFeature and SchreibeFeatureFlipped write the results as planes, circles, vector points
' and an alignment line, so they depend on that calculation having run.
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
    Public Class ClsDG
        Inherits ClsMP

        ''' <summary>
        ''' The arguments go unchanged to the ClsMP constructor, which shares the measurement object
        ''' with the other steps.
        ''' </summary>
        Public Sub New(_CSVFeature As ClsCSVFeature, ByRef _VWLochMessung As ClsVWLochMessung)
            MyBase.New(_CSVFeature, _VWLochMessung)

            Dim methodName As String = String.Format(Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "Sub New()")

        End Sub

#Region "Overridden Methods"

        ''' <summary>
        ''' Berechnet die Messpunkte gemäß der Punktoffsetdefinition
        ''' für Langloch
        ''' </summary>
        ''' <returns></returns>
        Public Overrides Function BerechneMesspunkte() As Boolean
            Dim result As Boolean = False

            Dim methodName As String = String.Format(Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "BerechneMesspunkte")
            Dim anglesInDegree() As Double

            Try
                ' Var1 fills W and Var2 fills L. An empty value keeps the current member, and
                ' non-numeric text throws inside the Try.
                If Not String.IsNullOrEmpty(Me.CSVFeature.Var1) Then
                    Me.W = CDbl(Me.CSVFeature.Var1)
                End If

                If Not String.IsNullOrEmpty(Me.CSVFeature.Var2) Then
                    Me.L = CDbl(Me.CSVFeature.Var2)
                End If

                ' The flag is reset first, so each run decides it again from the current W and L.
                Me.CSVFeature.IsLangesLangloch = False

                Dim halfL As Double
                halfL = L - W
                ' halfL is L - W. For W = 6 and L = 14, halfL is 8, which exceeds W, so the first
                ' branch applies. For W = 8 and L = 15, halfL is 7 and W is below 10, so the
                ' second branch applies. For W = 12 and L = 24, halfL is 12 and W is at least 10,
                ' so the third applies. For W = 10 and L = 21, halfL is 11, no branch matches, and
                ' the flag stays False.
                If halfL > Me.W Then
                    CSVFeature.IsLangesLangloch = True

                ElseIf halfL >= 7.0 AndAlso Me.W < 10 Then
                    CSVFeature.IsLangesLangloch = True

                ElseIf halfL >= 12.0 AndAlso Me.W >= 10 Then
                    CSVFeature.IsLangesLangloch = True

                End If

                'Erstelle die Surface Messpunkte auf dem BP
                anglesInDegree = New Double() {0.0, -90.0, -180.0, -270.0}
                ' These four surface points lie 90 degrees apart.
                VWLochmessung.SurfHitsBP = GetFourSurfaceBoundaryPointsForRoundSlot(anglesInDegree)
                'Erstelle die Feature Messpunkte auf dem BP
                anglesInDegree = New Double() {-70, 0.0, 70.0, 110, 180, -110}
                ' The six feature angles are not evenly spaced: -70, 0, 70, 110, 180 and -110.
                VWLochmessung.FeatHitsBP = GetFeatureBoundaryPointsForRoundSlot(anglesInDegree)
                'Erstellen die ANgle for Surface ANlign und Flip auf dem BP
                anglesInDegree = New Double() {90.0}
                ' One VAP boundary point at 90 degrees.
                VWLochmessung.VapBP = GetVAPBoundaryPointForRoundSlot(anglesInDegree)
                'Erstellt die ANgle for Lagebestimmung auf dem BP
                anglesInDegree = New Double() {90.0, 180, -90.0, 0}
                ' The four Lagebestimmung angles are passed in the order 90, 180, -90, 0, and the
                ' helper receives them in that order.
                VWLochmessung.LagebestHitsBP = GetLageBestBoundaryPointsForRoundSlot(anglesInDegree)

                'Erstellt die Punkte zur Ausrichtung der Ebene
                'für langloch
                If CSVFeature.IsLangesLangloch = True Then

                    ' Only a long slot gets new alignment boundary points. Otherwise AlignHitsBP
                    ' keeps whatever it held before.
                    anglesInDegree = New Double() {90, 90, 0, 180}
                    '90 da Bogen bei angle 90 beginnt
                    VWLochmessung.AlignHitsBP = GetOrientationAlignmentPointsForRoundSlot(anglesInDegree)

                End If


                'Feature, surface, vap und lage hits werden hier berechnet
                Me.VWLochmessung.VapHits = GetVAPHits(5.0)

                Me.VWLochmessung.SurfHits = GetSurfaceHits()

                'Features Hits berechnen und verifizieren
                Me.VWLochmessung.FeatHits = GetFeatHits()

                ' GetAlignHits runs whether or not the flag is set, so it works on AlignHitsBP as
                ' it stands.
                Me.VWLochmessung.AlignHits = GetAlignHits()
                'Lagebest Hits berechnen
                GetLageBestHits()

                ' The direction check comes after all hit sets are computed.
                Me.VWLochmessung.SurfHits.VerifyPlaneHitsDirection()

                Dim cmd As PCDLRN.Command = Me.CSVFeature.Cmds.CurrentCommand

#Region "ins Mesprogramm schreiben"

                If False Then
                    Me.VWLochmessung.VapHits.SchreibeHitsAlsVektorpunkt(cmd)
                    Me.VWLochmessung.IstEbene1Hits.SchreibeHitsAlsVektorpunkt(cmd)
                    Me.VWLochmessung.FeatureHitsAtMeasureDepth.SchreibeHitsAlsVektorpunkt(cmd)
                    Me.VWLochmessung.SurfPlaneAtMeasureDepthLageErkennung.InsMessprogrammSchreiben(cmd,
                                                                                                   "VWLochmessung.SurfPlaneAtMeasureDepthLageErkennung")
                    Me.VWLochmessung.LagebestHits.SchreibeHitsAlsVektorpunkt(cmd)
                    Me.VWLochmessung.AlignHits.SchreibeHitsAlsVektorpunkt(cmd)

                End If
                If False Then
                    Me.VWLochmessung.SurfPlaneFlipped.InsMessprogrammSchreiben(cmd, "SurfPlaneFlipped")
                    Me.VWLochmessung.VapHitsFlipped.SchreibeHitsAlsVektorpunkt(cmd)
                    Me.VWLochmessung.IstEbene1HitsFlipped.SchreibeHitsAlsVektorpunkt(cmd)
                    Me.VWLochmessung.FeatureHitsAtMeasureDepthFlipped.SchreibeHitsAlsVektorpunkt(cmd)
                    Me.VWLochmessung.LagebestHitsFlipped.SchreibeHitsAlsVektorpunkt(cmd)
                    Me.VWLochmessung.AlignHitsFlipped.SchreibeHitsAlsVektorpunkt(cmd)

                End If

#End Region

                'Schreibe Feature Circle

                If False Then
                    Me.SchreibeFeature()

                End If

                If False Then
                    Me.SchreibeFeatureFlipped()

                End If

                ' True is returned only when every calculation step succeeded.
                result = True

            Catch ex As Exception
                ' The exception message is shown under the method name, and False is returned.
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
                ' Moves is replaced by a new ClsFeatureMoves for the same CSV feature.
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
        Public Function SchreibeFeature() As Boolean
            ' Every collection used here must already be filled by BerechneMesspunkte.
            Dim result As Boolean = False

            Dim methodName As String = String.Format(Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "SchreibeFeature")


            Try
                Me.VWLochmessung.VapHits.SchreibeHitsAlsVektorpunkt(Me.Cmd)
                Me.VWLochmessung.IstEbene1Hits.SchreibeMeasPlane("IstEbene1")
                Me.VWLochmessung.LagebestHits.SchreibeMeasCircke("Suchlauf1")

                'Beim ausrichten der Ebenen im Programm wird die Ebene soweit gedreht, dass die 
                'MessEbene "genau" so ausgefachtet ist wie der Quader bzw die FaceFeatureMEßEbene

                Me.VWLochmessung.FeatureHitsAtMeasureDepth.SchreibeMeasCircke("Element")

                ' The alignment hits are written as the line alignment AusrichtGerade, even when
                ' IsLangesLangloch is False.
                Me.VWLochmessung.AlignHits.SchreibeLineAlignmentOrientation("AusrichtGerade")
                result = True

            Catch ex As Exception
                MessageBox.Show(ex.Message, methodName, MessageBoxButton.OK, MessageBoxImage.Exclamation)

            End Try

            Return result
        End Function


        ''' <summary>
        ''' Die sub schreibt die Messprunkte in das Messprograramm.
        ''' Das Feature is geflipped, die Messunkte sind auf der Oberen Seite
        ''' </summary>
        ''' <returns></returns>
        Public Function SchreibeFeatureFlipped() As Boolean
            ' The Flipped collections are written with the suffix Flipped. Unlike SchreibeFeature,
            ' the flipped alignment hits are written as vector points through Me.Cmd, not as an
            ' alignment line.
            Dim result As Boolean = False

            Dim methodName As String = String.Format(Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "SchreibeFeatureFlipped")


            Try
                Me.VWLochmessung.VapHitsFlipped.SchreibeHitsAlsVektorpunkt(Me.Cmd)
                Me.VWLochmessung.IstEbene1HitsFlipped.SchreibeMeasPlane("IstEbene1Flipped")
                Me.VWLochmessung.LagebestHitsFlipped.SchreibeMeasCircke("Suchlauf1Flipped")

                'Beim ausrichten der Ebenen im Programm wird die Ebene soweit gedreht, dass die 
                'MessEbene "genau" so ausgefachtet ist wie der Quader bzw die FaceFeatureMEßEbene

                Me.VWLochmessung.FeatureHitsAtMeasureDepthFlipped.SchreibeMeasCircke("ElementFlipped")
                Me.VWLochmessung.AlignHitsFlipped.SchreibeHitsAlsVektorpunkt(Me.Cmd)
                result = True

            Catch ex As Exception
                MessageBox.Show(ex.Message, methodName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return result
        End Function

        Public Overrides Function ToString() As String
            ' The text combines the ID with the CAD feature centre.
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
