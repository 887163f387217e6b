Imports PCDLRN

Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.ProcessThePPCommands.ProcessThePPCommands
Imports Common.PCDWrapper
Imports Common.WriteToPCD.WriteFeaturesToPP

Namespace WriteAusrichtungNS
Module Module_NPVerschiebungAufCSVFeature

    ''' <summary>
    ''' Schreiben - eine Verschiebung des Nullpunktes in den Mittelpunkt des Features
    ''' </summary>
    ''' <param name="cmd"></param>
    ''' <param name="curCSVFeature"></param>
    Public Sub Schreibe_NPVerschiebungInDenSollmittelpunktDesFeatures(ByRef cmd As Command, ByVal curCSVFeature As ClsCSVFeature)
        ' Writes an alignment block (start, translations, end) that moves the origin into the
        ' feature's nominal centre. On return, cmd points at the closing align command, so the
        ' caller keeps writing behind it.
        Try

            Dim cmds As Commands = cmd.Parent

            ''''''''''''''''''''''''''''''''''''''''''''
            'Weiterhin die Verschiebung des Nullpunktes in den Mittelpunkt des Features, welches ich betrachte:
            ' Dabei muss die nächste Verschiebung auf das Feature als Ziel-Argument übernehmen
            ' 2.Schritt: Verschiebung des aktuellen KSY in den Soll-Mittelpunkt des Kreises
            ' Blick in die Datei: Es gibt kreisförmige Features, Langlöcher, N-Ecke, etc. also muss ich das für jeden Typen des Rundlochs abgreifen können
            ' Hier: VWMP 1,2,4

#Region "Kommentar schreiben"
            ' This only picks the report comment. Types without a case get a single $$ line with
            ' the feature name and arm assignment instead of the step-2 text.
            Select Case curCSVFeature.EnumVWMP
                Case ENUM_VWMP.KREISLOCH, ENUM_VWMP.KREISLOCH_FAST_SIZE 'VWMP: 1,2
                    Call Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 2: Verschiebung des aktuellen Koordinatensystems in den Soll-Mittelpunkt des Rundloches"}, curCSVFeature, ENUM_SCHRITT.VERSCHIEBEN_IN_DEN_SOLL_MITTELPUNKT_DES_FEATURES)
                Case ENUM_VWMP.KREISLOCH_FLAECHENSCHNITTPUNKT 'VWMP: 4
                    Call Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 2: Verschiebung des aktuellen Koordinatensystems", "in den Soll-Flächenschnittpunkt des Rundloches"}, curCSVFeature, ENUM_SCHRITT.VERSCHIEBEN_IN_DEN_SOLL_MITTELPUNKT_DES_FEATURES)
                Case ENUM_VWMP.LANGLOCH, ENUM_VWMP.LANGLOCH_SLOTHOLE, ENUM_VWMP.LANGLOCH_FLAECHENSCHNITTPUNKT 'VWMP: 5,6,7
                    Call Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 2: Verschiebung des aktuellen Koordinatensystems in den Soll-Mittelpunkt des Langloches"}, curCSVFeature, ENUM_SCHRITT.VERSCHIEBEN_IN_DEN_SOLL_MITTELPUNKT_DES_FEATURES)
                Case ENUM_VWMP.RECHTECKLOCH, ENUM_VWMP.RECHTECKLOCH_FAST_SIZE 'VWMP: 8,9
                    Call Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 2: Verschiebung des aktuellen Koordinatensystems in den Soll-Mittelpunkt des Rechteckloches"}, curCSVFeature, ENUM_SCHRITT.VERSCHIEBEN_IN_DEN_SOLL_MITTELPUNKT_DES_FEATURES)
                Case ENUM_VWMP.NECK_OCTAGON, ENUM_VWMP.NECK_OCTAGON_FAST_SIZE 'VWMP: 11,12
                    Call Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 2: Verschiebung des aktuellen Koordinatensystems in den Soll-Mittelpunkt des N-Eckloches"}, curCSVFeature, ENUM_SCHRITT.VERSCHIEBEN_IN_DEN_SOLL_MITTELPUNKT_DES_FEATURES)
                Case ENUM_VWMP.NECK_OCTAGON_FLAECHENSCHNITTPUNKT 'VWMP: 13
                    Call Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 2: Verschiebung des aktuellen Koordinatensystems in den Soll-Flächenschnittpunkt des N-Eckloches"}, curCSVFeature, ENUM_SCHRITT.VERSCHIEBEN_IN_DEN_SOLL_MITTELPUNKT_DES_FEATURES)
                Case ENUM_VWMP.KRAGENLOCH, ENUM_VWMP.KRAGENLOCH_100_ZIFFERN, ENUM_VWMP.KRAGENLOCH_FAST_SIZE 'VWMP: 14,15,16
                    Call Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 2: Verschiebung des aktuellen Koordinatensystems in den", "Soll-Mittelpunkt des Kragenrundloches"}, curCSVFeature, ENUM_SCHRITT.VERSCHIEBEN_IN_DEN_SOLL_MITTELPUNKT_DES_FEATURES)
                Case ENUM_VWMP.KRAGENLANGLOCH 'VWMP: 20
                    Call Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 2: Verschiebung des aktuellen Koordinatensystems in den Soll-Mittelpunkt des Kragenlangloche"}, curCSVFeature, ENUM_SCHRITT.VERSCHIEBEN_IN_DEN_SOLL_MITTELPUNKT_DES_FEATURES)
                Case Else
                    Call Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, "$$ NULLPUNKT INS ELEMENT " & curCSVFeature.CSVFeatureName, curCSVFeature.ArmAssignment)
            End Select
#End Region

            ' Okay; jetzt muss ich den Messpunkt finden
            Dim nextFeatureID As String = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)

            ' Bei der Verschiebung die ID festhalten ( muss ich auch im zentralen Ausrichtbefehl machen)
            m_AlignmentID_LearnMode = nextFeatureID

            ' The first reference of the new alignment is the name PC-DMIS returns for this
            ' language string, followed by the currently active alignment.
            Dim strNominal As String = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")").StringValue
            Dim strCurrentID As String = cmds.CurrentAlignment.ID

            Dim arrExp() As String = {strNominal, strCurrentID}

            Dim strTELRILIN_MEASURE_REF As String = curCSVFeature.GetTELRILIN_MEASURE_REF

            ''' neue Logik
            If curCSVFeature.Parent.CSVSettings.IsWriteRMEASReferences = False Then
                ' With RMEAS references switched off, the alignment always starts from WKS with no
                ' second reference. Clearing the measure reference forces the nominal X/Y/Z branch
                ' below.
                arrExp = {"WKS", ""}
                strTELRILIN_MEASURE_REF = String.Empty
            End If
            ' 309349 -----------------------------------------------------------------------------------------------------------------------


            cmd = cmds.Add(OBTYPE.kALIGN, True)
            Call Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False) ' 16.6.2017
            cmd.Marked = True
            cmd.PutText(nextFeatureID, ENUM_FIELD_TYPES.enFld_LRN_Id, 0)
            cmd.PutText(arrExp(0), ENUM_FIELD_TYPES.enFld_REF_Id, 1)
            cmd.PutText(arrExp(1), ENUM_FIELD_TYPES.enFld_REF_Id, 2)
            ' The alignment is created in this mode while its content is written. It is switched
            ' over only after the translations exist.
            cmd.SetToggleString(2, ENUM_FIELD_TYPES.enFld_Activate, 0) '= IDENT
            ' This start command's UID is kept module-wide. The dummy variant finds the command
            ' again through it, and later steps rely on it as the last alignment.
            cmd.GetUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)
            Dim UID1 As New ClsUID(cmd) ' Den merke ich mir zum Schluss (unmittelbar hinter diesen Befehl soll sortiert werden aufsteigend aufgrund von Soll-Featuretypen, Datum, Uhrzeit)

            ' Ausrichtbefehl aus der ersten Messung soll verfügbar sein..
            cmd = cmds.Add(OBTYPE.kALIGN_CMD, True)
            Call Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False) ' 16.6.2017
            cmd.Marked = True


            ' The closing align command is created before the translations. Its UID is the only
            ' way back to the end of the block afterwards.
            Dim UID2 As New ClsUID(cmd) ' Den merke ich mir zum Schluss (ich muss wieder darauf, wenn ich die Iterationswerte übertragen möchte)


            ' Suche nach dem absoluten Anfang.. Und den finde ich über die vorherige UID
            cmd = UID1.FindCommandAndPositionCursorBehindIt

            ' Without a measure reference, the origin moves to the feature's nominal coordinates.
            ' Each axis uses its own toggle index, so the three blocks are not interchangeable.
            If String.IsNullOrEmpty(strTELRILIN_MEASURE_REF) = True Then


                cmd = cmds.Add(OBTYPE.kALIGN_VAR, True) ' X-Achse (WKS) - Wert
                Call Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False) ' 16.6.2017
                cmd.Marked = True
                cmd.SetToggleString(2, ENUM_FIELD_TYPES.enFld_EnableText, 0) '='WKS
                cmd.PutText(curCSVFeature.X, ENUM_FIELD_TYPES.enFld_AlignText, 0) ' X-Wert

                cmd = cmds.Add(OBTYPE.kALIGN_VAR, True) ' Y-Achse (WKS) - Wert
                Call Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False) ' 16.6.2017
                cmd.Marked = True
                cmd.SetToggleString(3, ENUM_FIELD_TYPES.enFld_EnableText, 0) '='WKS
                cmd.PutText(curCSVFeature.Y, ENUM_FIELD_TYPES.enFld_AlignText, 0) ' Y-Wert

                cmd = cmds.Add(OBTYPE.kALIGN_VAR, True) ' Z-Achse (WKS) - Wert
                Call Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False) ' 16.6.2017
                cmd.Marked = True
                cmd.SetToggleString(1, ENUM_FIELD_TYPES.enFld_EnableText, 0) '='WKS
                cmd.PutText(curCSVFeature.Z, ENUM_FIELD_TYPES.enFld_AlignText, 0) ' Z-Wert

            Else
                ' Dann muss ich über die RMEAS-Referenz vorgehen
                'RMEAS wird geschrieben wenn man ein Bezugsfeature hat

                Dim curCSVFeature_TELRILIN_MEASURE As ClsCSVFeature = curCSVFeature.Parent.FindCSVFeatureByName(strTELRILIN_MEASURE_REF)
                ' If the named reference feature does not exist, no translation is written, and
                ' the alignment stays at its references without a shift.
                If Not curCSVFeature_TELRILIN_MEASURE Is Nothing Then
                    Call Module_RMEASAusrichtung.Schreibe_RMEASAusrichtung(cmd, curCSVFeature_TELRILIN_MEASURE, curCSVFeature, Nothing)
                End If

            End If


            ' Fokus auf Erstbefehl
            cmd = UID1.FindCommandAndPositionCursorBehindIt
            ' The mode is switched only now that the block is complete. The transformation matrix
            ' is read after this and the redraw, so it reflects the final content.
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.enFld_Activate, 0) ' REAL
            cmd.SetToggleString(2, ENUM_FIELD_TYPES.enFld_Activate, 0) '= KAR
            cmd.ReDraw()

            ' 17.5.2017

            ' Transformationsmatrix behalten
            m_CadToPartDMISMatrix = cmd.AlignmentCommand.CadToPartMatrix

            cmd.ReDraw()


            ' Cursor an die neueste Position
            cmd = UID2.FindCommandAndPositionCursorBehindIt

            ' kein Redraw hier..

        Catch ex As Exception
            ' On failure, the error is only reported. cmd keeps whatever command it pointed to
            ' when the exception occurred, and the block may be incomplete.
            Call GenericExeptionMessage(ex, "Module_NPVerschiebungAufCSVFeature - Schreibe_NPVerschiebungInDenSollmittelpunktDesFeatures()")
        End Try
    End Sub

    ''' <summary>
    ''' Schreibe eine Verschiebung mit DUMMY-Ausrichtungen
    ''' </summary>
    ''' <param name="cmd"></param>
    ''' <param name="curCSVFeature"></param>
    Public Sub Schreibe_NPVerschiebungDummy(ByRef cmd As Command, ByVal curCSVFeature As ClsCSVFeature)

        ' This variant does the same shift without the comment. It writes the translations right
        ' after the start command and the closing command after them, so no cursor repositioning
        ' is needed.
        Try

            Dim cmds As Commands = cmd.Parent

            ' Okay; jetzt muss ich den Messpunkt finden
            Dim nextFeatureID As String = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)

            m_AlignmentID_LearnMode = nextFeatureID

            Dim strNominal As String = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")").StringValue
            Dim strCurrentID As String = cmds.CurrentAlignment.ID

            Dim arrExp() As String = {strNominal, strCurrentID}

            Dim strTELRILIN_MEASURE_REF As String = curCSVFeature.GetTELRILIN_MEASURE_REF

            ''' neue Logik
            If curCSVFeature.Parent.CSVSettings.IsWriteRMEASReferences = False Then
                arrExp = {"WKS", ""}
                ' Clearing the reference guarantees the nominal X/Y/Z branch, whatever the feature
                ' holds.
                strTELRILIN_MEASURE_REF = String.Empty ' definitiv!
            End If
            ' 309349 -----------------------------------------------------------------------------------------------------------------

            cmd = cmds.Add(OBTYPE.kALIGN, True)
            Call Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False) ' 16.6.2017
            cmd.Marked = True
            cmd.PutText(nextFeatureID, ENUM_FIELD_TYPES.enFld_LRN_Id, 0)
            cmd.PutText(arrExp(0), ENUM_FIELD_TYPES.enFld_REF_Id, 1)
            cmd.PutText(arrExp(1), ENUM_FIELD_TYPES.enFld_REF_Id, 2)
            cmd.SetToggleString(2, ENUM_FIELD_TYPES.enFld_Activate, 0) '= IDENT
            ' The start command is found again below through this stored UID, because cmd moves on
            ' with every Add.
            cmd.GetUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)


            If String.IsNullOrEmpty(strTELRILIN_MEASURE_REF) = True Then

                cmd = cmds.Add(OBTYPE.kALIGN_VAR, True) ' X-Achse (WKS) - Wert
                Call Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False) ' 16.6.2017
                cmd.Marked = True
                cmd.SetToggleString(2, ENUM_FIELD_TYPES.enFld_EnableText, 0) '='WKS
                cmd.PutText(curCSVFeature.X, ENUM_FIELD_TYPES.enFld_AlignText, 0) ' X-Wert

                cmd = cmds.Add(OBTYPE.kALIGN_VAR, True) ' Y-Achse (WKS) - Wert
                Call Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False) ' 16.6.2017
                cmd.Marked = True
                cmd.SetToggleString(3, ENUM_FIELD_TYPES.enFld_EnableText, 0) '='WKS
                cmd.PutText(curCSVFeature.Y, ENUM_FIELD_TYPES.enFld_AlignText, 0) ' Y-Wert

                cmd = cmds.Add(OBTYPE.kALIGN_VAR, True) ' Z-Achse (WKS) - Wert
                Call Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False) ' 16.6.2017
                cmd.Marked = True
                cmd.SetToggleString(1, ENUM_FIELD_TYPES.enFld_EnableText, 0) '='WKS
                cmd.PutText(curCSVFeature.Z, ENUM_FIELD_TYPES.enFld_AlignText, 0) ' Z-Wert

            Else

                Dim curCSVFeature_TELRILIN_MEASURE As ClsCSVFeature = curCSVFeature.Parent.FindCSVFeatureByName(strTELRILIN_MEASURE_REF)
                If Not curCSVFeature_TELRILIN_MEASURE Is Nothing Then
                    Call Module_RMEASAusrichtung.Schreibe_RMEASAusrichtung(cmd, curCSVFeature_TELRILIN_MEASURE, curCSVFeature, Nothing)
                End If

            End If


            ' The closing command is added last, behind the translations or the RMEAS commands.
            cmd = cmds.Add(OBTYPE.kALIGN_CMD, True)
            Call Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False) ' 16.6.2017
            cmd.Marked = True

            ' Erstmal unter Vorbehalt die Transformationsmatrix gewinnen ( muss erst noch bestimmt werden
            ' 31.5.2017
            Dim UID2 As New oCmdUid
            cmd.GetUniqueID(UID2.Hi, UID2.Lo)

            ' The matrix is read from the start command of the block, not from the closing
            ' command.
            cmd = cmds.FindByUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)

            cmd.ReDraw() ' scheinbar ja wichtig.. ansonsten gibts immer GeoSystem-fehler.. obwohl.. Das berechnet sich doch noch

            ' 17.5.2017

            ' Transformationsmatrix beim Vollständigen Ausrichtbefehl rausziehen
            m_CadToPartDMISMatrix = cmd.AlignmentCommand.CadToPartMatrix

            cmd.ReDraw()

            ' OKAY; Das hier funktioniert nur über die UID..
            cmd = cmds.FindByUniqueID(UID2.Hi, UID2.Lo)

            ' hier kein Redraw

        Catch ex As Exception
            Call GenericExeptionMessage(ex, "Module_NPVerschiebungAufCSVFeature - Schreibe_NPVerschiebungDummy()")
        End Try

    End Sub

End Module
End Namespace
