' Inserts a PCDLRN dimension block for one CSV feature directly after a given command: a
' start-location command, one axis command per tolerance item, and a closing end-location command.
' Each new command becomes the insertion point for the next one, so the block is built in the
' order the tolerance items are listed. On the way it fills a DimensionAxisInfo with the dimension
' ID and the axes written. It also stores the dimension ID on the feature and, when a VW feature
' is given, hands each created dimension command to that feature's change manager. It updates the
' module-level m_AllCSVFeatures and m_ArmAssignment.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports PCDLRN

Namespace WriteFeaturesToPP
Partial Public Module Schreibe_DMISLikeToPP


#Region "Create Dimensions for the Feature"

    ''' <summary>
    ''' Creates the Dimensions and links to the VWFeature if the VWFeature is passed
    ''' </summary>
    Public Function Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(ByRef cmd As PCDLRN.Command, _
                                                                         ByRef curCSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature, _
                                                                         ByRef VWFeature As Common.ProcessINSFile.ProcessINSFile.ClsVWFeature, _
                                                                         Optional ByVal DIM_OUTPUTTYPE As ENUM_DIM_OUTPUTTYPE = ENUM_DIM_OUTPUTTYPE.beide_Dimensionsarten, _
                                                                         Optional sDimensionID As String = Nothing) As Common.ProcessINSFile.ProcessINSFile.DimensionAxisInfo

        ' The result collects the final dimension ID and one axis letter per inserted axis
        ' command. It is returned only on the normal path; every early exit and the error path
        ' return Nothing.
        Dim DimensionAxisInfo As New Common.ProcessINSFile.ProcessINSFile.DimensionAxisInfo()
        ' Records whether a start command exists, so the error handler knows whether an end
        ' command is needed to close the block.
        Dim bDimStartInserted As Boolean = False

        'If we have no command, then it is no use to try anything
        If cmd Is Nothing Then
            Return Nothing
        End If

        ' Read before the Try so the error handler can still insert the closing end command into
        ' the same collection.
        Dim parent As Commands = cmd.Parent

        'Set the Collection of all CSV-Features, if it not done yet
        If m_AllCSVFeatures Is Nothing Then
            ' Only the first feature seen sets this. Later calls keep reading
            ' IsXYZOutputUnconditioned from that collection's settings, even for features whose
            ' Parent differs.
            m_AllCSVFeatures = curCSVFeature.Parent
        End If

        Try
            'Exit Function if the user does not want to write any dimensions
            If curCSVFeature.CSVSettings.CreateDimensions = False Then
                Return Nothing
            End If

            'Exit Function if there is no tolerance defined for this feature
            If curCSVFeature.TG Is Nothing OrElse _
               curCSVFeature.TG.TolItems Is Nothing OrElse _
               curCSVFeature.TG.TolItems.Count = 0 Then
                Return Nothing
            End If

            'First set the ArmAssignment of the measurement command
            If VWFeature IsNot Nothing Then
                ' The arm flags are checked in order master, slave, both, so the first true flag
                ' wins. Without a VW feature, m_ArmAssignment keeps whatever an earlier call left
                ' in it.
                If cmd.MasterArm Then
                    m_ArmAssignment = Common.ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT.GERAET
                ElseIf cmd.SlaveArm Then
                    m_ArmAssignment = Common.ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT.KUPPEL
                ElseIf cmd.BothArms Then
                    m_ArmAssignment = Common.ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT.BEIDE
                Else
                    m_ArmAssignment = Common.ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT.NICHTEINGEFÜGT
                End If
            End If

            Dim curDimCmd As PCDLRN.DimensionCmd

            'Check if Feature should be ESF. If Yes then output a comment at the top of the feature
            Select Case DIM_OUTPUTTYPE

                ' Comment lines are written for every output type except nur_PCD_Feature. This
                ' check comes before the RPS override below, so a replaced RPS feature can still
                ' get comments even though its output type then changes.
                Case Is <> ENUM_DIM_OUTPUTTYPE.nur_PCD_Feature

                    Schreibe_KommentarzeilenFürCSVFeature(cmd, curCSVFeature, VWFeature)

            End Select

            If curCSVFeature.IsRPS AndAlso curCSVFeature.IsInReplaceByFeatureMode = True Then
                ' An RPS feature in replace-by-feature mode always gets output toggle 4, whatever
                ' the caller asked for.
                DIM_OUTPUTTYPE = PCDLRN.ENUM_DIM_OUTPUTTYPE.nur_PCD_Feature
            End If

            ' The 12th character (index 11) of the feature name. A name shorter than 12 characters
            ' throws here. No start command exists yet at that point, so the handler adds no end
            ' command.
            Dim DimensionCode As String = curCSVFeature.CSVFeatureName.Substring(11, 1)

            parent.InsertionPointAfter(cmd)
            ' The start command follows the caller's command. From here on, cmd always points to
            ' the last inserted command.
            cmd = parent.Add(OBTYPE.DIMENSION_START_LOCATION, True)
            bDimStartInserted = True
            Call Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            curDimCmd = cmd.DimensionCommand

            If VWFeature IsNot Nothing Then
                VWFeature.ChangeManagerLocationDimensionCommand.DIMENSION_START_LOCATION = curDimCmd
            End If

            'bilde die Dimensionsnummer als String
            Dim curDimNummer As String = ""
            ' Keeps only the non-digit characters of the generated ID. A generated ID such as
            ' "LOC12" yields "LOC", so the default ID becomes "LOC_" plus the feature name.
            For Each chr As Char In curDimCmd.ID
                If Char.IsDigit(chr) = False Then
                    curDimNummer &= chr
                End If
            Next
            Dim sFeatureName As String = curCSVFeature.CSVFeatureName
            'Zusartz hinzufügen, wenn 2 Featureks erzeugt wurden
            If curCSVFeature.RPSAlignmentFeature IsNot Nothing AndAlso
                Not curCSVFeature.IsNebenRPS AndAlso
                    curCSVFeature.RPSAlignmentFeature.IsDimensionInRPSAlignment Then
                ' The flag is cleared right after it is read. Only the first call that finds it
                ' set can add the "_" suffix, and only for features written as single steps.
                If curCSVFeature.IsWrittenAs.IsEinzelschritte Then
                    sFeatureName = sFeatureName & "_"
                End If
                curCSVFeature.RPSAlignmentFeature.IsDimensionInRPSAlignment = False
            End If

            ' An explicit ID replaces the generated one, but the TELRILIN_VE strategy below overrides
            ' both.
            If sDimensionID IsNot Nothing Then
                curDimCmd.ID = sDimensionID
            Else
                curDimCmd.ID = curDimNummer & "_" & sFeatureName
            End If
            ' Maps the output type onto toggle positions 4, 3, 2 and 1 of the start command's
            ' OUTPUT_TYPE field. Any other enum value leaves the field at its default.
            Select Case DIM_OUTPUTTYPE
                Case PCDLRN.ENUM_DIM_OUTPUTTYPE.nur_PCD_Feature
                    cmd.SetToggleString(4, PCDLRN.ENUM_FIELD_TYPES.OUTPUT_TYPE, 0)
                Case PCDLRN.ENUM_DIM_OUTPUTTYPE.beide_Dimensionsarten
                    cmd.SetToggleString(3, PCDLRN.ENUM_FIELD_TYPES.OUTPUT_TYPE, 0)
                Case PCDLRN.ENUM_DIM_OUTPUTTYPE.nur_PCD_Dimensionen
                    cmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.OUTPUT_TYPE, 0)
                Case PCDLRN.ENUM_DIM_OUTPUTTYPE.nur_ZS_Staro
                    cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.OUTPUT_TYPE, 0)
            End Select
            Dim sPCDFeatureName As String = curCSVFeature.CSVFeatureName
            'IDFullNameInPP is the PCDID from the Feature in the Part Program
            Call Common.ProcessINSFile.ProcessINSFile.GiveMe.TheFeatureNameFormPartProgram(curCSVFeature, parent)

            ' Both the auto-feature branch and the final Else reference the feature by its CSV
            ' name. Only ESF features use the name that was resolved from the part program.
            If curCSVFeature.IsFeatureWrittenAsPCDAutoFeature Then
                curDimCmd.Feat1 = curCSVFeature.CSVFeatureName
            ElseIf curCSVFeature.IsWrittenAs IsNot Nothing AndAlso _
                curCSVFeature.IsWrittenAs.IsESF Then
                sPCDFeatureName = curCSVFeature.IDFullNameInPP
                ' The reference is written both as text and as an expression, so the field shows
                ' and evaluates the part-program ID.
                cmd.PutText(sPCDFeatureName, PCDLRN.ENUM_FIELD_TYPES.REF_ID, 0)
                cmd.SetExpression(sPCDFeatureName, PCDLRN.ENUM_FIELD_TYPES.REF_ID, 0)
            Else
                curDimCmd.Feat1 = curCSVFeature.CSVFeatureName
            End If
            Dim curCSVMessStrategy As String = curCSVFeature.GetMessStrategyName
            ' For this strategy the ID becomes the plain feature name, replacing both the explicit
            ' and the generated ID. The reference becomes the program ID of the first feature in
            ' execution order, which throws if that list is empty.
            If curCSVMessStrategy = "TELRILIN_VE" Then
                curDimCmd.ID = curCSVFeature.CSVFeatureName
                Dim sAutoFeature As String = curCSVFeature.OPR.FeatureInExecutionOrder.Item(0).Get_IDFromPartProgram(parent)
                cmd.PutText(sAutoFeature, PCDLRN.ENUM_FIELD_TYPES.REF_ID, 0)
                cmd.SetExpression(sAutoFeature, PCDLRN.ENUM_FIELD_TYPES.REF_ID, 0)
            End If

            ' Marks the start command. The ID is read back only after all renaming, so the feature
            ' and the result hold the final value.
            cmd.Marked = True
            curCSVFeature.PCDDimensionID = curDimCmd.ID
            DimensionAxisInfo.ID = curDimCmd.ID

            ' Unknown tolerance types do not stop the loop. They only raise a message box, and the
            ' following items are still processed.
            For Each curTOL In curCSVFeature.TG.TolItems
                Select Case curTOL.Type
                    Case "10" '"0010"
                        'X-Dimension
                        If curTOL.OutputFlag = "1" OrElse m_AllCSVFeatures.CSVSettings.IsXYZOutputUnconditioned Then
                            parent.InsertionPointAfter(cmd)
                            cmd = parent.Add(OBTYPE.DIMENSION_X_LOCATION, True)
                            Call Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                            curDimCmd = cmd.DimensionCommand
                            Select Case curCSVFeature.PCDFeatureFeatureType
                                Case OBTYPE.C_GRP
                                    ' For C_GRP features the nominal is the distance between the
                                    ' coordinate and I, with no sign. For example, X = 80 and I =
                                    ' 100 give 20, and X = 120.5 gives 20.5.
                                    curDimCmd.NOMINAL = System.Math.Abs(curCSVFeature.X - curCSVFeature.I)
                                Case Else
                                    curDimCmd.NOMINAL = curCSVFeature.X
                            End Select
                            curDimCmd.Plus = curTOL.Upper                               'Obertol.    -->    OWTOL
                            ' The lower tolerance is stored negated. A Lower of -0.3 becomes a
                            ' Minus of 0.3.
                            curDimCmd.Minus = -curTOL.Lower                             'Untertol.   -->    UWTOL
                            cmd.ReDraw()

                            DimensionAxisInfo.AxisList.Add("X")

                            If VWFeature IsNot Nothing Then
                                ' If several tolerance items write the same axis, each later
                                ' command replaces the earlier one in the change manager's slot.
                                VWFeature.ChangeManagerLocationDimensionCommand.DIMENSION_X_LOCATION = curDimCmd
                            End If
                        End If
                        Select Case DimensionCode
                            Case "A", "B", "D", "U", "E", "F", "H", "X"
                                'ok
                            Case Else
                        End Select
                    Case "11" '"0011"
                        'Y-Dimension
                        If curTOL.OutputFlag = "1" OrElse m_AllCSVFeatures.CSVSettings.IsXYZOutputUnconditioned Then
                            parent.InsertionPointAfter(cmd)
                            cmd = parent.Add(OBTYPE.DIMENSION_Y_LOCATION, True)
                            Call Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                            curDimCmd = cmd.DimensionCommand
                            Select Case curCSVFeature.PCDFeatureFeatureType
                                Case OBTYPE.C_GRP
                                    ' The same unsigned difference as for X, using Y and J.
                                    curDimCmd.NOMINAL = System.Math.Abs(curCSVFeature.Y - curCSVFeature.J)
                                Case Else
                                    curDimCmd.NOMINAL = curCSVFeature.Y
                            End Select
                            curDimCmd.Plus = curTOL.Upper                               'Obertol.    -->    OWTOL
                            curDimCmd.Minus = -curTOL.Lower                             'Untertol.   -->    UWTOL
                            cmd.ReDraw()

                            DimensionAxisInfo.AxisList.Add("Y")

                            If VWFeature IsNot Nothing Then
                                VWFeature.ChangeManagerLocationDimensionCommand.DIMENSION_Y_LOCATION = curDimCmd
                            End If
                        End If
                        Select Case DimensionCode
                            Case "A", "C", "D", "V", "E", "G", "H", "Y"
                                'ok
                            Case Else
                        End Select
                    Case "12" '"0012"
                        'Z-Dimension
                        If curTOL.OutputFlag = "1" OrElse m_AllCSVFeatures.CSVSettings.IsXYZOutputUnconditioned Then
                            parent.InsertionPointAfter(cmd)
                            cmd = parent.Add(OBTYPE.DIMENSION_Z_LOCATION, True)
                            Call Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                            curDimCmd = cmd.DimensionCommand
                            Select Case curCSVFeature.PCDFeatureFeatureType
                                Case OBTYPE.C_GRP
                                    ' The same unsigned difference as for X, using Z and K.
                                    curDimCmd.NOMINAL = System.Math.Abs(curCSVFeature.Z - curCSVFeature.K)
                                Case Else
                                    curDimCmd.NOMINAL = curCSVFeature.Z
                            End Select
                            curDimCmd.Plus = curTOL.Upper                               'Obertol.    -->    OWTOL
                            curDimCmd.Minus = -curTOL.Lower                             'Untertol.   -->    UWTOL
                            cmd.ReDraw()

                            DimensionAxisInfo.AxisList.Add("Z")

                            If VWFeature IsNot Nothing Then
                                VWFeature.ChangeManagerLocationDimensionCommand.DIMENSION_Z_LOCATION = curDimCmd
                            End If
                        End If
                        Select Case DimensionCode
                            Case "B", "C", "D", "W", "F", "G", "H", "Z"
                                'ok
                            Case Else
                        End Select
                    Case "13" '"0013"
                        'L-Dimension
                        If curTOL.OutputFlag.StartsWith("1") Then
                            parent.InsertionPointAfter(cmd)
                            cmd = parent.Add(OBTYPE.DIMENSION_L_LOCATION, True)
                            Call Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                            curDimCmd = cmd.DimensionCommand
                            ' The L nominal comes from Var2, while the diameter branches below use
                            ' Var1.
                            curDimCmd.NOMINAL = curCSVFeature.Var2
                            curDimCmd.Plus = curTOL.Upper                               'Obertol.    -->    OWTOL
                            curDimCmd.Minus = -curTOL.Lower                             'Untertol.   -->    UWTOL
                            cmd.ReDraw()

                            DimensionAxisInfo.AxisList.Add("L")

                            If VWFeature IsNot Nothing Then
                                VWFeature.ChangeManagerLocationDimensionCommand.DIMENSION_L_LOCATION = curDimCmd
                            End If
                        End If
                        Select Case DimensionCode
                            Case "O", "U", "V", "W", "E", "F", "G", "H"
                                'ok
                            Case Else
                        End Select
                    Case "4" '"0004"
                        'D-Dimension
                        If curTOL.OutputFlag = "1" Then
                            ' For MP "VA" or "VB" the diameter goes into an L command. Both this
                            ' branch and type 13 fill the change manager's L slot, and the later
                            ' one wins.
                            Select Case curCSVFeature.MP
                                Case "VA", "VB"
                                    ' This branch writes the diameter as an L dimension.
                                    parent.InsertionPointAfter(cmd)
                                    cmd = parent.Add(OBTYPE.DIMENSION_L_LOCATION, True)
                                    Call Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                                    curDimCmd = cmd.DimensionCommand
                                    curDimCmd.NOMINAL = curCSVFeature.Var1          'Durchmesser
                                    curDimCmd.Plus = curTOL.Upper                   'Obertol.    -->    OWTOL
                                    curDimCmd.Minus = -curTOL.Lower                 'Untertol.   -->    UWTOL
                                    cmd.ReDraw()

                                    DimensionAxisInfo.AxisList.Add("L")

                                    If VWFeature IsNot Nothing Then
                                        VWFeature.ChangeManagerLocationDimensionCommand.DIMENSION_L_LOCATION = curDimCmd
                                    End If
                                Case Else
                                    'D-Dimension nicht bei Ersatzgew. ausgeben
                                    If curCSVFeature.Normteil Is Nothing Then
                                        parent.InsertionPointAfter(cmd)
                                        Select Case curCSVFeature.PCDFeatureFeatureType
                                            Case OBTYPE.C_CIRC, OBTYPE.C_ELPS, OBTYPE.C_RECT, OBTYPE.C_SLOT, OBTYPE.C_TRAP
                                                cmd = parent.Add(OBTYPE.DIMENSION_D_LOCATION, True)
                                                Call Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                                                curDimCmd = cmd.DimensionCommand
                                                curDimCmd.NOMINAL = curCSVFeature.Var1              'Durchmesser
                                                DimensionAxisInfo.AxisList.Add("D")
                                                If VWFeature IsNot Nothing Then
                                                    VWFeature.ChangeManagerLocationDimensionCommand.DIMENSION_D_LOCATION = curDimCmd
                                                End If
                                            Case Else
                                                cmd = parent.Add(OBTYPE.DIMENSION_D_LOCATION, True)
                                                Call Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                                                curDimCmd = cmd.DimensionCommand
                                                curDimCmd.NOMINAL = curCSVFeature.Var1              'Durchmesser
                                                DimensionAxisInfo.AxisList.Add("D")
                                                If VWFeature IsNot Nothing Then
                                                    VWFeature.ChangeManagerLocationDimensionCommand.DIMENSION_D_LOCATION = curDimCmd
                                                End If
                                        End Select

                                        ' Reads the dimension command again from whichever D
                                        ' command the Select inserted, then sets the tolerances
                                        ' once for both cases.
                                        curDimCmd = cmd.DimensionCommand
                                        curDimCmd.Plus = curTOL.Upper                       'Obertol.    -->    OWTOL
                                        curDimCmd.Minus = -curTOL.Lower                     'Untertol.   -->    UWTOL
                                        cmd.ReDraw()
                                    End If
                            End Select
                        End If
                        Select Case DimensionCode
                            Case "O", "U", "V", "W", "E", "F", "G", "H"
                                'ok
                            Case Else
                        End Select
                    Case "2" '"0002"
                        'RT-Dimension
                        If curTOL.OutputFlag = "1" Then
                            parent.InsertionPointAfter(cmd)
                            cmd = parent.Add(OBTYPE.DIMENSION_RT_LOCATION, True)
                            Call Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                            curDimCmd = cmd.DimensionCommand
                            curDimCmd.Plus = curTOL.Upper                       'Obertol.    -->    OWTOL
                            curDimCmd.Minus = -curTOL.Lower                     'Untertol.   -->    UWTOL
                            cmd.ReDraw()

                            DimensionAxisInfo.AxisList.Add("RT")

                            If VWFeature IsNot Nothing Then
                                VWFeature.ChangeManagerLocationDimensionCommand.DIMENSION_RT_LOCATION = curDimCmd
                            End If
                        End If
                        Select Case DimensionCode
                            Case "N", "U", "V", "W", "E", "F", "G", "H"
                                'ok
                            Case Else
                        End Select
                    Case Else
                        ' Shows the unhandled type code in the message text, then continues with
                        ' the next item.
                        MessageBox.Show("Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature curTOL.Type: " & curTOL.Type)
                End Select
            Next
            parent.InsertionPointAfter(cmd)
            ' Closes the block after the last inserted command. With no matching items this
            ' directly follows the start command.
            cmd = parent.Add(OBTYPE.DIMENSION_END_LOCATION, True)
            Call Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)

            Return DimensionAxisInfo
        Catch ex As Exception
            ' Any exception lands here and the function returns Nothing. Commands already
            ' inserted stay in the program; an open dimension block is closed with its end command.
            If bDimStartInserted Then
                Try
                    ' If adding the end command fails as well, that second error is swallowed. The
                    ' user then sees only the original message.
                    parent.InsertionPointAfter(cmd)
                    cmd = parent.Add(OBTYPE.DIMENSION_END_LOCATION, True)
                    Call Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                Catch
                End Try
            End If
            ' The caption combines ConstClassName with the function name, so the user can see
            ' which routine failed.
            MessageBox.Show(ex.Message, String.Format("{0} - {1}", ConstClassName, "Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Function

#End Region

End Module
End Namespace
