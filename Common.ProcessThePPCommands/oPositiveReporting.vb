''' <summary>
''' Reads per-axis positive reporting flags from a PCDLRN command. The flags are set only when the
''' command's Type is CMD_TYPE_POSITIVREPORTING and its NC_USER_DATA_3 toggle equals OC_ACTIVE. Then
''' each axis flag becomes True when that axis toggle equals COMBO_POSX, COMBO_POSY or COMBO_POSZ.
''' In every other case, including the parameterless constructor, all three stay False. For example,
''' an active command with only the Y toggle at COMBO_POSY yields False, True, False. A Nothing
''' command throws when its Type is read.
''' </summary>
Public Class oPositiveReporting

    Private _IsPositivReporting_X As Boolean
    Public Property IsPositivReporting_X As Boolean
        Get
            Return _IsPositivReporting_X
        End Get
        Set
            _IsPositivReporting_X = Value
        End Set
    End Property

    Private _IsPositivReporting_Y As Boolean
    Public Property IsPositivReporting_Y As Boolean
        Get
            Return _IsPositivReporting_Y
        End Get
        Set
            _IsPositivReporting_Y = Value
        End Set
    End Property

    Private _IsPositivReporting_Z As Boolean
    Public Property IsPositivReporting_Z As Boolean
        Get
            Return _IsPositivReporting_Z
        End Get
        Set
            _IsPositivReporting_Z = Value
        End Set
    End Property

    Public Sub New()

    End Sub

    Public Sub New(cmdPositiveReporting As PCDLRN.Command)

        If cmdPositiveReporting.Type = PCDLRN.eCMD_TYPES.CMD_TYPE_POSITIVREPORTING Then
            Dim tgzX As Integer
            Dim tgzY As Integer
            Dim tgzZ As Integer
            Dim sTGZ As String

            tgzX = cmdPositiveReporting.GetToggleValue(PCDLRN.ENUM_FIELD_TYPES.FID_TGLX, 0)
            tgzY = cmdPositiveReporting.GetToggleValue(PCDLRN.ENUM_FIELD_TYPES.FID_TGLY, 0)
            tgzZ = cmdPositiveReporting.GetToggleValue(PCDLRN.ENUM_FIELD_TYPES.FID_TGLZ, 0)
            sTGZ = cmdPositiveReporting.GetToggleString(PCDLRN.ENUM_FIELD_TYPES.NC_USER_DATA_3, 0)
            If cmdPositiveReporting.GetToggleValue(PCDLRN.ENUM_FIELD_TYPES.NC_USER_DATA_3, 0) = PCDLRN.ENUM_OC_CTRL.OC_ACTIVE Then
                If tgzX = PCDLRN.ENUM_COMBO.COMBO_POSX Then
                    IsPositivReporting_X = True
                End If
                If tgzY = PCDLRN.ENUM_COMBO.COMBO_POSY Then
                    IsPositivReporting_Y = True
                End If
                If tgzZ = PCDLRN.ENUM_COMBO.COMBO_POSZ Then
                    IsPositivReporting_Z = True
                End If
            End If

        End If

    End Sub

End Class
