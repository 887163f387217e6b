Imports System.IO

''' <summary>
''' The folder of the converter's settings files, the one that holds DefaultCSVSettings.xml.
''' </summary>
Friend Module SettingsFolder

    ''' <summary>
    ''' Returns the full name of a settings file in that folder and creates the folder if it is missing.
    ''' </summary>
    Friend Function GetSettingsFilename(fileName As String) As String
        Dim DI As New DirectoryInfo(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Contoso Instruments", "CSV to PC-DMIS Converter"))
        If Not DI.Exists Then DI.Create()
        Return Path.Combine(DI.FullName, fileName)
    End Function

    ''' <summary>
    ''' Reads an XML settings file; Nothing when the name is empty, the file is missing or does not parse.
    ''' </summary>
    Friend Function XmlDeserialize(Of T As Class)(Dateiname As String) As T
        If String.IsNullOrEmpty(Dateiname) OrElse Not File.Exists(Dateiname) Then Return Nothing
        Try
            Using reader As New StreamReader(Dateiname)
                Return TryCast(New Xml.Serialization.XmlSerializer(GetType(T)).Deserialize(reader), T)
            End Using
        Catch ex As InvalidOperationException
            Trace.WriteLine($"{GetType(T).Name} - XmlDeserialize: {Dateiname}: {ex.Message}")
            Return Nothing
        End Try
    End Function

End Module
