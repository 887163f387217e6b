Imports PCDLRN

''' <summary>
''' A point or vector of PCDLRN (PointData) with its six values readable and settable; it can be
''' passed where a PointData is expected (GetData fills the wrapped PointData).
''' </summary>
Public Class ClsPCDPointDataWrapper
    Public Property PointData As PointData

    Public Sub New()
        PointData = New PointData()
    End Sub

    Public Sub New(ByVal _PointData As PointData)
        PointData = _PointData
    End Sub

    Public Property X As Double
        Get
            Return PointData.X
        End Get
        Set(value As Double)
            PointData.X = value
        End Set
    End Property
    Public Property Y As Double
        Get
            Return PointData.Y
        End Get
        Set(value As Double)
            PointData.Y = value
        End Set
    End Property
    Public Property Z As Double
        Get
            Return PointData.Z
        End Get
        Set(value As Double)
            PointData.Z = value
        End Set
    End Property
    Public Property I As Double
        Get
            Return PointData.I
        End Get
        Set(value As Double)
            PointData.I = value
        End Set
    End Property
    Public Property J As Double
        Get
            Return PointData.J
        End Get
        Set(value As Double)
            PointData.J = value
        End Set
    End Property
    Public Property K As Double
        Get
            Return PointData.K
        End Get
        Set(value As Double)
            PointData.K = value
        End Set
    End Property

    ''' <summary>X, Y, Z as a vector.</summary>
    Public Function ToVector() As Common.Math.WAI.Vektor3
        Return New Common.Math.WAI.Vektor3(X, Y, Z)
    End Function

    ''' <summary>X, Y, Z as a point.</summary>
    Public Function ToWaiPoint() As Common.Math.WAI.Point
        Return New Common.Math.WAI.Point(X, Y, Z)
    End Function

    ''' <summary>Lets go of the PointData (a COM object in PC-DMIS).</summary>
    Public Sub FinalReleasePointDataComObject()
        PointData = Nothing
    End Sub

    Public Shared Widening Operator CType(ByVal w As ClsPCDPointDataWrapper) As PointData
        Return If(w Is Nothing, Nothing, w.PointData)
    End Operator

    Public Shared Widening Operator CType(ByVal p As PointData) As ClsPCDPointDataWrapper
        Return If(p Is Nothing, Nothing, New ClsPCDPointDataWrapper(p))
    End Operator
End Class

''' <summary>
''' A DmisMatrix (coordinate system) with the name it was made under.
''' </summary>
Public Class ClsDmisMatrixWrapper
    Public Property DmisMatrix As DmisMatrix
    Public Property Caption As String

    Public Sub New(ByVal _DmisMatrix As DmisMatrix, ByVal _Caption As String)
        DmisMatrix = _DmisMatrix
        Caption = _Caption
    End Sub

    Public Overrides Function ToString() As String
        Return Caption
    End Function

    Public Shared Widening Operator CType(ByVal w As ClsDmisMatrixWrapper) As DmisMatrix
        Return If(w Is Nothing, Nothing, w.DmisMatrix)
    End Operator
End Class

''' <summary>
''' A part program (PartProgram) and its file name.
''' </summary>
Public Class ClsPPWrapper
    Public Property PartProgram As PartProgram

    Public Sub New()
    End Sub

    Public Sub New(ByVal _PartProgram As PartProgram)
        PartProgram = _PartProgram
    End Sub

    Public Sub New(ByVal _PartProgram As IPartProgram)
        PartProgram = TryCast(_PartProgram, PartProgram)
    End Sub

    Public ReadOnly Property FullName As String
        Get
            Return If(PartProgram Is Nothing, String.Empty, PartProgram.FullName)
        End Get
    End Property
End Class

''' <summary>
''' A variable of the part program, with its value as a command value or as text.
''' </summary>
Public Class ClsVariableWrapper
    Public Property Variable As Variable

    Public Sub New(ByVal _Variable As Variable)
        Variable = _Variable
    End Sub

    Public ReadOnly Property StringValue As String
        Get
            If Variable Is Nothing Then Return String.Empty
            Select Case Variable.VariableType
                Case VARIABLE_TYPE_TYPES.VARIABLE_TYPE_DOUBLE
                    Return Variable.DoubleValue.ToString(Globalization.CultureInfo.InvariantCulture)
                Case VARIABLE_TYPE_TYPES.VARIABLE_TYPE_LONG
                    Return Variable.LongValue.ToString(Globalization.CultureInfo.InvariantCulture)
                Case Else
                    Return Variable.StringValue
            End Select
        End Get
    End Property

    ''' <summary>The command a command-valued variable (e.g. GETCOMMAND) refers to; Nothing otherwise.</summary>
    Public ReadOnly Property CommandValue As Command
        Get
            Return If(Variable Is Nothing, Nothing, Variable.CommandValue)
        End Get
    End Property
End Class

''' <summary>
''' A CAD handle (the CAD element a hit lies on) and its sequence number.
''' </summary>
Public Class ClsWrapperCadHandle
    Public Property CadHandle As CadHandle

    Public Sub New(ByVal _CadHandle As CadHandle)
        CadHandle = _CadHandle
    End Sub

    Public ReadOnly Property CadSequence As Integer
        Get
            Return If(CadHandle Is Nothing, 0, CadHandle.CadSequence)
        End Get
    End Property
End Class

''' <summary>
''' The point data the tree view binds to (X..K of a PointData); it is passed on as that PointData.
''' </summary>
Public Class Wrapper_PCDPointData
    Inherits ClsPCDPointDataWrapper

    Public Sub New(ByVal _PointData As PointData)
        MyBase.New(_PointData)
    End Sub
End Class
