' Computes and writes the probing data for one DH measurement feature on top of the shared ClsMP
' behaviour. BerechneMesspunkte reads width and length from the CSV feature and decides whether
' the slot counts as long. It then stores surface, contour, tilt-correction, position and, for
' long slots only, orientation boundary points on the shared VWLochmessung object, and fills the
' hit collections in a fixed order. BerechneMoves builds the move set, and SchreibeFeature or
' SchreibeFeatureFlipped emit the measurement commands from the hit collections held on
' VWLochmessung. Every public step catches its own exceptions, shows a warning box and reports
' failure by returning False instead of throwing.
Imports XMLData = Common.CommonDataClasses
Imports Common.BasisKlassen
Imports Common.Math
Imports Common.PCDWrapper
Imports Common.Zirkle
Imports DMS = Common.MessageLog.Log4Net
Imports Common.CommonEnumerations
Imports Common.Spline
Imports PCDLRN
Imports Common.BohrFräsOperations.Klassen
Imports Common.ProcessINSFile.GlobaleFunktionen
Imports Common.ProcessINSFile.VWLochmessung
Imports System.Globalization
Imports Common.ProcessThePPCommands.W_Feattype_Klassen
Imports Common.ProcessThePPCommands
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.PP.GlobaleMethoden.CsvFile
Imports Common.ProcessINSFile.DKBohrenFräsenexterneSteuerung
Imports Common.SerializableCommentClasses.PP
Imports Common.ProcessINSFile.MyPolynoms

