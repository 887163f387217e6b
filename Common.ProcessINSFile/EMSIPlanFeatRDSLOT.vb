' Holds a round slot feature on the LabelXYZIJKI2J2K2WL base and reports ENUM_TYPE.RDSLOT. It
' keeps label, position, two I/J/K triples, W, L and thickness as strings. Besides the plain
' constructors, it can be built from a ProcessINSFile.ClsCSVFeature record, which then supplies
' most of the values.
Option Explicit On
Option Infer Off

Imports System.Windows.Media.Imaging
Imports Common.PlanCommand
Imports Common.LocalizationStrings

<Serializable()>
Public Class EMSIPlanFeatRDSLOT
    Inherits LabelXYZIJKI2J2K2WL
    Implements IPlanCommand


    Public Sub New()
        Me.Image = New BitmapImage(New Uri("pack://application:,,,/TELLERA_IPlanner;component/Images/Auto_roundslot_feature.bmp"))
    End Sub

    ''' <summary>
    ''' Does not chain to New(), so the round slot bitmap is not assigned and Image keeps the base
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

    ''' <summary>
    ''' Label, position, both I/J/K triples and thickness are read from CSVFeature, and only W and L
    ''' come from the arguments. A Nothing CSVFeature throws NullReferenceException on the first
    ''' line. As with the other overload, no bitmap is assigned.
    ''' </summary>
    Public Sub New(CSVFeature As ProcessINSFile.ClsCSVFeature,
           X As String,
           Y As String, Z As String, I As String,
           J As String, K As String, I2 As String, J2 As String, K2 As String, W As String, L As String, Thicknessvalue As String)

        Me.Label = CSVFeature.CSVFeatureName
        Me.X = CSVFeature.X
        Me.Y = CSVFeature.Y
        Me.Z = CSVFeature.Z
        Me.I = CSVFeature.I
        Me.J = CSVFeature.J
        Me.K = CSVFeature.K
        Me.I2 = CSVFeature.I2
        Me.J2 = CSVFeature.J2
        Me.K2 = CSVFeature.K2
        Me.W = W
        Me.L = L
        ' Thickness is taken from the record's Thick value, not from the Thicknessvalue argument.
        Me.Thicknessvalue = CSVFeature.Thick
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
            Return ENUM_TYPE.RDSLOT
        End Get
    End Property

#End Region
End Class
