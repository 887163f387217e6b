' Defines the contract that a feature read from a CSV source offers the processing code: identity
' and source file, arm and operation, a display picture and type, and many state flags. The flags
' record whether the feature is already present, partly present, written, to be flipped or a
' deletion candidate. Implementers hand back their underlying ClsCSVFeature and raise an event
' when the feature is already present. ICSVOPR carries only the flag for a mirror mark on an item
' that is already in the CSV list.
Imports System.Drawing
Imports System.Collections.ObjectModel
Imports Common.CommonEnumerations
Imports Common.PCDWrapper
Imports PCDLRN
Imports Common.Math

Namespace ProcessINSFile
Public Interface ICSVOPR
    Property IsMarkedForMirrorButExistsAlreadyInCSVList As Boolean
End Interface

Public Interface ICSVFeature

    ''' <summary>
    ''' The sender is typed as the interface, so handlers can react without knowing the implementing
    ''' class.
    ''' </summary>
    Event EventTrackIsAlreadyPresent(sender As ICSVFeature, e As EventArgs)

    Function GetCSVFeature() As ClsCSVFeature

    Property CSVFileName As String
    Property CSVFullFileName As String
    Property ID As String

    Property ArmAssignment As ENUM_ARMASSIGNMENT
    Property Operation As ENUM_OPERATION

    Property PCDFeatureTypePicture As Bitmap
    Property PCDFeatureFeatureType As OBTYPE
    Property PCDFeatureBitmapSourceUri As Uri

    Property IsVectorPointAlreadyPresentInPP As Boolean
    Property IsMarkedForFlipVector As Boolean
    Property IsSelectedAsAlignmentOrEinstellpunkt As Boolean
    Property IsPOVectorPointInsideAlignmentLoop As Boolean
    Property IsMarkedForWriteIt As Boolean
    Property IsIncompletelyDefined As Boolean
    Property IsAlreadyPresentInPP As Boolean
    Property IsAlreadyPresentPartially As Boolean
    Property IsWrittenAlready As Boolean
    Property IsSymmetrical As Boolean
    Property IsReferencedByZZ As Boolean
    Property ReferencedZZCSVFeatures As List(Of ICSVFeature)
    ''' <summary>
    ''' IsHole, IsMeasuredFeature, VWMP, IsFeatureSupported and the two side flags are read-only
    ''' here, so only the implementer decides their values.
    ''' </summary>
    ReadOnly Property IsHole As Boolean
    Property IsFoundInPPButNotPresentInCSVList As Boolean
    Property IsDeletionCandidate As Boolean
    Property IsChangeFeature As Boolean
    Property IsNebenRPS As Boolean
    Property IsEinstellpunkt As Boolean
    Property IsNebenRPSInWKSAlignmentLoop As Boolean
    Property IDInAttachPP As String
    ReadOnly Property IsMeasuredFeature As Boolean
    Property TXT As CSV_TXT
    Property AlnAxis As PMPAlnAxis
    Property Layer As String
    ReadOnly Property VWMP As String
    Property ParentCSV_SET As CSV_SET
    Property SectionCutPlane As ClsCSVFeature
    Property IsWrittenAs As ClsWriteMode
    Property NorralorAttributes As oNORRALORAttributes

    Function GetMessStrategyName() As String
    ReadOnly Property IsFeatureSupported As Boolean

    Property WrappedPOPunkt As ClsCommandWrapper
    ReadOnly Property IsLeftSideFeature As Boolean
    ReadOnly Property IsRightSideFeature As Boolean
    Property IndexInMarkedItems As Integer
    Property RecentAddedCommandsList As ObservableCollection(Of ClsCommandWrapper)
End Interface
End Namespace
