' Declares the state of one ClsCSVFeature: the text values and source position read for the
' feature, Boolean flags that classify it, per-attribute change markers with their reason lists,
' and references to measuring-program command objects. The class is Serializable and implements
' ICloneable, INotifyPropertyChanged and ICSVFeature. Fields that hold live PCDLRN objects, UI
' helpers, background workers or caches are NonSerialized, so binary serialization skips them and
' they come back as Nothing or default after deserialization. Most fields carry
' DebuggerBrowsable(Never) to hide them from debugger variable windows, and some also carry
' Browsable(False) or XmlIgnore.
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports IppDMSServiceLibraryNS.IppDMSwh
Imports Common.BasisKlassen
Imports Common.CommonEnumerations
Imports Common.Helper.nASMConstants
Imports Common.Localization
Imports Common.Math
Imports Common.Math.WAI
Imports Common.Math.WAI.Utilities
Imports Common.PCDWrapper
Imports Common.PCDWrapper.SharedClasses
Imports Common.ProcessIPDFile.ClsNode
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.ProcessINSFile.VWLochmessung
Imports Common.Resources
Imports Common.SerializableCommentClasses
Imports Common.WerkerfuehrungsDokument


Namespace ProcessINSFile
  <Serializable()>
  Partial Public Class ClsCSVFeature
    Implements ICloneable
    Implements INotifyPropertyChanged
    Implements ICSVFeature


