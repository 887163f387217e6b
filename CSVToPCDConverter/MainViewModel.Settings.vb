Imports System.Windows.Input
Imports AvalonDock.Presentation.RelayCommand
Imports Common.ProcessINSFile.ProcessINSFile
Imports CSVConverter.DataAccessFromXMLFile
Imports Forms = System.Windows.Forms

''' <summary>
''' The converter settings (006 oCSVSettings): read at start through 020's XMLSettingsReader, edited in
''' the settings dialog, saved through 020's XMLSettingsWriter.
''' </summary>
Partial Public Class MainViewModel

    ''' <summary>
    ''' When the reader returns no settings this stays Nothing, and the settings commands below stay
    ''' disabled.
    ''' </summary>
    Public Property CSVSettings As oCSVSettings

    ''' <summary>
    ''' This runs from the constructor before Localize is built. No settings, or an empty
    ''' SelectedLanguage, leaves Language at its default "gb".
    ''' </summary>
    Private Sub ReadConverterSettings()
        CSVSettings = New XMLSettingsReader().GetSettings()
        If Not String.IsNullOrEmpty(CSVSettings?.SelectedLanguage) Then Language = CSVSettings.SelectedLanguage
    End Sub

    ''' <summary>
    ''' CSVSettings must already be set. The whole settings object is written, so any other unsaved
    ''' edits on it are saved as well.
    ''' </summary>
    Private Sub SaveLanguageInSettings()
        CSVSettings.SelectedLanguage = Language
        SaveConverterSettings()
    End Sub

    ''' <summary>
    ''' It returns the writer's result; the callers in this class ignore it.
    ''' </summary>
    Public Function SaveConverterSettings() As Boolean
        Return New XMLSettingsWriter().SaveSettings(CSVSettings)
    End Function

    Private _Command_OpenSettings As RelayCommand(Of Object)
    ''' <summary>
    ''' The settings dialog: a property grid on the converter settings; OK saves them, Cancel puts
    ''' the saved values back into them.
    ''' </summary>
    Public ReadOnly Property Command_OpenSettings As ICommand
        Get
            If _Command_OpenSettings Is Nothing Then
                ' The dialog is built in code each time. The PropertyGrid edits CSVSettings
                ' itself, so changes are live before OK is pressed, and Cancel must undo them.
                _Command_OpenSettings = New RelayCommand(Of Object)(Sub(p)
                                                                        Using dialog As New Forms.Form With {.Text = Localize.Title.Einstellungen, .Width = 600, .Height = 700, .StartPosition = Forms.FormStartPosition.CenterParent}
                                                                            Dim grid As New Forms.PropertyGrid With {.SelectedObject = CSVSettings, .Dock = Forms.DockStyle.Fill}
                                                                            Dim buttons As New Forms.FlowLayoutPanel With {.Dock = Forms.DockStyle.Bottom, .FlowDirection = Forms.FlowDirection.RightToLeft, .AutoSize = True}
                                                                            Dim cancel As New Forms.Button With {.Text = Localize.Buttons.Cancel, .DialogResult = Forms.DialogResult.Cancel}
                                                                            Dim ok As New Forms.Button With {.Text = Localize.Buttons.Ok, .DialogResult = Forms.DialogResult.OK}
                                                                            ' With RightToLeft flow the first control added sits
                                                                            ' rightmost, so Cancel ends up at the right edge
                                                                            ' with OK to its left.
                                                                            buttons.Controls.AddRange({cancel, ok})
                                                                            ' The Fill control is added before the bottom-docked
                                                                            ' panel. Windows Forms docks from the back of the
                                                                            ' z-order, so the panel takes its strip first and
                                                                            ' the grid fills what remains.
                                                                            dialog.Controls.Add(grid)
                                                                            dialog.Controls.Add(buttons)
                                                                            ' Enter triggers OK and Esc triggers Cancel. Each
                                                                            ' button's DialogResult closes the modal dialog with
                                                                            ' that result.
                                                                            dialog.AcceptButton = ok
                                                                            dialog.CancelButton = cancel

                                                                            ' Closing the window by its title bar also returns
                                                                            ' Cancel, so it too restores the saved values.
                                                                            If dialog.ShowDialog() = Forms.DialogResult.OK Then
                                                                                SaveConverterSettings()
                                                                            Else
                                                                                ' The open inspection file holds this same object: the saved values go back into it.
                                                                                Dim saved As oCSVSettings = New XMLSettingsReader().GetSettings()
                                                                                ' Only public writable properties are copied, each
                                                                                ' taking the value just read back from the file.
                                                                                ' Read-only properties are left as they are.
                                                                                For Each prop In GetType(oCSVSettings).GetProperties().Where(Function(pi) pi.CanWrite)
                                                                                    prop.SetValue(CSVSettings, prop.GetValue(saved))
                                                                                Next
                                                                            End If
                                                                        End Using
                                                                    End Sub,
                                                                    Function() CSVSettings IsNot Nothing AndAlso Not IsBusy)
            End If
            Return _Command_OpenSettings
        End Get
    End Property

    Private _Command_SelectIPDFile As RelayCommand(Of Object)
    ''' <summary>
    ''' Chooses the IPD file (007's auto-feature defaults) and saves it in the settings.
    ''' </summary>
    Public ReadOnly Property Command_SelectIPDFile As ICommand
        Get
            If _Command_SelectIPDFile Is Nothing Then
                _Command_SelectIPDFile = New RelayCommand(Of Object)(Sub(p)
                                                                         ' The dialog opens on the current IPDFileName, and
                                                                         ' the filter offers .ipd files and all files.
                                                                         Dim dialog As New Microsoft.Win32.OpenFileDialog With {.Title = Localize.MenuItems.IPDFile_Header, .Filter = "IPD|*.ipd|*.*|*.*", .FileName = CSVSettings.IPDFileName}
                                                                         ' ShowDialog returns a nullable Boolean, so
                                                                         ' comparing with True treats Cancel and Nothing
                                                                         ' alike and leaves the settings untouched.
                                                                         If dialog.ShowDialog() = True Then
                                                                             ' The choice is saved to the settings file at once.
                                                                             ' WriteToPP reads the IPD file named here on each
                                                                             ' run.
                                                                             CSVSettings.IPDFileName = dialog.FileName
                                                                             SaveConverterSettings()
                                                                         End If
                                                                     End Sub,
                                                                     Function() CSVSettings IsNot Nothing AndAlso Not IsBusy)
            End If
            Return _Command_SelectIPDFile
        End Get
    End Property

End Class
