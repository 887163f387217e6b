' Holds the caption and message text for the converter's dialogs, read through m_Res.Read_ResX for
' one language that is fixed at construction. The constructor fills most pairs once, into
' LocalizedMessageBox objects that the property initializers have already created. These texts
' therefore follow the language passed in, and a language change needs a new instance.
' DeleteMarkedFeatures is the exception: it re-reads its pair on each access, using the stored
' language. Callers receive shared objects whose Message and Caption stay writable, so a change
' made by one caller is seen by every other caller.
Imports System.ComponentModel

Namespace ViewModel
    Public Class Localize_MessageBox
        ''' <summary>
        ''' Kept for DeleteMarkedFeatures, which reads its texts after construction rather than in
        ''' the constructor.
        ''' </summary>
        Private i_Language As String

        Sub New(ByVal SelectedLanguage As String)
            i_Language = SelectedLanguage
            'Defsets
            _MTALicenseIsMissing.Message = m_Res.Read_ResX(i_Language, "MTALicenseIsMissing.Message")
            _MTALicenseIsMissing.Caption = m_Res.Read_ResX(i_Language, "MTALicenseIsMissing.Caption")

            _IXVIVANLicenseIsMissing.Message = m_Res.Read_ResX(i_Language, "IXVIVANLicenseIsMissing.Message")
            _IXVIVANLicenseIsMissing.Caption = m_Res.Read_ResX(i_Language, "IXVIVANLicenseIsMissing.Caption")

            _CloseApplication.Message = m_Res.Read_ResX(i_Language, "CloseApplication.Message")
            _CloseApplication.Caption = m_Res.Read_ResX(i_Language, "CloseApplication.Caption")

            ' Unlike the neighbouring pairs, these keys carry a MessageBox. prefix, so the
            ' property name does not match the resource key.
            _ApplicationWillRestart.Message = m_Res.Read_ResX(i_Language, "MessageBox.ApplicationWillRestart.Message")
            _ApplicationWillRestart.Caption = m_Res.Read_ResX(i_Language, "MessageBox.ApplicationWillRestart.Caption")

            _ApplicationIsRunningAlready.Message = m_Res.Read_ResX(i_Language, "ApplicationIsRunningAlready.Message")
            _ApplicationIsRunningAlready.Caption = m_Res.Read_ResX(i_Language, "ApplicationIsRunningAlready.Caption")

            _PCDMISMussGestartetWerden.Message = m_Res.Read_ResX(i_Language, "PCDMISMussGestartetWerden.Message")
            _PCDMISMussGestartetWerden.Caption = m_Res.Read_ResX(i_Language, "PCDMISMussGestartetWerden.Caption")

            _DefaultStandardPartFileAsWritten.Message = m_Res.Read_ResX(i_Language, "DefaultStandardPartFileAsWritten.Message")
            _DefaultStandardPartFileAsWritten.Caption = m_Res.Read_ResX(i_Language, "DefaultStandardPartFileAsWritten.Caption")

            _DefaultStandardPartFileUpdate.Message = m_Res.Read_ResX(i_Language, "DefaultStandardPartFileUpdate.Message")
            _DefaultStandardPartFileUpdate.Caption = m_Res.Read_ResX(i_Language, "DefaultStandardPartFileUpdate.Caption")

            'CSVConverter
            _ExportToCSV.Message = m_Res.Read_ResX(i_Language, "SuccessfullyExportedToCSV.Message")
            ' The ExportToCSV property reads keys named SuccessfullyExportedToCSV, not
            ' ExportToCSV.
            _ExportToCSV.Caption = m_Res.Read_ResX(i_Language, "SuccessfullyExportedToCSV.Caption")

            ' Only the message is read for this entry, so its Caption stays Nothing.
            _SelectedFileDoesNotMatchGenericSpecifications.Message = m_Res.Read_ResX(i_Language, "SelectedFileDoesNotMatchGenericSpecifications.Message")
            ' These assignments go through the public properties instead of the backing fields.
            ' Both refer to the same object, so the effect is identical.
            TasterDialogIstOffen.Message = m_Res.Read_ResX(i_Language, "TasterDialogIstOffen.Message")
            TasterDialogIstOffen.Caption = m_Res.Read_ResX(i_Language, "TasterDialogIstOffen.Caption")
            MessprogrammWurdeGeöffnet.Message = m_Res.Read_ResX(i_Language, "MessprogrammWurdeGeöffnet.Message")
            MessprogrammWurdeGeöffnet.Caption = m_Res.Read_ResX(i_Language, "MessprogrammWurdeGeöffnet.Caption")

            ProductStructureFileIsMissing.Message = m_Res.Read_ResX(i_Language, "ProductStructureFileIsMissing.Message")
            ProductStructureFileIsMissing.Caption = m_Res.Read_ResX(i_Language, "ProductStructureFileIsMissing.Caption")

            ' CSVFileHeaderWasWritten has no initializer, so it is created here. Its message key
            ' does not follow the Name.Message pattern used above.
            _CSVFileHeaderWasWritten = New LocalizedMessageBox With {
                .Caption = m_Res.Read_ResX(i_Language, "Messagebox_WriteCSVFile.Caption"),
                .Message = m_Res.Read_ResX(i_Language, "Messagebox_TELRILIN_CSVFILEHEADER_GROUP")}
        End Sub
        Public ReadOnly Property MessprogrammWurdeGeöffnet As LocalizedMessageBox = New LocalizedMessageBox
        Public ReadOnly Property TasterDialogIstOffen As LocalizedMessageBox = New LocalizedMessageBox
        Public ReadOnly Property ProductStructureFileIsMissing As LocalizedMessageBox = New LocalizedMessageBox
        Public ReadOnly Property SelectedFileDoesNotMatchGenericSpecifications As LocalizedMessageBox = New LocalizedMessageBox

        Public ReadOnly Property MTALicenseIsMissing As LocalizedMessageBox = New LocalizedMessageBox
        Public ReadOnly Property ExportToCSV As LocalizedMessageBox = New LocalizedMessageBox
        ''' <summary>
        ''' Stays Nothing until the constructor assigns it.
        ''' </summary>
        Public ReadOnly Property CSVFileHeaderWasWritten As LocalizedMessageBox

        Public ReadOnly Property IXVIVANLicenseIsMissing As LocalizedMessageBox = New LocalizedMessageBox

        ''' <summary>
        ''' Plain holder of one dialog's text pair. It raises no change notifications, so bound
        ''' views do not pick up later edits to Message or Caption.
        ''' </summary>
        Public Class LocalizedMessageBox

            Public Property Message As String
            Public Property Caption As String

        End Class

        Public ReadOnly Property CloseApplication As LocalizedMessageBox = New LocalizedMessageBox

        Public ReadOnly Property ApplicationWillRestart As LocalizedMessageBox = New LocalizedMessageBox

        Public ReadOnly Property DefaultStandardPartFileAsWritten As LocalizedMessageBox = New LocalizedMessageBox

        Public ReadOnly Property DefaultStandardPartFileUpdate As LocalizedMessageBox = New LocalizedMessageBox

        Public ReadOnly Property ApplicationIsRunningAlready As LocalizedMessageBox = New LocalizedMessageBox

        Public ReadOnly Property PCDMISMussGestartetWerden As LocalizedMessageBox = New LocalizedMessageBox

        ''' <summary>
        ''' Created once; the getter below refills and returns this same instance every time.
        ''' </summary>
        Private _DeleteMarkedFeatures As New LocalizedMessageBox
        Public ReadOnly Property DeleteMarkedFeatures As LocalizedMessageBox
            Get
                ' Re-read on every Get, so each access costs two resource lookups and overwrites
                ' any text a caller set on the returned object.
                _DeleteMarkedFeatures.Message = m_Res.Read_ResX(i_Language, "DeleteMarkedFeatures.Message")
                _DeleteMarkedFeatures.Caption = m_Res.Read_ResX(i_Language, "DeleteMarkedFeatures.Caption")
                Return _DeleteMarkedFeatures
            End Get
        End Property

    End Class
End Namespace
