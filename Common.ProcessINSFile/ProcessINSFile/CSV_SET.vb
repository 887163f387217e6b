' Represents one set record from the parsed input as an ICSVFeature, so it can sit in the same
' collections as single features. Its own data is the set name, exposed through ID, a typed list
' of ClsCSVFeature members, an untyped OperationsOrFeatures list for the parsed pieces of the set
' line, and the features joined into one line of text. Many of the other interface members either
' store a value in a backing field or return a fixed answer and ignore assignments, so callers
' that treat a set like a feature get neutral values. The PCD command wrapper and the write-mode
' fields are excluded from serialization and read as Nothing after a round trip.
Imports System.Collections.ObjectModel
Imports Common.Math.Matrix
Imports Common.ProcessIPDFile
Imports Common.BasicClasses.Math

Namespace ProcessINSFile
<Serializable()> Public Class CSV_SET
    Implements ICSVFeature


#Region "ICSV_set  Eigenschaften für Class 'aleph' CSV_TG_Felder.cls"
   
    ''' <summary>
    ''' Declared to satisfy ICSVFeature; no member of this class raises it, so handlers attached to
    ''' a set are not called from here.
    ''' </summary>
    Public Event EventTrackIsAlreadyPresent As ICSVFeature.EventTrackIsAlreadyPresentEventHandler Implements ICSVFeature.EventTrackIsAlreadyPresent

    ''' <summary>
    ''' Marked NonSerialized, so binary serialization skips it and it is Nothing after
    ''' deserialization until reassigned.
    ''' </summary>
    <NonSerialized()> Private _WrappedPOPunkt As PCDWrapper.ClsCommandWrapper = Nothing
    Public Property WrappedPOPunkt() As PCDWrapper.ClsCommandWrapper Implements ICSVFeature.WrappedPOPunkt
        Get
            Return Me._WrappedPOPunkt
        End Get
        Set(ByVal value As PCDWrapper.ClsCommandWrapper)
            Me._WrappedPOPunkt = value
        End Set
    End Property

    ''' <summary>
    ''' A plain stored index with no bounds check; it defaults to 0, which cannot be told apart from
    ''' a real first position.
    ''' </summary>
    Private _IndexInMarkedItems As Integer
    Public Property IndexInMarkedItems() As Integer Implements ICSVFeature.IndexInMarkedItems
        Get
            Return Me._IndexInMarkedItems
        End Get
        Set(ByVal value As Integer)
            Me._IndexInMarkedItems = value
        End Set
    End Property

    ''' <summary>
    ''' Not initialised, so RecentAddedCommandsList returns Nothing until a caller assigns a
    ''' collection; callers must check before adding to it.
    ''' </summary>
    Dim _RecentAddedCommandsList As System.Collections.ObjectModel.ObservableCollection(Of PCDWrapper.ClsCommandWrapper)


    ''' <summary>
    ''' The setter keeps the caller's collection itself, so later additions made by either side are
    ''' visible to both.
    ''' </summary>
    Public Property RecentAddedCommandsList As ObservableCollection(Of PCDWrapper.ClsCommandWrapper) Implements ICSVFeature.RecentAddedCommandsList
        Get
            Return Me._RecentAddedCommandsList
        End Get
        Set(ByVal value As ObservableCollection(Of PCDWrapper.ClsCommandWrapper))
            Me._RecentAddedCommandsList = value
        End Set
    End Property

    ''' <summary>
    ''' The class itself never assigns these three flag fields, so apart from deserialization the
    ''' read-only properties report False for a set.
    ''' </summary>
    Private _IsFeatureSupported As Boolean 'Flag om unterstütztes Feature?
    ReadOnly Property IsFeatureSupported() As Boolean Implements ICSVFeature.IsFeatureSupported
        Get
            Return _IsFeatureSupported

        End Get
    End Property


    Private _IsLeftSideFeature As Boolean 'Flag object ist Left Side Feature?
    ReadOnly Property IsLeftSideFeature() As Boolean Implements ICSVFeature.IsLeftSideFeature
        Get
            Return _IsLeftSideFeature

        End Get
    End Property

    Private _IsRightSideFeature As Boolean 'Flag object ist Right Side Feature?
    ReadOnly Property IsRightSideFeature() As Boolean Implements ICSVFeature.IsRightSideFeature
        Get
            Return _IsRightSideFeature

        End Get
    End Property


    ''' <summary>
    ''' Operation holds the enum's zero value until assigned; nothing links it to the set's
    ''' contents.
    ''' </summary>
    Private _Operation As CommonEnumerations.ENUM_OPERATION
    Public Property Operation() As CommonEnumerations.ENUM_OPERATION Implements ICSVFeature.Operation
        Get
            Return _Operation
        End Get
        Set(ByVal value As CommonEnumerations.ENUM_OPERATION)
            _Operation = value
        End Set
    End Property

    Private _NorralorAttributes As oNORRALORAttributes
    Public Property NorralorAttributes As oNORRALORAttributes Implements ICSVFeature.NorralorAttributes
        Get
            Return _NorralorAttributes
        End Get
        Set(ByVal value As oNORRALORAttributes)
            _NorralorAttributes = value
        End Set
    End Property

    ''' <summary>
    ''' IsNebenRPSInWKSAlignmentLoop and IsEinstellpunkt are plain stored flags; no other member of
    ''' this class reads them.
    ''' </summary>
    Private _IsNebenRPSInWKSAlignmentLoop As Boolean
    Public Property IsNebenRPSInWKSAlignmentLoop As Boolean Implements ICSVFeature.IsNebenRPSInWKSAlignmentLoop
        Get
            Return _IsNebenRPSInWKSAlignmentLoop
        End Get
        Set(ByVal value As Boolean)
            _IsNebenRPSInWKSAlignmentLoop = value
        End Set
    End Property

    Private _IsEinstellpunkt As Boolean
    Public Property IsEinstellpunkt As Boolean Implements ICSVFeature.IsEinstellpunkt
        Get
            Return _IsEinstellpunkt
        End Get
        Set(ByVal value As Boolean)
            _IsEinstellpunkt = value
        End Set
    End Property

    ''' <summary>
    ''' Returns an empty string rather than Nothing, so callers can concatenate or compare the
    ''' result without a null check.
    ''' </summary>
    Public Function GetMessStrategyName() As String Implements ICSVFeature.GetMessStrategyName
        Return String.Empty
    End Function

