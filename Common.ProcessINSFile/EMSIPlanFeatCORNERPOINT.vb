' Holds a corner point feature on the LabelXYZIJKI2J2K2 base and reports ENUM_TYPE.CORNERPOINT. It
' adds a third I3/J3/K3 triple and a thickness, and every value is kept as a string without
' parsing or checks. Apart from the type code and the bitmap, its members match the angle point
' feature.
Option Explicit On
Option Infer Off

Imports System.Windows.Media.Imaging
Imports Common.PlanCommand
Imports Common.LocalizationStrings

<Serializable()>
Public Class EMSIPlanFeatCORNERPOINT
    Inherits LabelXYZIJKI2J2K2
    Implements IPlanCommand

    Public Sub New()
        ' Only the parameterless constructor assigns the corner bitmap.
        Me.Image = New BitmapImage(New Uri("pack://application:,,,/TELLERA_IPlanner;component/Images/Auto_corner_feature.bmp"))
    End Sub

    ''' <summary>
    ''' Does not chain to New(), so Image is left at the base class default rather than the corner
    ''' bitmap. Callers that need the icon must set it themselves.
    ''' </summary>
    Public Sub New(Label As String, X As String,
    Y As String, Z As String, I As String,
    J As String, K As String, I2 As String, J2 As String, K2 As String, I3 As String, J3 As String, K3 As String, Thicknessvalue As String)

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
        ' Writing the backing fields directly matches going through I3, J3 and K3, because those
        ' setters only store the value.
        _I3 = I3
        _J3 = J3
        _K3 = K3
        Me.Thicknessvalue = Thicknessvalue
    End Sub

    Private _I3 As String
    Public Property I3() As String
        Get
            Return _I3
        End Get
        Set(value As String)
            _I3 = value
        End Set
    End Property

    Private _J3 As String
    Public Property J3() As String
        Get
            Return _J3
        End Get
        Set(value As String)
            _J3 = value
        End Set
    End Property

    Private _K3 As String
    Public Property K3() As String
        Get
            Return _K3
        End Get
        Set(value As String)
            _K3 = value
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
            Return ENUM_TYPE.CORNERPOINT
        End Get
    End Property

#End Region
End Class
