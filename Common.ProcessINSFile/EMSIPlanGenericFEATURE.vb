' Holds a feature of no fixed kind on the LabelXYZIJKI2J2K2 base, with its kind described only by
' the FeatureType string. It always reports ENUM_TYPE.GENERIC_FEATURE, whatever FeatureType holds.
' No bitmap is assigned by either constructor.
Option Explicit On
Option Infer Off

Imports Common.PlanCommand
<Serializable()>
Public Class EMSIPlanGenericFEATURE
    Inherits LabelXYZIJKI2J2K2
    Implements IPlanCommand

    ''' <summary>
    ''' Leaves every value at the base class default, including FeatureType and Image.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Stores label, FeatureType, position and both I/J/K triples as given, with no parsing or
    ''' validation.
    ''' </summary>
    Public Sub New(Label As String, FeatureType As String, 'Describes the type of feature Classes
    X As String,
    Y As String, Z As String, I As String,
    J As String, K As String, I2 As String, J2 As String, K2 As String, D As String, L As String, H As String)

        Me.Label = Label
        Me.FeatureType = FeatureType
        Me.X = X
        Me.Y = Y
        Me.Z = Z
        Me.I = I
        Me.J = J
        Me.K = K
        Me.I2 = I2
        Me.J2 = J2
        Me.K2 = K2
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
            Return ENUM_TYPE.GENERIC_FEATURE
        End Get
    End Property

#End Region
End Class
