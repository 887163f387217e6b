Imports Common.ProcessINSFile.ProcessINSFile

''' <summary>
''' Saves the converter's settings (DefaultCSVSettings.xml).
''' </summary>
Public Interface ISettingsWriter

    Function SaveSettings(_Settings As oCSVSettings) As Boolean

End Interface
