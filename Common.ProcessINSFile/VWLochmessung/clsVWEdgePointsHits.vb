' Models measurement hits (a point with a normal vector and an ID) and writes them into a PCDLRN
' command list. A hit is built from a CSV feature, a point and vector, a VectorPoint, or an
' existing feature command, or it is derived by intersecting or projecting a hit onto the CAD
' model. clsVWEdgePointsHits groups several hit collections and numbers the IDs of two of them
' from a feature's ID. Each write method first moves the insertion point after the command it is
' given, then adds the new command there, so the order of calls sets the order in the program.
' Failures are shown in a message box, and the method then returns False, Nothing or the unchanged
' command instead of throwing.
Option Explicit On
Option Strict On
Imports System.Globalization
Imports Common.ProcessINSFile.CSVInputFileStructure
Imports System.Windows
Imports Common.Math.WAI
Imports Point = Common.Math.WAI.Point

Namespace VWLochmessung

    Public Class clsVWEdgePointsHits

#Region "Properties"

        Public Property InDistance As clsVWHits
        Public Property InDistanceFlipped As clsVWHits
        ''' <summary>
        ''' Hits and HitsFlipped are the only collections CreateVWSurfaceHitIds renumbers; the other
        ''' collections keep whatever IDs they already carry.
        ''' </summary>
        Public Property Hits As clsVWHits
        Public Property HitsFlipped As clsVWHits
        Public Property AtBoundary As clsVWHits
        Public Property AtBoundaryFlipped As clsVWHits

        Public Property NullEins As clsVWHits
        Public Property NullEinsFlipped As clsVWHits
        Public Property NullEinsInDistance As clsVWHits
        Public Property NullEinsInDistanceFlipped As clsVWHits
#End Region 'Properties

