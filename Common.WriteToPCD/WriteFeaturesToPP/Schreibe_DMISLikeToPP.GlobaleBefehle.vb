' Writes commands into a part program through the PCDLRN automation interface: comment blocks,
' selectable group start/end pairs, and the measuring sequence for VW edge points. Each writer
' takes cmd ByRef, inserts its commands after it and leaves cmd on the last command it wrote. The
' insertion point is then moved behind that command, so chained calls append in order. The
' edge-point writer combines the comment writers, the hit writers, move commands, prehit/retract
' overrides and a trans-offset alignment for each point in the module-level point list. Exceptions
' are caught and shown in a message box; the caller gets False or a partial list.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Windows.Forms
Imports Common.BasisKlassen
Imports Common.Math
Imports Common.PCDWrapper
Imports Common.Math.WAI
Imports Common.CommonEnumerations
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.ProcessINSFile.ProcessINSFile.ENUM_SCHRITT
Imports Common.ProcessINSFile.VWLochmessung
Imports Common.WriteToPCD.WriteFeaturesToPP.Module_AusrichtungTransOffset_VW_HIT
Imports Common.WriteToPCD.WriteFeaturesToPP.Module_Schreibe_Sonderlocher

Namespace WriteFeaturesToPP

    Partial Public Module Schreibe_DMISLikeToPP


