' Inserts a tip command right after the given command so that the probe shank follows the vector
' derived for the operation. The new command replaces the caller's cmd reference, since cmd is
' passed ByRef. If the new tip's ID matches the tip that was active before, the command is removed
' again and cmd reverts. Errors are shown in a message box.
Option Explicit On
Option Strict On
Imports System.Windows
Imports PCDLRN
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.PCDWrapper
Imports Common.CommonEnumerations
Imports Common.Math.WAI
Imports Common.ProcessINSFile


Namespace WriteFeaturesToPP
Public Class ClsSchreibeTip

    Public Sub New()
        Dim curFunctionName As String = String.Format("{0} - {1}", "ClsSchreibeTip", "Sub New()")
    End Sub
#Region " Property"
#End Region ' Property

#Region " Public Functions"

    ''' <summary>
    ''' Skipped in replace mode. TELTARA never gets a tip. Other companies get one only if tip
    ''' writing is enabled, no laser probe is active and a shank vector exists.
    ''' </summary>
    Public Sub BasedOnOPR(CSVFeatures As ClsCSVFeatures,
                          ByRef cmd As PCDLRN.Command,
                          curOPR As CSV_OPR)
        Try
            Dim curFirma As ENUM_COMPANIES = CSVFeatures.CSVSettings.Firma
            Dim curCommands As Commands = cmd.Parent
            Dim startTime As DateTime = DateTime.Now
            ' This check runs before the company check, so replace mode skips the tip for every
            ' company.
            If curOPR.CSVFeature.IsInReplaceByFeatureMode Then Exit Sub
            If curFirma <> ENUM_COMPANIES.TELTARA Then
                If CSVFeatures.CSVSettings.IsWriteTip = False Then Exit Sub
                If VerifyIf.IsLaserProbeActive(cmd) Then Exit Sub
                Dim curV As Common.Math.WAI.Vektor3 = ClsWriteFeaturesToPP.Get_TheTipShankVectorForTheOPR(curOPR)
                If Not IsNothing(curV) Then
                    ' Ist immer mit angehängtem Meßtaster
                    curCommands.InsertionPointAfter(cmd)
                    ' When cmd has no active tip, the old ID stays empty, so the later comparison
                    ' only matches a new tip whose ID is also empty.
                    Dim curOldActiveTip As String = String.Empty
                    If cmd.IsActiveTip Then
                        curOldActiveTip = cmd.ActiveTipCommand.TipID
                    End If
                    ' Kept so cmd can be restored if the new tip turns out to be redundant.
                    Dim curPrevCmd As PCDLRN.Command = cmd
                    cmd = curCommands.Add(OBTYPE.ob_tip, True)
                    With cmd.ActiveTipCommand
                        .SetShankVector(curV.I, curV.J, curV.K)
                        Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curOPR.ArmAssignment, False)
                        ' The same tip would change nothing, so the command is removed and the
                        ' caller keeps its previous position.
                        If String.Equals(.TipID, curOldActiveTip) Then
                            cmd.Remove()
                            cmd = curPrevCmd
                        Else
                            ' Only tip commands that stay in the program are wrapped and recorded
                            ' in the operation's list of added commands.
                            Dim curwr As New PCDWrapper.ClsCommandWrapper(cmd, Nothing)
                            curOPR.RecentAddedCommandsList.Add(curwr)

                        End If
                    End With
                End If
                Dim endTime As DateTime = DateTime.Now
                Dim deltaTime As New TimeSpan(endTime.Ticks - startTime.Ticks)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module SchreibeTip - BasedOnOPR", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

    End Sub

#End Region ' Public Functions



#Region " Private Functions"
#End Region ' Private Functions



End Class
End Namespace
