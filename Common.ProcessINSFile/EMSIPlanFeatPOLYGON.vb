' Holds a polygon feature on the LabelXYZIJKI2J2K2 base and reports ENUM_TYPE.POLYGON. Besides
' label, position, two I/J/K triples and thickness, it keeps a size D, a derived DOuter and a side
' count, all as strings. DOuter is worked out only inside the NumberOfSides setter, so the order
' in which D and NumberOfSides are set decides whether DOuter gets filled.
Option Explicit On
Option Infer Off

Imports System.Windows.Media.Imaging
Imports Common.PlanCommand
Imports Common.LocalizationStrings

<Serializable()>
Public Class EMSIPlanFeatPOLYGON
    Inherits LabelXYZIJKI2J2K2
    Implements IPlanCommand

    Public Sub New()
        Me.Image = New BitmapImage(New Uri("pack://application:,,,/TELLERA_IPlanner;component/Images/Auto_polygon_feature.bmp"))
    End Sub

    ''' <summary>
    ''' Does not chain to New(), so no polygon bitmap is assigned. D is set before NumberOfSides, so
    ''' DOuter is derived from the D passed in.
    ''' </summary>
    Public Sub New(Label As String,
    X As String,
    Y As String, Z As String, I As String,
    J As String, K As String, I2 As String, J2 As String, K2 As String, D As String, NumberOfSides As String, Thicknessvalue As String)

        Me.Label = Label
        Me.X = X
        Me.Y = Y
        Me.Z = Z
        Me.I = I
        Me.J = J
        Me.K = K
        Me.I2 = I2
        Me.J2 = J2
        Me.K2 = K2
        Me.D = D
        Me.NumberOfSides = NumberOfSides
        Me.Thicknessvalue = Thicknessvalue
    End Sub

    Private _D As String
    Public Property D() As String
        Get
            Return _D
        End Get
        Set(value As String)
            _D = value
        End Set
    End Property

    ''' <summary>
    ''' Filled only by the NumberOfSides setter; setting D afterwards leaves it stale.
    ''' </summary>
    Private _DOuter As String
    Public Property DOuter() As String
        Get
            Return _DOuter
        End Get
        Set(value As String)
            _DOuter = value
        End Set
    End Property

    Private _NumberOfSides As String
    Public Property NumberOfSides() As String
        Get
            Return _NumberOfSides
        End Get
        Set(value As String)
            _NumberOfSides = value
            ' D is a string converted to Double with the current culture. Nothing converts to 0
            ' and skips the branch, while non-numeric text throws InvalidCastException. For
            ' example, D = "10" gives 10 * 2 / 1.732… ≈ 11.547, which is stored back as a string.
            ' The side count itself does not enter the formula.
            If D > 0 Then
                DOuter = D * 2 / Math.Sqrt(3)
            End If
        End Set
    End Property

#Region "IPlanCommand"

    Public Property ILabel As String Implements IPlanCommand.ILabel
        Get
            Return Me.Label
        End Get
        Set(value As String)
            Me.Label = value
        End Set
    End Property

    Public ReadOnly Property IType As ENUM_TYPE Implements IPlanCommand.IType
        Get
            Return ENUM_TYPE.POLYGON
        End Get
    End Property

#End Region
End Class
