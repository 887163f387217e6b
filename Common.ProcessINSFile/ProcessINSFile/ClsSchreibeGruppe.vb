' Inserts a group start and a group end command into a PCDLRN part program directly after a given
' command, and writes the group ID into the start command. Both new commands are kept as wrappers
' in wStartGroup and wEndGroup. The caller's command reference is then moved to the group end, so
' later writes continue behind the group.
Imports BasisKlassen
Imports Common.Math.SOLLETIX
Imports Common.CommonEnumerations
Imports System.Windows

Namespace ProcessINSFile
    <Serializable()>
    Public Class ClsSchreibeGruppe
        Inherits ClsSchreibeBaseClass

        Sub New()

        End Sub

        Sub New(_CSVFeature As ClsCSVFeature)
            MyBase.New(_CSVFeature)
        End Sub

        Private Const CONST_GROUPSTART_LABEL As String = "TMP_GROUPSTART"
        Private Const CONST_GROUPEND_LABEL As String = "TMP_GROUPEND"

        Public Property wStartGroup As PCDWrapper.ClsCommandWrapper
        Public Property wEndGroup As PCDWrapper.ClsCommandWrapper

        ''' <summary>
        ''' Returns True once both commands are written. It returns False without touching the
        ''' program when CmdToInsertAt is Nothing. It also returns False after any exception, which
        ''' is only shown in a message box, so the start command may already exist when False comes
        ''' back.
        ''' </summary>
        Public Function SchreibeGruppe(ByRef CmdToInsertAt As PCDLRN.Command, _GroupID As String) As Boolean
            Dim bReturn As Boolean = False
            Try
                If CmdToInsertAt Is Nothing Then
                    bReturn = False
                    Return bReturn

                End If

                ' Nun schreiben

                With CmdToInsertAt.Parent
                    .InsertionPointAfter(CmdToInsertAt)
                    Dim wCommand As PCDLRN.Command = .Add(PCDLRN.OBTYPE.PCDLRN_OBTYPE_GROUP_START, True)
                    ' The group ID goes into the start command's comment field at index 0; the end
                    ' command gets no text.
                    wCommand.PutText(_GroupID, PCDLRN.ENUM_FIELD_TYPES.PCDLRN_COMMAND_COMMENT, 0)
                    wCommand.Marked = True
                    Me.wStartGroup = New PCDWrapper.ClsCommandWrapper(wCommand, Nothing)


                    wCommand = .Add(PCDLRN.OBTYPE.PCDLRN_OBTYPE_GROUP_END, True)
                    wCommand.Marked = True
                    wCommand.ReDraw()

                    Me.wEndGroup = New PCDWrapper.ClsCommandWrapper(wCommand, Nothing)

                    Me.wStartGroup.Uid.FindCommandAndPositionCursorBehindIt().ReDraw()

                    ' CmdToInsertAt becomes the group end command, so a caller passing it on to
                    ' another writer inserts after the group.
                    CmdToInsertAt = Me.wEndGroup.Uid.FindCommandAndPositionCursorBehindIt()
                    bReturn = True

                End With

            Catch ex As Exception
                Dim StrMethodeName As String = String.Format(Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsSchreibeGruppe", "SchreibeGruppe")
                MessageBox.Show(ex.Message, StrMethodeName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return bReturn

        End Function

    End Class


End Namespace
