' Builds alignment, alignment-recall, save-alignment and workplane commands through the PCDLRN
' automation objects, and hands out two-letter datum labels. Each writer starts from a given
' command, works in that command's parent Commands collection and adds new commands with Add, so
' the caller's command and any earlier InsertionPointAfter call decide where output lands. The
' three alignment builders add the same four-command sequence and record the first command's
' unique ID in m_LastAlignmentUID. They then read that command's CAD-to-part matrix into
' m_CadToPartDMISMatrix, which the executed recall writer also refreshes. Errors are caught inside
' each method and reported through GenericExeptionMessage or a message box, so callers get a
' default return value instead of an exception.
Imports Microsoft.VisualBasic
Imports System.Windows.Forms

Imports PCDLRN

Imports Common.ProcessIPDFile
Imports Common.ProcessThePPCommands
Imports Common.ProcessINSFile
Imports Common.PubFunctions
Imports Common.PCDAlignment
Imports Common.MathBase
Imports Common.CmdLnEnums
Imports Common.CommonModuleHelperFunctions



Namespace WriteFeaturesToPP


Partial Public Module Schreibe_DMISLikeToPP

    ''' <summary>
    ''' Adds a feature alignment as four commands: a start command of type 1 with the next alignment
    ''' ID and a label, a level step on m_FeaturePCDLevelAxis against m_GenericFeatureNormalID, a
    ''' rotate step against m_GenericFeatureOrientID, and a closing command of type 19. Because cmd
    ''' is ByVal, moving it at the end does not reach the caller. The effects are the added
    ''' commands, m_LastAlignmentUID and m_CadToPartDMISMatrix, and the returned string stays empty
    ''' on every path.
    ''' </summary>
    Private Function Schreibe_Ausrichtung_FürFeatureMessung(ByVal cmd As PCDLRN.Command, ByVal curCSVFeature As ProcessINSFile.ProcessINSFile.ClsCSVFeature) As String
        Dim funcReturn As String
        funcReturn = String.Empty

        Try

            'Hinzufügen eines Ausrichtungskommandos
            Dim oColCmds As PCDLRN.Commands = cmd.Parent

            'Erstellen der Feature-KS

            'XY-Ebene zuerst durch alle Kreis-Messpunkte legen
            cmd = oColCmds.Add(CType(1, OBTYPE), True)
            ' Each Add returns the new command and cmd is reassigned to it, so every call in a
            ' block configures the most recently added command.
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True
            ' Field type 2 takes the alignment ID from GetID.GetNextID with the AUSRICHTUNG kind,
            ' so this alignment gets its name from the same ID source as the other alignment
            ' builders.
            cmd.PutText(GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG), CType(2, ENUM_FIELD_TYPES), 0)
            ' The label comes from the expression evaluator reading a setting, and it is written
            ' into field 3 at index 1 of the start command.
            Dim varA2 As PCDLRN.Variable = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")") 'Text vom Kunden
            cmd.PutText(varA2.StringValue, CType(3, ENUM_FIELD_TYPES), 1)
            cmd.SetToggleString(2, CType(153, ENUM_FIELD_TYPES), 0)

            'Uniq-ID merken
            cmd.GetUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)

            'Rotiere in die Ebene, so das die erste Linie auch in der XY-Ebene liegt.
            'dabei sollen alle Kreise oberhalb der X-Achse liegen und eine Steigung besitzen: im Uhrzeigersinn, mit steigender Winkelgröße von Kreis zu Kreis,
            'die zweite Linie muss die Feature-Y-Achse exakt schneiden.
            cmd = oColCmds.Add(CType(2, OBTYPE), True)
            ' From here on cmd no longer points at the start command, so the ID just stored in
            ' m_LastAlignmentUID is the only way back to it below.
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True
            ' The axis field is zero-based and the toggle is one-based. For example, an axis value
            ' of 2 gives toggle 3, which is Z+ in the list given on the rotate lines.
            cmd.SetToggleString(m_FeaturePCDLevelAxis + 1, CType(132, ENUM_FIELD_TYPES), 0)
            cmd.PutText(m_GenericFeatureNormalID, CType(3, ENUM_FIELD_TYPES), 0)

            'Rotaiere KS, so dass die erste Linie in der XY-Ebene eine Winkellage von 0 Grad einnimmt (X-Achse)
            cmd = oColCmds.Add(CType(3, OBTYPE), True)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True
            ' Rotate slot 1 takes the rotate axis and slot 2 takes the level axis, both shifted by
            ' one the same way as the level step.
            cmd.SetToggleString(m_FeaturePCDRotateAxis + 1, CType(132, ENUM_FIELD_TYPES), 1) 'PCDValue1 + 1: [X+ Y+ Z+ X- Y- Z-]
            ' As in ErstelleFeatureKS, the second rotate toggle here takes the feature level axis,
            ' matching the level step above.
            cmd.SetToggleString(m_FeaturePCDLevelAxis + 1, CType(132, ENUM_FIELD_TYPES), 2) 'PCDValue1 + 1: [X+ Y+ Z+ X- Y- Z-]
            cmd.PutText(m_GenericFeatureOrientID, CType(3, ENUM_FIELD_TYPES), 0)

            ' The closing command's unique ID is kept in PositionFeatureKS so cmd can be pointed
            ' back at it after the start command has been revisited.
            cmd = oColCmds.Add(CType(19, OBTYPE), True)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True

            Dim PositionFeatureKS As New ProcessThePPCommands.ProcessThePPCommands.oCmdUid
            cmd.GetUniqueID(PositionFeatureKS.Hi, PositionFeatureKS.Lo)

            'Damit DPP-Messungen (ALIGNWKS) gleich relativ zur FeatureKS funktionieren
            cmd = oColCmds.FindByUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)
            ' The matrix below is read from the start command found by its stored ID, not from the
            ' closing command that cmd held until this lookup.
            cmd.ReDraw()

            'Die Ausrichtung ist in der Matrix abgefasst
            'folgende Überlegung:
            'Matrix * Punkt => Punkt liegt im WKS; deshalb WKS nach DMIS.

            m_CadToPartDMISMatrix = cmd.AlignmentCommand.CadToPartMatrix


            ' This leaves cmd on the closing command, but because the parameter is ByVal the
            ' change stays local.
            cmd = oColCmds.FindByUniqueID(PositionFeatureKS.Hi, PositionFeatureKS.Lo)

        Catch ex As Exception
            ' Commands added before a failure remain in the program, because nothing here removes
            ' them.
            GenericExeptionMessage(ex, "Schreibe_Ausrichtung_FürFeatureMessung")
        End Try

        Return funcReturn
    End Function

    ''' <summary>
    ''' Erstelle neues Ausrichtungskommando, z. B: Rund-/Arm-KS für Flächenausrichtung oder Relative-KS-Verzerrung
    ''' </summary>
    Public Function Schreibe_Ausrichtung_ErstellePlaneKS_DMISLike(ByRef cmd As PCDLRN.Command, ByVal sLevelFeature As String, ByVal curCSVFeature As ProcessINSFile.ProcessINSFile.ClsCSVFeature) As Boolean
        '---------------------------------------------------------
        Dim funcReturn As Boolean = False
        '---------------------------------------------------------

        Try
            '-------------------------------------------------------
            '----------------------------------------------
            Dim oColCmds As PCDLRN.Commands = cmd.Parent

            'Erstellen der Plane/Work-KS

            cmd = oColCmds.Add(CType(1, OBTYPE), True)
            ' The plane builder uses the same four-command sequence, but the level step uses
            ' m_PlanePCDLevelAxis and the caller's sLevelFeature, and the rotate step ends on
            ' m_GenericPlaneOrientID. The rotate axis still comes from m_FeaturePCDRotateAxis.
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True
            ' The start command is named and labelled exactly as in the feature builders, so plane
            ' and feature alignments share one ID sequence.
            cmd.PutText(GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG), CType(2, ENUM_FIELD_TYPES), 0)
            Dim varA2 As PCDLRN.Variable = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")") 'Text vom Kunden
            cmd.PutText(varA2.StringValue, CType(3, ENUM_FIELD_TYPES), 1)
            cmd.SetToggleString(2, CType(153, ENUM_FIELD_TYPES), 0)

            'Uniq-ID merken
            cmd.GetUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)



            'Rotiere in die Ebene, so das die erste Linie auch in der XY-Ebene liegt.
            'dabei sollen alle Kreise oberhalb der X-Achse liegen und eine Steigung besitzen: im Uhrzeigersinn, mit steigender Winkelgröße von Kreis zu Kreis,
            'die zweite Linie muss die Feature-Y-Achse exakt schneiden.
            cmd = oColCmds.Add(CType(2, OBTYPE), True)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True
            ' The level reference comes from the caller rather than from a module field, so
            ' whatever name is passed goes straight into field 3 of the level command.
            cmd.SetToggleString(m_PlanePCDLevelAxis + 1, CType(132, ENUM_FIELD_TYPES), 0)
            cmd.PutText(sLevelFeature, CType(3, ENUM_FIELD_TYPES), 0)

            'Rotaiere KS, so dass die erste Linie in der XY-Ebene eine Winkellage von 0 Grad einnimmt (X-Achse)
            cmd = oColCmds.Add(CType(3, OBTYPE), True)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True
            ' Rotate slot 1 uses the shared feature rotate axis, shifted by one like the level
            ' toggle.
            cmd.SetToggleString(m_FeaturePCDRotateAxis + 1, CType(132, ENUM_FIELD_TYPES), 1) 'PCDValue1 + 1: [X+ Y+ Z+ X- Y- Z-]
            ' The second rotate slot takes the plane level axis, which keeps it consistent with
            ' the level step above.
            cmd.SetToggleString(m_PlanePCDLevelAxis + 1, CType(132, ENUM_FIELD_TYPES), 2) 'PCDValue1 + 1: [X+ Y+ Z+ X- Y- Z-]
            cmd.PutText(m_GenericPlaneOrientID, CType(3, ENUM_FIELD_TYPES), 0)

            cmd = oColCmds.Add(CType(19, OBTYPE), True)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True

            Dim PositionFeatureKS As New ProcessThePPCommands.ProcessThePPCommands.oCmdUid
            cmd.GetUniqueID(PositionFeatureKS.Hi, PositionFeatureKS.Lo)
            ' With the closing ID saved, cmd returns to the start command so that its matrix can
            ' be read.
            cmd = oColCmds.FindByUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)

            'Damit DPP-Messungen (ALIGNWKS) gleich relativ zur FeatureKS funktionieren
            cmd.ReDraw()

            'Die Ausrichtung ist in der Matrix abgefasst
            'folgende Überlegung:
            'Matrix * Punkt => Punkt liegt im WKS; deshalb WKS nach DMIS.

            m_CadToPartDMISMatrix = cmd.AlignmentCommand.CadToPartMatrix

            ' Because cmd is ByRef here, the caller receives the closing command and can keep
            ' inserting after it.
            cmd = oColCmds.FindByUniqueID(PositionFeatureKS.Hi, PositionFeatureKS.Lo)

        Catch ex As Exception
            ' On failure the partly built alignment stays in the program and the method returns
            ' False.
            GenericExeptionMessage(ex, "Schreibe_Ausrichtung_ErstellePlaneKS_DMISLike")
        End Try

        'rückmeldung
        Return funcReturn

    End Function

    ''' <summary>
    ''' Adds the feature alignment with the same sequence and module fields as the private builder.
    ''' Because cmd is ByRef, the caller ends up holding the closing command.
    ''' </summary>
    Public Function Schreibe_Ausrichtung_ErstelleFeatureKS_DMISLike(ByRef cmd As PCDLRN.Command, ByVal curCSVFeature As ProcessINSFile.ProcessINSFile.ClsCSVFeature) As Boolean
        '---------------------------------------------------------
        Dim funcReturn As Boolean = False
        '---------------------------------------------------------
        '---------------------------------------------------------

        Try
            '-------------------------------------------------------

            Dim oColCmds As PCDLRN.Commands = cmd.Parent

            ' The label is evaluated on the caller's command before anything is added, and it is
            ' reused for field 3 of the new start command.
            Dim varA2 As PCDLRN.Variable = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")") 'Text vom Kunden

            'Erstellen der Feature/Orientation-KS
            cmd = oColCmds.Add(CType(1, OBTYPE), True)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True
            cmd.PutText(GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG), CType(2, ENUM_FIELD_TYPES), 0)
            cmd.PutText(varA2.StringValue, CType(3, ENUM_FIELD_TYPES), 1)
            ' The start command gets the same toggle 153 setting as in the other two builders.
            cmd.SetToggleString(2, CType(153, ENUM_FIELD_TYPES), 0)

            'Uniq-ID merken
            cmd.GetUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)

            'Rotiere in die Ebene, so das die erste Linie auch in der XY-Ebene liegt.
            'dabei sollen alle Kreise oberhalb der X-Achse liegen und eine Steigung besitzen: im Uhrzeigersinn, mit steigender Winkelgröße von Kreis zu Kreis,
            'die zweite Linie muss die Feature-Y-Achse exakt schneiden.
            cmd = oColCmds.Add(CType(2, OBTYPE), True)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True
            ' The level toggle is the feature level axis plus one, as in the private builder.
            cmd.SetToggleString(m_FeaturePCDLevelAxis + 1, CType(132, ENUM_FIELD_TYPES), 0)
            cmd.PutText(m_GenericFeatureNormalID, CType(3, ENUM_FIELD_TYPES), 0)

            'Rotaiere KS, so dass die erste Linie in der XY-Ebene eine Winkellage von 0 Grad einnimmt (X-Achse)
            cmd = oColCmds.Add(CType(3, OBTYPE), True)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True
            ' Rotate slot 1 is the feature rotate axis plus one.
            cmd.SetToggleString(m_FeaturePCDRotateAxis + 1, CType(132, ENUM_FIELD_TYPES), 1) 'PCDValue1 + 1: [X+ Y+ Z+ X- Y- Z-]
            ' In this builder the second rotate toggle uses the feature level axis. The plane
            ' builder uses the plane level axis here.
            cmd.SetToggleString(m_FeaturePCDLevelAxis + 1, CType(132, ENUM_FIELD_TYPES), 2) 'PCDValue1 + 1: [X+ Y+ Z+ X- Y- Z-]
            ' The orient reference is the same module field that the private builder uses.
            cmd.PutText(m_GenericFeatureOrientID, CType(3, ENUM_FIELD_TYPES), 0)

            ' The closing command ends the sequence, and its ID is captured next.
            cmd = oColCmds.Add(CType(19, OBTYPE), True)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True

            Dim PositionFeatureKS As New ProcessThePPCommands.ProcessThePPCommands.oCmdUid
            cmd.GetUniqueID(PositionFeatureKS.Hi, PositionFeatureKS.Lo)
            ' cmd returns to the start command, which is looked up by the ID stored in
            ' m_LastAlignmentUID.
            cmd = oColCmds.FindByUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)

            'Damit DPP-Messungen (ALIGNWKS) gleich relativ zur FeatureKS funktionieren
            cmd.ReDraw()

            'Die Ausrichtung ist in der Matrix abgefasst
            'folgende Überlegung:
            'Matrix * Punkt => Punkt liegt im WKS; deshalb WKS nach DMIS.

            m_CadToPartDMISMatrix = cmd.AlignmentCommand.CadToPartMatrix

            ' The caller's cmd now refers to the closing command, so the next writer inserts after
            ' the alignment.
            cmd = oColCmds.FindByUniqueID(PositionFeatureKS.Hi, PositionFeatureKS.Lo)

        Catch ex As Exception
            ' Errors are reported under this method's name, and the commands already added stay in
            ' place.
            GenericExeptionMessage(ex, "Schreibe_Ausrichtung_ErstelleFeatureKS_DMISLike")
        End Try

        'rückmeldung
        Return funcReturn

    End Function

    '------------------------------------------------------------------------------------------
    Public Function Schreibe_RecallAlignment(ByRef cmd As PCDLRN.Command,
                                              ByRef CSVFeature As ProcessINSFile.ProcessINSFile.ClsCSVFeature,
                                              ByVal sAlignmentID As String) As PCDLRN.Command
        '------------------------
        Dim funcReturn As PCDLRN.Command
        ' Adds one command of type 10 that refers to sAlignmentID, with toggle 150 set to 1, which
        ' is the same pairing the internal-recall writers use. The new command is returned and
        ' also left in cmd; if anything throws, Nothing is returned.
        funcReturn = Nothing
        '----------------------------------------------

        Try
            '-------------------------------------------------------
            '-------------------------
            '-------------------------
            '------------------------------------------------
            '------------------------------------------------
            Dim OColCmds As PCDLRN.Commands = cmd.Parent

            'Hinzufügen eines Kommandos
            cmd = OColCmds.Add(CType(10, OBTYPE), True)
            Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked = True
            ' The command is redrawn once after the arm assignment and again after its fields are
            ' set.
            cmd.ReDraw()

            ' The toggle must be set before the ID text is written into field 3 below.
            cmd.SetToggleString(1, CType(150, ENUM_FIELD_TYPES), 0)
            cmd.PutText(sAlignmentID, CType(3, ENUM_FIELD_TYPES), 0)

            'Rückmeldung

            cmd.ReDraw()

            ' Only a command that was fully configured is returned.
            funcReturn = cmd

        Catch ex As Exception
            ' On failure the partly filled command may remain while the return value is Nothing.
            GenericExeptionMessage(ex, "Schreibe_RecallAlignment")
        End Try
        'rückmeldung
        Return funcReturn

    End Function


    ''' <summary>
    ''' Adds a recall command of type 10 for the feature, executes it, stores it on CSVFeature and
    ''' refreshes m_CadToPartDMISMatrix from it. It returns True only when every step, including the
    ''' matrix read, completes.
    ''' </summary>
    Public Function Schreibe_RecallAlignment_RücksprungInsAKS_DMISLike(ByRef cmd As PCDLRN.Command, ByRef CSVFeature As ProcessINSFile.ProcessINSFile.ClsCSVFeature) As Boolean
        '------------------------
        Dim funcReturn As Boolean = False
        '----------------------------------------------

        Try
            '-------------------------------------------------------
            '-------------------------
            '-------------------------

            '------------------------------------------------
            '------------------------------------------------

            'Recall Alignment        _____________ Ausrichtung übernehmen

            Dim OColCmds As PCDLRN.Commands = cmd.Parent

            'Hinzufügen eines Kommandos
            cmd = OColCmds.Add(CType(10, OBTYPE), True)
            ' The recall follows the feature's arm assignment, not the neutral arm that the WKS
            ' writers use.
            Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked = True
            cmd.ReDraw()


            cmd.SetToggleString(1, CType(150, ENUM_FIELD_TYPES), 0)

            ' When the flag is set, the recall targets the fixed ID "WKS_"; otherwise it uses the
            ' feature's RecallAlignmentID. For example, a flagged feature recalls "WKS_" whatever
            ' RecallAlignmentID holds.
            If CSVFeature.IsPOVectorPointInsideAlignmentLoop Then
                cmd.PutText("WKS_", CType(3, ENUM_FIELD_TYPES), 0)
            Else
                cmd.PutText(CSVFeature.RecallAlignmentID, CType(3, ENUM_FIELD_TYPES), 0)
            End If
            ' Moves the insertion point behind the new recall so that commands added later by
            ' other writers follow it.
            OColCmds.InsertionPointAfter(cmd)

            ' Both toggle 153 settings are written at index 0 after the target is chosen.
            cmd.SetToggleString(1, CType(153, ENUM_FIELD_TYPES), 0)
            cmd.SetToggleString(2, CType(153, ENUM_FIELD_TYPES), 0)

            ' Execution happens before the matrix read below; moving the read above this line
            ' would take the matrix before the recall has run.
            cmd.EXECUTE()
            cmd.ReDraw()

            ' Keeps the command on the feature so later steps can reach this recall without
            ' searching the program.
            CSVFeature.RecallAlignmentCommand = cmd

            'Die Ausrichtung ist in der Matrix abgefasst
            'folgende Überlegung:
            'Matrix * Punkt => Punkt liegt im WKS; deshalb WKS nach DMIS.
            m_CadToPartDMISMatrix = cmd.AlignmentCommand.CadToPartMatrix

            ' True is set only after the matrix has been stored.
            funcReturn = True

        Catch ex As Exception
            ' The error message is labelled with a name that differs from this method's name.
            GenericExeptionMessage(ex, "Schreibe_RecallAlignment_DMISLike")
        End Try

        'rückmeldung
        Return funcReturn

    End Function

    ''' <summary>
    ''' Adds an external recall of the work coordinate system, using "WKS_" when a command by that
    ''' name exists and "WKS" otherwise. Toggle 150 is 2 and field 3 reads "External", unlike the
    ''' internal writer, which uses 1 and "Internal".
    ''' </summary>
    Public Function Schreibe_WKS_RecallAlignmentExternal(ByRef cmd As PCDLRN.Command) As PCDLRN.Command
        '------------------------
        Dim funcReturn As PCDLRN.Command = Nothing
        '----------------------------------------------

        Try
            '-------------------------------------------------------

            Dim oColCmds As PCDLRN.Commands = cmd.Parent
            Dim OColCmdsItem As String = "WKS"

            ' The lookup by name prefers "WKS_", which is the same fixed ID the executed recall
            ' above writes for features inside an alignment loop.
            If oColCmds.Item("WKS_") IsNot Nothing Then
                OColCmdsItem = "WKS_"
            End If

            cmd = oColCmds.Add(CType(10, OBTYPE), True)
            cmd.Marked = True
            cmd.SetToggleString(2, CType(150, ENUM_FIELD_TYPES), 0)
            cmd.PutText("External", CType(3, ENUM_FIELD_TYPES), 0)
            ' The chosen name goes into field 152, the same field that Schreibe_SaveAlignment
            ' fills with a file name.
            cmd.PutText(OColCmdsItem, CType(152, ENUM_FIELD_TYPES), 0)
            ' External recalls always get the neutral arm, with True as the last argument instead
            ' of the False used by the alignment builders.
            Sub_AssignArm(cmd, ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT.armNeutral, True)
            funcReturn = cmd
            ' The insertion point moves behind the new command so that later writers follow it.
            oColCmds.InsertionPointAfter(cmd)

        Catch ex As Exception
            ' Errors appear in a message box, and Nothing is returned.
            MessageBox.Show(ex.Message, "Schreibe_WKS_RecallAlignmentExternal", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        Return funcReturn

    End Function

    ''' <summary>
    ''' Works like the external WKS recall, but field 152 receives the caller's sFileName. The
    ''' insertion point is first set after the incoming cmd, so the new command lands directly
    ''' behind it.
    ''' </summary>
    Public Function Schreibe_WKS_RecallAlignmentExternalTwo(ByRef cmd As PCDLRN.Command, ByVal sFileName As String) As PCDLRN.Command
        '------------------------
        Dim funcReturn As PCDLRN.Command = Nothing
        '----------------------------------------------

        Try
            '-------------------------------------------------------

            Dim oColCmds As PCDLRN.Commands = cmd.Parent

            ' Without this call the new command would go wherever the insertion point currently
            ' is.
            oColCmds.InsertionPointAfter(cmd)
            cmd = oColCmds.Add(CType(10, OBTYPE), True)
            cmd.Marked = True
            cmd.SetToggleString(2, CType(150, ENUM_FIELD_TYPES), 0)
            cmd.SetToggleString(2, CType(150, ENUM_FIELD_TYPES), 0)
            cmd.PutText("External", CType(3, ENUM_FIELD_TYPES), 0)
            ' The file name is written unchanged into field 152.
            cmd.PutText(sFileName, CType(152, ENUM_FIELD_TYPES), 0)
            Sub_AssignArm(cmd, ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT.armNeutral, True)
            funcReturn = cmd
            ' The insertion point moves past the new command so the next addition follows it.
            oColCmds.InsertionPointAfter(cmd)

        Catch ex As Exception
            ' Errors appear in a message box, and Nothing is returned.
            MessageBox.Show(ex.Message, "Schreibe_WKS_RecallAlignmentExternalTwo", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        Return funcReturn

    End Function

    ''' <summary>
    ''' Adds an internal recall of "WKS_" or "WKS" with toggle 150 set to 1. The insertion point is
    ''' not set before Add, so the command lands wherever the point currently stands, and the point
    ''' is then moved behind it.
    ''' </summary>
    Public Function Schreibe_WKS_RecallAlignmentInternal(ByRef cmd As PCDLRN.Command) As PCDLRN.Command
        '------------------------
        Dim funcReturn As PCDLRN.Command = Nothing
        '----------------------------------------------

        Try
            '-------------------------------------------------------
            '-------------------------
            '-------------------------

            Dim oColCmds As PCDLRN.Commands = cmd.Parent
            Dim OColCmdsItem As String = "WKS"

            ' The name is chosen the same way as in the external WKS recall.
            If oColCmds.Item("WKS_") IsNot Nothing Then
                OColCmdsItem = "WKS_"
            End If

            cmd = oColCmds.Add(CType(10, OBTYPE), True)
            cmd.Marked = True
            cmd.SetToggleString(1, CType(150, ENUM_FIELD_TYPES), 0)
            cmd.PutText("Internal", CType(3, ENUM_FIELD_TYPES), 0)
            ' Field 152 holds the chosen coordinate-system name, as in the external variant.
            cmd.PutText(OColCmdsItem, CType(152, ENUM_FIELD_TYPES), 0)
            Sub_AssignArm(cmd, ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT.armNeutral, True)
            funcReturn = cmd
            oColCmds.InsertionPointAfter(cmd)

        Catch ex As Exception
            ' Errors appear in a message box, and Nothing is returned.
            MessageBox.Show(ex.Message, "Schreibe_WKS_RecallAlignmentInternal()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        Return funcReturn

    End Function

    ''' <summary>
    ''' Adds an internal recall of sRefId directly after cmd with the neutral arm. Unlike the WKS
    ''' writers, it does not call InsertionPointAfter on the new command afterwards.
    ''' </summary>
    Public Function Schreibe_RecallAlignmentInternal(ByRef cmd As PCDLRN.Command, ByVal sRefId As String) As PCDLRN.Command
        '------------------------
        Dim funcReturn As PCDLRN.Command = Nothing
        '----------------------------------------------

        Try
            '-------------------------------------------------------

            Dim oColCmds As PCDLRN.Commands = cmd.Parent

            oColCmds.InsertionPointAfter(cmd)
            cmd = oColCmds.Add(CType(10, OBTYPE), True)
            cmd.Marked = True
            cmd.SetToggleString(1, CType(150, ENUM_FIELD_TYPES), 0)
            ' The reference ID goes into field 3, not into field 152 as in the WKS writers.
            cmd.PutText(sRefId, CType(3, ENUM_FIELD_TYPES), 0)
            Sub_AssignArm(cmd, ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT.armNeutral, True)
            funcReturn = cmd

        Catch ex As Exception
            ' The caption in the message box names a different method.
            MessageBox.Show(ex.Message, "Schreibe_WKS_RecallAlignmentInternalTwo()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        Return funcReturn

    End Function

    ''' <summary>
    ''' Works like the overload above, except that when a feature is passed its ArmAssignment is
    ''' used instead of the neutral arm.
    ''' </summary>
    Public Function Schreibe_RecallAlignmentInternal(ByRef cmd As PCDLRN.Command, ByVal sRefId As String,
                                                     Optional _CSVFeature As ProcessINSFile.ProcessINSFile.ClsCSVFeature = Nothing) As PCDLRN.Command
        '------------------------
        Dim funcReturn As PCDLRN.Command = Nothing
        '----------------------------------------------

        Try
            '-------------------------------------------------------

            Dim oColCmds As PCDLRN.Commands = cmd.Parent

            oColCmds.InsertionPointAfter(cmd)
            cmd = oColCmds.Add(CType(10, OBTYPE), True)
            cmd.Marked = True
            cmd.SetToggleString(1, CType(150, ENUM_FIELD_TYPES), 0)
            cmd.PutText(sRefId, CType(3, ENUM_FIELD_TYPES), 0)

            ' Without a feature the command gets the neutral arm; a feature assigned to a specific
            ' arm passes that arm on here.
            If _CSVFeature Is Nothing Then
                Sub_AssignArm(cmd, ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT.armNeutral, True)
            Else
                Sub_AssignArm(cmd, _CSVFeature.ArmAssignment, True)
            End If

            ' The new command is returned and also left in cmd.
            funcReturn = cmd

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Schreibe_WKS_RecallAlignmentInternalTwo()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        Return funcReturn

    End Function

    ''' <summary>
    ''' Adds a command of type 9 directly after cmd, with sFileName in field 152 and toggle 151 set
    ''' to 1, using the neutral arm. It returns the new command, or Nothing if anything throws.
    ''' </summary>
    Public Function Schreibe_SaveAlignment(ByRef cmd As PCDLRN.Command, ByVal sRefAlignID As String, ByVal sFileName As String) As PCDLRN.Command
        Dim funcReturn As PCDLRN.Command = Nothing

        'Save Alignment
        Try

            Dim oColCmds As PCDLRN.Commands = cmd.Parent

            oColCmds.InsertionPointAfter(cmd)
            cmd = oColCmds.Add(CType(9, OBTYPE), True)
            cmd.Marked = True
            ' Field 152 is the same field the external recall writers fill, so a name saved here
            ' can be passed to them.
            cmd.PutText(sFileName, CType(152, ENUM_FIELD_TYPES), 0)
            cmd.SetToggleString(1, CType(151, ENUM_FIELD_TYPES), 0)
            Sub_AssignArm(cmd, ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT.armNeutral, True)
            funcReturn = cmd

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Schreibe_SaveAlignment()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        Return funcReturn

    End Function

    ''' <summary>
    ''' Adds a command of type 21 directly after cmd to set the active workplane for the given arm.
    ''' It returns True on success, and cmd is left on the new command.
    ''' </summary>
    Public Function Schreibe_ActiveWorkplane(ByRef cmd As PCDLRN.Command,
                               ByVal ActiveWorkplane As PCDLRN.ENUM_AXIS_TYPE, ByVal ArmAssiginment As ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT) As Boolean
        '---------------------------------------------------------
        Dim funcReturn As Boolean = False
        '---------------------------------------------------------

        Try
            '-------------------------------------------------------
            '----------------------------------------------
            Dim OColCmds As PCDLRN.Commands = cmd.Parent
            OColCmds.InsertionPointAfter(cmd)

            'Aktive Arbeitsebene festlegen
            cmd = OColCmds.Add(CType(21, OBTYPE), True)
            Sub_AssignArm(cmd, ArmAssiginment, False)
            cmd.Marked = True
            ' The ENUM_AXIS_TYPE value is shifted by one to the one-based toggle index, in the
            ' same way as the alignment axis toggles.
            cmd.SetToggleString(ActiveWorkplane + 1, CType(154, ENUM_FIELD_TYPES), 0)
            cmd.ReDraw()

            funcReturn = True

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_ActiveWorkplane")
        End Try

        Return funcReturn

    End Function

    ''' <summary>
    ''' Returns the datum label stored in My.Settings.NextFreeDatum and writes back its successor,
    ''' counting AA, AB … AZ, BA … ZZ and then wrapping to AA. If an exception occurs, it returns
    ''' "AA".
    ''' </summary>
    Private Function GetFreeDatum() As String
        Dim funcReturn As String = "AA"

        Try
            Dim sDatum As String = String.Empty
            Dim sFstStr As String = String.Empty
            Dim sSecndStr As String = String.Empty
            sDatum = My.Settings.NextFreeDatum
            ' Any stored value that is not exactly two characters long restarts the sequence at
            ' "AA".
            If Len(sDatum) <> 2 Then
                sDatum = "AA"
            End If
            sFstStr = Left$(sDatum, 1)
            sSecndStr = Right$(sDatum, 1)
            ' Only the second letter is checked against A–Z (codes 65 to 90). An out-of-range
            ' letter is replaced by A before the increment, so a stored "B7" leads to "BB" being
            ' written back.
            If Asc(sSecndStr) < 65 Or 90 < Asc(sSecndStr) Then
                sSecndStr = "A"
            End If
            ' Worked examples: "AZ" becomes "BA" because the second letter is Z and the first is
            ' below Z; "ZZ" wraps to "AA"; "CD" becomes "CE".
            If Asc(sFstStr) = 90 And Asc(sSecndStr) = 90 Then
                sFstStr = "A"
                sSecndStr = "A"
            ElseIf Asc(sFstStr) < 90 And Asc(sSecndStr) = 90 Then
                sFstStr = CStr(Chr(Asc(sFstStr) + 1))
                sSecndStr = "A"
            Else
                sSecndStr = CStr(Chr(Asc(sSecndStr) + 1))
            End If

            ' The successor is written before the return, and the caller receives sDatum, the
            ' value that was read, not the new one.
            My.Settings.NextFreeDatum = (sFstStr & sSecndStr)
            funcReturn = sDatum

        Catch ex As Exception
            ' An error is reported and "AA" is returned, whether or not the setting was already
            ' updated.
            GenericExeptionMessage(ex, "GetFreeDatum")
        End Try

        Return funcReturn

    End Function

End Module

End Namespace
