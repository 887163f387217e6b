''' <summary>
''' Version of the PC-DMIS in use and the registry keys that belong to it. PcdVersionString starts
''' with the four digit year (e.g. "2023.1"); PcdRegistryVersionSubkey is the version's subkey name
''' (the version string unless set otherwise). The keys' roots are ClsSettingsHandler's.
''' </summary>
Public Class ClsPCDInfo
    Private _PcdRegistryVersionSubkey As String

    Public Sub New()
    End Sub
    Public Sub New(versionString As String)
        PcdVersionString = versionString
    End Sub

    Public Property PcdVersionString As String = ""

    Public Property PcdRegistryVersionSubkey As String
        Get
            Return If(_PcdRegistryVersionSubkey, PcdVersionString)
        End Get
        Set(value As String)
            _PcdRegistryVersionSubkey = value
        End Set
    End Property

    Public ReadOnly Property PCDRunningVersion_HKCURegistrySubkey As String
        Get
            Return PcdmisSettingsWrapped.ClsSettingsHandler.pcdmisRegistryKeyFromCurrentUser & PcdRegistryVersionSubkey
        End Get
    End Property

    Public ReadOnly Property PCDRunningVersion_HKLMRegistrySubkey As String
        Get
            Return PcdmisSettingsWrapped.ClsSettingsHandler.pcdmisRegistryKeyFromLocalMachine & PcdRegistryVersionSubkey
        End Get
    End Property
End Class
