' Inserts an incremental move into the part program directly after a given command, with the arm
' assigned and X, Y, Z offsets written with ten decimals.
Namespace Global.Common.WriteToPCD

    Public Class MoveCommand
        ''' <summary>
        ''' A standard fixed-point format with ten decimals in the current culture; for example, 1.5
        ''' becomes 1.5000000000, or 1,5000000000 where the culture uses a decimal comma.
        ''' </summary>
        Public Const F As String = "F10"


        ''' <summary>
        ''' Returns True only when every step succeeds. Because cmd is ByRef, the caller's reference
        ''' is replaced by the new move command, which happens even if a later step throws and False
        ''' is returned.
        ''' </summary>
        Public Shared Function IncrementalMove(ByRef cmd As PCDLRN.Command, _
                                               ByVal X As Double, _
                                               ByVal Y As Double, _
                                               ByVal Z As Double, _
                                               ByVal ArmAssignment As Common.ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT) As Boolean

            Const sSubOrFunctionName As String = "MoveCommand - IncrementalMove()"
            Dim bRet As Boolean = False

            Dim oCmds As PCDLRN.Commands


            Try
                Dim bIsLaserProbeActive As Boolean
                bIsLaserProbeActive = Common.ProcessINSFile.ProcessINSFile.VerifyIf.IsLaserProbeActive(cmd)
                ' With a laser probe active, nothing is inserted and cmd is left unchanged.
                If bIsLaserProbeActive Then
                    Return False
                End If

                oCmds = cmd.Parent
                oCmds.InsertionPointAfter(cmd)
                cmd = oCmds.Add(PCDLRN.OBTYPE.OBIMOVE, True)
                WriteFeaturesToPP.Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, ArmAssignment, False)
                ''Wichtig sonst Fehermeldung
                cmd.Marked = True
                ' Both the move mode and the move type are switched to incremental, so the targets
                ' below act as offsets from the current position.
                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.FIELDTYPE_IMOVEMODE_INCR, 0)
                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.FIELDTYPE_CMOVETYPE_INCR, 0)

                cmd.PutText(X.ToString(F), PCDLRN.ENUM_FIELD_TYPES.FIELDTYPE_XTARGET, 0)
                cmd.PutText(Y.ToString(F), PCDLRN.ENUM_FIELD_TYPES.FIELDTYPE_YTARGET, 0)
                cmd.PutText(Z.ToString(F), PCDLRN.ENUM_FIELD_TYPES.FIELDTYPE_ZTARGET, 0)
                bRet = True
            Catch ex As Exception
                MessageBox.Show(ex.Message, sSubOrFunctionName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

            Return bRet
        End Function

    End Class

End Namespace
