Imports PCDLRN
Imports Common.ProcessINSFile
Imports Common.WriteToPCD.WriteFeaturesToPP
Imports Common.PCDWrapper
Imports Common.Math.WAI
Imports Common.ProcessINSFile.ProcessINSFile

Namespace WriteFeaturesToPP
''' <summary>
''' Writes a preliminary alignment from three probing hits: approach moves, three probed points, a
''' midpoint feature, then rotation and translation alignments.
''' </summary>
Public Module Module_VorausrichtungLagebestimmung_LD

    ''' <summary>
    ''' '''' In this Scope we´ll write the Code for Preliminary Aligment using a Single LD Point
    '''' This Code is able to, get the local deformation on the measured material.
    '''' It´s implemented for Penetrators to Devide the measured material in to two Parts, use this for 
    '''' a alignment setup for preattouch, before the actual measure.
    ''' </summary>
    ''' <param name="cmd"></param>
    ''' <param name="curCSVFeature"></param>
    ''' <returns></returns>
    Public Function Schreibe_Ausrichtung_VorausrichtungLagebestimmung_LD(cmd As Command, curCSVFeature As ClsCSVFeature, LageBestHits As List(Of VWLochmessung.clsVWHit)) _
        As Boolean

        ' The function returns True on success and False when the Catch block reports an
        ' exception.
        Schreibe_Ausrichtung_VorausrichtungLagebestimmung_LD = False

        Try

            'Messpunkt is m_Punkt hit
            ' Erst Messsystempunkt anfahren, dann Strecke um Abklingwert versetzen, points türmen, dann Kreis gegen Modell verschieben und Punkt wieder ausgeben.
            'Alle Punkte sind in Track und müssen nach Abschluss der Quellprogrammierung wieder entfernt werden.
            Dim prn As Commands = cmd.Parent

            'Offset for Vorantastung
            Dim curMessStrategieName As String = curCSVFeature.GetMessStrategyName
            ' For TELRILIN_LD, the alignment is shifted by -2 before the approach moves. The +2 shift
            ' further down undoes it, so the two shifts must stay paired.
            If curMessStrategieName = "TELRILIN_LD" Then Schreibe_OffsetAusrichtungFürVorantastung(cmd, m_FeaturePCDLevelAxis, curCSVFeature, -2.0#)

            m_TheoProbeRad = GetCurrentTheoProbeRad(cmd)

            ' LageBestHits needs at least three entries, or the indexing throws and lands in the
            ' Catch. Index 2 becomes the second probed point and index 1 the third, which sets the
            ' probing order.
            Dim tmpLHBH0 As New VWLochmessung.clsVWHit With {.VP = LageBestHits(0).VP}
            tmpLHBH0.VP = Schreibe_DMISLikeToPP.Transform_VectorPointForward_CADToPart(m_CadToPartDMISMatrix, LageBestHits(0).VP)
            Dim tmpLHBH1 As New VWLochmessung.clsVWHit With {.VP = LageBestHits(2).VP}
            tmpLHBH1.VP = Schreibe_DMISLikeToPP.Transform_VectorPointForward_CADToPart(m_CadToPartDMISMatrix, LageBestHits(2).VP)
            Dim tmpLHBH2 As New VWLochmessung.clsVWHit With {.VP = LageBestHits(1).VP}
            tmpLHBH2.VP = Schreibe_DMISLikeToPP.Transform_VectorPointForward_CADToPart(m_CadToPartDMISMatrix, LageBestHits(1).VP)

            ' Now Calculate the Intersectionpoint of the three new Lines
            Dim oP1 As New Point(tmpLHBH0.VP.Point + (m_Prehit + m_TheoProbeRad) * tmpLHBH0.VP.Vector)
            Dim oP2 As New Point(tmpLHBH1.VP.Point + (m_Prehit + m_TheoProbeRad) * tmpLHBH1.VP.Vector)
            Dim oP3 As New Point(tmpLHBH2.VP.Point + (m_Prehit + m_TheoProbeRad) * tmpLHBH2.VP.Vector)
            ' LL1 and LL2 both run along the third hit's vector. Lineorthogonal passes through the
            ' third approach point in the direction from point 2 to point 1. Its crossings with
            ' LL1 and LL2 give intermediate moves that keep clear of the part between the hits.
            Dim LL1 As New Line(oP1, tmpLHBH2.VP.Vector)
            Dim LL2 As New Line(oP2, tmpLHBH2.VP.Vector)
            Dim LL3 As Vektor3 = (oP1 - oP2).ToVector().Normalize()
            Dim Lineorthogonal As New Line(oP3, LL3)
            Dim vPKreuz As New Point
            vPKreuz = Structures.Point3.IntersectLineLine(LL1, Lineorthogonal)
            Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, vPKreuz.X, vPKreuz.Y, vPKreuz.Z, curCSVFeature.ArmAssignment)
            Dim kt0 As VectorPoint = tmpLHBH0.VP
            tmpLHBH0.ID = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
            Schreibe_AutoVectorFeature_2(curCSVFeature, cmd, kt0.Point.X, kt0.Point.Y, kt0.Point.Z, kt0.Vector.I, kt0.Vector.J,
                                       kt0.Vector.K, "<Current Alignment>", Nothing)
            cmd.ID = tmpLHBH0.ID
            kt0 = Nothing
            'calc Point1

            Schreibe_MoveCommandToPointByXYZ(cmd, vPKreuz.X, vPKreuz.Y, vPKreuz.Z, curCSVFeature.ArmAssignment)
            Schreibe_MoveCommandToPointByXYZ(cmd, oP3.X, oP3.Y, oP3.Z, curCSVFeature.ArmAssignment)
            Dim vPKreuz2 As New Point
            vPKreuz2 = Structures.Point3.IntersectLineLine(LL2, Lineorthogonal)

            Schreibe_MoveCommandToPointByXYZ(cmd, vPKreuz2.X, vPKreuz2.Y, vPKreuz2.Z, curCSVFeature.ArmAssignment)
            Dim kt1 As VectorPoint = tmpLHBH1.VP
            tmpLHBH1.ID = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
            Schreibe_AutoVectorFeature_2(curCSVFeature, cmd, kt1.Point.X, kt1.Point.Y, kt1.Point.Z, kt1.Vector.I, kt1.Vector.J,
                                       kt1.Vector.K, "<Current Alignment>", Nothing)
            cmd.ID = tmpLHBH1.ID
            kt1 = Nothing

            'Calc point2
            Schreibe_MoveCommandToPointByXYZ(cmd, vPKreuz2.X, vPKreuz2.Y, vPKreuz2.Z, curCSVFeature.ArmAssignment)
            'Offset for Vorantastung
            '////////////////////////////////////////////////////////////////////////////////////////////////////////////
            If curMessStrategieName = "TELRILIN_LD" Then Schreibe_OffsetAusrichtungFürVorantastung(cmd, m_FeaturePCDLevelAxis, curCSVFeature, +2.0#)
            '////////////////////////////////////////////////////////////////////////////////////////////////////////////
            Dim vPKreuz4 As Point
            ' Midpoint of the first two probed points, in part coordinates. Example: (0,0,0) and
            ' (10,0,0) give (5,0,0).
            vPKreuz4 = 0.5 * (tmpLHBH0.VP.Point + tmpLHBH1.VP.Point)


            Dim AlignmentID1 As String = GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
            cmd = prn.Add(PCDLRN.OBTYPE.ENUM_OBTYPE_FEATURE, True)
            Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            ' PCD Execute Cmd
            cmd.Marked = True
            ' Coordinates are written as text with ten decimals, so the feature keeps the computed
            ' position to that precision.
            cmd.PutText(vPKreuz4.X.ToString("F10"), ENUM_FIELD_TYPES.ENUM_FT_COORD_FX, 0)
            cmd.PutText(vPKreuz4.Y.ToString("F10"), ENUM_FIELD_TYPES.ENUM_FT_COORD_FY, 0)
            cmd.PutText(vPKreuz4.Z.ToString("F10"), ENUM_FIELD_TYPES.ENUM_FT_COORD_FZ, 0)
            cmd.PutText(m_FeatureNormalVector.I.ToString("F10"), ENUM_FIELD_TYPES.ENUM_FT_VEC_FI, 0)
            cmd.PutText(m_FeatureNormalVector.J.ToString("F10"), ENUM_FIELD_TYPES.ENUM_FT_VEC_FJ, 0)
            cmd.PutText(m_FeatureNormalVector.K.ToString("F10"), ENUM_FIELD_TYPES.ENUM_FT_VEC_FK, 0)
            cmd.PutText(vPKreuz4.X.ToString("F10"), ENUM_FIELD_TYPES.ENUM_FT_COORD_TX, 0)
            cmd.PutText(vPKreuz4.Y.ToString("F10"), ENUM_FIELD_TYPES.ENUM_FT_COORD_TY, 0)
            cmd.PutText(vPKreuz4.Z.ToString("F10"), ENUM_FIELD_TYPES.ENUM_FT_COORD_TZ, 0)
            cmd.PutText(m_FeatureNormalVector.I.ToString("F10"), ENUM_FIELD_TYPES.ENUM_FT_VEC_CI, 0)
            cmd.PutText(m_FeatureNormalVector.J.ToString("F10"), ENUM_FIELD_TYPES.ENUM_FT_VEC_CJ, 0)
            cmd.PutText(m_FeatureNormalVector.K.ToString("F10"), ENUM_FIELD_TYPES.ENUM_FT_VEC_CK, 0)
            ' The midpoint feature references both probed points by ID. The first rotation below
            ' references this feature.
            cmd.PutText(AlignmentID1, ENUM_FIELD_TYPES.ENUM_FT_ID, 0)
            cmd.PutText(tmpLHBH0.ID, ENUM_FIELD_TYPES.ENUM_FT_REF_ID, 1)
            cmd.PutText(tmpLHBH1.ID, ENUM_FIELD_TYPES.ENUM_FT_REF_ID, 2)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.ENUM_FT_TOGGLE, 0)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.ENUM_FT_TOGGLE_2, 0)
            ' The rotation axis follows the first hit's vector. The enum value plus one selects
            ' the axis toggle.
            Dim curAxis = Vektor3.GetPCDOriginAxisForVW(tmpLHBH0.VP.Vector)
            Dim tmp As ENUM_AXIS_TYPE = curAxis

            Dim uidAuotAligntoInsertMatrix As ProcessThePPCommands.ProcessThePPCommands.oCmdUid
            uidAuotAligntoInsertMatrix = New ProcessThePPCommands.ProcessThePPCommands.oCmdUid
            ' Saved so cmd can return to the midpoint feature after the alignments are inserted.
            ' The third point is then written from there.
            cmd.GetUniqueID(uidAuotAligntoInsertMatrix.Hi, uidAuotAligntoInsertMatrix.Lo)

            'Schreib 3/2/1Ausrichtung
            Dim langVar As Variable = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
            Dim tmpAlign(1) As String
            tmpAlign(0) = langVar.StringValue
            tmpAlign(1) = GetCurrentAlignmentID(curCSVFeature)
            m_AlignmentID_LearnMode = GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)
            cmd = prn.Add(PCDLRN.OBTYPE.ENUM_OBTYPE_ALIGNMENT, True)
            Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True
            cmd.PutText(m_AlignmentID_LearnMode, ENUM_FIELD_TYPES.ENUM_FT_ID, 0)
            cmd.PutText(tmpAlign(0), ENUM_FIELD_TYPES.ENUM_FT_REF_ID, 1)
            cmd.PutText(tmpAlign(1), ENUM_FIELD_TYPES.ENUM_FT_REF_ID, 2)

            cmd.SetToggleString(2, ENUM_FIELD_TYPES.ENUM_FT_ALIGN_TOGGLE, 0)
            ' Saved so this alignment can be found again and redrawn once its rotation and
            ' auto-alignment commands exist.
            cmd.GetUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)

            prn.InsertionPointAfter(cmd)
            '             Rotationen anlegen wenn mehr als eine 
            'Ausrichtung als Originalwerte für die 
            'Linien bezogen 2.1 als Punkt

            ' 1. Setup um die Achse die als nächstes angefahren werden soll eine Linie als Rotation 
            ' zu erzeugen.
            ' Command wird eingefügt und Achseinstellung erzeugt

            cmd = prn.Add(PCDLRN.OBTYPE.ENUM_OBTYPE_AXISROTATION, True)
            Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True
            cmd.SetToggleString(1 + tmp, ENUM_FIELD_TYPES.ENUM_FT_AXIS_TOGGLE, 0)

            ' Rotation references the midpoint feature, not a single probed point.
            cmd.PutText(AlignmentID1, ENUM_FIELD_TYPES.ENUM_FT_REF_ID, 0)

            prn.InsertionPointAfter(cmd)
            cmd = prn.Add(PCDLRN.OBTYPE.ENUM_OBTYPE_AUTO_ALIGNMENT, True)
            Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True

            'Find new Ausrichtungs UID
            cmd = prn.FindByUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)
            'Executes
            cmd.ReDraw()
            'Create and Redraw Point on linemid position
            cmd = prn.FindByUniqueID(uidAuotAligntoInsertMatrix.Hi, uidAuotAligntoInsertMatrix.Lo)

            ' The third point is probed only after the first alignment has been executed by
            ' ReDraw, so "<Current Alignment>" refers to the rotated system.
            Dim kt2 As VectorPoint = tmpLHBH2.VP
            tmpLHBH2.ID = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
            Schreibe_AutoVectorFeature_2(curCSVFeature, cmd, kt2.Point.X, kt2.Point.Y, kt2.Point.Z, kt2.Vector.I,
                                         kt2.Vector.J, kt2.Vector.K, "<Current Alignment>", Nothing)
            cmd.ID = tmpLHBH2.ID
            kt2 = Nothing

            'Calc new Feature
            'Create Kreispunkt 2 die wassergerechte Verbindung 2.1 zum Schnitt der Polargeraden bringen und
            'in 2.0 und 2.1 zerlegen zur Vorausrichtung in der Mitte.

            Dim Pos As String = String.Empty
            ' Pos is the negated coordinate of the third hit along its dominant axis, so the
            ' translation moves the origin onto that point. Example: Z = 12.5 gives
            ' "-12.5000000000". An axis value outside the cases leaves Pos empty.
            Dim pcdaxis As ENUM_AXIS_TYPE = Structures.Vektor3.GetPCDOriginAxisForVW(tmpLHBH2.VP.Vector)
            Select Case pcdaxis
                Case ENUM_AXIS_TYPE.ENUM_AXIS_Z_NEG, ENUM_AXIS_TYPE.ENUM_AXIS_Z_POS
                    Pos = (-1 * tmpLHBH2.VP.Point.Z).ToString("F10")
                Case ENUM_AXIS_TYPE.ENUM_AXIS_Y_NEG, ENUM_AXIS_TYPE.ENUM_AXIS_Y_POS

                    Pos = (-1 * tmpLHBH2.VP.Point.Y).ToString("F10")
                Case ENUM_AXIS_TYPE.ENUM_AXIS_X_NEG, ENUM_AXIS_TYPE.ENUM_AXIS_X_POS
                    Pos = (-1 * tmpLHBH2.VP.Point.X).ToString("F10")

            End Select
            'Schreib 3/2/1Ausrichtung
            tmpAlign(0) = langVar.StringValue
            tmpAlign(1) = GetCurrentAlignmentID(curCSVFeature)
            m_AlignmentID_LearnMode = GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)
            cmd = prn.Add(PCDLRN.OBTYPE.ENUM_OBTYPE_ALIGNMENT, True)
            Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True
            cmd.PutText(m_AlignmentID_LearnMode, ENUM_FIELD_TYPES.ENUM_FT_ID, 0)
            cmd.PutText(tmpAlign(0), ENUM_FIELD_TYPES.ENUM_FT_REF_ID, 1)
            cmd.PutText(tmpAlign(1), ENUM_FIELD_TYPES.ENUM_FT_REF_ID, 2)

            cmd.SetToggleString(2, ENUM_FIELD_TYPES.ENUM_FT_ALIGN_TOGGLE, 0)
            cmd.GetUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)

            cmd = prn.Add(PCDLRN.OBTYPE.ENUM_OBTYPE_AXISROTATION, True)
            Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True
            cmd.SetToggleString(1 + pcdaxis, ENUM_FIELD_TYPES.ENUM_FT_AXIS_TOGGLE, 0)
            ' The second rotation references the third probed point, about the axis of its own
            ' vector.
            cmd.PutText(tmpLHBH2.ID, ENUM_FIELD_TYPES.ENUM_FT_REF_ID, 0)

            'TransLATION AUS KLASSISCHER MESSPROGRAMMIERUNG
            'Erzeugung von Translation in Richtung punkt 2.1 zu 2.0
            cmd = prn.Add(PCDLRN.OBTYPE.ENUM_OBTYPE_AXISTRANSLATE, True)
            Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True

            cmd.SetToggleString(1 + pcdaxis, ENUM_FIELD_TYPES.ENUM_FT_AXIS_TOGGLE, 0)
            cmd.PutText(Pos, ENUM_FIELD_TYPES.ENUM_FT_ALIGN_TZ, 0)


            cmd = prn.Add(PCDLRN.OBTYPE.ENUM_OBTYPE_AUTO_ALIGNMENT, True)
            Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True
            ' ReDraw on the alignment executes the rotation, translation and auto-alignment that
            ' follow it.
            cmd = prn.FindByUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)
            'Executes
            cmd.ReDraw()

            'Create and Redraw Point on linemid position
            cmd = prn.FindByUniqueID(uidAuotAligntoInsertMatrix.Hi, uidAuotAligntoInsertMatrix.Lo)


            Schreibe_Ausrichtung_VorausrichtungLagebestimmung_LD = True
            Exit Function
        Catch ex As Exception
            GenericExeptionMessage(ex, NameOf(Schreibe_Ausrichtung_VorausrichtungLagebestimmung_LD))
        End Try
    End Function


End Module
End Namespace
