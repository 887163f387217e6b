' Turns CSV features into PC-DMIS part-program commands in a measure-as-you-go style: it builds a
' feature's coordinate frames, then writes the measurement points, constructed points and jump
' labels. Initialize_GlobalObjects must run for a feature first. It fills the module-level vectors
' and the CAD, plane and feature matrices, which it also stores on the feature. The Schreibe_*
' routines then add commands after a given command through its parent command list. They read
' feature data, the shared PointData objects, the hit lists of the hole measurement and the
' module-wide point list.
Imports System.Globalization
Imports System.Windows.Forms
Imports Common.Math.WAI
Imports Common.PCDWrapper
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.ProcessINSFile.VWLochmessung
Imports Common.Math
Imports Common.CommonEnumerations
Imports Common.ProcessINSFile
Imports Common.WriteToPCD.NS_WritePCDCommandsFromOPR

Namespace WriteFeaturesToPP
Partial Public Module Schreibe_DMISLikeToPP

#Region "Declarations"

    ''' <summary>
    ''' Used as a .NET numeric format string, "F10" gives fixed-point text with ten decimal places.
    ''' </summary>
    Public Const F As String = "F10"
    Public Const Label_VWMP As String = "VWMP_"
    Public Const THRESHOLD_ROTOFFSET_ANGLE As Double = 0.0001


    ''' <summary>
    ''' Four PointData COM objects are created late-bound once, when the module is first used. They
    ''' are then shared by every call in the module rather than created per feature.
    ''' </summary>
    Private i_TheoPoint As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
    Private i_TargPoint As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
    Private i_TheoVector As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
    Private i_ReportVector As PCDLRN.PointData = CreateObject("PCDLRN.PointData")

    ''' <summary>
    ''' A single XML writer instance is kept for the module's lifetime.
    ''' </summary>
    Private i_XMLSchreibe As New Schreibe_PCDCommandsInXMLDatei
    ''' <summary>
    ''' Written by Schreibe_TELRILIN_ZZ_DMISLike and read by FindID, so FindID depends on the last
    ''' TELRILIN call.
    ''' </summary>
    Private i_IDToFind As String
    Public IsRecallThePreviousComputedMatrixes As Boolean = False

    Private _SchreibeAusrichtung As New ClsWriteAlignment
    ''' <summary>
    ''' Callers can replace the alignment writer. The setter swaps the instance used by every later
    ''' access.
    ''' </summary>
    Public Property SchreibeAusrichtung() As ClsWriteAlignment
        Get
            Return _SchreibeAusrichtung
        End Get
        Set(value As ClsWriteAlignment)
            _SchreibeAusrichtung = value
        End Set
    End Property

    Private i_ActArm As Integer = -1
    Private m_IsMultipleArm As Boolean = False
#End Region