#End Region  ' ICSV_set  Eigenschaften für Class 'aleph' CSV_TG_Felder.cls

#Region "Eigenschaften für Class 'aleph' CSV_SET"
    '1 | "SET" | Identifizierung Satztyp³SET³; String von 3 Zeichen^ |
    '2 | "NominalEntry" | Bezeichnung des Feature Set´s||

    Private _CSVInputLine As String

    ''' <summary>
    ''' The count and the index are stored apart from Features.Count; nothing here updates them when
    ''' the list changes.
    ''' </summary>
    Private _CurrentFeatureNumber As Integer
    Private _NumberOfFeatures As Integer
    ''' <summary>
    ''' das ist die NEST ID ^
    ''' </summary>
    ''' <remarks></remarks>
    Private _Name As String = String.Empty

    ''' <summary>
    ''' Created with the instance, so Features starts empty rather than Nothing; the setter can
    ''' still replace it, including with Nothing.
    ''' </summary>
    Private _Features As New List(Of ClsCSVFeature)


    ''' <summary>
    ''' Nothing in this class builds this text from Features, so it is Nothing until assigned.
    ''' </summary>
    Private _AllFeaturesInOneLine As String
    ''' <summary>
    ''' Because the entries are Object, a reader must test each element's type with TypeOf before
    ''' casting; a wrong cast throws InvalidCastException.
    ''' </summary>
    Private _OperationsOrFeatures As New System.Collections.ArrayList

#End Region '  Eigenschaften für Class 'aleph' CSV_SET

    Public Property CSVInputLine() As String
        Get
            Return _CSVInputLine
        End Get
        Set(ByVal Value As String)
            _CSVInputLine = Value
        End Set
    End Property


    Public Overridable Property CurrentFeatureNumber() As Integer
        Get
            Return _CurrentFeatureNumber
        End Get
        Set(ByVal Value As Integer)
            _CurrentFeatureNumber = Value
        End Set
    End Property


    Public Overridable Property NumberOfFeatures() As Integer
        Get
            Return _NumberOfFeatures
        End Get
        Set(ByVal Value As Integer)
            _NumberOfFeatures = Value
        End Set
    End Property


    ''' <summary>
    ''' ID reads and writes the set name field, which starts as String.Empty, so an unnamed set has
    ''' an empty ID rather than Nothing unless a caller assigns Nothing.
    ''' </summary>
    Public Overridable Property ID() As String Implements ICSVFeature.ID
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property

    Public Overridable Property Features() As System.Collections.Generic.List(Of ClsCSVFeature)
        Get
            Return _Features
        End Get
        Set(ByVal Value As System.Collections.Generic.List(Of ClsCSVFeature))
            _Features = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter does not split the text back into Features, so the two forms can drift apart if
    ''' only one of them is updated.
    ''' </summary>
    Public Overridable Property AllFeaturesInOneLine() As String
        Get
            Return _AllFeaturesInOneLine
        End Get
        Set(ByVal Value As String)
            _AllFeaturesInOneLine = Value
        End Set
    End Property


    ''' <summary>
    ''' members temporarily used to store all  'operations of set' or the 'feature constituting of set ' 
    ''' </summary>
    ''' <value>all members as objects have to be of type ClsCSV_OPR_to be processed </value>
    ''' <returns>The Operations Or Features that implements the parsed set line in the PP-file</returns>
    ''' <remarks>Possible candidates are members of types CSV_OPR and ClsCSVFeature </remarks>
    Public Overridable Property OperationsOrFeatures() As System.Collections.ArrayList
        Get
            Return _OperationsOrFeatures
        End Get
        Set(ByVal Value As System.Collections.ArrayList)
            ' Replacing the list drops the earlier entries for this set; assigning Nothing makes
            ' later reads return Nothing.
            _OperationsOrFeatures = Value
        End Set
    End Property

    Public Property CSVFileName As String Implements ICSVFeature.CSVFileName
        Get
            Throw New Exception("Not yet implemented")
        End Get
        Set(ByVal Value As String)
           
        End Set
    End Property


    Private _Layer As String
    ''' <summary>
    ''' Layer is Nothing until assigned; unlike the set name it has no empty-string default.
    ''' </summary>
    Public Property Layer As String Implements ICSVFeature.Layer
        Get
            Return _Layer
        End Get
        Set(ByVal value As String)
            _Layer = value
        End Set
    End Property

    Public Property CSVFullFileName As String Implements ICSVFeature.CSVFullFileName
        Get
            Throw New Exception("Not yet implemented")
        End Get
        Set(ByVal Value As String)
          
        End Set
    End Property


    ''' <summary>
    ''' A set is reported as not measured, whatever its member features are.
    ''' </summary>
    ReadOnly Property IsMeasuredFeature As Boolean Implements ICSVFeature.IsMeasuredFeature
        Get
            Return False
        End Get
    End Property


    Public Function GetCSVFeature() As ClsCSVFeature Implements ICSVFeature.GetCSVFeature
        Throw New Exception("Not yet implemented")
    End Function


    ''' <summary>
    ''' Always reports ARM1 and discards assignments, so a set's arm cannot be changed through this
    ''' property.
    ''' </summary>
    Public Property ArmAssignment As ENUM_ARMASSIGNMENT Implements ICSVFeature.ArmAssignment
        Get
            Return ENUM_ARMASSIGNMENT.ARM1
        End Get
        Set(ByVal value As ENUM_ARMASSIGNMENT)

        End Set
    End Property

    ''' <summary>
    ''' Protected backing field, so subclasses may set the picture URI without the property; it is
    ''' Nothing until assigned.
    ''' </summary>
    Protected _PCDFeatureBitmapSourceUri As Uri
    Public Property PCDFeatureBitmapSourceUri As Uri Implements ICSVFeature.PCDFeatureBitmapSourceUri
        Get
            Return _PCDFeatureBitmapSourceUri
        End Get
        Set(ByVal value As Uri)
            _PCDFeatureBitmapSourceUri = value
        End Set
    End Property

    ''' <summary>
    ''' Protected and overridable, so a subclass can report its own PCD object type; by default it
    ''' holds the enum's zero value until set.
    ''' </summary>
    Protected _PCDFeatureType As PCDLRN.OBTYPE
    Public Overridable Property PCDFeatureFeatureType As PCDLRN.OBTYPE Implements ICSVFeature.PCDFeatureFeatureType
        Get
            Return _PCDFeatureType
        End Get
        Set(ByVal value As PCDLRN.OBTYPE)
            _PCDFeatureType = value
        End Set
    End Property

    Public Property PCDFeatureTypePicture As System.Drawing.Bitmap Implements ICSVFeature.PCDFeatureTypePicture
        Get
            Throw New Exception("Not yet implemented")
        End Get
        Set(value As System.Drawing.Bitmap)
          
        End Set
    End Property

    ''' <summary>
    ''' Nothing converts to False for a Boolean, so this getter and the others below that return
    ''' Nothing all yield False, and their setters drop the value.
    ''' </summary>
    Public Property IsVectorPointAlreadyPresentInPP As Boolean Implements ICSVFeature.IsVectorPointAlreadyPresentInPP
        Get
            Return Nothing
        End Get
        Set(value As Boolean)
            
        End Set
    End Property

    ''' <summary>
    ''' Fixed at False, so a set is never treated as lying inside an alignment loop; the setter
    ''' ignores its argument.
    ''' </summary>
    Public Property IsPOVectorPointInsideAlignmentLoop As Boolean Implements ICSVFeature.IsPOVectorPointInsideAlignmentLoop
        Get
            Return False
        End Get
        Set(value As Boolean)

        End Set
    End Property
    Private _IsReferencedByZZ As Boolean
    Public Property IsReferencedByZZ As Boolean Implements ICSVFeature.IsReferencedByZZ
        Get
            Return Me._IsReferencedByZZ
        End Get
        Set(ByVal value As Boolean)
            Me._IsReferencedByZZ = value
        End Set
    End Property

    ''' <summary>
    ''' Created for each instance, so every set starts with its own empty list; the setter keeps the
    ''' passed list by reference rather than copying it.
    ''' </summary>
    Private _ReferencedZZCSVFeature As New List(Of ICSVFeature)
    Public Property ReferencedZZCSVFeatures As List(Of ICSVFeature) Implements ICSVFeature.ReferencedZZCSVFeatures
        Get
            Return Me._ReferencedZZCSVFeature
        End Get
        Set(ByVal value As List(Of ICSVFeature))
            Me._ReferencedZZCSVFeature = value
        End Set
    End Property

    ''' <summary>
    ''' Protected, so subclasses may change the deletion flag directly without the property.
    ''' </summary>
    Protected _IsDeletionCandidate As Boolean = False
    Public Property IsDeletionCandidate As Boolean Implements ICSVFeature.IsDeletionCandidate
        Get
            Return _IsDeletionCandidate
        End Get
        Set(ByVal value As Boolean)
            _IsDeletionCandidate = value
        End Set
    End Property
    Private _IsSelectedAsAlignmentOrEinstellpunkt As Boolean = False
    Public Property IsSelectedAsAlignmentOrEinstellpunkt As Boolean Implements ICSVFeature.IsSelectedAsAlignmentOrEinstellpunkt
        Get
            Return _IsSelectedAsAlignmentOrEinstellpunkt
        End Get
        Set(ByVal value As Boolean)
            _IsSelectedAsAlignmentOrEinstellpunkt = value
        End Set
    End Property
    Public Property IsMarkedForFlipVector As Boolean Implements ICSVFeature.IsMarkedForFlipVector
        Get
            Return Nothing
        End Get
        Set(value As Boolean)

        End Set
    End Property


    ''' <summary>
    ''' Each read returns a new empty CSV_TXT and assignments are discarded, so changes made through
    ''' the returned object are lost and two reads never give the same instance.
    ''' </summary>
    Public Property TXT As CSV_TXT Implements ICSVFeature.TXT
        Get
            Return New CSV_TXT()
        End Get
        Set(value As CSV_TXT)

        End Set
    End Property


    Public Property IsMarkedForWriteIt As Boolean Implements ICSVFeature.IsMarkedForWriteIt
        Get
            Return Nothing
        End Get
        Set(value As Boolean)

        End Set
    End Property

    Public Property IsWrittenAlready As Boolean Implements ICSVFeature.IsWrittenAlready
        Get
            Return Nothing
        End Get
        Set(value As Boolean)

        End Set
    End Property
    Private _IsSymmetrical As Boolean
    Property IsSymmetrical As Boolean Implements ICSVFeature.IsSymmetrical
        Get
            Return Me._IsSymmetrical
        End Get
        Set(ByVal value As Boolean)
            Me._IsSymmetrical = value
        End Set
    End Property
    ''' <summary>
    ''' string ID used in list PKTE of the attach pp file
    ''' </summary>
    ''' <remarks></remarks>
    Protected _IDInAttachPP As String

    ''' <summary>
    ''' Overridable, so a subclass can change how the attach-file ID is read or stored; here it is
    ''' only stored.
    ''' </summary>
    Public Overridable Property IDInAttachPP As String Implements ICSVFeature.IDInAttachPP
        Get
            Return _IDInAttachPP
        End Get
        Set(ByVal Value As String)
            _IDInAttachPP = Value
        End Set
    End Property

   
    Private _IsIncompletelyDefined As Boolean

    ''' <summary>
    ''' IsIncompletelyDefined defaults to False; nothing in this class inspects the set's contents
    ''' to set it.
    ''' </summary>
    Public Property IsIncompletelyDefined As Boolean Implements ICSVFeature.IsIncompletelyDefined
        Get
            Return Me._IsIncompletelyDefined
        End Get
        Set(ByVal value As Boolean)
            Me._IsIncompletelyDefined = value
        End Set
    End Property
    ''' <summary>
    ''' Full presence and partial presence are separate flags; nothing here keeps them mutually
    ''' exclusive.
    ''' </summary>
    Private _IsAlreadyPresentInPP As Boolean
    Public Property IsAlreadyPresentInPP As Boolean Implements ICSVFeature.IsAlreadyPresentInPP
        Get
            Return Me._IsAlreadyPresentInPP
        End Get
        Set(ByVal value As Boolean)
            Me._IsAlreadyPresentInPP = value
        End Set
    End Property
    Private _IsAlreadyPresentPartially As Boolean
    Public Property IsAlreadyPresentPartially As Boolean Implements ICSVFeature.IsAlreadyPresentPartially
        Get
            Return Me._IsAlreadyPresentPartially
        End Get
        Set(ByVal value As Boolean)
            Me._IsAlreadyPresentPartially = value
        End Set
    End Property
    ''' <summary>
    ''' relevant only for feature on wks whose profil wants to be read
    ''' relevant only as attribute written in rp line 
    ''' </summary>
    ''' <remarks>
    ''' section cutting plane taken in account only in addition to y z x 
    ''' </remarks>
    Protected _SectionCutPlane As ClsCSVFeature
    ''' <summary>
    ''' Holds a reference to another feature; the setter does not copy it, so changes to that
    ''' feature show through here.
    ''' </summary>
    Public Property SectionCutPlane As ClsCSVFeature Implements ICSVFeature.SectionCutPlane
        Get
            Return _SectionCutPlane
        End Get
        Set(ByVal Value As ClsCSVFeature)
            _SectionCutPlane = Value
        End Set
    End Property

    Public Property IsFoundInPPButNotPresentInCSVList As Boolean Implements ICSVFeature.IsFoundInPPButNotPresentInCSVList
        Get
            Return Nothing
        End Get
        Set(value As Boolean)

        End Set
    End Property

    Public Property IsChangeFeature As Boolean Implements ICSVFeature.IsChangeFeature
        Get
            Return Nothing
        End Get
        Set(value As Boolean)

        End Set
    End Property

    Public Property ParentCSV_SET As CSV_SET Implements ICSVFeature.ParentCSV_SET
        Get
            Throw New Exception("Getter porperty not implemented")
        End Get
        Set(ByVal value As CSV_SET)

        End Set
    End Property


    Protected _IsNebenRPS As Boolean

    ''' <summary>
    ''' Stored as given and, unlike IsHole, can be changed from outside through its setter.
    ''' </summary>
    Public Property IsNebenRPS As Boolean Implements ICSVFeature.IsNebenRPS
        Get
            Return _IsNebenRPS
        End Get
        Set(ByVal Value As Boolean)
            _IsNebenRPS = Value
        End Set
    End Property

    ''' <summary>
    ''' A protected field behind a read-only property, so only a subclass or deserialization can
    ''' make IsHole True.
    ''' </summary>
    Protected _IsHole As Boolean
    ReadOnly Property IsHole As Boolean Implements ICSVFeature.IsHole
        Get
            Return Me._IsHole

        End Get
    End Property

    ''' <summary>
    ''' Axis if RefPoint has to be used to rotate to align manually
    ''' </summary>
    ''' <remarks>
    ''' Aktuelle Lage senkrecht zur unterschiedenMarkierung und dominanter Achse
    ''' </remarks>
    Protected _AlnAxis As New PMPAlnAxis
    ''' <summary>
    ''' Initialised to a new PMPAlnAxis, so AlnAxis is not Nothing unless a caller assigns Nothing.
    ''' </summary>
    Public Property AlnAxis As PMPAlnAxis Implements ICSVFeature.AlnAxis
        Get
            Return _AlnAxis
        End Get

        Set(ByVal Value As PMPAlnAxis)
            _AlnAxis = Value
        End Set
    End Property

    ''' <summary>
    ''' flag with subsequently will be written as
    ''' </summary>
    ''' <remarks></remarks>
    <NonSerialized()> Protected _IsWrittenAs As ClsWriteMode
    ''' <summary>
    ''' NonSerialized, so the write mode is lost across binary serialization and reads as Nothing
    ''' afterwards.
    ''' </summary>
    Public Property IsWrittenAs As ClsWriteMode Implements ICSVFeature.IsWrittenAs
        Get
            Return _IsWrittenAs
        End Get
        Set(ByVal Value As ClsWriteMode)
            _IsWrittenAs = Value
        End Set
    End Property

    Public ReadOnly Property VWMP As String Implements ICSVFeature.VWMP
        Get
            Throw New Exception("Not yet implemented")
        End Get
    End Property
End Class
End Namespace
