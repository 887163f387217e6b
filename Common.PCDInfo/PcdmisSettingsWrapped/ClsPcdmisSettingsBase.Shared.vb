Imports System.IO
Imports System.Threading.Tasks
Imports Newtonsoft.Json
Imports PcdmisSettings

Namespace PcdmisSettingsWrapped
    ''' <summary>
    ''' The setting lists shared by every ClsSettingsHandler (loaded lazily from the JSON files that
    ''' PcdmisSettingsManager names) and the saving of the lists that were changed.
    ''' </summary>
    Public Class ClsPcdmisSettingsBase
        Public Shared userSettingsList As List(Of Setting)
        Public Shared systemSettingsList As List(Of Setting)
        Public Shared defaultSettingsList As List(Of Setting)
        Public Shared licenseSettingsList As List(Of Setting)
        Public Shared userSettingsUpdated As Boolean
        Public Shared systemSettingsUpdated As Boolean
        Public Shared licenseSettingsUpdated As Boolean
        Private Shared ReadOnly saveLock As New Object

        ''' <summary>Writes each changed list back to its file and clears its flag.</summary>
        Public Shared Sub SaveUpdatedSettings()
            SyncLock saveLock
                If userSettingsUpdated Then SaveList(PcdmisSettingsManager.UserSettingFileName, userSettingsList) : userSettingsUpdated = False
                If systemSettingsUpdated Then SaveList(PcdmisSettingsManager.SystemSettingFileName, systemSettingsList) : systemSettingsUpdated = False
                If licenseSettingsUpdated Then SaveList(PcdmisSettingsManager.LicenseFileName, licenseSettingsList) : licenseSettingsUpdated = False
            End SyncLock
        End Sub

        Public Shared Function SaveUpdatedSettingsAsync() As Task
            Return Task.Run(AddressOf SaveUpdatedSettings)
        End Function

        Private Shared Sub SaveList(fileName As String, list As List(Of Setting))
            If list Is Nothing OrElse String.IsNullOrEmpty(fileName) Then Return
            ' Settings that PcdmisSettingsWriter added to the file after the list was read are kept.
            If File.Exists(fileName) Then
                Dim onDisk = JsonConvert.DeserializeObject(Of List(Of Setting))(File.ReadAllText(fileName), PcdmisSettingsManager.GetSerializerSettings())
                If onDisk IsNot Nothing Then list.AddRange(onDisk.Where(Function(s) Not list.Exists(Function(x) String.Equals(x.SearchKey, s.SearchKey, StringComparison.InvariantCultureIgnoreCase))).ToList())
            End If
            File.WriteAllText(fileName, JsonConvert.SerializeObject(list, PcdmisSettingsManager.GetSerializerSettings()))
        End Sub
    End Class
End Namespace
