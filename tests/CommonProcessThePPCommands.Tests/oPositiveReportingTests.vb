Imports Common.ProcessThePPCommands
Imports PCDLRN
Imports Xunit

' oPositiveReporting reads the X/Y/Z positive-reporting toggles of a command in a part program.
Public Class oPositiveReportingTests

    ''' <summary>
    ''' Builds the command each test reads: it is added to the part program PC-DMIS has open, and
    ''' its control toggle and X, Y and Z toggles are set from the given integers.
    ''' </summary>
    Private Shared Function NewCommand(type As Integer, control As Integer, x As Integer, y As Integer, z As Integer) As Command
        Dim cmds As Commands = New Application().ActivePartProgram.Commands
        Dim cmd As Command = cmds.Add(CType(type, OBTYPE), True)
        cmd.SetToggleString(control, ENUM_FIELD_TYPES.NC_USER_DATA_3, 0)
        cmd.SetToggleString(x, ENUM_FIELD_TYPES.FID_TGLX, 0)
        cmd.SetToggleString(y, ENUM_FIELD_TYPES.FID_TGLY, 0)
        cmd.SetToggleString(z, ENUM_FIELD_TYPES.FID_TGLZ, 0)
        Return cmd
    End Function

    <Fact>
    Public Sub EachAxisIsPositiveWhenItsToggleHoldsItsPositiveCombo()
        ' Y holds COMBO_POSX, not COMBO_POSY, so Y reads false: an axis counts only when its
        ' toggle holds its own axis's combo.
        Dim cmd = NewCommand(eCMD_TYPES.CMD_TYPE_POSITIVREPORTING, ENUM_OC_CTRL.OC_ACTIVE, ENUM_COMBO.COMBO_POSX, ENUM_COMBO.COMBO_POSX, ENUM_COMBO.COMBO_POSZ)
        Dim pr As New oPositiveReporting(cmd)
        Assert.True(pr.IsPositivReporting_X)
        Assert.False(pr.IsPositivReporting_Y)
        Assert.True(pr.IsPositivReporting_Z)
    End Sub

    <Fact>
    Public Sub NoAxisCountsWhileTheControlToggleIsNotActive()
        ' Any control value other than OC_ACTIVE, here OC_ACTIVE + 1, makes all three axes read
        ' false, even with each holding its own combo.
        Dim cmd = NewCommand(eCMD_TYPES.CMD_TYPE_POSITIVREPORTING, ENUM_OC_CTRL.OC_ACTIVE + 1, ENUM_COMBO.COMBO_POSX, ENUM_COMBO.COMBO_POSY, ENUM_COMBO.COMBO_POSZ)
        Dim pr As New oPositiveReporting(cmd)
        Assert.False(pr.IsPositivReporting_X Or pr.IsPositivReporting_Y Or pr.IsPositivReporting_Z)
    End Sub

    <Fact>
    Public Sub ACommandOfAnotherTypeIsNotRead()
        ' A MOV_ABS_POINT with an active control and positive toggles still reads false on every
        ' axis.
        Dim cmd = NewCommand(OBTYPE.MOV_ABS_POINT, ENUM_OC_CTRL.OC_ACTIVE, ENUM_COMBO.COMBO_POSX, ENUM_COMBO.COMBO_POSY, ENUM_COMBO.COMBO_POSZ)
        Dim pr As New oPositiveReporting(cmd)
        Assert.False(pr.IsPositivReporting_X Or pr.IsPositivReporting_Y Or pr.IsPositivReporting_Z)
    End Sub
End Class
