' Builds ClsVWFeature objects from two sources: toolkit data stored on a PCDLRN command, and
' parsed CSV features. The two-argument Read_VWFeature reads the geometry, tolerances and flags,
' and the three-argument overload calls it and then adds relative-measure data, parent links and
' distances that depend on the parent. The CSV path runs through CreateFromCSVFeature. Its
' two-argument overload and both IVWFeature wrappers build with the shared i_CSVSettings, so the
' settings overload sets what later calls use. Every entry point catches exceptions, shows a
' message box and returns Nothing, because the result is assigned only after all fields are read.
#Region " Imports "

Option Explicit On
Imports Common.Math
#End Region ' Imports 

Namespace ProcessINSFile
Partial Public Class ClsVWFeature
    Inherits ClsVWFeatureBase
    Implements IVWFeature

#Region " Member Variables "

#End Region ' Member Variables

#Region " Public Interface "

#Region " Methods "

    ''' <summary>
    ''' Reads one feature from the command's toolkit data. sDP is put in front of each per-point
    ''' key, so sDP "DP1" reads "DP1FeatureID", "DP1TheoCenter.X" and so on. Keys with no prefix
    ''' (VWMP, Set, ThicknessToggle, Symmetrical) are shared by every point of the command. Returns
    ''' Nothing when FeatureID is empty or "0", or when any read throws.
    ''' </summary>
    Public Shared Function Read_VWFeature(sDP As String, curCmd As PCDLRN.Command) As ClsVWFeature
        Dim curESF As ClsVWFeature = Nothing

        Try
            ' An empty or "0" FeatureID means the command holds no feature at this point, so
            ' nothing is built.
            Dim sFeatureID As String = curCmd.GetToolkitData(sDP + "FeatureID")
            If String.IsNullOrEmpty(sFeatureID) Then
                Return Nothing
            ElseIf sFeatureID = "0" Then
                Return Nothing
            End If

            Dim bIsSkip As Boolean = Read_BooleanValueFromTKCommand(curCmd.GetToolkitData(sDP + "Skip"))
            Dim tmpESF As New ClsVWFeature
            tmpESF.DesiredPoint = sDP

            ' IsVWMP is only ever set to True here; otherwise it keeps whatever the constructor
            ' gave it.
            If VerifyIf.IsESFeatureForVW(curCmd) Then
                tmpESF.IsVWMP = True
            End If


            tmpESF.PCDCmd = curCmd

            ' MP must be read before the tolerance section, because the IsVWSlot checks below test
            ' it.
            tmpESF.MP = curCmd.GetToolkitData("VWMP")
            tmpESF.SetID = curCmd.GetToolkitData("Set")
            tmpESF.ThicknessToggle = curCmd.GetToolkitData("ThicknessToggle")


            tmpESF.ID = curCmd.GetToolkitData(sDP + "FeatureID")
            tmpESF.ERule = curCmd.GetToolkitData(sDP + "ERuleString")
            tmpESF.Skip = Read_BooleanValueFromTKCommand(curCmd.GetToolkitData(sDP + "Skip"))
            tmpESF.DimensionID = curCmd.GetToolkitData(sDP + "DimensionID")
            tmpESF.Distance = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData(sDP + "Distance"))
            tmpESF.ActlThickness = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData(sDP + "ActlThickness"))

            ' Vector keys end in .X/.Y/.Z but fill the I/J/K components of each point.
            tmpESF.THEO.X = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData(sDP + "TheoCenter.X"))
            tmpESF.THEO.Y = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData(sDP + "TheoCenter.Y"))
            tmpESF.THEO.Z = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData(sDP + "TheoCenter.Z"))
            tmpESF.THEO.I = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData(sDP + "TheoVector.X"))
            tmpESF.THEO.J = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData(sDP + "TheoVector.Y"))
            tmpESF.THEO.K = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData(sDP + "TheoVector.Z"))
            tmpESF.ACTL.X = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData(sDP + "MeasCenter.X"))
            tmpESF.ACTL.Y = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData(sDP + "MeasCenter.Y"))
            tmpESF.ACTL.Z = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData(sDP + "MeasCenter.Z"))
            tmpESF.ACTL.I = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData(sDP + "MeasVector.X"))
            tmpESF.ACTL.J = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData(sDP + "MeasVector.Y"))
            tmpESF.ACTL.K = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData(sDP + "MeasVector.Z"))
            tmpESF.ReportVector.I = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData(sDP + "TheoReportVector.X"))
            tmpESF.ReportVector.J = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData(sDP + "TheoReportVector.Y"))
            tmpESF.ReportVector.K = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData(sDP + "TheoReportVector.Z"))
            ' SlotVectorTheo comes from the TheoAxisVector keys, and PlaneVector comes from the
            ' TheoPinVector keys.
            tmpESF.SlotVectorTheo.I = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData(sDP + "TheoAxisVector.X"))
            tmpESF.SlotVectorTheo.J = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData(sDP + "TheoAxisVector.Y"))
            tmpESF.SlotVectorTheo.K = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData(sDP + "TheoAxisVector.Z"))
            tmpESF.PlaneVector.I = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData(sDP + "TheoPinVector.X"))
            tmpESF.PlaneVector.J = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData(sDP + "TheoPinVector.Y"))
            tmpESF.PlaneVector.K = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData(sDP + "TheoPinVector.Z"))
            tmpESF.T1 = curCmd.GetToolkitData(sDP + "T1")
            tmpESF.T2 = curCmd.GetToolkitData(sDP + "T2")
            tmpESF.T3 = curCmd.GetToolkitData(sDP + "T3")

            ' Upper tolerances are read for every axis first. The slot block below then overrides
            ' some of them.
            tmpESF.DimAxis_X.UpTol = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData(sDP + "plusTol_X"))
            tmpESF.DimAxis_Y.UpTol = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData(sDP + "plusTol_Y"))
            tmpESF.DimAxis_Z.UpTol = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData(sDP + "plusTol_Z"))
            tmpESF.DimAxis_RT.UpTol = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData(sDP + "plusTol_RT"))
            tmpESF.DimAxis_D.UpTol = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData(sDP + "plusTol_D"))

            ' For a slot MP, the D tolerance read from plusTol_D is replaced by plusTol_W, and L
            ' is filled from plusTol_L. For any other MP, DimAxis_L keeps its default.
            If VerifyIf.IsVWSlot(tmpESF.MP) Then
                tmpESF.DimAxis_D.UpTol = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData(sDP + "plusTol_W"))
                tmpESF.DimAxis_L.UpTol = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData(sDP + "plusTol_L"))
            End If

            ' Lower tolerances follow the same pattern: minusTol_D is replaced by minusTol_W for
            ' slots, and L is read only for slots.
            tmpESF.DimAxis_X.LoTol = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData(sDP + "minusTol_X"))
            tmpESF.DimAxis_Y.LoTol = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData(sDP + "minusTol_Y"))
            tmpESF.DimAxis_Z.LoTol = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData(sDP + "minusTol_Z"))
            tmpESF.DimAxis_RT.LoTol = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData(sDP + "minusTol_RT"))
            tmpESF.DimAxis_D.LoTol = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData(sDP + "minusTol_D"))

            If VerifyIf.IsVWSlot(tmpESF.MP) Then
                tmpESF.DimAxis_D.LoTol = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData(sDP + "minusTol_W"))
                tmpESF.DimAxis_L.LoTol = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData(sDP + "minusTol_L"))
            End If

            tmpESF.IsDimensionX = Read_BooleanValueFromTKCommand(curCmd.GetToolkitData(sDP + "IsDimensionX"))
            tmpESF.IsDimensionY = Read_BooleanValueFromTKCommand(curCmd.GetToolkitData(sDP + "IsDimensionY"))
            tmpESF.IsDimensionZ = Read_BooleanValueFromTKCommand(curCmd.GetToolkitData(sDP + "IsDimensionZ"))
            tmpESF.IsDimensionRT = Read_BooleanValueFromTKCommand(curCmd.GetToolkitData(sDP + "IsDimensionRT"))

            tmpESF.IsDimensionD = Read_BooleanValueFromTKCommand(curCmd.GetToolkitData(sDP + "IsDimensionD"))
            ' The same slot override applies to the flags: IsDimensionD takes the W key, and
            ' IsDimensionL is set only for slots.
            If VerifyIf.IsVWSlot(tmpESF.MP) Then
                tmpESF.IsDimensionD = Read_BooleanValueFromTKCommand(curCmd.GetToolkitData(sDP + "IsDimensionW"))
                tmpESF.IsDimensionL = Read_BooleanValueFromTKCommand(curCmd.GetToolkitData(sDP + "IsDimensionL"))
            End If

            ' Symmetrical is a command-wide key, not prefixed by sDP.
            tmpESF.Symmetrical = Read_BooleanValueFromTKCommand(curCmd.GetToolkitData("Symmetrical"))

            ' Layer depends on the prefix and the symmetry flag. PPP1/PPP2 give "1" when
            ' symmetrical and "0" otherwise; any other prefix gives "33" or "32". For example, sDP
            ' "DP1" on a non-symmetrical command gets "32".
            If tmpESF.Symmetrical Then
                Select Case sDP
                    Case "PPP1", "PPP2"
                        tmpESF.Layer = "1"
                    Case Else
                        tmpESF.Layer = "33"

                End Select
            Else
                Select Case sDP
                    Case "PPP1", "PPP2"
                        tmpESF.Layer = "0"
                    Case Else
                        tmpESF.Layer = "32"
                End Select
            End If


            ' Assigned only after every read has succeeded, so an exception anywhere above leaves
            ' the result Nothing.
            curESF = tmpESF


        Catch ex As Exception
            ' The message names the command ID and the prefix, so the failing point can be found.
            Windows.MessageBox.Show(ex.Message + vbNewLine + vbNewLine + " - " + curCmd.ID + " - " + sDP, "Read_VWFeature(1)", Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Error)
        End Try
        Return curESF

    End Function

    ''' <summary>
    ''' Adds parent context on top of the two-argument overload. Parent may be Nothing, in which
    ''' case the parent-dependent fields are left unset.
    ''' </summary>
    Public Shared Function Read_VWFeature(sDP As String, curCmd As PCDLRN.Command, ByRef Parent As IVWFeature) As ClsVWFeature
        Dim curESF As ClsVWFeature = Nothing

        Try
            Dim sFeatureID As String = curCmd.GetToolkitData(sDP + "FeatureID")
            If String.IsNullOrEmpty(sFeatureID) Then
                Return Nothing
            ElseIf sFeatureID = "0" Then
                Return Nothing
            End If


            Dim bIsSkip As Boolean = Read_BooleanValueFromTKCommand(curCmd.GetToolkitData(sDP + "Skip"))
            ' All per-point fields come from the first overload. A Nothing result from it, for a
            ' missing ID or an error, ends here.
            Dim curVW As ClsVWFeature = Read_VWFeature(sDP, curCmd)
            If curVW Is Nothing Then Return Nothing

            ' An empty prefix reads relative-measure data from the command's unprefixed keys.
            ' "DP1" copies the parent's RMeas. Other prefixes keep RMeas as constructed.
            If String.IsNullOrEmpty(sDP) Then
                curVW.RMeas.ID = curCmd.GetToolkitData("RELATIVEMEASUREFEATURE")
                curVW.RMeas.IDX = curCmd.GetToolkitData("RELATIVEMEASUREFEATUREX")
                curVW.RMeas.IDY = curCmd.GetToolkitData("RELATIVEMEASUREFEATUREY")
                curVW.RMeas.IDZ = curCmd.GetToolkitData("RELATIVEMEASUREFEATUREZ")
                curVW.RMeas.Type = curCmd.GetToolkitData("RMEASTYPE")
            ElseIf sDP = "DP1" Then
                curVW.RMeas = Parent.RMeas
            End If

            ' IsToolkitCommand uses the same check that set IsVWMP in the first overload.
            curVW.IsToolkitCommand = VerifyIf.IsESFeatureForVW(curCmd)
            If Not Parent Is Nothing Then curVW.ToolkitCommandParentFeatureID = Parent.ID

            Dim parentVW As ClsVWFeatureBase = Nothing
            If Not Parent Is Nothing Then

                ' TryCast yields Nothing when the parent is not of that type, so ESFContourPoint
                ' is set only for VWContourPoint parents.
                parentVW = TryCast(Parent, ClsVWFeatureBase)
                curVW.ESFContourPoint = TryCast(Parent, VWContourPoint)
            End If

            If Not parentVW Is Nothing Then
                ' Only parents whose MP starts with "VWB" supply distances, read from unprefixed
                ' command keys. "VWBK" fills the three BK fields, with DP2DISTANCE going to the
                ' probing offset. Any other "VWB" code fills the four point-1/point-2 fields.
                If Not parentVW.MP Is Nothing AndAlso parentVW.MP.StartsWith("VWB") Then
                    Select Case parentVW.MP
                        Case "VWBK"
                            curVW.TELRILIN_DIST_PRE_PROBING_PT_BK = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData("PPP1DISTANCE"))
                            curVW.TELRILIN_DIST_FORM_PT_BK = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData("DP1DISTANCE"))
                            curVW.TELRILIN_OFFSET_PROBING_PT = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData("DP2DISTANCE"))

                        Case Else
                            curVW.TELRILIN_DIST_PRE_PROBING_PT1 = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData("PPP1DISTANCE"))
                            curVW.TELRILIN_DIST_PRE_PROBING_PT2 = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData("PPP2DISTANCE"))
                            curVW.TELRILIN_DIST_FORM_PT1 = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData("DP1DISTANCE"))
                            curVW.TELRILIN_DIST_FORM_PT2 = Read_DoubleValueFromTKCommand(curCmd.GetToolkitData("DP2DISTANCE"))

                    End Select
                End If

            End If


            ' The parent link is set last, after all reads that can throw.
            curVW.Parent = Parent
            curESF = curVW


        Catch ex As Exception
            Windows.MessageBox.Show(ex.Message + vbNewLine + vbNewLine + " - " + curCmd.ID + " - " + sDP, "Read_VWFeature(2)", Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Error)
        End Try
        Return curESF

    End Function

