Imports PCDLRN

Namespace ViewModel_TreeView
''' <summary>
''' The geometry values of an auto cone feature, read from its feature command on every access.
''' </summary>
Public Class ViewModel_AutoCone
    Implements Interface_PCDFeatureProperties

    ''' <summary>
    ''' Kept for the object's lifetime. Every property below reads through it on each access and
    ''' nothing is cached, so values follow later changes to the feature command.
    ''' </summary>
    Private ReadOnly _PCDFeatCmnd As FeatCmd

    ''' <summary>
    ''' PCDFeatCmnd is not checked here. Passing Nothing only fails later, with an exception on the
    ''' first property read.
    ''' </summary>
    Sub New(PCDFeatCmnd As FeatCmd)
        _PCDFeatCmnd = PCDFeatCmnd
    End Sub

    ''' <summary>
    ''' Each getter returns the feature command's value unchanged, with no conversion, so units and
    ''' signs are exactly as the command reports them.
    ''' </summary>
    Public ReadOnly Property Depth As Double Implements Interface_PCDFeatureProperties.Depth
        Get
            Return _PCDFeatCmnd.Depth
        End Get
    End Property

    Public ReadOnly Property EndAngle As Double Implements Interface_PCDFeatureProperties.EndAngle
        Get
            Return _PCDFeatCmnd.EndAngle
        End Get
    End Property

    Public ReadOnly Property EndOffset As Double Implements Interface_PCDFeatureProperties.EndOffset
        Get
            Return _PCDFeatCmnd.EndOffset
        End Get
    End Property

    Public ReadOnly Property Indent As Double Implements Interface_PCDFeatureProperties.Indent
        Get
            Return _PCDFeatCmnd.Indent
        End Get
    End Property

    ''' <summary>
    ''' NumRows, NumHits and NumHitsPerRow are each read on their own. Nothing here keeps NumHits
    ''' equal to NumRows times NumHitsPerRow.
    ''' </summary>
    Public ReadOnly Property NumRows As Integer Implements Interface_PCDFeatureProperties.NumRows
        Get
            Return _PCDFeatCmnd.NumRows
        End Get
    End Property

    Public ReadOnly Property NumHits As Integer Implements Interface_PCDFeatureProperties.NumHits
        Get
            Return _PCDFeatCmnd.NumHits
        End Get
    End Property

    Public ReadOnly Property NumHitsPerRow As Integer Implements Interface_PCDFeatureProperties.NumHitsPerRow
        Get
            Return _PCDFeatCmnd.NumHitsPerRow
        End Get
    End Property

    Public ReadOnly Property Spacer As Double Implements Interface_PCDFeatureProperties.Spacer
        Get
            Return _PCDFeatCmnd.Spacer
        End Get
    End Property

    ''' <summary>
    ''' StartAngle and EndAngle are passed through as two separate values, and no order between them
    ''' is enforced here.
    ''' </summary>
    Public ReadOnly Property StartAngle As Double Implements Interface_PCDFeatureProperties.StartAngle
        Get
            Return _PCDFeatCmnd.StartAngle
        End Get
    End Property

    Public ReadOnly Property TheoAngle As Double Implements Interface_PCDFeatureProperties.TheoAngle
        Get
            Return _PCDFeatCmnd.TheoAngle
        End Get
    End Property

    ''' <summary>
    ''' Because the reads are live, two reads of the same property can differ if the feature command
    ''' changed in between.
    ''' </summary>
    Public ReadOnly Property TheoDiam As Double Implements Interface_PCDFeatureProperties.TheoDiam
        Get
            Return _PCDFeatCmnd.TheoDiam
        End Get
    End Property

    Public ReadOnly Property TheoHeight As Double Implements Interface_PCDFeatureProperties.TheoHeight
        Get
            Return _PCDFeatCmnd.TheoHeight
        End Get
    End Property

    Public ReadOnly Property TheoLength As Double Implements Interface_PCDFeatureProperties.TheoLength
        Get
            Return _PCDFeatCmnd.TheoLength
        End Get
    End Property

End Class
End Namespace
