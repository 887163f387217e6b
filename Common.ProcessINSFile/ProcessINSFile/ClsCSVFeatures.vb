' Keeps the whole state of one CSV feature import. The collection itself holds ClsCSVFeature items
' and raises change notifications when they are added or removed, while public lists sort the
' parsed commands by kind and record features and operations that are unsupported, incomplete,
' missing references or already present. Three constructors decide how settings and localization
' arrive, and only the two settings overloads set _Localize. Most properties are plain wrappers
' over private fields and raise no PropertyChanged of their own, so bound views are not refreshed
' when they are set. Fields marked NonSerialized come back as Nothing after binary
' deserialization.
Option Strict Off
Option Explicit On

Imports Common.Math.ClsPoint
Imports System.IO
Imports Common.BasicHelperFunctions
Imports Common.ProcessIPDFile.ProcessIPDFile
Imports Interop.PCDLRN
Imports Common.Math
Imports Common.CommonEnumerations
Imports Common.ProcessIPDFile
Imports Common.PCDWrapper
Imports System.Collections.ObjectModel
Imports Common.SerializableCommentClasses


Namespace ProcessINSFile
    <Serializable>
    Partial Public Class ClsCSVFeatures
        Inherits ObservableCollection(Of ClsCSVFeature)

        Private ReadOnly _AutoFeature As ClsCSVFeature
        ''' <summary>
        ''' An untyped ArrayList, so its elements come out as Object and must be cast or late-bound
        ''' when read.
        ''' </summary>
        Public allNONFeatures As New ArrayList
        ''' <summary>
        ''' Starts empty. Add on a key that is already present throws, while indexer assignment
        ''' overwrites, so the code that fills it decides how repeated names behave.
        ''' </summary>
        Public Property IPPDMSFeaturesDictionary As New Dictionary(Of String, String)
        Private AsyncWorker As System.ComponentModel.BackgroundWorker

        ''' <summary>
        ''' Created from the settings' language in New(1) or handed in by New(2). Because it is not
        ''' serialized, it is Nothing after deserialization until the Localize property is assigned.
        ''' </summary>
        <NonSerialized>
        Private _Localize As Localization.CSVConverterView.ViewModel.Localize


#Region "Referenznamen für diverse Messebenen"
        ''' <summary>
        ''' Each command kind gets its own list. All start empty, so callers can Add without null
        ''' checks, but they are public fields that any caller may replace or clear.
        ''' </summary>
        Public allSymmetriePunkte As New List(Of oCSVSymmetriePunkt)
        Public MyNotSupportedCommands As New List(Of oNotSupportedCommand)
        Public allTGCommands As New List(Of CSV_TG)
        Public allTXTCommands As New List(Of CSV_TXT)
        Public allTOLCommands As New List(Of CSV_TOL)
        Public allMSTCommands As New List(Of oCSV_MST)
        Public allRSYCommands As New List(Of CSV_RSY)
        Public allRFTCommands As New List(Of CSV_RFT)
        Public allRPTCommands As New List(Of CSV_RPT)
        Public allALGCommands As New List(Of CSV_ALG)
        ''' <summary>
        ''' Unlike the neighbouring lists, this one is an ICSVFeatures instance rather than a List.
        ''' </summary>
        Public allCSVFeatureCommands As New ICSVFeatures
        Public allOPRCommands As New List(Of CSV_OPR)
        Public allSETCommands As New List(Of CSV_SET)
        ''' <summary>
        ''' Excluded from serialization, so after binary deserialization this list is Nothing, not
        ''' empty, and readers must check for that.
        ''' </summary>
        <NonSerialized>
        Public allNotYetSupportedFeaturesAndOperations As New List(Of ICSVFeature)

        Public allNotYetSupportedMST As List(Of oCSV_MST) = New List(Of oCSV_MST)

        Public allNotYetSupportedParamValue As List(Of oParamPair) = New List(Of oParamPair)

        Public IncompleteMSTCommands As List(Of oCSV_MST) = New List(Of oCSV_MST)
        Public IncompleteOPRCommands As List(Of CSV_OPR) = New List(Of CSV_OPR)


        Public MissingReferenceFeaturesInOPRCommands As List(Of CSV_OPR) = New List(Of CSV_OPR)
        Public MissingReferenceFeatures As New List(Of ClsCSVFeature)
        Public MissingParametersForStandartPart As New List(Of ClsCSVFeature)

        ''' <summary>
        ''' Like the list above, this is Nothing rather than empty on a deserialized object.
        ''' </summary>
        <NonSerialized>
        Public FeaturesThatExistsAlreadyInPP As New CollectionOfCSVFeatureThatExistsAlreadyInPP

        Public DimensionCommandsWithUnsupportedERules As List(Of CSV_OPR) = New List(Of CSV_OPR)

        Public XMLHealingList_Groups As New List(Of PCDMISGroup)
        Public IDsOfCSVFeaturesInCurrentPP As List(Of String) = New List(Of String)

        Public allCSVFeaturesThatDidNotImport As New List(Of ClsCSVFeature)

        Private i_IDToFind As String

        Public SelectedCompany As String
        Public IsUserAskingToAddTipCommands As Boolean

        Public CSVFileHeader As New oCSVFileHeader
        Public i_BenoetigteNormteile As New List(Of NormteilBenoetigt)
        Public BenoetigteNormteile As New Normteile
        Public VorhandeneNormteile As New Normteile
        Public ZugewieseneNormteile As New Normteile

        Private _LastCSVFileDir As String

