' Holds a cone feature on the LabelXYZIJKDLA base and reports ENUM_TYPE.CONE. It keeps position,
' I/J/K, D, L, A and thickness as unparsed strings. ILabel is a second name for the base Label.
Option Explicit On
Option Infer Off

Imports System.Windows.Media.Imaging
Imports Common.PlanCommand
Imports Common.LocalizationStrings

<Serializable()>
Public Class EMSIPlanFeatCONE
    Inherits LabelXYZIJKDLA
    Implements IPlanCommand

    Public Sub New()
        Me.Image = New BitmapImage(New Uri("pack://application:,,,/TELLERA_IPlanner;component/Images/Auto_cone_feature.bmp"))
    End Sub

    ''' <summary>
    ''' Does not chain to New(), so the cone bitmap is not assigned here and Image keeps the base
    ''' class default.
    ''' </summary>
    Public Sub New(Label As String,
    X As String,
    Y As String, Z As String, I As String, J As String, K As String, D As String, L As String, A As String, Thicknessvalue As String)

        Me.Label = Label
        Me.X = X
        Me.Y = Y
        Me.Z = Z
        Me.I = I
        Me.J = J
        Me.K = K
        Me.D = D
        Me.L = L
        Me.A = A
        Me.Thicknessvalue = Thicknessvalue
    End Sub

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
            Return ENUM_TYPE.CONE
        End Get
    End Property

#End Region
End Class