#Region " IVWFeature Members "
    ''' <summary>
    ''' Interface implementation. It ignores this instance's state and builds a new feature with the
    ''' shared i_CSVSettings currently in place; it returns Nothing on failure.
    ''' </summary>
    Public Function Create_FromCSVFeature(CSVFeature As ClsCSVFeature) As IVWFeature Implements IVWFeature.Create_FromCSVFeature
        Dim retVal As IVWFeature = Nothing

        Try
            retVal = ClsVWFeature.CreateFromCSVFeature(CSVFeature)
        Catch ex As Exception
            Windows.MessageBox.Show(ex.Message, "Create_FromCSVFeature", Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
        End Try


        Return retVal
    End Function

    ''' <summary>
    ''' Same as the interface method, but also attaches Parent when a feature was created.
    ''' </summary>
    Public Shared Function Create_FromCSVFeature(curCSV As ClsCSVFeature, Parent As Object) As ClsVWFeature
        Dim retVal As ClsVWFeature = Nothing

        Try

            retVal = ClsVWFeature.CreateFromCSVFeature(curCSV)
            If Not retVal Is Nothing Then retVal.Parent = Parent

        Catch ex As Exception
            Windows.MessageBox.Show(ex.Message, "Create_FromCSVFeature", Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
        End Try

        Return retVal

    End Function
#End Region ' IVWFeature Members

    ''' <summary>
    ''' Stores curSettings in the shared i_CSVSettings before building. The setting persists and
    ''' affects later calls to the other CSV overloads. A Nothing curCSV returns before the settings
    ''' change.
    ''' </summary>
    Public Shared Function CreateFromCSVFeature(curCSV As ClsCSVFeature, curSettings As oCSVSettings, Optional sDistance As String = "") As ClsVWFeature
        Dim retVal As ClsVWFeature = Nothing

        Try

            If curCSV Is Nothing Then Return Nothing
            i_CSVSettings = curSettings
            retVal = CreateFromCSVFeature(curCSV, sDistance)

        Catch ex As Exception
            Windows.MessageBox.Show(ex.Message, "CreateFromCSVFeature()", Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
        End Try

        Return retVal
    End Function

    ''' <summary>
    ''' Core CSV conversion. Fields not present in the CSV keep their constructor defaults.
    ''' sDistance, when given, overrides Distance.
    ''' </summary>
    Public Shared Function CreateFromCSVFeature(curCSV As ClsCSVFeature, Optional sDistance As String = "") As ClsVWFeature
        Dim retVal As ClsVWFeature = Nothing

        Try
            ' The new feature is constructed with whatever shared settings were last stored.
            Dim curVW As New ClsVWFeature(i_CSVSettings)

            curVW.CSVFeature = curCSV

            If Not String.IsNullOrWhiteSpace(sDistance) Then
                ' CDbl throws on non-numeric text. That is caught below, and the whole conversion
                ' returns Nothing.
                curVW.Distance = CDbl(sDistance)
            End If

            ' ThicknessToggle becomes 1 only when a thickness offset is present and the feature is
            ' marked for flipping.
            If Not String.IsNullOrWhiteSpace(curCSV.ThicknessOffset) Then
                curVW.ActlThickness = CDbl(curCSV.ThicknessOffset)
                If curCSV.IsMarkedForFlipVector Then
                    curVW.ThicknessToggle = 1
                End If
            End If

            curVW.RMeas.ID = curCSV.GetTELRILIN_MEASURE_REF()

            With curCSV


                curVW.ID = .CSVFeatureName
                ' ERule is the twelfth character (index 11) of the name. A name shorter than
                ' twelve characters throws, which makes the conversion return Nothing.
                curVW.ERule = .CSVFeatureName.Substring(11, 1)

                ' THEO and ACTL start from the same CSV coordinates and vector.
                curVW.THEO = New oPoint(.X, .Y, .Z, .I, .J, .K)
                curVW.ACTL = New oPoint(.X, .Y, .Z, .I, .J, .K)

                ' ReportVector always takes the unflipped components, even when THEO is flipped
                ' below.
                curVW.ReportVector.I = curCSV.IUnflipped
                curVW.ReportVector.J = curCSV.JUnflipped
                curVW.ReportVector.K = curCSV.KUnflipped

                ' Plane and slot vectors are taken only when all three components are present; a
                ' partial vector leaves the defaults untouched.
                If Not String.IsNullOrEmpty(.I2) AndAlso Not String.IsNullOrEmpty(.J2) AndAlso Not String.IsNullOrEmpty(.K2) Then
                    curVW.PlaneVector.I = curCSV.I2
                    curVW.PlaneVector.J = curCSV.J2
                    curVW.PlaneVector.K = curCSV.K2
                End If

                If Not String.IsNullOrEmpty(.I1) AndAlso Not String.IsNullOrEmpty(.J1) AndAlso Not String.IsNullOrEmpty(.K1) Then
                    curVW.SlotVectorTheo.I = curCSV.I1
                    curVW.SlotVectorTheo.J = curCSV.J1
                    curVW.SlotVectorTheo.K = curCSV.K1
                End If

                If Not String.IsNullOrEmpty(.Var1) Then
                    ' Rounds through a three-decimal string, e.g. "1.23456" becomes 1.235.
                    curVW.Var1 = CDbl(CDbl(.Var1).ToString("F3"))
                End If

                If Not String.IsNullOrEmpty(.Var2) Then
                    curVW.Var2 = CDbl(CDbl(.Var2).ToString("F3"))
                End If

                If curCSV.IsMarkedForFlipVector Then
                    Dim MessStrategyName As String = curCSV.GetMessStrategyName()

                    ' Only holes and the TELRILIN_AA strategy flip the nominal vector. For example,
                    ' unflipped (0, 0, 1) becomes (0, 0, -1). ACTL follows so both points match.
                    If curCSV.IsHole Or MessStrategyName = "TELRILIN_AA" Then
                        curVW.THEO.I = -curCSV.IUnflipped
                        curVW.THEO.J = -curCSV.JUnflipped
                        curVW.THEO.K = -curCSV.KUnflipped
                        curVW.ACTL = curVW.THEO
                    End If

                End If

                ' DimensionID and ID both come from the CSV feature name.
                curVW.DimensionID = .CSVFeatureName

                ' Layer is copied from the CSV, unlike the toolkit path, where it is derived from
                ' the prefix.
                curVW.Layer = .Layer


                If Not .TXT Is Nothing Then
                    ' TXT items are mapped by position to T1–T3; items past the third are ignored.
                    For cnt As Integer = 0 To .TXT.Items.Count - 1
                        Dim sTxt As String = .TXT.Items(cnt)
                        If sTxt Is "" Then Continue For
                        Select Case cnt
                            Case 0
                                curVW.T1 = sTxt
                            Case 1
                                curVW.T2 = sTxt
                            Case 2
                                curVW.T3 = sTxt
                        End Select

                    Next
                End If

                If Not .TG Is Nothing Then
                    ' Each tolerance type code sets one axis and its dimension flag: "10" X, "11"
                    ' Y, "12" Z, "13" L, "4" D, "2" RT. Unknown codes are ignored, and a repeated
                    ' code overwrites the earlier values.
                    For Each ct As CSV_TOL In .TG.TolItems

                        Select Case ct.Type
                            Case "10"
                                curVW.IsDimensionX = True
                                curVW.DimAxis_X.UpTol = ct.Upper
                                curVW.DimAxis_X.LoTol = ct.Lower

                            Case "11"
                                curVW.IsDimensionY = True
                                curVW.DimAxis_Y.UpTol = ct.Upper
                                curVW.DimAxis_Y.LoTol = ct.Lower

                            Case "12"
                                curVW.IsDimensionZ = True
                                curVW.DimAxis_Z.UpTol = ct.Upper
                                curVW.DimAxis_Z.LoTol = ct.Lower

                            Case "13"
                                curVW.IsDimensionL = True
                                curVW.DimAxis_L.UpTol = ct.Upper
                                curVW.DimAxis_L.LoTol = ct.Lower

                            Case "4"
                                curVW.IsDimensionD = True
                                curVW.DimAxis_D.UpTol = ct.Upper
                                curVW.DimAxis_D.LoTol = ct.Lower

                            Case "2"
                                curVW.IsDimensionRT = True
                                curVW.DimAxis_RT.UpTol = ct.Upper
                                curVW.DimAxis_RT.LoTol = ct.Lower

                        End Select
                    Next
                End If

            End With


            ' Reached only when every step above succeeded; otherwise Nothing is returned.
            retVal = curVW


        Catch ex As Exception
            Windows.MessageBox.Show(ex.Message, "VWFeature - CreateFromCSVFeature()", Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
        End Try

        Return retVal
    End Function

#End Region ' Methods

#End Region ' Public Interface

End Class
End Namespace
