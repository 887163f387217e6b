' Declares contracts for plan items. A command exposes its type and label, a basic feature adds
' layer, image and reference flags, and a full feature adds position, direction and thickness.
Imports Common.Helper.ClsGeneralHelper
Imports Common.PCDWrapper
Imports System.Windows.Media.Imaging

Public Interface IPlanCommand
    ReadOnly Property IType() As ENUM_TYPE
    Property ILabel As String

End Interface

Public Interface IPlanBasicFeature
    Property Label As String
    Property RMEAS As String
    Property Layer As String
    Property IsCheckedForLayer As Boolean
    Property Image As BitmapImage
    Property IsReferenceForLocationDimension As Boolean
    Property FeatureType As String
End Interface

Public Interface IPlanFeature
    Inherits IPlanBasicFeature
    ''' <summary>
    ''' Coordinates, vector components and thickness are typed as String, not as numbers.
    ''' </summary>
    Property X As String
    Property Y As String
    Property Z As String
    Property I As String
    Property J As String
    Property K As String
    Property Thicknessvalue As String
End Interface
