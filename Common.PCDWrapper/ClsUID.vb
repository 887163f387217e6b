Imports PCDLRN

''' <summary>
''' The unique id (Hi, Lo) of one part-program command and the part program (Commands) it lives
''' in. Ids stay valid while commands are inserted or removed around the command, so a writer keeps
''' ClsUIDs instead of command positions and finds the command again with FindCommandFromUid.
''' </summary>
<Serializable>
Public Class ClsUidBase

    Public Property Hi As Integer
    Public Property Lo As Integer
    ' The live part program is not copied with a feature (ADObjectCloner.DeepCopy): a copy keeps Hi and Lo.
    <NonSerialized> Private _Cmds As Commands
    Public Property Cmds As Commands
        Get
            Return _Cmds
        End Get
        Set(value As Commands)
            _Cmds = value
        End Set
    End Property

    Public Sub New()
    End Sub

    Public Sub New(ByVal cmd As Command)
        Me.New(cmd, Nothing)
    End Sub

    ''' <summary>
    ''' Without _Cmds the command's own part program (cmd.Parent) is kept.
    ''' </summary>
    Public Sub New(ByVal cmd As Command, ByVal _Cmds As Commands)
        If cmd Is Nothing Then Throw New ArgumentNullException(NameOf(cmd))
        Dim _Hi As Integer, _Lo As Integer
        cmd.GetUniqueID(_Hi, _Lo)
        Hi = _Hi
        Lo = _Lo
        Cmds = If(_Cmds, cmd.Parent)
    End Sub

    ''' <summary>
    ''' The command with this id, or Nothing when it is no longer in the part program.
    ''' </summary>
    Public Function FindCommandFromUid() As Command
        If Cmds Is Nothing Then Return Nothing
        Return Cmds.FindByUniqueID(Hi, Lo)
    End Function

    ''' <summary>
    ''' Finds the command and sets the insertion point behind it, so the next added command
    ''' follows it.
    ''' </summary>
    Public Function FindCommandAndPositionCursorBehindIt() As Command
        Dim cmd As Command = FindCommandFromUid()
        If cmd IsNot Nothing Then Cmds.InsertionPointAfter(cmd)
        Return cmd
    End Function

    ''' <summary>
    ''' Finds the command and sets the insertion point in front of it (behind its predecessor),
    ''' so the next added command comes directly above it.
    ''' </summary>
    Public Function FindCommandAndPositionCursorAboveIt() As Command
        Dim cmd As Command = FindCommandFromUid()
        If cmd Is Nothing Then Return Nothing
        Dim all As List(Of Command) = AllCommands()
        Dim i As Integer = IndexIn(all, cmd)
        If i > 0 Then
            Cmds.InsertionPointAfter(all(i - 1))
        Else
            Cmds.InsertionPointAfter(Nothing)
        End If
        Return cmd
    End Function

    ''' <summary>
    ''' The ID of the command, or an empty string when it is gone.
    ''' </summary>
    Public ReadOnly Property ID As String
        Get
            Dim cmd As Command = FindCommandFromUid()
            Return If(cmd Is Nothing, String.Empty, cmd.ID)
        End Get
    End Property

    ''' <summary>
    ''' The zero-based position of the command in the part program, -1 when it is gone.
    ''' </summary>
    Public ReadOnly Property IndexInPP As Integer
        Get
            Dim cmd As Command = FindCommandFromUid()
            If cmd Is Nothing Then Return -1
            Return IndexIn(AllCommands(), cmd)
        End Get
    End Property

    ''' <summary>
    ''' Removes the command from the part program; False when it is gone.
    ''' </summary>
    Public Function Remove() As Boolean
        Dim cmd As Command = FindCommandFromUid()
        If cmd Is Nothing Then Return False
        cmd.Remove()
        Return True
    End Function

    Protected Function AllCommands() As List(Of Command)
        Dim all As New List(Of Command)
        If Cmds Is Nothing Then Return all
        For Each c As Command In Cmds
            all.Add(c)
        Next
        Return all
    End Function

    ''' <summary>The zero-based position of cmd in the part program, -1 when it is not there.</summary>
    Protected Function IndexIn(ByVal all As List(Of Command), ByVal cmd As Command) As Integer
        If Cmds Is Nothing OrElse cmd Is Nothing Then Return -1
        Return Cmds.IndexOf(cmd) - 1
    End Function

    Public Overrides Function ToString() As String
        Return $"{Hi}-{Lo}"
    End Function

End Class

''' <summary>
''' ClsUidBase with the structure helpers the writers use: the group that starts at the command,
''' the ESP dimension block behind a dimension, the moves of a contour point.
''' </summary>
<Serializable>
Public Class ClsUID
    Inherits ClsUidBase

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal cmd As Command)
        MyBase.New(cmd)
    End Sub

    Public Sub New(ByVal cmd As Command, ByVal _Cmds As Commands)
        MyBase.New(cmd, _Cmds)
    End Sub

    ''' <summary>The group that starts at this command.</summary>
    Public ReadOnly Property Group As ClsGroupUid
        Get
            Return New ClsGroupUid(Me)
        End Get
    End Property

    ''' <summary>This command taken as the dimension of an ESP block.</summary>
    Public ReadOnly Property DimensionUid As ClsDimensionUid
        Get
            Return New ClsDimensionUid(Me)
        End Get
    End Property

    ''' <summary>
    ''' Closes the group that starts at this command and returns the group start command.
    ''' </summary>
    Public Function CloseGroup() As Command
        Dim cmd As Command = FindCommandFromUid()
        If cmd IsNot Nothing Then cmd.ReDraw()
        Return cmd
    End Function

    ''' <summary>
    ''' The first command of the run of moves directly in front of this command (its approach
    ''' to the contour point); the command itself when no move precedes it.
    ''' </summary>
    Public Function GetFirstCommandOnContourPoint() As ClsCommandWrapper
        Dim cmd As Command = FindCommandFromUid()
        If cmd Is Nothing Then Return Nothing
        Dim all As List(Of Command) = AllCommands()
        Dim i As Integer = IndexIn(all, cmd)
        While i > 0 AndAlso all(i - 1).IsMove
            i -= 1
        End While
        Return New ClsCommandWrapper(all(i), Nothing)
    End Function

    ''' <summary>
    ''' The last command of the run of moves directly behind this command; the command itself
    ''' when no move follows it.
    ''' </summary>
    Public Function GetLastCommandOnContourPoint() As ClsCommandWrapper
        Dim cmd As Command = FindCommandFromUid()
        If cmd Is Nothing Then Return Nothing
        Dim all As List(Of Command) = AllCommands()
        Dim i As Integer = IndexIn(all, cmd)
        While i < all.Count - 1 AndAlso all(i + 1).IsMove
            i += 1
        End While
        Return New ClsCommandWrapper(all(i), Nothing)
    End Function

    ''' <summary>
    ''' The group (group start command to its matching group end) that starts at a command.
    ''' </summary>
    Public Class ClsGroupUid
        Private ReadOnly Uid As ClsUID

        Public Sub New(ByVal _Uid As ClsUID)
            Uid = _Uid
        End Sub

        ''' <summary>The matching group end, counting nested groups; Nothing when there is none.</summary>
        Public Function FindEndGroupCommand() As Command
            Dim startCmd As Command = Uid.FindCommandFromUid()
            If startCmd Is Nothing Then Return Nothing
            Dim all As List(Of Command) = Uid.AllCommands()
            Dim depth As Integer = 0
            For i As Integer = Uid.IndexIn(all, startCmd) To all.Count - 1
                Select Case all(i).Type
                    Case OBTYPE.OB__GROUP_OPEN
                        depth += 1
                    Case OBTYPE.OB__GROUP_CLOSE
                        depth -= 1
                        If depth = 0 Then Return all(i)
                End Select
            Next
            Return Nothing
        End Function

        ''' <summary>Removes the group start, everything in the group and the group end.</summary>
        Public Function Delete() As Boolean
            Dim startCmd As Command = Uid.FindCommandFromUid()
            If startCmd Is Nothing Then Return False
            Dim endCmd As Command = FindEndGroupCommand()
            If endCmd Is Nothing Then
                startCmd.Remove()
            Else
                CType(Uid.Cmds, ICommands).RemoveCommandRange(startCmd, endCmd)
            End If
            Return True
        End Function

        ''' <summary>Closes the group and sets the insertion point behind its group end.</summary>
        Public Function CloseGroupAndPositionCursonBehindEndGroupCommand() As Command
            Uid.CloseGroup()
            Dim endCmd As Command = FindEndGroupCommand()
            If endCmd IsNot Nothing Then Uid.Cmds.InsertionPointAfter(endCmd)
            Return endCmd
        End Function
    End Class

    ''' <summary>
    ''' An ESP dimension and the IF/END_IF checks written behind it.
    ''' </summary>
    Public Class ClsDimensionUid
        Private ReadOnly Uid As ClsUID

        Public Sub New(ByVal _Uid As ClsUID)
            Uid = _Uid
        End Sub

        ''' <summary>
        ''' The last END_IF behind the dimension (its axis lines, assignments and checks) before the
        ''' next dimension or label; Nothing when there is none.
        ''' </summary>
        Public Function FindLastEndIfForESPDimensionFromUid() As ClsUID
            Dim dimCmd As Command = Uid.FindCommandFromUid()
            If dimCmd Is Nothing Then Return Nothing
            Dim all As List(Of Command) = Uid.AllCommands()
            Dim lastEndIf As Command = Nothing
            For i As Integer = Uid.IndexIn(all, dimCmd) + 1 To all.Count - 1
                Dim c As Command = all(i)
                If c.Type = OBTYPE.DIMENSION_START_LOCATION OrElse c.Type = OBTYPE.OB__LABEL Then Exit For
                If c.Type = OBTYPE.END_IF Then lastEndIf = c
            Next
            If lastEndIf Is Nothing Then Return Nothing
            Return New ClsUID(lastEndIf, Uid.Cmds)
        End Function
    End Class

End Class

''' <summary>
''' The ids of several commands, e.g. all commands written into one group.
''' </summary>
<Serializable>
Public Class ClsUIDs
    Inherits List(Of ClsUID)
End Class