Namespace VWLochmessung
    ''' <summary>
    ''' Klasse zur Berechnung der Vermessung eines DH
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ClsDH
        Inherits ClsMP

        ''' <summary>
        ''' The base class keeps the CSV feature and the VWLochmessung instance, and every later
        ''' method reads and writes through these two objects.
        ''' </summary>
        Public Sub New(_CSVFeature As ClsCSVFeature, ByRef _VWLochMessung As ClsVWLochMessung)
            MyBase.New(_CSVFeature, _VWLochMessung)

            Dim TraceText As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "Sub New()")

        End Sub

        ''' <summary>
        ''' Returns True only if every step finishes without an exception. On failure, whatever was
        ''' already assigned keeps its new value: W, L, IsLangesLangloch and earlier boundary or hit
        ''' lists. A False result can therefore leave VWLochmessung partly updated.
        ''' </summary>
        Public Overrides Function BerechneMesspunkte() As Boolean

            Dim blnResult As Boolean = False
            Dim TraceText As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "BerechneMesspunkte")

            Try
                ' A null or empty Var1 leaves W at its previous value rather than resetting it. A
                ' non-numeric string makes CDbl throw, which ends the method with False. CDbl
                ' parses with the current culture, so the decimal separator follows the machine
                ' setting.
                If Not String.IsNullOrEmpty(CSVFeature.Var1) = True Then
                    W = CDbl(CSVFeature.Var1)
                End If

                If Not String.IsNullOrEmpty(CSVFeature.Var2) = True Then
                    L = CDbl(CSVFeature.Var2)
                End If


                '***************************************************************************************
                '------------------------------------------------------------------------------
                ' Es wird untersucht, ob es sich um ein langes langloch handelt!
                '------------------------------------------------------------------------------
                CSVFeature.IsLangesLangloch = False
                ' f is the length of the slot beyond its width. Worked cases: W=5, L=11 gives f=6
                ' > 5, so the slot is long. W=8, L=16 gives f=8, which is not > 8, but f>=7 with
                ' W<10 makes it long. W=12, L=22 gives f=10, which is below both W and 12, so it
                ' is not long.
                Dim f As Double = L - W

                If f > W Then
                    CSVFeature.IsLangesLangloch = True
                ElseIf f >= 7 AndAlso W < 10 Then
                    CSVFeature.IsLangesLangloch = True
                ElseIf f >= 12 AndAlso W >= 10 Then
                    CSVFeature.IsLangesLangloch = True
                End If


                '------------------------------------------------------------------------------
                ' Boundarypoints für die Flächen bestimmen (ist Ebene und Sollebene)
                '------------------------------------------------------------------------------
                Dim SurfRots() As Double = {0, -90, -180, -270}
                ' Four surface angles a quarter turn apart; the DK class uses six angles and a
                ' different helper at this step.
                VWLochmessung.SurfHitsBP = GetFourSurfaceBoundaryPointsForRoundSlot(SurfRots)
                '------------------------------------------------------------------------------
                ' Boundarypoints für die Loch- oder Inselkontur bestimmen
                '------------------------------------------------------------------------------
                Dim FeatureRots() As Double = {-70, 0, 70, 110, 180, -110}
                ' The six contour angles form mirror pairs about the 90/-90 axis (angle a pairs
                ' with 180-a): -70 with -110, 70 with 110, and 0 with 180.
                VWLochmessung.FeatHitsBP = GetFeatureBoundaryPointsForRoundSlot(FeatureRots)
                '------------------------------------------------------------------------------
                ' Boundarypoint für die Kippkorrektur bestimmen
                '------------------------------------------------------------------------------
                Dim VapRots() As Double = {90}
                VWLochmessung.VapBP = GetVAPBoundaryPointForRoundSlot(VapRots)
                '------------------------------------------------------------------------------
                ' Boundarypoint für die Lagebestimmung bestimmen
                '------------------------------------------------------------------------------
                Dim LagebestRots() As Double = {90, 180, -90, 0}
                VWLochmessung.LagebestHitsBP = GetLageBestBoundaryPointsForRoundSlot(LagebestRots)

                '------------------------------------------------------------------------------
                ' Boundarypoints für die Orientierung bestimmen, falls Langloch
                '------------------------------------------------------------------------------
                If CSVFeature.IsLangesLangloch Then
                    Dim AlignRots() As Double = {90, 90, 0, 180}
                    VWLochmessung.AlignHitsBP = GetOrientationAlignmentPointsForRoundSlot(AlignRots)
                End If


                ' The hit collections are requested only after all boundary-point lists are stored
                ' on VWLochmessung. GetLageBestHits is called for its effect alone, since no
                ' return value is kept.
                VWLochmessung.VapHits = GetVAPHits(5)

                VWLochmessung.SurfHits = GetSurfaceHits()

                VWLochmessung.FeatHits = GetFeatHits()

                VWLochmessung.AlignHits = GetAlignHits()

                GetLageBestHits()

                ' Works on the surface hits assigned a few lines above, so it must stay after
                ' GetSurfaceHits.
                VWLochmessung.SurfHits.VerifyPlaneHitsDirection()

                Dim CurrentCmd As PCDLRN.Command = CSVFeature.Cmds.CurrentCommand

                blnResult = True

            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, TraceText, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning)
            End Try

            Return blnResult

        End Function


        ''' <summary>
        ''' Replaces Moves with a fresh ClsFeatureMoves built from the CSV feature. Returns False
        ''' only if that constructor throws.
        ''' </summary>
        Public Overrides Function BerechneMoves() As Boolean

            Dim blnResult As Boolean = False

            Dim TraceText As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "BerechneMoves")

            Try
                Moves = New ClsFeatureMoves(CSVFeature)

                blnResult = True

            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, TraceText, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning)
            End Try

            Return blnResult
        End Function


        ''' <summary>
        ''' Emits commands in a fixed order: tilt-correction vector points through Cmd, the plane
        ''' IstEbene1, the circles Suchlauf1 and Element, then the line alignment AusrichtGerade.
        ''' Each collection read here must be non-null. An exception stops the sequence, leaves the
        ''' commands already written in place and returns False.
        ''' </summary>
        Public Function SchreibeFeature() As Boolean
            Dim blnResult As Boolean = False

            Dim TraceText As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "SchreibeFeature")

            Try

                VWLochmessung.VapHits.SchreibeHitsAlsVektorpunkt(Cmd)
                VWLochmessung.IstEbene1Hits.SchreibeMeasPlane("IstEbene1")
                VWLochmessung.LagebestHits.SchreibeMeasCircke("Suchlauf1")
                VWLochmessung.FeatureHitsAtMeasureDepth.SchreibeMeasCircke("Element")
                VWLochmessung.AlignHits.SchreibeLineAlignmentOrientation("AusrichtGerade")


                blnResult = True
            Catch ex As System.Exception
                System.Windows.MessageBox.Show(ex.Message, TraceText, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning)
            End Try


            Return blnResult
        End Function


        ''' <summary>
        ''' Same order as SchreibeFeature, but reading the Flipped collections and giving every name
        ''' the suffix Flipped. Here the align hits are written as vector points through Cmd instead
        ''' of as a line alignment.
        ''' </summary>
        Public Function SchreibeFeatureFlipped() As Boolean
            Dim blnResult As Boolean = False

            Dim TraceText As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "SchreibeFeatureFlipped")

            Try

                VWLochmessung.VapHitsFlipped.SchreibeHitsAlsVektorpunkt(Cmd)
                VWLochmessung.IstEbene1HitsFlipped.SchreibeMeasPlane("IstEbene1Flipped")
                VWLochmessung.LagebestHitsFlipped.SchreibeMeasCircke("Suchlauf1Flipped")
                VWLochmessung.FeatureHitsAtMeasureDepthFlipped.SchreibeMeasCircke("ElementFlipped")
                VWLochmessung.AlignHitsFlipped.SchreibeHitsAlsVektorpunkt(Cmd)

                blnResult = True
            Catch ex As System.Exception
                System.Windows.MessageBox.Show(ex.Message, TraceText, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning)
            End Try


            Return blnResult
        End Function


        ''' <summary>
        ''' Example result: "ID = 7 - " followed by the string form of FeatureCenterCAD.
        ''' String.Format without a culture argument formats with the current culture.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return String.Format("ID = {0} - {1}", ID, CSVFeature.MathAttibutesMTA.FeatureCenterCAD)
        End Function

    End Class
End Namespace
