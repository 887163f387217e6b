' Defines a serializable construction feature that reports ENUM_TYPE.CFEAT_MID, and a feature
' collection that can look items up by label. The feature stores the names of its two inputs as
' strings in Feature1 and Feature2. It can also hold object references to two EMSIPlanFeature
' instances in RefFeat1 and RefFeat2, and nothing here keeps the names and references in step.
' Label and ILabel read and write the same backing field, so the feature shows one label through
' both IPlanConstFeature and IPlanCommand. The display bitmap is marked non-serialized and is not
' restored when an instance is deserialized.
Option Explicit On
Option Infer Off

Imports System.Collections.ObjectModel
Imports System.Windows.Media.Imaging

Imports Common.PlanCommand

<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1064")>
<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1044")>
<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA2216")>
<Serializable()>
Public Class EMSIPlanCFEAT_MID
    Implements IPlanCommand
    Implements IPlanConstFeature

#Region "IPlanCommand"

    Public Sub New()

        ' Replaces the bitmap already built by the _Image field initializer with a new one from
        ' the same pack URI, so the result is the same either way.
        Me.Image = New BitmapImage(New Uri("pack://application:,,,/TELLERA_IPlanner;component/Images/Const_Point.PNG"))
    End Sub

    ''' <summary>
    ''' Does not chain to New(), but the field initializer still supplies the bitmap; Layer, RMEAS
    ''' and FeatureType stay Nothing until they are assigned.
    ''' </summary>
    Public Sub New(Label As String, Feature1 As String, Feature2 As String)
        Me.Label = Label
        Me.Feature1 = Feature1
        Me.Feature2 = Feature2
    End Sub

    Private _label As String
    Public Property Label() As String Implements IPlanConstFeature.Label
        Get
            Return _label
        End Get

        Set(value As String)
            _label = value
        End Set
    End Property

    Private _Layer As String
    Public Property Layer() As String Implements IPlanConstFeature.Layer
        Get
            Return _Layer
        End Get

        Set(value As String)
            _Layer = value
        End Set
    End Property

    Public Property RMEAS As String Implements IPlanConstFeature.RMEAS

    Private _Feature1 As String
    Public Property Feature1 As String
        Get
            Return _Feature1
        End Get

        Set(value As String)
            _Feature1 = value
        End Set
    End Property

    Private _Feature2 As String

    Public Property Feature2 As String
        Get
            Return _Feature2
        End Get

        Set(value As String)
            _Feature2 = value
        End Set
    End Property

    ''' <summary>
    ''' Holds a direct object reference. Setting Feature1 does not update it, and setting it does
    ''' not update Feature1.
    ''' </summary>
    Public Property RefFeat1 As EMSIPlanFeature
        Get
            Return m_RefFeat1
        End Get
        Set(value As EMSIPlanFeature)
            m_RefFeat1 = value
        End Set
    End Property
    Private m_RefFeat1 As EMSIPlanFeature

    Public Property RefFeat2 As EMSIPlanFeature
        Get
            Return m_RefFeat2
        End Get
        Set(value As EMSIPlanFeature)
            m_RefFeat2 = value
        End Set
    End Property
    Private m_RefFeat2 As EMSIPlanFeature

    ''' <summary>
    ''' Excluded from serialization because a BitmapImage cannot be written by the formatter. Binary
    ''' deserialization skips field initializers, so Image is Nothing afterwards until a caller
    ''' assigns it.
    ''' </summary>
    <System.NonSerialized()>
    Private _Image As BitmapImage = New BitmapImage(New Uri("pack://application:,,,/TELLERA_IPlanner;component/Images/Const_Point.PNG"))

    Public Property Image() As BitmapImage Implements IPlanConstFeature.Image
        Get
            Return _Image
        End Get
        Set(value As BitmapImage)
            _Image = value
        End Set
    End Property
    ''' <summary>
    ''' Starts True, so a newly built feature counts as checked for its layer.
    ''' </summary>
    Private _IsCheckedForLayer As Boolean = True

    Public Property IsCheckedForLayer() As Boolean Implements IPlanConstFeature.IsCheckedForLayer
        Get
            Return _IsCheckedForLayer
        End Get

        Set(value As Boolean)
            _IsCheckedForLayer = value
        End Set
    End Property

#Region "IPlanCommand"

    ''' <summary>
    ''' Routes through Label, so a rename through either interface is seen by the other.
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
            Return ENUM_TYPE.CFEAT_MID
        End Get
    End Property

    ''' <summary>
    ''' Auto-property that defaults to False; this class never sets it.
    ''' </summary>
    Public Property IsReferenceForLocationDimension As Boolean Implements IPlanConstFeature.IsReferenceForLocationDimension

#End Region

    ''' <summary>
    ''' Neither constructor sets this, so it reads Nothing until a caller assigns it.
    ''' </summary>
    Public Property FeatureType() As String Implements IPlanConstFeature.FeatureType
        Get
            Return m_FeatureType
        End Get

        Set(value As String)
            m_FeatureType = value
        End Set
    End Property
    Private m_FeatureType As [String]

#End Region
End Class
<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1401")>
<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1010")>
Public Class EMSIPlanFeatures
    Inherits Collection(Of IPlanBasicFeature)

    ''' <summary>
    ''' Scans the items in order and returns the first one whose Label equals sID in an ordinal,
    ''' case-sensitive comparison, or Nothing if none matches. For example, "P1" does not match
    ''' "p1". A Nothing sID matches a feature whose Label is Nothing.
    ''' </summary>
    Public Function FindByID(sID As String) As IPlanBasicFeature
        Dim oReturn As IPlanBasicFeature = Nothing

        ' Any exception, such as a Nothing item in the collection, is shown in a warning box
        ' instead of being thrown. The caller then gets Nothing or the match found so far, and
        ' cannot tell that result apart from a normal miss.
        Try
            For Each oFeature As IPlanBasicFeature In Me
                If String.Equals(sID, oFeature.Label) Then
                    oReturn = oFeature
                    Exit For
                End If
            Next
        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "EMSIPlanFeatures - FindByID()", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning)
        End Try

        Return oReturn
    End Function

End Class
