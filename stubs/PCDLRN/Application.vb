' PCDLRN stand-in: a plain in-memory stand-in for PC-DMIS's automation library, written from the project's callers.
' Application -> PartPrograms -> PartProgram -> Commands; CadModel without CAD data; Variable; ActiveTip.

Namespace PCDLRN

    <Runtime.InteropServices.ProgId("PCDLRN.Application")>
    Partial Public Class Application
        Private ReadOnly m_PartPrograms As PartPrograms

        ''' Starts with one part program, the active one, holding what a new part program starts with: the startup
        ''' alignment, the mode, the loaded probe (type 61, a tactile probe with tips of 4 mm) and its active tip; the
        ''' insertion point is after them.
        Public Sub New()
            m_PartPrograms = New PartPrograms(Me)
            ActivePartProgram = m_PartPrograms.Add("Part1")
            With ActivePartProgram.Commands
                .Add(OBTYPE.START_ALIGN).ID = "STARTUP"
                .Add(OBTYPE.END_ALIGN)
                .Add(OBTYPE.MAN_DCC_MODE)
                .Add(CType(61, OBTYPE)).Data.TipDiam = 4
                .Add(OBTYPE.ob_tip).ActiveTipCommand.TipID = "T1A0B0"
            End With
        End Sub

        Public Property ActivePartProgram As PartProgram
        Public ReadOnly Property PartPrograms As PartPrograms
            Get
                Return m_PartPrograms
            End Get
        End Property
        ''' <summary>
        ''' This is a fixed 14.0 in this stub, whereas the real application reports the version that
        ''' is actually running.
        ''' </summary>
        Public Property MajorVersion As Integer = 14
        Public Property MinorVersion As Integer = 0
        ''' <summary>
        ''' StatusBar and Visible only store what is assigned. Nothing is displayed or hidden,
        ''' unlike in the real application.
        ''' </summary>
        Public Property StatusBar As String = ""
        Public Property Visible As Boolean = True
    End Class

    Partial Public Class PartPrograms
        Implements IEnumerable
        Private ReadOnly m_List As New List(Of PartProgram)

        Friend Sub New(app As Application)
            Parent = app
        End Sub

        Public ReadOnly Property Parent As Application
        Public ReadOnly Property Count As Integer
            Get
                Return m_List.Count
            End Get
        End Property

        ''' 1-based index or the program's name.
        Public Function Item(NameOrNum As Object) As PartProgram
            If TypeOf NameOrNum Is String AndAlso Not IsNumeric(NameOrNum) Then
                Return m_List.FirstOrDefault(Function(p) String.Equals(p.Name, CStr(NameOrNum), StringComparison.OrdinalIgnoreCase))
            End If
            Dim i As Integer = CInt(NameOrNum)
            If i < 1 OrElse i > m_List.Count Then Return Nothing
            Return m_List(i - 1)
        End Function

        Friend Function Add(FileName As String) As PartProgram
            Dim p As New PartProgram(Me, FileName)
            m_List.Add(p)
            Return p
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_List.GetEnumerator()
        End Function
    End Class

    Partial Public Interface IPartProgram
        ReadOnly Property Parent As PartPrograms
        ReadOnly Property Commands As Commands
    End Interface

    Partial Public Class PartProgram
        Implements IPartProgram
        Private ReadOnly m_Commands As Commands

        Friend Sub New(parent As PartPrograms, fileName As String)
            Me.Parent = parent
            FullName = fileName
            m_Commands = New Commands(Me)
            CadModel = New CadModel(Me)
        End Sub

        Public ReadOnly Property Parent As PartPrograms Implements IPartProgram.Parent
        Public ReadOnly Property Application As Application
            Get
                Return Parent.Parent
            End Get
        End Property
        Public ReadOnly Property Commands As Commands Implements IPartProgram.Commands
            Get
                Return m_Commands
            End Get
        End Property
        Public ReadOnly Property CadModel As CadModel
        Public Property FullName As String
        Public ReadOnly Property Name As String
            Get
                Return IO.Path.GetFileName(FullName)
            End Get
        End Property

        ''' Dual-arm state: a single-arm program has no slave; CurrentArm 1 = master (or both), 2 = second arm.
        Public Property ConnectedToSlave As Boolean
        Public Property CurrentArm As Integer = 1
        Public Sub ToggleMasterSlaveMode()
            CurrentArm = If(CurrentArm = 2, 1, 2)
        End Sub

    End Class

    ''' No CAD model is loaded in the stand-in: projections and intersections have no result.
    Partial Public Class CadModel
        Friend Sub New(parent As PartProgram)
            Me.Parent = parent
        End Sub
        Public ReadOnly Property Parent As PartProgram
        Public Function GetEmptyCadHandle() As CadHandle
            Return New CadHandle()
        End Function
        ''' <summary>
        ''' This ignores every argument, assigns none of the ByRef outputs, so the caller's values
        ''' stay as they were, and always reports a generic error. The real CAD model projects the
        ''' point onto loaded CAD geometry.
        ''' </summary>
        Public Function CADProjectPoint(X As Double, Y As Double, Z As Double, Filter As ENUM_CAD_GEOMETRY_FILTER_FLAGS, VectorOption As ENUM_CAD_VECTOR_OPTION,
                                        BoundaryOption As ENUM_CAD_SURFACE_BOUNDARY_OPTION, ByRef OutX As Double, ByRef OutY As Double, ByRef OutZ As Double,
                                        ByRef OutI As Double, ByRef OutJ As Double, ByRef OutK As Double, ByRef Handle As CadHandle) As ENUM_CAD_RESULT
            Return ENUM_CAD_RESULT.CAD_RESULT_GENERIC_ERROR
        End Function
        ''' <summary>
        ''' Like CADProjectPoint here, this always fails without touching the outputs, whereas the
        ''' real method intersects the line with loaded CAD geometry.
        ''' </summary>
        Public Function CADIntersectLine(X As Double, Y As Double, Z As Double, I As Double, J As Double, K As Double, Filter As ENUM_CAD_GEOMETRY_FILTER_FLAGS,
                                         VectorOption As ENUM_CAD_VECTOR_OPTION, BoundaryOption As ENUM_CAD_SURFACE_BOUNDARY_OPTION, IntersectFlags As ENUM_CAD_LINE_INTERSECT_FLAGS,
                                         ByRef OutX As Double, ByRef OutY As Double, ByRef OutZ As Double, ByRef OutI As Double, ByRef OutJ As Double, ByRef OutK As Double,
                                         ByRef Handle As CadHandle) As ENUM_CAD_RESULT
            Return ENUM_CAD_RESULT.CAD_RESULT_GENERIC_ERROR
        End Function
    End Class

    Partial Public Class CadHandle
    End Class

    Partial Public Interface IVariable
        Property StringValue As String
        Property DoubleValue As Double
        Property LongValue As Integer
        Property VariableType As VARIABLE_TYPE_TYPES
    End Interface

    ''' The value of an expression or variable; an unresolved expression gives VariableType 0 and empty values.
    Partial Public Class Variable
        Implements IVariable
        Public Property StringValue As String = "" Implements IVariable.StringValue
        Public Property DoubleValue As Double Implements IVariable.DoubleValue
        Public Property LongValue As Integer Implements IVariable.LongValue
        Public Property VariableType As VARIABLE_TYPE_TYPES Implements IVariable.VariableType

        Friend Shared Function FromText(text As String) As Variable
            Dim v As New Variable With {.StringValue = text}
            Dim d As Double
            If Double.TryParse(text, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then
                v.DoubleValue = d
                v.LongValue = CInt(Math.Truncate(Math.Max(Math.Min(d, Integer.MaxValue), Integer.MinValue)))
                v.VariableType = If(d = Math.Truncate(d) AndAlso Not text.Contains("."), VARIABLE_TYPE_TYPES.VARIABLE_TYPE_LONG, VARIABLE_TYPE_TYPES.VARIABLE_TYPE_DOUBLE)
            Else
                v.VariableType = VARIABLE_TYPE_TYPES.VARIABLE_TYPE_STRING
            End If
            Return v
        End Function
    End Class

    ''' The probe tip of a load-tip command.
    Partial Public Class ActiveTip
        Private m_Shank As Double() = {0, 0, 1}
        Friend Sub New(parent As Command)
            Me.Parent = parent
        End Sub
        Public ReadOnly Property Parent As Command
        Public Property TipID As String = ""
        Public Sub GetShankVector(ByRef I As Double, ByRef J As Double, ByRef K As Double)
            I = m_Shank(0) : J = m_Shank(1) : K = m_Shank(2)
        End Sub
        Public Sub SetShankVector(I As Double, J As Double, K As Double)
            m_Shank = {I, J, K}
        End Sub
    End Class

End Namespace

Namespace Interop.PCDLRN
    ''' Some files import Interop.PCDLRN (the interop assembly's name); the types themselves are in namespace PCDLRN.
    Partial Public Class InteropNamespace
    End Class
End Namespace
