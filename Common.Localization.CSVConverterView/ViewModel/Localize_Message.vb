' Loads a fixed set of user-facing texts for one language and exposes them as read-only string
' properties for progress activities, message boxes, errors and questions. The constructor stores
' the language and then calls m_Res.Read_ResX once per key, keeping each result in a field or in
' an auto-property's hidden backing field. Most getters just return that stored text. The getters
' near the end of the class are different: each one calls Read_ResX with the stored language on
' every access. The language cannot change after construction, so texts for another language need
' a new instance.
Namespace ViewModel
''' <summary>
''' Uses two storage styles: explicit fields read through hand-written properties, and
''' auto-properties whose hidden backing fields (underscore plus property name) the constructor
''' assigns directly. Renaming such an auto-property also renames its backing field, so the matching
''' constructor assignment would no longer compile.
''' </summary>
Public Class Localize_Message
  ''' <summary>
  ''' Assigned only in the constructor. It is the first argument of every Read_ResX call, including
  ''' the on-demand getters that run long after construction.
  ''' </summary>
  Private ReadOnly i_Language As String

  ''' <summary>
  ''' Private, unlike most text fields, so a derived class cannot replace this text. It is loaded
  ''' from the key Activity_OperationWasCancelled as the last step of the constructor.
  ''' </summary>
  Private _OperationWasCancelled As String
  ''' <summary>
  ''' DebuggerBrowsableState.Never hides the field from debugger variable windows; the public
  ''' property that returns it still shows the same text there.
  ''' </summary>
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Message_Of As String
  ''' <summary>
  ''' Protected, so a derived class can overwrite it after the base constructor has run, and the
  ''' property then returns the new value. It is loaded from the key Activity_ReadingCSVFeature, not
  ''' from a key named Activity_Read.
  ''' </summary>
  Protected _Activity_Read As String
  ''' <summary>
  ''' Private, and loaded from the same key Activity_Ready as the protected _Ready field.
  ''' Activity_Ready and Ready therefore return equal text unless a derived class changes _Ready.
  ''' </summary>
  Private _Activity_Ready As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Activity_Process As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Activity_Close As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Activity_WritingAutomationCommandsFor As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Activity_WritingVectorPointFor As String
  ''' <summary>
  ''' Loaded from the key Activity_SectionCutPlaneFor, which lacks the word Writing that the field
  ''' and property carry. Searching the resources for the property name will not find it.
  ''' </summary>
  Protected _Activity_WritingSectionCutPlaneFor As String
  Protected _Activity_CreateNewMeasurementRoutine As String
  ''' <summary>
  ''' The key for this field is its own name without the leading underscore. Most fields follow that
  ''' rule, and the exceptions are noted where they are declared.
  ''' </summary>
  Protected _Activity_EinlesenDerDefaultParameter As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Activity_MapFeatureFor As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Activity_UpdatingPPWithMappedFeaturesFor As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Activity_SearchingPPForVectorPoint As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Activity_ReplacingVectorPointFor As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Activity_ExamineVectorPointFor As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Activity_MirrorAllCSVFeatures As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Activity_CreateListWithMirroredFeatures As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Activity_ErstellenDerAnsicht As String
  Protected _Activity_CreatingTheWrappedCommands As String
  ''' <summary>
  ''' The field name has no Activity_ prefix, but its key does: Activity_DeletingStructurLabels. It
  ''' is loaded near the end of the constructor rather than in declaration order.
  ''' </summary>
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _DeletingStructurLabels As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Activity_SearchingForGroups As String
  ''' <summary>
  ''' This field and _DeletingGroups, _AddingWorkplanes, _RemoveEndGroupCommandFor and
  ''' _RemoveStartGroupCommandFor drop the Activity_ prefix. Their keys keep it; for example,
  ''' _ExpandingGroup reads Activity_ExpandingGroup.
  ''' </summary>
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _ExpandingGroup As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _DeletingGroups As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _AddingWorkplanes As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _RemoveEndGroupCommandFor As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _RemoveStartGroupCommandFor As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Activity_WritingGroupCommandsFor As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Activity_ComparingCSVListWithPPFor As String
  ''' <summary>
  ''' Short fragments such as this one, _Activity_Thread and _Activity_Threads are each read under
  ''' their own key. This class never combines them with other texts.
  ''' </summary>
  Protected _Activity_Auf As String
  Protected _Activity_Thread As String
  Protected _Activity_Threads As String
  Protected _Activity_VerifyIfFeatureVectorIsFlipped As String
  Protected _Activity_VerifyIfFeaturesAndOperationsExistsOnlyOnce As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Activity_VerifyThatAllOperationsAreDefinedCompletely As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Activity_VerifyThatAllMSTStatementsAreDefinedCompletely As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Reading_Funktionsmasskatalog As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Einlesen_Bereich As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Writing_FunktionsmassFor As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Ready As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _ReadingLicense As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _ExportInCSVDatei As String
  Protected _Updating_ThePartProgram As String
  ''' <summary>
  ''' The two Fehler_ fields have keys without the Activity_ prefix that match their names exactly.
  ''' </summary>
  Protected _Fehler_BeimEinlesenDesMessprogramms As String
  Protected _Fehler_DerVorgangWirdAbgebrochen As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Analyzing_Commands As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Activity_ÜberprüfeFunktionsmasse As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Activity_SucheAngehängteMessprogramme As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Activity_LeseMessprogramme As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Activity_ErstelleListeMitElementenZumVergleich As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Activity_LeseLizens As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Activity_ESFMatchCAD As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Activity_UpdateESFFromCAD As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Activity_ImportBWMIppFileFromComment As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Activity_ImportBWMIppFileWithMeasurementResults As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Activity_ExportMeasurementRoutineToBWMIppFile As String
  Protected _Activity_ExportMeasurementRoutineToBWMIppDMSFile As String
  ''' <summary>
  ''' _Activity_Of and _Message_Of come from the separate keys Activity_Of and Message_Of, so their
  ''' texts can differ per language.
  ''' </summary>
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Activity_Of As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Activity_SucheKandidatenZumLöschen As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Activity_DerVorgangWurdeBeendet As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Activity_UnterstützteElementeSuchen As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Activity_ErstelleListMitAnweisungenZumLöschen As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Activity_DeleteAnweisungenFür As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Activity_AnsichtAnzeigen As String
  ''' <summary>
  ''' The export success texts come in message and caption pairs, stored in separate fields and read
  ''' from keys with the suffixes .Message and .Caption. The keys for the XYZ, CoreView, IP and CSV
  ''' pairs begin with Message_, not Messagbox_.
  ''' </summary>
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Messagbox_SuccessfullyExportedToXYZ_Message As String
  ''' <summary>
  ''' Only a message text exists for this notice. Its key ends in .Message, and no caption field is
  ''' loaded for it.
  ''' </summary>
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Messagbox_FeatureWithPOPointIsAlreadyPresentInMR As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Messagbox_SuccessfullyExportedToXYZ_Caption As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Messagbox_SuccessfullyExportedToIXVIVANIpp_Message As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Messagbox_SuccessfullyExportedToIXVIVANIpp_Caption As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Messagbox_SuccessfullyExportedToCoreView_Message As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Messagbox_SuccessfullyExportedToCoreView_Caption As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Messagbox_SuccessfullyExportedToCSV_Message As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Messagbox_SuccessfullyExportedToCSV_Caption As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Messagbox_SuccessfullyExportedToIP_Message As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Messagbox_SuccessfullyExportedToIP_Caption As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Messagbox_AddLeftFeatures_Caption As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Messagbox_AddLeftFeatures_Message_LeftFeaturesFound As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Messagbox_AddLeftFeatures_Message_OperationGetCancelled As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Messagbox_AddLeftFeatures_Message_TheFile As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Messagbox_AddLeftFeatures_Message_WithTheLeftFeaturesHasBeenCreated As String
  ''' <summary>
  ''' The COP notice has both a message and a caption. The OPR notice below has only a message.
  ''' </summary>
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Messagbox_COPCommandIsMissing_Message As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Messagbox_COPCommandIsMissing_Caption As String
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _Messagbox_MissingReferencedFeatureOnOPR_Message As String

  ''' <summary>
  ''' Sets the language first and then runs every cached lookup in sequence. If a Read_ResX call
  ''' throws, the exception leaves the constructor and no instance reaches the caller.
  ''' </summary>
  Public Sub New(SelectedLanguage As String)
    ' Must come before every lookup below, because each one passes i_Language. After this point
    ' the field cannot be reassigned.
    i_Language = SelectedLanguage

    _Message_Of = m_Res.Read_ResX(i_Language, "Message_Of")
    _Activity_WritingAutomationCommandsFor = m_Res.Read_ResX(i_Language, "Activity_WritingAutomationCommandsFor")
    _Activity_WritingVectorPointFor = m_Res.Read_ResX(i_Language, "Activity_WritingVectorPointFor")
    ' Here the key differs from the field name: the key has no Writing.
    _Activity_WritingSectionCutPlaneFor = m_Res.Read_ResX(i_Language, "Activity_SectionCutPlaneFor")
    _Activity_CreateNewMeasurementRoutine = m_Res.Read_ResX(i_Language, "Activity_CreateNewMeasurementRoutine")
    _Activity_EinlesenDerDefaultParameter = m_Res.Read_ResX(i_Language, "Activity_EinlesenDerDefaultParameter")
    _Activity_MapFeatureFor = m_Res.Read_ResX(i_Language, "Activity_MapFeatureFor")
    _Activity_UpdatingPPWithMappedFeaturesFor = m_Res.Read_ResX(i_Language, "Activity_UpdatingPPWithMappedFeaturesFor")
    _Activity_SearchingPPForVectorPoint = m_Res.Read_ResX(i_Language, "Activity_SearchingPPForVectorPoint")
    _Activity_ReplacingVectorPointFor = m_Res.Read_ResX(i_Language, "Activity_ReplacingVectorPointFor")
    _Activity_ExamineVectorPointFor = m_Res.Read_ResX(i_Language, "Activity_ExamineVectorPointFor")
    _Activity_MirrorAllCSVFeatures = m_Res.Read_ResX(i_Language, "Activity_MirrorAllCSVFeatures")
    _Activity_CreateListWithMirroredFeatures = m_Res.Read_ResX(i_Language, "Activity_CreateListWithMirroredFeatures")
    _Activity_ErstellenDerAnsicht = m_Res.Read_ResX(i_Language, "Activity_ErstellenDerAnsicht")
    _Activity_CreatingTheWrappedCommands = m_Res.Read_ResX(i_Language, "Activity_CreatingTheWrappedCommands")
    _Activity_SearchingForGroups = m_Res.Read_ResX(i_Language, "Activity_SearchingForGroups")
    ' The keys in this block carry the Activity_ prefix, while the receiving field names do not.
    _AddingWorkplanes = m_Res.Read_ResX(i_Language, "Activity_AddingWorkplanes")
    _ExpandingGroup = m_Res.Read_ResX(i_Language, "Activity_ExpandingGroup")
    _DeletingGroups = m_Res.Read_ResX(i_Language, "Activity_DeletingGroups")
    _RemoveEndGroupCommandFor = m_Res.Read_ResX(i_Language, "Activity_RemoveEndGroupCommandFor")
    _RemoveStartGroupCommandFor = m_Res.Read_ResX(i_Language, "Activity_RemoveStartGroupCommandFor")
    _Activity_WritingGroupCommandsFor = m_Res.Read_ResX(i_Language, "Activity_WritingGroupCommandsFor")
    _Activity_ComparingCSVListWithPPFor = m_Res.Read_ResX(i_Language, "Activity_ComparingCSVListWithPPFor")
    _Activity_VerifyIfFeatureVectorIsFlipped = m_Res.Read_ResX(i_Language, "Activity_VerifyIfFeatureVectorIsFlipped")
    ' Each fragment field is filled from the key with its own name, so adding a translation only
    ' needs that exact key.
    _Activity_Auf = m_Res.Read_ResX(i_Language, "Activity_Auf")
    _Activity_Thread = m_Res.Read_ResX(i_Language, "Activity_Thread")
    _Activity_Threads = m_Res.Read_ResX(i_Language, "Activity_Threads")
    _Activity_VerifyIfFeaturesAndOperationsExistsOnlyOnce = m_Res.Read_ResX(i_Language, "Activity_VerifyIfFeaturesAndOperationsExistsOnlyOnce")
    _Activity_VerifyThatAllOperationsAreDefinedCompletely = m_Res.Read_ResX(i_Language, "Activity_VerifyThatAllOperationsAreDefinedCompletely")
    _Activity_VerifyThatAllMSTStatementsAreDefinedCompletely = m_Res.Read_ResX(i_Language, "Activity_VerifyThatAllMSTStatementsAreDefinedCompletely")
    ' The keys here are not derived mechanically from the field names, so copy them exactly when
    ' adding languages.
    _Reading_Funktionsmasskatalog = m_Res.Read_ResX(i_Language, "Activity_ReadingFunktionsmasskatalog")
    _Einlesen_Bereich = m_Res.Read_ResX(i_Language, "Activity_EinlesenBereich")
    _Writing_FunktionsmassFor = m_Res.Read_ResX(i_Language, "Activity_WritingFunktionsmassFor")
    ' _Ready is filled here, and _Activity_Ready is filled later from the same key. Both lookups
    ' return the text for Activity_Ready in this language.
    _Ready = m_Res.Read_ResX(i_Language, "Activity_Ready")
    _ReadingLicense = m_Res.Read_ResX(i_Language, "Activity_ReadingLicense")
    _ExportInCSVDatei = m_Res.Read_ResX(i_Language, "Activity_ExportToCSVFile")
    _Updating_ThePartProgram = m_Res.Read_ResX(i_Language, "Activity_UpdatingThePartProgram")
    _Fehler_BeimEinlesenDesMessprogramms = m_Res.Read_ResX(i_Language, "Fehler_BeimEinlesenDesMessprogramms")
    _Fehler_DerVorgangWirdAbgebrochen = m_Res.Read_ResX(i_Language, "Fehler_DerVorgangWirdAbgebrochen")
    _Analyzing_Commands = m_Res.Read_ResX(i_Language, "Activity_AnalyzingCommands")
    _Activity_ÜberprüfeFunktionsmasse = m_Res.Read_ResX(i_Language, "Activity_ÜberprüfeFunktionsmasse")
    _Activity_SucheAngehängteMessprogramme = m_Res.Read_ResX(i_Language, "Activity_SucheAngehängteMessprogramme")
    _Activity_LeseMessprogramme = m_Res.Read_ResX(i_Language, "Activity_LeseMessprogramme")
    _Activity_ErstelleListeMitElementenZumVergleich = m_Res.Read_ResX(i_Language, "Activity_ErstelleListeMitElementenZumVergleich")
    _Activity_LeseLizens = m_Res.Read_ResX(i_Language, "Activity_LeseLizens")
    _Activity_ESFMatchCAD = m_Res.Read_ResX(i_Language, "Activity_ESFMatchCAD")
    _Activity_UpdateESFFromCAD = m_Res.Read_ResX(i_Language, "Activity_UpdateESFFromCAD")
    _Activity_ImportBWMIppFileFromComment = m_Res.Read_ResX(i_Language, "Activity_ImportBWMIppFileFromComment")
    _Activity_ImportBWMIppFileWithMeasurementResults = m_Res.Read_ResX(i_Language, "Activity_ImportBWMIppFileWithMeasurementResults")
    _Activity_ExportMeasurementRoutineToBWMIppFile = m_Res.Read_ResX(i_Language, "Activity_ExportMeasurementRoutineToBWMIppFile")
    _Activity_ExportMeasurementRoutineToBWMIppDMSFile = m_Res.Read_ResX(i_Language, "Activity_ExportMeasurementRoutineToBWMIppDMSFile")
    _Activity_Of = m_Res.Read_ResX(i_Language, "Activity_Of")
    _Activity_SucheKandidatenZumLöschen = m_Res.Read_ResX(i_Language, "Activity_SucheKandidatenZumLöschen")
    _Activity_DerVorgangWurdeBeendet = m_Res.Read_ResX(i_Language, "Activity_DerVorgangWurdeBeendet")
    ' Loads _Activity_Read from Activity_ReadingCSVFeature, out of declaration order and with a
    ' differently named key.
    _Activity_Read = m_Res.Read_ResX(i_Language, "Activity_ReadingCSVFeature")
    _Activity_Process = m_Res.Read_ResX(i_Language, "Activity_Process")
    _Activity_Close = m_Res.Read_ResX(i_Language, "Activity_Close")
    _Activity_UnterstützteElementeSuchen = m_Res.Read_ResX(i_Language, "Activity_UnterstützteElementeSuchen")
    _Activity_ErstelleListMitAnweisungenZumLöschen = m_Res.Read_ResX(i_Language, "Activity_ErstelleListMitAnweisungenZumLöschen")
    _Activity_DeleteAnweisungenFür = m_Res.Read_ResX(i_Language, "Activity_DeleteAnweisungenFür")
    _Activity_AnsichtAnzeigen = m_Res.Read_ResX(i_Language, "Activity_AnsichtAnzeigen")


    ' Dotted keys pair a message body (.Message) with a caption (.Caption). The prefix before the
    ' dot varies between Message_ and Messagbox_, and each key must match the resource name
    ' exactly.
    _Messagbox_SuccessfullyExportedToXYZ_Message = m_Res.Read_ResX(i_Language, "Message_SuccessfullyExportedToXYZ.Message")
    _Messagbox_SuccessfullyExportedToXYZ_Caption = m_Res.Read_ResX(i_Language, "Message_SuccessfullyExportedToXYZ.Caption")

    _Messagbox_SuccessfullyExportedToIXVIVANIpp_Message = m_Res.Read_ResX(i_Language, "Messagbox_SuccessfullyExportedToIXVIVANIpp.Message")
    _Messagbox_SuccessfullyExportedToIXVIVANIpp_Caption = m_Res.Read_ResX(i_Language, "Messagbox_SuccessfullyExportedToIXVIVANIpp.Caption")

    _Messagbox_SuccessfullyExportedToCoreView_Message = m_Res.Read_ResX(i_Language, "Message_SuccessfullyExportedToCoreView.Message")
    _Messagbox_SuccessfullyExportedToCoreView_Caption = m_Res.Read_ResX(i_Language, "Message_SuccessfullyExportedToCoreView.Caption")

    _Messagbox_SuccessfullyExportedToIP_Message = m_Res.Read_ResX(i_Language, "Message_SuccessfullyExportedToIP.Message")
    _Messagbox_SuccessfullyExportedToIP_Caption = m_Res.Read_ResX(i_Language, "Message_SuccessfullyExportedToIP.Caption")

    _Messagbox_SuccessfullyExportedToCSV_Message = m_Res.Read_ResX(i_Language, "Message_SuccessfullyExportedToCSV.Message")
    _Messagbox_SuccessfullyExportedToCSV_Caption = m_Res.Read_ResX(i_Language, "Message_SuccessfullyExportedToCSV.Caption")

    ' Only the .Message key is read for this notice, which is why its field has no _Message
    ' suffix.
    _Messagbox_FeatureWithPOPointIsAlreadyPresentInMR = m_Res.Read_ResX(i_Language, "Messagbox_FeatureWithPOPointIsAlreadyPresentInMR.Message")

    ' The caption and the four message parts come from one dotted key family, but each part is
    ' stored in its own field.
    _Messagbox_AddLeftFeatures_Caption = m_Res.Read_ResX(i_Language, "Messagbox_AddLeftFeatures.Caption")
    _Messagbox_AddLeftFeatures_Message_LeftFeaturesFound = m_Res.Read_ResX(i_Language, "Messagbox_AddLeftFeatures.Message_LeftFeaturesFound")
    _Messagbox_AddLeftFeatures_Message_OperationGetCancelled = m_Res.Read_ResX(i_Language, "Messagbox_AddLeftFeatures.Message_OperationGetCancelled")
    _Messagbox_AddLeftFeatures_Message_TheFile = m_Res.Read_ResX(i_Language, "Messagbox_AddLeftFeatures.Message_TheFile")
    _Messagbox_AddLeftFeatures_Message_WithTheLeftFeaturesHasBeenCreated = m_Res.Read_ResX(i_Language, "Messagbox_AddLeftFeatures.Message_WithTheLeftFeaturesHasBeenCreated")

    _Messagbox_COPCommandIsMissing_Message = m_Res.Read_ResX(i_Language, "Messagbox_COPCommandIsMissing.Message")
    _Messagbox_COPCommandIsMissing_Caption = m_Res.Read_ResX(i_Language, "Messagbox_COPCommandIsMissing.Caption")

    _Messagbox_MissingReferencedFeatureOnOPR_Message = m_Res.Read_ResX(i_Language, "Messagbox_MissingReferencedFeatureOnOPR.Message")
    ' Assigns a public read-write auto-property rather than a field, so callers can overwrite this
    ' text later, unlike the read-only properties. Its key is spelled
    ' Activity_VerifiyingThatDISTStatementsAreComplete.
    VerifyThatDISTStatementsAreComplete = m_Res.Read_ResX(i_Language, "Activity_VerifiyingThatDISTStatementsAreComplete")

    ' These targets are the hidden backing fields of the read-only auto-properties declared at the
    ' end of the class. Those properties return whatever is stored here.
    _Error_StandardpartIsMissing = m_Res.Read_ResX(i_Language, "Error_StandardpartIsMissing")
    ' The key Error_FeatureExistsMoreThanOnce has an s after Exist, while the property name
    ' Error_FeatureExistMoreThanOnce does not.
    _Error_FeatureExistMoreThanOnce = m_Res.Read_ResX(i_Language, "Error_FeatureExistsMoreThanOnce")
    _Error_FeatureCannotBeWritten = m_Res.Read_ResX(i_Language, "Error_FeatureCannotBeWritten")

    ' Fills the backing fields of Caption_ErrorDuringImport and Question_DoYouWantToContinue, both
    ' auto-properties.
    _Caption_ErrorDuringImport = m_Res.Read_ResX(i_Language, "Caption_ErrorDuringImport")
    _Question_DoYouWantToContinue = m_Res.Read_ResX(i_Language, "Question_DoYouWantToContinue")
    _DeletingStructurLabels = m_Res.Read_ResX(i_Language, "Activity_DeletingStructurLabels")
    ' Fills the backing field of the auto-property Activity_AutoInsertMovesFromCSVConverter,
    ' declared last in the class.
    _Activity_AutoInsertMovesFromCSVConverter = m_Res.Read_ResX(i_Language, "Activity_AutoInsertMovesFromCSVConverter")
    _Activity_Ready = m_Res.Read_ResX(i_Language, "Activity_Ready")
    ' The last lookup; it fills the private field behind OperationWasCancelled.
    _OperationWasCancelled = m_Res.Read_ResX(i_Language, "Activity_OperationWasCancelled")

  End Sub



  ''' <summary>
  ''' Returns the text stored by the constructor and does no lookup, like the other field-backed
  ''' getters.
  ''' </summary>
  Public ReadOnly Property OperationWasCancelled As String
    Get
      Return _OperationWasCancelled
    End Get
  End Property

  ''' <summary>
  ''' Returns the Message_Of text, which is separate from Activity_Of.
  ''' </summary>
  Public ReadOnly Property Message_Of As String
    Get
      Return _Message_Of
    End Get
  End Property

