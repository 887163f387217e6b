' Wraps commands in a named group of the part program by using two temporary label commands as
' placeholders. Schreibe_GruppenLabel writes a start label followed by an end label and leaves the
' insertion point between them, so later commands fill that gap. Schreibe_Gruppe then finds both
' labels by their fixed names. It puts a group-begin command before the start label and a
' group-end command after the end label, deletes the labels and leaves the insertion point after
' the group end. The label sub must therefore run before the group sub, or the group sub finds no
' labels and does nothing. Both subs skip the same two write modes.
Option Strict Off
Option Explicit On 

Imports Common
Imports System.Runtime.InteropServices
Imports PCDLRN
Imports Common.BasisKlassen
Imports Common.ProcessINSFile

Namespace WriteFeaturesToPP
Public Module Module_SchreibeGruppe
    '
    Public Const CONST_GROUPSTART_LABEL As String = "TMP_GROUPSTART"
    Public Const CONST_GROUPEND_LABEL As String = "TMP_GROUPEND"
    '
    Public Sub Schreibe_GruppenLabel(ByRef CmdToInsertAt As Command, ByVal IsWrittenAs As ClsWriteMode, ByVal ArmAssignment As ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT)
        Try
            Select Case IsWrittenAs.IsWrittenAS
                ' No labels are written for these two write modes, matching the early exit in
                ' Schreibe_Gruppe.
                Case ClsWriteMode.ENUM_WRITTEN_AS.VCFilz_PublicStructure, ClsWriteMode.ENUM_WRITTEN_AS.POP_GridReturnPlaneList
                Case Else
                    Dim mLastHandledCommand As Command = CmdToInsertAt
                    Dim TempCmds As PCDLRN.Commands = mLastHandledCommand.Parent
                    '
                    TempCmds.InsertionPointAfter(mLastHandledCommand)
                    Call Schreibe_DMISLikeToPP.Schreibe_Sprungmarke(mLastHandledCommand, CONST_GROUPSTART_LABEL, ArmAssignment)
                    Dim UniqueID As Integer
                    Dim UniqueIDSub As Integer

                    '                                                                   Save UniqueID of the start label
                    mLastHandledCommand.GetUniqueID(UniqueID, UniqueIDSub)
                    '
                    Call Schreibe_DMISLikeToPP.Schreibe_Sprungmarke(mLastHandledCommand, CONST_GROUPEND_LABEL, ArmAssignment)
                    '                                                                   Get the start label by UniqueID
                    mLastHandledCommand = TempCmds.FindByUniqueID(UniqueID, UniqueIDSub)
                    ' Setting the insertion point after the start label places later commands
                    ' between the two labels. For example, the list becomes Cmd, START, new
                    ' commands, END.
                    TempCmds.InsertionPointAfter(mLastHandledCommand)
                    ' The caller receives the start label as its new reference command.
                    CmdToInsertAt = mLastHandledCommand
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module_SchreibeGruppe - Schreibe_GruppenLabel()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub
    '
    Public Sub Schreibe_Gruppe(ByRef CmdToInsertAt As Command, ByVal ArmAssignment As ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT, ByVal GroupID As String, _
                                ByVal IsWriteMode As ProcessINSFile.ProcessINSFile.ClsWriteMode, ByVal Firma As CommonEnumerations.ENUM_COMPANIES)
        '
        Dim StartCmd As Command
        Dim EndCmd As Command
        '                                                               changed 17.03.06
        Dim mLastHandledCommand As Command
        Dim TempCmds As Commands
        '
        Try

            Select Case IsWriteMode.IsWrittenAS

                Case ClsWriteMode.ENUM_WRITTEN_AS.VCFilz_PublicStructure, ClsWriteMode.ENUM_WRITTEN_AS.POP_GridReturnPlaneList
                    Exit Sub

                Case Else
                    If CmdToInsertAt Is Nothing Then Exit Sub
                    mLastHandledCommand = CmdToInsertAt
                    TempCmds = mLastHandledCommand.Parent
                    TempCmds.InsertionPointAfter(mLastHandledCommand)
                    Dim GroupName As String = GroupID
                    Dim UniqueID1, UniqueIDSub1, UniqueID2, UniqueIDSub2 As Integer
                    '                                                           append _TELRILIN or _GROUP to GroupID
                    Select Case Firma
                        ' The group name gets _TELRILIN for these companies and _GROUP otherwise, e.g.
                        ' "A12" becomes "A12_TELRILIN".
                        Case CommonEnumerations.ENUM_COMPANIES.IXVIVAN, CommonEnumerations.ENUM_COMPANIES.LORNEREN_KO, CommonEnumerations.ENUM_COMPANIES.VW
                            GroupName = GroupName & "_" & "TELRILIN"
                        Case Else
                            GroupName = GroupName & "_" & "GROUP"
                    End Select

                    StartCmd = TempCmds.Item(CONST_GROUPSTART_LABEL)
                    EndCmd = TempCmds.Item(CONST_GROUPEND_LABEL)
                    ' With no labels, from a missing or failed Schreibe_GruppenLabel call, nothing
                    ' is written.
                    If StartCmd Is Nothing OrElse EndCmd Is Nothing Then
                        Exit Sub
                    End If
                    '
                    TempCmds.InsertionPointAfter(StartCmd)
                    '                                                       changed 15.06.06
                    '                                                       new method because:
                    '   Scenario:   Write a GroupLabel in PrologueEpilogue then create a new VWParam
                    '               now CmdToInsertAt is the new VWParam BUT the Sequence has no visible effect
                    '               it will turn up somewhere in the middle of writing
                    '
                    TempCmds.InsertionPointAfter(StartCmd)
                    ' Prev moves StartCmd to the command before the start label, so the group
                    ' begin goes in front of the label and the label ends up inside the group.
                    ' StartCmd no longer refers to the label after this.
                    StartCmd.Prev()
                    TempCmds.InsertionPointAfter(StartCmd)
                    '
                    mLastHandledCommand = TempCmds.Add(OBTYPE.ob_GroupsBeg, True)
                    '
                    Call Schreibe_DMISLikeToPP.Sub_AssignArm(mLastHandledCommand, ArmAssignment, False)
                    mLastHandledCommand.PutText(GroupName, ENUM_FIELD_TYPES.DPO_NAME, 0)
                    mLastHandledCommand.Marked = True
                    ' The group begin's ID is saved so it can be found again after further inserts
                    ' and the label removal.
                    mLastHandledCommand.GetUniqueID(UniqueID1, UniqueIDSub1)
                    '
                    TempCmds.InsertionPointAfter(EndCmd)
                    ' Adding after the end label closes the group behind everything written
                    ' between the labels. The result is Begin, START, contents, END, End before
                    ' the labels are deleted.
                    mLastHandledCommand = TempCmds.Add(OBTYPE.ob_GroupsEnd, True)
                    Call Schreibe_DMISLikeToPP.Sub_AssignArm(mLastHandledCommand, ArmAssignment, False)
                    mLastHandledCommand.Marked = True
                    mLastHandledCommand.ReDraw()

                    mLastHandledCommand.GetUniqueID(UniqueID2, UniqueIDSub2)
                    '                                                           changed 17.03.06
                    mLastHandledCommand = TempCmds.FindByUniqueID(UniqueID1, UniqueIDSub1)
                    mLastHandledCommand.ReDraw()
                    TempCmds.InsertionPointAfter(mLastHandledCommand)

                    ' Both labels are looked up again by name because StartCmd was moved off its
                    ' label by Prev above.
                    StartCmd = TempCmds.Item(CONST_GROUPSTART_LABEL)
                    EndCmd = TempCmds.Item(CONST_GROUPEND_LABEL)
                    StartCmd.Remove()
                    EndCmd.Remove()
                    mLastHandledCommand = TempCmds.FindByUniqueID(UniqueID1, UniqueIDSub1)
                    ' The toggle field is set on the group begin only after the labels are gone,
                    ' and the begin is found again by its saved ID.
                    mLastHandledCommand.SetToggleString(1, ENUM_FIELD_TYPES.general36, 0)
                    mLastHandledCommand = TempCmds.FindByUniqueID(UniqueID2, UniqueIDSub2)
                    '       sets the InsertionPoint after the last command of the group
                    '       changed 16.03.06
                    TempCmds.InsertionPointAfter(mLastHandledCommand)
                    ' The group end becomes the caller's reference, so later writing continues
                    ' behind the finished group.
                    CmdToInsertAt = mLastHandledCommand
            End Select
            '
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module_SchreibeGruppe - Schreibe_Gruppe()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub
End Module
End Namespace
