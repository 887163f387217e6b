' Holds the approach positions used before probing one CSV feature, each in a normal and a flipped
' variant, and chooses between them by the feature's IsMarkedForFlipVector flag. The parameterized
' constructor takes the current command and the ClsVWLochMessung from the feature. It then
' computes both central approach moves by intersecting the feature's LineInSolllochRichtungCAD
' with the two prehit-distance surface planes. The VAP approach moves are resolved on each read:
' when the edge-point data exposes a VAP hit, a new ClsMove is built from its point, otherwise the
' stored field is returned.
Imports System.Windows

#Region "Imports"

Imports Common.Math.WAI

#End Region ' Imports

Namespace VWLochmessung
    <Serializable>
    Public Class ClsFeatureMoves
#Region "Fields"

        Private _CSVFeature As ProcessINSFile.ClsCSVFeature

        ''' <summary>
        ''' Taken from CSVFeature.Hitpattern. Its prehit planes define the central moves, and its
        ''' TELRILINEdgePoints, when present, override the VAP moves.
        ''' </summary>
        Private _VWLochMessung As ClsVWLochMessung

        ''' <summary>
        ''' Captured once at construction, so later changes to the feature's current command are not
        ''' reflected here.
        ''' </summary>
        Private _Cmd As PCDLRN.Command

        ''' <summary>
        ''' Intersection of the CAD hole-direction line with the prehit-distance plane, chosen when
        ''' the feature is not marked for flipping.
        ''' </summary>
        Private _CentralMoveToApproachFeature As ClsMove

        Private _CentralMoveToApproachFeatureFlipped As ClsMove

        ''' <summary>
        ''' Returned only when no VAP hit is available from the edge points.
        ''' </summary>
        Private _MoveToApproachVap As ClsMove

        Private _MoveToApproachVapFlipped As ClsMove

#End Region ' Fields

#Region "Constructor"

        ''' <summary>
        ''' Leaves every field Nothing. CSVFeature and VWLochMessung must be set before the VAP or
        ''' flip-dependent members are read, since those dereference them without a Try.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' CSVFeature is assigned first because every following line reads it, and VWLochMessung
        ''' must be set before the intersections use its planes. An exception at any step shows a
        ''' message box and is swallowed, so the object still comes back with the fields after the
        ''' failing step left Nothing. For example, a failing first Intersect leaves both central
        ''' moves unset.
        ''' </summary>
        Public Sub New(ByVal _CSVFeature As ProcessINSFile.ClsCSVFeature)

            Dim aErrorString = String.Format(System.Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsFeatureMoves", "Sub New()")
            Try

                Me.CSVFeature = _CSVFeature
                Me.Cmd = Me.CSVFeature.Cmds.CurrentCommand
                Me.VWLochMessung = Me.CSVFeature.Hitpattern.VWLochMessung
                Me.CentralMoveToApproachFeature = New ClsMove(Me.CSVFeature.MathAttibutesMTA.LineInSolllochRichtungCAD.Intersect(Me.VWLochMessung.SurfPlaneInPrehitDistance))
                Me.CentralMoveToApproachFeatureFlipped = New ClsMove(Me.CSVFeature.MathAttibutesMTA.LineInSolllochRichtungCAD.Intersect(Me.VWLochMessung.SurfPlaneInPrehitDistanceFlipped))

            Catch ex As Exception
                MessageBox.Show(ex.Message, aErrorString, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Sub

#End Region ' Constructor

#Region "Properties"

        Public Property CSVFeature As ProcessINSFile.ClsCSVFeature
            Get
                Return Me._CSVFeature
            End Get
            Set(value As ProcessINSFile.ClsCSVFeature)
                Me._CSVFeature = value
            End Set
        End Property

        Public Property VWLochMessung As ClsVWLochMessung
            Get
                Return Me._VWLochMessung
            End Get
            Set(value As ClsVWLochMessung)
                Me._VWLochMessung = value
            End Set
        End Property

        Public Property Cmd As PCDLRN.Command
            Get
                Return Me._Cmd
            End Get
            Set(value As PCDLRN.Command)
                Me._Cmd = value
            End Set
        End Property

        Public Property CentralMoveToApproachFeature As ClsMove
            Get
                Return Me._CentralMoveToApproachFeature
            End Get
            Set(value As ClsMove)
                Me._CentralMoveToApproachFeature = value
            End Set
        End Property

        Public Property CentralMoveToApproachFeatureFlipped As ClsMove
            Get
                Return Me._CentralMoveToApproachFeatureFlipped
            End Get
            Set(value As ClsMove)
                Me._CentralMoveToApproachFeatureFlipped = value
            End Set
        End Property

        Public Property MoveToApproachVap As ClsMove
            Get
                ' A Nothing VWLochMessung throws NullReferenceException to the caller here. While
                ' a VAP hit exists, each read returns a new ClsMove, and any value assigned
                ' through the setter is ignored.
                If Not (VWLochMessung.TELRILINEdgePoints Is Nothing) AndAlso Not (VWLochMessung.TELRILINEdgePoints.MoveToApproachVapHit Is Nothing) Then
                    Return New ClsMove(VWLochMessung.TELRILINEdgePoints.MoveToApproachVapHit.VP.Point)
                Else
                    Return Me._MoveToApproachVap
                End If
            End Get
            Set(value As ClsMove)
                Me._MoveToApproachVap = value
            End Set
        End Property

        Public Property MoveToApproachVapFlipped As ClsMove
            Get
                If Not (VWLochMessung.TELRILINEdgePoints Is Nothing) AndAlso Not (VWLochMessung.TELRILINEdgePoints.MoveToApproachVapHitFlipped Is Nothing) Then
                    Return New ClsMove(VWLochMessung.TELRILINEdgePoints.MoveToApproachVapHitFlipped.VP.Point)
                Else
                    Return Me._MoveToApproachVapFlipped
                End If
            End Get
            Set(value As ClsMove)
                Me._MoveToApproachVapFlipped = value
            End Set
        End Property

        Public ReadOnly Property MoveToApproachVapFlipDependent As ClsMove
            Get
                ' True selects the flipped VAP move, False the normal one.
                If CSVFeature.IsMarkedForFlipVector Then
                    Return Me.MoveToApproachVapFlipped
                Else
                    Return Me.MoveToApproachVap
                End If
            End Get
        End Property

#End Region ' Properties

#Region "Methods"

        ''' <summary>
        ''' Makes the same flag choice for the central moves. If reading the flag throws, for
        ''' example with CSVFeature Nothing, the message box is shown and retval's Nothing is
        ''' returned.
        ''' </summary>
        Public Function GetCentralMoveToApproachFeatureFlipDependent() As ClsMove
            Dim retval As ClsMove = Nothing

            Dim aErrorString = String.Format(System.Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsFeatureMoves", "GetCentralMoveToApproachFeatureFlipDependent")
            Try

                If CSVFeature.IsMarkedForFlipVector Then
                    Return Me.CentralMoveToApproachFeatureFlipped
                End If
                Return Me.CentralMoveToApproachFeature

            Catch ex As Exception
                MessageBox.Show(ex.Message, aErrorString, MessageBoxButton.OK, MessageBoxImage.Exclamation)

            End Try

            Return retval
        End Function

        Private Function BerechneMovePunkte() As Boolean
            Dim bRet As Boolean = False

            Dim aErrorString = String.Format(System.Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsFeatureMoves", "BerechneMovePunkte")
            Try

                bRet = True

            Catch ex As Exception
                MessageBox.Show(ex.Message, aErrorString, MessageBoxButton.OK, MessageBoxImage.Exclamation)

            End Try

            Return bRet

        End Function
#End Region ' Methods

    End Class
End Namespace
