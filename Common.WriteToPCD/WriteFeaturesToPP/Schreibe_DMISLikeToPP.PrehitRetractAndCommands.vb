' Reads the active probe and motion settings from a PCDLRN command list by evaluating expressions
' on a command, and writes prehit, retract, alignment, comment, dimension and flow-control
' commands into that list. Each writer takes Cmd ByRef, moves the list's insertion point to just
' after it, adds the new command and leaves Cmd pointing at it, so successive calls build the
' program in order. The prehit and retract checks compare the feature radius from a CSV feature
' with the setting plus the probe radius, and shorten the setting when it would reach past the
' feature. When m_IsXMLFileAskedFor is set, prehit and retract values go to an XML writer instead
' of the command list. Exceptions are caught and reported, and the function then returns its
' default value.
Imports PCDLRN
Imports System.Runtime.InteropServices
Imports System.Xml
Imports Common.ProcessINSFile
Imports Common.PCDWrapper
Imports Common.ProcessINSFile.ProcessINSFile.VerifyIf
Imports Common.WriteToPCD.WriteFeaturesToPP
Imports Common.WriteToPCD.Write_DimensionCommands
Imports Common.ProcessINSFile.ProcessINSFile


Namespace WriteFeaturesToPP
Partial Public Module Schreibe_DMISLikeToPP
   

    ''' <summary>
    ''' ruft die Methode auf, um „USE_ACTIVE_ALIGNMENT“ als Text zu erhalten
    ''' </summary>
    ''' <param name="curCmd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Get_LocalizedUSE_ACTIVE_ALIGNMENT(curCmd As PCDLRN.Command) As String
        ' Starts empty, so a caller gets an empty string when the lookup throws.
        Dim sLocalizedText As String = String.Empty
        Try
            sLocalizedText = ExpressionPCD.UseActiveAlignmentLocalized(curCmd)
        Catch ex As Exception
            ' Failures are shown to the user in a message box rather than rethrown, so the caller
            ' cannot tell an error apart from an empty result.
            MessageBox.Show(ex.Message, "Get_LocalizedUSE_ACTIVE_ALIGNMENT()",
                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        Return sLocalizedText
    End Function


    ''' <summary>
    ''' Gibt den aktuell gesetzten Rückzug als Double zurück
    ''' </summary>
    ''' <param name="Cmd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCurrentRetract(ByRef Cmd As PCDLRN.Command) As Double
        ' NaN is the "unknown" result for a Nothing command or a failed evaluation. Any later
        ' comparison with NaN is False, so the shortening checks write nothing in that case.
        Dim Retr As Double = Double.NaN
        Try
            If Not Cmd Is Nothing Then
                With Cmd
                    ' The setting is read by evaluating an expression in the context of Cmd, so
                    ' the value returned is the one in effect at that point in the program, not a
                    ' global default.
                    Retr = .SolveExpression("GetSetting(""Retract"")").DoubleValue
                End With
            End If
        Catch ex As Exception
            GenericExeptionMessage(ex, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

        ' Returns the retract setting, or NaN if Cmd was Nothing or the evaluation threw.
        Return Retr
    End Function

    ''' <summary>
    ''' Gibt den aktuell gesetzten PreHit als Double zurück.
    ''' </summary>
    ''' <param name="Cmd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCurrentPrehit(Cmd As PCDLRN.Command) As Double
        ' Works the same way as GetCurrentRetract: NaN stands for "not available".
        Dim PreHit As Double = Double.NaN
        Try
            If Not Cmd Is Nothing Then
                With Cmd
                    ' Evaluated at Cmd, so a prehit command written earlier in the list is already
                    ' reflected here.
                    PreHit = .SolveExpression("GetSetting(""Prehit"")").DoubleValue
                End With
            End If
        Catch ex As Exception
            GenericExeptionMessage(ex, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
        ' Returns the prehit setting, or NaN if Cmd was Nothing or the evaluation threw.
        Return PreHit
    End Function

    ''' <summary>
    ''' Gibt den aktuell gesetzten Tastkugelradius zurück.
    ''' Wenn eine Lasertaste aktiv ist, wird 0 zurückgegeben
    ''' </summary>
    ''' <param name="Cmd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCurrentTheoProbeRad(Cmd As PCDLRN.Command) As Double
        ' Zero is returned in three cases: a laser probe is active, Cmd is Nothing, or the lookup
        ' fails.
        Dim curProbeRad As Double = 0
        Try
            ' A laser probe has no tip ball, so radius 0 is returned before any tip data is
            ' queried.
            If IsLaserProbeActive(Cmd) Then
                curProbeRad = 0
                ' Exit Function returns the function's implicit return value, which is also 0 for
                ' a Double here.
                Exit Function
            End If
            If Not Cmd Is Nothing Then
                ' The tip diameter is read at Cmd's position in the program, so it follows any tip
                ' change made earlier in the list.
                Dim varTDIAM As PCDLRN.Variable = Cmd.SolveExpression("PROBEDATA(""TDIAM"")")
                Dim ClsVar As New ClsVariableWrapper(varTDIAM)
                ' The value is a diameter, so it is halved: a TDIAM of 2.0 gives a radius of 1.0.
                curProbeRad = varTDIAM.DoubleValue / 2
                ' A zero diameter on a contact probe counts as an error. It is raised, reported by
                ' the catch block, and the method still returns 0.
                If curProbeRad = 0 Then
                    Throw New Exception("GetCurrentTheoProbeRad = 0")
                End If
            End If
        Catch ex As Exception
            ' Reports with the current method name, so messages from all these helpers can be told
            ' apart.
            GenericExeptionMessage(ex, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
        ' Returns the probe radius, or 0 in the cases listed above.
        Return curProbeRad
    End Function

    ''' <summary>
    ''' Gibt die aktuelle Tasterkugel-ID zurück
    ''' </summary>
    ''' <param name="Cmd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCurrentTipId(Cmd As PCDLRN.Command) As String
        ' The default is the text "0", which is returned when Cmd is Nothing or the lookup throws.
        Dim sProbeID As String = CStr(0)
        Try
            If Not Cmd Is Nothing Then
                With Cmd
                    ' Evaluates the tip-ID probe data at Cmd's position in the program.
                    Dim varProbeID As PCDLRN.Variable = Cmd.SolveExpression("PROBEDATA(""ID"")")
                    Dim ClsVar As New ClsVariableWrapper(varProbeID)
                    ' Takes the ID through the wrapper's StringValue rather than the raw variable.
                    sProbeID = ClsVar.StringValue
                End With
            End If
        Catch ex As Exception
            ' Reports the error with the method name; the default tip ID is still returned.
            GenericExeptionMessage(ex, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
        ' Returns the tip ID, or "0" if Cmd was Nothing or the lookup failed.
        Return sProbeID
    End Function
    ''' <summary>
    '''  Gibt die Taster-Revolverstellung als Command zurück
    ''' </summary>
    ''' <param name="Cmd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>	
    Public Function GetCurrentTipCommand(Cmd As PCDLRN.Command) As ClsCommandWrapper
        ' Nothing means no command was found or an error occurred; callers must check for Nothing.
        Dim ClsCmd As ClsCommandWrapper = Nothing
        Try
            If Not Cmd Is Nothing Then
                With Cmd
                    ' Evaluates a GETCOMMAND expression relative to Cmd. The result is a variable
                    ' that may or may not hold a command.
                    Dim varTurretPos As PCDLRN.Variable = Cmd.SolveExpression("GETCOMMAND(60,""UP"",1)")
                    Dim ClsVar As New ClsVariableWrapper(varTurretPos)
                    ' Only wraps the result when the variable actually holds a command. Otherwise
                    ' the method returns Nothing instead of a wrapper around nothing.
                    If Not ClsVar.CommandValue Is Nothing Then
                        ClsCmd = New ClsCommandWrapper((ClsVar.CommandValue), Nothing)
                    Else
                        ClsCmd = Nothing
                    End If

                End With
            End If
        Catch ex As Exception
            ' Reports the error; the method then returns Nothing.
            GenericExeptionMessage(ex, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
        ' Returns the wrapped command, or Nothing if none was found or an error occurred.
        Return ClsCmd
    End Function

    ''' <summary>
    ''' Gibt den größeren Wert aus Vorhub und Rückzug zurück.
    ''' Wenn dies nicht legal ist (in das Material hinein) wird der größtmögliche Tastweg zurückgegeben.
    ''' </summary>
    ''' <param name="Cmd">Der Kommandostapel</param>
    ''' <param name="curCSVFeature">Das DMIS-Feature, zu dem die übergebene Kontur gehört</param>
    ''' <returns></returns>	
    Public Function GetMaximumPrehitAndRetract(ByRef Cmd As PCDLRN.Command,
                                                 ByVal curCSVFeature As ClsCSVFeature) As Double

        ' Stays 0 if any step throws, for example when Var1 is not numeric or Cmd is Nothing.
        Dim ResultDist As Double = 0
        Try
            Dim Parent As PCDLRN.Commands = Cmd.Parent

            ' Either value may be NaN. A NaN makes both comparisons below False, and the max
            ' branch then returns that NaN or the other value.
            Dim CurRetraktDist As Double = GetCurrentRetract(Cmd)
            Dim CurPrehitDist As Double = GetCurrentPrehit(Cmd)
            'Feature radius aus CSV-Zeile lesen
            Dim FeatRad As Double = CDbl(curCSVFeature.Var1) / 2.0
            ' m_TheoProbeRad is module state that is not set in this method, so it must be filled
            ' before this call. Example: Var1 = "6" gives FeatRad 3; with probe radius 1, retract
            ' 2 and prehit 3, the test 3 < 3 + 1 is True, so the result is 3 - 1 = 2.
            If FeatRad < CurRetraktDist + m_TheoProbeRad Or FeatRad < CurPrehitDist + m_TheoProbeRad Then
                ' The result is the largest travel that keeps the probe ball inside the feature
                ' radius. It can be zero or negative when the probe radius is at least the feature
                ' radius.
                ResultDist = FeatRad - m_TheoProbeRad
            Else
                ' When neither distance reaches past the feature, the larger one is returned. With
                ' FeatRad 5, probe radius 1, retract 2 and prehit 3, the result is 3.
                If CurPrehitDist >= CurRetraktDist Then
                    ResultDist = CurPrehitDist
                Else
                    ResultDist = CurRetraktDist
                End If
            End If

        Catch ex As Exception
            ' The label passed here is a fixed string, not this method's name.
            GenericExeptionMessage(ex, "Schreibe_PrehitAndRetractToItsMaximumValuesIfNeeded")
        End Try

        ' Returns the clamped or larger travel distance, or 0 if an exception was caught.
        Return ResultDist

    End Function


    ''' <summary>
    ''' Gibt den aktuell gesetzten Verfahrweg als Double zurück.
    ''' </summary>
    ''' <param name="Cmd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetCurrentCheckDist(Cmd As PCDLRN.Command) As Double
        ' NaN marks a failed read. There is no Nothing check, so a Nothing Cmd ends up in the
        ' catch block and returns NaN.
        Dim CheckDist As Double = Double.NaN
        Try
            ' Reads the check-distance setting in effect at Cmd.
            CheckDist = Cmd.SolveExpression("GetSetting(""Check Distance"")").DoubleValue
        Catch ex As Exception
            ' Reports the error; the method then returns NaN.
            GenericExeptionMessage(ex, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
        ' Returns the check distance, or NaN if the read failed.
        Return CheckDist
    End Function


    ''' <summary>
    ''' Liefert den CSVFeature, welcher die Line Mit der übergebenen RolleName enthält	
    ''' </summary>
    ''' <param name="curOPR">Die aktuelle CSVOperation</param>
    ''' <param name="SRoleName">Der Rollenname</param>
    ''' <returns>Die Zeile, welche den Punkt beschreibt</returns>	
    Private Function GetContourPointByRoleName(ByVal curOPR As CSV_OPR,
                                               ByVal SRoleName As String) As ClsCSVFeature
        ' Nothing is returned when no pair has the given role name.
        Dim tmpfeature As ClsCSVFeature = Nothing
        Try
            ' Scans the pairs in order and stops at the first match, so if a role name appears
            ' twice only the first pair's feature is returned.
            For Each curpair As oPair In curOPR.Pairs
                If curpair.RoleName = SRoleName Then
                    tmpfeature = curpair.CSVFeature
                    Exit For
                End If
            Next
        Catch ex As Exception
            GenericExeptionMessage(ex, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
        ' Returns the first matching pair's CSV feature, or Nothing.
        Return tmpfeature
    End Function
    ''' <summary>
    ''' Liefert aus der CSV_Zeile den Radius des Features.
    ''' </summary>
    ''' <param name="curCSVFeature">CSVFeture, zu dem die Konturpunkte gehören</param>
    ''' <returns>Den Radius des Kreises</returns>
    ''' <remarks></remarks>
    Private Function Get_NominalFeatureRadiusFromCSVFeature(ByVal curCSVFeature As ClsCSVFeature) As Double
        ' Despite the name, this variable holds a radius. Its start value of 2 is what the method
        ' returns if parsing throws.
        Dim curDiameter As Double = 2
        Try
            Dim sRad As String
            ' Sources are tried in order: GetTELRILIN_DIAMETER, then Var1, then the constant "4".
            ' The first non-empty string wins.
            sRad = curCSVFeature.GetTELRILIN_DIAMETER
            If String.IsNullOrEmpty(sRad) Then
                sRad = curCSVFeature.Var1
            End If
            If String.IsNullOrEmpty(sRad) Then
                sRad = "4"
            End If

            ' Diameter to radius. The "4" fallback gives 2, the same as the start value, so both
            ' failure paths return radius 2.
            curDiameter = CDbl(sRad) / 2
        Catch ex As Exception
            ' Shows the parse error in a message box; the method then returns the start value.
            MessageBox.Show(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        ' Returns the nominal feature radius.
        Return curDiameter
    End Function

    ''' <summary>
    ''' Schreibt in den übergebenen Kommandostapel im Auftrag des priPCDCmd einen Befehl, der den Vorhub
    ''' auf die Maximale Distanz ohne kollision verkürzt.
    ''' </summary>
    ''' <param name="Cmd">Der Kommandostapel</param>
    ''' <param name="curCSVFeature">Das DMIS-Feature, zu dem die übergebene Kontur gehört</param>
    ''' <returns>true --> Eine Vorhubs- oder Rückzugsänderung wurde geschrieben </returns>
    ''' 
    Public Function Schreibe_PrehitToItsMaximumPossibleValueIfNeeded(ByRef Cmd As PCDLRN.Command,
                                             ByVal curCSVFeature As ClsCSVFeature) As Boolean
        ' Becomes True only after a shorter prehit has been handed to Schreibe_PrehitDistance.
        Dim tmpreturn = False
        Dim Parent As PCDLRN.Commands

        Try
            Parent = Cmd.Parent
            ' The tip diameter is read directly, with no laser-probe check, unlike
            ' GetCurrentTheoProbeRad.
            Dim varTDIAM As PCDLRN.Variable = Cmd.SolveExpression("PROBEDATA(""TDIAM"")")
            Dim PrehitValue As Double = GetCurrentPrehit(Cmd)
            Dim CurProbeRad As Double
            ' The feature radius comes from the fallback chain in
            ' Get_NominalFeatureRadiusFromCSVFeature, not from Var1 alone as in
            ' GetMaximumPrehitAndRetract.
            Dim FeatRad As Double = Get_NominalFeatureRadiusFromCSVFeature(curCSVFeature)

            'Aktuelle Geometrie abfragen

            CurProbeRad = varTDIAM.DoubleValue / 2
            ' Shortens the prehit only when the prehit plus the probe radius would reach past the
            ' feature. Example: diameter 8 gives FeatRad 4; TDIAM 2 gives probe radius 1; with
            ' prehit 5, 4 < 6, so a prehit of 3 is written.
            If FeatRad < PrehitValue + CurProbeRad Then
                Dim RetractDist As Double = FeatRad - CurProbeRad
                ' Cmd is passed ByRef, so afterwards the caller's Cmd points at the newly inserted
                ' prehit command (unless output went to XML).
                Schreibe_PrehitDistance(Cmd, RetractDist, curCSVFeature.ArmAssignment)
                ' Set after the write call returns. That call catches its own errors, so True can
                ' be returned even if the write failed.
                tmpreturn = True
            End If
        Catch ex As Exception
            ' Reports the error; the method then returns whatever tmpreturn holds.
            GenericExeptionMessage(ex, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
        ' Returns True when a shorter prehit was handed to Schreibe_PrehitDistance.
        Return tmpreturn
    End Function
    ''' <summary>
    ''' Schreibt in den übergebenen Kommandostapel im Auftrag des priPCDCmd einen Befehl, der den Rückzug
    ''' auf die Maximale Distanz ohne kollision verkürzt.
    ''' </summary>
    ''' <param name="Cmd">Der Kommandostapel</param>
    ''' <param name="curCSVFeature">Das DMIS-Feature, zu dem die übergebene Kontur gehört</param>
    ''' <returns>true --> Eine Vorhubs- oder Rückzugsänderung wurde geschrieben </returns>
    ''' 
    Public Function Schreibe_RetractToItsMaximumPossibleValueIfNeeded(ByRef Cmd As PCDLRN.Command,
                                             ByVal curCSVFeature As ClsCSVFeature) As Boolean
        ' Becomes True only after a shorter retract has been handed to Schreibe_RetractDistance.
        Dim tmpreturn = False
        Dim Parent As PCDLRN.Commands

        Try
            Parent = Cmd.Parent
            ' Reads the tip diameter directly, with no laser-probe check.
            Dim varTDIAM As PCDLRN.Variable = Cmd.SolveExpression("PROBEDATA(""TDIAM"")")
            Dim RetractValue As Double = GetCurrentRetract(Cmd)
            Dim CurProbeRad As Double
            Dim FeatRad As Double = Get_NominalFeatureRadiusFromCSVFeature(curCSVFeature)

            'Aktuelle Geometrie abfragen
            CurProbeRad = varTDIAM.DoubleValue / 2
            ' Same rule as the prehit check, applied to retract. With FeatRad 4, probe radius 1
            ' and retract 2, 4 < 3 is False and nothing is written.
            If FeatRad < RetractValue + CurProbeRad Then
                Dim RetractDist As Double = FeatRad - CurProbeRad
                ' Advances the caller's Cmd to the new retract command when writing to the command
                ' list.
                Schreibe_RetractDistance(Cmd, RetractDist, curCSVFeature.ArmAssignment)
                ' Set after the write call returns, whether or not that call succeeded internally.
                tmpreturn = True
            End If
        Catch ex As Exception
            ' Reports the error; the method then returns whatever tmpreturn holds.
            GenericExeptionMessage(ex, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
        ' Returns True when a shorter retract was handed to Schreibe_RetractDistance.
        Return tmpreturn
    End Function

    ''' <summary>
    ''' Schreibt einen neuen „PREHIT“ Befehl mit dem Wert Value.
    ''' </summary>
    ''' <param name="Cmd">Referenz auf das letzte Kommando des Befehsstapel</param>
    ''' <param name="Value">Die Länge des Vorhubs</param>		
    Public Sub Schreibe_PrehitDistance(ByRef Cmd As PCDLRN.Command,
                                       ByVal Value As Double,
                                       ByVal ArmAssignment As ENUM_ARMASSIGNMENT)
        ' Everything below, including moving the insertion point, happens inside the catch, so a
        ' Nothing Cmd is only reported.
        Try
            Dim Parent As PCDLRN.Commands
            ' New commands are added to the list that owns Cmd.
            Parent = Cmd.Parent

            ' Sets where Parent.Add inserts, so the new command lands directly after Cmd rather
            ' than at the list's current insertion point.
            Parent.InsertionPointAfter(Cmd)

            ' In XML mode only a record is written; Cmd is not replaced and the command list gets
            ' no new entry.
            If m_IsXMLFileAskedFor Then
                'Schreibedaten zu PreAssignment in die XML-Datei
                Schreibe_PCDCommandsInXMLDatei.XMLSchreibe_PrehitDistance(m_XMLTextWriter, Value.ToString(F))
            Else
                'Neues Kommando schreiben
                Cmd = Parent.Add(CMD_TypeConstants.CMD_PREHIT_DISTANCE, True)
                ' Applies the arm assignment to the new command with False as the third argument.
                ' The flow-control writer passes True.
                Sub_AssignArm(Cmd, ArmAssignment, False)

                ' Marks the new command before its value is set.
                Cmd.Marked = True
                ' Writes the distance into the command's value field.
                Cmd.PutText(Value.ToString, PCDLRN.ENUM_FIELD_TYPES.FLD_VALUE, 0)
            End If
        Catch ex As Exception
            ' Reports the error; Cmd may already point at the new command if the failure came
            ' after Add.
            GenericExeptionMessage(ex, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Schreibt einen Rückzugbefehl
    ''' </summary>
    ''' <param name="Cmd"></param>
    ''' <param name="Value"></param>
    ''' <param name="ArmAssignment"></param>
    ''' <remarks></remarks>
    Public Sub Schreibe_RetractDistance(ByRef Cmd As PCDLRN.Command,
                                        ByVal Value As Double,
                                        ByVal ArmAssignment As ENUM_ARMASSIGNMENT)
        ' Follows the same steps as Schreibe_PrehitDistance, but adds a retract-distance command.
        Try
            Dim Parent As PCDLRN.Commands
            ' New commands are added to the list that owns Cmd.
            Parent = Cmd.Parent

            ' Moves the insertion point to just after Cmd, so the new command follows it directly.
            Parent.InsertionPointAfter(Cmd)

            ' XML mode writes only a record and leaves Cmd and the command list unchanged.
            If m_IsXMLFileAskedFor Then
                'Schreibedaten zu PreAssignment in die XML-Datei
                Schreibe_PCDCommandsInXMLDatei.XMLSchreibe_RetractDistance(m_XMLTextWriter, Value.ToString(F))
            Else
                'Neues Kommando schreiben
                Parent.InsertionPointAfter(Cmd)
                ' Cmd now refers to the new retract command, which becomes the anchor for the next
                ' insertion.
                Cmd = Parent.Add(CMD_TypeConstants.CMD_RETRACT_DISTANCE, True)
                ' Applies the arm assignment to the new command with False as the third argument.
                Sub_AssignArm(Cmd, ArmAssignment, False)

                ' Marks the new command before its value is set.
                Cmd.Marked = True
                ' The value text is formatted with F here as well as in the XML branch.
                Cmd.PutText(Value.ToString(F), PCDLRN.ENUM_FIELD_TYPES.FLD_VALUE, 0)
            End If
        Catch ex As Exception
            ' Reports the error; Cmd may already refer to the new command.
            GenericExeptionMessage(ex, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub


    ''' <summary>
    ''' Schreibt alle notwendigen Felder in Cmd außer ID. Der Name der ID wird in AlignID abgelegt.
    ''' </summary>
    ''' <param name="Cmd">Referenz auf das letzte Kommando</param>
    ''' <param name="sID">Der Nummerische Wert in dieser Form "[100]"</param>
    ''' <param name="sRef_ID1">Der Nummerische Wert in dieser Form "[100]"</param>
    ''' <param name="sRef_ID2">Der Nummerische Wert in dieser Form "[100]"</param>	
    Public Function Schreibe_START_ALIGN(ByRef Cmd As PCDLRN.Command,
                                         ByVal sID As String,
                                         ByVal sRef_ID1 As String, ByVal sRef_ID2 As String) As PCDLRN.Command
        ' Nothing is returned on failure, though Cmd itself may already have been advanced to the
        ' new command.
        Dim tmpCmd As PCDLRN.Command = Nothing

        Try
            'Globales Kmmando in dem geschrieben werden soll
            Dim Parent As PCDLRN.Commands
            'die richtige stelle im Kds anfahren
            Parent = Cmd.Parent
            ' The alignment start is inserted directly after Cmd.
            Parent.InsertionPointAfter(Cmd)


            ' Cmd now refers to the new alignment start command.
            Cmd = Parent.Add(CMD_TypeConstants.CMD_START_ALIGN, True)
            ' Fills the ID field, then the two reference IDs in slots 1 and 2.
            Cmd.PutText(sID, PCDLRN.ENUM_FIELD_TYPES.ID_STRING, 0)
            Cmd.PutText(sRef_ID1, PCDLRN.ENUM_FIELD_TYPES.REF_ID, 1)
            Cmd.PutText(sRef_ID2, PCDLRN.ENUM_FIELD_TYPES.REF_ID, 2)
            Cmd.SetToggleString(2, ENUM_FIELD_TYPES.FLD_PRELOC, 0) ' Fehler 102 im Tastersystem --> 2012-05-04
            ' Redraws the command so the values just written appear in the edit window.
            Cmd.ReDraw()

            ' Stores the new alignment's ID in module state so later commands can refer to it.
            m_AlignmentID = Cmd.ID
            tmpCmd = Cmd
        Catch ex As Exception
            ' The label passed here is a fixed string, not this method's name.
            GenericExeptionMessage(ex, "Schreibe_ASSIGNMENT")
        End Try


        ' Returns the new alignment start command, or Nothing on failure.
        Return tmpCmd
    End Function
    ''' <summary>
    ''' Schreib einen Alignment-Endbefehl ans Ende des Kommandostapels. 
    ''' </summary>
    ''' <param name="Cmd">Referenz auf das letzte Kommando</param>
    Public Function Schreibe_END_ALIGN(ByRef Cmd As PCDLRN.Command) As PCDLRN.Command
        ' Nothing is returned on failure.
        Dim tmpCmd As PCDLRN.Command = Nothing
        Try
            Dim Parent As PCDLRN.Commands
            'die richtige stelle im Kds anfahren
            Parent = Cmd.Parent
            ' The alignment end is placed directly after Cmd, which closes the block opened by
            ' Schreibe_START_ALIGN.
            Parent.InsertionPointAfter(Cmd)

            Cmd = Parent.Add(CMD_TypeConstants.CMD_END_ALIGN, True)
            ' Redraws the new command so the edit window shows it.
            Cmd.ReDraw()
            tmpCmd = Cmd
        Catch ex As Exception
            ' Reports the error; the method then returns Nothing.
            GenericExeptionMessage(ex, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
        ' Returns the new alignment end command, or Nothing on failure.
        Return tmpCmd
    End Function

    ''' <summary>
    ''' Copies one alignment command (InnerCmd) from a source program to the position after Cmd,
    ''' choosing a writer by the command's type. Returns the last command written.
    ''' </summary>
    Public Function Schreibe_AlignmentCommand(ByRef Cmd As PCDLRN.Command,
                                              ByVal InnerCmd As PCDLRN.Command,
                                              ByVal ArmAssignment As ENUM_ARMASSIGNMENT) As PCDLRN.Command
        Dim tmpCmd As PCDLRN.Command = Nothing
        Try
            ' The type is read from InnerCmd, the source command, not from Cmd, the insertion
            ' anchor.
            Dim [Type] As PCDLRN.OBTYPE = InnerCmd.Type

            Dim Parent As PCDLRN.Commands = Cmd.Parent
            ' Sets the insertion point once before dispatching; the individual writers also take
            ' Cmd as their anchor.
            Parent.InsertionPointAfter(Cmd)

            Select Case [Type]
                Case CMD_TypeConstants.CMD_START_ALIGN
                    ' Start and recall alignments are handed the full source command and the arm
                    ' assignment. The other alignment types get only extracted values.
                    Cmd = Schreibe_START_ALIGN2(Cmd, InnerCmd, ArmAssignment)

                Case CMD_TypeConstants.CMD_TRANS_ALIGN
                    Dim DoTogg2 As Integer = InnerCmd.GetToggleValue(ENUM_FIELD_TYPES.FLD_DO_TOGGLE, 0)
                    Dim AlignCmd As ClsAlignmentCmnWrapper =
                        New ClsAlignmentCmnWrapper((InnerCmd.AlignmentCommand), Nothing)

                    ' A translation is rebuilt from the feature ID and the do-toggle value.
                    Cmd = Schreibe_TRANS_ALIGN(Cmd, AlignCmd.FeatID, DoTogg2)

                Case CMD_TypeConstants.CMD_ROT_ALIGN
                    Dim DoTogg As Integer = InnerCmd.GetToggleValue(ENUM_FIELD_TYPES.FLD_DO_TOGGLE, 0)
                    Dim AlignCmd As ClsAlignmentCmnWrapper = New ClsAlignmentCmnWrapper((InnerCmd.AlignmentCommand), Nothing)
                    ' A rotation is rebuilt from the full source command.
                    Cmd = Schreibe_ROTATE_ALIGN(Cmd, InnerCmd)

                Case CMD_TypeConstants.CMD_TRANSOFF_ALIGN
                    Dim TTogg As Integer = InnerCmd.GetToggleValue(ENUM_FIELD_TYPES.FLD_DO_TOGGLE, 0)
                    Dim AlignCmd As ClsAlignmentCmnWrapper = New ClsAlignmentCmnWrapper((InnerCmd.AlignmentCommand), Nothing)
                    ' A translation offset is rebuilt from its toggle value and the offset value.
                    Cmd = Schreibe_TRANSOFF_ALIGN(Cmd, TTogg, AlignCmd.Offset)

                Case CMD_TypeConstants.CMD_RECALL_ALIGN
                    Dim DoTogg3 As Integer = InnerCmd.GetToggleValue(ENUM_FIELD_TYPES.FLD_DO_TOGGLE, 0)
                    Dim AlignCmd As ClsAlignmentCmnWrapper =
                        New ClsAlignmentCmnWrapper((InnerCmd.AlignmentCommand), Nothing)

                    ' A recall alignment is rebuilt from the full source command and the arm
                    ' assignment.
                    Cmd = Schreibe_RECALL_ALIGN2(Cmd, InnerCmd, ArmAssignment)

                Case CMD_TypeConstants.CMD_ROTOFF_ALIGN
                    Dim RTogg As Integer = InnerCmd.GetToggleValue(ENUM_FIELD_TYPES.FLD_DO_TOGGLE, 0)
                    Dim AlignCmd As ClsAlignmentCmnWrapper = New ClsAlignmentCmnWrapper((InnerCmd.AlignmentCommand), Nothing)
                    ' A rotation offset is rebuilt from its toggle value and the offset value.
                    Cmd = Schreibe_ROTATEOFF_ALIGN(Cmd, RTogg, AlignCmd.Offset)

                Case CMD_TypeConstants.CMD_LEVEL_ALIGN
                    Dim LTogg As Integer = InnerCmd.GetToggleValue(ENUM_FIELD_TYPES.FLD_DO_TOGGLE, 0)
                    Dim AlignCmd As ClsAlignmentCmnWrapper = New ClsAlignmentCmnWrapper((InnerCmd.AlignmentCommand), Nothing)

                    ' A level alignment is rebuilt from its toggle value and the feature ID.
                    Cmd = Schreibe_LEVEL_ALIGN(Cmd, LTogg, AlignCmd.FeatID)

                Case CMD_TypeConstants.CMD_END_ALIGN
                    ' An end alignment carries no data of its own, so only the anchor is passed.
                    Cmd = Schreibe_END_ALIGN(Cmd)

                Case Else
                    ' For an unknown type nothing is inserted and Cmd is unchanged, so the caller
                    ' gets the original anchor back.
                    MessageBox.Show("Unkown IsAlignment Command", InnerCmd.TypeDescription)
            End Select

            ' Returns the last command written, so the caller can chain from it.
            tmpCmd = Cmd
        Catch ex As Exception
            ' Reports the error; the method then returns Nothing.
            GenericExeptionMessage(ex, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
        ' Returns the last written command, or Nothing on failure.
        Return tmpCmd
    End Function

    ''' <summary>
    ''' Copies a comment command from a source program to just after Cmd. ArmAssignment is accepted
    ''' but not applied here.
    ''' </summary>
    Public Function Schreibe_CommentCommand(ByRef Cmd As PCDLRN.Command,
                                            ByVal InnerCmd As PCDLRN.Command,
                                            ByVal ArmAssignment As ENUM_ARMASSIGNMENT) As PCDLRN.Command
        Dim tmpCmd As PCDLRN.Command = Nothing
        Try
            Dim Parent As PCDLRN.Commands = Cmd.Parent

            ' The copy is inserted directly after Cmd.
            Parent.InsertionPointAfter(Cmd)

            ' The source comment object is taken before Cmd is reassigned on the next line.
            Dim CommentCmd As PCDLRN.Comment = InnerCmd.CommentCommand
            Cmd = Parent.Add(CMD_TypeConstants.CMD_COMMENT, True)

            ' Copies three fields: type first, then text, then ID.
            With Cmd.CommentCommand
                .CommentType = CommentCmd.CommentType
                .Comment = CommentCmd.Comment
                .ID = CommentCmd.ID
            End With
            ' Cmd now refers to the copied comment.
            tmpCmd = Cmd
        Catch ex As Exception
            ' Reports the error; the method then returns Nothing.
            GenericExeptionMessage(ex, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

        ' Returns the new comment command, or Nothing on failure.
        Return tmpCmd
    End Function

    ''' <summary>
    ''' Copies a dimension command by its type, using the writers imported from
    ''' Write_DimensionCommands. There is no Case Else, so an unlisted type is skipped silently and
    ''' Cmd comes back unchanged.
    ''' </summary>
    Public Function Schreibe_DimensionCommand(ByRef Cmd As PCDLRN.Command,
                                        ByVal InnerCmd As PCDLRN.Command,
                                        ByVal ArmAssignment As ENUM_ARMASSIGNMENT) As PCDLRN.Command
        Dim tmpCmd As PCDLRN.Command = Nothing
        Try
            Dim Parent As PCDLRN.Commands = Cmd.Parent
            ' The copy is inserted directly after Cmd.
            Parent.InsertionPointAfter(Cmd)

            Select Case InnerCmd.Type
                Case CMD_TypeConstants.CMD_DIMENSION_START_LOCATION
                    ' Each location writer gets the source command and returns the new one, which
                    ' becomes the next anchor.
                    Cmd = Schreibe_DIMENSION_START_LOCATION(Cmd, InnerCmd)
                Case CMD_TypeConstants.CMD_DIMENSION_X
                    Cmd = Schreibe_DIMENSION_X_LOCATION(Cmd, InnerCmd)
                Case CMD_TypeConstants.CMD_DIMENSION_Y
                    Cmd = Schreibe_DIMENSION_Y_LOCATION(Cmd, InnerCmd)
                Case CMD_TypeConstants.CMD_DIMENSION_Z
                    Cmd = Schreibe_DIMENSION_Z_LOCATION(Cmd, InnerCmd)
                Case CMD_TypeConstants.CMD_DIMENSION_D
                    Cmd = Schreibe_DIMENSION_D_LOCATION(Cmd, InnerCmd)
                Case CMD_TypeConstants.CMD_DIMENSION_LINE
                    Cmd = Schreibe_DIMENSION_L_LOCATION(Cmd, InnerCmd)
                Case CMD_TypeConstants.CMD_DIMENSION_TANGENT_PLANE
                    Cmd = Schreibe_DIMENSION_T_LOCATION(Cmd, InnerCmd)
                Case CMD_TypeConstants.CMD_DIMENSION_ROUND_TRACE
                    Cmd = Schreibe_DIMENSION_RT_LOCATION(Cmd, InnerCmd)
                Case CMD_TypeConstants.CMD_DIMENSION_END_LOCATION
                    ' The end-location command needs only the anchor.
                    Cmd = Schreibe_DIMENSION_END_LOCATION(Cmd)
            End Select
            ' Returns the last command written, so the caller can chain from it.
            tmpCmd = Cmd
        Catch ex As Exception
            ' Reports the error; the method then returns Nothing.
            GenericExeptionMessage(ex, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
        ' Returns the last written command, or Nothing on failure.
        Return tmpCmd
    End Function


    ''' <summary>
    ''' Copies a flow-control command (assignment, IF/GOTO, GOTO, ON ERROR, label) by taking its
    ''' parts from the source and passing them to Write_FlowControlCommands, then applies the arm
    ''' assignment.
    ''' </summary>
    Public Function Schreibe_FlowControlCommand(ByRef Cmd As PCDLRN.Command,
                                                ByVal InnerCmd As PCDLRN.Command,
                                                ByVal ArmAssignment As ENUM_ARMASSIGNMENT) As PCDLRN.Command
        Dim tmpcmd As PCDLRN.Command = Nothing
        Try
            Dim Parent As PCDLRN.Commands = Cmd.Parent

            ' The copy is inserted directly after Cmd.
            Parent.InsertionPointAfter(Cmd)

            ' The flow-control view of the source command supplies every value used below.
            Dim FlowControlCmd As PCDLRN.FlowControlCmd = InnerCmd.FlowControlCommand
            Select Case InnerCmd.Type
                Case CMD_TypeConstants.CMD_DECISION_ASSIGNMENT
                    Dim LVar As String = FlowControlCmd.GetLeftSideOfExpression
                    Dim Value As String = FlowControlCmd.GetRightSideOfExpression
                    ' An assignment is rebuilt from the text on each side of the expression.
                    Cmd = Write_FlowControlCommands.Schreibe_ASSIGNMENT(Cmd, LVar, Value)

                Case CMD_TypeConstants.CMD_DECISION_CONDITIONAL_GOTO
                    Dim Expr As String = FlowControlCmd.Expression
                    ' The conditional GOTO gets the whole expression plus the type description.
                    Cmd = Write_FlowControlCommands.Schreibe_IF_GOTO_COMMAND(Cmd, Expr, InnerCmd.TypeDescription)

                Case CMD_TypeConstants.CMD_DECISION_GOTO
                    Dim Label As String = FlowControlCmd.Label
                    ' The GOTO gets its target label.
                    Cmd = Write_FlowControlCommands.Schreibe_GOTO_COMMAND(Cmd, Label, InnerCmd.TypeDescription)

                Case CMD_TypeConstants.CMD_ONERROR
                    ' ON ERROR gets the whole flow-control object, since it has several settings.
                    Cmd = Write_FlowControlCommands.Schreibe_ONERROR(Cmd, FlowControlCmd)

                Case CMD_TypeConstants.CMD_DECISION_LABEL_DEF
                    Dim Label As String = FlowControlCmd.Label
                    ' A label definition gets only its name.
                    Cmd = Write_FlowControlCommands.Schreibe_LABEL_CMD(Cmd, Label, Nothing)
                Case Else


                    ' For an unknown type nothing is inserted, so the arm assignment below applies
                    ' to the original anchor.
                    MessageBox.Show("Unkown IsFlowControl Command", InnerCmd.TypeDescription)
            End Select

            ' Runs after every case with True as the third argument, unlike the prehit and retract
            ' writers, which pass False.
            Sub_AssignArm(Cmd, ArmAssignment, True)

            ' Returns the new command, or the unchanged anchor for an unknown type.
            tmpcmd = Cmd
        Catch ex As Exception
            ' Reports the error; the method then returns Nothing.
            GenericExeptionMessage(ex, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
        ' Returns the last written command, or Nothing on failure.
        Return tmpcmd
    End Function

End Module
End Namespace