#Region "Activity"
  ''' <summary>
  ''' Returns the text for the key Activity_ReadingCSVFeature, stored in _Activity_Read.
  ''' </summary>
  Public ReadOnly Property Activity_Read As String
    Get
      Return _Activity_Read
    End Get
  End Property

  ''' <summary>
  ''' Returns the private copy of the Activity_Ready text; Ready returns the protected copy of the
  ''' same key.
  ''' </summary>
  Public ReadOnly Property Activity_Ready As String
    Get
      Return _Activity_Ready
    End Get
  End Property

  Public ReadOnly Property Activity_Process As String
    Get
      Return _Activity_Process
    End Get
  End Property

  Public ReadOnly Property Activity_Close As String
    Get
      Return _Activity_Close
    End Get
  End Property

  Public ReadOnly Property Activity_WritingAutomationCommandsFor As String
    Get
      Return _Activity_WritingAutomationCommandsFor
    End Get
  End Property

  Public ReadOnly Property Activity_WritingVectorPointFor As String
    Get
      Return _Activity_WritingVectorPointFor
    End Get
  End Property

  ''' <summary>
  ''' Returns the text loaded from the key Activity_SectionCutPlaneFor.
  ''' </summary>
  Public ReadOnly Property Activity_WritingSectionCutPlaneFor As String
    Get
      Return _Activity_WritingSectionCutPlaneFor
    End Get
  End Property

  Public ReadOnly Property Activity_CreateNewMeasurementRoutine As String
    Get
      Return _Activity_CreateNewMeasurementRoutine
    End Get
  End Property

  Public ReadOnly Property Activity_EinlesenDerDefaultParameter As String
    Get
      Return _Activity_EinlesenDerDefaultParameter
    End Get
  End Property

  Public ReadOnly Property Activity_MapFeatureFor As String
    Get
      Return _Activity_MapFeatureFor
    End Get
  End Property

  Public ReadOnly Property Activity_UpdatingPPWithMappedFeaturesFor As String
    Get
      Return _Activity_UpdatingPPWithMappedFeaturesFor
    End Get
  End Property
  Public ReadOnly Property Activity_SearchingPPForVectorPoint As String
    Get
      Return _Activity_SearchingPPForVectorPoint
    End Get
  End Property
  Public ReadOnly Property Activity_ReplacingVectorPointFor As String
    Get
      Return _Activity_ReplacingVectorPointFor
    End Get
  End Property
  Public ReadOnly Property Activity_ExamineVectorPointFor As String
    Get
      Return _Activity_ExamineVectorPointFor
    End Get
  End Property

  Public ReadOnly Property Activity_MirrorAllCSVFeatures As String
    Get
      Return _Activity_MirrorAllCSVFeatures
    End Get
  End Property

  Public ReadOnly Property Activity_CreateListWithMirroredFeatures As String
    Get
      Return _Activity_CreateListWithMirroredFeatures
    End Get
  End Property

  Public ReadOnly Property Activity_ErstellenDerAnsicht As String
    Get
      Return _Activity_ErstellenDerAnsicht
    End Get
  End Property

  Public ReadOnly Property Activity_CreatingTheWrappedCommands As String
    Get
      Return _Activity_CreatingTheWrappedCommands
    End Get
  End Property

  ''' <summary>
  ''' This property and the group properties that follow drop the Activity_ prefix, while their keys
  ''' keep it.
  ''' </summary>
  Public ReadOnly Property DeletingStructurLabels As String
    Get
      Return _DeletingStructurLabels
    End Get
  End Property
  Public ReadOnly Property Activity_SearchingForGroups As String
    Get
      Return _Activity_SearchingForGroups
    End Get
  End Property
  Public ReadOnly Property ExpandingGroup As String
    Get
      Return _ExpandingGroup
    End Get
  End Property
  Public ReadOnly Property DeletingGroups As String
    Get
      Return _DeletingGroups
    End Get
  End Property
  Public ReadOnly Property AddingWorkplanes As String
    Get
      Return _AddingWorkplanes
    End Get
  End Property

  Public ReadOnly Property RemoveEndGroupCommandFor As String
    Get
      Return _RemoveEndGroupCommandFor
    End Get
  End Property

  Public ReadOnly Property RemoveStartGroupCommandFor As String
    Get
      Return _RemoveStartGroupCommandFor
    End Get
  End Property

  Public ReadOnly Property Activity_WritingGroupCommandsFor As String
    Get
      Return _Activity_WritingGroupCommandsFor
    End Get
  End Property

  Public ReadOnly Property Activity_ComparingCSVListWithPPFor As String
    Get
      Return _Activity_ComparingCSVListWithPPFor
    End Get
  End Property

  ''' <summary>
  ''' Returns a short fragment that is stored separately; this class does not join it to any other
  ''' text.
  ''' </summary>
  Public ReadOnly Property Activity_Auf As String
    Get
      Return _Activity_Auf
    End Get
  End Property

  Public ReadOnly Property Activity_Thread As String
    Get
      Return _Activity_Thread
    End Get
  End Property

  Public ReadOnly Property Activity_Threads As String
    Get
      Return _Activity_Threads
    End Get
  End Property
  Public ReadOnly Property Activity_VerifyIfFeatureVectorIsFlipped As String
    Get
      Return _Activity_VerifyIfFeatureVectorIsFlipped
    End Get
  End Property

  Public ReadOnly Property Activity_VerifyIfFeaturesAndOperationsExistsOnlyOnce As String
    Get
      Return _Activity_VerifyIfFeaturesAndOperationsExistsOnlyOnce
    End Get
  End Property

  Public ReadOnly Property Activity_VerifyThatAllOperationsAreDefinedCompletely As String
    Get
      Return _Activity_VerifyThatAllOperationsAreDefinedCompletely
    End Get
  End Property

  Public ReadOnly Property Activity_VerifyThatAllMSTStatementsAreDefinedCompletely As String
    Get
      Return _Activity_VerifyThatAllMSTStatementsAreDefinedCompletely
    End Get
  End Property

  ''' <summary>
  ''' A read-write auto-property, set in the constructor and changeable by any caller afterwards. It
  ''' has no explicit field, and its key spelling differs from the property name.
  ''' </summary>
  Public Property VerifyThatDISTStatementsAreComplete As String
  Public ReadOnly Property Reading_Funktionsmasskatalog As String
    Get
      Return _Reading_Funktionsmasskatalog
    End Get
  End Property

  Public ReadOnly Property Einlesen_Bereich As String
    Get
      Return _Einlesen_Bereich
    End Get
  End Property

  Public ReadOnly Property Writing_FunktionsmassFor As String
    Get
      Return _Writing_FunktionsmassFor
    End Get
  End Property

  ''' <summary>
  ''' Returns the protected _Ready field, loaded from Activity_Ready, the same key as Activity_Ready
  ''' uses.
  ''' </summary>
  Public ReadOnly Property Ready As String
    Get
      Return _Ready
    End Get
  End Property

  Public ReadOnly Property ReadingLicense As String
    Get
      Return _ReadingLicense
    End Get
  End Property

  ''' <summary>
  ''' Returns the text for the key Activity_ExportToCSVFile.
  ''' </summary>
  Public ReadOnly Property ExportInCSVDatei As String
    Get
      Return _ExportInCSVDatei
    End Get
  End Property

  Public ReadOnly Property Updating_ThePartProgram As String
    Get
      Return _Updating_ThePartProgram
    End Get
  End Property

  ''' <summary>
  ''' The two Fehler_ properties return texts whose keys match their own names.
  ''' </summary>
  Public ReadOnly Property Fehler_BeimEinlesenDesMessprogramms As String
    Get
      Return _Fehler_BeimEinlesenDesMessprogramms
    End Get
  End Property

  Public ReadOnly Property Fehler_DerVorgangWirdAbgebrochen As String
    Get
      Return _Fehler_DerVorgangWirdAbgebrochen
    End Get
  End Property

  ''' <summary>
  ''' Returns the text for the key Activity_AnalyzingCommands.
  ''' </summary>
  Public ReadOnly Property Analyzing_Commands As String
    Get
      Return _Analyzing_Commands
    End Get
  End Property

  Public ReadOnly Property Activity_ÜberprüfeFunktionsmasse As String
    Get
      Return _Activity_ÜberprüfeFunktionsmasse
    End Get
  End Property

  Public ReadOnly Property Activity_SucheAngehängteMessprogramme As String
    Get
      Return _Activity_SucheAngehängteMessprogramme
    End Get
  End Property

  Public ReadOnly Property Activity_LeseMessprogramme As String
    Get
      Return _Activity_LeseMessprogramme
    End Get
  End Property


  Public ReadOnly Property Activity_ErstelleListeMitElementenZumVergleich As String
    Get
      Return _Activity_ErstelleListeMitElementenZumVergleich
    End Get
  End Property


  Public ReadOnly Property Activity_LeseLizens As String
    Get
      Return _Activity_LeseLizens
    End Get
  End Property


  Public ReadOnly Property Activity_ESFMatchCAD As String
    Get
      Return _Activity_ESFMatchCAD
    End Get
  End Property

  Public ReadOnly Property Activity_UpdateESFFromCAD As String
    Get
      Return _Activity_UpdateESFFromCAD
    End Get
  End Property

  Public ReadOnly Property Activity_ImportBWMIppFileFromComment As String
    Get
      Return _Activity_ImportBWMIppFileFromComment
    End Get
  End Property

  Public ReadOnly Property Activity_ImportBWMIppFileWithMeasurementResults As String
    Get
      Return _Activity_ImportBWMIppFileWithMeasurementResults
    End Get
  End Property

  Public ReadOnly Property Activity_ExportMeasurementRoutineToBWMIppFile As String
    Get
      Return _Activity_ExportMeasurementRoutineToBWMIppFile
    End Get
  End Property

  Public ReadOnly Property Activity_ExportMeasurementRoutineToBWMIppDMSFile As String
    Get
      Return _Activity_ExportMeasurementRoutineToBWMIppDMSFile
    End Get
  End Property


  ''' <summary>
  ''' Returns the Activity_Of text, which is independent of Message_Of.
  ''' </summary>
  Public ReadOnly Property Activity_Of As String
    Get
      Return _Activity_Of
    End Get
  End Property

  Public ReadOnly Property Activity_SucheKandidatenZumLöschen As String
    Get
      Return _Activity_SucheKandidatenZumLöschen
    End Get
  End Property

  Public ReadOnly Property Activity_DerVorgangWurdeBeendet As String
    Get
      Return _Activity_DerVorgangWurdeBeendet
    End Get
  End Property


  Public ReadOnly Property Activity_UnterstützteElementeSuchen As String
    Get
      Return _Activity_UnterstützteElementeSuchen
    End Get
  End Property

  Public ReadOnly Property Activity_ErstelleListMitAnweisungenZumLöschen As String
    Get
      Return _Activity_ErstelleListMitAnweisungenZumLöschen
    End Get
  End Property

  Public ReadOnly Property Activity_DeleteAnweisungenFür As String
    Get
      Return _Activity_DeleteAnweisungenFür
    End Get
  End Property

  Public ReadOnly Property Activity_AnsichtAnzeigen As String
    Get
      Return _Activity_AnsichtAnzeigen
    End Get
  End Property


