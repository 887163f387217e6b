Imports System.Windows.Controls

''' <summary>
''' The data grid's scrolling and virtualization options, kept in DatagridSettings.xml beside
''' DefaultCSVSettings.xml and edited in 011's DatagridSettingsView.
''' </summary>
Public Class DatagridSettings

    Public Property VirtualizingStackPanel_VirtualizationMode As VirtualizationMode = VirtualizationMode.Standard

    Public Property ScrollViewer_IsDeferredScrollingEnabled As Boolean = False

    Public Property ScrollViewer_CanContentScroll As Boolean = True

    Public Sub New()
    End Sub

    Public Shared Function GetFilename() As String
        Return SettingsFolder.GetSettingsFilename("DatagridSettings.xml")
    End Function

    ''' <summary>
    ''' Nothing when the file is missing or does not parse; the reader then uses the defaults.
    ''' </summary>
    Public Shared Function XmlDeserialize(Dateiname As String) As DatagridSettings
        Return SettingsFolder.XmlDeserialize(Of DatagridSettings)(Dateiname)
    End Function

End Class
