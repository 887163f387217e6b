' Turns inspection operations and features that have already been read in into PCDLRN commands
' inside the open part program. Each writer receives a command, inserts new commands after it and
' often hands a new cursor command back through a ByRef argument or its return value, so the
' caller can keep appending in order. Two counting helpers total the features of a set or
' operation that will be written. The shared writers dispatch on the number of features in an
' operation, on its name or type and on the company setting. They pass the actual command building
' to ClsWritePCDCommandsFromOPR, ClsWritePCDCommandsFromCSVFeature and Schreibe_DMISLikeToPP.
Imports Common.BasisKlassen
Imports Common.CommonEnumerations
Imports Common.Localization
Imports Common.Math
Imports Common.ProcessINSFile.ProcessINSFile.VerifyIf
Imports Common.WriteToPCD.NS_WritePCDCommandsFromCSVFeature
Imports Common.WriteToPCD.NS_WritePCDCommandsFromOPR
Imports System.Windows.Forms
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.ProcessINSFile.ProcessINSFile.PositionCursor

Namespace WriteFeaturesToPP
    Partial Public Class ClsWriteFeaturesToPP


        ' 20160218
        Public Function SchreibeDieHilfsElementFürDieRMEASMessungen(ByVal curCmd As PCDLRN.Command, ByVal curEl As PMPFeature, ByVal nextEl As PMPFeature, bDualArm As Boolean) As PCDLRN.Command
            ' Builds a chain of four hidden helper commands of object type 641, named H1_, H2_,
            ' H3_ and H4_. For curEl.ID "P10" and nextEl.ID "P11" the names are H1_P10, H2_P11,
            ' H3_P10 and H4_P11. Each one is inserted after the one before it, and the last one is
            ' returned so the caller can keep appending after it. On any exception a message is
            ' shown and Nothing is returned.
            Try
                ' Uses the class-level cmds collection, so curCmd must belong to it for the
                ' insertion point to take effect.
                cmds.InsertionPointAfter(curCmd)

                Dim newhfCmd = cmds.Add(CType(641, PCDLRN.OBTYPE), True)
                newhfCmd.Marked = True
                newhfCmd.ID = "H1_" & curEl.ID
                newhfCmd.ShowIDOnCad = False

                newhfCmd.SetMasterArm()
                ' The arm choice is taken from curEl.YVal for all four helpers, including the two
                ' placed at nextEl. This keeps the whole chain on one arm. With bDualArm False
                ' every helper stays on the master arm.
                If (curEl.YVal > 0) And bDualArm Then newhfCmd.SetSlaveArm()

                Dim newfeat = newhfCmd.FeatureCommand
                ' H1 and H2 are the only helpers that get PermHits and Spacer of 3. H3 and H4 keep
                ' the defaults of the new command.
                newhfCmd.SetToggleString(1, CType(43, PCDLRN.ENUM_FIELD_TYPES), 0)
                newfeat.PutVector(CType(1, PCDLRN.FVECTOR_TYPES), CType(100, PCDLRN.FDATA_DATASET), curEl.XVec, curEl.YVec, curEl.ZVec)
                newfeat.PutPoint(CType(0, PCDLRN.FPOINT_TYPES), CType(100, PCDLRN.FDATA_DATASET), curEl.XVal, curEl.YVal, curEl.ZVal)
                newfeat.PermHits = 3
                newfeat.Spacer = 3

                cmds.InsertionPointAfter(newhfCmd)
                newhfCmd = cmds.Add(CType(641, PCDLRN.OBTYPE), True)
                newhfCmd.Marked = True
                newhfCmd.ID = "H2_" & nextEl.ID
                newhfCmd.ShowIDOnCad = False
                newhfCmd.SetMasterArm()
                If (curEl.YVal > 0) And bDualArm Then newhfCmd.SetSlaveArm()

                newfeat = newhfCmd.FeatureCommand
                newhfCmd.SetToggleString(1, CType(43, PCDLRN.ENUM_FIELD_TYPES), 0)
                newfeat.PutVector(CType(1, PCDLRN.FVECTOR_TYPES), CType(100, PCDLRN.FDATA_DATASET), nextEl.XVec, nextEl.YVec, nextEl.ZVec)
                newfeat.PutPoint(CType(0, PCDLRN.FPOINT_TYPES), CType(100, PCDLRN.FDATA_DATASET), nextEl.XVal, nextEl.YVal, nextEl.ZVal)
                newfeat.PermHits = 3
                newfeat.Spacer = 3

                ' Fields 524 to 526 of H2 are filled with the ID of H1. This ties H2 to the helper
                ' just written, and H3 and H4 repeat the same link to their predecessor.
                newhfCmd.PutText("H1_" & curEl.ID, CType(524, PCDLRN.ENUM_FIELD_TYPES), 0)
                newhfCmd.PutText("H1_" & curEl.ID, CType(525, PCDLRN.ENUM_FIELD_TYPES), 0)
                newhfCmd.PutText("H1_" & curEl.ID, CType(526, PCDLRN.ENUM_FIELD_TYPES), 0)
                newhfCmd.ReDraw()
                '###3

                cmds.InsertionPointAfter(newhfCmd)
                newhfCmd = cmds.Add(CType(641, PCDLRN.OBTYPE), True)
                newhfCmd.Marked = True
                newhfCmd.ID = "H3_" & curEl.ID
                newhfCmd.ShowIDOnCad = False

                newhfCmd.SetMasterArm()
                If (curEl.YVal > 0) And bDualArm Then newhfCmd.SetSlaveArm()

                newfeat = newhfCmd.FeatureCommand
                newhfCmd.SetToggleString(1, CType(43, PCDLRN.ENUM_FIELD_TYPES), 0)
                newfeat.PutVector(CType(1, PCDLRN.FVECTOR_TYPES), CType(100, PCDLRN.FDATA_DATASET), curEl.XVec, curEl.YVec, curEl.ZVec)
                newfeat.PutPoint(CType(0, PCDLRN.FPOINT_TYPES), CType(100, PCDLRN.FDATA_DATASET), curEl.XVal, curEl.YVal, curEl.ZVal)

                newhfCmd.PutText("H2_" & nextEl.ID, CType(524, PCDLRN.ENUM_FIELD_TYPES), 0)
                newhfCmd.PutText("H2_" & nextEl.ID, CType(525, PCDLRN.ENUM_FIELD_TYPES), 0)
                newhfCmd.PutText("H2_" & nextEl.ID, CType(526, PCDLRN.ENUM_FIELD_TYPES), 0)
                newhfCmd.ReDraw()

                ' The vector of H3 is given as expressions on H1's I, J and K instead of fixed
                ' numbers. H3 therefore sits at curEl's position but follows whatever direction H1
                ' has at run time.
                newhfCmd.SetExpression("H1_" & curEl.ID & ".I", CType(31, PCDLRN.ENUM_FIELD_TYPES), 0)
                newhfCmd.SetExpression("H1_" & curEl.ID & ".J", CType(32, PCDLRN.ENUM_FIELD_TYPES), 0)
                newhfCmd.SetExpression("H1_" & curEl.ID & ".K", CType(33, PCDLRN.ENUM_FIELD_TYPES), 0)
                '##########

                cmds.InsertionPointAfter(newhfCmd)
                newhfCmd = cmds.Add(CType(641, PCDLRN.OBTYPE), True)
                newhfCmd.Marked = True
                newhfCmd.ID = "H4_" & nextEl.ID
                newhfCmd.ShowIDOnCad = False

                newhfCmd.SetMasterArm()
                If (curEl.YVal > 0) And bDualArm Then newhfCmd.SetSlaveArm()

                newfeat = newhfCmd.FeatureCommand
                newhfCmd.SetToggleString(1, CType(43, PCDLRN.ENUM_FIELD_TYPES), 0)
                newfeat.PutVector(CType(1, PCDLRN.FVECTOR_TYPES), CType(100, PCDLRN.FDATA_DATASET), nextEl.XVec, nextEl.YVec, nextEl.ZVec)
                newfeat.PutPoint(CType(0, PCDLRN.FPOINT_TYPES), CType(100, PCDLRN.FDATA_DATASET), nextEl.XVal, nextEl.YVal, nextEl.ZVal)


                newhfCmd.PutText("H3_" & curEl.ID, CType(524, PCDLRN.ENUM_FIELD_TYPES), 0)
                newhfCmd.PutText("H3_" & curEl.ID, CType(525, PCDLRN.ENUM_FIELD_TYPES), 0)
                newhfCmd.PutText("H3_" & curEl.ID, CType(526, PCDLRN.ENUM_FIELD_TYPES), 0)
                newhfCmd.ReDraw()

                ' In the same way H4 takes its vector from H2 by expression. H2 must keep its name
                ' for these references to resolve.
                newhfCmd.SetExpression("H2_" & nextEl.ID & ".I", CType(31, PCDLRN.ENUM_FIELD_TYPES), 0)
                newhfCmd.SetExpression("H2_" & nextEl.ID & ".J", CType(32, PCDLRN.ENUM_FIELD_TYPES), 0)
                newhfCmd.SetExpression("H2_" & nextEl.ID & ".K", CType(33, PCDLRN.ENUM_FIELD_TYPES), 0)

                Return newhfCmd
            Catch ex As Exception
                GenericExeptionMessage(ex, "SchreibeDieHilfsElementFürDieRMEASMessungen")
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Returns 0 at once when the set has no marked features to write. Otherwise operations add
        ''' their own count and free-standing features add 1 each only when marked. Example: one
        ''' operation of 5 features plus 2 marked and 1 unmarked free-standing feature gives 7. On
        ''' an exception the count reached so far is returned.
        ''' </summary>
        Private Function CountAllFeaturesInSet(ByVal curSET As CSV_SET) As Integer
            Dim iAnzahlFeaturesInSET As Integer = 0

            Try
                If HasSETMarkedFeaturesToWrite(curSET) Then

                    For Each ELcur In curSET.OperationsOrFeatures
                        ' Dispatch is by the full type name as text, so renaming or moving either
                        ' class silently drops its elements from the count. Any other element type
                        ' falls to Case Else and is not counted.
                        Select Case ELcur.GetType.FullName
                            Case "Common.ProcessINSFile.ProcessINSFile.CSV_OPR"
                                Dim curOPR = TryCast(ELcur, CSV_OPR)
                                iAnzahlFeaturesInSET += CountAllFeaturesInOPR(curOPR)

                            Case "Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature"
                                Dim curFreestandingFeat = CType(ELcur, ClsCSVFeature)
                                If curFreestandingFeat.IsMarkedForWriteIt Then
                                    iAnzahlFeaturesInSET += 1
                                End If

                            Case Else
                        End Select
                    Next
                End If


            Catch ex As Exception
                GenericExeptionMessage(ex, "CountAllFeaturesInSet")
            End Try

            Return iAnzahlFeaturesInSET
        End Function

        ''' <summary>
        ''' Once the operation has marked features, its whole Features list is counted, not just the
        ''' marked ones. An exception leaves the count at 0.
        ''' </summary>
        Private Function CountAllFeaturesInOPR(ByVal curOPR As CSV_OPR) As Integer
            Dim iAnzahlFeaturesInOPR As Integer = 0

            Try
                If HasOPRMarkedFeaturesToWrite(curOPR) Then
                    Select Case curOPR.OperationType
                        ' A TELRILIN_EDGE operation counts its pairs instead of its features. With
                        ' Pairs set to Nothing its count stays 0.
                        Case "TELRILIN_EDGE"
                            If Not curOPR.Pairs Is Nothing Then
                                If curOPR.Pairs.Count > -1 Then
                                    iAnzahlFeaturesInOPR = curOPR.Pairs.Count
                                    Exit Select
                                End If
                            End If

                        Case Else
                            ' For a TELRILIN_EDGE operation with Pairs set to Nothing, the Select
                            ' ends without reaching this branch, so nothing is counted.
                            iAnzahlFeaturesInOPR = curOPR.Features.Count
                    End Select

                End If

            Catch ex As Exception
                GenericExeptionMessage(ex, "CountAllFeaturesInOPR")
            End Try

            Return iAnzahlFeaturesInOPR
        End Function

        ''' <param name="sRmeas">The RMEAS variable of the former feature. Being updated to the current feature</param>
        Public Shared Sub SchreibeAutoSurfaceFeatureForVWContourPoint(ByRef cmd As PCDLRN.Command,
                                                                      ByRef sRmeas As String,
                                                                      curPair As oPair,
                                                                      ByVal ArmAssignment As ENUM_ARMASSIGNMENT)
            ' Writes one feature of the pair as an auto vector feature and attaches its quality
            ' criterion. The new command is returned through cmd. Errors are only shown in a
            ' message box, and sRmeas and the counter are then left as they were before the
            ' failing step.
            Try
                Dim cmds = cmd.Parent
                cmds.InsertionPointAfter(cmd)
                ' The object type and arm assignment are stored on the CSV feature itself before
                ' writing, because the shared writer reads them from there.
                curPair.CSVFeature.PCDFeatureFeatureType = CType(641, PCDLRN.OBTYPE)
                curPair.CSVFeature.ArmAssignment = ArmAssignment
                ' On the first call of a chain sRmeas is empty, so the feature is measured against
                ' the current alignment. Each later call uses the name of the feature written just
                ' before it.
                If sRmeas = String.Empty Then
                    sRmeas = "<Current Alignment>"
                End If
                Schreibe_DMISLikeToPP.Schreibe_AutoVectorFeature(curPair.CSVFeature, cmd, CDbl(curPair.CSVFeature.X), CDbl(curPair.CSVFeature.Y), CDbl(curPair.CSVFeature.Z), CDbl(curPair.CSVFeature.I), CDbl(curPair.CSVFeature.J), CDbl(curPair.CSVFeature.K), sRmeas, curPair.CSVFeature.CSVFeatureName)
                Schreibe_DMISLikeToPP.Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, curPair.CSVFeature, Nothing, CType(2, PCDLRN.ENUM_DIM_OUTPUTTYPE), Nothing)
                ' Hands this feature's name back through sRmeas, so the next contour point in the
                ' sequence refers to it.
                sRmeas = curPair.CSVFeature.CSVFeatureName
                cmds.InsertionPointAfter(cmd)

                ' The shared progress counter goes up even when no status text is shown. Together
                ' with i_CSVFeaturesThatWillBeWritten it gives the "n of total" text.
                i_CSVFeatureCurrent += 1

                If Not m_IsXMLFileAskedFor Then
                    cmd.Application.StatusBar = res.Read_ResX(m_Language, "msgModFeatureSchreiben") & " " & curPair.FeatureName & " " & i_CSVFeatureCurrent & " " & res.Read_ResX(m_Language, "msgModEinlesenVon") & " " & i_CSVFeaturesThatWillBeWritten
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, "SchreibeAutoSurfaceFeatureForVWContourPoint", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Sub

        ''' <summary>
        ''' Chooses how to write a pitch point from the number of features in execution order. With
        ''' 4 a constructed plane is written, with 3 a constructed midpoint, and with 2 either a SYM
        ''' midpoint or a PAR dimension set. Any other count raises an exception that ends up in the
        ''' message box. Cases that do not leave early fall through to a generic feature and
        ''' optional dimensions.
        ''' </summary>
        Public Shared Sub Schreibe_PitchPunkt(ByRef cmd As PCDLRN.Command, ByVal curOPR As CSV_OPR)
            Try
                Dim curCSVFeature = curOPR.CSVFeature ' das erste Element aus der Gruppe

                Dim cmds = cmd.Parent
                If curCSVFeature Is Nothing Then
                    Throw New Exception("Can't find CSV feature: '" & curOPR.Name & "'")
                End If

                Dim sParallelFeatureId As String = String.Empty
                Dim sLastFeatureId As String = String.Empty
                Dim sParentFeatureID As String = String.Empty
                Dim curWritePCDCommandsFromOPR As ClsWritePCDCommandsFromOPR = Nothing

                ' The company is read again from curCSVFeature.CSVSettings for the Select further
                ' down, so this value does not affect the result.
                Dim NameOfTheCompany = curOPR.CSVFeature.Parent.CSVSettings.Firma

                Select Case curOPR.FeatureInExecutionOrder.Count
                    Case 4

                        cmds.Item(sLastFeatureId)
                        curWritePCDCommandsFromOPR = New ClsWritePCDCommandsFromOPR(curOPR, m_AsyncWorker)
                        ' With four features the plane just written becomes the reference ID, and
                        ' the fourth feature is the parallel one. The generic feature below is
                        ' then built from these two IDs.
                        sLastFeatureId = curWritePCDCommandsFromOPR.Schreibe_Pitch4ConstPlaneFeature(cmd).ID

                        sParallelFeatureId = curOPR.FeatureInExecutionOrder.Item(3).IDInAttachPP
                    Case 3

                        sParallelFeatureId = curOPR.FeatureInExecutionOrder.Item(2).IDInAttachPP

                        cmds.Item(sLastFeatureId)
                        curWritePCDCommandsFromOPR = New ClsWritePCDCommandsFromOPR(curOPR, m_AsyncWorker)
                        ' With three features the midpoint just written is the reference and the
                        ' third feature is the parallel one.
                        sLastFeatureId = curWritePCDCommandsFromOPR.Schreibe_Pitch3MidPointFeature(cmd).ID

                    Case 2
                        curWritePCDCommandsFromOPR = New ClsWritePCDCommandsFromOPR(curOPR, m_AsyncWorker)
                        Dim curWritePCDCommandsFromCSVFeature As New ClsWritePCDCommandsFromCSVFeature(curOPR.CSVFeature, m_AsyncWorker)


                        sParallelFeatureId = curOPR.FeatureInExecutionOrder.Item(1).IDInAttachPP
                        ' With two features and neither SYM nor PAR applying, the first feature is
                        ' the reference and the second is the parallel. Both IDs go straight into
                        ' the generic feature.
                        sLastFeatureId = curOPR.FeatureInExecutionOrder.Item(0).IDInAttachPP

                        If curOPR.Name.Contains("SYM") OrElse
                           String.Equals(curOPR.OperationType, "SYM") Then 'direction of check ist XY
                            curWritePCDCommandsFromOPR.Schreibe_FeatureLabel(cmd)
                            curWritePCDCommandsFromOPR.Schreibe_Comment(cmd)
                            ' The dimension steps run only when a midpoint was actually written,
                            ' dimensions are wanted and a TG value exists.
                            If curWritePCDCommandsFromOPR.Schreibe_MidPointFeature(cmd) IsNot Nothing Then
                                If curCSVFeature.CSVSettings.CreateDimensions = True AndAlso
                                 curCSVFeature.TG IsNot Nothing Then ' 20171022 added  AndAlso curCSVFeature.TG IsNot Nothing

                                    ' The cursor is repositioned from the settings only when the
                                    ' feature is not being written as part of a CSV group.
                                    ' Otherwise the commands follow the current cmd.
                                    If Not curCSVFeature.CSVSettings.IsWriteCSVGroup Then
                                        cmd = Common.ProcessINSFile.ProcessINSFile.PositionCursor.BasedOnSettings(cmds, curCSVFeature.CSVSettings, Common.ProcessINSFile.ProcessINSFile.PositionCursor.ENUM_FOR.GeoMeasFeatureFor_PIT)
                                    End If

                                    ' Each writer returns the command it added, and that command
                                    ' becomes the cursor for the next one, so the trace field,
                                    ' comment and dimension come out in that order.
                                    cmd = curWritePCDCommandsFromCSVFeature.Schreibe_Tracefield(cmd)

                                    cmd = curWritePCDCommandsFromCSVFeature.Schreibe_DimensionComment(cmd)
                                    cmd = curWritePCDCommandsFromCSVFeature.Schreibe_Dimension(cmd)
                                End If
                            End If
                            Exit Sub
                        End If

                        ' PAR needs both the name marker and a supported check direction. If
                        ' either is missing, the two-feature case falls through to the generic
                        ' feature below.
                        If curOPR.Name.Contains("PAR") AndAlso IsSupportedPARCase(curCSVFeature.DirectionOfCheck) Then
                            curWritePCDCommandsFromOPR = New ClsWritePCDCommandsFromOPR(curOPR, m_AsyncWorker)
                            curWritePCDCommandsFromOPR.Schreibe_RTDimensionsForPAR(cmd)
                            curWritePCDCommandsFromOPR.Schreibe_Comment(cmd)
                            curWritePCDCommandsFromOPR.Schreibe_GenericFeatureFromRTDimensionsForPAR(cmd)
                            curWritePCDCommandsFromOPR.Schreibe_Tracefield(cmd)
                            curWritePCDCommandsFromOPR.Schreibe_Dimension(cmd)
                            Exit Sub
                        End If

                    Case Else
                        Throw New Exception("Not yet supported :  " & curOPR.FeatureInExecutionOrder.Count)
                End Select

                ' Torronix gets the VA variant of the generic feature and every other company
                ' the PIT variant. Both take the same two IDs.
                Select Case curCSVFeature.CSVSettings.Firma
                    Case ENUM_COMPANIES.Torronix
                        curWritePCDCommandsFromOPR.Schreibe_Comment(cmd)
                        curWritePCDCommandsFromOPR.Schreibe_GenericFeatureForVA(cmd, sLastFeatureId, sParallelFeatureId, 1)
                    Case Else
                        curWritePCDCommandsFromOPR.Schreibe_Comment(cmd)
                        curWritePCDCommandsFromOPR.Schreibe_GenericFeatureForPIT(cmd, sLastFeatureId, sParallelFeatureId, 1)
                End Select

                ' The dimension steps start from a cursor placed by the settings and not from the
                ' last generic-feature command.
                If curCSVFeature.CSVSettings.CreateDimensions = True Then
                    cmd = Common.ProcessINSFile.ProcessINSFile.PositionCursor.BasedOnSettings(cmds, curCSVFeature.CSVSettings, Common.ProcessINSFile.ProcessINSFile.PositionCursor.ENUM_FOR.GeoMeasFeatureFor_PIT)
                    curWritePCDCommandsFromOPR.Schreibe_Tracefield(cmd)
                    curWritePCDCommandsFromOPR.Schreibe_Dimension(cmd)
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, "Schreibe_PitchPunkt", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Sub

        ''' <summary>
        ''' Writes a feature label and a feature set at a cursor placed for profile dimensions. When
        ''' the settings ask for dimensions, profile dimensions follow at a second cursor. cmd ends
        ''' up as the last cursor that was placed.
        ''' </summary>
        Public Shared Sub Schreibe_FRMFeatureForIXVIVAN(ByRef cmd As PCDLRN.Command, ByVal curOPR As CSV_OPR)
            Try
                Dim curCSVFeature = curOPR.CSVFeature ' das erste Element aus der Gruppe

                Dim cmds = cmd.Parent
                If curCSVFeature Is Nothing Then
                    Throw New Exception("Can't find CSV feature: '" & curOPR.Name & "'")
                End If

                Dim curWritePCDCommandsFromOPR As ClsWritePCDCommandsFromOPR = Nothing

                curWritePCDCommandsFromOPR = New ClsWritePCDCommandsFromOPR(curOPR, m_AsyncWorker)

                cmd = Common.ProcessINSFile.ProcessINSFile.PositionCursor.BasedOnSettings(cmds, curCSVFeature.CSVSettings, Common.ProcessINSFile.ProcessINSFile.PositionCursor.ENUM_FOR.FRMFeatureForProfileDimension_IXVIVAN)
                curWritePCDCommandsFromOPR.Schreibe_FeatureLabel(cmd)
                curWritePCDCommandsFromOPR.Schreibe_FeatureSet(cmd)
                ' Moves the insertion point past the label and set before the optional dimensions
                ' are placed.
                cmds.InsertionPointAfter(cmd)

                If curCSVFeature.CSVSettings.CreateDimensions = True Then
                    cmd = Common.ProcessINSFile.ProcessINSFile.PositionCursor.BasedOnSettings(cmds, curCSVFeature.CSVSettings, Common.ProcessINSFile.ProcessINSFile.PositionCursor.ENUM_FOR.GeoMeasFeatureFor_PIT)
                    curWritePCDCommandsFromOPR.Schreibe_ProfileDimensionsFürFRM(cmd)
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, "Schreibe_FRMFeatureForIXVIVAN", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Sub

        ''' <summary>
        ''' Writes distance dimensions between the first and second feature of an operation. X, Y
        ''' and Z distances are 2D along each axis, and a further 3D distance without an axis is
        ''' added. Operations that do not have exactly two features are skipped without a message.
        ''' </summary>
        Public Shared Sub Schreibe_DistanceDimensionIXVIVAN(ByRef cmd As PCDLRN.Command, ByVal curOPR As CSV_OPR)
            Try
                Dim curCSVFeature = curOPR.CSVFeature ' das erste Element aus der Gruppe

                Dim cmds = cmd.Parent
                If curCSVFeature Is Nothing Then
                    Throw New Exception("Can't find CSV feature: '" & curOPR.Name & "'")
                End If

                ' This check runs before any command is written, so a skipped operation leaves the
                ' program unchanged.
                If curOPR.FeatureInExecutionOrder.Count <> 2 Then Exit Sub

                Dim curWritePCDCommandsFromOPR As New ClsWritePCDCommandsFromOPR(curOPR, m_AsyncWorker)

                cmd = Common.ProcessINSFile.ProcessINSFile.PositionCursor.BasedOnSettings(cmds, curCSVFeature.CSVSettings, Common.ProcessINSFile.ProcessINSFile.PositionCursor.ENUM_FOR.GeoMeasFeatureFor_PIT)
                curWritePCDCommandsFromOPR.Schreibe_FeatureLabel(cmd)
                curWritePCDCommandsFromOPR.Schreibe_Comment(cmd)

                Dim sIDOfFirstFeature = curOPR.FeatureInExecutionOrder(0).IDInAttachPP
                Dim sIDOfLastFeature = curOPR.FeatureInExecutionOrder(1).IDInAttachPP


                ' All four distances use the same two IDs and differ only in the name prefix, the
                ' 2D or 3D type and the axis, for example X_ with 2D along XAXIS.
                Schreibe_AbstandIXVIVAN(cmd, "X_", sIDOfFirstFeature, sIDOfLastFeature, curCSVFeature, "2D", "XAXIS")
                Schreibe_AbstandIXVIVAN(cmd, "Y_", sIDOfFirstFeature, sIDOfLastFeature, curCSVFeature, "2D", "YAXIS")
                Schreibe_AbstandIXVIVAN(cmd, "Z_", sIDOfFirstFeature, sIDOfLastFeature, curCSVFeature, "2D", "ZAXIS")
                Schreibe_AbstandIXVIVAN(cmd, "3D_", sIDOfFirstFeature, sIDOfLastFeature, curCSVFeature, "3D", "NONE")

                If curOPR.IsAbstandDeltaA Then
                    ' For a delta A distance a cast plane is built from the first feature on that
                    ' feature's arm and renamed with CP_ before its ID. The DA_ distance then
                    ' measures from this plane, not from the first feature itself, to the second
                    ' feature.
                    cmd = Schreibe_DMISLikeToPP.Schreibe_CONST_CAST_PLANE(cmd, curOPR.FeatureInExecutionOrder(0), curOPR.FeatureInExecutionOrder(0).ArmAssignment)
                    cmd.ID = "CP_" & sIDOfFirstFeature
                    Schreibe_AbstandIXVIVAN(cmd, "DA_", cmd.ID, sIDOfLastFeature, curCSVFeature, "3D", "NONE")
                End If

                ' cmd now points at the cast plane when one was written, otherwise at the cursor
                ' placed at the start. Later inserts follow whichever of the two it is.
                cmds.InsertionPointAfter(cmd)

            Catch ex As Exception
                MessageBox.Show(ex.Message, "ClsWriteFeaturesToPP - Schreibe_DistanceDimensionIXVIVAN()", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Sub

    End Class

End Namespace
