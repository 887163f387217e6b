' Computes and writes the probing data for one DK measurement feature on top of ClsMP.
' BerechneMesspunkte classifies the slot from width and length and stores surface, contour, tilt,
' position and, for long slots, orientation boundary points on the shared VWLochmessung object. It
' then fills the hit collections, runs the NullEins pierce steps for surface, alignment and
' position hits, and finally builds an edge-point set. BerechneMoves creates the move set, and
' SchreibeFeature or SchreibeFeatureFlipped emit measurement commands from VWLochmessung's
' collections. Each public step traps its own exceptions, shows a warning box and signals failure
' by returning False.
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
    ''' Klasse zur Berechnung der Vermessung eines DK
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ClsDK
        Inherits ClsMP

        ''' <summary>
        ''' Hands the CSV feature and the shared VWLochmessung instance to ClsMP; all other members
        ''' work through these two objects.
        ''' </summary>
        Public Sub New(_CSVFeature As ClsCSVFeature, ByRef _VWLochMessung As ClsVWLochMessung)
            MyBase.New(_CSVFeature, _VWLochMessung)

            Dim TraceText As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "Sub New()")

        End Sub


        ''' <summary>
        ''' True means every step, up to and including the edge-point construction, ran without an
        ''' exception. Any exception ends the run with False. Assignments already made to CSVFeature
        ''' and VWLochmessung are not rolled back.
        ''' </summary>
        Public Overrides Function BerechneMesspunkte() As Boolean

            Dim blnResult As Boolean = False
            Dim TraceText As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "BerechneMesspunkte")

            Try
                ' An empty or missing Var1 keeps the earlier W. A text CDbl cannot read as a
                ' number in the current culture throws and ends the method with False.
                If Not String.IsNullOrEmpty(CSVFeature.Var1) = True Then
                    W = CDbl(CSVFeature.Var1)
                End If

                ' Same rule for L. A missing Var2 keeps the old L, so f below may combine a new W
                ' with an earlier L.
                If Not String.IsNullOrEmpty(CSVFeature.Var2) = True Then
                    L = CDbl(CSVFeature.Var2)
                End If

                '***************************************************************************************
                '------------------------------------------------------------------------------
                ' Es wird untersucht, ob es sich um ein langes langloch handelt!
                '------------------------------------------------------------------------------
                CSVFeature.IsLangesLangloch = False
                ' Worked cases: W=9, L=16 gives f=7, which is not > 9, but f>=7 with W<10 makes
                ' the slot long. W=14, L=27 gives f=13, which is not > 14, but f>=12 with W>=10
                ' makes it long. W=10, L=18 gives f=8, which fails every test, so the slot is
                ' short.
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
                Dim SurfRots() As Double = {-70, 0, 70, 110, 180, -110}
                ' Unlike DH, the surface boundary points use the same six angles as the contour
                ' and go through the six-point helper.
                VWLochmessung.SurfHitsBP = GetSixSurfaceBoundaryPointsForRoundSlot(SurfRots)

                '------------------------------------------------------------------------------
                ' Boundarypoints für die Loch- oder Inselkontur bestimmen
                '------------------------------------------------------------------------------
                Dim FeatureRots() As Double = {-70, 0, 70, 110, 180, -110}
                ' The angles pair up as a and 180-a: -70/-110, 70/110 and 0/180.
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

                ' ----------------------------------------------------------------------------
                ' Boundaryp für die Orientierung bestimmen, falls Langloch
                ' ----------------------------------------------------------------------------
                If CSVFeature.IsLangesLangloch Then
                    Dim AlignRots() As Double = {90, 90, 0, 180}
                    VWLochmessung.AlignHitsBP = GetOrientationAlignmentPointsForRoundSlot(AlignRots)
                End If

                ' All boundary-point lists are in place on VWLochmessung before any hit collection
                ' is requested.
                VWLochmessung.VapHits = GetVAPHits(5)

                VWLochmessung.SurfHits = GetSurfaceHits()

                VWLochmessung.FeatHits = GetFeatHits()

                VWLochmessung.AlignHits = GetAlignHits()

                ' GetAlignmentSurfaceHits runs after both AlignHits and SurfHits are assigned, and
                ' the three NullEins steps follow GetLageBestHits. These calls keep no return
                ' value and act on shared state, so moving one ahead of its inputs would run it on
                ' whatever the shared object held before.
                GetAlignmentSurfaceHits()

                GetLageBestHits()

                GetSurfaceHitsNullEinsToPierceFeatureBoundaryHits()

                GetAlignHitsNullEinsToPierceFeatureBoundaryHits()

                GetLagebestHitsNullEinsToPierceFeatureBoundaryHits()

                Dim CurrentCmd As PCDLRN.Command = CSVFeature.Cmds.CurrentCommand

                ' Built last and given this instance together with the shared object, so it is
                ' created after every collection above has been set. VWEdgePoints is replaced on
                ' each run that gets this far.
                VWEdgePoints = New clsVWEdgePoints(CSVFeature, VWLochmessung, Me)

                blnResult = True

            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, TraceText, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning)
            End Try

            Return blnResult

        End Function


        ''' <summary>
        ''' A new ClsFeatureMoves from the CSV feature replaces any earlier Moves; False comes only
        ''' from an exception in that constructor.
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
        ''' Writes in this order: vector points for tilt correction through Cmd, plane IstEbene1,
        ''' circles Suchlauf1 and Element, then the line alignment AusrichtGerade. A null collection
        ''' or failed write stops the sequence and returns False. Earlier writes stay in place.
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
        ''' Mirrors SchreibeFeature with the Flipped collections and names ending in Flipped. The
        ''' align hits go out as vector points through Cmd here.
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
        ''' Produces text such as "ID = 12 - " plus FeatureCenterCAD's string form, formatted with
        ''' the current culture.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return String.Format("ID = {0} - {1}", ID, CSVFeature.MathAttibutesMTA.FeatureCenterCAD)
        End Function

    End Class
End Namespace
