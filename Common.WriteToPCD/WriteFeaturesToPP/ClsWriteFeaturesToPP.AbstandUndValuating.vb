' Writes distance dimensions and valuating commands into a PCDLRN part program, using tolerance
' and feature data read from CSV and OPR records. Schreibe_AbstandIXVIVAN picks the tolerance
' limits from the axis prefix and the Firma setting. It then sets the workplane, inserts a 2D or
' 3D distance dimension after the given command and returns the dimension's ID. The valuating subs
' resolve the part program IDs of the first two features of an OPR and write one of three things:
' a generic feature, a projected point with a distance, or an alignment with a quality criterion.
' Every method catches its own exceptions and shows them in a message box, so callers never see an
' exception.
Imports System.Math
Imports UCSInfoLib
Imports Common.CommonEnumerations
Imports Common.PCDWrapper
Imports Common.WriteToPCD.NS_WritePCDCommandsFromOPR
Imports Common.ProcessINSFile
Imports Common.ProcessThePPCommands
Imports Common.ProcessThePPCommands.SharedPattern

Imports CSVConverter
Imports Common.BAL
Imports Common.BasisKlassen
Imports Common.WriteToPCD.WriteAusrichtungNS
Imports Common.WriteToPCD.WriteUCS_and_NCS



Namespace WriteFeaturesToPP
Partial Public Class ClsWriteFeaturesToPP

    ''' <summary>
    ''' Returns the new dimension's ID, or an empty string when no CSV tolerance is found or an
    ''' error occurs. cmd is ByRef and, once the dimension is added, points to that new command, so
    ''' the caller's next insert goes after it. sType2D3D must be "2D" or "3D". sAxis is matched
    ''' only against "XAXIS", "YAXIS", "ZAXIS" and "NONE".
    ''' </summary>
    Public Shared Function Schreibe_AbstandIXVIVAN(ByRef cmd As PCDLRN.Command,
                                               sAxisPrefix As String,
                                               sRefFeat1 As String,
                                               sRefFeat2 As String,
                                               curCSVFeature As ClsCSVFeature,
                                               sType2D3D As String,
                                               Optional sAxis As String = "NONE") As String
        ' Set first so that the Catch path, which only shows a message, still leaves the function
        ' result empty.
        Schreibe_AbstandIXVIVAN = String.Empty
        Try


            ' These defaults are written only when at least one of the two limits comes from the
            ' CSV data; if neither does, the method returns before writing anything.
            Dim sUpper As String = "5.0"
            Dim sLower As String = "-5.0"

            Dim sDim As String = sAxisPrefix & curCSVFeature.CSVFeatureName
            Dim sMinCSVToleranceValue As String = String.Empty
            Dim sMaxCSVToleranceValue As String = String.Empty
            Select Case curCSVFeature.CSVSettings.Firma
                Case ENUM_COMPANIES.IXVIVAN
                    ' For IXVIVAN the dimension name also gets the label indicator in front. For
                    ' every other company the name stays prefix plus feature name, for example
                    ' "X_" and "P12" give "X_P12".
                    sDim = SharedStrings.IXVIVANIppFeatureLabelIndicator & sAxisPrefix & curCSVFeature.CSVFeatureName
            End Select

            ' Each axis prefix reads its own limits. For Evlelix they come from a TolItems entry
            ' found by a type code, and for IXVIVAN from a pair of ImportDictionary keys. Any
            ' other prefix or Firma value leaves both limits empty.
            Select Case sAxisPrefix
                Case "X_"
                    Select Case curCSVFeature.CSVSettings.Firma
                        Case ENUM_COMPANIES.Evlelix
                            ' TG and TolItems are both checked, so a feature without tolerance
                            ' data keeps empty limits instead of throwing. A FindByType result of
                            ' Nothing has the same effect.
                            If Not curCSVFeature.TG Is Nothing AndAlso Not curCSVFeature.TG.TolItems Is Nothing Then
                                Dim tmpTolItem As ProcessINSFile.ProcessINSFile.CSV_TOL = curCSVFeature.TG.TolItems.FindByType("10")
                                If Not tmpTolItem Is Nothing Then
                                    sMinCSVToleranceValue = tmpTolItem.Lower
                                    sMaxCSVToleranceValue = tmpTolItem.Upper
                                End If
                            End If
                        Case ENUM_COMPANIES.IXVIVAN
                            ' IXVIVAN uses TolCharacteristic2, 3 and 4 for X, Y and Z,
                            ' TolCharacteristic1 for 3D and TolCharacteristic5 for DA.
                            sMinCSVToleranceValue = curCSVFeature.ImportDictionary("TolCharacteristic2.LowerToleranceValue")
                            sMaxCSVToleranceValue = curCSVFeature.ImportDictionary("TolCharacteristic2.UpperToleranceValue")
                    End Select


                Case "Y_"
                    Select Case curCSVFeature.CSVSettings.Firma
                        Case ENUM_COMPANIES.Evlelix
                            If Not curCSVFeature.TG Is Nothing AndAlso Not curCSVFeature.TG.TolItems Is Nothing Then
                                Dim tmpTolItem As ProcessINSFile.ProcessINSFile.CSV_TOL = curCSVFeature.TG.TolItems.FindByType("11")
                                If Not tmpTolItem Is Nothing Then
                                    sMinCSVToleranceValue = tmpTolItem.Lower
                                    sMaxCSVToleranceValue = tmpTolItem.Upper
                                End If
                            End If
                        Case ENUM_COMPANIES.IXVIVAN
                            sMinCSVToleranceValue = curCSVFeature.ImportDictionary("TolCharacteristic3.LowerToleranceValue")
                            sMaxCSVToleranceValue = curCSVFeature.ImportDictionary("TolCharacteristic3.UpperToleranceValue")
                    End Select
                Case "Z_"
                    Select Case curCSVFeature.CSVSettings.Firma
                        Case ENUM_COMPANIES.Evlelix
                            If Not curCSVFeature.TG Is Nothing AndAlso Not curCSVFeature.TG.TolItems Is Nothing Then
                                Dim tmpTolItem As ProcessINSFile.ProcessINSFile.CSV_TOL = curCSVFeature.TG.TolItems.FindByType("12")
                                If Not tmpTolItem Is Nothing Then
                                    sMinCSVToleranceValue = tmpTolItem.Lower
                                    sMaxCSVToleranceValue = tmpTolItem.Upper
                                End If
                            End If
                        Case ENUM_COMPANIES.IXVIVAN
                            sMinCSVToleranceValue = curCSVFeature.ImportDictionary("TolCharacteristic4.LowerToleranceValue")
                            sMaxCSVToleranceValue = curCSVFeature.ImportDictionary("TolCharacteristic4.UpperToleranceValue")
                    End Select
                Case "3D_"

                    Select Case curCSVFeature.CSVSettings.Firma
                        Case ENUM_COMPANIES.Evlelix
                            If Not curCSVFeature.TG Is Nothing AndAlso Not curCSVFeature.TG.TolItems Is Nothing Then
                                Dim tmpTolItem As ProcessINSFile.ProcessINSFile.CSV_TOL = curCSVFeature.TG.TolItems.FindByType("4")
                                If Not tmpTolItem Is Nothing Then
                                    sMinCSVToleranceValue = tmpTolItem.Lower
                                    sMaxCSVToleranceValue = tmpTolItem.Upper
                                End If
                            End If
                        Case ENUM_COMPANIES.IXVIVAN
                            sMinCSVToleranceValue = curCSVFeature.ImportDictionary("TolCharacteristic1.LowerToleranceValue")
                            sMaxCSVToleranceValue = curCSVFeature.ImportDictionary("TolCharacteristic1.UpperToleranceValue")
                    End Select

                ' DA_ is only filled for IXVIVAN, so for other companies a DA_ call writes
                ' nothing.
                Case "DA_"
                    Select Case curCSVFeature.CSVSettings.Firma
                        Case ENUM_COMPANIES.IXVIVAN
                            sMinCSVToleranceValue = curCSVFeature.ImportDictionary("TolCharacteristic5.LowerToleranceValue")
                            sMaxCSVToleranceValue = curCSVFeature.ImportDictionary("TolCharacteristic5.UpperToleranceValue")

                    End Select

            End Select
            ' Each limit is taken on its own. For example, a found lower limit "-0,2" with no
            ' upper limit gives sLower "-0.2" while sUpper stays "5.0". Commas become dots, so
            ' "0,15" is written as "0.15".
            Dim bSetToleranzFields As Boolean = False
            If Not String.IsNullOrEmpty(sMinCSVToleranceValue) Then
                sLower = sMinCSVToleranceValue.Replace(","c, "."c)
                bSetToleranzFields = True
            End If
            If Not String.IsNullOrEmpty(sMaxCSVToleranceValue) Then
                sUpper = sMaxCSVToleranceValue.Replace(","c, "."c)
                bSetToleranzFields = True
            End If
            ' Without any CSV limit, no workplane or dimension is written and cmd is left pointing
            ' at the command the caller passed in.
            If Not bSetToleranzFields Then
                Return String.Empty
            End If

            ' The workplane command is written after cmd and before the dimension, with the
            ' feature's arm assignment. "3D_" and "DA_" match none of these cases, so no workplane
            ' command is written for them.
            Select Case sAxisPrefix
                Case "X_", "XY_"
                    Schreibe_ActiveWorkplane(cmd, PCDLRN.ENUM_AXIS_TYPE.PCDAT_XWORKPLANE, curCSVFeature.ArmAssignment)
                Case "Y_", "YZ_"
                    Schreibe_ActiveWorkplane(cmd, PCDLRN.ENUM_AXIS_TYPE.PCDAT_YWORKPLANE, curCSVFeature.ArmAssignment)
                Case "Z_", "ZX_"
                    Schreibe_ActiveWorkplane(cmd, PCDLRN.ENUM_AXIS_TYPE.PCDAT_ZWORKPLANE, curCSVFeature.ArmAssignment)
            End Select

            ' Soll der Abstand in 2D oder in 3D sein ?
            Dim pcdCmds1 As PCDLRN.Commands = cmd.Parent
            ' The dimension is added through the Commands collection that owns cmd and replaces
            ' cmd. Any other sType2D3D throws, ends in the Catch and yields an empty result.
            Select Case sType2D3D
                Case "2D"
                    cmd = pcdCmds1.Add(PCDLRN.OBTYPE.PCDOB_DIMENSION_2DIST, True)
                    Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                Case "3D"
                    cmd = pcdCmds1.Add(PCDLRN.OBTYPE.PCDOB_DIMENSION_DIST, True)
                    Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                Case Else
                    Throw New Exception("Unknown sType2D3D: " & sType2D3D)
            End Select

            cmd.Marked = True
            Dim pcdCMD1 As PCDLRN.DimensionCmd = cmd.DimensionCommand
            ' Any sAxis value other than these four leaves the axis the new command was created
            ' with.
            Select Case sAxis
                Case "XAXIS"
                    pcdCMD1.AXIS = PCDLRN.ENUM_DIM_AXISTYPE.PCDENUM_DIMAXIS_XAXIS
                Case "YAXIS"
                    pcdCMD1.AXIS = PCDLRN.ENUM_DIM_AXISTYPE.PCDENUM_DIMAXIS_YAXIS
                Case "ZAXIS"
                    pcdCMD1.AXIS = PCDLRN.ENUM_DIM_AXISTYPE.PCDENUM_DIMAXIS_ZAXIS
                Case "NONE"
                    pcdCMD1.AXIS = PCDLRN.ENUM_DIM_AXISTYPE.PCDENUM_DIMAXIS_NONE
            End Select
            pcdCmds1.Item(sDim)
            ' Field 0 of the name field gets the dimension name built above. Reference fields 1
            ' and 2 take the two features the distance is measured between, in that order.
            cmd.PutText(sDim, PCDLRN.ENUM_FIELD_TYPES.PCDLRN_STR, 0)
            cmd.SetExpression(sRefFeat1, PCDLRN.ENUM_FIELD_TYPES.PCDLRN_REF_ID, 1)
            cmd.SetExpression(sRefFeat2, PCDLRN.ENUM_FIELD_TYPES.PCDLRN_REF_ID, 2)
            ' psitiv Richtung Element 2 
            cmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.PCDLRN_UI_TOG7, 0)

            ' Setzen die zulässigen Punkteigeren Elemente
            cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.PCDLRN_UI_TOG8, 0)
            cmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.PCDLRN_UI_TOG9, 0)

            cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.PCDLRN_UI_TOG1, 0)
            cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.PCDLRN_UI_TOG2, 0)
            cmd.SetToggleString(4, PCDLRN.ENUM_FIELD_TYPES.PCDLRN_UI_TOG4, 0)
            ' Setzen Einheit auf milimeter
            cmd.PutText("M", PCDLRN.ENUM_FIELD_TYPES.PCDLRN_STR4, 0)

            ' Setzen die Toleranz
            cmd.PutText(sUpper, PCDLRN.ENUM_FIELD_TYPES.PCDLRN_PLUSTOL, 0)
            cmd.PutText(sLower, PCDLRN.ENUM_FIELD_TYPES.PCDLRN_MINUSTOL, 0)

            ' The ID is read back from the command, not taken from sDim.
            Schreibe_AbstandIXVIVAN = cmd.ID

        Catch ex As Exception
            ' The error is shown, not rethrown. The caller continues with an empty return value,
            ' and cmd may already point at the new dimension.
            MessageBox.Show(ex.Message, "ClsWriteFeaturesToPP - Schreibe_AbstandIXVIVAN", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Function

#Region "Valuating commands"

    ''' <summary>
    ''' Uses the first two features in execution order without checking the count. Feature 1's ID is
    ''' passed before feature 0's to Schreibe_GenericFeatureForVA, and the matching quality
    ''' criterion is then written with its output off.
    ''' </summary>
    Public Shared Sub Schreibe_VA_AlsGenericFeature(ByRef cmd As PCDLRN.Command,
                                                    curOPR As ProcessINSFile.ProcessINSFile.CSV_OPR)
        Try

            Dim curCSVOriginalFeature As ClsCSVFeature = curOPR.CSVFeature
            Dim pcdCmds As PCDLRN.Commands = cmd.Parent

            ' A missing CSV feature stops the sub before any command is written, and the message
            ' names the OPR.
            If curCSVOriginalFeature Is Nothing Then
                Throw New Exception("Can't find CSV feature: '" & curOPR.Name & "'")
            End If

            Dim sIDRefFeature1 As String = String.Empty
            Dim sIDRefFeature2 As String = String.Empty
            Dim sRefFeatureIGEOSId As String = String.Empty
            Dim oClsWritePCDCommandsFromOPR As New ClsWritePCDCommandsFromOPR(curOPR, m_AsyncWorker)
            ' Here IDs come from IDFullNameInPP with the Commands collection of cmd. Schreibe_VE
            ' and Schreibe_VH call it without arguments, and Schreibe_VB uses
            ' Get_CurrentIDFromPartProgram.
            sIDRefFeature1 = (curOPR.FeatureInExecutionOrder(0)).IDFullNameInPP(pcdCmds)
            sIDRefFeature2 = (curOPR.FeatureInExecutionOrder(1)).IDFullNameInPP(pcdCmds)


            oClsWritePCDCommandsFromOPR.Schreibe_GenericFeatureForVA(cmd, sIDRefFeature2, sIDRefFeature1, 1)
            ' Qualitätskriterien setzen
            ' Es gibt pro GE-Dimension nur jeweils ein Qualitätskriterium
            Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, curCSVOriginalFeature, Nothing,
                                                                 PCDLRN.ENUM_DIM_OUTPUTTYPE.PCDENUM_DIMOUT_OFF, Nothing)


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Schreibe_VA_AlsGenericFeature", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Sub
    ''' <summary>
    ''' Only OPRs with exactly two features in execution order are handled. Any other count throws
    ''' and is reported in the message box, with the count appended.
    ''' </summary>
    Public Shared Sub Schreibe_VB(ByRef cmd As PCDLRN.Command,
                                  curOPR As ProcessINSFile.ProcessINSFile.CSV_OPR)
        Try

            Dim curCSVOriginalFeature As ClsCSVFeature = curOPR.CSVFeature
            Dim pcdCmds As PCDLRN.Commands = cmd.Parent

            If curCSVOriginalFeature Is Nothing Then
                Throw New Exception("Can't find CSV feature: '" & curOPR.Name & "'")
            End If

            Dim sIDRefFeature1, sIDRefFeature2, sRefFeatureIGEOSId As String
            sIDRefFeature1 = String.Empty
            sIDRefFeature2 = String.Empty
            sRefFeatureIGEOSId = String.Empty
            Dim oClsWritePCDCommandsFromOPR As ClsWritePCDCommandsFromOPR
            oClsWritePCDCommandsFromOPR = Nothing

            Select Case curOPR.FeatureInExecutionOrder.Count
                Case 2
                    oClsWritePCDCommandsFromOPR = New ClsWritePCDCommandsFromOPR(curOPR, m_AsyncWorker)
                    ' The order is swapped: feature 1 becomes ref1 and feature 0 becomes ref2.
                    ' Ref2 is passed first to the projected point and is used again as the second
                    ' reference of the distance.
                    sIDRefFeature1 = curOPR.FeatureInExecutionOrder(1).Get_CurrentIDFromPartProgram(pcdCmds)
                    sIDRefFeature2 = curOPR.FeatureInExecutionOrder(0).Get_CurrentIDFromPartProgram(pcdCmds)

                    ' An OPR whose name lacks "_VB" writes nothing, although both IDs have already
                    ' been resolved.
                    If curOPR.Name.Contains("_VB") Then
                        Dim cmd1 As PCDLRN.Command = Nothing
                        Dim sNameIppFeature As String = "PP_" & curOPR.Name
                        ' The projected point is named "PP_" plus the OPR name. Schreibe_Abstand
                        ' then gets the OPR name, the point's ID and feature 0's ID, as a "3D"
                        ' distance with axis "NONE".
                        cmd1 = oClsWritePCDCommandsFromOPR.Schreibe_ProjezierterPunkt(cmd, sNameIppFeature, sIDRefFeature2, sIDRefFeature1)
                        Schreibe_Abstand(cmd1, curOPR.Name, cmd1.ID, sIDRefFeature2, curOPR.CSVFeature, "3D", "NONE")
                    End If
                Case Else
                    Throw New Exception("Not yet supported :  " & curOPR.FeatureInExecutionOrder.Count)

            End Select


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Schreibe_VB", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Sub

    ''' <summary>
    ''' For an OPR named with "_VE" and exactly two features, writes an alignment, then the quality
    ''' criterion, then recalls "WKS". This order means the criterion is written while the VE
    ''' alignment is active.
    ''' </summary>
    Public Shared Sub Schreibe_VE(ByRef cmd As PCDLRN.Command,
                                  curOPR As ProcessINSFile.ProcessINSFile.CSV_OPR)
        Try

            Dim curCSVOriginalFeature As ClsCSVFeature = curOPR.CSVFeature
            Dim pcdCmds As PCDLRN.Commands = cmd.Parent

            If curCSVOriginalFeature Is Nothing Then
                Throw New Exception("Can't find CSV feature: '" & curOPR.Name & "'")
            End If

            Dim sIDRefFeature1, sIDRefFeature2, sRefFeatureIGEOSId As String
            sIDRefFeature1 = String.Empty
            sIDRefFeature2 = String.Empty
            sRefFeatureIGEOSId = String.Empty
            Dim oClsWritePCDCommandsFromOPR As ClsWritePCDCommandsFromOPR
            oClsWritePCDCommandsFromOPR = Nothing

            Select Case curOPR.FeatureInExecutionOrder.Count
                Case 2
                    oClsWritePCDCommandsFromOPR = New ClsWritePCDCommandsFromOPR(curOPR, m_AsyncWorker)
                    sIDRefFeature1 = curOPR.FeatureInExecutionOrder(1).IDFullNameInPP
                    sIDRefFeature2 = curOPR.FeatureInExecutionOrder(0).IDFullNameInPP
                    If curOPR.Name.Contains("_VE") Then
                        Schreibe_AlignmentForVE(cmd, curOPR)

                        ' Merken des ID gewünschten Qualitätskriteriusm
                        Dim vwFeatureQK As New ClsVWFeature()
                        Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, curOPR.CSVFeature,
                                                                             vwFeatureQK, PCDLRN.ENUM_DIM_OUTPUTTYPE.PCDENUM_DIMOUT_OFF, Nothing)

                        vwFeatureQK.ChangeManagerLocationDimensionCommand.DIMENSION_START_LOCATION.ID = curOPR.Name

                        ' Recalls the alignment named "WKS" after the criterion, so commands
                        ' written later are not placed under the VE alignment.
                        Schreibe_RecallAlignmentInternal(cmd, "WKS", curOPR.CSVFeature)

                    End If
                Case Else
                    Throw New Exception("Not yet supported :  " & curOPR.FeatureInExecutionOrder.Count)

            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Schreibe_VE", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Sub

    ''' <summary>
    ''' Handles exactly two features, using their full IDs in the part program. It writes only when
    ''' the OPR name contains "_VH".
    ''' </summary>
    Public Shared Sub Schreibe_VH(ByRef cmd As PCDLRN.Command,
                                  curOPR As ProcessINSFile.ProcessINSFile.CSV_OPR)
        Try

            Dim curCSVOriginalFeature As ClsCSVFeature = curOPR.CSVFeature
            Dim pcdCmds As PCDLRN.Commands = cmd.Parent

            If curCSVOriginalFeature Is Nothing Then
                Throw New Exception("Can't find CSV feature: '" & curOPR.Name & "'")
            End If

            Dim sIDRefFeature1, sIDRefFeature2, sRefFeatureIGEOSId As String
            sIDRefFeature1 = String.Empty
            sIDRefFeature2 = String.Empty
            sRefFeatureIGEOSId = String.Empty
            Dim oClsWritePCDCommandsFromOPR As ClsWritePCDCommandsFromOPR
            oClsWritePCDCommandsFromOPR = Nothing

            Select Case curOPR.FeatureInExecutionOrder.Count
                Case 2
                    oClsWritePCDCommandsFromOPR = New ClsWritePCDCommandsFromOPR(curOPR, m_AsyncWorker)
                    sIDRefFeature1 = curOPR.FeatureInExecutionOrder(1).IDFullNameInPP
                    sIDRefFeature2 = curOPR.FeatureInExecutionOrder(0).IDFullNameInPP

                    ' An OPR whose name lacks "_VH" writes nothing.
                    If curOPR.Name.Contains("_VH") Then
                        Dim cmd1 As PCDLRN.Command = Nothing
                        ' Unlike Schreibe_VB, the projected point is named "PP_" plus feature 0's
                        ' full ID rather than the OPR name. The distance then runs, named by the
                        ' OPR, between the point's ID and feature 0.
                        cmd1 = oClsWritePCDCommandsFromOPR.Schreibe_ProjezierterPunkt(cmd, "PP_" & sIDRefFeature2, sIDRefFeature2, sIDRefFeature1)
                        Schreibe_Abstand(cmd1, curOPR.Name, cmd1.ID, sIDRefFeature2, curOPR.CSVFeature, "3D", "NONE")
                    End If
                Case Else
                    Throw New Exception("Not yet supported :  " & curOPR.FeatureInExecutionOrder.Count)

            End Select


        Catch ex As Exception
            ' As in the other subs, the error is only shown. Any projected point already added
            ' stays in the part program.
            MessageBox.Show(ex.Message, "Schreibe_VH", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Sub
#End Region

End Class
End Namespace