#Region "Fields"

    ''' <summary>
    ''' Shared, so there is one value for all ClsCSVFeature instances rather than one per feature;
    ''' whatever one instance stores here is what every other instance reads.
    ''' </summary>
    <NonSerialized()> Private Shared i_IDToFind As String

    ''' <summary>
    ''' Declared with Implements, so handlers attached through an ICSVFeature reference and handlers
    ''' attached through the class share one invocation list; the handler signature is the delegate
    ''' declared by the interface.
    ''' </summary>
    Public Event EventTrackIsAlreadyPresent As ICSVFeature.EventTrackIsAlreadyPresentEventHandler Implements ICSVFeature.EventTrackIsAlreadyPresent

    ''' <summary>
    ''' NameOf produces the literal class name at compile time, so the constant follows a rename of
    ''' the class and cannot drift from it.
    ''' </summary>
    Private Const ConstClassName As String = NameOf(ClsCSVFeature)

    ''' <summary>
    ''' Not NonSerialized, so binary serialization also walks into every feature in this list; the
    ''' formatter keeps object identity, so a feature referenced here and elsewhere is stored once.
    ''' </summary>
    Private _ReferencedFeaturesInPPOrder As List(Of ClsCSVFeature)

    ''' <summary>
    ''' NonSerialized: after deserialization this writer is Nothing and has to be assigned again
    ''' before anything writes through it.
    ''' </summary>
    <NonSerialized()>
    Private _Schreibe As ClsSchreibeNachPCD

    Private _IndexInMarkedItems As Integer

    ''' <summary>
    ''' ObservableCollection raises CollectionChanged on each add, remove or clear, so any bound
    ''' view follows the list; being NonSerialized, it is Nothing after deserialization.
    ''' </summary>
    <NonSerialized()> Private _RecentAddedCommandsList As ObjectModel.ObservableCollection(Of ClsCommandWrapper)

    ''' <summary>
    ''' A PCDLRN.Commands collection belongs to the running automation session and cannot be
    ''' serialized, which is why the field is excluded.
    ''' </summary>
    <NonSerialized()>
    Private _Cmds As PCDLRN.Commands

    ''' <summary>
    ''' Kept apart from _WrappedCmd, so the feature can hold two separate command wrappers at once;
    ''' both are lost on serialization.
    ''' </summary>
    <NonSerialized()>
    Private _WrappedPOPunkt As ClsCommandWrapper

    ''' <summary>
    ''' Unlike the command wrappers around it, this alignment object is serialized with the feature,
    ''' so o321Alignment must itself be serializable or serializing a ClsCSVFeature throws
    ''' SerializationException.
    ''' </summary>
    Private _Iterat321Alignment As o321Alignment

    <NonSerialized()>
    Private _WrappedCmd As ClsCommandWrapper

    ''' <summary>
    ''' Protected, so derived classes read and set it directly; NonSerialized, so it is Nothing
    ''' after deserialization.
    ''' </summary>
    <NonSerialized()> Protected _IppDmsFeature As IppDmsFeature

    ''' <summary>
    ''' Excluded from serialization like the other computed helpers, so a deserialized feature has
    ''' no alignment matrix until one is assigned again.
    ''' </summary>
    <NonSerialized()>
    Private _AlignmentMatrix As clsAlignmentMatrix

    <NonSerialized()>
    Private _Hitpattern As clsHitPattern

    ''' <summary>
    ''' If this dictionary is created with the default comparer, its String keys are case-sensitive,
    ''' and calling Add with a key already present throws ArgumentException.
    ''' </summary>
    <NonSerialized()>
    Private _GemesseneElementeDictionary As Dictionary(Of String, ClsUID)

    ''' <summary>
    ''' Serialized with the feature; an unassigned enum field holds the member whose value is 0.
    ''' </summary>
    Private _Operation As ENUM_OPERATION

    ''' <summary>
    ''' Kept as its own Boolean next to _IsNebenRPS, so both can be set independently of each other.
    ''' </summary>
    Private _IsNebenRPSInWKSAlignmentLoop As Boolean

    Private _IsEinstellpunkt As Boolean

    ''' <summary>
    ''' NonSerialized, so these attributes are Nothing after deserialization.
    ''' </summary>
    <NonSerialized()>
    Private _MathAttibutesMTA As clsMathAttributes

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _AvailableESFOptical As AvailableESF

    ''' <summary>
    ''' Browsable(False) keeps the owning collection out of property grids bound to a feature;
    ''' NonSerialized means a deserialized feature has no parent until one is set.
    ''' </summary>
    <NonSerialized()>
    <Browsable(False)>
    Protected _Parent As ClsCSVFeatures

    ''' <summary>
    ''' Settings are not stored per feature; after deserialization this is Nothing until assigned.
    ''' </summary>
    <NonSerialized()>
    <Browsable(False)>
    Protected _CSVSettings As oCSVSettings


    ''' <summary>
    ''' Typed as ClsCSVFeature, so one feature can point at another feature; that feature is
    ''' serialized together with this one.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _SectionCutPlane As ClsCSVFeature


    ''' <summary>
    ''' A Double that starts at 0 until assigned, so 0 does not by itself show whether a value was
    ''' ever set.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _WinkelToRotateToForStandardParts As Double


    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _IDInAttachPP As String

    ''' <summary>
    ''' Kept as a String and serialized, so the feature carries its input text with it through a
    ''' save and reload.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _CSVInputLine As String


    ''' <summary>
    ''' Stored next to _CSVFullFileName; both are serialized independently, so nothing here forces
    ''' them to describe the same file.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _CSVFileName As String



    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _CSVFullFileName As String

    ''' <summary>
    ''' Both this and _IndexInCSVFile are integers that start at 0, so a value of 0 cannot tell "not
    ''' yet set" apart from a real position.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _LineNumberInCSVFile As Integer

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _IndexInCSVFile As Integer

    ''' <summary>
    ''' Held separately from _CSVFeatureName, so the name read for the feature and a new name can
    ''' coexist.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _NewCSVFeatureName As String


    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _TXT As CSV_TXT

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _MP As String

    ''' <summary>
    ''' Like the other classification flags below, a Boolean starts as False, so a feature counts as
    ''' none of these kinds until code sets the flag.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _IsKonturPunkt As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _IsLangesLangloch As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _IsLangesRechteckloch As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _IsDurchmesserGGZehn As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _IsMarkedForMirror As Boolean

    ''' <summary>
    ''' Carries Browsable(False) in addition to the debugger attribute, so it is also hidden from
    ''' property grids.
    ''' </summary>
    <Browsable(False)>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _IsIXVIVANMeasuredFeature As Boolean

    ''' <summary>
    ''' Serialized with the feature, unlike the NonSerialized helper objects above.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _IsUpdateInCADCoordinates As Boolean

    ''' <summary>
    ''' Serialized, so the Normteil type must be serializable; this field is separate from
    ''' _IsNormteilMissing and _IsChangeOn_Normteil, which are not updated by this declaration.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _Normteil As Normteil

    ''' <summary>
    ''' A String field starts as Nothing; String.IsNullOrEmpty treats Nothing and "" alike when
    ''' testing whether a reason exists.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _ReasonWhyTheCSVFeatureDidntImport As String

    ''' <summary>
    ''' An integer that starts at 0 until assigned.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _RowIndexInGrid As Integer

    ''' <summary>
    ''' Starts as Nothing until assigned.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _XMLPostfix As String

    ''' <summary>
    ''' Represents the label (I and GGZehn) of the feature for VWLochmessung in the PP.
    ''' </summary>
    ''' <remarks></remarks>
    <NonSerialized()>
    Private _FeatureLabel As ClsFeatureLabel

    ''' <summary>
    ''' Has no DebuggerBrowsable attribute, so unlike most neighbouring fields it still appears in
    ''' debugger windows; unassigned, it holds the OBTYPE value 0.
    ''' </summary>
    Protected _PCDFeatureType As PCDLRN.OBTYPE

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _CSVFeatureName As String

    ''' <summary>
    ''' Serialized along with the feature, so MathData must be serializable.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _FeatureData As MathData

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _X As String

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _Y As String

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _Z As String

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _I As String

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _J As String

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _K As String

    ''' <summary>
    ''' Represents the first general purpose VAR attribute that's availabe for REF and SDI features at MELLETOR GROUP.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _Attr1 As String

    ''' <summary>
    ''' Represents the first general purpose VAR attribute that's availabe for REF features at MELLETOR GROUP.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _Var1 As String

    ''' <summary>
    ''' Kept as a String like the other attributes, so numeric use needs parsing first.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _Var2 As String

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _I1 As String

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _J1 As String

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _K1 As String

    ''' <summary>
    ''' Represents the Orientation attribute that's availabe for REF and SDI features at MELLETOR GROUP.
    ''' It's only used in either flush with surface features or measuring points in an other system.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _Orient As String

    ''' <summary>
    ''' Serialized with the feature; Nothing until assigned.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _TOLName As String

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _Layer As String

    ''' <summary>
    ''' Stored as text, so numeric use must parse it; Double.Parse without a culture argument uses
    ''' the current culture, where "1,5" and "1.5" may read differently.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _Thick As String

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _ZGS As String

    ''' <summary>
    ''' Text like _Thick, with the same parsing concern when used as a number.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _Rad As String

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _TXTName As String

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _MSTName As String

    ''' <summary>
    ''' Represents the radius of the flange for holes that are affected by VDI / IDI 1892 handling.
    ''' Only used for images, not for PCDLRN.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _FlangeRadius As String

    ''' <summary>
    ''' Represents the hight of the flange for holes that are affected by VDI / IDI 1892 handling.
    ''' Only used for images, not for PCDLRN.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _FlangeHeight As String

    ''' <summary>
    ''' XmlIgnore keeps this out of XmlSerializer output only; it is not NonSerialized, so binary
    ''' serialization still includes it and its type must be serializable.
    ''' </summary>
    <XmlIgnore()>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _LanromexIDAttributes As ClsLanromexIDAttributes

    ''' <summary>
    ''' Same arrangement as _LanromexIDAttributes: ignored by XML serialization, kept by binary
    ''' serialization.
    ''' </summary>
    <XmlIgnore()>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _TorlaRiaIDAttributes As oTorlaRiaIDAttributes

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _I2 As String

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _J2 As String

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _K2 As String

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IUnflipped As String

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _JUnflipped As String

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _KUnflipped As String

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _I1Unflipped As String

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _J1Unflipped As String

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _K1Unflipped As String

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _I2Unflipped As String

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _J2Unflipped As String

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _K2Unflipped As String

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _MeasuringTask As String

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _DirectionOfCheck As String

    ''' <summary>
    ''' Paired with _SymmetriepunktIndex; the flag and the index are set separately, and the index
    ''' stays 0 until assigned.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsSymmetriepunktFeature As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _SymmetriepunktIndex As Integer

    ''' <summary>
    ''' A serialized Boolean, while _IsWrittenAs is NonSerialized, so after deserialization this can
    ''' still be True while _IsWrittenAs is Nothing.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsWrittenAlready As Boolean

    ''' <summary>
    ''' Lacks DebuggerBrowsable, so it shows in debugger windows, unlike _IsWrittenAlready above.
    ''' </summary>
    Private _IsFeatureWrittenAsPCDAutoFeature As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsSymmetrical As Boolean

    ''' <summary>
    ''' Serialized; False until set.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsReferencedByZZ As Boolean

    ''' <summary>
    ''' A Boolean that stays False until set; it is not tied by this declaration to the stored
    ''' direction strings.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsFlipped As Boolean

    ''' <summary>
    ''' Depths and the spacer are Doubles starting at 0.0 until assigned.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _MeasureDepth As Double

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _MeasureDepth_LageErkennung As Double

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _MeasureSpacer As Double

    ''' <summary>
    ''' This and _IsAlreadyPresentPartially are independent Booleans; nothing in their declarations
    ''' prevents both from being True at once.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsAlreadyPresentInPP As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsAlreadyPresentPartially As Boolean

    ''' <summary>
    ''' Starts False, so a feature counts as completely defined until this is set.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsIncompletelyDefined As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsNormteilMissing As Boolean

    ''' <summary>
    ''' Protected, so derived classes can set the flag directly.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _IsDeletionCandidate As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsVectorPointAlreadyPresentInPP As Boolean

    ''' <summary>
    ''' Starts False until set.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsPOVectorPointInsideAlignmentLoop As Boolean

    ''' <summary>
    ''' Informiert die Messroutine, ob das Werkstück im Rahmen einer WKS-Ausrichtung gemessen werden soll.
    ''' </summary>
    ''' <remarks></remarks>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsNebenRPS As Boolean

    ''' <summary>
    ''' Separate from _IsNebenRPS and _IsNebenRPSInWKSAlignmentLoop; the three flags are not linked
    ''' in these declarations.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsRPS As Boolean

    ''' <summary>
    ''' A separate flag from _IsMarkedForMirror, so a feature can carry both at once.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsMarkedForMirrorButExistsAlreadyInCSVList As Boolean

    ''' <summary>
    ''' Protected, like the other marker flags nearby, so derived classes can set it directly.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _IsMarkedToReplaceWithATKFeature As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _IsMeasuredAsLaserFeature As Boolean

    ''' <summary>
    ''' Serialized like the other status flags; False until set.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _IsFoundInPPButNotPresentInCSVList As Boolean

    ''' <summary>
    ''' Wird vom Rahmen einer Generator angestoßene Überprüfung gesetzt, wenn erkannt wurde, dass das Element mehr als einmal spezifiziert wurde.
    ''' </summary>
    ''' <remarks></remarks>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsPresentInCSVMoreThanOnce As Boolean

    ''' <summary>
    ''' Starts False until set.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsHole As Boolean

    ''' <summary>
    ''' Unassigned, the enum holds its member with value 0.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _AlnAxis As PMPAlnAxis

    ''' <summary>
    ''' Serialized, so the state survives a save and reload.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsMirroredAlready As Boolean
#End Region

#Region "Properties"

    ''' <summary>
    ''' Unassigned, the enum holds its member with value 0.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _ArmAssignment As ENUM_ARMASSIGNMENT

    ''' <summary>
    ''' Kept apart from _LineNumberInCSVFile; the two record positions in different places and start
    ''' at 0.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _LineNumberInPP As Integer

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsMeasuredAsFeatureInsideAContourPoint As Boolean

    ''' <summary>
    ''' Protected, so derived classes can set it directly.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _IsMarkedForWriteIt As Boolean

    ''' <summary>
    ''' Gibt an, ob das CSV-Feature soll gespiegelt gemessen werden soll (wenn ZZ referenziert)
    ''' </summary>
    ''' <remarks></remarks>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _IsMarkedForFlipVector As Boolean

    ''' <summary>
    ''' Gibt an, ob das CSV-Feature so weit verschoben werden soll, daß das BME unten aus dem PMP schaut. Wird im PMP benötigt.
    ''' </summary>
    ''' <remarks></remarks>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _AutoMoveType As ENUM_AUTOMOVE

    ''' <summary>
    ''' Gibt die Distanz an, um die CSV-Feature verschoben werden soll
    ''' </summary>
    ''' <remarks></remarks>
    Protected _AutoMoveDistance As Double

    ''' <summary>
    ''' Gibt eine 2. Verschiebedistanz an, um die manche Taster verschoben werden sollen.
    ''' Gemeint sind die Felder RMEAS und PTSEQMIN aus dem Feature Handling.
    ''' Werden benötigt, um Längenverluste nach Sondenschaden zu kompensieren. 
    ''' Für Punkt- und Konturpunkt-Taster bitte jeder Verschiebedistanz gleich setzen.
    ''' </summary>
    ''' <remarks></remarks>
    Protected _AutoMoveDistance2 As Double

    ''' <summary>
    ''' Set independently of _IsEinstellpunkt; the two are separate Booleans.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsSelectedAsAlignmentOrEinstellpunkt As Boolean

    ''' <summary>
    ''' Separate from the per-attribute _IsChangeOn_ flags below; their declarations do not keep
    ''' them in step.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeFeature As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_ID As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_ReferencedPlane As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_DimensionID As Boolean

    ''' <summary>
    ''' Reason lists start as Nothing unless a constructor assigns them, so adding to one before it
    ''' is created throws NullReferenceException.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_ID_Reason As List(Of String)

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_Normteil As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_X_Reason As List(Of String)

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_Y_Reason As List(Of String)

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_Z_Reason As List(Of String)

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_I_Reason As List(Of String)

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_J_Reason As List(Of String)

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_K_Reason As List(Of String)

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_I1_Reason As List(Of String)

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_J1_Reason As List(Of String)

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_K1_Reason As List(Of String)

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_I2_Reason As List(Of String)

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_J2_Reason As List(Of String)

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_K2_Reason As List(Of String)

    ''' <summary>
    ''' Each Boolean here pairs with a reason list of matching name; the Boolean and the list are
    ''' set separately.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_X As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_Y As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_Z As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_I As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_J As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_K As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_I1 As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_J1 As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_K1 As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_I2 As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_J2 As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_K2 As Boolean

    ''' <summary>
    ''' Five upper entries, indexed 1 to 5 in the names, each with its own reason list further down.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_UpTolItem_1 As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_UpTolItem_2 As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_UpTolItem_3 As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_UpTolItem_4 As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_UpTolItem_5 As Boolean

    ''' <summary>
    ''' Reason lists for the five upper entries, in the same order as the Booleans above.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_UpTolItem_1_Reason As List(Of String)

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_UpTolItem_2_Reason As List(Of String)

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_UpTolItem_3_Reason As List(Of String)

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_UpTolItem_4_Reason As List(Of String)

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_UpTolItem_5_Reason As List(Of String)

    ''' <summary>
    ''' Lower entries mirror the upper ones: five Booleans here, with matching reason lists below.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_LoTolItem_1 As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_LoTolItem_2 As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_LoTolItem_3 As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_LoTolItem_4 As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_LoTolItem_5 As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_LoTolItem_1_Reason As List(Of String)

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_LoTolItem_2_Reason As List(Of String)

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_LoTolItem_3_Reason As List(Of String)

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_LoTolItem_4_Reason As List(Of String)

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_LoTolItem_5_Reason As List(Of String)

    ''' <summary>
    ''' Three reason lists, each matched with a Boolean of the same name right below.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_T1_Reason As List(Of String)

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_T2_Reason As List(Of String)

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_T3_Reason As List(Of String)

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_T1 As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_T2 As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_T3 As Boolean

    ''' <summary>
    ''' Reason lists for these attributes come first, followed by their Booleans.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_Thick_Reason As List(Of String)

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_VAR1_Reason As List(Of String)

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_VAR2_Reason As List(Of String)

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_Rad_Reason As List(Of String)

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_VAR1 As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_VAR2 As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_Thick As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_Rad As Boolean

    ''' <summary>
    ''' These three change Booleans have no reason list of their own.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_RMEAS As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_Skip As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_InternalRMEASFeatureID As Boolean

    ''' <summary>
    ''' Unlike the other reasons, this one is a single String rather than a List(Of String), so it
    ''' holds one reason at a time.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_InternalRMEASFeatureID_Reason As String

    ''' <summary>
    ''' Pairs with the reason list below, in the same pattern as the other change flags.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_FidesLines As Boolean

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _IsChangeOn_FidesLines_Reason As List(Of String)


    ''' <summary>
    ''' Has no DebuggerBrowsable attribute, so it shows in debugger windows.
    ''' </summary>
    Protected _TargetPoint As Point

    ''' <summary>
    ''' Serialized with the feature, so Vektor3 must be serializable.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _ReportVectorSoll As Vektor3

    ''' <summary>
    ''' Represents the unflipped surface vector of the feature.
    ''' </summary>
    ''' <remarks></remarks>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _UnflippedSurfaceVector As Vektor3

    ''' <summary>
    ''' Holds PCDLRN.Command objects, which belong to the running session; NonSerialized, so it is
    ''' Nothing after deserialization.
    ''' </summary>
    <NonSerialized()>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _TransOffset_List As List(Of PCDLRN.Command)

    ''' <summary>
    ''' A Double starting at 0.0 until assigned.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _ThicknessOffsetWritten As Double

    ''' <summary>
    ''' Represents the dimensionID of the feature that is actually written.
    ''' </summary>
    ''' <remarks></remarks>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _PCDDimensionID As String

    ''' <summary>
    ''' Only _RecallAlignmentID survives serialization; this command reference is Nothing after
    ''' deserialization.
    ''' </summary>
    <NonSerialized()>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _RecallAlignmentCommand As PCDLRN.Command

    ''' <summary>
    ''' Serialized as plain text, so it remains after the command reference above is lost.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _RecallAlignmentID As String

    ''' <summary>
    ''' Serialized, so o321AlignmentFeature must be serializable.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _RRSAlignmentFeature As o321AlignmentFeature

    ''' <summary>
    ''' Gibt an, ob und wie das Element in die PP geschrieben wurde.
    ''' </summary>
    ''' <remarks></remarks>
    <NonSerialized>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _IsWrittenAs As ClsWriteMode

    ''' <summary>
    ''' Gibt an, wie der POPointCase für das Feature in der PP geschrieben werden soll
    ''' </summary>
    ''' <remarks></remarks>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _WritePOPointCase As ENUM_WRITEPOPOINTCASE

    ''' <summary>
    ''' ID the for OPR which is to be used on the PO point in the alignment. The alignment shall not have direction or distance.
    ''' </summary>
    ''' <remarks></remarks>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _IDOfOPRForPOPunktInAlignment As String

    ''' <summary>
    ''' Gibt an, wie und ob dieses konkrete WZ in das jeweilige Importmedium exportiert werden soll.
    ''' </summary>
    ''' <remarks></remarks>
    <NonSerialized>
    Protected _ImportDictionary As Dictionary(Of String, String)

    ''' <summary>
    ''' Gibt an, von welchem Dokumententyp es importiert wurde.
    ''' </summary>
    ''' <remarks></remarks>
    <NonSerialized>
    Protected _ImportType As ENUM_IMPORT_FROM

    ''' <summary>
    ''' Serialized; unassigned, it holds the enum value 0.
    ''' </summary>
    Private _EnumVWMP As ENUM_VWMP

    <NonSerialized>
    Private _StatusBarInfoTwo As ClsStatusBarInfo

    <NonSerialized>
    Private _AsyncBackgroundWorker As BackgroundWorker

    ''' <summary>
    ''' Represents the Step of the current BGW Processbar
    ''' </summary>
    ''' <remarks></remarks>
    <NonSerialized>
    Private _EnumSchritt As ENUM_SCHRITT

    ''' <summary>
    ''' An instance field despite sharing the i_ prefix with the Shared i_IDToFind, so each feature
    ''' keeps its own value; it starts at 0.
    ''' </summary>
    Private i_ActArm As Integer

    ''' <summary>
    ''' Represents the command for creating the HitPattern.
    ''' </summary>
    ''' <remarks></remarks>
    <NonSerialized>
    Private _Command_CreateHitPattern As Common.Helper.nRelayCommand.RelayCommand

#End Region

    ''' <summary>
    ''' NonSerialized on the event excludes its handler list, so subscribers are not pulled into the
    ''' serialized graph and a deserialized feature starts with no handlers.
    ''' </summary>
    <NonSerialized()>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

  End Class

End Namespace
