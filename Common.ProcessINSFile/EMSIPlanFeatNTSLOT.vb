' Holds a notch slot feature on the LabelXYZIJKI2J2K2WL base and reports ENUM_TYPE.NTSLOT. It
' keeps label, position, two I/J/K triples, W, L and thickness as strings. Except for the bitmap
' and the type code, it matches the round slot feature.
Option Explicit On
Option Infer Off

Imports System.Windows.Media.Imaging
Imports Common.PlanCommand
Imports Common.LocalizationStrings

<Serializable()>
Public Class EMSIPlanFeatNTSLOT
    Inherits LabelXYZIJKI2J2K2WL
    Implements IPlanCommand

    Public Sub New()
        Me.Image = New BitmapImage(New Uri("pack://application:,,,/TELLERA_IPlanner;component/Images/Auto_notchslot_feature.bmp"))
    End Sub

    ''' <summary>
    ''' Does not chain to New(), so the notch slot bitmap is not assigned and Image keeps the base
    ''' class default.
    ''' </summary>
    Public Sub New(Label As String,
    X As String,
    Y As String, Z As String, I As String,
    J As String, K As String, I2 As String, J2 As String, K2 As String, W As String, L As String, Thicknessvalue As String)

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
        Me.W = W
        Me.L = L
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
            ' Fixed type code that tells this slot apart from the round slot, which uses the same
            ' base class.
            Return ENUM_TYPE.NTSLOT
        End Get
    End Property

#End Region
End Class
