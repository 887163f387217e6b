' Holds an ellipse feature on the LabelXYZIJKI2J2K2 base and reports ENUM_TYPE.ELLIPSE. It adds
' two sizes, D1 and D2, to the label, position and two I/J/K triples. All values stay strings with
' no check that they are numeric. ILabel is a second name for the base Label.
Option Explicit On
Option Infer Off

Imports System.Windows.Media.Imaging
Imports Common.PlanCommand
Imports Common.LocalizationStrings

<Serializable()>
Public Class EMSIPlanFeatELLIPSE
    Inherits LabelXYZIJKI2J2K2
    Implements IPlanCommand

    Public Sub New()
        Me.Image = New BitmapImage(New Uri("pack://application:,,,/TELLERA_IPlanner;component/Images/Auto_ellipse_feature.bmp"))
    End Sub

    ''' <summary>
    ''' Does not chain to New(), so the ellipse bitmap is not assigned and Image keeps the base
    ''' class default.
    ''' </summary>
    Public Sub New(Label As String,
    X As String,
    Y As String, Z As String, I As String,
    J As String, K As String, I2 As String, J2 As String, K2 As String, D1 As String, D2 As String, Thicknessvalue As String)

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
        ' Assigning the backing fields directly matches using D1 and D2, because those setters
        ' only store the value.
        _D1 = D1
        _D2 = D2
        Me.Thicknessvalue = Thicknessvalue
    End Sub

    Private _D1 As String
    Public Property D1() As String
        Get
            Return _D1
        End Get
        Set(value As String)
            _D1 = value
        End Set
    End Property

    Private _D2 As String
    Public Property D2() As String
        Get
            Return _D2
        End Get
        Set(value As String)
            _D2 = value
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
            ' Fixed type code that callers use to tell this command apart from other IPlanCommand
            ' implementations.
            Return ENUM_TYPE.ELLIPSE
        End Get
    End Property

#End Region
End Class
