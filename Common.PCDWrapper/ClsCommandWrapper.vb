Imports PCDLRN

''' <summary>
''' A command of the part program seen through the project's wrapper: it is that same command
''' (a PCDLRN.Command on the same entry, so it can be passed wherever a Command is expected) and
''' adds the feature view WFeature.
''' </summary>
Public Class ClsCommandWrapperBase
    Inherits Command

    Protected Sub New(ByVal cmd As Command)
        MyBase.New(cmd)
    End Sub

    Private _WFeature As ClsFeatureCommandWrapper
    ''' <summary>The feature view of the command (its FeatCmd and the feature helpers).</summary>
    Public ReadOnly Property WFeature As ClsFeatureCommandWrapper
        Get
            If _WFeature Is Nothing Then _WFeature = New ClsFeatureCommandWrapper(Me)
            Return _WFeature
        End Get
    End Property
End Class

''' <summary>
''' The wrapper of one part-program command: the command itself with its unique id (Uid), its
''' move and comment views and the flags the tree view shows.
''' </summary>
Public Class ClsCommandWrapper
    Inherits ClsCommandWrapperBase

    ''' <summary>
    ''' _Parent is the part program (Commands) the caller holds, or the ClsUID the command was
    ''' found by; either may be Nothing.
    ''' </summary>
    Public Sub New(ByVal _Cmd As Command, Optional ByVal _Parent As Object = Nothing)
        MyBase.New(_Cmd)
        Cmd = NewHandle()
        If TypeOf _Parent Is ClsUID Then _Uid = DirectCast(_Parent, ClsUID)
    End Sub

    ''' <summary>
    ''' With the command's position in its part program when it was wrapped (IndexInPP) and its id.
    ''' </summary>
    Public Sub New(ByVal _Cmd As Command, ByVal _Parent As Object, ByVal _IndexInPP As Integer, ByVal _Uid As ClsUID)
        Me.New(_Cmd, _Uid)
        IndexInPP = _IndexInPP
    End Sub

    ''' <summary>The position the command had in its part program when it was wrapped (1-based; 0 unknown).</summary>
    Public ReadOnly Property IndexInPP As Integer

    ''' <summary>A wrapper that holds no command yet.</summary>
    Public Sub New()
        Me.New(Nothing, Nothing)
    End Sub

    ''' <summary>The wrapped command (a handle of its own on it).</summary>
    Public ReadOnly Property Cmd As Command
    Public ReadOnly Property Command As Command
        Get
            Return Cmd
        End Get
    End Property

    Private _Uid As ClsUID
    ''' <summary>The unique id of the command in its part program.</summary>
    Public ReadOnly Property Uid As ClsUID
        Get
            If _Uid Is Nothing Then _Uid = New ClsUID(Me)
            Return _Uid
        End Get
    End Property

    ''' <summary>The move view: the command's position.</summary>
    Public ReadOnly Property WMove As ClsMoveCommandWrapper
        Get
            Return New ClsMoveCommandWrapper(Me)
        End Get
    End Property

    ''' <summary>The comment view of the command.</summary>
    Public ReadOnly Property WComment As ClsCommentWrapper
        Get
            Return New ClsCommentWrapper(Me, Parent)
        End Get
    End Property

    ''' <summary>The dimension view of the command.</summary>
    Public ReadOnly Property WDimension As ClsDimensionCommandWrapper
        Get
            Return New ClsDimensionCommandWrapper(Me, Parent)
        End Get
    End Property

    ''' <summary>
    ''' A standard feature (ESF): written as a toolkit command, which holds its geometry itself.
    ''' </summary>
    Public ReadOnly Property IsESF As Boolean
        Get
            Return IsToolkitCommand
        End Get
    End Property

    ''' <summary>Set when the command is to be left out of a run.</summary>
    Public Property Skipped As Boolean

    ''' <summary>
    ''' On a dual-arm machine the part program reads and writes the commands of its current arm
    ''' only: switch it to this command's arm.
    ''' </summary>
    Public Sub ToggleArmEnvironmentToGrantReadWriteAccess(ByVal PP As PartProgram)
        If PP Is Nothing OrElse Not PP.ConnectedToSlave Then Return
        Dim arm As Integer = If(SlaveArm, 2, 1)
        If PP.CurrentArm <> arm Then PP.ToggleMasterSlaveMode()
    End Sub

    Public Overrides Function ToString() As String
        Return $"{ID} ({TypeDescription})"
    End Function
End Class

