' Stand-in of PC-DMIS's settings assembly (PcdmisSettings), written from the callers in Common.PCDInfo only.
' A settings file is a JSON array of Setting; a setting is found by its SearchKey (section & entry), case ignored.
Imports System.IO
Imports Newtonsoft.Json

''' <summary>One entry of a PC-DMIS settings file.</summary>
Public Class Setting
    Public Property Group As String
    Public Property GuidEntry As String
    Public Property Section As String
    Public Property Entry As String
    Public Property SearchKey As String
    Public Property OriginalValue As String
    Public Property DefaultValues As String()
    Public Property MinAllowedValue As String
    Public Property MaxAllowedValue As String
    Public Property IsEnabled As Boolean
    Public Property DisplayValue As String
    Public Property AccessLevel As Integer
    Public Property DataType As String
    Public Property Description As String
    Public Property Units As String
End Class

''' <summary>The names of the four settings files and the serializer settings they are read and written with.</summary>
Public Class PcdmisSettingsManager
    Public Shared Property UserSettingFileName As String
    Public Shared Property SystemSettingFileName As String
    Public Shared Property DefaultSettingFileName As String
    Public Shared Property LicenseFileName As String

    Public Shared Function GetSerializerSettings() As JsonSerializerSettings
        Return New JsonSerializerSettings With {.NullValueHandling = NullValueHandling.Ignore, .Formatting = Formatting.Indented}
    End Function

    Friend Shared Function Load(fileName As String) As List(Of Setting)
        If String.IsNullOrEmpty(fileName) OrElse Not File.Exists(fileName) Then Return New List(Of Setting)
        Dim list = JsonConvert.DeserializeObject(Of List(Of Setting))(File.ReadAllText(fileName), GetSerializerSettings())
        Return If(list, New List(Of Setting))
    End Function

    Friend Shared Sub Save(fileName As String, list As List(Of Setting))
        Dim dir = Path.GetDirectoryName(fileName)
        If dir <> "" Then Directory.CreateDirectory(dir)
        File.WriteAllText(fileName, JsonConvert.SerializeObject(list, GetSerializerSettings()))
    End Sub

    Friend Shared Function Find(list As List(Of Setting), key As String) As Setting
        Return list.Find(Function(s) String.Equals(s.SearchKey, key, StringComparison.InvariantCultureIgnoreCase))
    End Function
End Class

''' <summary>Reads one value (DefaultValues(index), else OriginalValue) of a setting from a settings file.</summary>
Public Class PcdmisSettingsReader
    Public Function ReadUserSetting(key As String, ByRef value As String, index As Integer) As Boolean
        Return Read(PcdmisSettingsManager.UserSettingFileName, key, value, index)
    End Function
    Public Function ReadSystemSetting(key As String, ByRef value As String, index As Integer) As Boolean
        Return Read(PcdmisSettingsManager.SystemSettingFileName, key, value, index)
    End Function
    Public Function ReadLicenseSetting(key As String, ByRef value As String, index As Integer) As Boolean
        Return Read(PcdmisSettingsManager.LicenseFileName, key, value, index)
    End Function

    Private Function Read(fileName As String, key As String, ByRef value As String, index As Integer) As Boolean
        Dim found = PcdmisSettingsManager.Find(PcdmisSettingsManager.Load(fileName), key)
        If found Is Nothing Then Return False
        If found.DefaultValues IsNot Nothing AndAlso index >= 0 AndAlso index < found.DefaultValues.Length Then
            value = found.DefaultValues(index)
        Else
            value = found.OriginalValue
        End If
        Return True
    End Function
End Class

''' <summary>Adds a setting to a settings file, or replaces the one with the same SearchKey.</summary>
Public Class PcdmisSettingsWriter
    Public Sub UpdateUserSetting(s As Setting)
        Update(PcdmisSettingsManager.UserSettingFileName, s)
    End Sub
    Public Sub UpdateSystemSetting(s As Setting)
        Update(PcdmisSettingsManager.SystemSettingFileName, s)
    End Sub
    Public Sub UpdateLicenseSetting(s As Setting)
        Update(PcdmisSettingsManager.LicenseFileName, s)
    End Sub

    Private Sub Update(fileName As String, s As Setting)
        Dim list = PcdmisSettingsManager.Load(fileName)
        Dim i = list.FindIndex(Function(x) String.Equals(x.SearchKey, s.SearchKey, StringComparison.InvariantCultureIgnoreCase))
        If i >= 0 Then list(i) = s Else list.Add(s)
        PcdmisSettingsManager.Save(fileName, list)
    End Sub
End Class
