' PCDLRN stand-in: a plain in-memory stand-in for PC-DMIS's automation library, written from the project's callers.
' Commands is an ordered list with an insertion point; a Command is a handle on one entry (Next/Prev move the handle).

Namespace PCDLRN

    Partial Public Interface ICommands
        Function Add(Type As OBTYPE, Optional InsAfterMarked As Boolean = True) As Command
        Function InsertionPointAfter(Cmd As Command) As Boolean
        ReadOnly Property Count As Integer
    End Interface

    Partial Public Class Commands
        Implements ICommands, IEnumerable
        Friend ReadOnly Nodes As New List(Of CommandData)
        Private m_Insert As CommandData
        Private m_NextUid As Integer

        Friend Sub New(parent As PartProgram)
            Me.Parent = parent
        End Sub

        ''' Commands of a toolkit command (ToolkitInternalCommands) have no part program.
        Friend Sub New(owner As CommandData)
            Me.Owner = owner
        End Sub

        Friend ReadOnly Owner As CommandData
        Public ReadOnly Property Parent As PartProgram
        Public ReadOnly Property Application As Application
            Get
                Return If(Parent Is Nothing, Nothing, Parent.Application)
            End Get
        End Property
        Public ReadOnly Property Count As Integer Implements ICommands.Count
            Get
                Return Nodes.Count
            End Get
        End Property

        ''' Creates a command of that type after the insertion point; the point moves on to it.
        Public Function Add(Type As OBTYPE, Optional InsAfterMarked As Boolean = True) As Command Implements ICommands.Add
            Return New Command(Insert(New CommandData(Me, Type)))
        End Function

        ''' A toolkit (custom) command, identified by its creation GUID; its type is 32000, as the callers look for it.
        Public Function AddByCreationGuid(CreationGuid As String, Optional InsAfterMarked As Boolean = True) As Command
            Dim d As New CommandData(Me, CType(32000, OBTYPE)) With {.IsToolkit = True, .CreationGuid = CreationGuid}
            Return New Command(Insert(d))
        End Function

        Private Function Insert(d As CommandData) As CommandData
            m_NextUid += 1
            d.UidLo = m_NextUid
            Dim i As Integer = If(m_Insert Is Nothing, -1, Nodes.IndexOf(m_Insert))
            Nodes.Insert(i + 1, d)
            m_Insert = d
            Return d
        End Function

        Public Function InsertionPointAfter(Cmd As Command) As Boolean Implements ICommands.InsertionPointAfter
            If Cmd Is Nothing OrElse Not Nodes.Contains(Cmd.Data) Then Return False
            m_Insert = Cmd.Data
            Return True
        End Function

        ''' 1-based index or the command's ID; Nothing if there is none (no command is found by an empty name).
        Public Function Item(NameOrNum As Object) As Command
            Dim d As CommandData
            If TypeOf NameOrNum Is Command Then
                d = DirectCast(NameOrNum, Command).Data
                If Not Nodes.Contains(d) Then d = Nothing
            ElseIf TypeOf NameOrNum Is String Then
                Dim s As String = CStr(NameOrNum)
                d = Nodes.FirstOrDefault(Function(n) s <> "" AndAlso String.Equals(n.ID, s, StringComparison.OrdinalIgnoreCase))
                If d Is Nothing AndAlso Integer.TryParse(s, Nothing) Then d = NodeAt(CInt(s))
            Else
                d = NodeAt(CInt(NameOrNum))
            End If
            Return If(d Is Nothing, Nothing, New Command(d))
        End Function
        ''' The same look-up as Item, as the list's default member: cmds(x).
        Default Public ReadOnly Property Entry(NameOrNum As Object) As Command
            Get
                Return Item(NameOrNum)
            End Get
        End Property

        Private Function NodeAt(i As Integer) As CommandData
            If i < 1 OrElse i > Nodes.Count Then Return Nothing
            Return Nodes(i - 1)
        End Function

        ''' 1-based position, 0 if the command is not in this list.
        Public Function IndexOf(Cmd As Command) As Integer
            If Cmd Is Nothing Then Return 0
            Return Nodes.IndexOf(Cmd.Data) + 1
        End Function

        ''' The command after which the next one is inserted.
        Public ReadOnly Property CurrentCommand As Command
            Get
                Return If(m_Insert Is Nothing, Nothing, New Command(m_Insert))
            End Get
        End Property

        Public ReadOnly Property LastCommand As Command
            Get
                Return If(Nodes.Count = 0, Nothing, New Command(Nodes(Nodes.Count - 1)))
            End Get
        End Property

        ''' The alignment in force at the insertion point: the last START_ALIGN whose block is closed by its END_ALIGN
        ''' up to there, or a RECALL_ALIGN outside an open block, whichever comes later.
        Public ReadOnly Property CurrentAlignment As Command
            Get
                Dim last As Integer = If(m_Insert Is Nothing, -1, Nodes.IndexOf(m_Insert))
                Dim inForce As CommandData = Nothing, openStart As CommandData = Nothing
                For i As Integer = 0 To last
                    Select Case Nodes(i).Type
                        Case OBTYPE.START_ALIGN : openStart = Nodes(i)
                        Case OBTYPE.END_ALIGN : If openStart IsNot Nothing Then inForce = openStart : openStart = Nothing
                        Case OBTYPE.RECALL_ALIGN : If openStart Is Nothing Then inForce = Nodes(i)
                    End Select
                Next
                Return If(inForce Is Nothing, Nothing, New Command(inForce))
            End Get
        End Property

        Public Function FindByUniqueID(Hi As Integer, Lo As Integer) As Command
            Dim d As CommandData = Nodes.FirstOrDefault(Function(n) n.UidHi = Hi AndAlso n.UidLo = Lo)
            Return If(d Is Nothing, Nothing, New Command(d))
        End Function

        ''' Removes the commands from index First to Last (1-based, inclusive).
        Public Function RemoveRange(First As Integer, Last As Integer) As Boolean
            If First < 1 OrElse Last > Nodes.Count OrElse First > Last Then Return False
            For i As Integer = Last To First Step -1
                RemoveNode(Nodes(i - 1))
            Next
            Return True
        End Function

        Friend Sub RemoveNode(d As CommandData)
            Dim i As Integer = Nodes.IndexOf(d)
            If i < 0 Then Return
            If m_Insert Is d Then m_Insert = If(i > 0, Nodes(i - 1), Nothing)
            Nodes.RemoveAt(i)
        End Sub

        Public Sub DeleteInsertionPointLock()
        End Sub
        Public Sub DeleteReferenceLock()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Nodes.Select(Function(n) New Command(n)).ToList().GetEnumerator()
        End Function
    End Class

    ''' Inner commands of a toolkit command.
    Partial Public Class ToolkitInternalCommands
        Implements IEnumerable
        Friend ReadOnly List As Commands
        Friend Sub New(list As Commands)
            Me.List = list
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property
        Public Function Item(NameOrNum As Object) As Command
            Return List.Item(NameOrNum)
        End Function
        ''' The toolkit command the inner commands belong to.
        Public ReadOnly Property Parent As Command
            Get
                Return New Command(List.Owner)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    ''' One entry of the part program: its type, ID and every value written to it.
    Friend Class CommandData
        Friend Owner As Commands
        Friend Type As OBTYPE
        Friend ID As String = ""
        Friend UidHi As Integer
        Friend UidLo As Integer
        Friend Marked As Boolean
        Friend ShowIDOnCad As Boolean
        Friend Arm As Integer = 1 ' 1 master, 2 slave, 3 both
        Friend IsToolkit As Boolean
        Friend CreationGuid As String = ""
        Friend TipDiam As Double ' of a load-probe command: the tip diameter of its probe
        Friend ReadOnly Texts As New Dictionary(Of Long, String)
        Friend ReadOnly Toggles As New Dictionary(Of Long, Integer)
        Friend ReadOnly Expressions As New Dictionary(Of Long, String)
        Friend ReadOnly ToolkitData As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Friend Inner As Commands
        Friend Feat As FeatCmd, Dimension As DimensionCmd, Align As AlignCmnd, Comment As Comment, Move As MoveCmd
        Friend Modal As ModalCmd, Flow As FlowControlCmd, Tip As ActiveTip

        Friend Sub New(owner As Commands, type As OBTYPE)
            Me.Owner = owner
            Me.Type = type
        End Sub

        Friend Shared Function Key(field As Integer, index As Integer) As Long
            Return CLng(field) * 100000L + index
        End Function
    End Class

    Partial Public Interface ICommand
        Property ID As String
        ReadOnly Property Type As OBTYPE
        ReadOnly Property Parent As Commands
        ReadOnly Property IsComment As Boolean
        ReadOnly Property AlignmentCommand As AlignCmnd
        ReadOnly Property CommentCommand As Comment
        ReadOnly Property DimensionCommand As DimensionCmd
        Function GetText(FieldType As ENUM_FIELD_TYPES, Optional TypeIndex As Integer = 0) As String
        Function PutText(Text As String, FieldType As ENUM_FIELD_TYPES, Optional TypeIndex As Integer = 0) As Boolean
        Function GetToggleValue(FieldType As ENUM_FIELD_TYPES, Optional TypeIndex As Integer = 0) As Integer
        Function SetToggleString(Optional idx As Integer = 0, Optional FieldType As ENUM_FIELD_TYPES = 0, Optional TypeIndex As Integer = 0) As Boolean
        Function SolveExpression(Expression As String) As Variable
        Function ReDraw() As Boolean
    End Interface

    ''' Serializable so that lists of commands can be deep-copied; a copy refers to no entry (Data is not copied).
    <Serializable>
    Partial Public Class Command
        Implements ICommand
        <NonSerialized> Friend Data As CommandData

        Friend Sub New(d As CommandData)
            Data = d
        End Sub

        Public Property ID As String Implements ICommand.ID
            Get
                Return Data.ID
            End Get
            Set(value As String)
                Data.ID = If(value, "")
            End Set
        End Property
        Public ReadOnly Property Type As OBTYPE Implements ICommand.Type
            Get
                Return Data.Type
            End Get
        End Property
        Public ReadOnly Property TypeDescription As String
            Get
                ' The texts the callers compare with (008 Write_FlowControlCommands); other types give their enum name.
                Select Case CInt(Data.Type)
                    Case 73 : Return "Goto"
                    Case 82 : Return "End If"
                    Case 89 : Return "If"
                End Select
                Return [Enum].GetName(GetType(OBTYPE), Data.Type)
            End Get
        End Property
        Public ReadOnly Property Parent As Commands Implements ICommand.Parent
            Get
                Return Data.Owner
            End Get
        End Property
        Public ReadOnly Property Application As Application
            Get
                Return Data.Owner.Application
            End Get
        End Property
        Public Property Marked As Boolean
            Get
                Return Data.Marked
            End Get
            Set(value As Boolean)
                Data.Marked = value
            End Set
        End Property
        Public Property ShowIDOnCad As Boolean
            Get
                Return Data.ShowIDOnCad
            End Get
            Set(value As Boolean)
                Data.ShowIDOnCad = value
            End Set
        End Property

        ' --- walking the list: the handle itself moves; False at either end
        Public Function [Next]() As Boolean
            Return MoveBy(1)
        End Function
        Public Function Prev() As Boolean
            Return MoveBy(-1)
        End Function
        Private Function MoveBy(delta As Integer) As Boolean
            Dim i As Integer = Data.Owner.Nodes.IndexOf(Data) + delta
            If i < 0 OrElse i >= Data.Owner.Nodes.Count Then Return False
            Data = Data.Owner.Nodes(i)
            Return True
        End Function
        Public Function Remove() As Boolean
            Data.Owner.RemoveNode(Data)
            Return True
        End Function

        Public Sub GetUniqueID(ByRef Hi As Integer, ByRef Lo As Integer)
            Hi = Data.UidHi : Lo = Data.UidLo
        End Sub

        ' --- field values
        ' The fields that hold the command's ID (field 2 and its names; the ID text of constructions and alignment starts).
        Private Function IdField(FieldType As ENUM_FIELD_TYPES, TypeIndex As Integer) As Boolean
            Select Case [Enum].GetName(GetType(ENUM_FIELD_TYPES), FieldType)
                Case "ID", "ENUM_FT_ID", "PCDFLD_ID", "fidID", "ftID"
                    Return True
                Case "dhyphstr01", "SN_TEXT1"
                    Return TypeIndex = 0
            End Select
            Return False
        End Function
        ' A comment's line n is its field F_LINE, index n (one store, the comment's lines).
        Public Function PutText(Text As String, FieldType As ENUM_FIELD_TYPES, Optional TypeIndex As Integer = 0) As Boolean Implements ICommand.PutText
            If IdField(FieldType, TypeIndex) Then Data.ID = If(Text, "") : Return True
            If IsComment AndAlso FieldType = ENUM_FIELD_TYPES.F_LINE Then Return CommentCommand.SetLine(TypeIndex, Text)
            Data.Texts(CommandData.Key(FieldType, TypeIndex)) = If(Text, "")
            Return True
        End Function
        Public Function GetText(FieldType As ENUM_FIELD_TYPES, Optional TypeIndex As Integer = 0) As String Implements ICommand.GetText
            If IdField(FieldType, TypeIndex) Then Return Data.ID
            If IsComment AndAlso FieldType = ENUM_FIELD_TYPES.F_LINE Then Return CommentCommand.GetLine(TypeIndex)
            Dim k As Long = CommandData.Key(FieldType, TypeIndex)
            If Data.Texts.ContainsKey(k) Then Return Data.Texts(k)
            If Data.Expressions.ContainsKey(k) Then Return Data.Expressions(k)
            If Data.Toggles.ContainsKey(k) Then Return CStr(Data.Toggles(k))
            Return ""
        End Function
        ''' The value comes first; the callers name it idx (SetToggleString(idx:=1, FieldType:=...)).
        Public Function SetToggleString(Optional idx As Integer = 0, Optional FieldType As ENUM_FIELD_TYPES = 0, Optional TypeIndex As Integer = 0) As Boolean Implements ICommand.SetToggleString
            Data.Toggles(CommandData.Key(FieldType, TypeIndex)) = idx
            Return True
        End Function
        Public Function GetToggleValue(FieldType As ENUM_FIELD_TYPES, Optional TypeIndex As Integer = 0) As Integer Implements ICommand.GetToggleValue
            Dim v As Integer
            Data.Toggles.TryGetValue(CommandData.Key(FieldType, TypeIndex), v)
            Return v
        End Function
        Public Function SetExpression(Expression As String, FieldType As ENUM_FIELD_TYPES, Optional TypeIndex As Integer = 0) As Boolean
            Data.Expressions(CommandData.Key(FieldType, TypeIndex)) = If(Expression, "")
            Return True
        End Function
        Public Function GetExpression(FieldType As ENUM_FIELD_TYPES, Optional TypeIndex As Integer = 0) As String
            Dim v As String = Nothing
            Data.Expressions.TryGetValue(CommandData.Key(FieldType, TypeIndex), v)
            Return If(v, "")
        End Function
        ''' The value of a field: its text, expression or toggle, Nothing if none was written.
        Public Function GetFieldValue(FieldType As Integer, TypeIndex As Integer) As Object
            Dim k As Long = CommandData.Key(FieldType, TypeIndex)
            If Data.Texts.ContainsKey(k) Then Return Data.Texts(k)
            If Data.Expressions.ContainsKey(k) Then Return Data.Expressions(k)
            If Data.Toggles.ContainsKey(k) Then Return Data.Toggles(k)
            Return Nothing
        End Function
        ''' How many entries of a field the command holds (the highest index written).
        Public Function GetDataTypeCount(FieldType As Integer) As Integer
            Dim idx = Data.Texts.Keys.Concat(Data.Toggles.Keys).Concat(Data.Expressions.Keys).
                      Where(Function(k) k \ 100000L = FieldType).Select(Function(k) CInt(k Mod 100000L)).ToList()
            If idx.Count = 0 Then Return 0
            Return Math.Max(idx.Max(), idx.Distinct().Count())
        End Function

        ' --- toolkit commands
        Public ReadOnly Property IsToolkitCommand As Boolean
            Get
                Return Data.IsToolkit
            End Get
        End Property
        Public Function GetToolkitData(Key As String) As Object
            Dim v As Object = Nothing
            Data.ToolkitData.TryGetValue(Key, v)
            Return If(v, "")
        End Function
        Public Function PutToolkitData(Value As Object, Key As String) As Boolean
            Data.ToolkitData(Key) = Value
            Return True
        End Function
        Public ReadOnly Property ToolkitInternalCommands As ToolkitInternalCommands
            Get
                If Data.Inner Is Nothing Then Data.Inner = New Commands(Data)
                Return New ToolkitInternalCommands(Data.Inner)
            End Get
        End Property

        ' --- expressions: a number, a quoted text, or a variable assigned before this command
        Public Function SolveExpression(Expression As String) As Variable Implements ICommand.SolveExpression
            ' This stub solves only a number, a quoted text, GETCOMMAND, PROBEDATA, GetSetting, or
            ' a name assigned by a flow-control command at or above this one. Any other
            ' expression, such as arithmetic or a function call, gives an empty Variable, whereas
            ' PC-DMIS evaluates its full expression language.
            Return Solve(If(Expression, "").Trim(), 0)
        End Function
        Public Function OptimizedSolveExpression(Expression As String) As Variable
            Return SolveExpression(Expression)
        End Function
        Private Function Solve(e As String, depth As Integer) As Variable
            If e.Length >= 2 AndAlso e.StartsWith("""") AndAlso e.EndsWith("""") Then
                Return New Variable With {.StringValue = e.Substring(1, e.Length - 2), .VariableType = VARIABLE_TYPE_TYPES.VARIABLE_TYPE_STRING}
            End If
            Dim d As Double
            If Double.TryParse(e, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then Return Variable.FromText(e)
            ' GETCOMMAND(type, "UP"|"DOWN", n): the n-th command of that type above or below this one.
            Dim m = Text.RegularExpressions.Regex.Match(e, "^GETCOMMAND\(\s*(\d+)\s*,\s*""(UP|DOWN)""\s*,\s*(\d+)\s*\)$", Text.RegularExpressions.RegexOptions.IgnoreCase)
            If m.Success Then
                Dim nodes = Data.Owner.Nodes, step1 As Integer = If(m.Groups(2).Value.ToUpper() = "UP", -1, 1), left As Integer = CInt(m.Groups(3).Value)
                Dim i As Integer = nodes.IndexOf(Data) + step1
                While i >= 0 AndAlso i < nodes.Count
                    If CInt(nodes(i).Type) = CInt(m.Groups(1).Value) Then
                        left -= 1
                        If left <= 0 Then Return New Variable With {.CommandValue = New Command(nodes(i))}
                    End If
                    i += step1
                End While
                Return New Variable()
            End If
            ' PROBEDATA("ID") / ("TDIAM"): the tip of the last load-tip command, and the tip diameter of the probe of the
            ' last load-probe command, at or above this command.
            Dim key As String = e.Replace(" ", "").ToUpperInvariant(), isID As Boolean = key = "PROBEDATA(""ID"")"
            If isID OrElse key = "PROBEDATA(""TDIAM"")" Then
                Dim nodes = Data.Owner.Nodes
                For i As Integer = nodes.IndexOf(Data) To 0 Step -1
                    If isID AndAlso nodes(i).Type = OBTYPE.ob_tip AndAlso nodes(i).Tip IsNot Nothing Then
                        Return New Variable With {.StringValue = nodes(i).Tip.TipID, .VariableType = VARIABLE_TYPE_TYPES.VARIABLE_TYPE_STRING}
                    End If
                    If Not isID AndAlso CInt(nodes(i).Type) = 61 Then Return Variable.FromText(nodes(i).TipDiam.ToString(Globalization.CultureInfo.InvariantCulture))
                Next
                Return New Variable()
            End If
            ' GetSetting("Prehit") / ("Retract") / ("Check Distance"): the DISTANCE of the last prehit (100), retract (101)
            ' or check-distance (102) command at or above this command.
            Dim setting As Integer = Array.IndexOf({"GETSETTING(""PREHIT"")", "GETSETTING(""RETRACT"")", "GETSETTING(""CHECKDISTANCE"")"}, key)
            If setting >= 0 Then
                Dim nodes = Data.Owner.Nodes
                For i As Integer = nodes.IndexOf(Data) To 0 Step -1
                    If CInt(nodes(i).Type) = 100 + setting Then Return Variable.FromText(New Command(nodes(i)).GetText(ENUM_FIELD_TYPES.DISTANCE))
                Next
            End If
            If depth < 20 Then
                Dim nodes = Data.Owner.Nodes
                Dim last As Integer = nodes.IndexOf(Data)
                If last < 0 Then last = nodes.Count - 1
                For i As Integer = last To 0 Step -1
                    Dim f As FlowControlCmd = nodes(i).Flow
                    If f IsNot Nothing AndAlso String.Equals(f.LeftSide, e, StringComparison.OrdinalIgnoreCase) AndAlso f.RightSide <> "" Then
                        Return New Command(nodes(i)).Solve(f.RightSide.Trim(), depth + 1)
                    End If
                Next
            End If
            Return New Variable()
        End Function
        Public Function GetVariableValue(Name As String) As Variable
            Return SolveExpression(Name)
        End Function

        ' --- what PC-DMIS computes or draws: nothing to do in memory
        Public Function ReDraw() As Boolean Implements ICommand.ReDraw
            ' Nothing is drawn in this stub and True is returned, whereas PC-DMIS redraws the
            ' command in its graphics.
            Return True
        End Function
        Public Function Compute() As Boolean
            ' This stub computes nothing and always returns True, whereas PC-DMIS recomputes the
            ' command's results.
            Return True
        End Function
        Public Function EXECUTE() As Boolean
            ' Nothing is run in this stub and True is returned, whereas PC-DMIS executes the
            ' command.
            Return True
        End Function

        ' --- arms of a dual-arm machine
        Public ReadOnly Property MasterArm As Boolean
            Get
                Return Data.Arm = 1
            End Get
        End Property
        Public ReadOnly Property SlaveArm As Boolean
            Get
                Return Data.Arm = 2
            End Get
        End Property
        Public ReadOnly Property BothArms As Boolean
            Get
                Return Data.Arm = 3
            End Get
        End Property
        Public Function SetMasterArm() As Boolean
            Data.Arm = 1 : Return True
        End Function
        Public Function SetSlaveArm() As Boolean
            Data.Arm = 2 : Return True
        End Function
        Public Function SetBothArms() As Boolean
            Data.Arm = 3 : Return True
        End Function

        ' --- kind of command, from its type code
        Private ReadOnly Property T As Integer
            Get
                Return CInt(Data.Type)
            End Get
        End Property
        Public ReadOnly Property IsAlignment As Boolean
            Get
                Return T >= 1 AndAlso T <= 19
            End Get
        End Property
        Public ReadOnly Property IsComment As Boolean Implements ICommand.IsComment
            Get
                Return T = 170
            End Get
        End Property
        Public ReadOnly Property IsMove As Boolean
            Get
                Return T = 150 OrElse T = 155
            End Get
        End Property
        Public ReadOnly Property IsModal As Boolean
            Get
                Return T >= 100 AndAlso T <= 103
            End Get
        End Property
        Public ReadOnly Property IsFlowControl As Boolean
            Get
                Return (T >= 70 AndAlso T <= 99) OrElse T = 195
            End Get
        End Property
        Public ReadOnly Property IsActiveTip As Boolean
            Get
                Return T = 60
            End Get
        End Property
        Public ReadOnly Property IsLoadProbe As Boolean
            Get
                Return T = 61
            End Get
        End Property
        Public ReadOnly Property IsHit As Boolean
            Get
                Return T = 104
            End Get
        End Property
        Public ReadOnly Property IsDimension As Boolean
            Get
                Return T >= 1000 AndAlso T < 1200
            End Get
        End Property
        ' Measured and auto (contact, laser) features as 015's VerifyType has them.
        Public ReadOnly Property IsMeasuredFeature As Boolean
            Get
                Return (T >= 200 AndAlso T <= 210) OrElse T = 548
            End Get
        End Property
        Public ReadOnly Property IsConstructedFeature As Boolean
            Get
                Return T >= 500 AndAlso T < 600 AndAlso T <> 548
            End Get
        End Property
        Public ReadOnly Property IsDCCFeature As Boolean
            Get
                Select Case T
                    Case 602 To 607, 612 To 619, 621, 622, 627, 270 To 281
                        Return True
                End Select
                Return False
            End Get
        End Property
        Public ReadOnly Property IsFeature As Boolean
            Get
                Return IsMeasuredFeature OrElse IsConstructedFeature OrElse IsDCCFeature
            End Get
        End Property

        ' --- typed views of this same command
        Public ReadOnly Property FeatureCommand As FeatCmd
            Get
                If Data.Feat Is Nothing Then Data.Feat = New FeatCmd(Data)
                Return Data.Feat
            End Get
        End Property
        Public ReadOnly Property DimensionCommand As DimensionCmd Implements ICommand.DimensionCommand
            Get
                If Data.Dimension Is Nothing Then Data.Dimension = New DimensionCmd(Data)
                Return Data.Dimension
            End Get
        End Property
        Public ReadOnly Property AlignmentCommand As AlignCmnd Implements ICommand.AlignmentCommand
            Get
                If Data.Align Is Nothing Then Data.Align = New AlignCmnd(Data)
                Return Data.Align
            End Get
        End Property
        Public ReadOnly Property CommentCommand As Comment Implements ICommand.CommentCommand
            Get
                If Data.Comment Is Nothing Then Data.Comment = New Comment(Data)
                Return Data.Comment
            End Get
        End Property
        Public ReadOnly Property MoveCommand As MoveCmd
            Get
                If Data.Move Is Nothing Then Data.Move = New MoveCmd(Data)
                Return Data.Move
            End Get
        End Property
        Public ReadOnly Property ModalCommand As ModalCmd
            Get
                If Data.Modal Is Nothing Then Data.Modal = New ModalCmd(Data)
                Return Data.Modal
            End Get
        End Property
        Public ReadOnly Property FlowControlCommand As FlowControlCmd
            Get
                If Data.Flow Is Nothing Then Data.Flow = New FlowControlCmd(Data)
                Return Data.Flow
            End Get
        End Property
        Public ReadOnly Property ActiveTipCommand As ActiveTip
            Get
                If Data.Tip Is Nothing Then Data.Tip = New ActiveTip(New Command(Data))
                Return Data.Tip
            End Get
        End Property
    End Class

End Namespace
