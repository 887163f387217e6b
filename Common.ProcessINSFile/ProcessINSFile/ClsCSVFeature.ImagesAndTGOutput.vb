' Turns a feature read from CSV input into a display image and into lines of export text. The
' shared GetImageFromName maps a CSV feature type name to an image URI. When a feature is passed,
' it also stamps that feature with the name, a PCDLRN OBTYPE and the URI. The write methods later
' read PCDFeatureFeatureType to choose between diameter and width style tolerances, so the type
' given here shapes their output. Each write method appends the feature's tolerance (TG) or text
' (TXT) records to a caller-owned StreamWriter and flushes after each record. Every method shows
' exceptions in a message box and signals failure through its return value instead of rethrowing.
Imports System.IO
Imports System.Windows
Imports System.Windows.Media.Imaging
Imports Common.CommonEnumerations
Imports Common.ProcessIPDFile
Imports Common.Resources.GlobalImageSourceUriClass

Namespace ProcessINSFile
Partial Public Class ClsCSVFeature


#Region "Methods"
    ''' <summary>
    ''' Shared lookup from a CSV feature type name to its image. The optional _csvfeature is changed
    ''' in place: CSVFeatureType, PCDFeatureFeatureType and PCDFeatureBitmapSourceUri are set
    ''' together, so the stored URI and the returned image come from the same case.
    ''' </summary>
    Public Shared Function GetImageFromName(ByVal _name As String, Optional ByVal _csvfeature As ClsCSVFeature = Nothing) As BitmapSource
        Dim RetVal As BitmapSource = Nothing

        Try
            ' Matching is by exact string. Some names share an image with a different OBTYPE:
            ' IPE_Group/IPEGroup and IPE_Generic both use const_set, and IPE_CutPoint and
            ' IPE_EdgePoint both use auto_edge_feature.
            Select Case _name
                Case "IPE_Group", "IPEGroup"
                    If _csvfeature IsNot Nothing Then
                        _csvfeature.CSVFeatureType = _name
                        _csvfeature.PCDFeatureFeatureType = CType(596, PCDLRN.OBTYPE)
                        _csvfeature.PCDFeatureBitmapSourceUri = const_set
                    End If
                    RetVal = New BitmapImage(const_set)

                Case "IPE_SurfacePoint", "IPE_HighestPoint"
                    If _csvfeature IsNot Nothing Then
                        _csvfeature.CSVFeatureType = _name
                        _csvfeature.PCDFeatureFeatureType = CType(602, PCDLRN.OBTYPE)
                        _csvfeature.PCDFeatureBitmapSourceUri = auto_vector_feature
                    End If
                    RetVal = New BitmapImage(auto_vector_feature)

                Case "IPE_RoundHole"
                    If _csvfeature IsNot Nothing Then
                        _csvfeature.CSVFeatureType = _name
                        _csvfeature.PCDFeatureFeatureType = CType(612, PCDLRN.OBTYPE)
                        _csvfeature.PCDFeatureBitmapSourceUri = auto_circle_feature
                    End If
                    RetVal = New BitmapImage(auto_circle_feature)

                Case "IPE_SymmetricPoint"
                    If _csvfeature IsNot Nothing Then
                        _csvfeature.CSVFeatureType = _name
                        _csvfeature.PCDFeatureFeatureType = CType(513, PCDLRN.OBTYPE)
                        _csvfeature.PCDFeatureBitmapSourceUri = dimension_symmetry
                    End If
                    RetVal = New BitmapImage(dimension_symmetry)

                Case "IPE_Distance"
                    If _csvfeature IsNot Nothing Then
                        _csvfeature.CSVFeatureType = _name
                        _csvfeature.PCDFeatureFeatureType = CType(1106, PCDLRN.OBTYPE)
                        _csvfeature.PCDFeatureBitmapSourceUri = dimension_distance
                    End If
                    RetVal = New BitmapImage(dimension_distance)

                Case "IPE_RectangularHole"
                    If _csvfeature IsNot Nothing Then
                        _csvfeature.CSVFeatureType = _name
                        _csvfeature.PCDFeatureFeatureType = CType(619, PCDLRN.OBTYPE)
                        _csvfeature.PCDFeatureBitmapSourceUri = auto_squareslot_feature
                    End If
                    RetVal = New BitmapImage(auto_squareslot_feature)

                Case "IPE_OblongHole"
                    If _csvfeature IsNot Nothing Then
                        _csvfeature.CSVFeatureType = _name
                        _csvfeature.PCDFeatureFeatureType = CType(618, PCDLRN.OBTYPE)
                        _csvfeature.PCDFeatureBitmapSourceUri = auto_roundslot_feature
                    End If
                    RetVal = New BitmapImage(auto_roundslot_feature)

                Case "IPE_CutPoint"
                    If _csvfeature IsNot Nothing Then
                        _csvfeature.CSVFeatureType = _name
                        _csvfeature.PCDFeatureFeatureType = CType(604, PCDLRN.OBTYPE)
                        _csvfeature.PCDFeatureBitmapSourceUri = auto_edge_feature
                    End If
                    RetVal = New BitmapImage(auto_edge_feature)

                Case "IPE_Plane"
                    If _csvfeature IsNot Nothing Then
                        _csvfeature.CSVFeatureType = _name
                        _csvfeature.PCDFeatureFeatureType = CType(570, PCDLRN.OBTYPE)
                        _csvfeature.PCDFeatureBitmapSourceUri = auto_plane_feature
                    End If
                    RetVal = New BitmapImage(auto_plane_feature)

                Case "IPE_Line"
                    If _csvfeature IsNot Nothing Then
                        _csvfeature.CSVFeatureType = _name
                        _csvfeature.PCDFeatureFeatureType = CType(540, PCDLRN.OBTYPE)
                        _csvfeature.PCDFeatureBitmapSourceUri = Const_Line
                    End If
                    RetVal = New BitmapImage(auto_line_feature)

                Case "IPE_Angle"
                    If _csvfeature IsNot Nothing Then
                        _csvfeature.CSVFeatureType = _name
                        _csvfeature.PCDFeatureFeatureType = CType(1108, PCDLRN.OBTYPE)
                        _csvfeature.PCDFeatureBitmapSourceUri = dimension_angle
                    End If
                    RetVal = New BitmapImage(dimension_angle)

                Case "IPE_Generic"
                    If _csvfeature IsNot Nothing Then
                        _csvfeature.CSVFeatureType = _name
                        _csvfeature.PCDFeatureFeatureType = CType(597, PCDLRN.OBTYPE)
                        _csvfeature.PCDFeatureBitmapSourceUri = const_set
                    End If
                    RetVal = New BitmapImage(const_set)

                Case "IPE_Form"
                    If _csvfeature IsNot Nothing Then
                        _csvfeature.CSVFeatureType = _name
                        _csvfeature.PCDFeatureFeatureType = CType(1105, PCDLRN.OBTYPE)
                        _csvfeature.PCDFeatureBitmapSourceUri = dimension_profile
                    End If
                    RetVal = New BitmapImage(dimension_profile)

                Case "IPE_EdgePoint"
                    If _csvfeature IsNot Nothing Then
                        _csvfeature.CSVFeatureType = _name
                        _csvfeature.PCDFeatureFeatureType = CType(642, PCDLRN.OBTYPE)
                        _csvfeature.PCDFeatureBitmapSourceUri = auto_edge_feature
                    End If
                    RetVal = New BitmapImage(auto_edge_feature)

                ' Unknown names still leave the feature fully stamped, with the error image and a
                ' fixed OBTYPE, so later output code sees a set type. A Nothing name compares
                ' unequal to every listed string and also lands here.
                Case Else
                    Dim methodName As String = String.Format("{0} - {1}", ConstClassName, NameOf(GetImageFromName))
                    Trace.WriteLine($"{methodName} - unknown FeatureType: {_name}")
                    If _csvfeature IsNot Nothing Then
                        _csvfeature.CSVFeatureType = _name
                        _csvfeature.PCDFeatureFeatureType = CType(213, PCDLRN.OBTYPE)
                        _csvfeature.PCDFeatureBitmapSourceUri = error_png
                    End If
                    RetVal = New BitmapImage(error_png)
            End Select


        Catch ex As Exception
            ' The feature properties are assigned before the BitmapImage is built. If construction
            ' throws, the feature keeps its new values while the method returns Nothing.
            Dim MethodName As String = ConstClassName & " - " & NameOf(GetImageFromName)
            MessageBox.Show(ex.Message, MethodName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return RetVal
    End Function
    ''' <summary>
    ''' Debug and display text, e.g. name "P1" and type "IPE_Plane" give "[P1, IPE_Plane]".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return $"[{CSVFeatureName}, {CSVFeatureType}]"
    End Function
    ''' <summary>
    ''' Computes a direction from the hexagon feature's data. Only curCSVHexagon is read, not the
    ''' instance itself. Returns Nothing if any PCDLRN call fails.
    ''' </summary>
    Public Function GetRotatedVectorForHexagon(ByVal curCSVHexagon As ClsCSVFeature, ByVal AngleToRotate As Double) As PCDLRN.PointData
        Dim RetVal As PCDLRN.PointData = Nothing
        Try
            ' CreateObject builds the PCDLRN objects late-bound through COM, so the PCDLRN
            ' automation classes must be registered on the machine or this throws into the Catch.
            Dim Matrix As PCDLRN.DmisMatrix = CreateObject("PCDLRN.DmisMatrix")
            Dim Origin_Alt As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
            Dim Vector1_Alt As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
            Dim Vector3_Alt As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
            Dim Vector1 As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
            Vector1_Alt.IJK(CDbl(curCSVHexagon.I), CDbl(curCSVHexagon.J), CDbl(curCSVHexagon.K))
            Vector3_Alt.IJK(CDbl(curCSVHexagon.I1), CDbl(curCSVHexagon.J1), CDbl(curCSVHexagon.K1))
            Origin_Alt.IJK(CDbl(curCSVHexagon.X), CDbl(curCSVHexagon.Y), CDbl(curCSVHexagon.Z))
            Vector1.XYZ(1.0, 0.0, 0.0)
            ' Order matters: the matrix is first set from the feature's first vector and position.
            ' It is then turned toward the second vector (I1, J1, K1) and finally rotated by
            ' AngleToRotate.
            Matrix.SetMatrix(Vector1_Alt, Origin_Alt, CType(0, PCDLRN.ENUM_PLANE_TYPE))
            Matrix.RotateToVector(Vector3_Alt, CType(0, PCDLRN.ENUM_PLANE_TYPE))

            Matrix.RotateByAngle(AngleToRotate, CType(0, PCDLRN.ENUM_PLANE_TYPE))
            ' The fixed unit vector (1, 0, 0) is transformed back through the finished matrix. The
            ' result is the rotated axis returned to the caller.
            Matrix.TransformDataBack(Vector1, CType(1, PCDLRN.ENUM_TRANSFORMATION_TYPES), CType(0, PCDLRN.ENUM_PLANE_TYPE))
            RetVal = Vector1

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ClsCSVFeature - GetRotatedVectorForHexagon()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return RetVal
    End Function
    ''' <summary>
    ''' Writes one LOCATION line for the feature's tolerance group into an IP file. Ref_ID is
    ''' appended as the second field. Returns False for an unsupported Firma or on an exception.
    ''' </summary>
    Public Function Write_TGToIPFile(ByRef SW As StreamWriter, ByVal Defaults As Class_IPExport_Defaults, ByVal Ref_ID As String) As Boolean
        Dim RetVal As Boolean = False
        Dim TgIPLine As String
        Try
            ' The company setting picks the filtering rules. Any Firma not listed returns False at
            ' once and writes nothing.
            Select Case Parent.CSVSettings.Firma
                Case ENUM_COMPANIES.Leitz, ENUM_COMPANIES.Wenzel, ENUM_COMPANIES.Hexagon, ENUM_COMPANIES.ITOS_MEDUSA
                    ' With no tolerance items nothing is written, yet the method still reports
                    ' True.
                    If TG IsNot Nothing AndAlso TG.TolItems IsNot Nothing AndAlso TG.TolItems.Count > 0 Then
                        TgIPLine = $"LOCATION/{Defaults.LocationDimensionID}_{CSVFeatureName},{Ref_ID}"
                        For Each curTol As CSV_TOL In TG.TolItems
                            ' Items with OutputFlag "0" are dropped unless
                            ' IsXYZOutputUnconditioned is set. Even then only the axis types 10,
                            ' 11 and 12 survive, so a flagged diameter or profile tolerance is
                            ' never written.
                            If curTol.OutputFlag = "0" Then
                                If Not Parent.CSVSettings.IsXYZOutputUnconditioned Then
                                    Continue For
                                End If
                                Select Case curTol.Type
                                    Case "10", "11", "12" ' nur die Achsentoleranzen berücksichtigen.
                                    Case Else
                                        Continue For
                                End Select
                            End If
                            ' Each known type appends a code followed by Upper then Lower. Type
                            ' codes not listed add nothing, but the line is still written.
                            Select Case curTol.Type
                                Case "10" '                                 ' Positionelle Toleranz in X-Richtung
                                    TgIPLine &= $",X,{curTol.Upper},{curTol.Lower}"
                                Case "11" '                                 ' Positionelle Toleranz in Y-Richtung
                                    TgIPLine &= $",Y,{curTol.Upper},{curTol.Lower}"
                                Case "12" '                                 ' Positionelle Toleranz in Z-Richtung
                                    TgIPLine &= $",Z,{curTol.Upper},{curTol.Lower}"
                                Case "13"
                                    TgIPLine &= $",D,{curTol.Upper},{curTol.Lower}"
                                Case "4" '                                  ' Durchmessertoleranz
                                    ' The feature's OBTYPE decides the code: the five listed
                                    ' values produce D, every other type produces L.
                                    Select Case PCDFeatureFeatureType
                                        Case CType(648, PCDLRN.OBTYPE), CType(654, PCDLRN.OBTYPE), CType(656, PCDLRN.OBTYPE), CType(657, PCDLRN.OBTYPE), CType(1106, PCDLRN.OBTYPE)
                                            TgIPLine &= $",D,{curTol.Upper},{curTol.Lower}"
                                        Case Else
                                            TgIPLine &= $",L,{curTol.Upper},{curTol.Lower}"
                                    End Select
                                Case "2"
                                    TgIPLine &= $",RT,{curTol.Upper},{curTol.Lower}"
                            End Select
                        Next
                        ' Example: X tolerance 0.5/-0.5 plus a type 4 tolerance 0.1/-0.1 on a
                        ' non-listed OBTYPE, with LocationDimensionID "L1", name "P1" and Ref_ID
                        ' "R" give "LOCATION/L1_P1,R,X,0.5,-0.5,L,0.1,-0.1;".
                        TgIPLine &= ";"
                        SW.WriteLine(TgIPLine)
                        SW.Flush()
                    End If

                ' Same line layout as above, but OutputFlag is not checked here, so every item
                ' with a known type is written.
                Case ENUM_COMPANIES.Faro_PCSM
                    If TG IsNot Nothing AndAlso TG.TolItems IsNot Nothing AndAlso TG.TolItems.Count > 0 Then
                        TgIPLine = $"LOCATION/{Defaults.LocationDimensionID}_{CSVFeatureName},{Ref_ID}"
                        For Each curTol As CSV_TOL In TG.TolItems
                            Select Case curTol.Type
                                Case "10" '                                 ' Positionelle Toleranz in X-Richtung
                                    TgIPLine &= $",X,{curTol.Upper},{curTol.Lower}"
                                Case "11" '                                 ' Positionelle Toleranz in Y-Richtung
                                    TgIPLine &= $",Y,{curTol.Upper},{curTol.Lower}"
                                Case "12" '                                 ' Positionelle Toleranz in Z-Richtung
                                    TgIPLine &= $",Z,{curTol.Upper},{curTol.Lower}"
                                Case "13"
                                    TgIPLine &= $",D,{curTol.Upper},{curTol.Lower}"
                                Case "4" '                                  ' Durchmessertoleranz
                                    Select Case PCDFeatureFeatureType
                                        Case CType(648, PCDLRN.OBTYPE), CType(654, PCDLRN.OBTYPE), CType(656, PCDLRN.OBTYPE), CType(657, PCDLRN.OBTYPE), CType(1106, PCDLRN.OBTYPE)
                                            TgIPLine &= $",D,{curTol.Upper},{curTol.Lower}"
                                        Case Else
                                            TgIPLine &= $",L,{curTol.Upper},{curTol.Lower}"
                                    End Select
                                Case "2"
                                    TgIPLine &= $",RT,{curTol.Upper},{curTol.Lower}"
                            End Select
                        Next
                        TgIPLine &= ";"
                        SW.WriteLine(TgIPLine)
                        SW.Flush()
                    End If
                Case Else
                    Return False
            End Select

            ' Reached for both supported branches, whether or not a line was written.
            RetVal = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ClsCSVFeature - Write_TGToIPFile()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return RetVal
    End Function
    ''' <summary>
    ''' Writes DMIS tolerance definitions for the feature, then one OUTPUT statement referencing
    ''' them. Returns True also when there is nothing to write.
    ''' </summary>
    Public Function Write_TGToDMISFile(ByRef SW As StreamWriter, ByVal Ref_ID As String) As Boolean
        Dim RetVal As Boolean = False

        Try
            If TG IsNot Nothing AndAlso TG.TolItems IsNot Nothing AndAlso TG.TolItems.Count > 0 Then '    ' Es wurde mindestens eine Toleranz ausgewertet?
                SW.WriteLine()
                Dim OutputString As String = String.Empty
                For Each curTol As CSV_TOL In TG.TolItems
                    ' Unlike the IP export, items with OutputFlag "0" are always skipped here,
                    ' with no setting to override it.
                    If Not String.Equals(curTol.OutputFlag, "0") Then '                                         ' wenn in der OutputFlag = 0 ist, ignorieren
                        ' The OUTPUT header is created only at the first item that passes the flag
                        ' check. If every item is flagged "0", an empty line is written where the
                        ' statement would be.
                        If String.IsNullOrEmpty(OutputString) Then
                            OutputString = $"OUTPUT / FA({CSVFeatureName})"
                        End If
                        Dim TOLDMISLine As String = String.Empty
                        Dim CurTolOutputName As String = String.Empty
                        Select Case curTol.Type
                            Case "10" '                                     ' Positionelle Toleranz in X-Richtung
                                CurTolOutputName = $"TOL_X_{CSVFeatureName}"
                                ' DMIS lines take Lower before Upper, the reverse of the IP
                                ' export.
                                TOLDMISLine &= $"T({CurTolOutputName}) = TOL / CORTOL, XAXIS, {curTol.Lower}, {curTol.Upper}"
                            Case "11" '                                     ' Positionelle Toleranz in Y-Richtung
                                CurTolOutputName = $"TOL_Y_{CSVFeatureName}"
                                TOLDMISLine &= $"T({CurTolOutputName}) = TOL / CORTOL, YAXIS, {curTol.Lower}, {curTol.Upper}"
                            Case "12" '                                     ' Positionelle Toleranz in Z-Richtung
                                CurTolOutputName = $"TOL_Z_{CSVFeatureName}"
                                TOLDMISLine &= $"T({CurTolOutputName}) = TOL / CORTOL, ZAXIS, {curTol.Lower}, {curTol.Upper}"
                            Case "13" '                                     ' Positionelle Toleranz in L-Richtung
                                CurTolOutputName = $"TOL_L_{CSVFeatureName}"
                                TOLDMISLine &= $"T({CurTolOutputName}) = TOL / WIDTH, {curTol.Lower}, {curTol.Upper}, LONG"
                            Case "4" '                                      ' Durchmessertoleranz
                                ' Same OBTYPE split as the IP export: listed types get a DIAM
                                ' tolerance, others a SHORT WIDTH tolerance. Both are named TOL_D_
                                ' plus the feature name.
                                Select Case PCDFeatureFeatureType
                                    Case CType(648, PCDLRN.OBTYPE), CType(654, PCDLRN.OBTYPE), CType(656, PCDLRN.OBTYPE), CType(657, PCDLRN.OBTYPE), CType(1106, PCDLRN.OBTYPE)
                                        CurTolOutputName = $"TOL_D_{CSVFeatureName}"
                                        TOLDMISLine &= $"T({CurTolOutputName}) = TOL / DIAM, {curTol.Lower}, {curTol.Upper}"
                                    Case Else
                                        CurTolOutputName = $"TOL_D_{CSVFeatureName}"
                                        TOLDMISLine &= $"T({CurTolOutputName}) = TOL / WIDTH, {curTol.Lower}, {curTol.Upper}, SHORT"
                                End Select
                            Case "2"
                                CurTolOutputName = $"TOL_T_{CSVFeatureName}"
                                TOLDMISLine &= $"T({CurTolOutputName}) = TOL / PROFP, {curTol.Lower}, {curTol.Upper}"
                            ' An unknown type writes no definition and adds no TA reference to the
                            ' OUTPUT statement.
                            Case Else
                                Continue For
                        End Select
                        ' Each definition line is written before the OUTPUT statement that refers
                        ' to it by name.
                        SW.WriteLine(TOLDMISLine) '                     ' Zeile mit Toleranz-Definitionen
                        OutputString &= $", TA({CurTolOutputName})"
                    End If
                Next
                ' Example: for feature "P1" with X and Z tolerances the block ends with "OUTPUT /
                ' FA(P1), TA(TOL_X_P1), TA(TOL_Z_P1)".
                SW.WriteLine()
                SW.WriteLine(OutputString) ' Output-Befehl
                SW.Flush()
            End If
            RetVal = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ClsCSVFeature - Write_TGToDMISFile()", MessageBoxButton.OK, MessageBoxImage.Exclamation)

        End Try
        Return RetVal
    End Function
    ''' <summary>
    ''' Writes the feature's text items as one COMMENT line into an IP file. Nothing is written when
    ''' TXT is empty, and True is still returned.
    ''' </summary>
    Public Function Write_TXTToIPFile(ByRef SW As StreamWriter, ByVal Defaults As Class_IPExport_Defaults) As Boolean
        Dim RetVal As Boolean = False
        Try
            If TXT IsNot Nothing AndAlso TXT.Items IsNot Nothing AndAlso TXT.Items.Count > 0 Then
                Dim TGIPLine = "COMMENT/REPT,"
                ' The doubled braces yield literal braces. Items are joined with the two
                ' characters backslash and n, because Visual Basic strings do not process escapes.
                ' For example, items "a" and "b" with LocationDimensionID "L1" and name "P1" give
                ' "COMMENT/REPT,{a\nb}, COMMENT1 L1_P1;".
                TGIPLine &= $"{{{String.Join("\n", TXT.Items)}}}, COMMENT1 "
                TGIPLine &= $"{Defaults.LocationDimensionID}_{CSVFeatureName};"
                SW.WriteLine(TgIPLine)
                SW.Flush()
            End If
            RetVal = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ClsCSVFeature - Write_TXTToIPFile()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return RetVal
    End Function

#End Region ' Methods
End Class
End Namespace
