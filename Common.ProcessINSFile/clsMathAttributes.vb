' Derives the CAD coordinate frames of one ClsCSVFeature from its point, feature vector, plane
' vector and optional orientation vector. The constructor fills missing IJK2 values, chooses or
' takes an orientation direction, then projects it into the surface plane and perpendicular to the
' feature vector. From these vectors it derives the PCDLRN level and rotate axis types and builds
' three DmisMatrix frames through Create_InternalDMISMatrix, stored on the feature as a
' clsAlignmentMatrix. The resulting vectors are kept in public fields that the Line and Plane
' properties read, and a constructor error is shown in a message box, leaving the object partly
' filled.
Option Strict On
Option Explicit On
Option Infer On

Imports System.Globalization.CultureInfo
Imports Common.Math.WAI
Imports Common.Math.WAI.Structures
Imports Common.PCDWrapper
Imports Common.ProcessINSFile.ProcessINSFile
Imports PCDLRN.ENUM_AXIS_TYPE

<Serializable()>
Public Class clsMathAttributes

#Region "Properties"

    Private _CSVFeature As ClsCSVFeature

    ''' <summary>
    ''' These vector fields are assigned only at the end of the parameterised constructor, after
    ''' orthogonalisation; with the parameterless constructor they keep their defaults.
    ''' </summary>
    Public FeatureCenterCAD As Point
    Public FeatureVektorCAD As Vektor3
    Public FeatureOrientVektorCAD As Vektor3
    Public PlaneVektorCAD As Vektor3
    Public PlaneOrientVektorCAD As Vektor3
    ''' <summary>
    ''' Set True by the constructor when MeasureDepth is negative; the constructor never sets it
    ''' back to False.
    ''' </summary>
    Private _IsDefinedGegenläufig As Boolean = False

    Public Property CSVFeature As ClsCSVFeature
        Get
            Return _CSVFeature
        End Get
        Set(value As ClsCSVFeature)
            _CSVFeature = value
        End Set
    End Property

    Public Property IsDefinedGegenläufig As Boolean
        Get
            Return _IsDefinedGegenläufig
        End Get
        Set(value As Boolean)
            _IsDefinedGegenläufig = value
        End Set
    End Property


    ''' <summary>
    ''' Built anew on each read from the public fields, so later changes to FeatureCenterCAD or
    ''' FeatureVektorCAD show up here.
    ''' </summary>
    Public ReadOnly Property LineInSolllochRichtungCAD As Line
        Get
            Return New Line(FeatureCenterCAD, FeatureVektorCAD)
        End Get
    End Property

    ''' <summary>
    ''' Uses the feature center as plane origin and PlaneVektorCAD as normal, rebuilt on each read.
    ''' </summary>
    Public ReadOnly Property SurfacePlaneCAD As Plane
        Get
            Return New Plane(FeatureCenterCAD, PlaneVektorCAD)
        End Get
    End Property

    ''' <summary>
    ''' Axis type of the normalized feature vector; it is also the level axis type for the plane
    ''' frame.
    ''' </summary>
    Private _PCDLevelAxis As PCDLRN.ENUM_AXIS_TYPE
    Public ReadOnly Property PCDLevelAxis As PCDLRN.ENUM_AXIS_TYPE
        Get
            Return _PCDLevelAxis
        End Get
    End Property

    ''' <summary>
    ''' Axis type of the orthogonalised orientation vector, derived relative to PCDLevelAxis.
    ''' </summary>
    Private _PCDRotateAxis As PCDLRN.ENUM_AXIS_TYPE
    Public ReadOnly Property PCDRotateAxis As PCDLRN.ENUM_AXIS_TYPE
        Get
            Return _PCDRotateAxis
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Attaches no feature and leaves all vectors and axis types at their defaults.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(_CSVFeature As ClsCSVFeature)

        Dim MsgboxTitle As String = String.Format(CurrentCulture, "{0} - {1}", "clsMathAttributes", "Sub New()")

        Try
            Me.CSVFeature = _CSVFeature


            'Ausgangspunkt für alle Punkte im IXVIVAN IFR sind die IJK-Felder in der CSV Datei.
            'Soll die nicht befüllt sein, wird IJK2 wie der IJK Vektor erzeugt.

            If String.IsNullOrEmpty(CSVFeature.I2) Then
                ' Only I2 is tested; when it is empty all three second components are copied, e.g.
                ' I,J,K = 0,0,1 gives I2,J2,K2 = 0,0,1.
                CSVFeature.I2 = CSVFeature.I
                CSVFeature.J2 = CSVFeature.J
                CSVFeature.K2 = CSVFeature.K
            End If

            Dim _Pkt As Point = CSVFeature.Point
            Dim _FeatureVektor As Vektor3 = CSVFeature.Vector.Normalize
            Dim _FeatureOrientVektorCAD As New Vektor3
            Dim _PlaneVetor As Vektor3 = CSVFeature.PlaneVector.Normalize
            Dim _PlaneOrientVektor As New Vektor3

            ' Axis type of the plane normal; below it only selects the default orientation when I1
            ' is empty.
            Dim PCDLevelAxisFromCMMPlaneVektor As PCDLRN.ENUM_AXIS_TYPE = CType(Vektor3.GetPCDLevelAxisForVW(_PlaneVetor, False), PCDLRN.ENUM_AXIS_TYPE)

            ' Feature Orientation - für aktive Achsen - Rotation

            If String.IsNullOrEmpty(CSVFeature.I1) Then

                ' Default orientation is the X direction for a normal along K or J and the Y
                ' direction for a normal along I, so it never lies along the normal's own axis.
                Select Case PCDLevelAxisFromCMMPlaneVektor
                    Case PCDLRN.ENUM_AXIS_TYPE.AXIS_NEGATIVE_K, PCDLRN.ENUM_AXIS_TYPE.AXIS_POSITIVE_K
                        _FeatureOrientVektorCAD = New Vektor3(1.0, 0.0, 0.0)        'auf der Platte liegt der X Vektor in X-Richtung
                    Case PCDLRN.ENUM_AXIS_TYPE.AXIS_NEGATIVE_J, PCDLRN.ENUM_AXIS_TYPE.AXIS_POSITIVE_J
                        _FeatureOrientVektorCAD = New Vektor3(1.0, 0.0, 0.0)        'auf der Platte liegt der X Vektor in X-Richtung
                    Case PCDLRN.ENUM_AXIS_TYPE.AXIS_NEGATIVE_I, PCDLRN.ENUM_AXIS_TYPE.AXIS_POSITIVE_I
                        _FeatureOrientVektorCAD = New Vektor3(0.0, 1.0, 0.0)

                End Select

            Else
                'Wenn I1 definiert, bereitet der CSVCADImport die Kopfpunktberechnung vor
                _FeatureOrientVektorCAD = CSVFeature.OrientVector
            End If

            ' Plane Orientation - außer Pin z.B. und Space Point

            Dim _LineInSollLoch As New Line(_Pkt + (10.0 * _FeatureOrientVektorCAD), _FeatureVektor)
            Dim PtInPlane As New Point
            ' Projects the orientation into the surface plane: a line starting 10 units from the
            ' point along the orientation and running along the feature vector is intersected with
            ' the plane through the point. Example: point (0,0,0), orientation (1,0,0), feature
            ' and plane vectors (0,0,1) give intersection (10,0,0), hence (1,0,0).
            _PlaneOrientVektor = (Point3.IntersectLinePlane(_LineInSollLoch, New Plane(_Pkt, _PlaneVetor)) - _Pkt).ToVector.Normalize

            Dim FeatureCrossPlane As New Vektor3
            ' The two cross products remove any remaining component along the normal:
            ' (1,0,0)×(0,0,1) = (0,-1,0), then (0,0,1)×(0,-1,0) = (1,0,0), a unit vector lying in
            ' the plane.
            FeatureCrossPlane = (Vektor3.Cross(_PlaneOrientVektor, _PlaneVetor)).Normalize

            _PlaneOrientVektor = (Vektor3.Cross(_PlaneVetor, FeatureCrossPlane)).Normalize

            'überprüfen, ob der _FeatureOrientVektorCAD senkrecht zu _FeatureVektor steht
            Dim _CP As Vektor3 = (Vektor3.Cross(_FeatureOrientVektorCAD, _FeatureVektor)).Normalize
            ' Same double cross for the feature: the orientation becomes the unit vector
            ' perpendicular to the feature vector on the same side as before, and _CP is the third
            ' direction of that frame.
            _FeatureOrientVektorCAD = (Vektor3.Cross(_FeatureVektor, _CP)).Normalize

            ' Order matters: the rotate axis is derived against PCDLevelAxis, so _PCDLevelAxis has
            ' to be set first.
            _PCDLevelAxis = Vektor3.GetPCDLevelAxis(_FeatureVektor)
            _PCDRotateAxis = CType(Vektor3.GetPCDRotateAxisForVW(_FeatureOrientVektorCAD, Me.PCDLevelAxis), PCDLRN.ENUM_AXIS_TYPE)
            Vektor3.GetPCDFeatureVectorAxisForVW(_CP) 'CP = Sonderachse ----> unbedingt bei Darstellung beachten

            Dim WertWScheibeAufWS As PCDLRN.DmisMatrix
            Dim WertWPlaneInX As PCDLRN.DmisMatrix
            Dim WertWSollAchse As PCDLRN.DmisMatrix

            WertWScheibeAufWS = Create_InternalDMISMatrix(New Vektor3(0, 0, 1), New Point(0, 0, 0), New Vektor3(1, 0, 0), PCDLRN.ENUM_AXIS_TYPE.AXIS_POSITIVE_K, PCDLRN.ENUM_AXIS_TYPE.AXIS_POSITIVE_I)
            ' The plane frame takes the plane vectors but the axis types found from the feature
            ' vectors.
            WertWPlaneInX = Create_InternalDMISMatrix(_PlaneVetor, _Pkt, _PlaneOrientVektor, Me.PCDLevelAxis, Me.PCDRotateAxis)
            WertWSollAchse = Create_InternalDMISMatrix(_FeatureVektor, _Pkt, _FeatureOrientVektorCAD, Me.PCDLevelAxis, Me.PCDRotateAxis)

            Dim wws As New ClsDmisMatrixWrapper(WertWScheibeAufWS, "CADKS")
            Dim wwp As New ClsDmisMatrixWrapper(WertWPlaneInX, "PlaneKS")
            Dim wwsa As New ClsDmisMatrixWrapper(WertWSollAchse, "FeatureKS")

            ' The wrappers are passed in the order CAD, feature, plane frame; the
            ' measured-elements dictionary is replaced with an empty one on every construction.
            CSVFeature.AlignmentMatrix = New clsAlignmentMatrix(wws, wwsa, wwp)
            CSVFeature.GemesseneElementeDictionary = New Dictionary(Of String, ClsUID)

            ' Assigned only after every computation succeeded; an earlier exception leaves these
            ' fields at their defaults, while IJK2 may already have been changed.
            FeatureCenterCAD = _Pkt
            FeatureVektorCAD = _FeatureVektor
            FeatureOrientVektorCAD = _FeatureOrientVektorCAD
            PlaneVektorCAD = _PlaneVetor
            PlaneOrientVektorCAD = _PlaneOrientVektor


            If CSVFeature.MeasureDepth < 0 Then
                IsDefinedGegenläufig = True
            End If


        Catch ex As Exception

            System.Windows.MessageBox.Show(ex.Message, MsgboxTitle, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Same frame as Create_InternalDMISMatrix, wrapped under the name InternalDmisMatrix; returns
    ''' Nothing when building or wrapping throws.
    ''' </summary>
    Private Function Create_InternalDMISMatrixWrapper(ByVal LevelVector As Vektor3, ByVal Center As Point, ByVal RotateVector As Vektor3, ByVal LevelAxis As PCDLRN.ENUM_AXIS_TYPE,
                                       ByVal RotateAxis As PCDLRN.ENUM_AXIS_TYPE) As ClsDmisMatrixWrapper

        Dim erg As ClsDmisMatrixWrapper = Nothing
        Dim MsgboxTitle As String = String.Format(CurrentCulture, "{0} - {1}", "clsMathAttributes", "Create_InternalDMISMatrixWrapper")
        Try
            Dim dmx As PCDLRN.DmisMatrix = Create_InternalDMISMatrix(LevelVector, Center, RotateVector, LevelAxis, RotateAxis)
            erg = New ClsDmisMatrixWrapper(dmx, "InternalDmisMatrix")


        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, MsgboxTitle, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
        End Try

        Return erg

    End Function

    ''' <summary>
    ''' Builds a DmisMatrix with Center as offset and unit vectors as rows I, J, K: the level vector
    ''' goes to the row of its axis type, the rotate vector to its own row, and the third row is
    ''' their cross product in the order that gives I×J = K.
    ''' </summary>
    Private Function Create_InternalDMISMatrix(ByVal LevelVector As Vektor3, ByVal Center As Point, ByVal RotateVector As Vektor3, ByVal LevelAxis As PCDLRN.ENUM_AXIS_TYPE,
                                      ByVal RotateAxis As PCDLRN.ENUM_AXIS_TYPE) As PCDLRN.DmisMatrix

        ' Created before the Try, so a failure to create the COM object reaches the caller; an
        ' error later in the method returns this object partly filled.
        Dim erg As PCDLRN.DmisMatrix = CType(CreateObject("PCDLRN.DmisMatrix"), PCDLRN.DmisMatrix)
        Dim MsgboxTitle As String = String.Format(CurrentCulture, "{0} - {1}", "clsMathAttributes", "Create_InternalDMISMatrix")

        Try
            Dim pPointI As PCDLRN.PointData = CType(CreateObject("PCDLRN.POINTDATA"), PCDLRN.PointData)
            Dim pPointJ As PCDLRN.PointData = CType(CreateObject("PCDLRN.POINTDATA"), PCDLRN.PointData)
            Dim pPointK As PCDLRN.PointData = CType(CreateObject("PCDLRN.POINTDATA"), PCDLRN.PointData)
            Dim pPointXYZ As PCDLRN.PointData = CType(CreateObject("PCDLRN.POINTDATA"), PCDLRN.PointData)

            pPointXYZ.XYZ(Center.X, Center.Y, Center.Z)
            LevelVector = LevelVector.Normalize
            RotateVector = RotateVector.Normalize
            Dim CrossVector As New Vektor3

            ' A negative axis type reverses its vector before storing, e.g. AXIS_NEGATIVE_K with
            ' level vector (0,0,-1) puts (0,0,1) into row K.
            Select Case LevelAxis   'Zuerst muss festgestellt werden welcher der Kippvektoren LevelVector ist und welcher RotateVector.
                Case PCDLRN.ENUM_AXIS_TYPE.AXIS_NEGATIVE_I, PCDLRN.ENUM_AXIS_TYPE.AXIS_NEGATIVE_J, PCDLRN.ENUM_AXIS_TYPE.AXIS_NEGATIVE_K
                    LevelVector = LevelVector.Reverse
            End Select

            Select Case RotateAxis
                Case PCDLRN.ENUM_AXIS_TYPE.AXIS_NEGATIVE_I, PCDLRN.ENUM_AXIS_TYPE.AXIS_NEGATIVE_J, PCDLRN.ENUM_AXIS_TYPE.AXIS_NEGATIVE_K
                    RotateVector = RotateVector.Reverse
            End Select

            Select Case LevelAxis
                Case PCDLRN.ENUM_AXIS_TYPE.AXIS_POSITIVE_I, PCDLRN.ENUM_AXIS_TYPE.AXIS_NEGATIVE_I
                    pPointI.IJK(LevelVector.I, LevelVector.J, LevelVector.K)

                    Select Case (RotateAxis)
                        Case PCDLRN.ENUM_AXIS_TYPE.AXIS_POSITIVE_J, PCDLRN.ENUM_AXIS_TYPE.AXIS_NEGATIVE_J
                            pPointJ.IJK(RotateVector.I, RotateVector.J, RotateVector.K)
                            ' Level on I, rotate on J: row K = I × J.
                            CrossVector = Cross(LevelVector, RotateVector)
                            pPointK.IJK(CrossVector.I, CrossVector.J, CrossVector.K)
                        Case PCDLRN.ENUM_AXIS_TYPE.AXIS_POSITIVE_K, PCDLRN.ENUM_AXIS_TYPE.AXIS_NEGATIVE_K
                            pPointK.IJK(RotateVector.I, RotateVector.J, RotateVector.K)
                            ' Level on I, rotate on K: row J = K × I; the swapped operand order
                            ' keeps the frame right-handed.
                            CrossVector = Cross(RotateVector, LevelVector)
                            pPointJ.IJK(CrossVector.I, CrossVector.J, CrossVector.K)
                    End Select

                Case PCDLRN.ENUM_AXIS_TYPE.AXIS_POSITIVE_J, PCDLRN.ENUM_AXIS_TYPE.AXIS_NEGATIVE_J
                    pPointJ.IJK(LevelVector.I, LevelVector.J, LevelVector.K)

                    Select Case (RotateAxis)
                        Case PCDLRN.ENUM_AXIS_TYPE.AXIS_POSITIVE_K, PCDLRN.ENUM_AXIS_TYPE.AXIS_NEGATIVE_K
                            pPointK.IJK(RotateVector.I, RotateVector.J, RotateVector.K)
                            ' Level on J, rotate on K: row I = J × K.
                            CrossVector = Cross(LevelVector, RotateVector)
                            pPointI.IJK(CrossVector.I, CrossVector.J, CrossVector.K)
                        Case PCDLRN.ENUM_AXIS_TYPE.AXIS_POSITIVE_I, PCDLRN.ENUM_AXIS_TYPE.AXIS_NEGATIVE_I
                            pPointI.IJK(RotateVector.I, RotateVector.J, RotateVector.K)
                            ' Level on J, rotate on I: row K = I × J.
                            CrossVector = Cross(RotateVector, LevelVector)
                            pPointK.IJK(CrossVector.I, CrossVector.J, CrossVector.K)
                    End Select

                Case PCDLRN.ENUM_AXIS_TYPE.AXIS_POSITIVE_K, PCDLRN.ENUM_AXIS_TYPE.AXIS_NEGATIVE_K
                    pPointK.IJK(LevelVector.I, LevelVector.J, LevelVector.K)

                    Select Case (RotateAxis)
                        Case PCDLRN.ENUM_AXIS_TYPE.AXIS_POSITIVE_I, PCDLRN.ENUM_AXIS_TYPE.AXIS_NEGATIVE_I
                            pPointI.IJK(RotateVector.I, RotateVector.J, RotateVector.K)
                            ' Level on K, rotate on I: row J = K × I.
                            CrossVector = Cross(LevelVector, RotateVector)
                            pPointJ.IJK(CrossVector.I, CrossVector.J, CrossVector.K)

                        Case PCDLRN.ENUM_AXIS_TYPE.AXIS_POSITIVE_J, PCDLRN.ENUM_AXIS_TYPE.AXIS_NEGATIVE_J
                            pPointJ.IJK(RotateVector.I, RotateVector.J, RotateVector.K)
                            ' Level on K, rotate on J: row I = J × K.
                            CrossVector = Cross(RotateVector, LevelVector)
                            pPointI.IJK(CrossVector.I, CrossVector.J, CrossVector.K)
                    End Select
            End Select

            ' Rows map fixed to Primary = I, Secondary = J, Tertiary = K, whichever of them holds
            ' the level vector.
            erg.PrimaryAxis = pPointI
            erg.SecondaryAxis = pPointJ
            erg.TertiaryAxis = pPointK
            erg.Offset = pPointXYZ


        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, MsgboxTitle, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
        End Try

        Return erg

    End Function

End Class
