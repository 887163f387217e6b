' Computes and writes the probing data for one EK measurement feature on top of ClsMP, using the
' square-slot helpers for position, contour and orientation boundary points. BerechneMesspunkte
' decides from the smaller of width and length whether the opening counts as long. It stores
' boundary points on the shared VWLochmessung object, fills the hit collections, runs the NullEins
' pierce steps and builds the edge-point set. BerechneMoves creates the move set, and
' SchreibeFeature and SchreibeFeatureFlipped then emit commands from VWLochmessung's collections.
' Every public step catches exceptions, shows a warning and returns False.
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
    ''' Klasse zur Berechnung der Vermessung eines EK
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ClsEK
        Inherits ClsMP

        ''' <summary>
        ''' Stores the CSV feature and the shared VWLochmessung instance in ClsMP. Every calculation
        ''' below works through them.
        ''' </summary>
        Public Sub New(_CSVFeature As ClsCSVFeature, ByRef _VWLochMessung As ClsVWLochMessung)
            MyBase.New(_CSVFeature, _VWLochMessung)

            Dim TraceText As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "Sub New()")

        End Sub

        ''' <summary>
        ''' Starts as an empty list, so callers can Add without a null check. The setter swaps in
        ''' the given instance as is, including Nothing.
        ''' </summary>
        Private _RLKFeatureHitsAufKurzerSeiteList As New List(Of String)
        Public Property RLKFeatureHitsAufKurzerSeiteList As List(Of String)
            Get
                Return _RLKFeatureHitsAufKurzerSeiteList
            End Get
            Set(ByVal value As List(Of String))
                _RLKFeatureHitsAufKurzerSeiteList = value
            End Set
        End Property

        ''' <summary>
        ''' Created empty with the object. Assigning through the setter replaces the list itself,
        ''' not its contents.
        ''' </summary>
        Private _RLKFeatureHitsFürBerechnung As New List(Of String)
        Public Property RLKFeatureHitsFürBerechnung As List(Of String)
            Get
                Return _RLKFeatureHitsFürBerechnung
            End Get
            Set(ByVal value As List(Of String))
                _RLKFeatureHitsFürBerechnung = value
            End Set
        End Property


        ''' <summary>
        ''' Also initialised to an empty list. Code that keeps a reference to the old list will not
        ''' see items added after a setter call.
        ''' </summary>
        Private _RLKSymmetriePunktList As New List(Of String)
        Public Property RLKSymmetriePunktList As List(Of String)
            Get
                Return _RLKSymmetriePunktList
            End Get
            Set(ByVal value As List(Of String))
                _RLKSymmetriePunktList = value
            End Set
        End Property

        ''' <summary>
        ''' Returns True only when every step through the edge-point construction succeeds. After an
        ''' exception, values already written to CSVFeature and VWLochmessung remain and the result
        ''' is False.
        ''' </summary>
        Public Overrides Function BerechneMesspunkte() As Boolean

            Dim blnResult As Boolean = False
            Dim TraceText As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsMP", "BerechneMesspunkte")

            Try
                ' W and L change only when Var1 and Var2 are non-empty. A non-numeric text makes
                ' CDbl throw, which ends the method with False.
                If Not String.IsNullOrEmpty(CSVFeature.Var1) = True Then
                    W = CDbl(CSVFeature.Var1)
                End If

                If Not String.IsNullOrEmpty(CSVFeature.Var2) = True Then
                    L = CDbl(CSVFeature.Var2)
                End If

                ' min is the smaller dimension; when W equals L the If picks L, which has the same
                ' value. Example: W=6, L=20 gives min=6, which is not above 7, so the opening is
                ' not long. W=8, L=8 gives min=8, so it is long. Exactly 7 stays not long because
                ' the test is strictly greater.
                Dim min As Double = If(W < L, W, L)

                '------------------------------------------------------------------------------
                ' Es wird untersucht, ob es sich um ein langes Loch handelt!
                '------------------------------------------------------------------------------
                CSVFeature.IsLangesRechteckloch = False
                If min > 7 Then
                    CSVFeature.IsLangesRechteckloch = True
                End If

                Dim Rots() As Double
                Dim CurrentCmd As PCDLRN.Command = CSVFeature.Cmds.CurrentCommand

                '------------------------------------------------------------------------------
                ' Boundarypoint für die Kippkorrektur bestimmen
                '------------------------------------------------------------------------------
                Rots = {90}
                ' Only this tilt-correction point takes explicit angles; the square-slot helpers
                ' that follow take none. Position, contour and surface boundary points are then
                ' stored in that order. The surface helper takes no argument and runs after
                ' FeatHitsBP is stored on the shared object, so keep that order.
                VWLochmessung.VapBP = GetVAPBoundaryPointForRoundSlot(Rots)
                '------------------------------------------------------------------------------
                ' Boundarypoint für die Lagebestimmung bestimmen
                '------------------------------------------------------------------------------
                VWLochmessung.LagebestHitsBP = GetLageBestBoundaryPointsForSquareSlot()

                '------------------------------------------------------------------------------
                ' Boundarypoints für die Loch- oder Inselkontur bestimmen
                '------------------------------------------------------------------------------
                VWLochmessung.FeatHitsBP = GetFeatureBoundaryPointsForSquareSlot()

                '------------------------------------------------------------------------------
                ' Boundarypoints für die Ebenen oder Flächen bestimmen
                '------------------------------------------------------------------------------
                VWLochmessung.SurfHitsBP = GetSurfaceBoundaryPointsFromFeatureBoundaryPoints()

                ' AlignHitsBP is set only for a long opening. Otherwise the shared object keeps
                ' its previous value, while GetAlignHits below is still called.
                If CSVFeature.IsLangesRechteckloch Then
                    '------------------------------------------------------------------------------
                    ' Boundarypoints der Orientierungen bestimmen
                    '------------------------------------------------------------------------------
                    VWLochmessung.AlignHitsBP = GetOrientationAlignmentPointsForSquareSlot()

                End If

                ' The hit collections are requested after all boundary points are stored.
                ' GetAlignmentSurfaceHits follows both AlignHits and SurfHits, and the three
                ' NullEins steps follow GetLageBestHits. These calls keep no result and act on
                ' shared state, so their order matters.
                VWLochmessung.VapHits = GetVAPHits(5)

                VWLochmessung.SurfHits = GetSurfaceHits()

                VWLochmessung.FeatHits = GetFeatHits()

                VWLochmessung.AlignHits = GetAlignHits()

                GetAlignmentSurfaceHits()

                GetLageBestHits()

                GetSurfaceHitsNullEinsToPierceFeatureBoundaryHits()

                GetAlignHitsNullEinsToPierceFeatureBoundaryHits()

                GetLagebestHitsNullEinsToPierceFeatureBoundaryHits()


                ' Created last, with this instance and the shared object, so it is built after
                ' every collection above has been set. It is replaced on each run that reaches
                ' this point.
                VWEdgePoints = New clsVWEdgePoints(CSVFeature, VWLochmessung, Me)

                blnResult = True

            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, TraceText, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning)
            End Try

            Return blnResult

        End Function


        ''' <summary>
        ''' Builds a new ClsFeatureMoves from the CSV feature, discarding any previous Moves. The
        ''' result is False only if that constructor throws.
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
        ''' Fixed order: vector points through Cmd, plane IstEbene1, circles Suchlauf1 and Element,
        ''' then line alignment AusrichtGerade. Each collection must be non-null. A failure stops at
        ''' that step, keeps what was already written and returns False.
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
        ''' Same sequence over the Flipped collections, with the suffix Flipped on every name. The
        ''' align hits are written as vector points through Cmd instead of as a line alignment.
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
        ''' Yields text like "ID = 3 - " followed by FeatureCenterCAD's string form. Without a
        ''' culture argument, String.Format uses the current culture.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return String.Format("ID = {0} - {1}", ID, CSVFeature.MathAttibutesMTA.FeatureCenterCAD)
        End Function


    End Class
End Namespace
