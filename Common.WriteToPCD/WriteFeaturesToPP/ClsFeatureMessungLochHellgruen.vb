' Writes a hole or slot measurement into a PC-DMIS part program through the PCDLRN automation
' interface. SchreibeMeasFeature first uses the CSV feature's measurement kind and strategy name
' to choose a CAD-to-part matrix and a feature command type. It then transforms the shared nominal
' center, normal and orientation into part coordinates and appends a header comment, the feature
' command, one hit command per supplied hit and a closing command of type 213. Because cmd is
' reassigned as commands are added, the feature command is found again by its unique ID to fill
' its nominal fields and set its evaluation toggle. Prehit and retract may be changed before the
' feature is written; if so, they are restored at the closing command in the same call.
' GetToggleIndexFromAxisType turns the normal's level axis into that evaluation toggle index.
Imports Common.Math.WAI
Imports Common.Math.WAI.Structures.Point3
Imports Common.Math.WAI.Structures.Vektor3
Imports Common.PCDWrapper
Imports Common.SerializableCommentClasses
Imports Common.ProcessThePPCommands.ProcessThePPCommands
Imports Common.ProcessINSFile
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.ProcessINSFile.VWLochmessung
Imports PCDLRN
Imports Common.WriteToPCD.Schreibe_DMISLikeToPP
Imports Common.WriteToPCD.Module_GlobalDeclarations


