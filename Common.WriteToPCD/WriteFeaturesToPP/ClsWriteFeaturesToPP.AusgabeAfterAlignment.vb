' Inserts one circle-measurement command into the open PCDLRN part program for each PMP feature,
' placing them one after another. The shared fields cmd and cmds act as a moving cursor: each step
' sets the insertion point after cmd, adds a command and makes it the new cmd, so the order of
' these assignments decides where everything lands. When grouping is enabled, each circle is
' placed inside its own start/end group pair. A progress bar and the grid row of the current
' feature show how far the run has got, and any exception ends the whole run.
Imports System.Drawing
Imports Common
Imports Common.BasisKlassen
Imports Common.Math.WAI
Imports Common.CommonEnumerations
Imports Common.WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.ProcessThePPCommands
Imports Common.PCDWrapper.ClsUID
Imports PCDLRN
Imports Common.PCDWrapper.ClsAlignmentUID
Imports Common.PCDWrapper.ClsVerknBasisSWUID
Imports Common.PCDWrapper.ClsMasterArmCommand
Imports Common.ProcessINSFile.VWLochmessung
Imports System.Windows.Forms
Imports Common.PCDWrapper.WinAppInsp.clsWinAppInsp

Namespace WriteFeaturesToPP
    Partial Public Class ClsWriteFeaturesToPP
        ''' <summary>
        ''' Names positions for a new command: after a group start, after a group end, at the end of
        ''' the program, or after an existing label.
        ''' </summary>
        Enum InsertionPoint
            BEHIND_STARTGROUP_CMD
            BEHIND_ENDGROUP_CMD
            AT_END_OF_PP
            BEHIND_EXISTING_LABEL
        End Enum