#Region "Schreibe Globale Befehle"

        ''' <summary>
        ''' Writes the header and value lines as one two-line comment, then one comment per imported
        ''' CSV line, reporting progress after each line.
        ''' </summary>
        Public Function Schreibe_IXVIVANIppHeaderKommentare(ByRef cmd As PCDLRN.Command, ByVal HeaderLine As String, ByVal ValueLine As String,
                                                        ByVal _CSVFeatures As ClsCSVFeatures,
                                                        ByVal _bwAsync As BackgroundWorker) As Boolean
            ' Stays False unless every line has been written; a Nothing list fails at Count after
            ' the header comment is already in the program.
            Schreibe_IXVIVANIppHeaderKommentare = False
            Dim curList As List(Of String) = Nothing
            Try
                curList = _CSVFeatures.ImportLinesFromCSVFileList
                Call Schreibe_KommentarNoReport(cmd, (New String() {HeaderLine, ValueLine}), ENUM_ARMASSIGNMENT.NONE)
                ' The maximum equals the line count, so the bar is full after the last line.
                Dim statInfo As New ClsStatusBarInfo With {.PGBMaximum = curList.Count, .Message = "Writing IXVIVANIpp Header..."}
                For Each curComment As String In curList
                    ' IndexOf returns the first match, so a repeated CSV line reports the position
                    ' of its earlier copy and the progress value steps back.
                    Dim curIndex As Integer = curList.IndexOf(curComment)
                    Call Schreibe_KommentarNoReport(cmd, curComment, ENUM_ARMASSIGNMENT.NONE)
                    statInfo.Value = curIndex + 1
                    ' BackgroundWorker.ReportProgress throws if the worker does not report
                    ' progress; that exception ends the loop and the function returns False.
                    _bwAsync.ReportProgress(curIndex + 1, statInfo)
                Next
                Schreibe_IXVIVANIppHeaderKommentare = True
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Schreibe_DMISLikeToPP - Schreibe_IXVIVANIppHeaderKommentare", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Function

        ''' <returns>Gibt einen boolean Wert zurück, True - Alles i.O. Ansonsten False</returns>
        Public Function Schreibe_Gruppe(ByRef cmd As PCDLRN.Command, ByVal GroupID As String, ByVal ArmAssignment As ENUM_ARMASSIGNMENT, ByRef uidStartGroup As ClsUID, ByRef uidEndGroup As ClsUID) As Boolean
            ' Adds a group start after cmd and the matching end right after it, then moves back so
            ' following commands land inside the group.
            Schreibe_Gruppe = False
            Try
                Dim TmpCmdCol As PCDLRN.Commands = cmd.Parent
                TmpCmdCol.InsertionPointAfter(cmd)
                'Start Selectable Group
                cmd = TmpCmdCol.Add(PCDLRN.OBTYPE.OB_GRUPPE, True)
                Sub_AssignArm(cmd, ArmAssignment, False)
                cmd.Marked = True
                ' The group ID goes into a text field of the start command.
                cmd.PutText(GroupID, 2, 0)
                ' Both UIDs are handed back so the caller can find the group bounds later.
                uidStartGroup = New ClsUID(cmd)
                'End Selectable Group
                cmd = TmpCmdCol.Add(PCDLRN.OBTYPE.OB_GRUPPE_ENDE, True)
                Sub_AssignArm(cmd, ArmAssignment, False)
                cmd.Marked = True
                uidEndGroup = New ClsUID(cmd)
                ' Prev moves cmd from the end command onto the group start; the insertion point
                ' after it puts later commands between start and end.
                cmd.Prev() 'One up
                TmpCmdCol.InsertionPointAfter(cmd)
                Schreibe_Gruppe = True
            Catch ex As Exception
                Call GenericExeptionMessage(ex, "Schreibe_Gruppe")
            End Try
        End Function

        ''' <returns>Gibt einen boolean Wert zurück, True - Alles i.O. Ansonsten False</returns>
        Public Function Schreibe_Gruppe2(ByRef cmd As PCDLRN.Command, ByVal GroupID As String, ByVal ArmAssignment As ENUM_ARMASSIGNMENT, ByRef uidStartGroup As ClsUID, ByRef uidEndGroup As ClsUID) As Boolean
            ' Builds the same start/end pair as Schreibe_Gruppe, but starts at the current
            ' insertion point instead of moving it after cmd first.
            Schreibe_Gruppe2 = False
            Try
                Dim TmpCmdCol As PCDLRN.Commands = cmd.Parent
                'End Selectable Group
                cmd = TmpCmdCol.Add(PCDLRN.OBTYPE.OB_GRUPPE_ENDE, True)
                Sub_AssignArm(cmd, ArmAssignment, False)
                cmd.Marked = True
                uidEndGroup = New ClsUID(cmd)
                cmd.ReDraw()
                ' Stepping back to the command before the end and inserting after it places the
                ' start directly in front of the end.
                cmd.Prev() 'One up
                TmpCmdCol.InsertionPointAfter(cmd)
                'Start Selectable Group
                cmd = TmpCmdCol.Add(PCDLRN.OBTYPE.OB_GRUPPE, True)
                Sub_AssignArm(cmd, ArmAssignment, False)
                cmd.Marked = True
                cmd.PutText(GroupID, 2, 0)
                uidStartGroup = New ClsUID(cmd)
                cmd.ReDraw()
                ' With the insertion point after the start, cmd and later inserts sit inside the
                ' group.
                TmpCmdCol.InsertionPointAfter(cmd)
                Schreibe_Gruppe2 = True
            Catch ex As Exception
                Call GenericExeptionMessage(ex, "Schreibe_Gruppe2")
            End Try
        End Function

        ''' <summary>
        ''' Updates the second status bar with the current VW norm step, then writes the step
        ''' comment only if the CSV settings enable writing norm steps.
        ''' </summary>
        Public Function Schreibe_KommentarNoReport(ByRef cmd As PCDLRN.Command, ByVal curComment() As String, ByVal _CSVFeature As ClsCSVFeature, ByVal SchrittInVWNorm As ENUM_SCHRITT) As Boolean
            Schreibe_KommentarNoReport = False
            Dim ListName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", ConstClassName, "Schreibe_KommentarNoReport")
            Try
                Dim SchrittInDerMethode As String = String.Empty
                ' The connector word follows the UI culture; any other language leaves it empty,
                ' giving a double space in the status text.
                Select Case CultureInfo.CurrentCulture.TwoLetterISOLanguageName
                    Case "de"
                        SchrittInDerMethode = "von"
                    Case "en"
                        SchrittInDerMethode = "of"
                    Case "cs"
                        SchrittInDerMethode = "z"
                End Select
                ' Parsing the enum's own name returns the same member, and assigning it to an
                ' Integer gives its underlying value; that value is both the progress value and
                ' the step number shown.
                Dim SchrittInVWNormPart2 As Integer = [Enum].Parse(GetType(ENUM_SCHRITT), SchrittInVWNorm.ToString)
                Dim LochartColumn As String = _CSVFeature.EnumVWMP.ToString
                Dim SchrittsUsed As Integer = _CSVFeature.GetStepsForVWNorm

                If (_CSVFeature.StatusBarInfoTwo IsNot Nothing) Then
                    _CSVFeature.StatusBarInfoTwo.Value = SchrittInVWNormPart2
                    ' For example, with a German culture, hole type A, a step value of 16 and 27
                    ' steps, the text reads "A 16 von 27".
                    _CSVFeature.StatusBarInfoTwo.Text = String.Format(CultureInfo.CurrentCulture, "{0} {1} {2} {3}", {LochartColumn, SchrittInVWNormPart2, SchrittInDerMethode, SchrittsUsed})
                    ' The background worker is only reached when a second status object exists.
                    Call _CSVFeature.AsyncBackgroundWorker.ReportProgress(SchrittInVWNormPart2, _CSVFeature.StatusBarInfoTwo)
                End If

                ' Progress is reported even when the comment is suppressed; cmd is then unchanged,
                ' so the caller's next insert follows the previous command.
                If _CSVFeature.CSVSettings.IsVWNormSchritteSchreiben Then
                    Call Schreibe_KommentarNoReport(cmd, curComment, _CSVFeature.ArmAssignment)
                End If
                Schreibe_KommentarNoReport = True
            Catch ex As Exception
                Call MessageBox.Show(ex.Message, ListName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Function

        ''' <summary>
        ''' Inserts a single-line comment directly after cmd and leaves cmd on it.
        ''' </summary>
        Public Function Schreibe_KommentarNoReport(ByRef cmd As PCDLRN.Command, ByVal curComment As String, ByVal ArmAssignment As ENUM_ARMASSIGNMENT) As Boolean
            Schreibe_KommentarNoReport = False
            Dim ListName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", ConstClassName, "Schreibe_KommentarNoReport")
            Try
                Dim TmpCmdCol As PCDLRN.Commands = cmd.Parent
                ' Moving the insertion point to cmd first puts the comment right after the
                ' caller's command, not at some earlier position.
                TmpCmdCol.InsertionPointAfter(cmd)
                cmd = TmpCmdCol.Add(PCDLRN.OBTYPE.OB_KOMMENTAR, True)
                Sub_AssignArm(cmd, ArmAssignment, False)
                cmd.Marked = True
                cmd.SetToggleString(4, PCDLRN.ENUM_FIELD_TYPES.F_MODE, 0)
                ' The text goes into the first line of the comment; the mode and end toggles are
                ' set around it.
                cmd.PutText(curComment, PCDLRN.ENUM_FIELD_TYPES.F_LINE, 1)
                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.F_ENDE, 0)
                ' Moving the insertion point behind the new comment lets successive calls append
                ' in order.
                TmpCmdCol.InsertionPointAfter(cmd)
                Schreibe_KommentarNoReport = True
            Catch ex As Exception
                Call MessageBox.Show(ex.Message, ListName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Function


        ''' <summary>
        ''' Inserts one comment command holding every array element as its own line, numbered from 1
        ''' in array order.
        ''' </summary>
        Public Function Schreibe_KommentarNoReport(ByRef cmd As PCDLRN.Command, ByVal curComment() As String, ByVal ArmAssignment As ENUM_ARMASSIGNMENT) As Boolean
            Schreibe_KommentarNoReport = False
            Dim ListName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", ConstClassName, "Schreibe_KommentarNoReport")
            Try
                Dim TmpCmdCol As PCDLRN.Commands = cmd.Parent
                TmpCmdCol.InsertionPointAfter(cmd)
                cmd = TmpCmdCol.Add(PCDLRN.OBTYPE.OB_KOMMENTAR, True)
                Sub_AssignArm(cmd, ArmAssignment, False)
                cmd.Marked = True
                cmd.PutText("", 2, 0)
                cmd.SetToggleString(4, PCDLRN.ENUM_FIELD_TYPES.F_MODE, 0)
                ' The Comment interface allows writing lines by index; an empty array leaves the
                ' comment with no lines set.
                Dim Kommentar As PCDLRN.Comment = cmd.CommentCommand
                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.F_ENDE, 0)
                Dim curLine As Integer = 1
                For Each Zeile As String In curComment
                    Kommentar.SetLine(curLine, Zeile)
                    curLine += 1
                Next
                TmpCmdCol.InsertionPointAfter(cmd)
                Schreibe_KommentarNoReport = True
            Catch ex As Exception
                Call MessageBox.Show(ex.Message, ListName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Function

        ''' <summary>
        ''' Writes the measuring sequence for each prepared VW edge point and returns the points
        ''' whose sequence finished, in loop order.
        ''' </summary>
        Public Function Schreibe_VWEdgePointMessung_DMISLike(ByRef cmd As PCDLRN.Command, ByRef curCSVFeature As ClsCSVFeature) As List(Of clsVWEdgePoint)

            Dim ListName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", ConstClassName, "Schreibe_VWEdgePointMessung_DMISLike")
            Dim writtenVwEdgePoints As New List(Of clsVWEdgePoint)
            Try
                Dim TmpCmdCol As PCDLRN.Commands = cmd.Parent
                Dim MomentaneKorrektur As New Vektor3
                Dim SchnittpunktVektor As New Vektor3
                Dim MomentanePosVecFromCADToPart As New Vektor3
                Dim koni_Schnittpunkt As New Point

                ' The stored matrix is used for flagged features and the current alignment's
                ' matrix otherwise; it only affects the offset hit for hole type A.
                Dim ActMatrix As PCDLRN.DmisMatrix
                If (curCSVFeature.IsMarkedForFlipVector) Then
                    ActMatrix = m_CadToPartDMISMatrix
                Else
                    ActMatrix = TmpCmdCol.CurrentAlignment.AlignmentCommand.CadToPartMatrix
                End If
                ' The module-level normal, orientation and center are converted with the stored
                ' matrix, whatever the flip flag says.
                Call Transform_VectorForward_CADToPart(m_CadToPartDMISMatrix, m_FeatureNormalVector)
                Call Transform_VectorForward_CADToPart(m_CadToPartDMISMatrix, m_FeatureOrientVector)
                Call Transform_PointForward_CADToPart(m_CadToPartDMISMatrix, m_FeatureCenter)

                ' Type A gets no header comment, because its step comments label the sequence
                ' instead.
                Select Case curCSVFeature.EnumVWMP
                    Case ENUM_VWMP.A
                    Case Else
                        Call Schreibe_KommentarNoReport(cmd, "$$ BEFEHLSFOLGE LOCHMESSUNG FUER " & curCSVFeature.CSVFeatureName, curCSVFeature.ArmAssignment)
                End Select

                ' Prehit and retract are read once, before any overrides, so they can be restored
                ' after each point.
                Dim FeaturePrehit As Double = GetCurrentPrehit(cmd)
                Dim FeatureRetract As Double = GetCurrentRetract(cmd)
                Dim usedMessStratgyName As String = curCSVFeature.GetMessStrategyName

                ' Per point: optional step comment, surface hit, for type A an alignment shift,
                ' move, raised prehit/retract, feature hit, restore, move back.
                For Each addPointForVWEdgeHit As clsVWEdgePoint In m_VW_PointsForFeatureMeasurement
                    ' Step comments exist only for indices 0 to 3; further points are written
                    ' without them.
                    Dim vwEdgePointIndex As Integer = m_VW_PointsForFeatureMeasurement.IndexOf(addPointForVWEdgeHit)

                    Select Case curCSVFeature.EnumVWMP
                        Case ENUM_VWMP.A
                            Select Case vwEdgePointIndex
                                Case 0
                                    Call Schreibe_KommentarNoReport(cmd, New String() {"Schritt 16: Messung des ersten Flächenreferenzpunktes 2 mm vom Soll-Lochrand"}, curCSVFeature, ENUM_SCHRITT.Schritt16)
                                Case 1
                                    Call Schreibe_KommentarNoReport(cmd, New String() {"Schritt 19: Messung des zweiten Flächenreferenzpunktes 2 mm vom Soll-Lochrand"}, curCSVFeature, ENUM_SCHRITT.Schritt19)
                                Case 2
                                    Call Schreibe_KommentarNoReport(cmd, New String() {"Schritt 22: Messung des dritten Flächenreferenzpunktes 2 mm vom Soll-Lochrand"}, curCSVFeature, ENUM_SCHRITT.Schritt22)
                                Case 3
                                    Call Schreibe_KommentarNoReport(cmd, New String() {"Schritt 25: Messung des vierten Flächenreferenzpunktes 2 mm vom Soll-Lochrand"}, curCSVFeature, ENUM_SCHRITT.Schritt25)
                            End Select
                    End Select


                    ' Without a stored ID, the new hit's ID is saved on the point. With one, the
                    ' hit is written again and renamed to that ID, and only this branch shifts the
                    ' alignment.
                    If String.IsNullOrEmpty(addPointForVWEdgeHit.HitOnSurfaceID) Then
                        addPointForVWEdgeHit.HitOnSurfaceID = Schreibe_HitForVWEdgePoint_OhneACTLThickness(cmd, addPointForVWEdgeHit.HitOnSurface, curCSVFeature, "<Current Alignment>")
                    Else
                        'Spalte aufstellen, ID aus der Spalte nehmen für den befehl, der unter hitonSurface angegeben ist
                        Call Schreibe_HitForVWEdgePoint_OhneACTLThickness(cmd, addPointForVWEdgeHit.HitOnSurface, curCSVFeature, "<Current Alignment>")
                        ' Renaming keeps the ID that the offset hit and later references use.
                        cmd.ID = addPointForVWEdgeHit.HitOnSurfaceID
                        'Ausrichtung fahren
                        Select Case curCSVFeature.EnumVWMP
                            Case ENUM_VWMP.A
                                ' The offset hit carries the surface point transformed with
                                ' ActMatrix plus its ID, so the trans-offset moves the coordinate
                                ' system into that measured point on all axes.
                                Dim OffsetHit As New clsVWHit
                                With OffsetHit
                                    .VP = Transform_VectorPointForward_CADToPart(ActMatrix, addPointForVWEdgeHit.HitOnSurface)
                                    .ID = addPointForVWEdgeHit.HitOnSurfaceID
                                End With
                                Select Case vwEdgePointIndex
                                    Case 0
                                        Call Schreibe_KommentarNoReport(cmd, New String() {"Schritt 17: Verschiebung des aktuellen KS in den Istpunkt 6"}, curCSVFeature, ENUM_SCHRITT.Schritt17)
                                    Case 1
                                        Call Schreibe_KommentarNoReport(cmd, New String() {"Schritt 20: Verschiebung des aktuellen KS in den Istpunkt 8"}, curCSVFeature, ENUM_SCHRITT.Schritt20)
                                    Case 2
                                        Call Schreibe_KommentarNoReport(cmd, New String() {"Schritt 23: Verschiebung des aktuellen KS in den Istpunkt 10"}, curCSVFeature, ENUM_SCHRITT.Schritt23)
                                    Case 3
                                        Call Schreibe_KommentarNoReport(cmd, New String() {"Schritt 26: Verschiebung des aktuellen KS in den Istpunkt 12"}, curCSVFeature, ENUM_SCHRITT.Schritt26)
                                End Select
                                Call Schreibe_AusrichtungTransOffset_VW_HIT(cmd, curCSVFeature, OffsetHit, TRANS_OFFSET_MODE.ALL_AXIS_MODE)
                        End Select

                    End If

                    ' Moves between the surface hit and the feature hit before the probe
                    ' approaches the edge.
                    Call Schreibe_MoveCommandVWEdgePoint(cmd, addPointForVWEdgeHit.MoveBetweenSurfaceAndFeatureHit, curCSVFeature.ArmAssignment)
                    ' These return whether prehit and retract were raised for the feature hit; the
                    ' flags decide below whether the values read before the loop are written back.
                    Dim SchreibePrehit As Boolean = Schreibe_PrehitToItsMaximumPossibleValueIfNeeded(cmd, curCSVFeature)
                    Dim SchreibeRetract As Boolean = Schreibe_RetractToItsMaximumPossibleValueIfNeeded(cmd, curCSVFeature)

                    ' The surface hit ID is passed to the feature hit as its label reference,
                    ' except for type A, where the surface hit already carries the label.
                    Dim ActMatrixHitID As String = addPointForVWEdgeHit.HitOnSurfaceID
                    ' beim Winkelverschneidungspunkt auf den Surface Band Punkt keinen Beschriftungstext angeben
                    ' der wird mit dem Hit auf Surface zu gleich beim Flanschverschneidungspunkt beschriftet
                    ' -> sonst gedoppeltes POINT#### Symbol
                    Select Case curCSVFeature.EnumVWMP
                        Case ENUM_VWMP.A
                            ActMatrixHitID = String.Empty
                    End Select

                    ' Same pattern as the surface hit: the first pass stores the generated ID, and
                    ' later passes rename the new hit to the stored one.
                    If String.IsNullOrEmpty(addPointForVWEdgeHit.HitOnFeatureID) Then
                        'Spalte aufstellen, ID in die Spalte eintragen für den befehl, der unter hithonFeature angegeben ist
                        addPointForVWEdgeHit.HitOnFeatureID = Schreibe_HitForVWEdgePoint_OhneACTLThickness(cmd, addPointForVWEdgeHit.HitOnFeature, curCSVFeature, ActMatrixHitID)
                    Else
                        Select Case curCSVFeature.EnumVWMP
                            Case ENUM_VWMP.A
                                Select Case vwEdgePointIndex
                                    Case 0
                                        Call Schreibe_KommentarNoReport(cmd, New String() {"Schritt 18: Messung des ersten Beschnittpunktes in der Lochung", "bei einer Eintauchtiefe von 0,3 mm zum Soll-Lochrand bei Stahl, 0,5 mm bei Aluminium"}, curCSVFeature, ENUM_SCHRITT.Schritt18)
                                    Case 1
                                        Call Schreibe_KommentarNoReport(cmd, New String() {"Schritt 21: Messung des zweiten Beschnittpunktes in der Lochung", "bei einer Eintauchtiefe von 0,3 mm zum Soll-Lochrand bei Stahl, 0,5 mm bei Aluminium"}, curCSVFeature, ENUM_SCHRITT.Schritt21)
                                    Case 2
                                        Call Schreibe_KommentarNoReport(cmd, New String() {"Schritt 24: Messung des dritten Beschnittpunktes in der Lochung", "bei einer Eintauchtiefe von 0,3 mm zum Soll-Lochrand bei Stahl, 0,5 mm bei Aluminium"}, curCSVFeature, ENUM_SCHRITT.Schritt24)
                                    Case 3
                                        Call Schreibe_KommentarNoReport(cmd, New String() {"Schritt 27: Messung des vierten Beschnittpunktes in der Lochung", "bei einer Eintauchtiefe von 0,3 mm zum Soll-Lochrand bei Stahl, 0,5 mm bei Aluminium"}, curCSVFeature, ENUM_SCHRITT.Schritt27)
                                End Select
                        End Select


                        ' Inserted after the step comment, so the comment precedes the feature hit
                        ' in the program.
                        Call Schreibe_HitForVWEdgePoint_OhneACTLThickness(cmd, addPointForVWEdgeHit.HitOnFeature, curCSVFeature, ActMatrixHitID)
                        cmd.ID = addPointForVWEdgeHit.HitOnFeatureID
                    End If
                    ' Restores the original prehit only if it was raised, so the following points
                    ' start from the feature's own values.
                    If SchreibePrehit Then
                        Call Schreibe_PrehitDistance(cmd, FeaturePrehit, curCSVFeature.ArmAssignment)
                    End If
                    If SchreibeRetract Then
                        Call Schreibe_RetractDistance(cmd, FeatureRetract, curCSVFeature.ArmAssignment)
                    End If
                    ' Repeating the same move takes the probe back out of the hole along the path
                    ' it came in.
                    Call Schreibe_MoveCommandVWEdgePoint(cmd, addPointForVWEdgeHit.MoveBetweenSurfaceAndFeatureHit, curCSVFeature.ArmAssignment)
                    ' A point is added only after its full sequence ran; an exception leaves it
                    ' and later points out.
                    writtenVwEdgePoints.Add(addPointForVWEdgeHit)
                Next

            Catch ex As Exception
                MessageBox.Show(ex.Message, ListName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
            ' After an exception this still returns the points finished before it.
            Return writtenVwEdgePoints
        End Function
#End Region

    End Module

End Namespace