Namespace WriteFeaturesToPP
''' <summary>
''' The class holds no fields of its own. Each call works on the part program reached through
''' cmd.Parent and on shared m_ values that must be set beforehand: m_FeatureCenter,
''' m_FeatureNormalVector, m_FeatureOrientVector and, for most strategies, m_CadToPartDMISMatrix.
''' </summary>
Public Class ClsFeatureMessungLochHellgruen
    Public Sub New()
        Dim sSourcecodeFilename As String = String.Format("{0} - {1}", "ClsFeatureMessungLochHellgruen", "Sub New()")
    End Sub
    ''' <summary>
    ''' Schreibt die Befehlsfolge für eine Lochmessung in den Prüfplan und gibt die Feature-ID zurück.
    ''' </summary>
    ''' <param name="cmd">Command-Objekt/Befehlsobjekt aus welchem die Feature-Informationen ausgelesen werden können.</param>
    Public Function SchreibeMeasFeature(ByRef cmd As PCDLRN.Command, ByRef curCSVFeature As ClsCSVFeature, ByVal Depth As Double, ByVal curFeatureHits As List(Of clsVWHit), ByVal sMeasFeatureID As String) As String

        ' The empty string stays the result if the Try fails, so the caller can tell failure from
        ' success. Because cmd is ByRef, after a full run it refers to the closing type 213
        ' command found again at the end, not to the command passed in.
        SchreibeMeasFeature = String.Empty
        Dim sSourcecodeFilename As String = String.Format("{0} - {1}", "ClsFeatureMessungLochHellgruen", "SchreibeMeasFeature")

        Try
            '++++ 1.4.1 Zugriffs Objekte/Strings herstellen
            Dim ThePruefplan As PCDLRN.Commands = cmd.Parent
            Dim _FeatureInfo As String = String.Empty
            Dim sFehlerText As String = String.Empty
            Dim strCommentName As String = String.Empty
            Dim strCommentKurzText As String = String.Empty
            Dim dummyString As String = String.Empty

            Dim featureNormalVector As New Vektor3
            Dim featureOrientVector As New Vektor3
            Dim FVLocal_AxisDefaultTostartPoint As New Vektor3
            Dim FPLocal_Center As New Point
            Dim theActiveAlignmentCommand As PCDLRN.AlignCmnd = Nothing
            Dim curCadToPartMatrix As PCDLRN.DmisMatrix = Nothing

            ' The active alignment is read once here; only strategies HA, HB and IG take their
            ' matrix from it.
            theActiveAlignmentCommand = ThePruefplan.CurrentAlignment.AlignmentCommand
            Dim s_MstName As String = curCSVFeature.GetMessStrategyName

            ' HA, HB and IG use the CAD-to-part matrix of the alignment active in the program now.
            ' Every other strategy uses the shared m_CadToPartDMISMatrix. The punctual measurement
            ' case below replaces this choice again.
            If s_MstName = "TELRILIN_HA" OrElse s_MstName = "TELRILIN_HB" OrElse s_MstName = "TELRILIN_IG" Then
                curCadToPartMatrix = theActiveAlignmentCommand.CadToPartMatrix
            Else
                curCadToPartMatrix = m_CadToPartDMISMatrix
            End If

            Dim bLangloch As Boolean = False
            ' For LG and LB, bLangloch skips both the prehit/retract adjustment and its later
            ' restore.
            If s_MstName = "TELRILIN_LG" OrElse s_MstName = "TELRILIN_LB" Then
                bLangloch = True
            End If
            Dim currentPrehit As Double
            Dim currentRetract As Double
            Dim bOrientVectorIsNegativ As Boolean
            Dim curFeatureVectorPoints As List(Of VectorPoint)
            Dim mmUid As ClsUID
            Dim oCmmduid As oCmdUid
            Dim _measCounter As Integer
            Dim measCmd As PCDLRN.Command
            Dim UID_CmndUid As ClsUID

            Select Case curCSVFeature.EnumVWMP
                Case ENUM_VWMP.VWMP_PNCT_MSRMNT
                    ' For punctual measurement, the center and normal are converted with
                    ' ToLocalCoordinates relative to cmd instead of the matrix, and the
                    ' orientation vector is taken as it is. The matrix is then replaced by the
                    ' current alignment's matrix, so the hits below are transformed with it.
                    featureNormalVector = m_FeatureNormalVector.ToLocalCoordinates(cmd)
                    featureOrientVector = m_FeatureOrientVector
                    FPLocal_Center = m_FeatureCenter.ToLocalCoordinates(cmd)
                    curCadToPartMatrix = cmd.Parent.CurrentAlignment.AlignmentCommand.CadToPartMatrix
                Case Else
                    ' All other measurement kinds push the nominal vectors and the center through
                    ' the chosen matrix from CAD into part coordinates.
                    featureNormalVector = Transform_VectorForward_CADToPart(curCadToPartMatrix, m_FeatureNormalVector)
                    featureOrientVector = Transform_VectorForward_CADToPart(curCadToPartMatrix, m_FeatureOrientVector)
                    FPLocal_Center = Transform_PointForward_CADToPart(curCadToPartMatrix, m_FeatureCenter)
            End Select

            ' The current values are saved before any change so they can be written back after the
            ' closing command.
            currentPrehit = GetCurrentPrehit(cmd)
            currentRetract = GetCurrentRetract(cmd)

            ' The IfNeeded helpers return True when they changed the value. The flag then stays
            ' True until this call restores the saved value near its end. While the flag is
            ' already True, the guard skips the helper, so the value is not checked again.
            If Not m_IsPrehitWasSetToASmalerValue AndAlso Not bLangloch Then
                m_IsPrehitWasSetToASmalerValue = Schreibe_PrehitToItsMaximumPossibleValueIfNeeded(cmd, curCSVFeature)
            End If

            If Not m_IsRetractWasSetToASmalerValue AndAlso Not bLangloch Then
                m_IsRetractWasSetToASmalerValue = Schreibe_RetractToItsMaximumPossibleValueIfNeeded(cmd, curCSVFeature)
            End If

            ' The orientation is normalized here because its components go straight into nominal
            ' fields. The normal vector is written as transformed.
            featureOrientVector = featureOrientVector.Normalize
            featureNormalVector.GetPCDLevelAxisForVW(False)
            ' This flag is reset on every call. Only LD, LB and LG set it. It switches the
            ' direction toggle on field 40 and inserts an extra command between hits.
            bOrientVectorIsNegativ = False

            Select Case curCSVFeature.EnumVWMP
            ' The screw-slot path writes a three-line step comment and a header comment before a
            ' type 208 command. It then stores the hit count in field 70 and the text "Round Slot"
            ' in field 563. Each Add returns the new command, so from here on cmd is the feature
            ' command rather than the one passed in.
            Case ENUM_VWMP.VWMP_LCHMSSNG_DREH_SCHRG
                ' 2. Schreibe 3 Kommentarbefehle jeweils in einem Kommentarblock zu jeder Überschrift
                Schreibe_KommentarNoReport(cmd, New String() _
                                       {"Schritt 29: Messung des Langloches mit 6 Punkten – je drei an den beiden Halbkreisen",
                                        "mit einem Winkel des ersten Beschnittpunktes von 20 Grad, des zweiten Beschnittpunktes von 90 Grad",
                                        "und des dritten Beschnittpunktes von 160 Grad bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"},
                                       curCSVFeature, ENUM_SCHRITT.STP_29_Messung_Drehschrauben_Langloch)

                Schreibe_KommentarNoReport(cmd, "$$ BEFEHLSFOLGE RUNDLOCH MESSUNG DG FUER " & curCSVFeature.CSVFeatureName, curCSVFeature.ArmAssignment)
                cmd = ThePruefplan.Add(CType(208, OBTYPE), True)
                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                ' 3. Schreibe MEASure/CIRCLE-Befehl(e) mit 6 Hits, spater mit 9 Hits
                cmd.PutText(CType(curFeatureHits.Count, String), CType(70, PCDLRN.ENUM_FIELD_TYPES))
                cmd.PutText("Round Slot", 563)
            Case Else
                ' Other measurement kinds branch on the strategy name of curCSVFeature.MST, which
                ' is read separately from s_MstName above. Most branches write a header comment
                ' and add a type 202 command. EG uses 209, LD uses 206, IG uses 208 and unknown
                ' strategies use 207.
                Select Case curCSVFeature.MST.StrategyName
                    ' CA and CB add the feature without a header comment.
                    Case "TELRILIN_CA", "TELRILIN_CB"
                        cmd = ThePruefplan.Add(CType(202, OBTYPE), True)
                        Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                    Case "TELRILIN_EG"
                        ' 2. Schreibe 3 Kommentarbefehle jeweils in einem Kommentarblock zu jeder Überschrift
                        Schreibe_KommentarNoReport(cmd, "$$ BEFEHLSFOLGE RECHTECKLOCH MESSUNG EG FUER " & curCSVFeature.CSVFeatureName, curCSVFeature.ArmAssignment)
                        cmd = ThePruefplan.Add(CType(209, OBTYPE), True)
                        Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)

                        cmd.PutText("Square Slot", 563)
                    Case "TELRILIN_GA"
                        Schreibe_KommentarNoReport(cmd, "$$ BEFEHLSFOLGE N-ECKLOCH MESSUNG GA FUER " & curCSVFeature.CSVFeatureName, curCSVFeature.ArmAssignment)
                        cmd = ThePruefplan.Add(CType(202, OBTYPE), True)
                        Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                    Case "TELRILIN_HA", "TELRILIN_HB"
                        ' 2. Schreibe 3 Kommentarbefehle jeweils in einem Kommentarblock zu jeder Überschrift
                        Schreibe_KommentarNoReport(cmd, String.Format("$$ BEFEHLSFOLGE KRAGENRUNGLOCH MESSUNG {0} FUER ", curCSVFeature.MST.StrategyName) & curCSVFeature.CSVFeatureName, curCSVFeature.ArmAssignment)

                        cmd = ThePruefplan.Add(CType(202, OBTYPE), True)
                        Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                    Case "TELRILIN_LE"
                        ' Here the null-conditional lets a missing Normteil fall through to Case
                        ' Else. LD, LB and LG read Normteil and Normteil.Zylinder directly, so
                        ' they need a Normteil that has a cylinder.
                        Select Case curCSVFeature.Normteil?.Typ
                            Case Else
                                Schreibe_KommentarNoReport(cmd, "$$ BEFEHLSFOLGE NORMTEIL-GEWINDE MESSUNG FUER " & curCSVFeature.CSVFeatureName, curCSVFeature.ArmAssignment)
                                cmd = ThePruefplan.Add(CType(202, OBTYPE), True)
                                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                        End Select
                    Case "TELRILIN_LD"
                        Select Case curCSVFeature.Normteil.Typ
                            Case Else
                                Schreibe_KommentarNoReport(cmd, "$$ BEFEHLSFOLGE NORMTEIL-GEWINDESTIFT MESSUNG FUER " & curCSVFeature.CSVFeatureName, curCSVFeature.ArmAssignment)
                                cmd = ThePruefplan.Add(CType(206, OBTYPE), True)
                                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                                ' For LD, Var1 is the plain ToString of the diameter, while LB and
                                ' LG format it with F10. Var1 later fills fields 34, 35, 29 and
                                ' 316.
                                curCSVFeature.Var1 = curCSVFeature.Normteil.Zylinder.D.ToString
                                bOrientVectorIsNegativ = True

                                ' 3. Schreibe MEASure/CIRCLE-Befehl(e) mit 6 Hits, spater mit 9 Hits
                                Select Case curFeatureHits.Count
                                    Case 6
                                        'Bestimme mittlere Schnittpunktabstand
                                        Dim kpAnfang As New VectorPoint
                                        ' With 6 hits, the width is the distance between the first
                                        ' and last hit in part coordinates, and the middle is
                                        ' their average. Example: hits at (0,0,0) and (10,0,0)
                                        ' give width 10 and middle (5,0,0).
                                        kpAnfang = Transform_VectorPointForward_CADToPart(curCadToPartMatrix, curFeatureHits(0).VP)
                                        Dim kpEnde As New VectorPoint
                                        kpEnde = Transform_VectorPointForward_CADToPart(curCadToPartMatrix, curFeatureHits(5).VP)
                                        Dim langlochBreite As Double
                                        langlochBreite = kpEnde.Point.Subtract(kpAnfang.Point).Lenght

                                        ' Var2 receives the width with ten decimals and later
                                        ' fills fields 36 and 28.
                                        curCSVFeature.Var2 = langlochBreite.ToString("F10")
                                        Dim kmMitte As New Point
                                        kmMitte = (0.5 * (kpAnfang.Point + kpEnde.Point))
                                        Dim FollowTheFeatureCenter As New Vektor3 ' Feature bezogener Vector vom Positionspunkt zu jedem Hit auf der Empfangsgeraden
                                        FollowTheFeatureCenter = kmMitte.ToVector.GetOrthoganalProjectedVector(featureNormalVector)
                                        ' Depth is replaced only for TELRILIN_LD threaded pins with
                                        ' exactly 6 or 9 hits. Every other path keeps the Depth
                                        ' passed in. The value is the negated distance, measured
                                        ' across the normal, from the part origin to the slot
                                        ' midpoint, less half the slot width. Example: a projected
                                        ' length of 8 and a width of 10 give Depth = -(8 - 5) =
                                        ' -3.
                                        Depth = -(FollowTheFeatureCenter.Lenght - langlochBreite / 2)

                                    Case 9
                                        ' K-Punkte in part koordinaten holen und den Abstand bestimmen
                                        Dim kpAnfang As New VectorPoint
                                        ' With 9 hits, the width uses hits 0 and 6 rather than the
                                        ' first and last. The middle is hit 4 taken directly
                                        ' instead of an average. Depth then follows the same
                                        ' formula as for 6 hits.
                                        kpAnfang = Transform_VectorPointForward_CADToPart(curCadToPartMatrix, curFeatureHits(0).VP)
                                        Dim kpEnde As New VectorPoint
                                        kpEnde = Transform_VectorPointForward_CADToPart(curCadToPartMatrix, curFeatureHits(6).VP)
                                        Dim langlochBreite As Double
                                        langlochBreite = kpEnde.Point.Subtract(kpAnfang.Point).Lenght
                                        curCSVFeature.Var2 = langlochBreite.ToString("F10")

                                        ' Mittelpunkt des Langloches (Punkt 5)
                                        Dim kpCenter As New VectorPoint
                                        kpCenter = Transform_VectorPointForward_CADToPart(curCadToPartMatrix, curFeatureHits(4).VP)
                                        Dim FollowTheFeatureCenter As New Vektor3 ' Feature bezogener Vector vom Positionspunkt zu jedem Hit auf der Empfangsgeraden
                                        FollowTheFeatureCenter = kpCenter.Point.ToVector.GetOrthoganalProjectedVector(featureNormalVector)
                                        Depth = -(FollowTheFeatureCenter.Lenght - langlochBreite / 2)
                                End Select
                        End Select
                    Case "TELRILIN_LB"
                        ' Ziel: Schreibe einen Zylinder-In-Befehl mit den aus dem Prüfprotokoll
                        '       entnehmbaren Werten
                        bOrientVectorIsNegativ = True

                        ' 2. Schreibe 3 Kommentarbefehle jeweils in einem Kommentarblock zu jeder Überschrift
                        Schreibe_KommentarNoReport(cmd, "$$ BEFEHLSFOLGE ZYLINDER MESSUNG LB - LAGEERKENNUNG FUER " & curCSVFeature.CSVFeatureName, curCSVFeature.ArmAssignment)
                        cmd = ThePruefplan.Add(CType(202, OBTYPE), True)
                        Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                        curCSVFeature.Var1 = curCSVFeature.Normteil.Zylinder.D.ToString("F10")
                    Case "TELRILIN_LG"
                        ' Ziel: Schreibe einen Zylinder-Ex-Befehl mit den aus dem Prüfprotokoll
                        '       entnehmbaren Werten
                        bOrientVectorIsNegativ = True

                        ' 2. Schreibe 3 Kommentarbefehle jeweils in einem Kommentarblock zu jeder Überschrift
                        Schreibe_KommentarNoReport(cmd, "$$ BEFEHLSFOLGE ZYLINDER MESSUNG LG - LAGEERKENNUNG FUER " & curCSVFeature.CSVFeatureName, curCSVFeature.ArmAssignment)
                        cmd = ThePruefplan.Add(CType(202, OBTYPE), True)
                        Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                        curCSVFeature.Var1 = curCSVFeature.Normteil.Zylinder.D.ToString("F10")
                    Case "TELRILIN_IG"
                        '2. Schreibe 3 Kommentarbefehle jeweils in einem Kommentarblock zu jeder Überschrift
                        Schreibe_KommentarNoReport(cmd, "$$ BEFEHLSFOLGE KRAGENRUNGLOCH MESSUNG IG FUER " & curCSVFeature.CSVFeatureName, curCSVFeature.ArmAssignment)
                        cmd = ThePruefplan.Add(CType(208, OBTYPE), True)
                        Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                        ' 3. Schreibe MEASure/CIRCLE-Befehl(e) mit 6 Hits, spater mit 9 Hits
                        cmd.PutText(CType(curFeatureHits.Count, String), CType(70, PCDLRN.ENUM_FIELD_TYPES))
                        cmd.PutText("Round Slot", 563)
                    Case Else
                        Schreibe_KommentarNoReport(cmd, "$$ BEFEHLSFOLGE EBENEN-MESSUNG FUER " & curCSVFeature.CSVFeatureName, curCSVFeature.ArmAssignment)
                        cmd = ThePruefplan.Add(CType(207, OBTYPE), True)
                        Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                End Select
            End Select

            '5. Schreibe das MeasurePath Kommando
            ' Ziel: Erzeuge das Meas/Path-Kommando zum Sammeln der Feature-Informationen
            ' 5.1 Hole die transformierten Hits in Teilekoordinaten


            curFeatureVectorPoints = New List(Of VectorPoint)
            For Each curFeatureHit As clsVWHit In curFeatureHits

                Dim partVectorpoint As New VectorPoint
                partVectorpoint = Transform_VectorPointForward_CADToPart(curCadToPartMatrix, curFeatureHit.VP)
                partVectorpoint.Vector = partVectorpoint.Vector.Normalize
                curFeatureVectorPoints.Add(partVectorpoint)
            Next


            '5.2 Schreibe ein Eval-Kommando mit Meas/Path und füge die Hit-Informationen hinzu
            ' a) Neuen Meas/Path anlegen als "eval"
            mmUid = New ClsUID(cmd) ' Uid Speichern, damit das Kommando nicht verloren geht
            cmd.Marked = True

            'Feature Kopfwerte eintragen
            cmd.PutText(sMeasFeatureID, CType(2, PCDLRN.ENUM_FIELD_TYPES))
            cmd.SetToggleString(1, CType(39, PCDLRN.ENUM_FIELD_TYPES))

            '1.  Messpunktrichtung
            If bOrientVectorIsNegativ = True Then
                cmd.SetToggleString(1, CType(40, PCDLRN.ENUM_FIELD_TYPES))
            Else
                cmd.SetToggleString(2, CType(40, PCDLRN.ENUM_FIELD_TYPES))
            End If

            '2. Punktanzahl
            cmd.PutText(CType(curFeatureHits.Count, String), CType(70, PCDLRN.ENUM_FIELD_TYPES))

            '3. Lageerkennung Mode
            cmd.SetToggleString(1, CType(51, PCDLRN.ENUM_FIELD_TYPES))
            '-------------------------------------------------------------------------------------------

            ' Identifiziere die Unterbefehle
            oCmmduid = New oCmdUid
            cmd.GetUniqueID(oCmmduid.Hi, oCmmduid.Lo)

            m_AddedFeatures.Add(oCmmduid)

            ' b) Füge die Hit-Punkte zu dem angelegten Meas/Path-Kommando über Punkt-Befehle hinzu.
            _measCounter = 0

            ' Each hit adds one type 104 command after the previous one, so cmd ends as the last
            ' hit's command. The point and vector are transformed and the vector normalized first.
            ' The direction is written with index 1 and the point with index 0, both in the
            ' current alignment.
            For Each curFeatureHit As clsVWHit In curFeatureHits
                _measCounter += 1
                Dim CADVectorPoint As New VectorPoint
                CADVectorPoint = Transform_VectorPointForward_CADToPart(curCadToPartMatrix, curFeatureHit.VP)
                CADVectorPoint.Vector = CADVectorPoint.Vector.Normalize

                curFeatureHit.VP.Point.ToLocalCoordinates(cmd)
                curFeatureHit.VP.Vector.ToLocalCoordinates(cmd)
                cmd = ThePruefplan.Add(CType(104, OBTYPE), True)

                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                cmd.Marked = True

                With cmd.FeatureCommand
                    .PutData(CADVectorPoint.Vector.ToPCDPointData, 1, 100, 13, ThePruefplan.CurrentAlignment.ID, 0) 'Richtung
                    .PutData(CADVectorPoint.Point.ToPCDPointData, 0, 100, 13, ThePruefplan.CurrentAlignment.ID, 0) 'Punkt
                End With
                'Punkteinstellungen
                cmd.SetToggleString(1, CType(232, PCDLRN.ENUM_FIELD_TYPES))
                cmd.SetToggleString(2, CType(281, PCDLRN.ENUM_FIELD_TYPES))

                ' With the negative flag, a type 155 command follows every hit except the last.
                ' Example: 6 hits give 6 hit commands and 5 type 155 commands, so the sequence
                ' never ends on a 155. With no hits, cmd stays the feature command.
                If bOrientVectorIsNegativ And _measCounter < curFeatureHits.Count Then

                    cmd = ThePruefplan.Add(CType(155, OBTYPE), True)

                    Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                    cmd.Marked = True
                End If

            Next

            ' Sollwerte in das Messkommando eintragen
            measCmd = ThePruefplan.FindByUniqueID(oCmmduid.Hi, oCmmduid.Lo)
            measCmd.PutText((FPLocal_Center.X - Depth * featureNormalVector.I).ToString("F10"), CType(7, PCDLRN.ENUM_FIELD_TYPES))
            measCmd.PutText((FPLocal_Center.Y - Depth * featureNormalVector.J).ToString("F10"), CType(8, PCDLRN.ENUM_FIELD_TYPES))
            measCmd.PutText((FPLocal_Center.Z - Depth * featureNormalVector.K).ToString("F10"), CType(9, PCDLRN.ENUM_FIELD_TYPES))
            measCmd.PutText((featureNormalVector.I).ToString("F10"), CType(16, PCDLRN.ENUM_FIELD_TYPES))
            measCmd.PutText((featureNormalVector.J).ToString("F10"), CType(17, PCDLRN.ENUM_FIELD_TYPES))
            measCmd.PutText((featureNormalVector.K).ToString("F10"), CType(18, PCDLRN.ENUM_FIELD_TYPES))

            measCmd.PutText((featureOrientVector.I).ToString("F10"), CType(109, PCDLRN.ENUM_FIELD_TYPES))
            measCmd.PutText((featureOrientVector.J).ToString("F10"), CType(110, PCDLRN.ENUM_FIELD_TYPES))
            measCmd.PutText((featureOrientVector.K).ToString("F10"), CType(111, PCDLRN.ENUM_FIELD_TYPES))

            ' Var1 goes into four fields (34, 35, 29, 316) and Var2 into two (36, 28). Strategies
            ' that did not set them pass on whatever values the feature already held.
            measCmd.PutText(curCSVFeature.Var1, CType(34, PCDLRN.ENUM_FIELD_TYPES))
            measCmd.PutText(curCSVFeature.Var1, CType(35, PCDLRN.ENUM_FIELD_TYPES))
            measCmd.PutText(curCSVFeature.Var2, CType(36, PCDLRN.ENUM_FIELD_TYPES))

            measCmd.PutText((FPLocal_Center.X - Depth * featureNormalVector.I).ToString("F10"), CType(22, PCDLRN.ENUM_FIELD_TYPES))
            measCmd.PutText((FPLocal_Center.Y - Depth * featureNormalVector.J).ToString("F10"), CType(23, PCDLRN.ENUM_FIELD_TYPES))
            measCmd.PutText((FPLocal_Center.Z - Depth * featureNormalVector.K).ToString("F10"), CType(24, PCDLRN.ENUM_FIELD_TYPES))
            measCmd.PutText((featureNormalVector.I).ToString("F10"), CType(25, PCDLRN.ENUM_FIELD_TYPES))
            measCmd.PutText((featureNormalVector.J).ToString("F10"), CType(26, PCDLRN.ENUM_FIELD_TYPES))
            measCmd.PutText((featureNormalVector.K).ToString("F10"), CType(27, PCDLRN.ENUM_FIELD_TYPES))

            measCmd.PutText((featureOrientVector.I).ToString("F10"), CType(307, PCDLRN.ENUM_FIELD_TYPES))
            measCmd.PutText((featureOrientVector.J).ToString("F10"), CType(308, PCDLRN.ENUM_FIELD_TYPES))
            measCmd.PutText((featureOrientVector.K).ToString("F10"), CType(309, PCDLRN.ENUM_FIELD_TYPES))
            measCmd.PutText(curCSVFeature.Var1, CType(29, PCDLRN.ENUM_FIELD_TYPES))
            measCmd.PutText(curCSVFeature.Var1, CType(316, PCDLRN.ENUM_FIELD_TYPES))

            measCmd.PutText(curCSVFeature.Var2, CType(28, PCDLRN.ENUM_FIELD_TYPES))

            measCmd.ReDraw()

            ' The insertion point is placed after the last added command, so the type 213 command
            ' closes the sequence behind the hits. Its ID is kept for the prehit/retract restore.
            ThePruefplan.InsertionPointAfter(cmd)
            cmd = ThePruefplan.Add(CType(213, OBTYPE), True)
            cmd.Marked = True
            UID_CmndUid = New ClsUID(cmd)

            ' This returns to the feature command recorded in mmUid to set its evaluation toggle
            ' on field 66.
            cmd = ThePruefplan.FindByUniqueID(mmUid.Hi, mmUid.Lo)

            Select Case curCSVFeature.EnumVWMP
                ' For punctual and standard measurement, the toggle index comes from the normal's
                ' level axis. The feature is then evaluated, computed and redrawn, but only if the
                ' command has a FeatureCommand. Every other kind sets toggle 2.
                Case ENUM_VWMP.VWMP_PNCT_MSRMNT, ENUM_VWMP.VWMP_STND_MSSNG
                    Dim axis As PCDLRN.ENUM_AXIS_TYPE
                    axis = featureNormalVector.GetPCDLevelAxis

                    Dim toggleIndex As Integer
                    toggleIndex = GetToggleIndexFromAxisType(axis)
                    cmd.SetToggleString(toggleIndex, CType(66, PCDLRN.ENUM_FIELD_TYPES))

                    Dim nativeFeature As PCDLRN.FeatCmd
                    nativeFeature = cmd.FeatureCommand

                    If Not nativeFeature Is Nothing Then
                        nativeFeature.Evaluate(3)
                        cmd.Compute()
                        cmd.ReDraw()
                    End If

                Case Else
                    cmd.SetToggleString(2, CType(66, PCDLRN.ENUM_FIELD_TYPES))
            End Select
            cmd.ReDraw()


            ' For TELRILIN_EG the normal and orientation vectors are written again after the evaluation
            ' toggle and redraw. These become the last values stored in those fields.
            Select Case curCSVFeature.MST.StrategyName
                Case "TELRILIN_EG"
                    measCmd.PutText(featureNormalVector.I.ToString("F10"), CType(16, PCDLRN.ENUM_FIELD_TYPES))
                    measCmd.PutText(featureNormalVector.J.ToString("F10"), CType(17, PCDLRN.ENUM_FIELD_TYPES))
                    measCmd.PutText(featureNormalVector.K.ToString("F10"), CType(18, PCDLRN.ENUM_FIELD_TYPES))

                    measCmd.PutText(featureOrientVector.I.ToString("F10"), CType(109, PCDLRN.ENUM_FIELD_TYPES))
                    measCmd.PutText(featureOrientVector.J.ToString("F10"), CType(110, PCDLRN.ENUM_FIELD_TYPES))
                    measCmd.PutText(featureOrientVector.K.ToString("F10"), CType(111, PCDLRN.ENUM_FIELD_TYPES))

                    measCmd.PutText(featureNormalVector.I.ToString("F10"), CType(25, PCDLRN.ENUM_FIELD_TYPES))
                    measCmd.PutText(featureNormalVector.J.ToString("F10"), CType(26, PCDLRN.ENUM_FIELD_TYPES))
                    measCmd.PutText(featureNormalVector.K.ToString("F10"), CType(27, PCDLRN.ENUM_FIELD_TYPES))

                    measCmd.PutText(featureOrientVector.I.ToString("F10"), CType(307, PCDLRN.ENUM_FIELD_TYPES))
                    measCmd.PutText(featureOrientVector.J.ToString("F10"), CType(308, PCDLRN.ENUM_FIELD_TYPES))
                    measCmd.PutText(featureOrientVector.K.ToString("F10"), CType(309, PCDLRN.ENUM_FIELD_TYPES))
            End Select


            ' Prehit and retract are written at the closing command only while their flag is True.
            ' Resetting the flag lets the next call check again.
            cmd = ThePruefplan.FindByUniqueID(UID_CmndUid.Hi, UID_CmndUid.Lo)

            If m_IsPrehitWasSetToASmalerValue AndAlso bLangloch = False Then
                Schreibe_PrehitDistance(cmd, currentPrehit, curCSVFeature.ArmAssignment)
                m_IsPrehitWasSetToASmalerValue = False
            End If

            If m_IsRetractWasSetToASmalerValue AndAlso bLangloch = False Then
                Schreibe_RetractDistance(cmd, currentRetract, curCSVFeature.ArmAssignment)
                m_IsRetractWasSetToASmalerValue = False
            End If

            ' The function returns the ID it was given, unchanged.
            SchreibeMeasFeature = sMeasFeatureID

        Catch ex As Exception
            ' Any failure shows a message box titled with the class and method name and returns
            ' the empty string set at the start. Commands already added stay in the program.
            System.Windows.MessageBox.Show(ex.Message, sSourcecodeFilename, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
        End Try
    End Function


    ''' <summary>
    ''' Maps axis values 0 to 5 onto toggle indices 4 to 9 by a fixed offset of four. Example: axis
    ''' value 2 gives toggle 6. Any other value gives 0, which the caller passes to SetToggleString
    ''' as it is.
    ''' </summary>
    Private Function GetToggleIndexFromAxisType(ByVal _AxisType As PCDLRN.ENUM_AXIS_TYPE) As Integer
        GetToggleIndexFromAxisType = 0
        Try

            Select Case _AxisType
                Case CType(0, PCDLRN.ENUM_AXIS_TYPE)

                    GetToggleIndexFromAxisType = 4
                Case CType(1, PCDLRN.ENUM_AXIS_TYPE)

                    GetToggleIndexFromAxisType = 5
                Case CType(2, PCDLRN.ENUM_AXIS_TYPE)

                    GetToggleIndexFromAxisType = 6
                Case CType(3, PCDLRN.ENUM_AXIS_TYPE)

                    GetToggleIndexFromAxisType = 7
                Case CType(4, PCDLRN.ENUM_AXIS_TYPE)

                    GetToggleIndexFromAxisType = 8
                Case CType(5, PCDLRN.ENUM_AXIS_TYPE)

                    GetToggleIndexFromAxisType = 9

                Case Else

                    GetToggleIndexFromAxisType = 0
            End Select
        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "GetToggleIndexFromAxisType", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
        End Try
    End Function

End Class

End Namespace