#Region "Methods"
        ''' <summary>
        ''' CreateVWSurfaceHitIds 
        ''' 
        ''' Erzeuge die ID für jeden MELLETOR Hit
        ''' 
        ''' </summary>
        Public Function CreateVWSurfaceHitIds(ByVal CSVFeature As ProcessINSFile.ClsCSVFeature) As Boolean
            ' SubName is used only as the caption of the error message box.
            Dim SubName = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWEdgePointsHits", "CreateVWSurfaceHitIds")

            ' Starts as False, so any exception in the loops leaves the result False after the
            ' message box.
            CreateVWSurfaceHitIds = False

            Try

                Dim counter = 0
                ' Hits is not checked for Nothing the way HitsFlipped is, so an unset Hits throws
                ' here and the function returns False.
                For Each hit In Hits
                    counter += 1
                    ' counter is one-based and IndexOf is zero-based, so for distinct hits the
                    ' indices are 1, 3, 5, and so on. With feature ID "F1", the first three hits
                    ' become F1_01, F1_03 and F1_05. The format pads to two digits only, so index
                    ' 101 gives F1_101.
                    Dim index = counter + Hits.IndexOf(hit)
                    hit.ID = String.Format("{0}_{1:00}", CSVFeature.ID, index)
                Next

                ' The counter is reset, so the flipped hits get the same suffix sequence as Hits,
                ' and both lists can hold matching IDs.
                counter = 0
                If Not IsNothing(HitsFlipped) Then
                    For Each hit In HitsFlipped
                        counter += 1
                        Dim index = counter + HitsFlipped.IndexOf(hit)
                        hit.ID = String.Format("{0}_{1:00}", CSVFeature.ID, index)
                    Next
                End If

                CreateVWSurfaceHitIds = True
            Catch ex As Exception
                MessageBox.Show(ex.Message, SubName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Function

#End Region 'Methods

    End Class


    ''' <summary>
    ''' Holds the clsVWEdgePoints instance passed to the constructor, unchanged.
    ''' </summary>
    Public Class clsVWEdgePointsMessung

#Region "Constructors"


        Sub New(ByVal _VWEdgePoints As clsVWEdgePoints)

            Dim SubName = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWEdgePoints", "Sub New()")

            VWEdgePoints = _VWEdgePoints

        End Sub

#End Region 'Constructors


#Region "Properties"

        Public Property VWEdgePoints As clsVWEdgePoints

#End Region 'Properties

    End Class

    ''' <summary>
    ''' Schnittpunkte mit dem CAD-Modell, VectorPoint  mit ID
    ''' </summary>
    Public Class clsVWHit
        Implements ICloneable

        Protected _ID As String
        Protected _Winkel As Double
        ''' <summary>
        ''' Created eagerly so that the Point and Vector properties can be read and set even after
        ''' the parameterless constructor.
        ''' </summary>
        Protected _VP As New VectorPoint

#Region "Constructors"

        ''' <summary>
        ''' Sub New
        ''' </summary>
        Public Sub New()


        End Sub

        ''' <summary>
        ''' Builds the hit from a CSV feature's X/Y/Z position and I/J/K normal. The ID comes from
        ''' CSVFeatureName, not from the feature's ID.
        ''' </summary>
        Public Sub New(_CSVFeature As ProcessINSFile.ClsCSVFeature)

            ' If any coordinate fails CDbl conversion, the message box appears and the hit keeps
            ' whatever parts were already assigned.
            Try

                VP.Point = New Point(CDbl(_CSVFeature.X), CDbl(_CSVFeature.Y), CDbl(_CSVFeature.Z))   ' Datapoint
                VP.Vector = New Vektor3(CDbl(_CSVFeature.I), CDbl(_CSVFeature.J), CDbl(_CSVFeature.K)) ' NormMean

                ID = _CSVFeature.CSVFeatureName

            Catch ex As Exception
                MessageBox.Show(ex.Message, "clsVWHit - Sub New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Sub

        ''' <summary>
        ''' Sub New
        ''' _Point mit _Vektor zum _CommandPoint
        ''' </summary>
        ''' <param name="_Point"></param>
        ''' <param name="_Vektor"></param>
        ''' <param name="_ID"></param>
        Public Sub New(ByVal _Point As Point, ByVal _Vektor As Vektor3, ByVal _ID As String)

            Try
                ' Assigns into the existing VP instead of replacing it, so a VectorPoint set
                ' earlier stays in place.
                VP.Point = _Point   ' Datapoint
                VP.Vector = _Vektor ' NormMean

                ID = _ID

            Catch ex As Exception
                MessageBox.Show(ex.Message, "clsVWHit - Sub New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Sub

        ''' <summary>
        ''' Sub New
        ''' _VectorPount mit _ID zum _CommandPoint
        ''' </summary>
        ''' <param name="_VectorPount"></param>
        ''' <param name="_ID"></param>
        Public Sub New(ByVal _VectorPount As VectorPoint, ByVal _ID As String)


            Try
                ' Replaces the internal VectorPoint with the one passed in.
                VP = _VectorPount

                ID = _ID

            Catch ex As Exception
                MessageBox.Show(ex.Message, "clsVWHit - Sub New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Sub


        ''' <summary>
        ''' Reads the reference datapoint and mean normal of a feature command in internal
        ''' coordinates. For a command that is not a feature, the hit keeps an empty VectorPoint and
        ''' a Nothing ID.
        ''' </summary>
        Public Sub New(ByVal _cmd As PCDLRN.Command)

            Try

                Dim _cmds As PCDLRN.Commands = _cmd.Parent

                Dim _dp As PCDLRN.PointData
                _dp = CType(CreateObject("PCDLRN.PointData"), PCDLRN.PointData)

                Dim vk As PCDLRN.PointData
                vk = CType(CreateObject("PCDLRN.PointData"), PCDLRN.PointData)


                If _cmd.IsFeature Then

                    ' This moves the program's insertion point past the command as a side effect.
                    ' Later inserts by other code therefore land here too.
                    _cmds.InsertionPointAfter(_cmd)
                    ' The alignment is read after the insertion point moves, so its ID reflects
                    ' the position just after this command.
                    Dim _actMess = _cmds.CurrentAlignment
                    _cmd.FeatureCommand.GetData(_dp, PCDLRN.FDATA_TYPES.dtDatapoint, PCDLRN.FDATA_DATASET.fdReference, PCDLRN.FDATA_COORDSYS.fgInternal, _actMess.ID, PCDLRN.ENUM_PLANE_TYPE.ptMACHINE)
                    _cmd.FeatureCommand.GetData(vk, PCDLRN.FDATA_TYPES.dtNormMean, PCDLRN.FDATA_DATASET.fdReference, PCDLRN.FDATA_COORDSYS.fgInternal, _actMess.ID, PCDLRN.ENUM_PLANE_TYPE.ptMACHINE)

                    VP.Point = New Point(_dp)   ' Datapoint
                    VP.Vector = New Vektor3(vk) ' NormMean

                    ID = _cmd.ID

                End If


            Catch ex As Exception
                MessageBox.Show(ex.Message, "clsVWHit - Sub New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Sub

#End Region 'Constructors

#Region "Properties"

        ''' <summary>
        ''' The default is Nothing. CADIntersectLine and CADProjectPointOnBoundary return hits with
        ''' this value unless a hit ID is supplied.
        ''' </summary>
        Public Property ID() As String
            Get
                Return _ID
            End Get
            Set(ByVal value As String)
                _ID = value
            End Set
        End Property


        ''' <summary>
        ''' Passes through to VP.Point, so assigning VP also changes what this property returns.
        ''' </summary>
        Public Property Point As Point
            Get
                Return VP.Point
            End Get
            Set(ByVal value As Point)
                VP.Point = value
            End Set
        End Property

        ''' <summary>
        ''' Passes through to VP.Vector. The generic line and the CAD intersection both use it as
        ''' the direction.
        ''' </summary>
        Public Property Vector As Vektor3
            Get
                Return VP.Vector
            End Get
            Set(ByVal value As Vektor3)
                VP.Vector = value
            End Set
        End Property

        Public Property Winkel As Double
            Get
                Return _Winkel
            End Get
            Set(ByVal value As Double)
                _Winkel = value
            End Set
        End Property


        Public Property VP As VectorPoint
            Get
                Return _VP
            End Get
            Set(ByVal value As VectorPoint)
                _VP = value
            End Set
        End Property


        ''' <summary>
        ''' Set by the CAD intersection and projection methods from the handle the CAD call filled
        ''' in.
        ''' </summary>
        Public Property WCadHandle As Common.PCDWrapper.ClsWrapperCadHandle

        Public Property MoveToApproachHit As ClsMove


        Public Property PointOnRadienauslaufForSurfaceHit As clsVWHit
        Public Property PointOnRadienauslaufForFeatureHit As clsVWHit

#End Region 'Properties

#Region "Methods"


        ''' <summary>
        ''' Inserts this hit as a vector point after cmd. It returns False for a missing command or
        ''' on any exception.
        ''' </summary>
        Public Function SchreibeVectorpunkt(ByRef cmd As PCDLRN.Command) As Boolean
            Dim SubName = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWHit", "SchreibeVectorpunkt")

            SchreibeVectorpunkt = False

            Try

                If cmd Is Nothing Then Return False

                Dim cmds As PCDLRN.Commands = cmd.Parent
                cmds.InsertionPointAfter(cmd)

                ' The same approach move is written both before and after the vector point. With
                ' no move set, only the point is written.
                If MoveToApproachHit IsNot Nothing Then MoveToApproachHit.WriteMove(cmd)

                VP.SchreibeVektorpunkt(cmd, ID)

                If MoveToApproachHit IsNot Nothing Then MoveToApproachHit.WriteMove(cmd)


                SchreibeVectorpunkt = True

            Catch ex As Exception
                MessageBox.Show(ex.Message, SubName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Function

        ''' <summary>
        ''' Inserts a generic point carrying this hit's position, normal and ID after cmd. On
        ''' success, the ByRef cmd and the return value are both the new command.
        ''' </summary>
        Public Function SchreibeGenericPunkt(ByRef cmd As PCDLRN.Command) As PCDLRN.Command

            Dim SubName = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWHit", "SchreibeGenericPunkt")

            ' The result defaults to the command passed in, so an exception returns the original
            ' command. SchreibeGenericLineWithPoint compares against it to detect failure. If the
            ' exception comes after Add, the ByRef cmd may already point at the new command.
            SchreibeGenericPunkt = cmd

            Try

                If cmd Is Nothing Then Return Nothing

                Dim cmds As PCDLRN.Commands = cmd.Parent
                cmds.InsertionPointAfter(cmd)

                cmd = cmds.Add(PCDLRN.OBTYPE.CMD_GENERIC_ELEMENT_ADV)
                cmd.Marked = True

                Dim feat As PCDLRN.FeatCmd = cmd.FeatureCommand

                feat.PutData(Vector.ToPCDPointData, PCDLRN.FDATA_TYPES.dtNormMean)
                feat.PutData(Point.ToPCDPointData, PCDLRN.FDATA_TYPES.dtDatapoint)

                ' Evaluate runs after both data sets are in place, so the feature is computed from
                ' this hit's point and normal.
                feat.Evaluate()
                feat.ID = ID

                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.ftFeat_Toggle_ExcludeForBestFit, 0)
                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.ftFeat_Toggle_ExcludeForAlign, 0)
                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.ftCmd_Marked, 0)

                cmd.ReDraw()

                ' Moving the insertion point past the new command lets a following write, such as
                ' the line in SchreibeGenericLineWithPoint, land after it.
                cmds.InsertionPointAfter(cmd)

                Return cmd
            Catch ex As Exception
                MessageBox.Show(ex.Message, SubName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Function

        ''' <summary>
        ''' Adds a generic line of fixed length along the hit's vector, with an ID of this hit's ID
        ''' plus "_GenericLine".
        ''' </summary>
        Public Function SchreibeGenericLine(ByRef cmd As PCDLRN.Command) As PCDLRN.Command
            Dim SubName = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWHit", "SchreibeGenericLine")

            SchreibeGenericLine = cmd

            Try

                If cmd Is Nothing Then Return Nothing

                Dim Laenge As Double = 10
                ' The line's datapoint is placed half a length along the vector. For Point (0,0,0)
                ' and Vector (0,0,1), MP is (0,0,5), so a line centred there with length 10 spans
                ' z 0 to 10 if the vector is a unit vector.
                Dim MP As Point = Point + Vector * (Laenge / 2)

                Dim cmds As PCDLRN.Commands = cmd.Parent
                cmds.InsertionPointAfter(cmd)

                cmd = cmds.Add(PCDLRN.OBTYPE.CMD_GENERIC_ELEMENT_ADV)
                cmd.Marked = True

                Dim feat As PCDLRN.FeatCmd = cmd.FeatureCommand

                feat.ID = String.Concat(ID, "_GenericLine")

                cmd.SetToggleString(3, PCDLRN.ENUM_FIELD_TYPES.ftFeat_IsEnabled, 0)
                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.ftFeat_Toggle_ExcludeForBestFit, 0)
                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.ftFeat_Toggle_ExcludeForAlign, 0)

                feat.PutData(Vector.ToPCDPointData, PCDLRN.FDATA_TYPES.dtNormMean)
                ' The length is carried in the first component of a two-value Point.
                feat.PutData(New Point(Laenge, 0).ToPCDPointData, PCDLRN.FDATA_TYPES.dtLength)
                feat.PutData(MP.ToPCDPointData, PCDLRN.FDATA_TYPES.dtDatapoint)

                feat.Evaluate()

                cmd.ReDraw()

                cmds.InsertionPointAfter(cmd)

                Return cmd
            Catch ex As Exception
                MessageBox.Show(ex.Message, SubName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Function

        ''' <summary>
        ''' Writes the generic point and then the line. The ByRef cmd advances to each new command,
        ''' so the line follows the point.
        ''' </summary>
        Public Function SchreibeGenericLineWithPoint(ByRef cmd As PCDLRN.Command) As PCDLRN.Command
            Dim SubName = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWHit", "SchreibeGenericLineWithPoint")

            SchreibeGenericLineWithPoint = cmd

            Try

                If cmd Is Nothing Then Return Nothing

                Dim startCmd As PCDLRN.Command = cmd
                ' An identical command coming back means the point write failed, so the line is
                ' skipped and the start command is returned.
                If SchreibeGenericPunkt(cmd) Is startCmd Then Return startCmd
                ' The line's return value is not checked; cmd is whatever SchreibeGenericLine left
                ' in its ByRef argument.
                SchreibeGenericLine(cmd)
                Return cmd


            Catch ex As Exception
                MessageBox.Show(ex.Message, SubName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Function

        ''' <summary>
        ''' Casts a ray from this hit's point along its vector and takes the first intersection with
        ''' vector-point CAD geometry. The face normal and the outer boundary are used.
        ''' </summary>
        Public Function CADIntersectLine(_CadModel As PCDLRN.CadModel, Optional _HitID As String = Nothing) As clsVWHit

            Dim SubName = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWEdgePoints", "CADIntersectLine")

            Dim InsertsectPoint As New clsVWHit

            Try

                Dim CadHandle = _CadModel.GetEmptyCadHandle

                With Me
                    ' The new hit's coordinates and normal are filled through the call's output
                    ' arguments. Only crResultNormal counts as success.
                    If _CadModel.CADIntersectLine(.Point.X, .Point.Y, .Point.Z, .Vector.I, .Vector.J, .Vector.K, _
                                                  PCDLRN.ENUM_CAD_GEOMETRY_FILTER_FLAGS.cgVectorPoint,
                                                  PCDLRN.ENUM_CAD_VECTOR_OPTION.coVectorFaceNormal,
                                                  PCDLRN.ENUM_CAD_SURFACE_BOUNDARY_OPTION.coOuterBoundary,
                                                  PCDLRN.ENUM_CAD_LINE_INTERSECT_FLAGS.ciFirstIntersection,
                                                  InsertsectPoint.Point.X, InsertsectPoint.Point.Y, InsertsectPoint.Point.Z,
                                                  InsertsectPoint.Vector.I, InsertsectPoint.Vector.J, InsertsectPoint.Vector.K,
                                                  CadHandle) <> PCDLRN.ENUM_CAD_RESULT.crResultNormal Then
                        ' Failure returns Nothing to the caller after the message box, because the
                        ' variable is cleared before the throw.
                        InsertsectPoint = Nothing
                        Throw New Exception("Couldn't find InterSectPoint for  - " & ID)
                    End If
                End With

                InsertsectPoint.WCadHandle = New Common.PCDWrapper.ClsWrapperCadHandle(CadHandle)

                ' Without a hit ID the result keeps the Nothing ID of the parameterless
                ' constructor. It does not inherit this hit's ID.
                If Not _HitID Is Nothing Then
                    InsertsectPoint.ID = _HitID
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, SubName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return InsertsectPoint

        End Function


        ''' <summary>
        ''' Projects only this hit's point, with no direction, onto vector-point CAD geometry using
        ''' the projection-boundary option. Failure handling matches CADIntersectLine, with Nothing
        ''' returned.
        ''' </summary>
        Public Function CADProjectPointOnBoundary(_CadModel As PCDLRN.CadModel, Optional _HitID As String = Nothing) As clsVWHit
            Dim SubName = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsVWEdgePoints", "CADProjectPointOnBoundary")

            Dim PrjectedExcactPoint As New clsVWHit

            Try

                Dim CadHandle = _CadModel.GetEmptyCadHandle

                With Me
                    If _CadModel.CADProjectPoint(.Point.X, .Point.Y, .Point.Z, _
                                                  PCDLRN.ENUM_CAD_GEOMETRY_FILTER_FLAGS.cgVectorPoint,
                                                  PCDLRN.ENUM_CAD_VECTOR_OPTION.coAzi,
                                                  PCDLRN.ENUM_CAD_SURFACE_BOUNDARY_OPTION.coPrjBoundary,
                                                  PrjectedExcactPoint.Point.X, PrjectedExcactPoint.Point.Y, PrjectedExcactPoint.Point.Z,
                                                  PrjectedExcactPoint.Vector.I, PrjectedExcactPoint.Vector.J, PrjectedExcactPoint.Vector.K,
                                                  CadHandle) <> PCDLRN.ENUM_CAD_RESULT.crResultNormal Then
                        PrjectedExcactPoint = Nothing
                        Throw New Exception("Couldn't find CADProjectPoint for  - " & ID)
                    End If
                End With

                PrjectedExcactPoint.WCadHandle = New Common.PCDWrapper.ClsWrapperCadHandle(CadHandle)

                If Not _HitID Is Nothing Then
                    PrjectedExcactPoint.ID = _HitID
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, SubName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return PrjectedExcactPoint

        End Function

        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' Copies the coordinates into new Point and Vektor3 objects, so the clone does not
            ' share them. Only the position, normal and ID are carried over; Winkel, WCadHandle,
            ' MoveToApproachHit and the PointOnRadienauslauf properties start unset.
            Return New clsVWHit(New Point(Me.Point.X, Me.Point.Y, Me.Point.Z), New Vektor3(Me.Vector.I, Me.Vector.J, Me.Vector.K), Me.ID)
        End Function

        Public Overrides Function ToString() As String
            ' The text after the ID comes from VectorPoint's own ToString.
            Return String.Format("ID = {0} - {1}", ID, VP)
        End Function


#End Region 'Methods

    End Class


End Namespace
