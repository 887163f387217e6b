Imports System.Collections.ObjectModel
Imports System.Windows
Imports PCDLRN
Imports Common.ProcessThePPCommands.ProcessThePPCommands
Imports Common.ProcessINSFile.ProcessINSFile

Namespace ProcessINSFile
    ''' <summary>
    ''' One alignment block from the part program: its commands in program order, with the first
    ''' command taken as START_ALIGN, plus the kind of alignment they form.
    ''' </summary>
    <Serializable()>
    Public Class ChangeManager_AlignCmd
        Inherits PCDCommandClass
        Implements IEquatable(Of ChangeManager_AlignCmd)
        Implements ProcessINSFile.IChangeManagerCommand

#Region "Member Variables"
        ''' <summary>
        ''' NonSerialized fields come back as Nothing after deserialization and have to be assigned
        ''' again.
        ''' </summary>
        <NonSerialized()> Protected _CM_VWFeatureInPCD As ChangeManager_VWFeatureInPCD
        ''' <summary>
        ''' Owner collection of all alignment blocks. Unlike the feature owner, it is serialized.
        ''' GetAlignmentType writes to its Aln_NominalShift when this block is classified as a
        ''' nominal shift.
        ''' </summary>
        Protected _CM_AlignCmds As ChangeManager_AlignCmds
        Protected _CM_VWFeatureCommands As ChangeManager_VWFeatureCommands

        ''' <summary>
        ''' Copied from CM_VWFeatureInPCD.CM_PPCmds in the constructor and not serialized, so it is
        ''' Nothing after deserialization until the property is set again.
        ''' </summary>
        <NonSerialized()> Protected _CM_PPCmds As PCDCommandClass
        <NonSerialized()> <DebuggerBrowsable(DebuggerBrowsableState.Never)> Protected _ID As String
        ''' <summary>
        ''' Filled only by GetAlignmentType, with the last END_ALIGN command met while scanning the
        ''' block. It stays Nothing when the block has none.
        ''' </summary>
        <NonSerialized()> <DebuggerBrowsable(DebuggerBrowsableState.Never)> Protected _END_ALIGN As Command

        ''' <summary>
        ''' NONE doubles as "not yet classified". GetAlignmentType only classifies while the value
        ''' is NONE, so setting it back to NONE is what allows a block to be classified again.
        ''' </summary>
        Protected _AlignmentType As ENUM_ALGN_TYPE = ENUM_ALGN_TYPE.NONE
        ''' <summary>
        ''' Taken from REF_ID field 1 of the START_ALIGN command during GetAlignmentType.
        ''' SecondRefID comes from field 2 of the same command.
        ''' </summary>
        Protected _FirstRefID As String
        Protected _SecondRefID As String
        ''' <summary>
        ''' Not serialized, so the initializer's empty list is not restored and this is Nothing
        ''' after deserialization.
        ''' </summary>
        <NonSerialized()> Protected _ListOfTransAlgns As New PCDCommandClass
#End Region

#Region "Constructor"
        ''' <summary>
        ''' Creates an empty block with no owners. START_ALIGN is Nothing and the type stays NONE
        ''' until commands are added and GetAlignmentType is called.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' The first command of ListOfPCDCommands becomes START_ALIGN, so the caller must pass the
        ''' block in program order, starting with its start command.
        ''' </summary>
        Public Sub New(ByVal ListOfPCDCommands As PCDCommandClass, ByRef _ChangeManager_VWFeatureInPCD As ChangeManager_VWFeatureInPCD, ByRef _ChangeManager_AlignCmds As ChangeManager_AlignCmds)
            MyBase.New

            ' CM_VWFeatureInPCD and CM_AlignCmds must be set before GetAlignmentType runs, because
            ' classification registers this block in their collections. Errors are only shown to
            ' the user, so the object can be left partly built.
            Try
                Me._CM_VWFeatureInPCD = _ChangeManager_VWFeatureInPCD
                _CM_AlignCmds = _ChangeManager_AlignCmds
                ' If the feature owner passed in is Nothing, this line throws before any command
                ' is added. The catch then leaves an empty, unclassified block.
                _CM_PPCmds = CM_VWFeatureInPCD.CM_PPCmds

                ' Every command goes into this collection. TRANS_ALIGN commands are also kept in
                ' ListOfTransAlgns.
                For Each alignCmd As Command In ListOfPCDCommands
                    ' Commands are appended in the order given, so Me(0) is always the first
                    ' command of the list.
                    Me.Add(alignCmd)
                    Select Case alignCmd.Type
                        Case OBTYPE.TRANS_ALIGN
                            ' ListOfTransAlgns still holds the empty list from its field
                            ' initializer here, so the Add cannot meet Nothing during
                            ' construction.
                            ListOfTransAlgns.Add(alignCmd)
                    End Select
                Next alignCmd

                ' CommandType is set before classification, so it is ALIGN even when
                ' GetAlignmentType fails.
                CommandType = ENUM_VWCMD_TYPE.ALIGN

                ' The Boolean result is ignored. The outcome is read from AlignmentType,
                ' FirstRefID, SecondRefID, END_ALIGN and the owners' collections.
                Call GetAlignmentType()
            Catch ex As Exception
                ' Only a message box reports the error. The caller still receives the object,
                ' holding whatever commands and fields were set before the exception.
                MessageBox.Show(ex.Message, "ChangeManager_AlignCmd  - Sub New()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
        End Sub
#End Region

#Region "Properties"
        Public Property CM_VWFeatureInPCD() As ChangeManager_VWFeatureInPCD Implements IChangeManagerCommand.CM_VWFeatureInPCD
            Get
                Return _CM_VWFeatureInPCD
            End Get
            Set(ByVal value As ChangeManager_VWFeatureInPCD)
                _CM_VWFeatureInPCD = value
            End Set
        End Property
        ''' <summary>An alignment has no nominals: nothing is read or restored, the result is False.</summary>
        Public Function ReadNominals() As Boolean Implements IChangeManagerCommand.ReadNominals
            Return False
        End Function
        Public Function RestoreNominals() As Boolean Implements IChangeManagerCommand.RestoreNominals
            Return False
        End Function

        Public Property CM_AlignCmds() As ChangeManager_AlignCmds
            Get
                Return _CM_AlignCmds
            End Get
            Set(ByVal value As ChangeManager_AlignCmds)
                _CM_AlignCmds = value
            End Set
        End Property

        Public Property CM_VWFeatureCommands() As ChangeManager_VWFeatureCommands
            Get
                Return _CM_VWFeatureCommands
            End Get
            Set(ByVal value As ChangeManager_VWFeatureCommands)
                _CM_VWFeatureCommands = value
            End Set
        End Property

        Public Property CM_PPCmds() As PCDCommandClass
            Get
                Return _CM_PPCmds
            End Get
            Set(ByVal value As PCDCommandClass)
                _CM_PPCmds = value
            End Set
        End Property

        ''' <summary>
        ''' Falls back to _ID only while the block holds no commands.
        ''' </summary>
        Public ReadOnly Property ID() As String
            Get
                ' START_ALIGN is the block's first command, so the ID is that command's ID.
                If START_ALIGN IsNot Nothing Then
                    Return START_ALIGN.ID
                End If
                Return _ID
            End Get
        End Property

        ''' <summary>
        ''' Nothing for an empty block.
        ''' </summary>
        Public ReadOnly Property START_ALIGN As Command
            Get
                ' Indexes the base command collection. Index 0 is the first command added by the
                ' constructor.
                If Me.Count > 0 Then
                    Return Me(0)
                End If

                Return Nothing
            End Get
        End Property

        Public Property END_ALIGN As Command
            Get
                Return _END_ALIGN
            End Get
            Set(ByVal value As Command)
                _END_ALIGN = value
            End Set
        End Property

        Public Property AlignmentType As ENUM_ALGN_TYPE
            Get
                Return _AlignmentType
            End Get
            Set(ByVal value As ENUM_ALGN_TYPE)
                _AlignmentType = value
            End Set
        End Property

        Public Property FirstRefID As String
            Get
                Return _FirstRefID
            End Get
            Set(ByVal value As String)
                _FirstRefID = value
            End Set
        End Property

        Public Property SecondRefID As String
            Get
                Return _SecondRefID
            End Get
            Set(ByVal value As String)
                _SecondRefID = value
            End Set
        End Property

        ''' <summary>
        ''' Filled only by the constructor. GetAlignmentType counts TRANS_ALIGN commands from the
        ''' block itself, not from this list.
        ''' </summary>
        Public Property ListOfTransAlgns As PCDCommandClass
            Get
                Return _ListOfTransAlgns
            End Get
            Set(ByVal value As PCDCommandClass)
                _ListOfTransAlgns = value
            End Set
        End Property
#End Region

#Region "Methods"
        ''' <summary>
        ''' The classification lands in AlignmentType and the owners' collections. The returned
        ''' value stays False.
        ''' </summary>
        Public Function GetAlignmentType() As Boolean
            Dim bReturnValue As Boolean = False
            Dim sResult As String = String.Empty

            Try
                ' cntRelMeasurment counts ROTATE_OFFSET_ALIGN, cntRotateOffset counts ROTATE_ALIGN
                ' and cntLawAlign counts LEVEL_ALIGN commands, as the Select below assigns them.
                Dim cntRelMeasurment As Integer = 0, cntTransOffset As Integer = 0, cntRotateOffset As Integer = 0,
                    cntTransAlign As Integer = 0, cntLawAlign As Integer = 0

                ' Every command of the block is scanned, including START_ALIGN and END_ALIGN,
                ' which set fields but no counters.
                For Each alignCmd As Command In Me
                    Select Case alignCmd.Type
                        Case OBTYPE.START_ALIGN
                            ' Reference IDs 1 and 2 of the start command. A later START_ALIGN in
                            ' the same block would overwrite them.
                            _FirstRefID = alignCmd.GetText(ENUM_FIELD_TYPES.REF_ID, 1)
                            _SecondRefID = alignCmd.GetText(ENUM_FIELD_TYPES.REF_ID, 2)
                        Case OBTYPE.END_ALIGN
                            _END_ALIGN = alignCmd
                        Case OBTYPE.ROTATE_OFFSET_ALIGN
                            cntRelMeasurment += 1
                        Case OBTYPE.TRANS_OFFSET_ALIGN
                            cntTransOffset += 1
                        Case OBTYPE.TRANS_ALIGN
                            cntTransAlign += 1
                        Case OBTYPE.ROTATE_ALIGN
                            cntRotateOffset += 1
                        Case OBTYPE.LEVEL_ALIGN
                            cntLawAlign += 1
                        ' Command types not listed above leave all five counters unchanged, so
                        ' they have no influence on the classification below.
                        Case Else
                            sResult = CType([Enum].Parse(GetType(OBTYPE), CStr(CInt(alignCmd.Type))), OBTYPE).ToString
                    End Select
                Next alignCmd

                ' Classification only runs while the type is still NONE. A repeated call on an
                ' already classified block therefore does not add it a second time to the rotate
                ' or translate offset collections.
                If Me.AlignmentType = ENUM_ALGN_TYPE.NONE Then
                    ' The branches are tested top to bottom and the first match wins. Example:
                    ' counts rel=1 and all others 0 give IS_ONE_ROTOFFSET. With rel=1 and
                    ' transAlign=1, this branch fails and the block ends at HAS_TRANS_ALIGNMENT.
                    If cntRelMeasurment = 1 AndAlso cntTransOffset = 0 AndAlso cntTransAlign = 0 AndAlso cntRotateOffset = 0 AndAlso cntLawAlign = 0 Then
                        _AlignmentType = ENUM_ALGN_TYPE.IS_ONE_ROTOFFSET

                        ' The shared collection is created on first use, so the first
                        ' rotate-offset block met creates it.
                        If Me.CM_VWFeatureInPCD.CM_RotateOffset_AlignCmds Is Nothing Then
                            ' The rotate-offset collection is created with the feature owner. The
                            ' translate-offset collection below is created without it.
                            CM_VWFeatureInPCD.CM_RotateOffset_AlignCmds = New ChangeManager_RotateOffset_AlignCmds(CM_VWFeatureInPCD)
                        End If

                        ' A wrapper for this block is added to the shared collection on each
                        ' successful classification. The NONE guard above keeps a repeated call
                        ' from adding a second one.
                        Dim rotate_AlignCmd As New ChangeManager_RotateOffset_AlignCmd(Me, CM_VWFeatureInPCD)
                        Me.CM_VWFeatureInPCD.CM_RotateOffset_AlignCmds.Add(rotate_AlignCmd)
                    ElseIf cntRelMeasurment = 0 AndAlso cntTransOffset = 1 AndAlso cntTransAlign = 0 AndAlso cntRotateOffset = 0 AndAlso cntLawAlign = 0 Then
                        _AlignmentType = ENUM_ALGN_TYPE.IS_ONE_TRANSOFFSET

                        If Me.CM_VWFeatureInPCD.CM_TransOffset_AlignCmds Is Nothing Then
                            CM_VWFeatureInPCD.CM_TransOffset_AlignCmds = New ChangeManager_TransOffset_AlignCmds
                        End If

                        Dim transOffset_AlignCmd As New ChangeManager_TransOffset_AlignCmd(Me, CM_VWFeatureInPCD)
                        Me.CM_VWFeatureInPCD.CM_TransOffset_AlignCmds.Add(transOffset_AlignCmd)
                    ElseIf cntRelMeasurment = 0 AndAlso cntTransOffset = 3 AndAlso cntTransAlign >= 0 AndAlso cntRotateOffset = 0 AndAlso cntLawAlign = 0 Then
                        ' Me(0) is the same command as START_ALIGN. The decision rests on that
                        ' first command.
                        If VerifyAlignment.IsNominalShiftAlignment(Me(0)) Then
                            _AlignmentType = ENUM_ALGN_TYPE.IS_NOMINAL_SHIFT
                            ' Replaces any earlier nominal-shift block in the owner, so the last
                            ' block classified this way is the one kept.
                            Me.CM_AlignCmds.Aln_NominalShift = Me
                        End If
                    ElseIf cntTransAlign = 1 AndAlso cntLawAlign = 1 Then
                        _AlignmentType = ENUM_ALGN_TYPE.IS_LEVEL_FEATURE_AND_ONE_ORIGIN
                    ElseIf cntRelMeasurment = 0 AndAlso cntTransOffset = 0 AndAlso cntTransAlign = 0 AndAlso cntRotateOffset = 0 AndAlso cntLawAlign = 1 Then
                        _AlignmentType = ENUM_ALGN_TYPE.IS_ONE_LEVEL_FEATURE
                    ElseIf cntTransAlign <> 0 Then
                        _AlignmentType = ENUM_ALGN_TYPE.HAS_TRANS_ALIGNMENT
                    ElseIf cntRotateOffset <> 0 Then
                        _AlignmentType = ENUM_ALGN_TYPE.HAS_ROTATE_ALIGNMENT
                    ElseIf String.Equals(Me.START_ALIGN.ID, "START") Then
                        'ok Do nothing
                    End If
                End If

            Catch ex As Exception
                ' The block keeps every field set before the exception, including counters already
                ' turned into a type and wrappers already added to owner collections.
                MessageBox.Show(ex.Message, "ChangeManager_AlignCmd  - GetAlignmentType", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try

            Return bReturnValue
        End Function

        ''' <summary>
        ''' Can run independently of GetAlignmentType. The returned value stays False whether or not
        ''' the block was registered.
        ''' </summary>
        Public Function ReadAlignment() As Boolean
            Dim bReturnValue As Boolean = False

            Try
                ' Registers the block as the nominal shift from its first command alone, without
                ' the three-offset count that GetAlignmentType also requires.
                If VerifyAlignment.IsNominalShiftAlignment(Me.START_ALIGN) Then
                    CM_AlignCmds.Aln_NominalShift = Me
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, "ChangeManager_AlignCmd  - ReadAlignment", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try

            Return bReturnValue
        End Function
#End Region

#Region "Interface"
        ''' <summary>
        ''' Anything that is not a ChangeManager_AlignCmd compares unequal. Blocks are delegated to
        ''' the typed overload.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim bReturnValue As Boolean = False

            Try
                If obj Is Nothing Then
                    bReturnValue = False
                    Exit Try
                End If

                Dim aligncmd As ChangeManager_AlignCmd = TryCast(obj, ChangeManager_AlignCmd)
                If aligncmd Is Nothing Then
                    bReturnValue = False
                Else
                    ' Resolves to the IEquatable overload, because aligncmd has the block's own
                    ' type.
                    bReturnValue = Equals(aligncmd)
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, "ChangeManager_AlignCmd - Equals()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try

            Return bReturnValue
        End Function

        ''' <summary>
        ''' If either block is empty, START_ALIGN is Nothing and the ID access throws. The catch
        ''' shows the message and the result is False.
        ''' </summary>
        Public Overloads Function Equals(ByVal other As ChangeManager_AlignCmd) As Boolean _
            Implements System.IEquatable(Of ChangeManager_AlignCmd).Equals
            Dim bReturnValue As Boolean = False

            Try
                If other Is Nothing Then
                    bReturnValue = False
                    Exit Try
                End If

                ' Two blocks are equal when their first commands carry the same ID. Other contents
                ' are not compared.
                bReturnValue = (Me.START_ALIGN.ID).Equals(other.START_ALIGN.ID)

            Catch ex As Exception
                MessageBox.Show(ex.Message, "ChangeManager_AlignCmd - Equals()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try

            Return bReturnValue
        End Function
#End Region
    End Class

    ''' <summary>
    ''' All alignment blocks of the program. Aln_NominalShift holds the block last classified or
    ''' read as nominal shift.
    ''' </summary>
    <Serializable()>
    Public Class ChangeManager_AlignCmds
        Inherits Collection(Of ChangeManager_AlignCmd)

#Region "Member Variables"
        ''' <summary>
        ''' Not serialized. After deserialization the owner, the localized text and Aln_NominalShift
        ''' are Nothing, and only PCDLevelAxis is restored.
        ''' </summary>
        <NonSerialized()> Protected _CM_VWFeatureInPCD As ChangeManager_VWFeatureInPCD
        <NonSerialized()> Protected _sLocalized_USE_ACTIVE_ALIGNMENT As String = String.Empty
        Private _PCDLevelAxis As ENUM_AXIS_TYPE
        <NonSerialized()> Protected _Aln_NominalShift As ChangeManager_AlignCmd
#End Region

#Region "Constructor"
        ''' <summary>
        ''' This is the only constructor, so a feature owner is always passed in, although Nothing
        ''' is accepted.
        ''' </summary>
        Public Sub New(ByRef _ChangeManager_VWFeatureInPCD As ChangeManager_VWFeatureInPCD)
            Try
                _CM_VWFeatureInPCD = _ChangeManager_VWFeatureInPCD
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ChangeManager_FeatCmds - New()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
        End Sub
#End Region

#Region "Properties"
        Public Property CM_VWFeatureInPCD As ChangeManager_VWFeatureInPCD
            Get
                Return _CM_VWFeatureInPCD
            End Get
            Set(ByVal value As ChangeManager_VWFeatureInPCD)
                _CM_VWFeatureInPCD = value
            End Set
        End Property

        Public Property sLocalized_USE_ACTIVE_ALIGNMENT As String
            Get
                Return _sLocalized_USE_ACTIVE_ALIGNMENT
            End Get
            Set(ByVal value As String)
                _sLocalized_USE_ACTIVE_ALIGNMENT = value
            End Set
        End Property

        Public Property PCDLevelAxis As ENUM_AXIS_TYPE
            Get
                Return _PCDLevelAxis
            End Get
            Set(ByVal value As ENUM_AXIS_TYPE)
                _PCDLevelAxis = value
            End Set
        End Property

        ''' <summary>
        ''' Written by ChangeManager_AlignCmd.GetAlignmentType and ReadAlignment. Each write
        ''' replaces the previous block.
        ''' </summary>
        Public Property Aln_NominalShift As ChangeManager_AlignCmd
            Get
                Return _Aln_NominalShift
            End Get
            Set(ByVal value As ChangeManager_AlignCmd)
                _Aln_NominalShift = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing on an empty collection, like FirstItem.
        ''' </summary>
        Public ReadOnly Property LastItem As ChangeManager_AlignCmd
            Get
                ' Items(Count - 1) is the block added last, so the result depends on insertion
                ' order.
                Dim toReturn As ChangeManager_AlignCmd = Nothing
                If Me.Count > 0 Then
                    toReturn = Items(Count - 1)
                End If
                Return toReturn
            End Get
        End Property

        Public ReadOnly Property FirstItem As ChangeManager_AlignCmd
            Get
                Dim toReturn As ChangeManager_AlignCmd = Nothing
                If Me.Count > 0 Then
                    toReturn = Items(0)
                End If
                Return toReturn
            End Get
        End Property
#End Region

#Region "Methods"
        ''' <summary>
        ''' Returns the first block whose start command has this ID, or Nothing when there is none.
        ''' </summary>
        Public Function FindByAlignmentID(ByVal sAlignmentID As String) As ChangeManager_AlignCmd
            ' The comparison with String.Equals is ordinal and case-sensitive. If an empty block
            ' comes before the match, its Nothing START_ALIGN throws, the catch shows the message,
            ' and Nothing is returned even when a later block matches.
            Dim bReturnValue As ChangeManager_AlignCmd = Nothing

            Try
                For Each actAlignment As ChangeManager_AlignCmd In Me
                    If String.Equals(sAlignmentID, actAlignment.START_ALIGN.ID) Then
                        bReturnValue = actAlignment
                        Exit For
                    End If
                Next

            Catch ex As Exception
                MessageBox.Show(ex.Message, "ChangeManager_AlignCmds - FindByAlignmentID()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try

            Return bReturnValue
        End Function


#End Region

#Region "Override Methods"
        ''' <summary>
        ''' Forwards unchanged. Add and Insert of Collection both pass through here, which makes
        ''' this the single point for adding checks on insertion.
        ''' </summary>
        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As ChangeManager_AlignCmd)
            MyBase.InsertItem(index, item)
        End Sub

        ''' <summary>
        ''' The extra parameter makes this an overload, not an override. Remove and RemoveAt still
        ''' call the base RemoveItem(index) and never reach this method.
        ''' </summary>
        Protected Overloads Sub RemoveItem(ByVal index As Integer, ByVal item As ChangeManager_AlignCmd)
            MyBase.RemoveItem(index)
        End Sub
#End Region

    End Class

End Namespace
