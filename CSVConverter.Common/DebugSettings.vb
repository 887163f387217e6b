''' <summary>
''' The debug options, kept in DebugSettings.xml beside DefaultCSVSettings.xml and edited in 011's
''' DebugSettingsPresenter.
''' </summary>
Public Class DebugSettings

    Public Property ShowDebugControls As Boolean = False

    Public Property MaxNumberOfCommands As Integer

    Public Property OpenLogfile As Boolean = False

    Public Sub New()
    End Sub

    ''' <summary>
    ''' A property: 020 reads it as DebugSettings.GetFilename.
    ''' </summary>
    Public Shared ReadOnly Property GetFilename As String
        Get
            Return SettingsFolder.GetSettingsFilename("DebugSettings.xml")
        End Get
    End Property

    ''' <summary>
    ''' Nothing when the file is missing or does not parse; the reader then uses the defaults.
    ''' </summary>
    Public Shared Function XmlDeserialize(Dateiname As String) As DebugSettings
        Return SettingsFolder.XmlDeserialize(Of DebugSettings)(Dateiname)
    End Function

End Class