#End Region
        Private ReadOnly bIPDFileWasReadAlready As Boolean = False
        Private ReadOnly i_ListOfMirroredOPRs As List(Of CSV_OPR)
        Private i_ListOfMirroredCSVFeatures As List(Of ClsCSVFeature)
        Private i_ListOfMirroredRefPlanes As List(Of ClsCSVFeature)

        Public MissingFeaturesInCSVFilesList As List(Of String) = New List(Of String)
        Public DuplicateFeaturesInCSVFilesList As List(Of String) = New List(Of String)

        ''' <summary>
        ''' Five fixed identifier strings in a public array. Array elements are not read-only, so
        ''' any caller can change them.
        ''' </summary>
        Public FordsOldAssemblyIDs As String() = {"H1BB", "J1BB", "L1BB", "JX7B", "JX61"}
        Public CSVFileType As ClsExamineInspectionFileFormat
        <NonSerialized>
        Public InspectionFiles As IPP_DMS.ClsInspectionFiles

        ''' <summary>
        ''' Starts True, so the read counts as error-free until some code sets it to False.
        ''' </summary>
        Private _IsCSVEinlesenOhneFehler As Boolean = True

        Public Property IsCSVEinlesenOhneFehler As Boolean
            Get
                Return _IsCSVEinlesenOhneFehler
            End Get
            Set
                _IsCSVEinlesenOhneFehler = Value
            End Set
        End Property
        Public Property FileInfoCSVFile As IO.FileInfo

        Public Property AllCSVFeaturesAndOperations As ICSVFeatures = New ICSVFeatures

        Public Property AllMeasuredFeatures As ICSVFeatures = New ICSVFeatures

        Public Property AllCSVFeaturesAndOperationsInExecutionOrder As ICSVFeatures =
            New ICSVFeatures

        Public Property AllCSVFeaturesAndOperationsInExecutionOrderOrderedBySets As ICSVFeatures =
            New ICSVFeatures


        Public Property ImportLinesFromCSVFileList As New List(Of String)

        Public Property AllPlaneFeatures As New List(Of ClsCSVFeature)
        Public Property PlaneFeatureDictionary As New Dictionary(Of String, ClsCSVFeature)
        Public Property CSVFileNames As String()

        <NonSerialized>
        Private _IppDmsPlan As IppDMSServiceLibraryNS.IppDMSwh.IPlan = Nothing

        Public Property IppDmsPlan As IppDMSServiceLibraryNS.IppDMSwh.IPlan
            Get
                Return _IppDmsPlan
            End Get
            Set
                _IppDmsPlan = Value
            End Set
        End Property

        Private _NumberOfMarkedFeatures As Integer

        Public Property NumberOfMarkedFeatures As Integer
            Get
                Return _NumberOfMarkedFeatures
            End Get
            Set
                _NumberOfMarkedFeatures = Value
            End Set
        End Property

        <NonSerialized>
        Protected _StreamWriter_DistancesToSectionCutPlanes As StreamWriter = Nothing

        ''' <summary>
        ''' Created once and marked ReadOnly. CSVHeaderLinesList hands out this same instance, so
        ''' callers can add header lines to it but cannot swap in another list.
        ''' </summary>
        Private ReadOnly _CSVHeaderLinesList As New ArrayList()

        Public Property StreamWriter_DistancesToSectionCutPlanes As StreamWriter
            Get
                Return _StreamWriter_DistancesToSectionCutPlanes
            End Get
            Set
                _StreamWriter_DistancesToSectionCutPlanes = Value
            End Set
        End Property

        Public ReadOnly Property CSVHeaderLinesList As System.Collections.ArrayList
            Get
                Return _CSVHeaderLinesList
            End Get
        End Property

        Public Property CSVPlanName As String

        Private _HasCSVSet As Boolean = False
        Public Property HasCSVSet As Boolean
            Get
                Return _HasCSVSet
            End Get
            Set
                _HasCSVSet = Value
            End Set
        End Property

        Private _IsTxtFileImport As Boolean = False

        Public Property IsTxtFileImport As Boolean
            Get
                Return _IsTxtFileImport
            End Get
            Set
                _IsTxtFileImport = Value
            End Set
        End Property

        Private _VersionOfInterface As String

        Public Property VersionOfInterface As String
            Get
                Return _VersionOfInterface
            End Get
            Set
                _VersionOfInterface = Value
            End Set
        End Property

        Private _VersionOfVALVIVIAExtensions As String

        Public Property VersionOfVALVIVIAExtensions As String
            Get
                Return _VersionOfVALVIVIAExtensions
            End Get
            Set
                _VersionOfVALVIVIAExtensions = Value
            End Set
        End Property

        Private _GeneratingSystem As String

        Public Property GeneratingSystem As String
            Get
                Return _GeneratingSystem
            End Get
            Set
                _GeneratingSystem = Value
            End Set
        End Property

        Private _VersionOfGeneratingSystem As String

        Public Property VersionOfGeneratingSystem As String
            Get
                Return _VersionOfGeneratingSystem
            End Get
            Set
                _VersionOfGeneratingSystem = Value
            End Set
        End Property

        Private _VER_CSVLine As String

        Public Property VER_CSVLine As String
            Get
                Return _VER_CSVLine
            End Get
            Set
                _VER_CSVLine = Value
            End Set
        End Property

        Private _MTAMayorBuild As Integer

        Private _MTAMinorBuild As Integer

        ''' <summary>
        ''' Two separate status objects are declared on one line, and each gets its own New
        ''' instance.
        ''' </summary>
        Protected _StatusFeatures As New StatusFeatures, _StatusCSVImport As New StatusFeatures

        Private _Settings As New oCSVSettings

        Private _Operation As ENUM_OPERATION
        Private _ImportFileInfo As FileInfo

        <Xml.Serialization.XmlIgnore()>
        Private _IPDDefaults As IPDDefaults

        Private _AvailableESFsOptical As AvailableESFsOptical

        ''' <summary>
        ''' Zero is the enum's default value, the same result as leaving the initializer out.
        ''' </summary>
        Private _TypeOfCSVFile As ENUM_CSVFILE_TYPE = 0

        ''' <summary>
        ''' Dim at class scope declares a private field.
        ''' </summary>
        Dim _EinlesenBMWCSV As ClsEinlesenBMWCSV

        ''' <summary>
        ''' Runs no setup. Settings and _Localize stay unset until they are assigned through the
        ''' properties.
        ''' </summary>
        Sub New()
        End Sub

        ''' <summary>
        ''' Builds localization from the given settings' SelectedLanguage. If the settings are
        ''' Nothing, or building fails, the exception is shown in a message box and swallowed, so
        ''' the object still exists but _Localize is unset.
        ''' </summary>
        Public Sub New(_curCSVSettings As oCSVSettings)
            Const ConstSubName As String = "Sub New(1)"
            ' Joins the class name constant with the overload tag, so the message box caption
            ' shows which constructor failed.
            Dim strSubName As String = ConstClassName & " - " & ConstSubName

            Try

                ' Settings must be assigned first, because the next line reads the language back
                ' through Me.CSVSettings.
                CSVSettings = _curCSVSettings
                _Localize = New Localization.CSVConverterView.ViewModel.Localize(Me.CSVSettings.SelectedLanguage)
            Catch ex As Exception
                Windows.MessageBox.Show(ex.Message, strSubName, Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
            Finally
            End Try
        End Sub

        ''' <summary>
        ''' Shares the caller's Localize object instead of building a new one, so several
        ''' collections can use one instance.
        ''' </summary>
        Public Sub New(_curCSVSettings As oCSVSettings, _curLocalize As Localization.CSVConverterView.ViewModel.Localize)
            Const ConstSubName As String = "Sub New(2)"
            Dim strSubName As String = ConstClassName & " - " & ConstSubName


            Try
                CSVSettings = _curCSVSettings
                _Localize = _curLocalize
            Catch ex As Exception

                Windows.MessageBox.Show(ex.Message, strSubName, Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
            Finally
            End Try

        End Sub


        ''' <summary>
        ''' The base ObservableCollection copies the items into its own list, so later changes to
        ''' the passed collection do not show here. Settings and _Localize stay unset.
        ''' </summary>
        Public Sub New(ByVal collection As ICollection(Of ClsCSVFeature))
            MyBase.New(collection)
        End Sub

        Public Property Localize As Localization.CSVConverterView.ViewModel.Localize
            Get
                Return _Localize
            End Get
            Set
                _Localize = Value
            End Set
        End Property

        Public Property LastCSVFileDir As String
            Get
                Return _LastCSVFileDir
            End Get
            Set
                _LastCSVFileDir = Value
            End Set
        End Property

    End Class
End Namespace
