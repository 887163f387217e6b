' Reads and writes PC-DMIS-style settings for a chosen program version, using registry values for
' versions before 2022 and four JSON setting files from 2022 on. ClsSettingsHandler gets the
' version from the ClsPCDInfo passed to its constructor, points the shared file names at that
' version's folders and, for 2022 or later, empties the shared lists so they reload from the new
' files. Lookups fill the shared lists from disk on first use and search them by a key built from
' section and entry. Writes either change a cached Setting in place and mark its list as updated,
' or send a copied setting to the writer, then start an asynchronous save. ClsSettings gives the
' writer a copy it can change without touching the default entry.
Imports System.IO
Imports System.Xml.Serialization
Imports System.Windows
Imports Microsoft.Win32
Imports Newtonsoft.Json

Imports PcdmisSettings

Namespace PcdmisSettingsWrapped
    ''' <summary>
    ''' Works on the lists, update flags, file names and save methods of ClsPcdmisSettingsBase, so
    ''' every handler instance reads and changes the same cached settings.
    ''' </summary>
    Public Class ClsSettingsHandler
        Inherits ClsPcdmisSettingsBase   '  Class inherits all Properties and methods from base class
        ''' <summary>
        ''' Used in the titles of the warning boxes shown when a method catches an exception.
        ''' </summary>
        Private Const ConstClassName As String = "ClsSettingsHandler"

        Private Const companyName As String = "Hexagon"
        Private Const applicationName As String = "PC-DMIS"
        ''' <summary>
        ''' Registry paths built from the two name constants, giving
        ''' "SOFTWARE\WOW6432Node\&lt;company&gt;\&lt;application&gt;\" for the local machine and
        ''' "SOFTWARE\&lt;company&gt;\&lt;application&gt;\" for the current user.
        ''' </summary>
        Friend Const pcdmisRegistryKeyFromLocalMachine = "SOFTWARE\WOW6432Node\" & companyName & "\" & applicationName & "\"
        Friend Const pcdmisRegistryKeyFromCurrentUser = "SOFTWARE\" & companyName & "\" & applicationName & "\"
        ''' <summary>
        ''' Set from the first four characters of the version string in the constructor. Below 2022
        ''' it selects the registry paths in GetValue and SetValue, otherwise the JSON files; if
        ''' parsing fails it stays 0 and the registry paths are used.
        ''' </summary>
        Private ReadOnly versionYear As Integer

        '  Fields
        Private ReadOnly _reader As New PcdmisSettings.PcdmisSettingsReader
        Private ReadOnly _writer As New PcdmisSettings.PcdmisSettingsWriter
        Private ReadOnly PCDInfo As ClsPCDInfo
        ''' <summary>
        ''' Category codes passed as settingCategory to GetValue and SetValue; LICENSE is handled
        ''' only on the JSON path.
        ''' </summary>
        Public Const CURRENT_USER = 1
        Public Const LOCAL_MACHINE = 2
        Public Const LICENSE = 3

        ''' <summary>
        ''' Private so that no instance is made without a ClsPCDInfo, which the version checks and
        ''' registry paths depend on.
        ''' </summary>
        Private Sub New()
            MyBase.New()
        End Sub
        Public Sub New(_PcdInfo As ClsPCDInfo)
            ' Any failure below, such as a version string shorter than four characters or not
            ' numeric at the start, is shown as a warning; versionYear then stays 0 and the file
            ' names are not changed.
            Dim sCurrentFunctionName As String = String.Format("{0} - Sub New()", ConstClassName)
            Try
                Me.PCDInfo = _PcdInfo
                Dim versionString As String = Me.PCDInfo.PcdVersionString
                ' For example "2023.1" gives 2023, while the whole string "2023.1" is used for the
                ' folder names below.
                versionYear = Integer.Parse(versionString.Substring(0, 4))
                ' SaveUpdatedSettings is called while the old lists and old file names are still
                ' in place. Emptying the lists afterwards makes the Get...SettingObj loaders
                ' reread from the files named below on their next call.
                If versionYear >= 2022 Then
                    'These methods can not be moved to the setter of ClsPcdmisSettingsBase.PcdmisSettingsManager 
                    'because the Setter will be called before the Filename determined from ProductVersion
                    'Therefore they have to be called in this constructor, which gets the PcdmisSettingsManager class and its filename
                    'Therefore calling from constructor I know that the file names are well known beforehand
                    'Previous code does not consider the PCDInfo / pcdversion therefore the file is read when the class is instantiated
                    ClsPcdmisSettingsBase.SaveUpdatedSettings()
                    ClsPcdmisSettingsBase.userSettingsList?.Clear()
                    ClsPcdmisSettingsBase.systemSettingsList?.Clear()
                    ClsPcdmisSettingsBase.defaultSettingsList?.Clear()
                End If
                ' Machine-wide files go under CommonApplicationData and the user file under
                ' LocalApplicationData, each in a folder named by the full version string, e.g.
                ' ...\2023.1\SystemSettings.json. The names are set for every version, including
                ' those that use the registry.
                PcdmisSettingsManager.SystemSettingFileName = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) _
                    & "\Hexagon\PC-DMIS\" & versionString & "\SystemSettings.json"
                PcdmisSettingsManager.UserSettingFileName = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) _
                    & "\Hexagon\PC-DMIS\" & versionString & "\UserSettings.json"
                PcdmisSettingsManager.DefaultSettingFileName = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) _
                    & "\Hexagon\PC-DMIS\" & versionString & "\DefaultSettings.json"
                PcdmisSettingsManager.LicenseFileName = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) _
                    & "\Hexagon\PC-DMIS\" & versionString & "\License.json"
            Catch ex As Exception
                MessageBox.Show(ex.Message, sCurrentFunctionName, MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
        End Sub
        ''' <summary>
        ''' These four properties return the shared file names set by the constructor.
        ''' </summary>
        Public ReadOnly Property FileName_SystemSetting() As String
            Get
                Return PcdmisSettingsManager.SystemSettingFileName
            End Get
        End Property
        Public ReadOnly Property FileName_UserSetting() As String
            Get
                Return PcdmisSettingsManager.UserSettingFileName
            End Get
        End Property
        Public ReadOnly Property FileName_DefaultSetting() As String
            Get
                Return PcdmisSettingsManager.DefaultSettingFileName
            End Get
        End Property
        Public ReadOnly Property FileName_License() As String
            Get
                Return PcdmisSettingsManager.LicenseFileName
            End Get
        End Property

        ''' <summary>
        ''' Fills the user, system, license and default lists in that order; a list that already
        ''' holds entries is kept unchanged, so current in-memory edits are not overwritten by the
        ''' files.
        ''' </summary>
        Public Function IntitializeAllSettingLists() As Boolean
            Dim b As Boolean = False
            Dim sCurrentFunctionName As String = String.Format("{0} - {1})", ConstClassName, b)
            Try
                userSettingsList = SerializeFromFile(FileName_UserSetting, userSettingsList)
                systemSettingsList = SerializeFromFile(FileName_SystemSetting, systemSettingsList)
                licenseSettingsList = SerializeFromFile(FileName_License, licenseSettingsList)
                defaultSettingsList = SerializeFromFile(FileName_DefaultSetting, defaultSettingsList)
            Catch ex As Exception
                MessageBox.Show(ex.Message, sCurrentFunctionName, MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
            Return b
        End Function

        ''' <summary>
        ''' Returns the given list unchanged when it has entries. Otherwise the file is parsed as a
        ''' JSON list of Setting. A missing or empty file returns the input as it is: Nothing stays
        ''' Nothing and an empty list stays empty. If reading or parsing throws, a warning is shown
        ''' and a new empty list is returned.
        ''' </summary>
        Private Function SerializeFromFile(_FileName As String, ByVal _SettingsList As List(Of PcdmisSettings.Setting)) As List(Of PcdmisSettings.Setting)
            Dim _settingList As List(Of PcdmisSettings.Setting) = New List(Of PcdmisSettings.Setting)
            Dim sCurrentFunctionName As String = String.Format("{0} - {1})", ConstClassName, _settingList)
            Try
                If (_SettingsList Is Nothing OrElse _SettingsList.Count = 0) Then
                    If (File.Exists(_FileName)) Then
                        Dim text As String = File.ReadAllText(_FileName)
                        ' An empty file is skipped so that the deserializer never sees empty text.
                        If (text.Length > 0) Then
                            _SettingsList = JsonConvert.DeserializeObject(Of List(Of PcdmisSettings.Setting))(text, PcdmisSettingsManager.GetSerializerSettings())
                        End If
                    End If
                    ' Nothing is returned when there was no input list and the file gave no list,
                    ' so callers can tell "no file" apart from "empty list".
                    If _SettingsList Is Nothing Then
                        _settingList = Nothing
                        Return _settingList
                    Else
                        _settingList = _SettingsList
                    End If
                Else
                    _settingList = _SettingsList
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, sCurrentFunctionName, MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
            Return _settingList
        End Function
        '   Method to Get Requested Value given the Settin category (User, System, License
        '    Section Name and Entry Name
        '    Output is stored to OutValue Parameter
        '    If Successul, Function returns True
        Public Function GetValue(settingCategory As Integer, section As String,
                                 entryName As String, ByRef outValue As String) As Boolean
            ' Any exception, such as a missing registry permission or an unreadable file, is
            ' swallowed and ends at the False return at the bottom.
            Try
                ' Registry path: section is a subkey under the running version's key and entryName
                ' is a value name. Any value type is returned through ToString. LICENSE matches no
                ' case here and falls through to False.
                If versionYear < 2022 Then 'This is to be used for versions prior to 2022
                    Select Case settingCategory
                        Case CURRENT_USER
                            Using hiveKey = Registry.CurrentUser.OpenSubKey(PCDInfo.PCDRunningVersion_HKCURegistrySubkey, False)
                            If hiveKey IsNot Nothing Then
                                Using subKey As RegistryKey = hiveKey.OpenSubKey(section, False)
                                If subKey IsNot Nothing Then
                                    Dim val As Object = subKey.GetValue(entryName)
                                    If val IsNot Nothing Then
                                        outValue = val.ToString
                                        Return True
                                    End If
                                End If
                                End Using
                            End If
                            End Using
                            ' Reached when the version key, the section subkey or the value is
                            ' missing; outValue is left unchanged.
                            Return False
                        Case LOCAL_MACHINE
                            Using hiveKey = Registry.LocalMachine.OpenSubKey(PCDInfo.PCDRunningVersion_HKLMRegistrySubkey, False)
                            If hiveKey IsNot Nothing Then
                                Using subKey As RegistryKey = hiveKey.OpenSubKey(section, False)
                                If subKey IsNot Nothing Then
                                    Dim val As Object = subKey.GetValue(entryName)
                                    If val IsNot Nothing Then
                                        outValue = val.ToString
                                        Return True
                                    End If
                                End If
                                End Using
                            End If
                            End Using
                            Return False
                    End Select
                Else
                    ' The JSON key is section and entry joined with no separator, e.g. section "A"
                    ' and entry "B" give "AB".
                    Dim key As String = section & entryName
                    Select Case settingCategory
                        Case CURRENT_USER
                            ' When the user file has no entry, the default file's OriginalValue is
                            ' returned instead, so a value that was never changed still reads
                            ' successfully.
                            If _reader.ReadUserSetting(key, outValue, 0) Then
                                Return True
                            Else
                                'Cannot find Setting in UserSetting file, now check in DefaultSetting file
                                Dim defaultSetting As Setting = GetDefaultSettingsObj(key)
                                If defaultSetting IsNot Nothing Then
                                    outValue = defaultSetting.OriginalValue
                                    Return True
                                End If
                            End If
                        Case LOCAL_MACHINE
                            ' Same fallback as the user case, but it is tried after the system
                            ' file.
                            If _reader.ReadSystemSetting(key, outValue, 0) Then
                                Return True
                            Else
                                'Cannot find Setting in SystemSetting file, now check in DefaultSetting file
                                Dim defaultSetting As Setting = GetDefaultSettingsObj(key)
                                If defaultSetting IsNot Nothing Then
                                    outValue = defaultSetting.OriginalValue
                                    Return True
                                End If
                            End If
                        Case LICENSE
                            ' License values have no default fallback; the reader's result is
                            ' returned as it is.
                            Return _reader.ReadLicenseSetting(key, outValue, 0)
                    End Select
                End If
            Catch
            End Try

            Return False
        End Function
        '  Method to Write a Value to the 3 files, given the Setting Group (User, System, Licnese)
        '      Section Name and Entry Name
        '      If Successful, Function returns True
        '      If not successful, probably because setting Key was not found in Settings list
        Public Function SetValue(settingCategory As Integer, section As String,
                                 entryName As String, ByVal inValue As String) As Boolean

            Try
                ' Registry path: both keys are opened writable and the value is stored as a
                ' string. A missing version key or section subkey is not created and gives False.
                If versionYear < 2022 Then 'This is to be used for versions prior to 2022
                    Select Case settingCategory
                        Case CURRENT_USER
                            Using currentUserHive = Registry.CurrentUser.OpenSubKey(PCDInfo.PCDRunningVersion_HKCURegistrySubkey, True)
                            If currentUserHive IsNot Nothing Then
                                Using subKey As RegistryKey = currentUserHive.OpenSubKey(section, True)
                                If subKey IsNot Nothing Then
                                    subKey.SetValue(entryName, inValue)
                                    Return True
                                End If
                                End Using
                            End If
                            End Using
                        Case LOCAL_MACHINE
                            Using localMachineHive = Registry.LocalMachine.OpenSubKey(PCDInfo.PCDRunningVersion_HKLMRegistrySubkey, True)
                            If localMachineHive IsNot Nothing Then
                                Using subKey As RegistryKey = localMachineHive.OpenSubKey(section, True)
                                If subKey IsNot Nothing Then
                                    subKey.SetValue(entryName, inValue)
                                    Return True
                                End If
                                End Using
                            End If
                            End Using
                    End Select
                    Return False
                End If
                ' Same section-and-entry key as in GetValue.
                Dim key As String = section & entryName
                Select Case settingCategory
                    Case CURRENT_USER
                        'Check if setting is already in UserSettings
                        Dim foundSetting As Setting = GetUserSettingObj(key)
                        If foundSetting IsNot Nothing Then
                            For i As Integer = 0 To foundSetting.DefaultValues.Length - 1
                                foundSetting.DefaultValues(i) = inValue
                            Next
                            userSettingsUpdated = True
                        Else
                            'Look for Setting in DefaultSettings
                            foundSetting = GetDefaultSettingsObj(key)
                            If foundSetting IsNot Nothing Then
                                ''Add the setting to the UserSettings by Constructing a setting object, then call the setting writer.
                                Dim newSetting As New ClsSettings
                                newSetting.Copy(foundSetting)
                                For i As Integer = 0 To newSetting.DefaultValues.Length - 1
                                    newSetting.DefaultValues(i) = inValue
                                Next
                                _writer.UpdateUserSetting(newSetting)
                            End If
                        End If
                        ' foundSetting is set by either branch, so a setting found in the user
                        ' list or the default list starts a save and returns True; a key found in
                        ' neither returns False at the end.
                        If foundSetting IsNot Nothing Then
                            SaveUpdatedSettingsAsync()
                            Return True
                        End If
                    Case LOCAL_MACHINE
                        ' Same order as the user case, against the system list, with the default
                        ' list as fallback for a new entry.
                        Dim foundSetting As Setting = GetSystemSettingObj(key)
                        If foundSetting IsNot Nothing Then
                            For i As Integer = 0 To foundSetting.DefaultValues.Length - 1
                                foundSetting.DefaultValues(i) = inValue
                            Next
                            systemSettingsUpdated = True
                        Else
                            'Look for Setting in DefaultSettings
                            foundSetting = GetDefaultSettingsObj(key)
                            If foundSetting IsNot Nothing Then
                                Dim newSetting As New ClsSettings
                                newSetting.Copy(foundSetting)
                                For i As Integer = 0 To newSetting.DefaultValues.Length - 1
                                    newSetting.DefaultValues(i) = inValue
                                Next
                                _writer.UpdateSystemSetting(newSetting)
                            End If
                        End If
                        ' Starts the asynchronous save and reports success without waiting for the
                        ' save to finish.
                        If foundSetting IsNot Nothing Then
                            SaveUpdatedSettingsAsync()
                            Return True
                        End If
                    Case LICENSE
                        ' Only entries already in the license list are changed here; a key missing
                        ' from that list returns False.
                        Dim foundSetting As Setting = GetLicenseSettingObj(key)
                        If foundSetting IsNot Nothing Then
                            For i As Integer = 0 To foundSetting.DefaultValues.Length - 1
                                foundSetting.DefaultValues(i) = inValue
                            Next
                            licenseSettingsUpdated = True
                        Else
                            foundSetting = GetLicenseSettingObj(key)
                            If foundSetting IsNot Nothing Then
                                Dim newSetting As New ClsSettings
                                newSetting.Copy(foundSetting)
                                For i As Integer = 0 To newSetting.DefaultValues.Length - 1
                                    newSetting.DefaultValues(i) = inValue
                                Next
                                _writer.UpdateLicenseSetting(newSetting)
                            End If
                        End If
                        If foundSetting IsNot Nothing Then
                            SaveUpdatedSettingsAsync()
                            Return True
                        End If
                End Select
            Catch
            End Try
            Return False
        End Function

#Region " Private Methods "
        '  Private Method to Search for a Setting with the provided key in the SystemSettings
        '      Returns a Setting Object
        Private Function GetSystemSettingObj(searchKey As String) As Setting
            ' The system list is loaded from its file only while it is Nothing or empty. After
            ' that the cached list is searched, so changes made to the file later are not seen
            ' until the list is cleared.
            Try
                Dim systemSettingsFilename As String = PcdmisSettingsManager.SystemSettingFileName
                If (systemSettingsList Is Nothing OrElse systemSettingsList.Count = 0) Then
                    If (File.Exists(systemSettingsFilename)) Then
                        Dim text As String = File.ReadAllText(systemSettingsFilename)
                        If (text.Length > 0) Then
                            systemSettingsList = JsonConvert.DeserializeObject(Of List(Of PcdmisSettings.Setting))(text, PcdmisSettingsManager.GetSerializerSettings())
                        End If
                    End If
                    If systemSettingsList Is Nothing Then
                        Return Nothing
                    End If
                End If
                ' The match ignores case under the invariant culture, so "ABC" finds "abc"; if the
                ' key appears more than once, the first entry in the list wins.
                Dim foundSetting As Setting = systemSettingsList.Find(Function(x As Setting) x.SearchKey.Equals(searchKey, StringComparison.InvariantCultureIgnoreCase))
                If foundSetting IsNot Nothing Then
                    Return foundSetting
                Else
                    Return Nothing
                End If
            Catch
                Return Nothing
            End Try
        End Function
        '  Private Method to Search for a Setting with the provided key in the DefaultSettings
        '      Returns a Setting Object
        Private Function GetDefaultSettingsObj(searchKey As String) As Setting
            ' Same lazy load and search as for the system list, but against the default file. Its
            ' entries supply fallback values in GetValue and the template for new entries in
            ' SetValue.
            Try
                Dim defaultSettingsFilename As String = PcdmisSettingsManager.DefaultSettingFileName
                If (defaultSettingsList Is Nothing OrElse defaultSettingsList.Count = 0) Then
                    If (File.Exists(defaultSettingsFilename)) Then
                        Dim text As String = File.ReadAllText(defaultSettingsFilename)
                        If (text.Length > 0) Then
                            defaultSettingsList = JsonConvert.DeserializeObject(Of List(Of PcdmisSettings.Setting))(text, PcdmisSettingsManager.GetSerializerSettings())
                        End If
                    End If
                    If defaultSettingsList Is Nothing Then
                        Return Nothing
                    End If
                End If
                Dim foundSetting As Setting = defaultSettingsList.Find(Function(x As Setting) x.SearchKey.Equals(searchKey, StringComparison.InvariantCultureIgnoreCase))
                If foundSetting IsNot Nothing Then
                    Return foundSetting
                Else
                    Return Nothing
                End If
            Catch
                Return Nothing
            End Try
        End Function
        '  Private Method to Search for a Setting with the provided key in the UserSettings
        '      Returns a Setting Object
        Private Function GetUserSettingObj(searchKey As String) As Setting
            ' Returns the cached object itself, so SetValue changes the list entry in place and
            ' the next save writes it.
            Try
                Dim userSettingsFilename As String = PcdmisSettingsManager.UserSettingFileName
                If (userSettingsList Is Nothing OrElse userSettingsList.Count = 0) Then
                    If (File.Exists(userSettingsFilename)) Then
                        Dim text As String = File.ReadAllText(userSettingsFilename)
                        If (text.Length > 0) Then
                            userSettingsList = JsonConvert.DeserializeObject(Of List(Of PcdmisSettings.Setting))(text, PcdmisSettingsManager.GetSerializerSettings())
                        End If
                    End If
                    If userSettingsList Is Nothing Then
                        Return Nothing
                    End If
                End If
                Dim foundSetting As Setting = userSettingsList.Find(Function(x As Setting) x.SearchKey.Equals(searchKey, StringComparison.InvariantCultureIgnoreCase))
                If foundSetting IsNot Nothing Then
                    Return foundSetting
                Else
                    Return Nothing
                End If
            Catch
                Return Nothing
            End Try
        End Function
        '  Private Method to Search for a Setting with the provided key in the LicenseSettings
        '      Returns a Setting Object
        Private Function GetLicenseSettingObj(searchKey As String) As Setting
            ' Loads the license file the same way. Because the base constructor path does not
            ' empty this list, a list loaded once keeps serving later lookups.
            Try
                Dim licenseSettingFilename As String = PcdmisSettingsManager.LicenseFileName
                If (licenseSettingsList Is Nothing OrElse licenseSettingsList.Count = 0) Then
                    If (File.Exists(licenseSettingFilename)) Then
                        Dim text As String = File.ReadAllText(licenseSettingFilename)
                        If (text.Length > 0) Then
                            licenseSettingsList = JsonConvert.DeserializeObject(Of List(Of PcdmisSettings.Setting))(text, PcdmisSettingsManager.GetSerializerSettings())
                        End If
                    End If
                    If licenseSettingsList Is Nothing Then
                        Return Nothing
                    End If
                End If
                Dim foundSetting As Setting = licenseSettingsList.Find(Function(x As Setting) x.SearchKey.Equals(searchKey, StringComparison.InvariantCultureIgnoreCase))
                If foundSetting IsNot Nothing Then
                    Return foundSetting
                Else
                    Return Nothing
                End If
            Catch
                Return Nothing
            End Try
        End Function

#End Region

    End Class
    ''' <summary>
    ''' A Setting subclass whose Copy method gives SetValue a separate, writable copy of an existing
    ''' setting.
    ''' </summary>
    Public Class ClsSettings
        Inherits PcdmisSettings.Setting

        ''' <summary>
        ''' Copies every listed property one by one, so the new object shares no DefaultValues array
        ''' with the source entry.
        ''' </summary>
        Friend Sub Copy(inputSetting As PcdmisSettings.Setting)
            Section = inputSetting.Section
            Entry = inputSetting.Entry
            SearchKey = inputSetting.SearchKey
            GuidEntry = inputSetting.GuidEntry
            Description = inputSetting.Description
            DisplayValue = inputSetting.DisplayValue
            DataType = inputSetting.DataType
            AccessLevel = inputSetting.AccessLevel
            Group = inputSetting.Group
            IsEnabled = inputSetting.IsEnabled
            Units = inputSetting.Units
            OriginalValue = inputSetting.OriginalValue
            MaxAllowedValue = inputSetting.MaxAllowedValue
            MinAllowedValue = inputSetting.MinAllowedValue
            ' ReDim with upper bound 4 creates five slots, indices 0 to 4, whatever the source
            ' array's length.
            ReDim DefaultValues(4)
            For i As Integer = 0 To DefaultValues.Length - 1
                ' When the source has no DefaultValues, all five slots take OriginalValue, e.g.
                ' OriginalValue "1" gives {"1","1","1","1","1"}.
                If inputSetting.DefaultValues IsNot Nothing Then
                    DefaultValues(i) = inputSetting.DefaultValues(i)
                Else
                    DefaultValues(i) = inputSetting.OriginalValue
                End If
            Next
        End Sub

    End Class

End Namespace
