''' <summary>
''' Reads the data grid settings (DatagridSettings.xml).
''' </summary>
Public Interface IDatagridSettingsReader

    Function GetSettings() As DatagridSettings

End Interface
