Namespace WriteFeaturesToPP
''' <summary>
''' Writes the plane-to-plane angle check for one inspection operation into the part program below
''' cmd.
''' </summary>
Public Class Schreibe_BA


#Region "TELRILIN_ANGLE Ebene-Ebene"
    Public Shared Sub Schreibe_TELRILIN_BA(ByRef cmd As PCDLRN.Command, ByVal curOPR As ProcessINSFile.ProcessINSFile.CSV_OPR)
        Try
            ' The RMEAS ID comes from the part program that holds cmd and is passed to every
            ' probing point written below.
            Dim RMEASID = curOPR.CSVFeature.Get_RMEASIDFromPartProgram(cmd.Parent)
            Dim parentCommands As PCDLRN.Commands = cmd.Parent
            parentCommands.InsertionPointAfter(cmd)

            '******************************************************************************************************
            '** Gehe zur Bewegungs-Koordinate  (Wird für Inner/Outer  sowie NONE_lmit_bewegen verwendet) 
            '******************************************************************************************************
            Dim BewegungsKoordinate As Math.WAI.Point = Nothing
            ' Derived for every operation, but only OUTER uses it. INNER clears it below, and
            ' every move is guarded by OUTER.
            BewegungsKoordinate = Schreibe_DMISLikeToPP.Berechne_BewegungspunktFürTELRILIN_EDGE(curOPR).Point 'Nur für die Bewegungs-Koordinate

            ' beim Innen-Test: KEINE vorgelagerte Bewegung durchführen
            If curOPR.InnerOuterType = ProcessINSFile.ProcessINSFile.CSV_OPR.ENUM_INNEROUTER.INNER Then
                ' With INNER cleared and all moves guarded by OUTER, an INNER operation gets no
                ' approach moves at all.
                BewegungsKoordinate = Nothing
            End If
            If curOPR.InnerOuterType = ProcessINSFile.ProcessINSFile.CSV_OPR.ENUM_INNEROUTER.OUTER Then
                'MOVE fährt und richtet auf das Zielmerkmal aus (da der Bohrer aktiv ist)
                Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, BewegungsKoordinate.X, BewegungsKoordinate.Y, BewegungsKoordinate.Z, curOPR.ArmAssignment)
            End If

            ' The four loops fix the probing order PRE_PROBING_PT1, PRE_PROBING_PT2, FORM_PT1,
            ' FORM_PT2, whatever the order in Pairs. Each writes only the first pair with its
            ' role. A missing role is skipped without error.
            For Each p In curOPR.Pairs
                ' Only this first point is followed by an extra arm assignment.
                If p.RoleName = "TELRILIN_PRE_PROBING_PT1" Then
                    'Zuordnen, Verschieben und Schreiben des Echtmerkmals im Punkt                 
                    ClsWriteFeaturesToPP.SchreibeAutoSurfaceFeatureForVWContourPoint(cmd, RMEASID, p, curOPR.ArmAssignment)

                    'zusätzlich Arm zuweisen 
                    Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curOPR.ArmAssignment, False)

                    'Outer MoveCommand
                    If curOPR.InnerOuterType = ProcessINSFile.ProcessINSFile.CSV_OPR.ENUM_INNEROUTER.OUTER Then
                        'MOVE fährt und richtet auf das Zielmerkmal aus (da der Bohrer aktiv ist)
                        Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, BewegungsKoordinate.X, BewegungsKoordinate.Y, BewegungsKoordinate.Z, curOPR.ArmAssignment)
                    End If
                    Exit For
                End If
            Next

            For Each p In curOPR.Pairs
                If p.RoleName = "TELRILIN_PRE_PROBING_PT2" Then
                    'Zuordnen, Verschieben und Schreiben des Echtmerkmals im Punkt                 
                    ClsWriteFeaturesToPP.SchreibeAutoSurfaceFeatureForVWContourPoint(cmd, RMEASID, p, curOPR.ArmAssignment)

                    'Outer MoveCommand
                    If curOPR.InnerOuterType = ProcessINSFile.ProcessINSFile.CSV_OPR.ENUM_INNEROUTER.OUTER Then
                        'MOVE fährt und richtet auf das Zielmerkmal aus (da der Bohrer aktiv ist)
                        Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, BewegungsKoordinate.X, BewegungsKoordinate.Y, BewegungsKoordinate.Z, curOPR.ArmAssignment)
                    End If
                    Exit For
                End If
            Next

            For Each p In curOPR.Pairs
                If p.RoleName = "TELRILIN_FORM_PT1" Then
                    'Zuordnen, Verschieben und Schreiben des Echtmerkmals im Punkt                 
                    ClsWriteFeaturesToPP.SchreibeAutoSurfaceFeatureForVWContourPoint(cmd, RMEASID, p, curOPR.ArmAssignment)

                    'Outer MoveCommand
                    If curOPR.InnerOuterType = ProcessINSFile.ProcessINSFile.CSV_OPR.ENUM_INNEROUTER.OUTER Then
                        'MOVE fährt und richtet auf das Zielmerkmal aus (da der Bohrer aktiv ist)
                        Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, BewegungsKoordinate.X, BewegungsKoordinate.Y, BewegungsKoordinate.Z, curOPR.ArmAssignment)
                    End If
                    Exit For
                End If
            Next

            For Each p In curOPR.Pairs
                If p.RoleName = "TELRILIN_FORM_PT2" Then
                    'Zuordnen, Verschieben und Schreiben des Echtmerkmals im Punkt                 
                    ClsWriteFeaturesToPP.SchreibeAutoSurfaceFeatureForVWContourPoint(cmd, RMEASID, p, curOPR.ArmAssignment)

                    'Outer MoveCommand
                    If curOPR.InnerOuterType = ProcessINSFile.ProcessINSFile.CSV_OPR.ENUM_INNEROUTER.OUTER Then
                        'MOVE fährt und richtet auf das Zielmerkmal aus (da der Bohrer aktiv ist)
                        Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, BewegungsKoordinate.X, BewegungsKoordinate.Y, BewegungsKoordinate.Z, curOPR.ArmAssignment)
                    End If
                    Exit For
                End If
            Next

            ' Places the insertion point after cmd again before returning.
            parentCommands.InsertionPointAfter(cmd)

        Catch ex As Exception
            ' Errors are shown and swallowed. Commands written before the failure stay in the part
            ' program.
            System.Windows.MessageBox.Show(ex.Message, "Schreibe_TELRILIN_BA()", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
        End Try

    End Sub

#End Region

End Class
End Namespace
