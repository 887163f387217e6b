' Inserts flow-control commands into a PCDLRN command list: assignments, GOTOs, IF statements,
' IF/END IF and group start/end pairs, labels and ON ERROR commands. Every writer takes an anchor
' command, gets its parent Commands collection, moves the insertion point behind the anchor and
' adds one new command of a fixed OBTYPE, then fills in its FlowControlCommand or ID. Some writers
' reassign the ByRef anchor to the new command, so a caller's variable moves forward; the others
' leave it alone. The two block writers record start and end commands as ClsUID values. Exceptions
' are caught and reported with a message, and the result is then Nothing unless a command was
' already assigned to it.
Option Explicit On
Option Strict On
Imports System.Globalization.CultureInfo
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Diagnostics

Imports Common                  'COMMON._PCDCommon
Imports Common.PCDWrapper       'Class ClsUID
Imports Common.CommonEnumeration

Public Module Write_FlowControlCommands

    Private Point As PCDLRN.PointData = CType(CreateObject("PCDLRN.PointData"), PCDLRN.PointData)

    'Schreibt Zuweisung in den sLeftSide = sRightSide
    Public Function Schreibe_ASSIGNMENT(ByRef Cmd As PCDLRN.Command, sLeftSideOfExpression As String, sRightSideOfExpression As String) As PCDLRN.Command
        Schreibe_ASSIGNMENT = Nothing
        Try
            ' A Nothing anchor fails here with an exception, which is caught, so the function
            ' returns Nothing and nothing is inserted.
            Dim CmdColl As PCDLRN.Commands = Cmd.Parent
            CmdColl.InsertionPointAfter(Cmd)
            Schreibe_ASSIGNMENT = CmdColl.Add(PCDLRN.OBTYPE.ASSIGNMENT, True)
            With Schreibe_ASSIGNMENT.FlowControlCommand
                .SetLeftSideOfAssignment(sLeftSideOfExpression)
                .SetRightSideOfAssignment(sRightSideOfExpression)
            End With
        Catch ex As Exception
            Module_GlobalDeclarations.GenericExeptionMessage(ex, "Schreibe_ASSIGNMENT")
        End Try
    End Function

    Public Function Schreibe_GOTO_COMMANDEx(ByRef Cmd As PCDLRN.Command, sLabel As String) As PCDLRN.Command
        ' This caption is used only for the warning message box in the Catch branch.
        Dim MySchreibeGOTO_Cmd As String = String.Format(CurrentCulture, "{0} - {1}", "Write_FlowControlCommands", "Schreibe_GOTO_COMMANDEx")

        Schreibe_GOTO_COMMANDEx = Nothing
        Try
            Dim CmdColl As PCDLRN.Commands = Cmd.Parent
            CmdColl.InsertionPointAfter(Cmd)
            ' Reassigning the ByRef Cmd means the caller's variable now points at the new GOTO, so
            ' repeated calls append in order.
            Cmd = CmdColl.Add(PCDLRN.OBTYPE.GOTO_STMT, True)
            Cmd.Marked = True
            Cmd.FlowControlCommand.Label = sLabel
            Schreibe_GOTO_COMMANDEx = Cmd
        Catch ex As Exception
            MessageBox.Show(ex.Message, MySchreibeGOTO_Cmd, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Function


    Public Function Schreibe_GOTO_COMMAND(ByRef Cmd As PCDLRN.Command, sLabel As String, sTypeDescription As String) As PCDLRN.Command

        Schreibe_GOTO_COMMAND = Nothing
        Try
            Dim CmdColl As PCDLRN.Commands = Cmd.Parent
            CmdColl.InsertionPointAfter(Cmd)
            Dim FlowCmd As PCDLRN.FlowControlCmd = Nothing

            ' The match is an exact, case-sensitive string comparison. "End If" adds a bare END_IF
            ' and ignores sLabel; "Goto" adds a GOTO; any other text only shows a message and a
            ' trace line, adds nothing and returns Nothing, though the insertion point has already
            ' moved.
            Select Case sTypeDescription
                Case "End If"
                    Schreibe_GOTO_COMMAND = CmdColl.Add(PCDLRN.OBTYPE.END_IF, True)
                Case "Goto"
                    Schreibe_GOTO_COMMAND = CmdColl.Add(PCDLRN.OBTYPE.GOTO_STMT, True)
                    FlowCmd = Schreibe_GOTO_COMMAND.FlowControlCommand
                    FlowCmd.Label = sLabel

                    ' A dotted label is redirected to its base plus "_E". For example, "L1.3"
                    ' splits into "L1" and "3", giving "L1_E". A label with no dot, such as "L1",
                    ' keeps its original target.
                    Dim sSplitArr() As String = Split(sLabel, ".")
                    If sSplitArr.Length > 1 Then
                        Dim sLabelEndLabel As String = Join({sSplitArr(0), "_E"}, "")

                        ' Springbefehl auf _E ausrichten
                        ' Sicherstellen, dass Ziel existiert
                        CmdColl.Item(sLabelEndLabel)

                        ' Wenn existiert, dann auf _E setzen
                        If CmdColl.Item(sLabelEndLabel) IsNot Nothing Then
                            ' The redirect happens only when the collection returns an item for
                            ' "L1_E"; otherwise the GOTO keeps the dotted label as written.
                            FlowCmd.Label = sLabelEndLabel
                        End If
                    End If

                Case Else
                    MessageBox.Show("Unkown Command", sTypeDescription)
                    Trace.WriteLine(sTypeDescription)

            End Select
        Catch ex As Exception
            Module_GlobalDeclarations.GenericExeptionMessage(ex, "Schreibe_GOTO_COMMAND")
        End Try
    End Function


    ''' <summary>
    ''' Only "If" produces a command, an IF_STMT whose Expression is sExpression; other descriptions
    ''' insert nothing and return Nothing. The anchor Cmd is not reassigned.
    ''' </summary>
    Public Function Schreibe_IF_GOTO_COMMAND(ByRef Cmd As PCDLRN.Command, sExpression As String, sTypeDescription As String) As PCDLRN.Command
        'Wschl. kann man den TypeDescription-String weglassen, weil dieser eigentlich immer 'If' ist!
        Schreibe_IF_GOTO_COMMAND = Nothing
        Try
            Dim CmdColl As PCDLRN.Commands = Cmd.Parent
            CmdColl.InsertionPointAfter(Cmd)
            Select Case sTypeDescription
                Case "If"
                    Schreibe_IF_GOTO_COMMAND = CmdColl.Add(PCDLRN.OBTYPE.IF_STMT, True)
                    Schreibe_IF_GOTO_COMMAND.FlowControlCommand.Expression = sExpression
                Case Else
                    MessageBox.Show("Unkown Command", sTypeDescription)
                    Trace.WriteLine(sTypeDescription)

            End Select
        Catch ex As Exception
            Module_GlobalDeclarations.GenericExeptionMessage(ex, "Schreibe_IF_GOTO_COMMAND")
        End Try
    End Function


    'Erzeugt einen If-EndIf-Block in der Programmierung, und setzt die Reference auf die Uid's auf Start und End-Command
    Public Function Schreibe_IF_ENDIF_Block(ByRef Cmd As PCDLRN.Command, sExpression As String, ByRef uidStartIfCommand As ClsUID, ByRef uidEndIfCommand As ClsUID) As PCDLRN.Command
        Dim MySchreibeIF_ENDIF_Cmd As String = String.Format(CurrentCulture, "{0} - {1}", "Write_FlowControlCommands", "Schreibe_IF_ENDIF_Block")

        Schreibe_IF_ENDIF_Block = Nothing
        Try
            Dim CmdColl As PCDLRN.Commands = Cmd.Parent
            ' Order matters here. The IF is added behind the anchor, and then the insertion point
            ' moves behind the IF, so the result is anchor, IF, END_IF, with the pair adjacent.
            CmdColl.InsertionPointAfter(Cmd)
            Cmd = CmdColl.Add(PCDLRN.OBTYPE.IF_STMT, True)
            Cmd.Marked = True
            Cmd.FlowControlCommand.Expression = sExpression

            ' The start UID is taken before Cmd is overwritten; after the next Add, Cmd and the
            ' caller's variable hold the END_IF.
            uidStartIfCommand = New ClsUID(Cmd)
            CmdColl.InsertionPointAfter(Cmd)

            Cmd = CmdColl.Add(PCDLRN.OBTYPE.END_IF, True)
            Cmd.Marked = True
            uidEndIfCommand = New ClsUID(Cmd)

            ' The result is what FindCommandAndPositionCursorBehindIt gives for the IF's UID, not
            ' Cmd, which now refers to the END_IF.
            Schreibe_IF_ENDIF_Block = uidStartIfCommand.FindCommandAndPositionCursorBehindIt()

        Catch ex As Exception
            MessageBox.Show(ex.Message, MySchreibeIF_ENDIF_Cmd, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Function

    Public Function Schreibe_GROUP_Block(ByRef Cmd As PCDLRN.Command, sExpression As String, ByRef uidStartGroupCommand As ClsUID, ByRef uidEndGroupCommand As ClsUID) As PCDLRN.Command
        Dim MySchreibeGROUP_ENDGROUP As String = String.Format(CurrentCulture, "{0} - {1}", "Write_FlowControlCommands", "Schreibe_GROUP_Block")

        Schreibe_GROUP_Block = Nothing
        Try
            Dim CmdColl As PCDLRN.Commands = Cmd.Parent
            CmdColl.InsertionPointAfter(Cmd)
            Cmd = CmdColl.Add(PCDLRN.OBTYPE.GRP_START, True)
            Cmd.Marked = True
            ' For a group, sExpression is written as the command ID rather than as an expression.
            Cmd.ID = sExpression

            ' Same ordering as the IF block: anchor, GRP_START, GRP_END. The start UID is captured
            ' before Cmd moves on to the end command.
            uidStartGroupCommand = New ClsUID(Cmd)
            CmdColl.InsertionPointAfter(Cmd)

            Cmd = CmdColl.Add(PCDLRN.OBTYPE.GRP_END, True)
            Cmd.Marked = True
            uidEndGroupCommand = New ClsUID(Cmd)

            Schreibe_GROUP_Block = uidStartGroupCommand.FindCommandAndPositionCursorBehindIt()

        Catch ex As Exception
            MessageBox.Show(ex.Message, MySchreibeGROUP_ENDGROUP, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Function

    '-----------------------------
    Public Function Schreibe_LABEL_CMD(ByRef Cmd As PCDLRN.Command, sLabel As String, Optional ByRef _Uid As ClsUID = Nothing) As PCDLRN.Command
        '---
        'Schreibt einen Label Befehl in das Programm
        '---
        Dim MySchreibeLabel_Cmd As String = String.Format("{0} - {1}", "Write_FlowControlCommands", "Schreibe_LABEL_CMD")

        Schreibe_LABEL_CMD = Nothing
        Try
            ' A label containing a dot is never written. The anchor is returned unchanged and _Uid
            ' keeps whatever the caller passed. This matches the GOTO writer, which redirects
            ' dotted targets to a "_E" label.
            If Split(sLabel, ".").Length > 1 Then
                Schreibe_LABEL_CMD = Cmd
                Exit Function
            End If

            Dim CmdColl As PCDLRN.Commands = Cmd.Parent
            CmdColl.InsertionPointAfter(Cmd)

            Schreibe_LABEL_CMD = CmdColl.Add(PCDLRN.OBTYPE.LABEL, True)
            Schreibe_LABEL_CMD.FlowControlCommand.Label = sLabel

            ' When the optional _Uid is omitted, this UID is created but the caller cannot see it.
            _Uid = New ClsUID(Schreibe_LABEL_CMD)

        Catch ex As Exception
            MessageBox.Show(ex.Message, MySchreibeLabel_Cmd, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        ' If an exception occurs after the Add, the new label command is still returned even
        ' though the message box reported a failure.
        Return Schreibe_LABEL_CMD
    End Function


    'Siehe PG.2: "Befehl(e): ONERROR (Diplomarbeit web, S. 9"
    Public Function Schreibe_ONERROR(ByRef Cmd As PCDLRN.Command, ByRef FlowControlCmdToRead As PCDLRN.FlowControlCmd) As PCDLRN.Command
        Dim ErrType As PCDLRN.ENUM_ERROR_TYPES
        Dim ErrMode As PCDLRN.ENUM_ERROR_MODES

        Schreibe_ONERROR = Nothing
        Try
            ' A missing source command returns Nothing before the insertion point is touched, so
            ' the program stays unchanged.
            If FlowControlCmdToRead Is Nothing Then
                Schreibe_ONERROR = Nothing
                Exit Function
            End If

            Dim CmdColl As PCDLRN.Commands = Cmd.Parent
            CmdColl.InsertionPointAfter(Cmd)

            ' Error type, error mode and label are copied from an existing FlowControlCmd, so the
            ' new ON ERROR duplicates the source's behaviour.
            ErrType = FlowControlCmdToRead.ErrorType
            ErrMode = FlowControlCmdToRead.ErrorMode

            Schreibe_ONERROR = CmdColl.Add(PCDLRN.OBTYPE.ON_ERROR, True)
            With Schreibe_ONERROR.FlowControlCommand
                .ErrorType = ErrType
                .ErrorMode = ErrMode
                .Label = FlowControlCmdToRead.Label
            End With
        Catch ex As Exception
            Module_GlobalDeclarations.GenericExeptionMessage(ex, "Schreibe_ONERROR")
        End Try
    End Function

End Module
