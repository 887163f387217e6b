''' <summary>
''' Reads the debug settings (DebugSettings.xml).
''' </summary>
Public Interface IDebugSettingsReader

    Function GetSettings() As DebugSettings

End Interface
