' Moves the program's insertion point so that new commands land right behind the command named
' like the current CSV feature. A toolkit command that carries non-empty toolkit data under the
' key "VWMP" moves the insertion back by one command. When no command has that name, writing
' continues after the program's last command. The function returns True on success and False if
' anything throws.
Option Strict Off
Option Explicit On

Imports Common
Imports PCDLRN
Imports Common.ProcessINSFile

Namespace WriteFeaturesToPP
Module Module_PublicMethods
    '
    Public Function Move_InsertionPointBehindReferenceFeature(ByVal curCSVFeature As ProcessINSFile.ProcessINSFile.ClsCSVFeature, ByVal allCSVFeatures As ProcessINSFile.ProcessINSFile.ClsCSVFeatures, ByRef Cmds As Commands) As Boolean
        Move_InsertionPointBehindReferenceFeature = False
        Try
            ' The command list is searched by the feature's name, so the target command must share
            ' that name for the first branch to run.
            Dim ReferenceCMD As Command = Cmds.Item(curCSVFeature.CSVFeatureName)
            If ReferenceCMD IsNot Nothing Then
                If ReferenceCMD.IsToolkitCommand AndAlso Not String.IsNullOrEmpty(ReferenceCMD.GetToolkitData("VWMP").ToString) Then
                    ' Prev shifts the reference to the preceding command, so the insertion lands
                    ' before this toolkit command instead of after it.
                    ReferenceCMD.Prev()
                End If
                Cmds.InsertionPointAfter(ReferenceCMD)
            Else
                '                                                                           the Feature before which we should write 
                '                                                                           couldn't be found, so use the one before which we last wrote
                ReferenceCMD = Cmds.LastCommand
                Cmds.InsertionPointAfter(ReferenceCMD)
            End If
            '                                                                           changed 29.08.07
            Move_InsertionPointBehindReferenceFeature = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module_PublicMethods - Move_InsertionPointBehindReferenceFeature()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Function
End Module
End Namespace
