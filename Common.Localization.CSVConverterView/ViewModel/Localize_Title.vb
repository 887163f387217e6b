' Provides localized window, panel, menu and dialog titles, plus save-dialog filter strings, for
' the converter's views. The constructor only stores the language. Each property calls
' m_Res.Read_ResX with that language and a fixed key on every read, so nothing is cached and
' repeated reads repeat the lookup. Several property names do not match the key they read, so the
' key string, not the property name, decides which resource entry appears. Some getters share a
' resource entry with a menu header, tooltip or display name, so editing that entry changes the
' text in both places.
Namespace ViewModel
    Public Class Localize_Title
        ''' <summary>
        ''' Set once in the constructor and used by every getter; the class offers no way to switch
        ''' language afterwards.
        ''' </summary>
        Private i_Language As String

        Sub New(ByVal SelectedLanguage As String)
            i_Language = SelectedLanguage

        End Sub
        '------------------------HEADER--------------------------
        Public ReadOnly Property Eigenschaften As String
            Get
                Return m_Res.Read_ResX(i_Language, "Eigenschaften.Title")
            End Get
        End Property
        ''' <summary>
        ''' Reads the title key of the dockable properties panel, not a key named Einstellungen.
        ''' </summary>
        Public ReadOnly Property Einstellungen As String
            Get
                Return m_Res.Read_ResX(i_Language, "DockableContent_Properties.Title")
            End Get
        End Property
        ''' <summary>
        ''' Reuses a display-name key rather than a dedicated title key.
        ''' </summary>
        Public ReadOnly Property Ausrichtungen As String
            Get
                Return m_Res.Read_ResX(i_Language, "Displayname_IsChangemanagerSupportEnabledFor_Alignments")
            End Get
        End Property
        ''' <summary>
        ''' Reads a .Header key instead of a .Title key.
        ''' </summary>
        Public ReadOnly Property LizenzInformationen As String
            Get
                Return m_Res.Read_ResX(i_Language, "LizenzInformationen.Header")
            End Get
        End Property
        ''' <summary>
        ''' Shares its text with the MenuItem_ViewMeasurementRoutine header key.
        ''' </summary>
        Public ReadOnly Property Messprogramm As String
            Get
                Return m_Res.Read_ResX(i_Language, "MenuItem_ViewMeasurementRoutine.Header")
            End Get
        End Property
        Public ReadOnly Property MeasuredFeatures As String
            Get
                Return m_Res.Read_ResX(i_Language, "MeasuredFeatures.Title")
            End Get
        End Property
        Public ReadOnly Property Normteil As String
            Get
                Return m_Res.Read_ResX(i_Language, "Normteil.Title")
            End Get
        End Property
        Public ReadOnly Property SelectStandardPart As String
            Get
                ' Returns the tooltip text of Button_StandardPart, so this title and that tooltip
                ' share one resource entry.
                Return m_Res.Read_ResX(i_Language, "Button_StandardPart.ToolTipText")
            End Get
        End Property
        Public ReadOnly Property EditExistingStandardPart As String
            Get
                Return m_Res.Read_ResX(i_Language, "EditExistingStandardPart.Title")
            End Get
        End Property
        Public ReadOnly Property AddNewStandardPart As String
            Get
                Return m_Res.Read_ResX(i_Language, "AddNewStandardPart.Title")
            End Get
        End Property
        ''' <summary>
        ''' Despite its name, this returns the title key of a save dialog for selecting a file.
        ''' Changing the tooltip text therefore means changing that shared entry.
        ''' </summary>
        Public ReadOnly Property F9_ToolTip As String
            Get
                Return m_Res.Read_ResX(i_Language, "SaveAsDialog_SelectFUMFile.Title")
            End Get
        End Property
        Public ReadOnly Property Normteile As String
            Get
                Return m_Res.Read_ResX(i_Language, "Normteile.Title")
            End Get
        End Property
        Public ReadOnly Property AuswahlPCDElement As String
            Get
                Return m_Res.Read_ResX(i_Language, "AuswahlPCDElement.Title")
            End Get
        End Property
        Public ReadOnly Property DocumentContent_InListenSortiert As String
            Get
                Return m_Res.Read_ResX(i_Language, "DocumentContent_InListenSortiert.Title")
            End Get
        End Property
        Public ReadOnly Property Dispatcher_Title As String
            Get
                ' Uses the MenuItem_Dispatcher header key, so the menu entry and this title share
                ' text.
                Return m_Res.Read_ResX(i_Language, "MenuItem_Dispatcher.Header")
            End Get
        End Property
        Public ReadOnly Property Kopfdaten As String
            Get
                Return m_Res.Read_ResX(i_Language, "Kopfdaten.Title")
            End Get
        End Property
        Public ReadOnly Property CSVDateiKopfdaten As String
            Get
                Return m_Res.Read_ResX(i_Language, "CSVDateiKopfdaten.Title")
            End Get
        End Property
        Public ReadOnly Property SaveAsDialog_IXVIVANIppDatei_Title As String
            Get
                Return m_Res.Read_ResX(i_Language, "SaveAsDialog_IXVIVANIppDatei.Title")
            End Get
        End Property
        Public ReadOnly Property SaveAsDialog_IXVIVANIppDatei_Filter As String
            Get
                ' The filter string is returned exactly as stored. Nothing here checks its format,
                ' so it must suit whichever dialog consumes it.
                Return m_Res.Read_ResX(i_Language, "SaveAsDialog_IXVIVANIppDatei.Filter")
            End Get
        End Property
        Public ReadOnly Property SaveAsDialog_DCA3Plus_Title As String
            Get
                ' The key repeats the SaveAsDialog_ prefix, and the resource entry must carry that
                ' exact name for the lookup to match.
                Return m_Res.Read_ResX(i_Language, "SaveAsDialog_SaveAsDialog_DCA3Plus.Title")
            End Get
        End Property
        Public ReadOnly Property SaveAsDialog_DCA3Plus_Filter As String
            Get
                Return m_Res.Read_ResX(i_Language, "SaveAsDialog_SaveAsDialog_DCA3Plus.Filter")
            End Get
        End Property
        Public ReadOnly Property SaveAsDialog_IXVIVANIppDMSDatei_Title As String
            Get
                Return m_Res.Read_ResX(i_Language, "SaveAsDialog_IXVIVANIppDMSDatei.Title")
            End Get
        End Property
        Public ReadOnly Property SaveAsDialog_IXVIVANIppDMSDatei_Filter As String
            Get
                Return m_Res.Read_ResX(i_Language, "SaveAsDialog_IXVIVANIppDMSDatei.Filter")
            End Get
        End Property
        Public ReadOnly Property CSVDateiUndefiniertesSet As String
            Get
                Return m_Res.Read_ResX(i_Language, "CSVDateiUndefiniertesSet.Title")
            End Get
        End Property
        Public ReadOnly Property LayoutDocument_MissingReferenceFeaturesOnOPR As String
            Get
                Return m_Res.Read_ResX(i_Language, "LayoutDocument_MissingReferenceFeaturesOnOPR.Title")
            End Get
        End Property
        Public ReadOnly Property Window_MissingReferenceFeaturesInOPRCommands As String
            Get
                Return m_Res.Read_ResX(i_Language, "Window_MissingReferenceFeaturesInOPRCommands.Title")
            End Get
        End Property
        Public ReadOnly Property SelectFileToPrint As String
            Get
                Return m_Res.Read_ResX(i_Language, "SelectFileToPrint.Title")
            End Get
        End Property
        Public ReadOnly Property ErrorAndWarnings As String
            Get
                Return m_Res.Read_ResX(i_Language, "ErrorAndWarnings.Title")
            End Get
        End Property
        ''' <summary>
        ''' This getter and the next one differ only in their key, each returning the title of a
        ''' dialog for opening a CSV file.
        ''' </summary>
        Public ReadOnly Property OpenCSVFile_DCA3 As String
            Get
                Return m_Res.Read_ResX(i_Language, "OpenCSVFile_DCA3.Title")
            End Get
        End Property
        Public ReadOnly Property OpenCSVFile_BMWIPP As String
            Get
                Return m_Res.Read_ResX(i_Language, "OpenCSVFile_BMWIPP.Title")
            End Get
        End Property
    End Class
End Namespace