''' <summary>
''' The comment view of a command: its text and its lines.
''' </summary>
Public Class ClsCommentWrapper
    Inherits ClsCommandWrapper

    Public Sub New(ByVal _Cmd As Command, Optional ByVal _Parent As Object = Nothing)
        MyBase.New(_Cmd, _Parent)
    End Sub

    ''' <summary>All lines, joined by line breaks.</summary>
    Public ReadOnly Property Comment As String
        Get
            Return String.Join(Environment.NewLine, CommentLines)
        End Get
    End Property

    Public ReadOnly Property CommentLines As List(Of String)
        Get
            Dim lines As New List(Of String)
            Dim c As Comment = CommentCommand
            For i As Integer = 1 To c.Lines
                lines.Add(c.GetLine(i))
            Next
            Return lines
        End Get
    End Property
End Class

''' <summary>
''' The position of a command: for a move its target, for a feature its nominal point.
''' </summary>
Public Class ClsMoveCommandWrapper
    Private ReadOnly Cmd As Command

    Public Sub New(ByVal _Cmd As Command)
        Cmd = _Cmd
    End Sub

    Public ReadOnly Property WXYZ As ClsPCDPointDataWrapper
        Get
            If Cmd.IsMove Then Return New ClsPCDPointDataWrapper(Cmd.MoveCommand.XYZ)
            Dim p As New ClsPCDPointDataWrapper()
            Dim x, y, z As Double
            If Cmd.FeatureCommand.GetPoint(FPOINT_TYPES.POINT_XYZ, FDATA_DATASET.POINT_NOM, x, y, z) Then
                p.X = x : p.Y = y : p.Z = z
            End If
            Return p
        End Get
    End Property
End Class

''' <summary>
''' The feature view of a command: its FeatCmd and the feature helpers the writers use.
''' </summary>
Public Class ClsFeatureCommandWrapper
    Private ReadOnly Cmd As Command

    Public Sub New(ByVal _Cmd As Command)
        Cmd = _Cmd
    End Sub

    Public ReadOnly Property FeatCmd As FeatCmd
        Get
            Return Cmd.FeatureCommand
        End Get
    End Property

    Public Property AutoMoveType As Integer
        Get
            Return FeatCmd.AutoMove
        End Get
        Set(value As Integer)
            FeatCmd.AutoMove = value
        End Set
    End Property
    Public Property AutoMoveDistance As Double
        Get
            Return FeatCmd.AutoMoveDistance
        End Get
        Set(value As Double)
            FeatCmd.AutoMoveDistance = value
        End Set
    End Property
    Public Property AutoMoveDistance2 As Double
        Get
            Return FeatCmd.AutoMoveDistance2
        End Get
        Set(value As Double)
            FeatCmd.AutoMoveDistance2 = value
        End Set
    End Property
    Public Property Thickness As Double
        Get
            Return FeatCmd.Thickness
        End Get
        Set(value As Double)
            FeatCmd.Thickness = value
        End Set
    End Property

    ''' <summary>
    ''' Auto moves belong to DCC (auto) features; a toolkit feature keeps its own moves.
    ''' </summary>
    Public ReadOnly Property IsAutoMovesCanBeWrittenToFeature As Boolean
        Get
            Return Cmd.IsDCCFeature AndAlso Not Cmd.IsToolkitCommand
        End Get
    End Property

    ''' <summary>The RMEAS feature of the command, as read by ReadRmeasFeature.</summary>
    Public Property RMeasFeature As String

    ''' <summary>Reads the ID of the feature the command is relatively measured to (RMEAS), which the writers put into the X result field.</summary>
    Public Function ReadRmeasFeature() As String
        RMeasFeature = Cmd.GetText(ENUM_FIELD_TYPES.ft_IntXRes, 0)
        Return RMeasFeature
    End Function

    Public Function Evaluate(Optional ByVal EvalType As EVALUATION_TYPES = 0) As Boolean
        Return FeatCmd.Evaluate(EvalType)
    End Function

    Public Function PutPoint(ByVal PointType As FPOINT_TYPES, ByVal DataSet As FDATA_DATASET, ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Boolean
        Return FeatCmd.PutPoint(PointType, DataSet, X, Y, Z)
    End Function

    Public Function PutVector(ByVal VectorType As FVECTOR_TYPES, ByVal DataSet As FDATA_DATASET, ByVal I As Double, ByVal J As Double, ByVal K As Double) As Boolean
        Return FeatCmd.PutVector(VectorType, DataSet, I, J, K)
    End Function

    Public Function PutData(ByVal PointData As PointData, ByVal DataType As FDATA_TYPES, Optional ByVal DataSet As FDATA_DATASET = 0, Optional ByVal CoordSys As FDATA_COORDSYS = 0,
                            Optional ByVal AlignID As String = "", Optional ByVal WorkPlane As ENUM_PLANE_TYPE = 0) As Boolean
        Return FeatCmd.PutData(PointData, DataType, DataSet, CoordSys, AlignID, WorkPlane)
    End Function

    Public Function GetData(ByVal PointData As ClsPCDPointDataWrapper, ByVal DataType As FDATA_TYPES, Optional ByVal DataSet As FDATA_DATASET = 0, Optional ByVal CoordSys As FDATA_COORDSYS = 0,
                            Optional ByVal AlignID As String = "", Optional ByVal WorkPlane As ENUM_PLANE_TYPE = 0) As Boolean
        Return FeatCmd.GetData(PointData.PointData, DataType, DataSet, CoordSys, AlignID, WorkPlane)
    End Function

    ''' <summary>
    ''' The end of the location dimension that follows the feature (behind its moves) and refers
    ''' to it; the feature itself when the next dimension or feature comes first.
    ''' </summary>
    Public Function FindFeatureLocationEndDimensionCommand() As Command
        Dim found As Command = Cmd
        Dim c As Command = Cmd.Parent.Item(Cmd.Parent.IndexOf(Cmd))
        Dim inDimension As Boolean = False
        While c.Next()
            If c.Type = OBTYPE.DIMENSION_START_LOCATION Then
                If inDimension OrElse Not String.Equals(c.DimensionCommand.Feat1, Cmd.ID, StringComparison.OrdinalIgnoreCase) Then Exit While
                inDimension = True
            ElseIf inDimension AndAlso Not c.IsDimension Then
                Exit While
            ElseIf Not inDimension AndAlso c.IsFeature Then
                Exit While
            End If
            If inDimension Then found = c.Parent.Item(c.Parent.IndexOf(c))
        End While
        Return found
    End Function
End Class

''' <summary>
''' An alignment command (AlignCmnd) together with the part program it lives in.
''' </summary>
Public Class ClsAlignCmndWrapper
    Public ReadOnly Property AlignCmnd As AlignCmnd
    Public ReadOnly Property Cmds As Commands

    Public Sub New(ByVal _AlignCmnd As AlignCmnd, ByVal _Cmds As Commands)
        AlignCmnd = _AlignCmnd
        Cmds = _Cmds
    End Sub

    ''' <summary>The id of the alignment command.</summary>
    Public ReadOnly Property Uid As ClsUID
        Get
            If AlignCmnd Is Nothing Then Return Nothing
            Return New ClsUID(AlignCmnd.Parent, Cmds)
        End Get
    End Property
End Class

''' <summary>
''' The values of one alignment step: the feature it refers to and its offset.
''' </summary>
Public Class ClsAlignmentCmnWrapper
    Public ReadOnly Property AlignCmnd As AlignCmnd

    Public Sub New(ByVal _AlignCmnd As AlignCmnd, Optional ByVal _Parent As Object = Nothing)
        AlignCmnd = _AlignCmnd
    End Sub

    Public ReadOnly Property FeatID As String
        Get
            Return AlignCmnd.FeatID
        End Get
    End Property

    Public ReadOnly Property Offset As Double
        Get
            Return AlignCmnd.Offset
        End Get
    End Property
