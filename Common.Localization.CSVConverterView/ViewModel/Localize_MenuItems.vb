' Supplies the translated captions for menu and context-menu entries, all looked up for the
' language code passed to the constructor. The constructor looks up four captions once and stores
' them in backing fields that start with built-in defaults. If one of those lookups fails, a
' message box reports it and the fields not yet filled keep their defaults. Most other properties
' call m_Res.Read_ResX with their own key each time they are read, so nothing is cached and a
' lookup error reaches whoever reads the property. Entries that lead to a dialog get "..."
' appended to the looked-up text. The only call order needed is to construct the instance with the
' language before reading any caption.
Namespace ViewModel
''' <summary>
''' Übersetzungen der Menüpunkte
''' </summary>
Public Class Localize_MenuItems
    ''' <summary>
    ''' Language code passed as the first argument to every Read_ResX call. Only the constructor
    ''' assigns it and no property exposes a setter for it, so captions in another language need a
    ''' new instance.
    ''' </summary>
    Dim i_Language As String

    ''' <summary>
    ''' Stores the language before any lookup, because the four eager lookups below and every later
    ''' property read use it. It then fills the cached captions in a fixed order: View, File,
    ''' Filter_Typ, SwapSymmetrie.
    ''' </summary>
    Public Sub New(SelectedLanguage As String)
        i_Language = SelectedLanguage
        ' All four lookups share one Try block, so a throw skips every lookup after it. Example:
        ' if the File lookup throws, _View_Header already holds its translation, while
        ' _File_Header, _Filter_Typ and _SwapSymmetrie_Header keep "File", "Typ" and "Swap
        ' Symmetry".
        Try
            ' This is the first lookup in the sequence. If it throws, all four cached captions
            ' keep their defaults, including "Ansicht" for the View menu.
            _View_Header = m_Res.Read_ResX(i_Language, "MenuItem_View.Header")
            _File_Header = m_Res.Read_ResX(i_Language, "MenuItem_File.Header")
            _Filter_Typ = m_Res.Read_ResX(i_Language, "Filter_Typ")
            ' This is the last eager lookup, so it is the caption most likely to stay at its
            ' default when any earlier lookup fails.
            _SwapSymmetrie_Header = m_Res.Read_ResX(i_Language, "MenuItem_SwapSymmetry.Header")
        Catch ex As Exception
            ' The exception is not rethrown, so construction completes and the caller gets an
            ' instance with partly default captions. This warning dialog, showing the exception
            ' text, is the only sign of the failure.
            System.Windows.MessageBox.Show(ex.Message, "Localize_MenuItems - Sub New()", vbOKOnly, vbExclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Menüpunkt "Swap Symmetry" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property SwapSymmetrie_Header() As String
        Get
            ' Returns the text cached by the constructor. Unlike most properties in this class, it
            ' never asks the resources again, so it keeps whatever the construction-time lookup or
            ' the default produced.
            Return _SwapSymmetrie_Header
        End Get
    End Property
    ''' <summary>
    ''' Fallback caption used when the constructor's lookups stop before reaching this key. It is
    ''' Protected, so a derived class can overwrite it.
    ''' </summary>
    Protected _SwapSymmetrie_Header As String = "Swap Symmetry"

    ''' <summary>
    ''' Menüpunkt "Datei" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property File_Header() As String
        Get
            ' Cached like SwapSymmetrie_Header, so reading it costs no lookup and cannot throw.
            Return _File_Header
        End Get
    End Property
    ''' <summary>
    ''' Keeps this default when the View lookup or the File lookup itself throws in the constructor.
    ''' </summary>
    Protected _File_Header As String = "File"

    ''' <summary>
    ''' Menüpunkt "Datei - Beenden" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property Beenden() As String
        Get
            ' Uncached: every read calls Read_ResX again with the stored language. No getter in
            ' this class catches exceptions, so a failing lookup here goes to the code reading the
            ' property, not to the constructor's message box.
            Return m_Res.Read_ResX(i_Language, "MenuItem_Beenden.Header")
        End Get
    End Property

    ''' <summary>
    ''' Übersetzung des Kontextmenüs
    ''' </summary>
    Public ReadOnly Property VerifyMarkedFeatures()
        Get
            ' Declared without an As clause, so by Visual Basic rules the property type is Object
            ' and the caption is returned as Object. The same holds for the other untyped
            ' properties in this class. The key has no "MenuItem_" prefix, so key strings must be
            ' matched exactly as written, not derived from a naming pattern.
            Return m_Res.Read_ResX(i_Language, "VerifyMarkedFeatures.Header")
        End Get
    End Property
    ''' <summary>
    ''' Übersetzung des Kontextmenüs
    ''' </summary>
    Public ReadOnly Property UseMarkedIndexOrder()
        Get
            ' Same lookup pattern as VerifyMarkedFeatures, with its own context-menu key.
            Return m_Res.Read_ResX(i_Language, "UseMarkedIndexOrder.Header")
        End Get
    End Property
    ''' <summary>
    ''' Übersetzung des Kontextmenüs
    ''' </summary>
    Public ReadOnly Property ReplaceMarkedFeatures()
        Get
            Return m_Res.Read_ResX(i_Language, "ReplaceMarkedFeatures.Header")
        End Get
    End Property
    ''' <summary>
    ''' Übersetzung des Kontextmenüs
    ''' </summary>
    Public ReadOnly Property VerifySelectedFeatures()
        Get
            Return m_Res.Read_ResX(i_Language, "VerifySelectedFeatures.Header")
        End Get
    End Property

    ''' <summary>
    ''' Unlike the dialog captions further down, no "..." is appended, so the text appears exactly
    ''' as the resource entry holds it.
    ''' </summary>
    Public ReadOnly Property Workplane_Header() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_Workplane.Header")
        End Get
    End Property

    ''' <summary>
    ''' Menüpunkt "Arbeitsebene hinzufügen" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property AddWorkplane_Header() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_AddWorkplane.Header")
        End Get
    End Property

    Public ReadOnly Property Labels_Header() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_Labels.Header")
        End Get

    End Property
    Public ReadOnly Property DeleteStructurLabels_Header() As String
        Get
            ' Each read is a separate lookup, so binding many of these captions costs one
            ' Read_ResX call per caption per read.
            Return m_Res.Read_ResX(i_Language, "MenuItem_DeleteStructurLabels.Header")
        End Get
    End Property

    Public ReadOnly Property Groups_Header() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_Groups.Header")
        End Get

    End Property
    Public ReadOnly Property AddGroups_Header() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_AddGroups.Header")
        End Get
    End Property
    Public ReadOnly Property DeleteGroups_Header() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_DeleteGroups.Header")
        End Get
    End Property
    ''' <summary>
    ''' Menüpunkt "Alle Gruppen aufklappen" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property ExpandAllGroups_Header() As String
        Get
            ' The key "MenuItem_ExpandGroups.Header" does not repeat the property name. When
            ' renaming resource entries, follow this key string rather than the property name; the
            ' same holds for the collapse caption below.
            Return m_Res.Read_ResX(i_Language, "MenuItem_ExpandGroups.Header")
        End Get
    End Property
    ''' <summary>
    ''' Menüpunkt "Alle Gruppen zuklappen" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property CollapseAllGroups_Header() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_CollapseGroups.Header")
        End Get
    End Property


    ''' <summary>
    ''' Menüpunkt "Datei öffnen" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property OpenFile_Header() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_OpenFile.Header")
        End Get
    End Property

    ''' <summary>
    ''' Menüpunkt "Dateiordner im Explorer öffnen" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property OpenFileFolder_Header() As String
        Get
            ' Uses the same uncached lookup as OpenFile_Header; the two captions come from
            ' separate keys.
            Return m_Res.Read_ResX(i_Language, "MenuItem_OpenFileFolder.Header")
        End Get
    End Property

    ''' <summary>
    ''' Menüpunkt "Import CSV file" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property ImportCSV_Header() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_ImportCSV.Header")
        End Get
    End Property

    ''' <summary>
    ''' Menüpunkt "Recent imported file" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property ImportRecent_Header() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_ImportRecent.Header")
        End Get
    End Property

    ''' <summary>
    ''' Untermenüpunkt "CSV" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property CSV_Header() As String
        Get
            ' Plain lookup with no suffix for the "CSV" submenu entry.
            Return m_Res.Read_ResX(i_Language, "MenuItem_CSV.Header")
        End Get
    End Property

    ''' <summary>
    ''' Menüpunkt "Import CSV file" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property ImportCSVDialog_Header() As String
        Get
            ' Reuses the key of ImportCSV_Header and only appends "...". Example: if that key
            ' yields "Import CSV", ImportCSV_Header returns "Import CSV" and this property returns
            ' "Import CSV...", so one resource change alters both captions.
            Return m_Res.Read_ResX(i_Language, "MenuItem_ImportCSV.Header") + "..."
        End Get
    End Property
    ''' <summary>
    ''' Menüpunkt "Import IPP DMS file" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property ImportIppDmsDialog_Header() As String
        Get
            ' The ellipsis is added here when the property is read, so the resource entry should
            ' hold the text without it; an entry that already ends in "..." would show six dots.
            Return m_Res.Read_ResX(i_Language, "MenuItem_ImportIppDmsDialog.Header") + "..."
        End Get
    End Property
    ''' <summary>
    ''' Übersetzung des Kontextmenüs
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property ImportINSDialog_Header() As String
        Get
            ' Appends "..." after the looked-up text, as the other dialog entries do.
            Return m_Res.Read_ResX(i_Language, "MenuItem_ImportINS.Header") + "..."
        End Get
    End Property

    ''' <summary>
    ''' Übersetzung des Kontextmenüs
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property ImportEBMDialog_Header() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_ImportEBM.Header") + "..."
        End Get
    End Property

    ''' <summary>
    ''' Menüpunkt "Import CSVfile from comment" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property ImportImbeddedCSVFileFromComment_Header() As String
        Get
            ' The key ("MenuItem_ImportCSVFileFromComment") differs from the property name, which
            ' spells "Imbedded". Renaming either one does not change the other.
            Return m_Res.Read_ResX(i_Language, "MenuItem_ImportCSVFileFromComment.Header")
        End Get
    End Property
    ''' <summary>
    ''' Menüpunkt "Import IPP DMS file from comment" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property ImportImbeddedIppDMSFileFromComment_Header() As String
        Get
            ' Same pattern as the CSV variant, and it also appends no ellipsis.
            Return m_Res.Read_ResX(i_Language, "MenuItem_ImportIppDMSFileFromComment.Header")
        End Get
    End Property

    ''' <summary>
    ''' Menüpunkt "Add left features to csv file" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property AddLeftFeaturesToCSVFile_Header() As String
        Get
            ' The key "MenuItem_AddLeftFeatures.Header" is shorter than the property name; the
            ' caption gets "..." appended.
            Return m_Res.Read_ResX(i_Language, "MenuItem_AddLeftFeatures.Header") + "..."
        End Get
    End Property

    ''' <summary>
    ''' Menüpunkt "Compare two csv files" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property CompareCSVFiles_Header() As String
        Get
            ' Reads "MenuItem_CompareTwoCSVFiles.Header", not a key named after the property, then
            ' appends "...".
            Return m_Res.Read_ResX(i_Language, "MenuItem_CompareTwoCSVFiles.Header") + "..."
        End Get
    End Property


    ''' <summary>
    ''' Übersetzung des Kontextmenüs
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property ReadPP_Header() As String
        Get
            ' Returns the looked-up text unchanged, with no ellipsis.
            Return m_Res.Read_ResX(i_Language, "MenuItem_ReadPP.Header")
        End Get
    End Property

    ''' <summary>
    ''' Übersetzung des Kontextmenüs
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property Dispatcher_Header() As String
        Get
            ' Appends "..." to the looked-up caption.
            Return m_Res.Read_ResX(i_Language, "MenuItem_Dispatcher.Header") + "..."
        End Get
    End Property

    ''' <summary>
    ''' Übersetzung des Kontextmenüs
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property ImportFUM_Header() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_ImportFUM.Header") + "..."
        End Get
    End Property
    ''' <summary>
    ''' Übersetzung des Kontextmenüs
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property ImportFunktionsmasskatalog_Header() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_ImportFunktionsmasskatalog.Header") + "..."
        End Get
    End Property

    ''' <summary>
    ''' Menüpunkt "Import XYZ file" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property ImportXYZFile_Header() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_ImportXYZFile.Header") + "..."
        End Get
    End Property

    ''' <summary>
    ''' Menüpunkt "Vergleichen" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property CompareFiles_Header() As String
        Get
            ' Returns the looked-up text with no suffix; the two compare captions that follow
            ' append "...".
            Return m_Res.Read_ResX(i_Language, "MenuItem_CompareFiles.Header")
        End Get
    End Property

    ''' <summary>
    ''' Menüpunkt "Zwei externe Dateien vergleichen" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property CompareTwoExternalFiles_Header() As String
        Get
            ' Each of the two compare-dialog captions reads its own key and appends "...".
            Return m_Res.Read_ResX(i_Language, "MenuItem_CompareTwoExternalFiles.Header") + "..."
        End Get
    End Property

    ''' <summary>
    ''' Menüpunkt "Externe mit interner Datei vergleichen" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property CompareExternalWithInternalFiles_Header() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_CompareExternalWithInternalFiles.Header") + "..."
        End Get
    End Property
    ''' <summary>
    ''' Menüpunkt "Internal" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property Internal_Header() As String
        Get
            ' Plain lookup with no suffix.
            Return m_Res.Read_ResX(i_Language, "MenuItem_Internal.Header")
        End Get
    End Property

    ''' <summary>
    ''' Übersetzung des Kontextmenüs
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property ImportBFCFile_Header() As String
        Get
            ' Appends "..." to the looked-up caption.
            Return m_Res.Read_ResX(i_Language, "MenuItem_ImportBFCFile.Header") + "..."
        End Get
    End Property

    ''' <summary>
    ''' Menüpunkt "ExportToIP" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property ExportToIP_Header() As String
        Get
            ' Returns its text without an ellipsis, while the "all" and "marked" export captions
            ' below append one.
            Return m_Res.Read_ResX(i_Language, "MenuItem_ExportToIP.Header")
        End Get
    End Property

    ''' <summary>
    ''' Übersetzung des Kontextmenüs
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property ExportToCoreView_Header() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_ExportToCoreView.Header")
        End Get
    End Property

    ''' <summary>
    ''' Menüpunkt "Alle als Datei exportieren" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property ExportAllToIP_Header() As String
        Get
            ' The "ToIP" and plain export variants read separate keys. ExportAllToIP_Header and
            ' ExportAll_Header can therefore differ in text even though both add "...".
            Return m_Res.Read_ResX(i_Language, "MenuItem_ExportAllToIP.Header") + "..."
        End Get
    End Property

    ''' <summary>
    ''' Übersetzung des Kontextmenüs
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property ExportAll_Header() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_ExportAll.Header") + "..."
        End Get
    End Property

    ''' <summary>
    ''' Menüpunkt "Alle markierten als Datei exportieren" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property ExportMarkedToIP_Header() As String
        Get
            ' Same split as the "all" pair: a separate key from ExportMarked_Header, with "..."
            ' appended to each.
            Return m_Res.Read_ResX(i_Language, "MenuItem_ExportMarkedToIP.Header") + "..."
        End Get
    End Property

    ''' <summary>
    ''' Übersetzung des Kontextmenüs
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property ExportMarked_Header() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_ExportMarked.Header") + "..."
        End Get
    End Property

    ''' <summary>
    ''' Menüpunkt "Export als FUM Datei" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property ExportToFUMFile_Header() As String
        Get
            ' Returns the looked-up text without "...", whereas the XYZ and IGS export captions
            ' that follow append it.
            Return m_Res.Read_ResX(i_Language, "MenuItem_ExportToFUMFile.Header")
        End Get
    End Property

    ''' <summary>
    ''' Menüpunkt "Export XYZ File" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property ExportToXYZFile_Header() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_ExportToXYZFile.Header") + "..."
        End Get
    End Property

    ''' <summary>
    ''' Menüpunkt "Export IGS File" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property ExportToIGSFile_Header() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_ExportToIGSFile.Header") + "..."
        End Get
    End Property

    ''' <summary>
    ''' Menüpunkt "Export CSV File" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property ExportToCSVFile_Header() As String
        Get
            ' Returns the CSV export caption exactly as looked up, with no ellipsis.
            Return m_Res.Read_ResX(i_Language, "MenuItem_ExportToCSVFile.Header")
        End Get
    End Property

    ''' <summary>
    ''' Übersetzung des Kontextmenüs
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property ExportToIXVIVANIpp_Header() As String
        Get
            ' Appends "..." to the looked-up text.
            Return m_Res.Read_ResX(i_Language, "MenuItem_ExportToIXVIVANIpp.Header") + "..."
        End Get
    End Property

    ''' <summary>
    ''' Übersetzung des Kontextmenüs
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property ExportToDCA3Plus_Header() As String
        Get
            ' String.Format with "{0}..." gives the same result as the concatenation used
            ' elsewhere: the looked-up text followed by three dots.
            Return String.Format("{0}...", m_Res.Read_ResX(i_Language, "MenuItem_ExportToDCA3Plus.Header"))
        End Get
    End Property

    ''' <summary>
    ''' Menüpunkt "Alles erweitern" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property ExpandAll_Header() As String
        Get
            ' Plain lookup. The expand/collapse-all pair reads keys separate from the
            ' group-specific expand/collapse captions above.
            Return m_Res.Read_ResX(i_Language, "MenuItem_ExpandAll.Header")
        End Get
    End Property

    ''' <summary>
    ''' Menüpunkt "Alles reduzieren" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property CollapseAll_Header() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_CollapseAll.Header")
        End Get
    End Property

    ''' <summary>
    ''' Menüpunkt "Markierungen löschen" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property UnmarkAll_Header() As String
        Get
            ' Each mark and unmark variant in this class reads its own key; none of them shares a
            ' resource entry.
            Return m_Res.Read_ResX(i_Language, "MenuItem_UnmarkAll.Header")
        End Get
    End Property
    ''' <summary>
    ''' Menüpunkt "Select marked" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property SelectMarked_Header() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_SelectMarked.Header")
        End Get
    End Property

    ''' <summary>
    ''' Übersetzung des Kontextmenüs
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property MenuItem_Entferne_Header() As String
        Get
            ' Here the "MenuItem_" prefix is part of the property name as well as the key.
            Return m_Res.Read_ResX(i_Language, "MenuItem_Entferne.Header")
        End Get
    End Property

    ''' <summary>
    ''' Übersetzung des Kontextmenüs
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property Mark_Header() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_Mark.Header")
        End Get
    End Property
    ''' <summary>
    ''' Menüpunkt "Alles markieren" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property MarkAll_Header() As String
        Get
            ' Plain lookup with no suffix.
            Return m_Res.Read_ResX(i_Language, "MenuItem_MarkAll.Header")
        End Get
    End Property

    ''' <summary>
    ''' Menüpunkt "Optisch" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property Optical_Header() As String
        Get
            ' The optical and tactile captions are separate lookups. Each read returns the text
            ' for the instance's language.
            Return m_Res.Read_ResX(i_Language, "MenuItem_Optical.Header")
        End Get
    End Property
    ''' <summary>
    ''' Menüpunkt "Taktil" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property Tactile_Header() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_Tactile.Header")
        End Get
    End Property

    ''' <summary>
    ''' Menüpunkt "Ausgewählte Markierungen löschen" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property UnmarkSelected_Header() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_UnmarkSelected.Header")
        End Get
    End Property
    ''' <summary>
    ''' Menüpunkt "Ausgewählte Features markieren" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property MarkSelected_Header() As String
        Get
            ' Plain lookup with no suffix.
            Return m_Res.Read_ResX(i_Language, "MenuItem_MarkSelected.Header")
        End Get
    End Property
    Public ReadOnly Property AssignNewStandardPart_Header() As String
        Get
            ' The property name says "Assign" but the key reads
            ' "MenuItem_CreateNewStandardPart.Header". Changing one does not change the other.
            Return m_Res.Read_ResX(i_Language, "MenuItem_CreateNewStandardPart.Header")
        End Get
    End Property
    Public ReadOnly Property CreateMeasurementRoutineWithSectionCutPlanes_Header() As String
        Get
            ' The key lacks the "MenuItem_" prefix but keeps ".Header".
            Return m_Res.Read_ResX(i_Language, "CreateMeasurementRoutineWithSectionCutPlanes.Header")
        End Get
    End Property

    Public ReadOnly Property AssignExistingStandardPart_Header() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_AssignExistingStandardPart.Header")
        End Get
    End Property
    ''' <summary>
    ''' Untyped, so the result is Object. The key starts with "Verify_", with an underscore the
    ''' property name does not have.
    ''' </summary>
    Public ReadOnly Property VerifySelectedFunktionsmasse_Header()
        Get
            Return m_Res.Read_ResX(i_Language, "Verify_SelectedFunktionsmasse.Header")
        End Get
    End Property
    Public ReadOnly Property VerifyMarkedFunktionsmasse_Header()
        Get
            ' Untyped and uncached, like its "selected" counterpart above.
            Return m_Res.Read_ResX(i_Language, "Verify_MarkedFunktionsmasse.Header")
        End Get

    End Property
    Public ReadOnly Property ToggleFunktionsmassArt_Header()
        Get
            ' Untyped, so the result is Object; its key has no "MenuItem_" prefix.
            Return m_Res.Read_ResX(i_Language, "ToggleFunktionsmassArt.Header")
        End Get
    End Property

    ''' <summary>
    ''' The ENUM_MERKMALART_ properties return Object and use keys equal to their own names, with no
    ''' ".Header" suffix. Each read is a fresh lookup in the instance language.
    ''' </summary>
    Public ReadOnly Property ENUM_MERKMALART_LAGE()
        Get
            Return m_Res.Read_ResX(i_Language, "ENUM_MERKMALART_LAGE")
        End Get
    End Property
    Public ReadOnly Property ENUM_MERKMALART_DISTANZ()
        Get
            Return m_Res.Read_ResX(i_Language, "ENUM_MERKMALART_DISTANZ")
        End Get
    End Property
    Public ReadOnly Property ENUM_MERKMALART_SYMMETRIE()
        Get
            Return m_Res.Read_ResX(i_Language, "ENUM_MERKMALART_SYMMETRIE")
        End Get
    End Property
    Public ReadOnly Property ENUM_MERKMALART_TMAX()
        Get
            Return m_Res.Read_ResX(i_Language, "ENUM_MERKMALART_TMAX")
        End Get
    End Property
    Public ReadOnly Property ENUM_MERKMALART_UNKNOWN()
        Get
            ' The UNKNOWN entry is looked up like the others, so its text also comes from the
            ' resources.
            Return m_Res.Read_ResX(i_Language, "ENUM_MERKMALART_UNKNOWN")
        End Get
    End Property

    ''' <summary>
    ''' The distance max and min entries use separate keys from ENUM_MERKMALART_DISTANZ.
    ''' </summary>
    Public ReadOnly Property ENUM_MERKMALART_DISTANZMAX()
        Get
            Return m_Res.Read_ResX(i_Language, "ENUM_MERKMALART_DISTANZMAX")
        End Get
    End Property
    Public ReadOnly Property ENUM_MERKMALART_DISTANZMIN()
        Get
            Return m_Res.Read_ResX(i_Language, "ENUM_MERKMALART_DISTANZMIN")
        End Get
    End Property
    ''' <summary>
    ''' The On and Off texts are two independent keys; the class itself does not choose between
    ''' them.
    ''' </summary>
    Public ReadOnly Property FzStrukturKz_On()
        Get
            Return m_Res.Read_ResX(i_Language, "FzStrukturKz_On")
        End Get
    End Property
    Public ReadOnly Property FzStrukturKz_Off()
        Get
            Return m_Res.Read_ResX(i_Language, "FzStrukturKz_Off")
        End Get
    End Property

    Public ReadOnly Property Filter_Typ()
        Get
            ' Returns the field filled by the constructor. Because the property has no As clause,
            ' the String field is returned as Object.
            Return _Filter_Typ
        End Get
    End Property
    ''' <summary>
    ''' Default used when the constructor stops before the Filter_Typ lookup, that is, when the View
    ''' or File lookup throws or this lookup itself throws.
    ''' </summary>
    Protected _Filter_Typ As String = "Typ"
    ''' <summary>
    ''' Menüpunkt "Gruppe Auswählen" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property GroupSelected_Header() As String
        Get
            ' Appends "..." to the looked-up group-selection caption.
            Return m_Res.Read_ResX(i_Language, "MenuItem_GroupSelected.Header") + "..."
        End Get
    End Property
    ''' <summary>
    ''' Menüpunkt "Markierungen in der ausgewählten Gruppe löschen" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property UnmarkCurrentGroup_Header() As String
        Get
            ' Each read is a fresh lookup, like the other group captions.
            Return m_Res.Read_ResX(i_Language, "MenuItem_UnmarkCurrentGroup.Header")
        End Get
    End Property
    ''' <summary>
    ''' Menüpunkt "Markiere in der ausgewählte Gruppe" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property MarkCurrentGroup_Header() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_MarkCurrentGroup.Header")
        End Get
    End Property
    ''' <summary>
    ''' Menüpunkt "Gruppe verwenden" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property UseGroup_Header() As String
        Get
            ' The key "UseGroup_Header.Header" contains "Header" twice; it must match the resource
            ' entry exactly.
            Return m_Res.Read_ResX(i_Language, "UseGroup_Header.Header")
        End Get
    End Property
    ''' <summary>
    ''' Menüpunkt "Markiere exklusive aktuelle Gruppenfeatures" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property MarkCurrentGroupExclusive_Header() As String
        Get
            ' The key has no "MenuItem_" prefix.
            Return m_Res.Read_ResX(i_Language, "MarkCurrentGroupExclusive.Header")
        End Get
    End Property

    ''' <summary>
    ''' This is the only caption with a setter, so the View menu text can be replaced after
    ''' construction. Later reads return the stored value instead of a looked-up one.
    ''' </summary>
    Public Property View_Header() As String
        Get
            Return _View_Header
        End Get
        Set(value As String)
            ' The setter only stores the value and raises no event itself, so anything that
            ' already read the caption keeps its old text until it reads the property again.
            _View_Header = value
        End Set
    End Property
    ''' <summary>
    ''' Private, unlike the three Protected backing fields, so a derived class can change it only
    ''' through the public setter.
    ''' </summary>
    Private _View_Header As String = "Ansicht"

    Public ReadOnly Property Settings_Header() As String
        Get
            ' Plain lookup without an ellipsis; the three file-chooser captions below append
            ' "...".
            Return m_Res.Read_ResX(i_Language, "MenuItem_Settings.Header")
        End Get
    End Property

    ''' <summary>
    ''' Menüpunkt "IPD-Datei wählen" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property IPDFile_Header() As String
        Get
            ' The IPD, probe and standard-part file captions each append "..." at read time.
            Return m_Res.Read_ResX(i_Language, "MenuItem_IPDFile.Header") + "..."
        End Get
    End Property
    ''' <summary>
    ''' Menüpunkt "Tastereinstellungs-Datei wählen" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property ProbeFile_Header() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_ProbeFile.Header") + "..."
        End Get
    End Property
    ''' <summary>
    ''' Menüpunkt "Messnormal-Datei wählen" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property StandardpartFile_Header() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_StandardpartFile.Header") + "..."
        End Get
    End Property
    ''' <summary>
    ''' Menüpunkt "Sprache" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property Language_Header() As String
        Get
            ' Plain lookup with no suffix.
            Return m_Res.Read_ResX(i_Language, "MenuItem_Language.Header")
        End Get
    End Property

    ''' <summary>
    ''' Menüpunkt "Deutsch" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property German() As String
        Get
            ' The language names are themselves looked up with the instance language, so each name
            ' appears in the currently selected language, not in its own.
            Return m_Res.Read_ResX(i_Language, "MenuItem_German.Header")
        End Get
    End Property
    ''' <summary>
    ''' Menüpunkt "Englisch" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property English() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_English.Header")
        End Get
    End Property
    ''' <summary>
    ''' Menüpunkt "Tschechisch" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property Czech() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_Czech.Header")
        End Get
    End Property

    ''' <summary>
    ''' The properties from here to MenuItem_ViewSortedLists all do uncached lookups; only
    ''' MenuItem_SaveCMStatus adds "...".
    ''' </summary>
    Public ReadOnly Property MenuItem_FilterLayerBits() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_FilterLayerBits.Header")
        End Get
    End Property
    Public ReadOnly Property MenuItem_SectionCutPlanes() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_SectionCutPlanes.Header")
        End Get
    End Property
    Public ReadOnly Property MenuItem_ProductStructure() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_ProductStructure.Header")
        End Get
    End Property
    Public ReadOnly Property MenuItem_ViewESFs() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_ViewESFs.Header")
        End Get
    End Property
    Public ReadOnly Property MenuItem_ViewMeasurementRoutine() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_ViewMeasurementRoutine.Header")
        End Get
    End Property
    Public ReadOnly Property MenuItem_Logfile() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_Logfile.Header")
        End Get
    End Property
    Public ReadOnly Property MenuItem_ApplicationFolder() As String
        Get
            ' Reads "MenuItem_OpenApplicationFolder.Header", a key that differs from the property
            ' name.
            Return m_Res.Read_ResX(i_Language, "MenuItem_OpenApplicationFolder.Header")
        End Get
    End Property
    Public ReadOnly Property MenuItem_LicenseInfo() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_LicenseInfo.Header")
        End Get
    End Property
    Public ReadOnly Property MenuItem_SaveCMStatus() As String
        Get
            ' The only property in this group that appends "...".
            Return m_Res.Read_ResX(i_Language, "MenuItem_SaveCMStatus.Header") + "..."
        End Get
    End Property
    Public ReadOnly Property MenuItem_ViewSortedLists() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_ViewSortedLists.Header")
        End Get
    End Property
    Public ReadOnly Property MenuItem_SelectFeatureinDatagrid() As String
        Get
            ' Returns this fixed text without calling Read_ResX, so it is the same for every
            ' language and no resource entry changes it.
            Return "MenuItem_SelectFeatureinDatagrid"
        End Get
    End Property
    ''' <summary>
    ''' Menüpunkt Kommentare übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property Comments_Header() As String
        Get
            ' Plain lookup with no suffix.
            Return m_Res.Read_ResX(i_Language, "MenuItem_Comments.Header")
        End Get
    End Property

    ''' <summary>
    ''' Menüpunkt "Messprogramm anzeigen" übersetzen
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property MessprogrammAnzeigen_Header() As String
        Get
            Return m_Res.Read_ResX(i_Language, "MenuItem_MessprogrammAnzeigen.Header")
        End Get
    End Property
    Public ReadOnly Property CommentsFullDisplayOn_Header() As String
        Get
            ' The key ends in uppercase "ON" while the Off key below uses "Off"; each spelling
            ' must match its resource entry exactly.
            Return m_Res.Read_ResX(i_Language, "MenuItem_CommentsFullDisplayON.Header")
        End Get
    End Property
    Public ReadOnly Property CommentsFullDisplayOff_Header() As String
        Get
            ' Counterpart of the On caption above, read from its own key on every access.
            Return m_Res.Read_ResX(i_Language, "MenuItem_CommentsFullDisplayOff.Header")
        End Get
    End Property

End Class
End Namespace
