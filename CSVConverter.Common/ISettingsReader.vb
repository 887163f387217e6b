Imports Common.ProcessINSFile.ProcessINSFile

''' <summary>
''' Reads the converter's settings (DefaultCSVSettings.xml).
''' </summary>
Public Interface ISettingsReader

    Function GetSettings() As oCSVSettings

End Interface