End Class

''' <summary>
''' A dimension command and the features it refers to.
''' </summary>
Public Class ClsDimensionCommandWrapper
    Inherits ClsCommandWrapper

    Public Sub New(ByVal _Cmd As Command, Optional ByVal _Parent As Object = Nothing)
        MyBase.New(_Cmd, _Parent)
    End Sub

    Public ReadOnly Property Feat1 As String
        Get
            Return DimensionCommand.Feat1
        End Get
    End Property

    ''' <summary>The axis of a location dimension line ("X", "Y", "Z", "D", "L", "T", "RT"), else "".</summary>
    Public ReadOnly Property AxisLetter As String
        Get
            Select Case Type
                Case OBTYPE.DIMENSION_X_LOCATION : Return "X"
                Case OBTYPE.DIMENSION_Y_LOCATION : Return "Y"
                Case OBTYPE.DIMENSION_Z_LOCATION : Return "Z"
                Case OBTYPE.DIMENSION_D_LOCATION : Return "D"
                Case OBTYPE.DIMENSION_L_LOCATION : Return "L"
                Case OBTYPE.DIMENSION_T_LOCATION : Return "T"
                Case OBTYPE.DIMENSION_RT_LOCATION : Return "RT"
                Case Else : Return ""
            End Select
        End Get
    End Property

    ''' <summary>True for an axis line of a location dimension.</summary>
    Public ReadOnly Property IsLocationAxis As Boolean
        Get
            Return AxisLetter <> ""
        End Get
    End Property
End Class
