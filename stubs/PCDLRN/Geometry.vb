' PCDLRN stand-in: a plain in-memory stand-in for PC-DMIS's automation library, written from the project's callers.
' PointData (X Y Z I J K) and DmisMatrix (an orthonormal coordinate system: three axes and an offset), both made by CreateObject too.

Imports System.Runtime.InteropServices

Namespace PCDLRN

    ''' One triple of values: the callers fill it with XYZ and read it as I J K, or the other way round,
    ''' so I, J and K are the same values as X, Y and Z.
    <ProgId("PCDLRN.PointData")>
    Partial Public Class PointData
        Public Property X As Double
        Public Property Y As Double
        Public Property Z As Double
        Public Property I As Double
            Get
                Return X
            End Get
            Set(value As Double)
                X = value
            End Set
        End Property
        Public Property J As Double
            Get
                Return Y
            End Get
            Set(value As Double)
                Y = value
            End Set
        End Property
        Public Property K As Double
            Get
                Return Z
            End Get
            Set(value As Double)
                Z = value
            End Set
        End Property

        Public Sub XYZ(X As Object, Y As Object, Z As Object)
            Me.X = CDbl(X) : Me.Y = CDbl(Y) : Me.Z = CDbl(Z)
        End Sub
        Public Sub IJK(I As Object, J As Object, K As Object)
            XYZ(I, J, K)
        End Sub

        Friend Function Clone() As PointData
            Dim p As New PointData()
            p.CopyFrom(Me)
            Return p
        End Function
        Friend Sub CopyFrom(p As PointData)
            X = p.X : Y = p.Y : Z = p.Z
        End Sub
    End Class

    ''' The class name under which PointData is also created (New PointDataClass).
    Partial Public Class PointDataClass
        Inherits PointData
    End Class

    Partial Public Interface IDmisMatrix
        Function TransformDataForward(Data As PointData, Optional TransformType As ENUM_TRANSFORMATION_TYPES = 0, Optional WorkPlane As ENUM_PLANE_TYPE = 0) As Boolean
        Function TransformDataBack(Data As PointData, Optional TransformType As ENUM_TRANSFORMATION_TYPES = 0, Optional WorkPlane As ENUM_PLANE_TYPE = 0) As Boolean
    End Interface

    ''' Axes are unit vectors given in the outer system, Offset is the origin there. Forward maps outer to inner
    ''' coordinates (e.g. CAD to part for CadToPartMatrix), Back maps inner to outer. The triple is moved by the offset
    ''' unless TV_VECTOR is asked for, which turns it as a direction only.
    <ProgId("PCDLRN.DmisMatrix")>
    Partial Public Class DmisMatrix
        Implements IDmisMatrix
        Private m_Axes As Double(,) = {{1, 0, 0}, {0, 1, 0}, {0, 0, 1}}
        Private m_Offset As Double() = {0, 0, 0}

        Private Function AxisData(row As Integer) As PointData
            Return New PointData With {.I = m_Axes(row, 0), .J = m_Axes(row, 1), .K = m_Axes(row, 2), .X = m_Axes(row, 0), .Y = m_Axes(row, 1), .Z = m_Axes(row, 2)}
        End Function
        Private Sub SetAxis(row As Integer, p As PointData)
            m_Axes(row, 0) = p.I : m_Axes(row, 1) = p.J : m_Axes(row, 2) = p.K
        End Sub
        Public Property PrimaryAxis As PointData
            Get
                Return AxisData(0)
            End Get
            Set(value As PointData)
                SetAxis(0, value)
            End Set
        End Property
        Public Property SecondaryAxis As PointData
            Get
                Return AxisData(1)
            End Get
            Set(value As PointData)
                SetAxis(1, value)
            End Set
        End Property
        Public Property TertiaryAxis As PointData
            Get
                Return AxisData(2)
            End Get
            Set(value As PointData)
                SetAxis(2, value)
            End Set
        End Property
        Public Property Offset As PointData
            Get
                Return New PointData With {.X = m_Offset(0), .Y = m_Offset(1), .Z = m_Offset(2)}
            End Get
            Set(value As PointData)
                m_Offset = {value.X, value.Y, value.Z}
            End Set
        End Property

        Public ReadOnly Property Copy As DmisMatrix
            Get
                Return New DmisMatrix With {.m_Axes = CType(m_Axes.Clone(), Double(,)), .m_Offset = CType(m_Offset.Clone(), Double())}
            End Get
        End Property

        Private Shared Function IsVector(t As ENUM_TRANSFORMATION_TYPES) As Boolean
            Return t = ENUM_TRANSFORMATION_TYPES.TV_VECTOR
        End Function

        Public Function TransformDataForward(Data As PointData, Optional TransformType As ENUM_TRANSFORMATION_TYPES = 0, Optional WorkPlane As ENUM_PLANE_TYPE = 0) As Boolean Implements IDmisMatrix.TransformDataForward
            If Data Is Nothing Then Return False
            Dim o As Double() = If(IsVector(TransformType), {0.0, 0.0, 0.0}, m_Offset)
            Dim p As Double() = {Data.X - o(0), Data.Y - o(1), Data.Z - o(2)}
            Data.X = Dot(0, p) : Data.Y = Dot(1, p) : Data.Z = Dot(2, p)
            Return True
        End Function

        Public Function TransformDataBack(Data As PointData, Optional TransformType As ENUM_TRANSFORMATION_TYPES = 0, Optional WorkPlane As ENUM_PLANE_TYPE = 0) As Boolean Implements IDmisMatrix.TransformDataBack
            If Data Is Nothing Then Return False
            Dim o As Double() = If(IsVector(TransformType), {0.0, 0.0, 0.0}, m_Offset)
            Dim p As Double() = {Data.X, Data.Y, Data.Z}
            Data.X = o(0) + Back(0, p) : Data.Y = o(1) + Back(1, p) : Data.Z = o(2) + Back(2, p)
            Return True
        End Function

        Private Function Dot(row As Integer, p As Double()) As Double
            Return m_Axes(row, 0) * p(0) + m_Axes(row, 1) * p(1) + m_Axes(row, 2) * p(2)
        End Function
        Private Function Back(col As Integer, p As Double()) As Double
            Return m_Axes(0, col) * p(0) + m_Axes(1, col) * p(1) + m_Axes(2, col) * p(2)
        End Function

        ''' Turns the three axes by Angle degrees about one of the matrix's own axes (counter-clockwise looking against it).
        ''' Axis codes: 0 +Z, 1 +X, 2 +Y, 3 -Z, 4 -X, 5 -Y (of the matrix).
        Public Function RotateByAngle(Angle As Double, Axis As ENUM_AXIS_TYPE) As Boolean
            Return Rotate(Angle, CInt(Axis))
        End Function
        Public Function RotateByAngle(Angle As Double, Plane As ENUM_PLANE_TYPE) As Boolean
            Return Rotate(Angle, PlaneAxis(Plane))
        End Function

        ''' The axis code of a plane code's normal: plane 0 +Z, 1 -X, 2 +Y, 3 -Z, 4 +X, 5 -Y.
        Private Shared Function PlaneAxis(Plane As ENUM_PLANE_TYPE) As Integer
            Select Case CInt(Plane)
                Case 1 : Return 4
                Case 4 : Return 1
                Case Else : Return CInt(Plane)
            End Select
        End Function
        Private Shared Function Row(code As Integer) As Integer
            Return {2, 0, 1}(code Mod 3)
        End Function

        Private Function Rotate(angle As Double, code As Integer) As Boolean
            If code < 0 OrElse code > 5 Then Return False
            Dim r0 As Integer = Row(code), sg As Double = If(code >= 3, -1, 1)
            Dim n As Double() = {sg * m_Axes(r0, 0), sg * m_Axes(r0, 1), sg * m_Axes(r0, 2)}
            Dim a As Double = angle * Math.PI / 180, c As Double = Math.Cos(a), s As Double = Math.Sin(a)
            For r As Integer = 0 To 2
                Dim v As Double() = {m_Axes(r, 0), m_Axes(r, 1), m_Axes(r, 2)}
                Dim d As Double = n(0) * v(0) + n(1) * v(1) + n(2) * v(2)
                Dim x As Double() = {n(1) * v(2) - n(2) * v(1), n(2) * v(0) - n(0) * v(2), n(0) * v(1) - n(1) * v(0)}
                For k As Integer = 0 To 2
                    m_Axes(r, k) = v(k) * c + x(k) * s + n(k) * d * (1 - c)
                Next
            Next
            Return True
        End Function
    End Class

End Namespace
