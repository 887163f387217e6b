' Builds a CSV feature record from this VW feature and fills it from its own values and the object
' passed as Parent. The point and vectors are written as fixed-width strings. X, Y and Z
' tolerances are always added, and further tolerances depend on the strategy name derived from MP
' or ID. Measurement-strategy parameter pairs are added according to the runtime type of Parent,
' and the resolved RMeas reference is added as well. The result is stored in CSVFeature and
' returned, while any exception shows a message box and yields Nothing. A second method does the
' reverse step, filling the theoretical and actual points and text fields from CSV strings and
' reporting success as a Boolean.
Imports System.Windows
Imports Common.Helper
Imports Common.PCDWrapper
Imports Common.ProcessINSFile.ProcessPPFile

Namespace ProcessINSFile

    Partial Public Class ClsVWFeature
        Inherits ClsVWFeatureBase
        Implements IVWFeature

        ''' <summary>
        ''' Converts VWFeature() into ClsCSVFeature().
        ''' </summary>
        Public Function Convert_ToCSVFeature(Parent As Object, Optional ByRef _PlaneCnt As Integer = -1) As ClsCSVFeature Implements IVWFeature.Convert_ToCSVFeature
            Dim ret As ClsCSVFeature = Nothing
            Try
                ' TG and MST are created here because the tolerance and parameter-pair blocks
                ' below add to their lists and would fail on Nothing.
                Dim FeatureCSV As New ClsCSVFeature() With {.TG = New CSV_TG, .MST = New oCSV_MST}
                FeatureCSV.CSVSettings = CSVSettings

                Dim _firma As String = CSVSettings.Firma

                ' Each TryCast yields Nothing unless Parent has that type, so only the matching
                ' parent blocks further down run; a Nothing Parent adds no parent-specific
                ' parameters.
                Dim _VWParent_CA As VW_CA = TryCast(Parent, VW_CA)
                Dim _VWParent_CB As VW_CB = TryCast(Parent, VW_CB)
                Dim _VWParent_DG As VW_DG = TryCast(Parent, VW_DG)
                Dim _VWParent_GA As VW_GA = TryCast(Parent, VW_GA)

                Dim _VWParent_Std As ClsVWStandardPart = TryCast(Parent, ClsVWStandardPart)

                ' Takes the third and fourth characters of MP, so "VWLE" gives "LE". If MP is
                ' shorter than four characters, Substring throws and the Catch block returns
                ' Nothing.
                If String.IsNullOrEmpty(FeatureCSV.MP) AndAlso MP IsNot Nothing Then FeatureCSV.MP = _
                    MP.Substring(2, 2)

                Dim _PCDMSTT As String = String.Empty

                ' The strategy name is "TELRILIN_" plus the two-letter type, for example "TELRILIN_LE".
                ' Without an MP it falls back to characters 12 and 13 of the ID. It stays empty
                ' when the ID is shorter than 14, and then no type-specific tolerance is added
                ' below.
                If FeatureCSV.MP IsNot Nothing Then
                    _PCDMSTT = "TELRILIN_" & FeatureCSV.MP
                ElseIf ID.Length >= 14 Then
                    _PCDMSTT = "TELRILIN_" & ID.Substring(12, 2)
                End If

                With FeatureCSV
                    .CSVFeatureName = ID
                    .ParentCSV_SET.ID = SetID
                    .MST.StrategyName = _PCDMSTT
                    .Layer = Layer
                    If Me.Symmetrical IsNot Nothing Then
                        .IsSymmetrical = CBool(Symmetrical)
                    Else
                        FeatureCSV.Layer = "32"
                    End If

                    If Not T1 = "0" Then .TXT.Items.Add(T1)
                    If Not T2 = "0" Then .TXT.Items.Add(T2)
                    If Not T3 = "0" Then .TXT.Items.Add(T3)

                    ' Right-aligns in ten characters with three decimals, so 12.5 becomes "
                    ' 12.500". No format provider is passed, so the decimal separator follows the
                    ' current culture.
                    .X = String.Format("{0,10:0.000}", THEO.X)
                    .Y = String.Format("{0,10:0.000}", THEO.Y)
                    .Z = String.Format("{0,10:0.000}", THEO.Z)

                    ' Direction components get seven decimals in the same width, so 0.5 becomes "
                    ' 0.5000000".
                    .I = String.Format("{0,10:0.0000000}", THEO.I)
                    .J = String.Format("{0,10:0.0000000}", THEO.J)
                    .K = String.Format("{0,10:0.0000000}", THEO.K)
                    ' The second vector is chosen by hole row. The first row repeats the feature
                    ' normal, and the second and third rows use PlaneVector. Any other MP leaves
                    ' I2, J2 and K2 unset. These row tests use MP, while the tolerance choice
                    ' below uses the strategy name.
                    If VerifyIf.IsVWHoleOnFirstRow(MP) Then
                        .I2 = .I
                        .J2 = .J
                        .K2 = .K
                    ElseIf VerifyIf.IsVWHoleOnSecondRow(MP) OrElse VerifyIf.IsVWHoleOnThirdRow(MP) Then
                        .I2 = String.Format("{0,10:0.0000000}", PlaneVector.I)
                        .J2 = String.Format("{0,10:0.0000000}", PlaneVector.J)
                        .K2 = String.Format("{0,10:0.0000000}", PlaneVector.K)
                    End If

                    ' Only slots and polygons carry the slot direction in I1, J1 and K1.
                    If VerifyIf.IsVWSlot(MP) OrElse VerifyIf.IsVWPolygon(MP) Then
                        .I1 = String.Format("{0,10:0.0000000}", SlotVectorTheo.I)
                        .J1 = String.Format("{0,10:0.0000000}", SlotVectorTheo.J)
                        .K1 = String.Format("{0,10:0.0000000}", SlotVectorTheo.K)
                    End If

                    'TYP 10
                    Dim CSV_TOL10 As New CSV_TOL() With {
                                                        .Type = "10",
                                                        .Upper = String.Format("{0,6:0.000}", DimAxis_X.UpTol),
                                                        .Lower = String.Format("{0,6:0.000}", DimAxis_X.LoTol)
                                                        }
                    ' Types 10, 11 and 12 are added whether or not the axis is active. OutputFlag
                    ' is set to "1" only for active axes. The six-character width turns 0.25 into
                    ' " 0.250".
                    If IsDimensionX Then CSV_TOL10.OutputFlag = "1"
                    .TG.TolItems.Add(CSV_TOL10)

                    'TYP 11
                    Dim CSV_TOL11 As New CSV_TOL() With {
                                                        .Type = "11",
                                                        .Upper = String.Format("{0,6:0.000}", DimAxis_Y.UpTol),
                                                        .Lower = String.Format("{0,6:0.000}", DimAxis_Y.LoTol)
                                                        }
                    If IsDimensionY Then CSV_TOL11.OutputFlag = "1"
                    .TG.TolItems.Add(CSV_TOL11)

                    'TYP 12
                    Dim CSV_TOL12 As New CSV_TOL() With {
                                                        .Type = "12",
                                                        .Upper = String.Format("{0,6:0.000}", DimAxis_Z.UpTol),
                                                        .Lower = String.Format("{0,6:0.000}", DimAxis_Z.LoTol)
                                                        }
                    If IsDimensionZ Then CSV_TOL12.OutputFlag = "1"
                    .TG.TolItems.Add(CSV_TOL12)

                    'Typ4
                    If VerifyIf.IsVWHole(_PCDMSTT) OrElse VerifyIf.IsVWPolygon(_PCDMSTT) OrElse VerifyIf.IsVA(_PCDMSTT) Then
                        ' The branches are tested in order, so a strategy name that passes a hole,
                        ' polygon or VA test gets a type 4 tolerance even if a later test would
                        ' also match. Only slots get both type 4 and type 13.
                        Dim CSV_TOL4_hole As New CSV_TOL() With {
                                                                .Type = "4",
                                                                .Upper = String.Format("{0,6:0.000}", DimAxis_D.UpTol),
                                                                .Lower = String.Format("{0,6:0.000}", DimAxis_D.LoTol)
                                                                }
                        If IsDimensionD Then CSV_TOL4_hole.OutputFlag = "1"
                        .TG.TolItems.Add(CSV_TOL4_hole)
                    ElseIf VerifyIf.IsVWPoint(_PCDMSTT) OrElse VerifyIf.IsVWContourPoint(_PCDMSTT) OrElse VerifyIf.IsVWStandardpart(_PCDMSTT) Then
                        'Typ2 (Punkt)
                        Dim CSV_TOL2_Single As New CSV_TOL() With {
                                                                  .Type = "2",
                                                                  .Upper = String.Format("{0,6:0.000}", DimAxis_RT.UpTol),
                                                                  .Lower = String.Format("{0,6:0.000}", DimAxis_RT.LoTol)
                                                                  }
                        If IsDimensionRT Then CSV_TOL2_Single.OutputFlag = "1"
                        .TG.TolItems.Add(CSV_TOL2_Single)
                    ElseIf VerifyIf.IsVWSlot(_PCDMSTT) Then
                        'Typ4
                        Dim CSV_TOL4_Slot As New CSV_TOL() With {
                                                                .Type = "4",
                                                                .Upper = String.Format("{0,6:0.000}", DimAxis_D.UpTol),
                                                                .Lower = String.Format("{0,6:0.000}", DimAxis_D.LoTol)
                                                                }
                        If IsDimensionD Then CSV_TOL4_Slot.OutputFlag = "1"
                        .TG.TolItems.Add(CSV_TOL4_Slot)

                        'Typ13
                        Dim CSV_TOL13 As New CSV_TOL() With {
                                                            .Type = "13",
                                                            .Upper = String.Format("{0,6:0.000}", DimAxis_L.UpTol),
                                                            .Lower = String.Format("{0,6:0.000}", DimAxis_L.LoTol)
                                                            }
                        If IsDimensionL Then CSV_TOL13.OutputFlag = "1"
                        .TG.TolItems.Add(CSV_TOL13)
                    End If
                    ' Five-character width with three decimals, so 1.2 becomes "1.200".
                    .Thick = String.Format("{0,5:0.000}", ActlThickness)

                    'MUST be set here so we can later take the OutputFlags value
                    '#806
                    If IsDimensionX Then .OutputFlags.Is_TolItem_1_ERuleDimension = True
                    If IsDimensionY Then .OutputFlags.Is_TolItem_2_ERuleDimension = True
                    If IsDimensionZ Then .OutputFlags.Is_TolItem_3_ERuleDimension = True
                    ' The flag index follows the TolItems order built above: X, Y and Z are items
                    ' 1 to 3, the single type 2 or type 4 entry is item 4, and the slot's type 13
                    ' is item 5. That is why both RT and D map to item 4.
                    If IsDimensionRT Then .OutputFlags.Is_TolItem_4_ERuleDimension = True
                    If IsDimensionD Then .OutputFlags.Is_TolItem_4_ERuleDimension = True
                    If IsDimensionL Then .OutputFlags.Is_TolItem_5_ERuleDimension = True

                    ' Runs after TolItems and OutputFlags are filled, so it sees the complete
                    ' tolerance list and flags.
                    FeatureCSV.InitializeERuleDimensions()
                End With
                'add the rmeas parameters
                Select Case Me.RMeas.Type
                    Case oRMEAS.RMEAS_TYPE.RMEAS_SINGLE
                        ' A single reference exports its plain ID.
                        RMeas.IDExport = RMeas.ID
                    Case oRMEAS.RMEAS_TYPE.RMEAS_MULTI
                        ' For a multi reference the later checks overwrite the earlier ones, so
                        ' the last non-empty ID wins in the order Z, Y, X. For example, IDX "A"
                        ' and IDZ "C" export "C". If all three are empty, IDExport keeps whatever
                        ' value it already had, and other types leave it untouched.
                        If Not String.IsNullOrEmpty(RMeas.IDX) Then RMeas.IDExport = RMeas.IDX
                        If Not String.IsNullOrEmpty(RMeas.IDY) Then RMeas.IDExport = RMeas.IDY
                        If Not String.IsNullOrEmpty(RMeas.IDZ) Then RMeas.IDExport = RMeas.IDZ
                End Select

                If _VWParent_CA IsNot Nothing Then
                    FeatureCSV.CSVFeatureName = ID
                    ' An alignment of 0 adds no padding, so 8 becomes "8.000". The parameter
                    ' values below use a six-character width instead.
                    FeatureCSV.Var1 = String.Format("{0,0:0.000}", _VWParent_CA.TheoDiameter)
                    FeatureCSV.PCDFeatureBitmapSourceUri =
                        Common.Resources.GlobalImageSourceUriClass.auto_circle_feature
                    'telrilin_Offset_Probing_pt = ShortDepth
                    FeatureCSV.MST.ParamPairs.Add(New oParamPair("TELRILIN_OFFSET_PROBING_PT",
                                                                 String.Format("{0,6:0.000}", _VWParent_CA.ShortDepth)))
                    'telrilin_dist_plane_pt = ShortSpacer
                    FeatureCSV.MST.ParamPairs.Add(New oParamPair("TELRILIN_DIST_PLANE_PT",
                                                                 String.Format("{0,6:0.000}", _VWParent_CA.ShortSpacer)))

                    ' Only the "VWLE" type also passes the theoretical diameter as a strategy
                    ' parameter.
                    Select Case _VWParent_CA.Feature.MP
                        Case "VWLE"
                            'telrilin_Diameter = TheoDiameter
                            FeatureCSV.MST.ParamPairs.Add(New oParamPair("TELRILIN_DIAMETER",
                                                                         String.Format("{0,6:0.000}", _VWParent_CA.TheoDiameter)))
                    End Select

                    ' The standard-part parameter is added only when an artifact ID exists, in
                    ' this block and in each parent block below.
                    If Not String.IsNullOrEmpty(_VWParent_CA.ArtifactID) Then _
                      FeatureCSV.MST.ParamPairs.Add(New oParamPair("TELRILIN_STANDARDPART", _VWParent_CA.ArtifactID))
                End If
                ' Adds the same pairs as the previous block but never adds a diameter parameter.
                If _VWParent_CB IsNot Nothing Then
                    FeatureCSV.CSVFeatureName = ID
                    FeatureCSV.Var1 = String.Format("{0,0:0.000}", _VWParent_CB.TheoDiameter)
                    FeatureCSV.PCDFeatureBitmapSourceUri =
                        Common.Resources.GlobalImageSourceUriClass.auto_circle_feature
                    'telrilin_Offset_Probing_pt = ShortDepth
                    FeatureCSV.MST.ParamPairs.Add(New oParamPair("TELRILIN_OFFSET_PROBING_PT",
                                                                 String.Format("{0,6:0.000}", _VWParent_CB.ShortDepth)))
                    'telrilin_dist_plane_pt = ShortSpacer
                    FeatureCSV.MST.ParamPairs.Add(New oParamPair("TELRILIN_DIST_PLANE_PT",
                                                                 String.Format("{0,6:0.000}", _VWParent_CB.ShortSpacer)))

                    If Not String.IsNullOrEmpty(_VWParent_CB.ArtifactID) Then _
                      FeatureCSV.MST.ParamPairs.Add(New oParamPair("TELRILIN_STANDARDPART", _VWParent_CB.ArtifactID))
                End If
                If _VWParent_DG IsNot Nothing Then
                    FeatureCSV.CSVFeatureName = ID
                    ' Var1 and Var2 carry width and length. Rad is set only for a non-zero corner
                    ' distance, so 0 leaves it unset.
                    FeatureCSV.Var1 = String.Format("{0,0:0.000}", _VWParent_DG.TheoWidth)
                    FeatureCSV.Var2 = String.Format("{0,0:0.000}", _VWParent_DG.TheoLength)
                    If _VWParent_DG.DistanceFromCorner <> 0 Then _
                       FeatureCSV.Rad = String.Format("{0,0:0.000}", _VWParent_DG.DistanceFromCorner)

                    FeatureCSV.PCDFeatureBitmapSourceUri =
                        Common.Resources.GlobalImageSourceUriClass.auto_roundslot_feature
                    'telrilin_Offset_Probing_pt = ShortDepth
                    FeatureCSV.MST.ParamPairs.Add(New oParamPair("TELRILIN_OFFSET_PROBING_PT",
                                                                 String.Format("{0,6:0.000}", _VWParent_DG.ShortDepth)))
                    'telrilin_dist_plane_pt = ShortSpacer
                    FeatureCSV.MST.ParamPairs.Add(New oParamPair("TELRILIN_DIST_PLANE_PT",
                                                                 String.Format("{0,6:0.000}", _VWParent_DG.ShortSpacer)))

                    If Not String.IsNullOrEmpty(_VWParent_DG.ArtifactID) Then _
                      FeatureCSV.MST.ParamPairs.Add(New oParamPair("TELRILIN_STANDARDPART", _VWParent_DG.ArtifactID))
                End If
                If _VWParent_GA IsNot Nothing Then
                    ' Var1 and Var2 carry the inner and outer theoretical diameters, and the
                    ' feature name stays as set from ID earlier.
                    FeatureCSV.Var1 = String.Format("{0,0:0.000}", _VWParent_GA.TheoDiameter)
                    FeatureCSV.Var2 = String.Format("{0,0:0.000}", _VWParent_GA.TheoOuterDiameter)
                    FeatureCSV.PCDFeatureBitmapSourceUri =
                        Common.Resources.GlobalImageSourceUriClass.auto_polygon_feature
                    'telrilin_Offset_Probing_pt = ShortDepth
                    FeatureCSV.MST.ParamPairs.Add(New oParamPair("TELRILIN_OFFSET_PROBING_PT",
                                                                 String.Format("{0,6:0.000}", _VWParent_GA.ShortDepth)))
                    'telrilin_dist_plane_pt = ShortSpacer
                    FeatureCSV.MST.ParamPairs.Add(New oParamPair("TELRILIN_DIST_PLANE_PT",
                                                                 String.Format("{0,6:0.000}", _VWParent_GA.ShortSpacer)))

                    If Not String.IsNullOrEmpty(_VWParent_GA.ArtifactID) Then _
                      FeatureCSV.MST.ParamPairs.Add(New oParamPair("TELRILIN_STANDARDPART", _VWParent_GA.ArtifactID))
                End If

                If _VWParent_Std IsNot Nothing Then
                    ' For "VWLD" no probing offset is added. "VWLE" adds it from ShortDepth. The
                    ' plane spacer and diameter that follow are added for every standard part,
                    ' taken from the artifact values.
                    Select Case _VWParent_Std.Feature.MP
                        Case "VWLD"

                        Case "VWLE"
                            FeatureCSV.MST.ParamPairs.Add(New oParamPair("TELRILIN_OFFSET_PROBING_PT",
                                                                 String.Format("{0,6:0.000}", _VWParent_Std.ShortDepth)))
                    End Select


                    FeatureCSV.MST.ParamPairs.Add(New oParamPair("TELRILIN_DIST_PLANE_PT",
                                                                String.Format("{0,6:0.000}", _VWParent_Std.ArtifactBasePlaneSpacer)))
                    FeatureCSV.MST.ParamPairs.Add(New oParamPair("TELRILIN_DIAMETER",
                                                                 String.Format("{0,6:0.000}", _VWParent_Std.ArtifactTheoDiameter)))
                    If Not String.IsNullOrEmpty(_VWParent_Std.ArtifactID) Then _
                      FeatureCSV.MST.ParamPairs.Add(New oParamPair("TELRILIN_STANDARDPART", _VWParent_Std.ArtifactID))
                End If

                If Not String.IsNullOrEmpty(RMeas.IDExport) Then
                    ' Splitting on both bracket characters reduces a single bracketed form to its
                    ' inner text: "R[12]" splits into "R", "12" and "", so "12" is kept. A value
                    ' without brackets, or with more than one pair, is left unchanged. The
                    ' stripped value is written back into RMeas, so later calls see it already
                    ' reduced.
                    Dim arr() As String = RMeas.IDExport.Split("[]".ToCharArray)
                    If arr.Length = 3 Then RMeas.IDExport = arr(1)
                    ' IDExport is a string and is stored as it is, without padding.
                    FeatureCSV.MST.ParamPairs.Add(New oParamPair("TELRILIN_MEASURE_REF",
                                                                 RMeas.IDExport))
                End If

                If Me.Symmetrical IsNot Nothing Then FeatureCSV.IsSymmetrical = CBool(Symmetrical)
                FeatureCSV.Layer = Me.Layer

                ' Storing the feature on Me happens only after every step succeeded; on an
                ' exception CSVFeature keeps its previous value.
                Me.CSVFeature = FeatureCSV
                ret = FeatureCSV

            Catch ex As Exception
                ' Shows a modal message with the error text and the feature ID. The caller then
                ' receives Nothing and must check for it.
                MessageBox.Show(ex.Message & $"{vbCrLf}{vbCrLf}" & ID, "VWFeature - ConvertToCSVFeature()", MessageBoxButton.OK,
                                MessageBoxImage.Exclamation)
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' Fills the feature from CSV field strings and returns True only when no exception
        ''' occurred. Exceptions are swallowed, so False is the only failure signal.
        ''' </summary>
        Public Function ConvertCSVToVWContourPoint(X As String, Y As String, Z As String, I As String, J As String, K As String, Optional T1 As String = "", Optional T2 As String = "", Optional T3 As String = "") As Boolean
            Dim ret As Boolean = False
            Try
                ' THEO and ACTL are built as two separate oPoint objects from the same strings. If
                ' the first construction throws, neither is assigned. If the second throws, THEO
                ' is already replaced.
                THEO = New oPoint(X, Y, Z, I, J, K)
                ACTL = New oPoint(X, Y, Z, I, J, K)
                ' The text fields are overwritten even when the optional arguments are omitted, so
                ' existing T1 to T3 values are replaced by the defaults.
                Me.T1 = T1
                Me.T2 = T2
                Me.T3 = T3
                ret = True
            Catch ex As Exception

            End Try
            Return ret
        End Function

    End Class

End Namespace
