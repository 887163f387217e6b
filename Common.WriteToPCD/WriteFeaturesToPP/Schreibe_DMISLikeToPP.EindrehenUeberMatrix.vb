Imports PCDLRN
Imports System.Math

Imports Common.PCDWrapper
Imports Common.BasisKlassen
Imports Common.Math
Imports Common.Math.Konvertierung
Imports Common.CommonEnumerations
Imports CommonConstants = Common.CommonEnumerations.MethodsAndConstants

Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.ProcessIPDFile
Imports Common.ProcessThePPCommands.ProcessThePPCommands
Imports Common.WriteToPCD.WriteFeaturesToPP
Imports CommonMath = Common.Math
Imports Common.Localization

Namespace WriteFeaturesToPP

    Partial Public Module Schreibe_DMISLikeToPP

        ''' <summary>
        ''' Returns True once every needed rotation has been written. It returns False only when an
        ''' exception is caught, and rotations written before the failure stay in the program.
        ''' sAlignmentID is passed unchanged to each rotation call.
        ''' </summary>
        Public Function Schreibe_Ausrichten_EindrehenÜberWinkelVonMatrix1AufMatrix2_DMISLike(ByRef cmd As PCDLRN.Command, _
                                                                                  ByVal Matrix1 As PCDLRN.DmisMatrix, _
                                                                                  ByVal Matrix2 As PCDLRN.DmisMatrix, _
                                                                                  ByVal curCSVFeature As ClsCSVFeature, _
                                                                                  Optional ByVal sAlignmentID As String = Nothing) As Boolean

            ' Preset to False so the Catch path returns False without setting the result again.
            Schreibe_Ausrichten_EindrehenÜberWinkelVonMatrix1AufMatrix2_DMISLike = False

            Try
                Dim curCommand As PCDLRN.Command


                If Not m_IsXMLFileAskedFor Then
                    'Aktuelle Cmd (um das Insert auszuführein
                    curCommand = cmd.Parent.CurrentCommand
                End If

                ' m_Cmds is filled only while it is still empty, so a collection stored by an
                ' earlier call is kept.
                If (cmd IsNot Nothing) AndAlso (m_Cmds Is Nothing) Then
                    m_Cmds = cmd.Parent
                End If

                ' AnglesForward is read only after both matrices have been assigned.
                Dim myalignmentsXYZ As New Common.Math.AnglesBetweenMatricies
                myalignmentsXYZ.Matrix1 = Matrix1
                myalignmentsXYZ.Matrix2 = Matrix2

                Dim myanglestrans As PCDLRN.PointData = CType(CreateObject("PCDLRN.PointData"), PCDLRN.PointData)
                myanglestrans = myalignmentsXYZ.AnglesForward

                ' Each axis is tested on its own, and an angle at or below the threshold writes
                ' nothing. For example, if only |K| and |I| exceed the threshold, two rotations
                ' are written, K first and then I, and J is skipped.
                If Abs(myanglestrans.K) > THRESHOLD_ROTOFFSET_ANGLE Then

                    'Rotation um K-Achse
                    Schreibe_RotationDesAchsensytems_DMISLike_Neu(cmd, myanglestrans.K, PCDLRN.ENUM_AXIS_TYPE.AXIS_K, curCSVFeature, sAlignmentID)

                End If

                If Abs(myanglestrans.J) > THRESHOLD_ROTOFFSET_ANGLE Then

                    'Rotation um J-Achse
                    Schreibe_RotationDesAchsensytems_DMISLike_Neu(cmd, myanglestrans.J, PCDLRN.ENUM_AXIS_TYPE.AXIS_J, curCSVFeature, sAlignmentID)

                End If

                If Abs(myanglestrans.I) > THRESHOLD_ROTOFFSET_ANGLE Then

                    'Rotation um I-Achse
                    Schreibe_RotationDesAchsensytems_DMISLike_Neu(cmd, myanglestrans.I, PCDLRN.ENUM_AXIS_TYPE.AXIS_I, curCSVFeature, sAlignmentID)

                End If

                Schreibe_Ausrichten_EindrehenÜberWinkelVonMatrix1AufMatrix2_DMISLike = True

            Catch ex As Exception
                Dim strMethod As String = String.Format("{0} - {1}", ConstClassName, "Schreibe_Ausrichten_EindrehenÜberWinkelVonMatrix1AufMatrix2_DMISLike")
                MessageBox.Show(ex.Message, strMethod, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
            End Try

        End Function

        ''' <summary>
        ''' Works from the feature's alignment change manager instead of caller-supplied matrices.
        ''' It returns False only through the Catch block.
        ''' </summary>
        Public Function Schreibe_Ausrichten_EindrehenÜberWinkelVonMatrix1AufMatrix2_Two(ByRef VW_Feature As ClsVWFeature) As Boolean

            Schreibe_Ausrichten_EindrehenÜberWinkelVonMatrix1AufMatrix2_Two = False

            Try

                Dim changeManagerAlign As ChangeManager_AlignCmds
                Dim END_ALIGN As Command
                Dim curCSVFeature As ClsCSVFeature
                Dim Index As Integer
                Dim myPPCmds As Commands
                Dim sAlignmentID As String

                With VW_Feature.CM_VWFeatureInPCD
                    changeManagerAlign = .CM_AlignCmds
                    Dim changeManagerPCDCmd As PCDCommandClass = .CM_PPCmds
                End With

                curCSVFeature = VW_Feature.CSVFeature

                With changeManagerAlign
                    ' END_ALIGN of the nominal shift alignment is the anchor: every rotation is
                    ' written against it, and the insertion point is later placed after it.
                    END_ALIGN = .Aln_NominalShift.END_ALIGN
                End With

                'Index ermittlen in PCDCmds an der Stelle der letzten "normalen Kommando"
                Index = VW_Feature.CM_VWFeatureInPCD.CM_PPCmds.IndexOf(END_ALIGN)
                myPPCmds = END_ALIGN.Parent

                sAlignmentID = String.Empty

                ' As in the first function, m_Cmds is set only when it is still empty.
                If (Not END_ALIGN Is Nothing) AndAlso (m_Cmds Is Nothing) Then
                    m_Cmds = END_ALIGN.Parent
                End If

                ' Runs before m_CADKS and m_FeatureKS are read below, so the angles come from the
                ' state this call leaves for this feature and END_ALIGN.
                Call Initialize_GlobalObjects(curCSVFeature, END_ALIGN)

                Dim myalignmentsXYZ As New Common.Math.AnglesBetweenMatricies
                myalignmentsXYZ.Matrix1 = m_CADKS
                myalignmentsXYZ.Matrix2 = m_FeatureKS

                Dim myanglestrans As PCDLRN.PointData = CType(CreateObject("PCDLRN.PointData"), PCDLRN.PointData)
                myanglestrans = myalignmentsXYZ.AnglesForward

                If Abs(myanglestrans.K) > THRESHOLD_ROTOFFSET_ANGLE Then

                    'Rotation um K-Achse
                    Schreibe_RotationDesAchsensytems_Two(END_ALIGN, myanglestrans.K, PCDLRN.ENUM_AXIS_TYPE.AXIS_K, VW_Feature, ENUM_ROTDIR.K_x)

                End If

                If Abs(myanglestrans.J) > THRESHOLD_ROTOFFSET_ANGLE Then

                    'Rotation um J-Achse
                    Schreibe_RotationDesAchsensytems_Two(END_ALIGN, myanglestrans.J, PCDLRN.ENUM_AXIS_TYPE.AXIS_J, VW_Feature, ENUM_ROTDIR.K_y)

                End If

                If Abs(myanglestrans.I) > THRESHOLD_ROTOFFSET_ANGLE Then

                    'Rotation um I-Achse
                    Schreibe_RotationDesAchsensytems_Two(END_ALIGN, myanglestrans.I, PCDLRN.ENUM_AXIS_TYPE.AXIS_I, VW_Feature, ENUM_ROTDIR.K_z)

                End If

                'Ausführen des Einfügekommandos
                myPPCmds.InsertionPointAfter(END_ALIGN)

                'AlignmentID ermitteln
                sAlignmentID = myPPCmds.CurrentAlignment.ID
                ' The alignment that is current after the insertion point moves is looked up in
                ' the change manager. If it is not tracked there, nothing more is changed.
                Dim cmChangeManager As ChangeManager_AlignCmd = changeManagerAlign.FindByAlignmentID(sAlignmentID)
                If Not cmChangeManager Is Nothing Then
                    Dim index2 As Integer = changeManagerAlign.IndexOf(cmChangeManager)
                    'register start Enummäßig
                    If changeManagerAlign.Count > (index2 + 1) Then
                        Dim cmchangeManager_AlignCmd As ChangeManager_AlignCmd = changeManagerAlign.Item(index2 + 1)
                        cmchangeManager_AlignCmd.START_ALIGN.PutText(sAlignmentID, ENUM_FIELD_TYPES.REF_ID, 2)
                        cmchangeManager_AlignCmd.START_ALIGN.ReDraw()
                    End If

                End If


                Schreibe_Ausrichten_EindrehenÜberWinkelVonMatrix1AufMatrix2_Two = True

            Catch ex As Exception
                ' The error is shown to the user instead of being rethrown, so callers see only
                ' the False result.
                Dim strMethod As String = String.Format("{0} - {1}", ConstClassName, "Schreibe_Ausrichten_EindrehenÜberWinkelVonMatrix1AufMatrix2_Two")
                MessageBox.Show(ex.Message, strMethod, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
            End Try

        End Function

    End Module

End Namespace
