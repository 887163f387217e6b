''' <summary>
''' Supplies the localized status, tooltip and error texts for the PC-DMIS connection as shared
''' read-only properties. Each getter passes the two-letter language name of i_Culture and a fixed
''' resource key to i_Res.Read_ResX. Nothing is cached, so every access repeats the lookup and
''' reflects the culture in effect at that moment.
''' </summary>
Public Class Localized_Messages
    Public Shared ReadOnly Property ToolTip_PCDProcessNotFound As String
        Get
            Return i_Res.Read_ResX(i_Culture.TwoLetterISOLanguageName, "msgPCDMISProcessNotFound")
        End Get
    End Property

    Public Shared ReadOnly Property ToolTip_Connected As String
        Get
            Return i_Res.Read_ResX(i_Culture.TwoLetterISOLanguageName, "msgPCDMISIsConnected")
        End Get
    End Property

    Public Shared ReadOnly Property ToolTip_NotConnected As String
        Get
            Return i_Res.Read_ResX(i_Culture.TwoLetterISOLanguageName, "msgPCDMISIsNotConnected")
        End Get
    End Property

    Public Shared ReadOnly Property ToolTip_PPIsOpen As String
        Get
            Return i_Res.Read_ResX(i_Culture.TwoLetterISOLanguageName, "msgPCDMISIsPPOpen")
        End Get
    End Property

    ''' <summary>
    ''' The property name is German, but the key is looked up like the others, so the text language
    ''' follows i_Culture and not the name.
    ''' </summary>
    Public Shared ReadOnly Property Hauptaktivität_BitteMessprogrammÖffnen As String
        Get
            Return i_Res.Read_ResX(i_Culture.TwoLetterISOLanguageName, "msgBitteMessprogrammÖffnen")
        End Get
    End Property

    Public Shared ReadOnly Property Hauptaktivität_Ready As String
        Get
            Return i_Res.Read_ResX(i_Culture.TwoLetterISOLanguageName, "msgReady")
        End Get
    End Property

    Public Shared ReadOnly Property ToolTip_PPIsNotOpen As String
        Get
            Return i_Res.Read_ResX(i_Culture.TwoLetterISOLanguageName, "msgPCDMISIsPPNotOpen")
        End Get
    End Property

    ''' <summary>
    ''' This tooltip reads the IsNotConnected key for the bitness mismatch. PCDIs64Bit_ClientIs32Bit
    ''' below reads the CannotConnect key for the same condition, so the two properties are looked
    ''' up under different keys.
    ''' </summary>
    Public Shared ReadOnly Property ToolTip_PCDIs64Bit_ClientIs32Bit As String
        Get
            Return i_Res.Read_ResX(i_Culture.TwoLetterISOLanguageName, "msgPCDMISIsNotConnected_PCDIs64Bit_PRTIs32Bit")
        End Get
    End Property

    Public Shared ReadOnly Property ToolTip_PCDIs32Bit_ClientIs64Bit As String
        Get
            Return i_Res.Read_ResX(i_Culture.TwoLetterISOLanguageName, "msgPCDMISIsNotConnected_PCDIs32Bit_PRTIs64Bit")
        End Get
    End Property

    Public Shared ReadOnly Property ToolTip_IsUnsupportedProcessRunning As String
        Get
            Return i_Res.Read_ResX(i_Culture.TwoLetterISOLanguageName, "msgIsUnsupportedProcessRunning")
        End Get
    End Property

    Public Shared ReadOnly Property Message_PCDIsRunningButHandleNotAccessible As String
        Get
            Return i_Res.Read_ResX(i_Culture.TwoLetterISOLanguageName, "msgPCDMISIsRunningButHandleNotAccessible")
        End Get
    End Property

    Public Shared ReadOnly Property PCDAndClientInDifferentRoles As String
        Get
            Return i_Res.Read_ResX(i_Culture.TwoLetterISOLanguageName, "msgPCDAndClientInDifferentRoles")
        End Get
    End Property

    ''' <summary>
    ''' This is the counterpart of ToolTip_PCDIs64Bit_ClientIs32Bit using the CannotConnect key. The
    ''' two names differ only by the ToolTip_ prefix, so check the key before changing either one.
    ''' </summary>
    Public Shared ReadOnly Property PCDIs64Bit_ClientIs32Bit As String
        Get
            Return i_Res.Read_ResX(i_Culture.TwoLetterISOLanguageName, "msgPCDMISCannotConnect_PCDIs64Bit_PRTIs32Bit")
        End Get
    End Property

    Public Shared ReadOnly Property PCDIs32Bit_ClientIs64Bit As String
        Get
            Return i_Res.Read_ResX(i_Culture.TwoLetterISOLanguageName, "msgPCDMISCannotConnect_PCDIs32Bit_PRTIs64Bit")
        End Get
    End Property

    Public Shared ReadOnly Property Caption As String
        Get
            Return i_Res.Read_ResX(i_Culture.TwoLetterISOLanguageName, "msgPCDMISCaption")
        End Get
    End Property

End Class
