' PCDLRN stand-in: the members Common.ProcessINSFile (006) needs of the stand-in beyond those
' written for the other callers.

Namespace PCDLRN

    Partial Public Interface ICommand
        Function GetToolkitData(Key As String) As Object
        Function PutToolkitData(Value As Object, Key As String) As Boolean
        Function Compute() As Boolean
        ReadOnly Property IsTraceField As Boolean
    End Interface

    Partial Public Class Command
        Private Function ICommand_GetToolkitData(Key As String) As Object Implements ICommand.GetToolkitData
            Return GetToolkitData(Key)
        End Function
        Private Function ICommand_PutToolkitData(Value As Object, Key As String) As Boolean Implements ICommand.PutToolkitData
            Return PutToolkitData(Value, Key)
        End Function
        Private Function ICommand_Compute() As Boolean Implements ICommand.Compute
            Return Compute()
        End Function

        ''' True for a trace field command.
        Public ReadOnly Property IsTraceField As Boolean Implements ICommand.IsTraceField
            Get
                Return Type = OBTYPE.SP_TRACEFIELD
            End Get
        End Property

        ''' The commands this command belongs to (as Parent).
        Public ReadOnly Property Cmds As Commands
            Get
                Return Parent
            End Get
        End Property
    End Class

    Partial Public Interface ICommands
        ReadOnly Property Parent As PartProgram
        ReadOnly Property CurrentCommand As Command
    End Interface

    Partial Public Class Commands
        Private ReadOnly Property ICommands_Parent As PartProgram Implements ICommands.Parent
            Get
                Return Parent
            End Get
        End Property
        Private ReadOnly Property ICommands_CurrentCommand As Command Implements ICommands.CurrentCommand
            Get
                Return CurrentCommand
            End Get
        End Property
    End Class

    Partial Public Class AlignCmnd
        ''' The axes an iterative alignment levels, rotates and sets its origin with.
        Public Property IterativeLevelAxis As PAXISTYPE
        Public Property IterativeRotateAxis As PAXISTYPE
        Public Property IterativeOriginAxis As PAXISTYPE

        ''' The alignment view stands for its command.
        Public Shared Widening Operator CType(ByVal Align As AlignCmnd) As Command
            Return If(Align Is Nothing, Nothing, New Command(Align.Data))
        End Operator
    End Class

    Partial Public Class DimensionCmd
        ''' The command of the dimension's first (1) or second (2) feature; Nothing if there is none.
        Public Function GetReferencedFeature(ByVal Index As Integer) As Command
            Dim sID As String = If(Index = 1, Feat1, If(Index = 2, Feat2, ""))
            If String.IsNullOrEmpty(sID) OrElse Data.Owner Is Nothing Then Return Nothing
            Return Data.Owner.Item(sID)
        End Function
    End Class

    ''' A part (used only as a type).
    Partial Public Interface Part
    End Interface

    ''' A program line (used only as a type).
    Partial Public Interface PrgLine
    End Interface

    Partial Public Class DmisMatrix
        ''' Sets the system anew: the axis normal to the work plane (plane codes as RotateByAngle: 0/3 Z, 1/4 X,
        ''' 2/5 Y) becomes the direction IJK of Vector, the two other axes complete it right-handed, and the
        ''' offset becomes the position XYZ of Origin.
        Public Function SetMatrix(Vector As PointData, Origin As PointData, Plane As ENUM_PLANE_TYPE) As Boolean
            If Vector Is Nothing Then Return False
            Dim n As Double() = Unit({Vector.I, Vector.J, Vector.K})
            If n Is Nothing Then Return False
            Dim r As Integer = {2, 0, 1}(CInt(Plane) Mod 3)
            ' A helper direction not parallel to n gives the next axis.
            Dim h As Double() = If(Math.Abs(n(0)) < 0.9, {1.0, 0.0, 0.0}, {0.0, 1.0, 0.0})
            Dim a As Double() = Unit(CrossP(n, h))
            Dim b As Double() = CrossP(n, a)
            SetRow(r, n) : SetRow((r + 1) Mod 3, a) : SetRow((r + 2) Mod 3, b)
            If Origin IsNot Nothing Then m_Offset = {Origin.X, Origin.Y, Origin.Z}
            Return True
        End Function

        ''' Turns the system about the work plane's normal axis so that the next axis (X for the Z plane) points
        ''' along Vector projected into the plane.
        Public Function RotateToVector(Vector As PointData, Plane As ENUM_PLANE_TYPE) As Boolean
            If Vector Is Nothing Then Return False
            Dim r As Integer = {2, 0, 1}(CInt(Plane) Mod 3)
            Dim n As Double() = {m_Axes(r, 0), m_Axes(r, 1), m_Axes(r, 2)}
            Dim v As Double() = {Vector.I, Vector.J, Vector.K}
            Dim d As Double = n(0) * v(0) + n(1) * v(1) + n(2) * v(2)
            Dim a As Double() = Unit({v(0) - d * n(0), v(1) - d * n(1), v(2) - d * n(2)})
            If a Is Nothing Then Return False
            SetRow((r + 1) Mod 3, a) : SetRow((r + 2) Mod 3, CrossP(n, a))
            Return True
        End Function

        Private Sub SetRow(row As Integer, v As Double())
            m_Axes(row, 0) = v(0) : m_Axes(row, 1) = v(1) : m_Axes(row, 2) = v(2)
        End Sub
        Private Shared Function CrossP(a As Double(), b As Double()) As Double()
            Return {a(1) * b(2) - a(2) * b(1), a(2) * b(0) - a(0) * b(2), a(0) * b(1) - a(1) * b(0)}
        End Function
        Private Shared Function Unit(v As Double()) As Double()
            Dim l As Double = Math.Sqrt(v(0) * v(0) + v(1) * v(1) + v(2) * v(2))
            If l < 0.000000001 Then Return Nothing
            Return {v(0) / l, v(1) / l, v(2) / l}
        End Function
    End Class

End Namespace