#End Region

#Region "Messagbox"

  ''' <summary>
  ''' The export success properties return pairs stored by the constructor. Show the _Message text
  ''' as the body and the _Caption text as the title of the same notice.
  ''' </summary>
  Public ReadOnly Property Messagbox_SuccessfullyExportedToXYZ_Message As String
    Get
      Return _Messagbox_SuccessfullyExportedToXYZ_Message
    End Get
  End Property

  ''' <summary>
  ''' Returns a message without a matching caption property.
  ''' </summary>
  Public ReadOnly Property Messagbox_FeatureWithPOPointIsAlreadyPresentInMR As String
    Get
      Return _Messagbox_FeatureWithPOPointIsAlreadyPresentInMR
    End Get
  End Property

  Public ReadOnly Property Messagbox_SuccessfullyExportedToXYZ_Caption As String
    Get
      Return _Messagbox_SuccessfullyExportedToXYZ_Caption
    End Get
  End Property

  Public ReadOnly Property Messagbox_SuccessfullyExportedToIXVIVANIpp_Message As String
    Get
      Return _Messagbox_SuccessfullyExportedToIXVIVANIpp_Message
    End Get
  End Property
  Public ReadOnly Property Messagbox_SuccessfullyExportedToIXVIVANIpp_Caption As String
    Get
      Return _Messagbox_SuccessfullyExportedToIXVIVANIpp_Caption
    End Get
  End Property

  Public ReadOnly Property Messagbox_SuccessfullyExportedToCoreView_Message As String
    Get
      Return _Messagbox_SuccessfullyExportedToCoreView_Message
    End Get
  End Property
  Public ReadOnly Property Messagbox_SuccessfullyExportedToCoreView_Caption As String
    Get
      Return _Messagbox_SuccessfullyExportedToCoreView_Caption
    End Get
  End Property

  Public ReadOnly Property Messagbox_SuccessfullyExportedToCSV_Message As String
    Get
      Return _Messagbox_SuccessfullyExportedToCSV_Message
    End Get
  End Property
  Public ReadOnly Property Messagbox_SuccessfullyExportedToCSV_Caption As String
    Get
      Return _Messagbox_SuccessfullyExportedToCSV_Caption
    End Get
  End Property

  Public ReadOnly Property Messagbox_SuccessfullyExportedToIP_Message As String
    Get
      Return _Messagbox_SuccessfullyExportedToIP_Message
    End Get
  End Property
  Public ReadOnly Property Messagbox_SuccessfullyExportedToIP_Caption As String
    Get
      Return _Messagbox_SuccessfullyExportedToIP_Caption
    End Get
  End Property


  ''' <summary>
  ''' Returns the caption shared by the four AddLeftFeatures message parts below.
  ''' </summary>
  Public ReadOnly Property Messagbox_AddLeftFeatures_Caption As String
    Get
      Return _Messagbox_AddLeftFeatures_Caption
    End Get
  End Property

  Public ReadOnly Property Messagbox_AddLeftFeatures_Message_LeftFeaturesFound As String
    Get
      Return _Messagbox_AddLeftFeatures_Message_LeftFeaturesFound
    End Get
  End Property
  Public ReadOnly Property Messagbox_AddLeftFeatures_Message_OperationGetCancelled As String
    Get
      Return _Messagbox_AddLeftFeatures_Message_OperationGetCancelled
    End Get
  End Property
  Public ReadOnly Property Messagbox_AddLeftFeatures_Message_TheFile As String
    Get
      Return _Messagbox_AddLeftFeatures_Message_TheFile
    End Get
  End Property
  Public ReadOnly Property Messagbox_AddLeftFeatures_Message_WithTheLeftFeaturesHasBeenCreated As String
    Get
      Return _Messagbox_AddLeftFeatures_Message_WithTheLeftFeaturesHasBeenCreated
    End Get
  End Property

  ''' <summary>
  ''' The COP notice has a message and a caption; the OPR notice that follows has only a message.
  ''' </summary>
  Public ReadOnly Property Messagbox_COPCommandIsMissing_Message As String
    Get
      Return _Messagbox_COPCommandIsMissing_Message
    End Get
  End Property
  Public ReadOnly Property Messagbox_COPCommandIsMissing_Caption As String
    Get
      Return _Messagbox_COPCommandIsMissing_Caption
    End Get
  End Property

  Public ReadOnly Property Messagbox_MissingReferencedFeatureOnOPR_Message As String
    Get
      Return _Messagbox_MissingReferencedFeatureOnOPR_Message
    End Get
  End Property

  ''' <summary>
  ''' Unlike the properties above, this getter calls Read_ResX with the stored language on every get
  ''' and caches nothing. Repeated reads repeat the lookup, and any exception from Read_ResX appears
  ''' at the point of access rather than during construction.
  ''' </summary>
  Public ReadOnly Property Message_EnterFilterName As String
    Get
      Return m_Res.Read_ResX(i_Language, "Message_EnterFilterName")
    End Get
  End Property
  ''' <summary>
  ''' Another on-demand lookup, read from the key of the same name as the property.
  ''' </summary>
  Public ReadOnly Property Message_EnterValidFilterName As String
    Get
      Return m_Res.Read_ResX(i_Language, "Message_EnterValidFilterName")
    End Get
  End Property
  Public ReadOnly Property Message_DefineFilterFirst As String
    Get
      Return m_Res.Read_ResX(i_Language, "Message_DefineFilterFirst")
    End Get
  End Property


  ''' <summary>
  ''' The key msgParameterMissingfor begins with a lowercase m, unlike the property name. It is
  ''' looked up on each get.
  ''' </summary>
  Public ReadOnly Property MsgParameterMissingfor As String
    Get
      Return m_Res.Read_ResX(i_Language, "msgParameterMissingfor")
    End Get
  End Property

  Public ReadOnly Property MsgToMeasureStandardpart As String
    Get
      Return m_Res.Read_ResX(i_Language, "MsgToMeasureStandardpart")
    End Get
  End Property
  ''' <summary>
  ''' Text1 and Text2 are two parts under the dotted key family msgMismatchInNumbersOfMSTParameters.
  ''' Each is looked up separately on every get.
  ''' </summary>
  Public ReadOnly Property MsgMismatchInNumbersOfMSTParameters_Text1 As String
    Get
      Return m_Res.Read_ResX(i_Language, "msgMismatchInNumbersOfMSTParameters.Text1")
    End Get
  End Property

  Public ReadOnly Property MsgMismatchInNumbersOfMSTParameters_Text2 As String
    Get
      Return m_Res.Read_ResX(i_Language, "msgMismatchInNumbersOfMSTParameters.Text2")
    End Get
  End Property

  Public ReadOnly Property MsgTheseParametersAreMissing As String
    Get
      Return m_Res.Read_ResX(i_Language, "MsgTheseParametersAreMissing")
    End Get
  End Property

  Public ReadOnly Property MsgPleaseAddParameterOrSelectAnotherStandardpart As String
    Get
      Return m_Res.Read_ResX(i_Language, "MsgPleaseAddParameterOrSelectAnotherStandardpart")
    End Get
  End Property

  ''' <summary>
  ''' A read-only auto-property. Its value comes from the key Error_FeatureExistsMoreThanOnce,
  ''' stored by the constructor in the hidden backing field.
  ''' </summary>
  Public ReadOnly Property Error_FeatureExistMoreThanOnce As String

  ''' <summary>
  ''' A read-only auto-property filled in the constructor from Error_StandardpartIsMissing.
  ''' </summary>
  Public ReadOnly Property Error_StandardpartIsMissing As String

  ''' <summary>
  ''' Looked up on every get, unlike the Error_ auto-properties around it.
  ''' </summary>
  Public ReadOnly Property Message_StandardpartDefinedByParameter As String
    Get
      Return m_Res.Read_ResX(i_Language, "Message_StandardpartDefinedByParameter")
    End Get
  End Property

  ''' <summary>
  ''' A read-only auto-property filled in the constructor from the key of the same name.
  ''' </summary>
  Public ReadOnly Property Error_FeatureCannotBeWritten As String

  ''' <summary>
  ''' Both auto-properties here are filled once in the constructor and cannot be set afterwards.
  ''' </summary>
  Public ReadOnly Property Caption_ErrorDuringImport As String
  Public ReadOnly Property Question_DoYouWantToContinue As String

  ''' <summary>
  ''' A read-only auto-property, filled in the constructor from the key
  ''' Activity_AutoInsertMovesFromCSVConverter.
  ''' </summary>
  Public ReadOnly Property Activity_AutoInsertMovesFromCSVConverter As String

#End Region


End Class
End Namespace