#Region "Initialization"
    ''' <summary>
    ''' Computes the geometry for curCSVFeature and attaches it: three orthonormal frames (feature,
    ''' reference plane, CAD origin) and the CAD-side math attributes. The cmd passed in is returned
    ''' untouched, because this routine writes no commands. Only the AKT, VW and LANRERIA settings
    ''' trigger any computation; any other company returns cmd with the feature unchanged. Because
    ''' the function name is assigned cmd first, an exception still returns cmd after the warning
    ''' box.
    ''' </summary>
    Public Function Initialize_GlobalObjects(ByRef curCSVFeature As ClsCSVFeature,
                                             ByRef cmd As PCDLRN.Command) As PCDLRN.Command

        Const ConstFunctionName As String = "Initialize_GlobalObjects"
        Dim ConstErrMsgBoxTitle As String = String.Format(
            CultureInfo.CurrentCulture,
            "{0} - {1}",
            ConstClassName,
            ConstFunctionName)
        Initialize_GlobalObjects = cmd

        Try


            ' The company comes from the CSV settings of the feature's parent, so every feature
            ' from the same file takes the same branch.
            Select Case curCSVFeature.Parent.CSVSettings.Firma

                Case ENUM_COMPANIES.AKT, ENUM_COMPANIES.VW, ENUM_COMPANIES.LANRERIA
                    ' Last rotation angles are reset so nothing carries over from the previous
                    ' feature.
                    m_LastXRotateAngle = 0.0
                    m_LastYRotateAngle = 0.0
                    m_LastZRotateAngle = 0.0


                    m_FeatureCenter = New Point(
                                                    curCSVFeature.X,
                                                    curCSVFeature.Y,
                                                    curCSVFeature.Z)

                    m_FeatureNormalVector = New Vektor3(
                        curCSVFeature.I,
                        curCSVFeature.J,
                        curCSVFeature.K)

                    ' With no second vector given, the plane normal copies the feature normal, so
                    ' the plane is perpendicular to the feature axis through its center.
                    If String.IsNullOrEmpty(curCSVFeature.I2) Then
                        curCSVFeature.I2 = curCSVFeature.I
                        curCSVFeature.J2 = curCSVFeature.J
                        curCSVFeature.K2 = curCSVFeature.K
                    End If

                    'rotate plane to feature
                    m_PlaneNormalVector = New Vektor3(
                        curCSVFeature.I2,
                        curCSVFeature.J2,
                        curCSVFeature.K2)

                    'Project normal vector on plane
                    m_PlaneNormalVector = Common.Math.WAI.Structures.Vektor3.GetOrthoganalProjectedVector(m_FeatureNormalVector, m_PlaneNormalVector)

                    ' norm
                    m_PlaneNormalVector = m_PlaneNormalVector.Normalize


                    ' Both orient vectors start as zero vectors and are replaced below.
                    m_PlaneOrientVector = New Vektor3()

                    m_FeatureOrientVector = New Vektor3()
                    ' The plane's dominant PCD axis picks the default orientation when I1 is
                    ' empty. Z± takes X (1,0,0), Y± takes Z (0,0,1), X± takes Y (0,1,0), each
                    ' perpendicular to the named axis. Any other axis value leaves the zero vector
                    ' from the line above.
                    m_PlanePCDLevelAxis = m_PlaneNormalVector.GetPCDLevelAxisForVW
                    If String.IsNullOrEmpty(curCSVFeature.I1) Then
                        Select Case m_PlanePCDLevelAxis
                            Case PCDLRN.ENUM_AXIS_TYPE.ZPLUS, PCDLRN.ENUM_AXIS_TYPE.ZMINUS
                                m_FeatureOrientVector = New Vektor3(1, 0, 0)
                            Case PCDLRN.ENUM_AXIS_TYPE.YPLUS, PCDLRN.ENUM_AXIS_TYPE.YMINUS
                                m_FeatureOrientVector = New Vektor3(0, 0, 1)
                            Case PCDLRN.ENUM_AXIS_TYPE.XPLUS, PCDLRN.ENUM_AXIS_TYPE.XMINUS
                                m_FeatureOrientVector = New Vektor3(0, 1, 0)
                        End Select
                    Else
                        m_FeatureOrientVector = New Vektor3(
                        curCSVFeature.I1,
                        curCSVFeature.J1,
                        curCSVFeature.K1)
                    End If

                    'calculate intersection of the normal line through the feature center and the reference plane
                    'the direction of the m_PlaneOrientVector results from the intersection point of both geometric objects
                    Dim ln As New Line(m_FeatureCenter + 10 * m_FeatureOrientVector,
                        m_FeatureNormalVector)

                    Dim pt As New Point()
                    Dim PlaneOrientVectorPoint As Point = Common.Math.WAI.Structures.Point3.IntersectLinePlane(ln, New Plane(m_FeatureCenter, m_PlaneNormalVector))
                    ' Direction from the feature center to the intersection point, scaled to unit
                    ' length, becomes the in-plane orientation.
                    m_PlaneOrientVector = (PlaneOrientVectorPoint - m_FeatureCenter).ToVector().Normalize()


                    m_PlaneVector = New Vektor3()
                    ' Cross products make a right-handed frame: plane vector = orient × normal.
                    ' With orient (1,0,0) and normal (0,0,1) that is (0,-1,0).
                    m_PlaneVector = Common.Math.WAI.Structures.Vektor3.Cross(m_PlaneOrientVector, m_PlaneNormalVector)
                    m_PlaneVector.Normalize()

                    ' Recomputing orient as normal × plane vector makes it exactly perpendicular
                    ' to the normal. The example above gives (0,0,1) × (0,-1,0) = (1,0,0).
                    m_PlaneOrientVector = Common.Math.WAI.Structures.Vektor3.Cross(m_PlaneNormalVector, m_PlaneVector)
                    m_PlaneOrientVector.Normalize()

                    ' The same two-step cross product makes the feature frame orthogonal, even
                    ' when the given orientation was not perpendicular to the feature normal.
                    m_FeatureVector = Common.Math.WAI.Structures.Vektor3.Cross(
                        m_FeatureOrientVector,
                        m_FeatureNormalVector)

                    m_FeatureVector.Normalize()
                    m_FeatureOrientVector = Common.Math.WAI.Structures.Vektor3.Cross(
                        m_FeatureNormalVector,
                        m_FeatureVector)

                    m_PlaneOrientVector.Normalize()
                    m_PlaneVector = m_PlaneVector.Normalize


                    m_FeatureVector = m_FeatureVector.Normalize


                    ' The PCD axis enums come from the final vectors. The rotate axis is derived
                    ' relative to the level axis, so the level axis must be found first.
                    m_FeaturePCDLevelAxis = m_FeatureNormalVector.GetPCDLevelAxisForVW
                    m_FeaturePCDRotateAxis = m_FeatureOrientVector.GetPCDRotateAxisForVW(m_FeaturePCDLevelAxis)
                    m_FeaturePCDOriginAxis = m_FeatureVector.GetPCDFeatureVectorAxisForVW

                    ' The CAD frame is the identity: origin (0,0,0), level Z+, rotate X+. It
                    ' serves as the reference for the other two.
                    m_CADKS = Create_InternalDMISMatrix(
                                                        New Vektor3(0, 0, 1),
                                                        New Point(0, 0, 0),
                                                        New Vektor3(1, 0, 0),
                                                        PCDLRN.ENUM_AXIS_TYPE.ZPLUS,
                                                        PCDLRN.ENUM_AXIS_TYPE.XPLUS)

                    ' The plane frame uses the plane normal and orientation, but the feature's
                    ' level and rotate axes, so both frames share the same axis labels.
                    m_PlaneKS = Create_InternalDMISMatrix(
                        m_PlaneNormalVector,
                        m_FeatureCenter,
                        m_PlaneOrientVector,
                        m_FeaturePCDLevelAxis,
                        m_FeaturePCDRotateAxis)

                    m_FeatureKS = Create_InternalDMISMatrix(
                        m_FeatureNormalVector,
                        m_FeatureCenter,
                        m_FeatureOrientVector,
                        m_FeaturePCDLevelAxis,
                        m_FeaturePCDRotateAxis)

                    ' Each matrix is wrapped together with its name and stored on the feature, so
                    ' later steps can read the frames from the feature.
                    Dim CADKSWrapper As ClsDmisMatrixWrapper = New ClsDmisMatrixWrapper(m_CADKS, "m_CADKS")
                    Dim PlaneKSWrapper As ClsDmisMatrixWrapper = New ClsDmisMatrixWrapper(m_PlaneKS, "m_PlaneKS")
                    Dim FeatureKSWrapper As ClsDmisMatrixWrapper = New ClsDmisMatrixWrapper(m_FeatureKS, "m_FeatureKS")
                    curCSVFeature.AlignmentMatrix = New clsAlignmentMatrix(CADKSWrapper, PlaneKSWrapper, FeatureKSWrapper)

                    ' A new dictionary replaces any measured elements a previous initialization
                    ' recorded for this feature.
                    curCSVFeature.GemesseneElementeDictionary = New Dictionary(Of String, ClsUID)
                    curCSVFeature.MathAttibutesMTA = New clsMathAttributes(curCSVFeature)
                    ' The CAD math attributes are built as new objects from the module fields
                    ' instead of pointing at them. The next feature's initialization reassigns
                    ' those fields.
                    With curCSVFeature.MathAttibutesMTA
                        .FeatureCenterCAD = New Point(m_FeatureCenter)
                        .FeatureVektorCAD = New Vektor3(m_FeatureNormalVector)
                        .FeatureOrientVektorCAD = New Vektor3(m_FeatureOrientVector)
                        .PlaneVektorCAD = New Vektor3(m_PlaneNormalVector)
                        .PlaneOrientVektorCAD = New Vektor3(m_PlaneOrientVector)
                    End With
            End Select
            Return cmd
        Catch ex As Exception
            MessageBox.Show(ex.Message,
                            ConstErrMsgBoxTitle,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Warning)
        Finally
            ' Runs on every exit, including the non-matching company case and after an error. The
            ' two alignment IDs always start empty for the next feature.
            m_RefAlignmentID_SL1 = String.Empty
            m_AlignmentID_SL1_1 = String.Empty
        End Try
    End Function
#End Region

#Region "Write TELRILIN_ZZ"
    ''' <summary>
    ''' Writes a TELRILIN_ZZ feature as a constructed offset point plus its quality criterion. The
    ''' point depends on a reference feature whose name comes from the TELRILIN_MEASURE_REF
    ''' parameter. If that reference is missing, nothing is written and the routine returns after a
    ''' message.
    ''' </summary>
    Public Sub Schreibe_TELRILIN_ZZ_DMISLike(ByRef cmd As PCDLRN.Command, curCSVFeature As ClsCSVFeature)

        Try
            ' When m_IsXMLFileAskedFor is False, the insertion point of cmd's command list moves
            ' to just after cmd.
            If m_IsXMLFileAskedFor = False Then
                Dim cmds = cmd.Parent
                cmds.InsertionPointAfter(cmd)
                Dim myPP = cmds.Parent.Parent.Parent
            End If

            'search for ID to trace on
            Dim MyRefCADID As String = String.Empty
            ' Every parameter pair is scanned, so if TELRILIN_MEASURE_REF appears more than once,
            ' the last value wins. If it is absent, the lookup runs with an empty name.
            For Each Param As oParamPair In curCSVFeature.MST.ParamPairs

                Select Case Param.ParamName
                    'get the Reference Feature for modulation
                    Case "TELRILIN_MEASURE_REF" ' The element to find
                        MyRefCADID = Param.ParamValue
                End Select

            Next

            i_IDToFind = MyRefCADID
            ' The lookup searches all loaded CSV features by the name taken from the parameter.
            Dim RefCSVFeature As ClsCSVFeature = m_AllCSVFeatures.Find(MyRefCADID)
            If RefCSVFeature Is Nothing Then
                MessageBox.Show("Can't find reference feature for TELRILIN_ZZ - " & curCSVFeature.CSVFeatureName,
                                "TELRILIN_ZZ - Missing Reference",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            ' The constructed point is written before the quality criterion, so the criterion
            ' follows it in the program.
            Schreibe_ConstructedPoint_Offset_TELRILIN_ZZ(cmd, curCSVFeature, RefCSVFeature)


            ' The enum value is passed with a unary plus, and the two Nothing arguments leave the
            ' optional inputs unset.
            Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, curCSVFeature, Nothing, (+enum_DIM_OUTPUTTYPE.OUTPUTENABLE), Nothing)

        Catch ex As Exception
            ' Any error in lookup or writing is shown in one message box titled SchreibeZZ and
            ' then swallowed.
            MessageBox.Show(ex.Message, "SchreibeZZ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Sub
    ''' <summary>
    ''' This is a predicate for list searches. It only gives meaningful results after
    ''' Schreibe_TELRILIN_ZZ_DMISLike has set i_IDToFind.
    ''' </summary>
    Private Function FindID(ByVal locCSV As ClsCSVFeature) As Boolean

        ' Exact equality on the feature name, matched against the value stored in i_IDToFind.
        If locCSV.CSVFeatureName = i_IDToFind Then

            Return True

        Else
            Return False
        End If

    End Function

#End Region

#Region "Schreibe VW_Punkte"
    ''' <summary>
    ''' Writes every point of the feature's hole measurement as an auto vector point. Points are
    ''' labelled with their list name and a 1-based position. The lists go in a fixed order:
    ''' FeatHits, FeatureHitsAtMeasureDepth, IstEbene1HitsFlipped, SurfHits, the LagebestHits
    ''' center, LagebestHits, VapHits, VapHitsFlipped, AlignHits. An exception stops the remaining
    ''' lists, but points already written stay in the program.
    ''' </summary>
    Public Sub Schreibe_Alle_VW_PointsForLochGruen_ToPPAsAutoVectorPoints(ByVal cmd As PCDLRN.Command, curCSVFeature As ClsCSVFeature)
        Try
            Dim myClsVWLochmessung As Common.ProcessINSFile.VWLochmessung.ClsVWLochMessung = curCSVFeature.Hitpattern.VWLochMessung

            'FeatHits
            For Each VWHit In myClsVWLochmessung.FeatHits
                ' & binds looser than +, so the index is incremented before joining. The first hit
                ' (IndexOf 0) gets "FeatHits_1". IndexOf returns the first match, so two equal
                ' hits in one list would get the same label.
                Dim sLabel As String = "FeatHits_" & myClsVWLochmessung.FeatHits.IndexOf(VWHit) + 1

                ' Each point draws a new point ID from GetNextID, so IDs follow the writing order
                ' across all lists.
                Schreibe_AutoVectorFeature_2(curCSVFeature,
                                             cmd,
                                             VWHit.VP.Point.X,
                                             VWHit.VP.Point.Y,
                                             VWHit.VP.Point.Z,
                                             VWHit.VP.Vector.I,
                                             VWHit.VP.Vector.J,
                                             VWHit.VP.Vector.K,
                                             GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT),
                                             sLabel)
            Next

            'FeatureHitsAtMeasureDepth()
            For Each VWHit In curCSVFeature.Hitpattern.VWLochMessung.FeatureHitsAtMeasureDepth
                ' This reads the same VWLochMessung object held in myClsVWLochmessung, only
                ' through the full path.
                Dim sLabel As String = "FeatureHitsAtMeasureDepth_" & myClsVWLochmessung.FeatureHitsAtMeasureDepth.IndexOf(VWHit) + 1

                Schreibe_AutoVectorFeature_2(curCSVFeature,
                                             cmd,
                                             VWHit.VP.Point.X,
                                             VWHit.VP.Point.Y,
                                             VWHit.VP.Point.Z,
                                             VWHit.VP.Vector.I,
                                             VWHit.VP.Vector.J,
                                             VWHit.VP.Vector.K,
                                             GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT),
                                             sLabel)
            Next

            'IstEbene1HitsFlipped()
            For Each VWHit In curCSVFeature.Hitpattern.VWLochMessung.IstEbene1HitsFlipped
                Dim sLabel As String = "IstEbene1HitsFlipped_" & myClsVWLochmessung.IstEbene1HitsFlipped.IndexOf(VWHit) + 1

                Schreibe_AutoVectorFeature_2(curCSVFeature,
                                             cmd,
                                             VWHit.VP.Point.X,
                                             VWHit.VP.Point.Y,
                                             VWHit.VP.Point.Z,
                                             VWHit.VP.Vector.I,
                                             VWHit.VP.Vector.J,
                                             VWHit.VP.Vector.K,
                                             GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT),
                                             sLabel)
            Next

            'SurfHits()
            For Each VWHit In myClsVWLochmessung.SurfHits
                Dim sLabel As String = "SurfHits_" & myClsVWLochmessung.SurfHits.IndexOf(VWHit) + 1

                Schreibe_AutoVectorFeature_2(curCSVFeature,
                                             cmd,
                                             VWHit.VP.Point.X,
                                             VWHit.VP.Point.Y,
                                             VWHit.VP.Point.Z,
                                             VWHit.VP.Vector.I,
                                             VWHit.VP.Vector.J,
                                             VWHit.VP.Vector.K,
                                             GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT),
                                             sLabel)
            Next

            'LagebestHits.center()
            If Not myClsVWLochmessung.LagebestHits.Center Is Nothing Then
                ' The center is a bare point with no direction, so it is written with the
                ' feature's own vector. It is skipped entirely when the center is Nothing.
                Dim sLabel As String = "LagebestHits_Center"
                Dim center As Point = myClsVWLochmessung.LagebestHits.Center

                Schreibe_AutoVectorFeature_2(curCSVFeature,
                                             cmd,
                                             center.X,
                                             center.Y,
                                             center.Z,
                                             curCSVFeature.Vector.I,
                                             curCSVFeature.Vector.J,
                                             curCSVFeature.Vector.K,
                                             GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT),
                                             sLabel)
            End If

            'LagebestHits()
            For Each VWHit In myClsVWLochmessung.LagebestHits
                ' The positional hits of LagebestHits are written after its center, so the center
                ' gets the lower point ID.
                Dim sLabel As String = "LagebestHits_" & myClsVWLochmessung.LagebestHits.IndexOf(VWHit) + 1

                Schreibe_AutoVectorFeature_2(curCSVFeature,
                                             cmd,
                                             VWHit.VP.Point.X,
                                             VWHit.VP.Point.Y,
                                             VWHit.VP.Point.Z,
                                             VWHit.VP.Vector.I,
                                             VWHit.VP.Vector.J,
                                             VWHit.VP.Vector.K,
                                             GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT),
                                             sLabel)
            Next

            'VapHits()
            For Each VWHit In myClsVWLochmessung.VapHits
                Dim sLabel As String = "VapHits_" & myClsVWLochmessung.VapHits.IndexOf(VWHit) + 1

                Schreibe_AutoVectorFeature_2(curCSVFeature,
                                             cmd,
                                             VWHit.VP.Point.X,
                                             VWHit.VP.Point.Y,
                                             VWHit.VP.Point.Z,
                                             VWHit.VP.Vector.I,
                                             VWHit.VP.Vector.J,
                                             VWHit.VP.Vector.K,
                                             GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT),
                                             sLabel)
            Next

            'VapHitsFlipped()
            For Each VWHit In myClsVWLochmessung.VapHitsFlipped
                Dim sLabel As String = "VapHitsFlipped_" & myClsVWLochmessung.VapHitsFlipped.IndexOf(VWHit) + 1

                Schreibe_AutoVectorFeature_2(curCSVFeature,
                                             cmd,
                                             VWHit.VP.Point.X,
                                             VWHit.VP.Point.Y,
                                             VWHit.VP.Point.Z,
                                             VWHit.VP.Vector.I,
                                             VWHit.VP.Vector.J,
                                             VWHit.VP.Vector.K,
                                             GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT),
                                             sLabel)
            Next
            'AlignHits()
            For Each VWHit In myClsVWLochmessung.AlignHits
                Dim sLabel As String = "AlignHits_" & myClsVWLochmessung.AlignHits.IndexOf(VWHit) + 1

                Schreibe_AutoVectorFeature_2(curCSVFeature,
                                             cmd,
                                             VWHit.VP.Point.X,
                                             VWHit.VP.Point.Y,
                                             VWHit.VP.Point.Z,
                                             VWHit.VP.Vector.I,
                                             VWHit.VP.Vector.J,
                                             VWHit.VP.Vector.K,
                                             GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT),
                                             sLabel)
            Next

        Catch ex As Exception
            GenericExeptionMessage(ex, NameOf(Schreibe_Alle_VW_PointsForLochGruen_ToPPAsAutoVectorPoints))
        End Try

    End Sub

    ''' <summary>
    ''' Writes two auto vector points for each entry of the module-wide
    ''' m_VW_PointsForFeatureMeasurement list, without labels. The surface hit comes first, then the
    ''' feature hit. This list is not part of the feature's hit pattern, so it must already be
    ''' filled for this feature before the call.
    ''' </summary>
    Public Sub Schreibe_Alle_VW_PointsForLochBlau_ToPPAsAutoVectorPoints(ByVal cmd As PCDLRN.Command, curCSVFeature As ClsCSVFeature)

        Try

            For Each VWPoint In m_VW_PointsForFeatureMeasurement
                Dim VWEdgePt As WAI.Point = New Point
                Dim VWEdgeVec As WAI.Vektor3 = New Vektor3

                ' The point and vector are taken from the entry, so the new objects from the
                ' declarations above are not what gets written.
                VWEdgePt = VWPoint.HitOnSurface.Point
                VWEdgeVec = VWPoint.HitOnSurface.Vector
                Schreibe_AutoVectorFeature(curCSVFeature, cmd, VWEdgePt.X, VWEdgePt.Y, VWEdgePt.Z, VWEdgeVec.I, VWEdgeVec.J, VWEdgeVec.K, GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT), Nothing)

                VWEdgePt = VWPoint.HitOnFeature.Point
                VWEdgeVec = VWPoint.HitOnFeature.Vector
                Schreibe_AutoVectorFeature(curCSVFeature, cmd, VWEdgePt.X, VWEdgePt.Y, VWEdgePt.Z, VWEdgeVec.I, VWEdgeVec.J, VWEdgeVec.K, GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT), Nothing)
            Next

        Catch ex As Exception
            ' A failure ends the loop, so earlier point pairs remain written and later ones are
            ' not.
            GenericExeptionMessage(ex, NameOf(Schreibe_Alle_VW_PointsForLochBlau_ToPPAsAutoVectorPoints))
        End Try

    End Sub
#End Region
#Region "Nebenfunktionen VW Lochmessung"
    ''' <summary>
    ''' Schreibe die Sprungmarke
    ''' </summary>
    ''' <param name="cmd"></param>
    ''' <remarks></remarks>
    Public Sub Schreibe_Sprungmarke(ByRef cmd As PCDLRN.Command, ByVal sLabelID As String, ArmAssignment As ENUM_ARMASSIGNMENT)
        ' Adds a flow-control command carrying the label. Because cmd is ByRef, the caller's
        ' variable then points at the new label command, and later writes follow it.
        Try
            Dim cmds As PCDLRN.Commands = cmd.Parent

            cmd = cmds.Add(PCDLRN.OBTYPE.cmdFlowControl, True)
            'Zuweisung des entsprechenden Armes
            Sub_AssignArm(cmd, ArmAssignment, False)
            cmd.FlowControlCommand.Label = sLabelID

            cmd.ReDraw()
            ' Moving the insertion point after the label makes the next added command land behind
            ' it.
            cmds.InsertionPointAfter(cmd)

        Catch ex As Exception
            GenericExeptionMessage(ex, NameOf(Schreibe_Sprungmarke))
        End Try
    End Sub

#End Region

End Module
End Namespace
