Imports Common.Localization.CSVConverterView.ViewModel
Imports Common.ProcessINSFile.ProcessINSFile
Imports Xunit

' 006's prehit for a hole, in the part program PC-DMIS has open (its probe has 4 mm tips). clsSchreibePrehitRetract
' names System.Windows.MessageBox, so the test runs where WPF loads.
Public Class PrehitRetractTests

    ' A prehit of 2 written by 006 is the current prehit at a command below it; a hole of 6 mm is too small for it with
    ' the 2 mm tip radius, and 006 inserts the largest prehit that fits, 3 - 2 = 1.
    <WhereWpfLoadsFact>
    Public Sub PrehitAboveAHoleIsReadAndShortenedToFit()
        Dim cmds = New PCDLRN.Application().ActivePartProgram.Commands
        Dim f As New ClsCSVFeature(New ClsCSVFeatures(New oCSVSettings(), New Localize("gb"))) With {.Var1 = "6"}
        Dim cmd = cmds.CurrentCommand
        f.Schreibe.PrehitRetract.PrehitDistance(cmd, 2)
        cmd = cmds.Add(PCDLRN.OBTYPE.COMMENTCMD)
        Assert.Equal(2.0, f.GetCurrentPrehit(cmd))

        Assert.True(f.Schreibe.PrehitRetract.ResetPrehitToMaxValue(cmd))
        Assert.Equal(PCDLRN.OBTYPE.PREHIT_DISTANCE, cmd.Type)
        Assert.Equal(1.0, f.GetCurrentPrehit(cmd))
    End Sub
End Class
