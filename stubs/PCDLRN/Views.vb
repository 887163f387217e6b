' PCDLRN stand-in: a plain in-memory stand-in for PC-DMIS's automation library, written from the project's callers.
' Typed views of one command: each keeps its values on the same command entry (one view object per command).

Namespace PCDLRN

    ''' Common part of the views: the command's ID and the command itself.
    Partial Public MustInherit Class CommandView
        Friend ReadOnly Data As CommandData
        Friend Sub New(d As CommandData)
            Data = d
        End Sub
        Public Property ID As String
            Get
                Return Data.ID
            End Get
            Set(value As String)
                Data.ID = If(value, "")
            End Set
        End Property
        Public ReadOnly Property Parent As Command
            Get
                Return New Command(Data)
            End Get
        End Property
    End Class

    ' ----------------------------------------------------------------- features
    Partial Public Interface IFeatCmd
        Function Evaluate(Optional EvalType As EVALUATION_TYPES = 0) As Boolean
    End Interface

    Partial Public Class FeatCmd
        Inherits CommandView
        Implements IFeatCmd
        Private ReadOnly m_Data As New Dictionary(Of String, PointData)
        Private ReadOnly m_Hits As New Dictionary(Of String, PointData)

        Friend Sub New(d As CommandData)
            MyBase.New(d)
        End Sub

        Public Property AutoMove As Integer
        Public Property AutoMoveDistance As Double
        Public Property AutoMoveDistance2 As Double
        Public Property BestFitMathType As ENUM_BEST_FIT_MATH_TYPES
        Public Property Bound As Integer
        Public Property DCCFindNomsMode As Integer
        Public Property Depth As Double
        Public Property DropZifVector As Boolean
        Public Property EdgeThickness As Double
        Public Property StartAngle As Double
        Public Property EndAngle As Double
        Public Property StartAngle2 As Double
        Public Property EndAngle2 As Double
        Public Property Indent As Double
        Public Property InitHits As Integer
        Public Property Inner As Boolean
        Public Property Line3D As Boolean
        Public Property NumHits As Integer
        Public Property NumHitsPerRow As Integer
        Public Property NumRows As Integer
        Public Property PermHits As Integer
        Public Property Spacer As Double
        Public Property TheoDiam As Double
        Public Property TheoLength As Double
        Public Property Thickness As Double
        Public Property UsePin As Boolean

        ''' Nothing is measured in memory: the measured size is the theoretical one.
        Public ReadOnly Property MeasDiam As Double
            Get
                Return TheoDiam
            End Get
        End Property
        Public ReadOnly Property MeasLength As Double
            Get
                Return TheoLength
            End Get
        End Property

        ''' <summary>
        ''' EvalType is ignored and nothing is computed, so this stub always returns True, whereas
        ''' PC-DMIS evaluates the feature.
        ''' </summary>
        Public Function Evaluate(Optional EvalType As EVALUATION_TYPES = 0) As Boolean Implements IFeatCmd.Evaluate
            Return True
        End Function

        ''' The inputs of a feature are its reference IDs (field INPUT_BOX, from index 1), added here or written with PutText.
        Public Function AddInputFeat(FeatID As String) As Boolean
            Return Parent.PutText(FeatID, ENUM_FIELD_TYPES.INPUT_BOX, Parent.GetDataTypeCount(ENUM_FIELD_TYPES.INPUT_BOX) + 1)
        End Function
        Public Function GetInputID(Index As Integer) As String
            Return Parent.GetText(ENUM_FIELD_TYPES.INPUT_BOX, Index)
        End Function

        ' Data are kept per data type and data set; a read of a set never written falls back to the type's last write.
        ' PutPoint/PutVector and PutData share the callers' one numbering of data types (0 the nominal point, 1 the
        ' nominal vector), so a value is read back through any of them.
        Private Sub Keep(dict As Dictionary(Of String, PointData), kind As Integer, dataSet As Integer, p As PointData)
            Dim c As PointData = p.Clone()
            dict(kind & "|" & dataSet) = c
            dict(kind & "|*") = c
        End Sub
        Private Function Find(dict As Dictionary(Of String, PointData), kind As Integer, dataSet As Integer) As PointData
            Dim p As PointData = Nothing
            If dict.TryGetValue(kind & "|" & dataSet, p) OrElse dict.TryGetValue(kind & "|*", p) Then Return p
            Return Nothing
        End Function

        ''' <summary>
        ''' CoordSys, AlignID and WorkPlane are ignored here and in GetData, so values are stored
        ''' and read back exactly as written, whereas PC-DMIS converts them to or from the named
        ''' coordinate system and alignment.
        ''' </summary>
        Public Function PutData(PointData As PointData, DataType As FDATA_TYPES, Optional DataSet As FDATA_DATASET = 0, Optional CoordSys As FDATA_COORDSYS = 0,
                                Optional AlignID As String = "", Optional WorkPlane As ENUM_PLANE_TYPE = 0) As Boolean
            If PointData Is Nothing Then Return False
            Keep(m_Data, DataType, DataSet, PointData)
            Return True
        End Function
        Public Function GetData(PointData As PointData, DataType As FDATA_TYPES, Optional DataSet As FDATA_DATASET = 0, Optional CoordSys As FDATA_COORDSYS = 0,
                                Optional AlignID As String = "", Optional WorkPlane As ENUM_PLANE_TYPE = 0) As Boolean
            Dim p As PointData = Find(m_Data, DataType, DataSet)
            If p Is Nothing OrElse PointData Is Nothing Then Return False
            PointData.CopyFrom(p)
            Return True
        End Function
        Public Function PutPoint(PointType As FPOINT_TYPES, DataSet As FDATA_DATASET, X As Double, Y As Double, Z As Double) As Boolean
            Keep(m_Data, PointType, DataSet, New PointData With {.X = X, .Y = Y, .Z = Z})
            Return True
        End Function
        Public Function GetPoint(PointType As FPOINT_TYPES, DataSet As FDATA_DATASET, ByRef X As Double, ByRef Y As Double, ByRef Z As Double) As Boolean
            Dim p As PointData = Find(m_Data, PointType, DataSet)
            If p Is Nothing Then Return False
            X = p.X : Y = p.Y : Z = p.Z
            Return True
        End Function
        Public Function PutVector(VectorType As FVECTOR_TYPES, DataSet As FDATA_DATASET, I As Double, J As Double, K As Double) As Boolean
            Keep(m_Data, VectorType, DataSet, New PointData With {.I = I, .J = J, .K = K})
            Return True
        End Function
        Public Function GetVector(VectorType As FVECTOR_TYPES, DataSet As FDATA_DATASET, ByRef I As Double, ByRef J As Double, ByRef K As Double) As Boolean
            Dim p As PointData = Find(m_Data, VectorType, DataSet)
            If p Is Nothing Then Return False
            I = p.I : J = p.J : K = p.K
            Return True
        End Function
        Public Function SetHit(Index As Integer, HitType As FHITDATA_TYPES, DataSet As FDATA_DATASET, X As Double, Y As Double, Z As Double) As Boolean
            Keep(m_Hits, Index * 1000 + CInt(HitType), DataSet, New PointData With {.X = X, .Y = Y, .Z = Z, .I = X, .J = Y, .K = Z})
            Return True
        End Function
        ''' <summary>
        ''' As in GetData, CoordSys, AlignID and WorkPlane are ignored in this stub, so the hit
        ''' comes back in the coordinates it was set with, with no conversion to the asked system or
        ''' alignment.
        ''' </summary>
        Public Function GetHit(Index As Integer, HitType As FHITDATA_TYPES, DataSet As FDATA_DATASET, Optional CoordSys As FDATA_COORDSYS = 0,
                               Optional AlignID As String = "", Optional WorkPlane As ENUM_PLANE_TYPE = 0) As PointData
            Dim p As PointData = Find(m_Hits, Index * 1000 + CInt(HitType), DataSet)
            Return If(p Is Nothing, New PointData(), p.Clone())
        End Function
    End Class

    ' ----------------------------------------------------------------- dimensions
    Partial Public Interface IDimensionCmd
        Property ID As String
        Property Feat1 As String
        Property NOMINAL As Double
        Property Plus As Double
        Property Minus As Double
    End Interface

    Partial Public Class DimensionCmd
        Inherits CommandView
        Implements IDimensionCmd
        Friend Sub New(d As CommandData)
            MyBase.New(d)
        End Sub
        Private Property IDimensionCmd_ID As String Implements IDimensionCmd.ID
            Get
                Return ID
            End Get
            Set(value As String)
                ID = value
            End Set
        End Property
        Public Property Feat1 As String = "" Implements IDimensionCmd.Feat1
        Public Property Feat2 As String = ""
        Public Property Feat3 As String = ""
        Private m_Nominal As Double?
        ''' A location axis X, Y, Z or D with no nominal written has its feature's: the Feat1 of the begin-dimension command
        ''' above it, its theoretical point, and its diameter (TheoDiam, or the diameter the writers put in FD_RADIUS).
        Public Property NOMINAL As Double Implements IDimensionCmd.NOMINAL
            Get
                If m_Nominal.HasValue OrElse CInt(Data.Type) < 1002 OrElse CInt(Data.Type) > 1005 Then Return m_Nominal.GetValueOrDefault()
                Dim nodes As List(Of CommandData) = Data.Owner.Nodes, i As Integer = nodes.IndexOf(Data) - 1
                While i >= 0 AndAlso CInt(nodes(i).Type) <> 1000 AndAlso CInt(nodes(i).Type) <> 1001
                    i -= 1
                End While
                Dim feat As Command = If(i < 0 OrElse CInt(nodes(i).Type) <> 1000, Nothing, Data.Owner.Item(New Command(nodes(i)).DimensionCommand.Feat1))
                If feat Is Nothing Then Return 0
                Dim p As New PointData()
                If CInt(Data.Type) = 1005 AndAlso feat.FeatureCommand.TheoDiam <> 0 Then Return feat.FeatureCommand.TheoDiam
                feat.FeatureCommand.GetData(p, If(CInt(Data.Type) = 1005, FDATA_TYPES.FD_RADIUS, FDATA_TYPES.FD_NOML))
                Return {p.X, p.Y, p.Z, p.X}(CInt(Data.Type) - 1002)
            End Get
            Set(value As Double)
                m_Nominal = value
            End Set
        End Property
        Public Property Plus As Double Implements IDimensionCmd.Plus
        Public Property Minus As Double Implements IDimensionCmd.Minus
        Public Property AXIS As ENUM_DIM_AXISTYPE
        Public Property ArrowMultiplier As Double = 1
        Public Property GraphicalAnalysis As Boolean
        Public Property TextualAnalysis As Boolean
        Public Property Units As UNITTYPE
        Public Property ParallelPerpendicular As ENUM_DIM_PERP_PARALLEL
        Public Property TruePositionModifier As ENUM_DIM_TP_MODIFIER
        Public Property OutputMode As ENUM_DIM_OUTPUTTYPE
        Public Property AxisLetter As String = ""
        Public Property Angle As Double
        Public Property Bonus As Double
        Public Property Length As Double
        Public Property Max As Double
        Public Property Min As Double
        Public Property OutTol As Double
        Public Property Datum1 As String = ""
        Public Property DATUM2 As String = ""
        Public Property Datum3 As String = ""
        Public Property Datum1Modifier As Integer
        Public Property Datum2Modifier As Integer
        Public Property Datum3Modifier As Integer
        Public Property DimensionModifier As Integer
        Public Property TruePositionDatumModifier As Integer
        Public Property TruePosUseAxis As Integer
        Public Property RadiusType As Integer
        Public Property Profile As Integer
        Public ReadOnly Property IsLocationAxis As Boolean
            Get
                Return CInt(Data.Type) >= 1000 AndAlso CInt(Data.Type) <= 1014
            End Get
        End Property
        Public ReadOnly Property IsTruePosAxis As Boolean
            Get
                Return [Enum].GetName(GetType(OBTYPE), Data.Type) Like "*TruPos*"
            End Get
        End Property
        ''' Nothing is measured in memory: no deviation.
        Public ReadOnly Property Deviation As Double
            Get
                Return Measured - NOMINAL
            End Get
        End Property
        Public ReadOnly Property DevAngle As Double
            Get
                Return 0
            End Get
        End Property
        ''' Nothing is measured in memory: the measured value is the nominal.
        Public ReadOnly Property Measured As Double
            Get
                Return NOMINAL
            End Get
        End Property
        ''' <summary>
        ''' Nothing is computed, so this stub always returns True, whereas PC-DMIS evaluates the
        ''' dimension.
        ''' </summary>
        Public Function Evaluate() As Boolean
            Return True
        End Function
    End Class

    ' ----------------------------------------------------------------- alignments
    Partial Public Interface IAlignCommand
        Property ID As String
        Property FeatID As String
        Property AXIS As ENUM_AXIS_TYPE
        Property CadToPartMatrix As DmisMatrix
        ReadOnly Property Parent As Command
    End Interface
    Partial Public Interface AlignCmd
    End Interface
    Partial Public Interface AlignmentCommand
    End Interface

    Partial Public Class AlignCmnd
        Inherits CommandView
        Implements IAlignCommand, AlignCmd, AlignmentCommand
        Friend Sub New(d As CommandData)
            MyBase.New(d)
        End Sub
        Private Property IAlignCommand_ID As String Implements IAlignCommand.ID
            Get
                Return ID
            End Get
            Set(value As String)
                ID = value
            End Set
        End Property
        Private ReadOnly Property IAlignCommand_Parent As Command Implements IAlignCommand.Parent
            Get
                Return Parent
            End Get
        End Property
        Public Property FeatID As String = "" Implements IAlignCommand.FeatID
        Public Property InitID As String = ""
        Public Property AXIS As ENUM_AXIS_TYPE Implements IAlignCommand.AXIS
        Public Property Offset As Double
        Public Property Angle As Double
        ''' Transformations of the alignment (identity until set).
        Public Property CadToPartMatrix As DmisMatrix = New DmisMatrix() Implements IAlignCommand.CadToPartMatrix
        Public Property MachineToPartMatrix As DmisMatrix = New DmisMatrix()
    End Class

    ' ----------------------------------------------------------------- comments
    Partial Public Interface IComment
        Property ID As String
        Property Comment As String
        Property CommentType As ENUM_PCD_COMMENT_TYPES
        Function AddLine(Line As String) As Boolean
    End Interface

    ''' The comment text is its lines joined by line breaks.
    Partial Public Class Comment
        Inherits CommandView
        Implements IComment
        Private ReadOnly m_Lines As New List(Of String)
        Friend Sub New(d As CommandData)
            MyBase.New(d)
        End Sub
        Private Property IComment_ID As String Implements IComment.ID
            Get
                Return ID
            End Get
            Set(value As String)
                ID = value
            End Set
        End Property
        Public Property CommentType As ENUM_PCD_COMMENT_TYPES Implements IComment.CommentType
        ''' The operator's answer of an input comment.
        Public Property Input As String = ""
        Public Property Comment As String Implements IComment.Comment
            Get
                Return String.Join(vbCrLf, m_Lines)
            End Get
            Set(value As String)
                m_Lines.Clear()
                m_Lines.AddRange(If(value, "").Replace(vbCrLf, vbLf).Split(CChar(vbLf)))
            End Set
        End Property
        Public ReadOnly Property Lines As Integer
            Get
                Return m_Lines.Count
            End Get
        End Property
        Public Function AddLine(Line As String) As Boolean Implements IComment.AddLine
            m_Lines.Add(If(Line, ""))
            Return True
        End Function
        ''' 1-based line number; a line past the end extends the comment.
        Public Function SetLine(Index As Integer, Text As String) As Boolean
            If Index < 1 Then Return False
            While m_Lines.Count < Index
                m_Lines.Add("")
            End While
            m_Lines(Index - 1) = If(Text, "")
            Return True
        End Function
        Public Function GetLine(Index As Integer) As String
            Return If(Index >= 1 AndAlso Index <= m_Lines.Count, m_Lines(Index - 1), "")
        End Function
    End Class

    ' ----------------------------------------------------------------- moves
    Partial Public Interface IMoveCmd
        Property Angle As Double
        Property Direction As MOVEDIRECTION
        Property IJK As PointData
        Property NewTip As String
        Property OldTip As String
        Property Parent As Command
        Property XYZ As PointData
        Property XYZEnd As PointData
        Property XYZStart As PointData
    End Interface

    Partial Public Class MoveCmd
        Inherits CommandView
        Implements IMoveCmd
        Friend Sub New(d As CommandData)
            MyBase.New(d)
        End Sub
        Public Property Angle As Double Implements IMoveCmd.Angle
        Public Property Direction As MOVEDIRECTION Implements IMoveCmd.Direction
        Public Property IJK As PointData = New PointData() Implements IMoveCmd.IJK
        Public Property XYZ As PointData = New PointData() Implements IMoveCmd.XYZ
        Public Property XYZStart As PointData = New PointData() Implements IMoveCmd.XYZStart
        Public Property XYZEnd As PointData = New PointData() Implements IMoveCmd.XYZEnd
        Public Property NewTip As String = "" Implements IMoveCmd.NewTip
        ''' A plain move changes no tip: there is no old tip (Nothing) until one is set.
        Public Property OldTip As Object
        Public Property ReadNominals As Boolean
        Private Property IMoveCmd_OldTip As String Implements IMoveCmd.OldTip
            Get
                Return If(OldTip Is Nothing, "", OldTip.ToString())
            End Get
            Set(value As String)
                OldTip = value
            End Set
        End Property
        Private Property IMoveCmd_Parent As Command Implements IMoveCmd.Parent
            Get
                Return Parent
            End Get
            Set(value As Command)
            End Set
        End Property
    End Class

    ' ----------------------------------------------------------------- modal and flow control
    Partial Public Class ModalCmd
        Inherits CommandView
        Friend Sub New(d As CommandData)
            MyBase.New(d)
        End Sub
        Public Property DISTANCE As Double
        Public Property Distance2 As Double
        Public Property ManDCCMode As DCCMODE
        Public Property ClearPlane As Integer
        Public Property PassPlane As Integer
        Public Property Workplane As ENUM_PLANE_TYPE
        Public Property RMeasMode As Integer
        Public Property Name As String = ""
        Public Property Digits As Integer = 4
        Public Property Speed As Double
        Public Property [On] As Boolean
    End Class

    Partial Public Class FlowControlCmd
        Inherits CommandView
        Friend LeftSide As String = ""
        Friend RightSide As String = ""
        Friend Sub New(d As CommandData)
            MyBase.New(d)
        End Sub
        Public Property Expression As String = ""
        Private m_Label As String = ""
        ''' A label command's (type 72) name is its ID (Commands.Item finds it by that name); a GOTO or ON_ERROR keeps its
        ''' jump label.
        Public Property Label As String
            Get
                Return If(CInt(Data.Type) = 72, ID, m_Label)
            End Get
            Set(value As String)
                If CInt(Data.Type) = 72 Then ID = value Else m_Label = If(value, "")
            End Set
        End Property
        Public Property ErrorMode As ENUM_ERROR_MODES
        Public Property ErrorType As ENUM_ERROR_TYPES
        Public Property FileName As String = ""
        Public Property SubName As String = ""
        Public Property StartNum As Integer
        Public Property EndNum As Integer
        Public Property AngleOffset As Double
        Public Property XAxisOffset As Double
        Public Property YAxisOffset As Double
        Public Property ZAxisOffset As Double
        Public Property ReportAutoPrint As Boolean
        ''' Skip numbers and subroutine arguments: nothing in the project writes them, so a command has none.
        Public ReadOnly Property SkipCount As Integer
            Get
                Return 0
            End Get
        End Property
        Public Function GetSkipNum(Index As Integer) As Integer
            Return 0
        End Function
        Public ReadOnly Property NumArguments As Integer
            Get
                Return 0
            End Get
        End Property
        Public Function GetArgumentName(Index As Integer) As String
            Return ""
        End Function
        Public Function GetArgumentExpression(Index As Integer) As String
            Return ""
        End Function
        Public Function GetArgumentDescription(Index As Integer) As String
            Return ""
        End Function
        ''' An expression is taken as valid when its brackets pair up and its quotes are even.
        Public Function IsExpressionValid(Expression As String) As Boolean
            Dim depth As Integer = 0
            For Each ch As Char In If(Expression, "")
                If ch = "("c Then depth += 1
                If ch = ")"c Then depth -= 1
                If depth < 0 Then Return False
            Next
            Return depth = 0 AndAlso If(Expression, "").Count(Function(c) c = ChrW(34)) Mod 2 = 0
        End Function
        Public Function SetLeftSideOfAssignment(Text As String) As Boolean
            LeftSide = If(Text, "")
            Return True
        End Function
        Public Function SetRightSideOfAssignment(Text As String) As Boolean
            RightSide = If(Text, "")
            Return True
        End Function
        Public Function GetLeftSideOfExpression() As String
            Return LeftSide
        End Function
        Public Function GetRightSideOfExpression() As String
            Return RightSide
        End Function
    End Class

End Namespace
