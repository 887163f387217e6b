' Holds a general construction feature on the LabelXYZIJK base that reports ENUM_TYPE.CFEAT. It
' records a construction type, the labels of its input features, and an optional location
' dimension. InputFeature keeps only label strings, while ReferencedFeatureList keeps feature
' objects, and nothing in this class fills one from the other. ILabel is a second name for the
' base Label, so both interfaces see the same value.
Option Explicit On
Option Infer Off

Imports Common.PlanCommand
Imports Common.LocalizationStrings

<Serializable()>
Public Class EMSIPlanCFEAT
    Inherits LabelXYZIJK
    Implements IPlanCommand
    Implements IPlanConstFeature

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Stores the caller's list object itself rather than a copy, so later changes to that list
    ''' show up here. Passing Nothing replaces the empty default with Nothing.
    ''' </summary>
    Public Sub New(Label As String, FeatureType As String, ConstType As String, InputFeature As List(Of String))

        Me.Label = Label
        Me.FeatureType = FeatureType
        Me.ConstType = ConstType
        Me.InputFeature = InputFeature
        Me.Image = Me.Image
    End Sub

    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1024")>
    Public Property ConstType() As String
        Get
            Return m_ConstType
        End Get

        Set(value As String)
            m_ConstType = value
        End Set
    End Property
    Private m_ConstType As [String]

    ''' <summary>
    ''' This property contains the referenced Feature for the Construction Feature
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1024")>
    Public Property InputFeature() As List(Of String)
        Get
            Return m_InputFeature
        End Get

        Set(value As List(Of String))
            m_InputFeature = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as an empty list, so a feature built with New() can have names added without a null
    ''' check.
    ''' </summary>
    Private m_InputFeature As List(Of String) = New List(Of String)

    ''' <summary>
    ''' Contains the referenced Features
    ''' </summary>
    Protected _ReferencedFeatureList As New List(Of IPlanBasicFeature)
    ''' <summary>
    ''' Protected so derived classes can work on the list directly. The setter replaces the whole
    ''' list, and it accepts Nothing.
    ''' </summary>
    Public Property ReferencedFeatureList As List(Of IPlanBasicFeature)
        Get
            Return _ReferencedFeatureList
        End Get

        Set(value As List(Of IPlanBasicFeature))
            _ReferencedFeatureList = value
        End Set
    End Property

    Private _LocationDimension As EMSIPlanDimensionLOCATION

    Public Property LocationDimension As EMSIPlanDimensionLOCATION
        Get
            Return _LocationDimension
        End Get

        Set(value As EMSIPlanDimensionLOCATION)
            _LocationDimension = value
        End Set
    End Property

#Region "IPlanCommand"

    ''' <summary>
    ''' Reads and writes the base Label, so setting either name changes both.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065")>
    Public Property ILabel As String Implements IPlanCommand.ILabel
        Get
            Return Me.Label
        End Get

        Set(value As String)
            Me.Label = value
        End Set
    End Property

    Public ReadOnly Property IType As ENUM_TYPE Implements IPlanCommand.IType
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065")>
        Get
            Return ENUM_TYPE.CFEAT
        End Get
    End Property

#End Region
End Class
