' Copies a comment command from a source program into the target program, merging it into the
' previous command when that command is already a comment. The merge keeps consecutive comments
' together in one command instead of adding a new one for each.
Option Explicit On
Option Infer On

Imports Common.ProcessIPDFile
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.SerializableCommentClasses
Imports PCDLRN
Public Module Write_CommentCommands

    Private iCount As Integer
    Private Point As PCDLRN.PointData = CreateObject("PCDLRN.PointData")

    ''' <summary>
    ''' When Cmd is a comment, only the source text is appended as a new line; Cmd keeps its own
    ''' type and ID and is returned unchanged. Otherwise a SET_COMMENT is inserted after Cmd with
    ''' type, text and ID copied.
    ''' </summary>
    Public Function Schreibe_SET_COMMENT(ByRef Cmd As PCDLRN.Command, ByVal InnerCmd As PCDLRN.Command,
                                         ByVal ArmAssignment As ENUM_ARMASSIGNMENT) As PCDLRN.Command

        Schreibe_SET_COMMENT = Nothing
        Try

            Dim Cmds As PCDLRN.Commands = Cmd.Parent

            Dim CommentCmnd As PCDLRN.Comment = InnerCmd.CommentCommand

            ' Hat der Feature einen Kommentar, dann mit | einfügen, sonst eine NEW_COMMENT - befehl absetzen


            If Cmd.IsComment = True Then
                Cmd.CommentCommand.AddLine(CommentCmnd.Comment)
            Else
                Cmds.InsertionPointAfter(Cmd)
                Cmd = Cmds.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                Dim Comm As PCDLRN.Comment = Cmd.CommentCommand
                Comm.CommentType = CommentCmnd.CommentType
                Comm.Comment = CommentCmnd.Comment
                Comm.ID = CommentCmnd.ID
            End If

            Return Cmd

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_SET_COMMENT")
        End Try

    End Function

End Module
