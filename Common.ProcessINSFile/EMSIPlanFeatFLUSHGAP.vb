' Holds a flush-and-gap feature on the LabelXYZIJKI2J2K2 base and reports ENUM_TYPE.FLUSHGAP. It
' adds a Gap value to the label, position, two I/J/K triples and thickness, all kept as strings.
' ILabel is a second name for the base Label.
Option Explicit On
Option Infer Off

Imports System.Windows.Media.Imaging
Imports Common.PlanCommand
Imports Common.LocalizationStrings

<Serializable()>
Public Class EMSIPlanFeatFLUSHGAP
    Inherits LabelXYZIJKI2J2K2
    Implements IPlanCommand

    Public Sub New()
        ' Uses the same corner bitmap as the corner point feature, so the two types look the same
        ' in the image.
        Me.Image = New BitmapImage(New Uri("pack://application:,,,/TELLERA_IPlanner;component/Images/Auto_corner_feature.bmp"))
    End Sub

    ''' <summary>
    ''' Does not chain to New(), so no bitmap is assigned and Image keeps the base class default.
    ''' </summary>
    Public Sub New(Label As String,
    X As String,
    Y As String, Z As String, I As String,
    J As String, K As String, I2 As String, J2 As String, K2 As String, Gap As String, Thicknessvalue As String)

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
        Me.Gap = Gap
        Me.Thicknessvalue = Thicknessvalue
    End Sub

    Private _Gap As String

    Public Property Gap() As String
        Get
            Return _Gap
        End Get
        Set(value As String)
            _Gap = value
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
            Return ENUM_TYPE.FLUSHGAP
        End Get
    End Property

#End Region
End Class