#Region "Merkmale aus PMPFeatures ausgeben (kommt nach AsB)"
        ''' <summary>
        ''' Ausgabe der Messevents der Programmierpunkte (Überhöhungsmessung)
        ''' </summary>
        ''' <remarks>
        ''' Die Überhöhungsmessung wird nicht mehr unterstützt
        ''' </remarks>
        Public Sub AusgabePMPFeaturesAfterAlignment(ByRef myPMPFeaturesToWrite As Common.ProcessINSFile.ProcessINSFile.PMPFeatures,
                                                     ByRef curDGV As DataGridView,
                                                     ByRef curPGB As ProgressBar,
                                                     ByVal bCheckFeature As Boolean)
            Dim iIdx As Integer
            Try
                Dim CurPMP As New Common.ProcessINSFile.ProcessINSFile.PMPFeature
                ' The bar runs from 0 to the feature count in steps of one, so it reaches Maximum
                ' on the last feature; with an empty collection the loop never runs and Finally
                ' just hides the bar.
                With curPGB
                    .Value = 0
                    .Visible = True
                    .Maximum = myPMPFeaturesToWrite.Count
                    .Minimum = 0
                    .Step = 1
                End With
                For Each CurPMP In myPMPFeaturesToWrite
                    curPGB.PerformStep()
                    curPGB.Refresh()
                    ' iIdx is 1-based for the status text, so the third of ten features shows "3 …
                    ' 10".
                    iIdx += 1
                    m_Pcd.StatusBar = res.Read_ResX(m_Language, "msgModFeatureSchreiben") & " " & CurPMP.ID &
                                 " " & iIdx & " " & res.Read_ResX(m_Language, "msgModEinlesenVon") & " " & myPMPFeaturesToWrite.Count
                    ' RowIndexInGrid must be a valid row of curDGV, otherwise the exception aborts
                    ' all remaining features through the Catch.
                    curDGV.Rows(CurPMP.RowIndexInGrid).DefaultCellStyle.BackColor = Color.Yellow
                    curDGV.FirstDisplayedScrollingRowIndex = CurPMP.RowIndexInGrid
                    curDGV.Refresh()
                    cmds.InsertionPointAfter(cmd)
                    cmd.SetMasterArm()
                    ' Both default to cmd, so restoring cmd from cmdGroupEnd later still leaves
                    ' the cursor on a real command when grouping is off.
                    Dim cmdGroupStart As PCDLRN.Command = cmd
                    Dim cmdGroupEnd As PCDLRN.Command = cmd
                    If My.Settings.bGruppieren Then
                        cmds.InsertionPointAfter(cmd)
                        ' Start and end group are added next to each other; the circle goes
                        ' between them because cmd is set back to the start at the end of this
                        ' block.
                        cmd = cmds.Add(OBTYPE.OBTYPE_STARTGROUP, True)
                        cmd.ID = CurPMP.ID & "_GROUP"
                        cmd.Marked = True
                        cmd.ReDraw()
                        cmdGroupStart = cmd
                        cmds.InsertionPointAfter(cmd)
                        cmd = cmds.Add(OBTYPE.OBTYPE_ENDGROUP, True)
                        cmd.Marked = True
                        cmd.ReDraw()
                        cmdGroupEnd = cmd
                        ' Copies each group command's block text into the other's label field, so
                        ' the start and end commands each carry their partner's text.
                        Dim sGroupText As String = cmdGroupEnd.GetText(ENUM_FIELD_TYPES.FIELD_TYPE_DCC_BLOCK, 0)
                        cmdGroupStart.PutText(sGroupText, ENUM_FIELD_TYPES.FIELD_TYPE_DCC_LABEL, 0)
                        sGroupText = cmdGroupStart.GetText(ENUM_FIELD_TYPES.FIELD_TYPE_DCC_BLOCK, 0)
                        cmdGroupEnd.PutText(sGroupText, ENUM_FIELD_TYPES.FIELD_TYPE_DCC_LABEL, 0)
                        cmd = cmdGroupStart
                    End If
                    cmds.InsertionPointAfter(cmd)
                    cmds.InsertionPointAfter(cmd)
                    cmd = cmds.Add(OBTYPE.OBTYPE_MEASURECIRCLE, True)

                    ' The command ID is the bare feature ID, while the visible label gets the
                    ' "HF_" prefix.
                    cmd.ID = CurPMP.ID
                    cmd.PutText("HF_" & CurPMP.ID, ENUM_FIELD_TYPES.FIELD_TYPE_LABEL, 0)
                    cmd.SetToggleString(1, ENUM_FIELD_TYPES.FIELD_TYPE_CIRCLE_METHOD, 0) 'By3ptsInPlane

                    ' The CAD nominal and edge fields both get the same position and vector from
                    ' the feature.
                    cmd.PutText(CurPMP.XVal.ToString(), ENUM_FIELD_TYPES.FIELD_TYPE_CAD_X, 0)
                    cmd.PutText(CurPMP.YVal.ToString(), ENUM_FIELD_TYPES.FIELD_TYPE_CAD_Y, 0)
                    cmd.PutText(CurPMP.ZVal.ToString(), ENUM_FIELD_TYPES.FIELD_TYPE_CAD_Z, 0)
                    cmd.PutText(CurPMP.XVec.ToString(), ENUM_FIELD_TYPES.FIELD_TYPE_CAD_I, 0)
                    cmd.PutText(CurPMP.YVec.ToString(), ENUM_FIELD_TYPES.FIELD_TYPE_CAD_J, 0)
                    cmd.PutText(CurPMP.ZVec.ToString(), ENUM_FIELD_TYPES.FIELD_TYPE_CAD_K, 0)

                    cmd.PutText(CurPMP.XVal.ToString(), ENUM_FIELD_TYPES.FIELD_TYPE_EDGE_X, 0)
                    cmd.PutText(CurPMP.YVal.ToString(), ENUM_FIELD_TYPES.FIELD_TYPE_EDGE_Y, 0)
                    cmd.PutText(CurPMP.ZVal.ToString(), ENUM_FIELD_TYPES.FIELD_TYPE_EDGE_Z, 0)
                    cmd.PutText(CurPMP.XVec.ToString(), ENUM_FIELD_TYPES.FIELD_TYPE_EDGE_I, 0)
                    cmd.PutText(CurPMP.YVec.ToString(), ENUM_FIELD_TYPES.FIELD_TYPE_EDGE_J, 0)
                    cmd.PutText(CurPMP.ZVec.ToString(), ENUM_FIELD_TYPES.FIELD_TYPE_EDGE_K, 0)

                    cmd.ReDraw()
                    cmd.Marked = True

                    ' Kommentar einfügen unabhängig von den Einstellungen Wiederholgenau- oder nicht wiederholgenau-messen
                    SchreibeKommentareZeile(CurPMP, myVALVIVIAPlanProperties.ZweiarmProgrammJaNein)
                    ' The third argument is passed as True here.
                    SchreibeZugehörendesQualitätskriterium(CurPMP, myVALVIVIAPlanProperties.ZweiarmProgrammJaNein, True)

                    ' Moves the cursor to the group end so that the next feature's group is added
                    ' after this group, not inside it.
                    If My.Settings.bGruppieren Then
                        cmd = cmdGroupEnd
                    End If

                    cmds.InsertionPointAfter(cmd)
                Next
            Catch ex As Exception
                ' Features already inserted before the failure stay in the part program.
                GenericExeptionMessage(ex, "AusgabePMPFeaturesAfterAlignment")
            Finally
                curPGB.Visible = False
            End Try
        End Sub
#End Region

    End Class
End Namespace
