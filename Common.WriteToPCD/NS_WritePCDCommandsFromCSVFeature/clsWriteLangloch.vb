' Writes slot-hole measurement sequences into a PCDLRN part program: numbered step comments,
' vector touch points, constructed midpoints and lines, translation offsets, and measured slot
' features. The writer methods take the current command ByRef, insert new commands after it and
' leave the reference on the last command written, so the caller's next writer continues from
' there. The public entry points choose a short or long variant from CSVFeature.IsLangesLangloch.
' The long variants first write the SL3 assignment through SchreibeAssignmentForSL3, then a block
' opened with the expression SL3==1 that holds the alignment, and then reuse the short variant's
' measurement. Hit data comes from CSVFeature.Hitpattern.VWLochMessung and is converted to local
' coordinates against the command it is written after. Exceptions are shown in a message box and
' swallowed, so callers get whatever result had been assigned before the failure, usually Nothing
' or an empty string.
Option Explicit On
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports PCDLRN
Imports Common.ProcessThePPCommand
Imports Common.ProcessThePPCommand.clsAlgorithms
Imports Common.ProcessPcdFile
Imports System
Imports Common.WriteToPCD.WriteFeaturesToPP
Imports Common.ProcessINSFile
Imports Common.PCDWrapper
Imports Common.ProcessINSFile.VWLochmessung
Imports Common.ProcessINSFile.WAI
Imports Common.Math
Imports Common.WriteToPCD.NS_WritePCDCommandsFromOPR
Imports Common.WriteToPCD.NS_WritePCDCommandsFromCSVFeature

Namespace NS_WritePCDCommandsFromCSVFeature

    ''' <summary>
    ''' Holds the CSV feature being written and the shared writer whose sub-writers (Suchlauf,
    ''' Ausrichtung, Projection, VectorPoint, ConstPunkt) several methods call. Both must be set
    ''' before any Messung or Vorausrichtung method runs, because those methods dereference
    ''' CSVFeature without a null check and only their own catch blocks stop the resulting
    ''' exception.
    ''' </summary>
    Public Class clsWriteLangloch

        ''' <summary>
        ''' Source of everything written: hit patterns, arm assignment, point type (EnumVWMP), CSV
        ''' settings and the counters GetID draws new feature IDs from.
        ''' </summary>
        Protected _CSVFeature As ClsCSVFeature
        ''' <summary>
        ''' Used only for its sub-writers. MeasRoundSlot builds its own
        ''' ClsWritePCDCommandsFromCSVFeature from CSVFeature instead of using this one.
        ''' </summary>
        Protected _WritePCDCommandsFromCSVFeature As ClsWritePCDCommandsFromCSVFeature
        ''' <summary>
        ''' Only stores the two references; nothing is validated, so a Nothing argument surfaces
        ''' later as an exception inside a writing method, where it is caught and shown in a message
        ''' box.
        ''' </summary>
        Sub New(ByVal curCSVFeature As ClsCSVFeature,
                ByVal curWritePCDCommandsFromCSVFeature As ClsWritePCDCommandsFromCSVFeature)
            Try
                ' Plain assignments cannot fail, so the catch block below is only reached for an
                ' unexpected runtime error.
                _CSVFeature = curCSVFeature
                _WritePCDCommandsFromCSVFeature = curWritePCDCommandsFromCSVFeature
            Catch ex As Exception
                MessageBox.Show(ex.Message, String.Format("{0} - {1}", "clsWriteLangloch", "Sub New()"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub

#Region "PROPERTIES"

        ''' <summary>
        ''' Every method reads the feature through this property at call time, so replacing it
        ''' between calls changes what the next call writes, including which ID counters GetNextID
        ''' advances.
        ''' </summary>
        Public Property CSVFeature() As ClsCSVFeature
            Get
                CSVFeature = _CSVFeature
            End Get
            Set(ByVal value As ClsCSVFeature)
                _CSVFeature = value
            End Set
        End Property
        ''' <summary>
        ''' Replacing the shared writer redirects the projection, search, alignment, vector point
        ''' and constant point writers used by later calls.
        ''' </summary>
        Public Property WritePCDCommandsFromCSVFeature() As ClsWritePCDCommandsFromCSVFeature
            Get
                WritePCDCommandsFromCSVFeature = _WritePCDCommandsFromCSVFeature
            End Get
            Set(ByVal value As ClsWritePCDCommandsFromCSVFeature)
                _WritePCDCommandsFromCSVFeature = value
            End Set
        End Property
#End Region

        ''' <summary>
        ''' Filled only by MeasRoundSlot with the alignment active at the insertion point, before it
        ''' writes any plane or slot. It keeps the last value until the next MeasRoundSlot call.
        ''' </summary>
        Private _CurrentAlignment As PCDLRN.AlignCmnd
        ''' <summary>
        ''' Exposes the alignment captured by MeasRoundSlot so a caller can read it after the slot
        ''' has been written; the setter allows a caller to overwrite it.
        ''' </summary>
        Public Property CurrentAlignment() As PCDLRN.AlignCmnd
            Get
                CurrentAlignment = _CurrentAlignment
            End Get
            Set(ByVal value As PCDLRN.AlignCmnd)
                _CurrentAlignment = value
            End Set
        End Property


#Region "Bestfit Kreis Ausrichtung"

        ''' <summary>
        ''' Inserts one command of a fixed numeric type after cmd, adds every entry of sFeatureList
        ''' as an input, evaluates it and returns it. cmd is moved to the new command. The ID is
        ''' drawn from the PLANE counter, so each call uses up one number of that sequence. With cmd
        ''' Nothing the exception below is caught and the result stays Nothing.
        ''' </summary>
        Public Function BestFitRoundSlot(ByRef cmd As PCDLRN.Command, sFeatureList As List(Of String)) As PCDLRN.Command
            ' Kept as a constant so the message box title names this method.
            Const cFunctionName As String = "BestFitRoundSlot"
            BestFitRoundSlot = Nothing
            Try
                ' Thrown rather than returned so the message box explains why nothing was written;
                ' the function value stays Nothing.
                If cmd Is Nothing Then Throw New Exception("cmd Is Nothing")

                ' The new command goes into the same command list that holds cmd.
                Dim CurrentCommands As PCDLRN.Commands = cmd.Parent
                ' The insertion point must be set before Add; otherwise the new command lands
                ' wherever the list's cursor was last left by another writer.
                CurrentCommands.InsertionPointAfter(cmd)
                cmd = CurrentCommands.Add(CType(506, OBTYPE), True)
                ' Marked like every other command this class adds.
                cmd.Marked = True
                cmd.SetToggleString(2, CType(131, ENUM_FIELD_TYPES), 0)
                cmd.SetToggleString(2, CType(40, ENUM_FIELD_TYPES), 0)
                ' Changes the caller's list: an empty string becomes the first input, so {"P1",
                ' "P2"} is added as "", "P1", "P2". Calling twice with the same list leaves two
                ' empty entries at the front.
                sFeatureList.Insert(0, "")

                Dim cbf_feat As PCDLRN.FeatCmd
                ' The feature view of the new command carries the ID, the inputs and the
                ' evaluation.
                cbf_feat = cmd.FeatureCommand
                cbf_feat.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.PLANE)
                ' Inputs are added in list order, starting with the inserted empty entry.
                For Each sFeature_ID As String In sFeatureList
                    cbf_feat.AddInputFeat(sFeature_ID)
                Next
                ' Evaluation needs the complete input list, so it must stay after the loop; type 3
                ' is passed as given.
                cbf_feat.Evaluate(CType(3, EVALUATION_TYPES))
                ' Redrawn after evaluation so the edited command is refreshed in the editor.
                cmd.ReDraw()
                ' Moving the insertion point past the new command lets the next writer continue
                ' after it.
                CurrentCommands.InsertionPointAfter(cmd)
                BestFitRoundSlot = cmd
            Catch ex As Exception
                MessageBox.Show(ex.Message, String.Format("{0} - {1}", "clsWriteRechteckloch", cFunctionName), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Function

#End Region
#Region "MessungLanglochVW10126 3 Punkte DG"
        ''' <summary>
        ''' DG
        ''' </summary>
        Public Function MessungNachVW10126DG(ByRef cmd As PCDLRN.Command) As String
            ' Raises prehit and retract to their maximum around the slot measurement and restores
            ' the previous values afterwards; the routine chosen by IsLangesLangloch writes the
            ' commands. Returns what that routine returns, which is the slot ID for the DG
            ' routines, or an empty string when cmd is Nothing.
            MessungNachVW10126DG = String.Empty
            Try
                If cmd Is Nothing Then Return String.Empty
                ' Applied at cmd before the measurement; because cmd is ByRef, the restore below
                ' is applied at the last command the measurement inserted.
                CSVFeature.Schreibe.PrehitRetract.ResetPrehitAndRetractToMaxValues(cmd)
                ' Long slots get the SL3 assignment and alignment block before the measurement;
                ' short slots get only the measurement.
                If CSVFeature.IsLangesLangloch Then
                    MessungNachVW10126DG = MessungLanglochLangDG(cmd)
                Else
                    MessungNachVW10126DG = MessungLanglochKurzDG(cmd)
                End If
                ' Reached even when the measurement fails, because each measurement routine
                ' catches its own exceptions.
                CSVFeature.Schreibe.PrehitRetract.SetPrehitAndRetractToPreviousValues(cmd)
            Catch ex As Exception
                MessageBox.Show(ex.Message, String.Format("{0} - {1}", "clsWriteLangloch", "MessungNachVW10126DG"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Function
        ''' <summary>
        ''' DH
        ''' </summary>
        Public Function MessungNachVW10126DH(ByRef cmd As PCDLRN.Command) As String
            ' Same bracketing as the DG entry point. Both DH routines return an empty string, so
            ' the result is empty on every path; the points are written as individual vector
            ' points, not as one slot feature.
            MessungNachVW10126DH = String.Empty
            Try
                If cmd Is Nothing Then Return String.Empty
                CSVFeature.Schreibe.PrehitRetract.ResetPrehitAndRetractToMaxValues(cmd)
                ' The long variant writes the SL3 assignment and alignment block, then delegates
                ' to the short DH routine.
                If CSVFeature.IsLangesLangloch Then
                    MessungNachVW10126DH = MessungLanglochLangDH(cmd)
                Else
                    MessungNachVW10126DH = MessungLanglochKurzDH(cmd)
                End If
                CSVFeature.Schreibe.PrehitRetract.SetPrehitAndRetractToPreviousValues(cmd)
            Catch ex As Exception
                MessageBox.Show(ex.Message, String.Format("{0} - {1}", "clsWriteLangloch", "MessungNachVW10126DH"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Function
        ''' <summary>
        ''' DK
        ''' </summary>
        Public Function MessungNachVW10126DK(ByRef cmd As PCDLRN.Command) As String
            ' Unlike DG and DH, this captures the current prehit and retract first, raises each
            ' only where the helper reports it was set, and writes back only the values it
            ' changed. Both DK routines return an empty string.
            MessungNachVW10126DK = String.Empty
            Try
                If cmd Is Nothing Then Return String.Empty

                ' Read before the helpers change anything, so the restore below writes the
                ' original distances, not the raised ones.
                Dim sngPrehit As Double = GetCurrentPrehit(cmd)
                Dim sngRetract As Double = GetCurrentRetract(cmd)

                ' The flags decide the restore below: only a distance reported as set is written
                ' back, so a value left untouched is not rewritten.
                Dim boolPrehitWasSet As Boolean = Schreibe_PrehitToItsMaximumPossibleValueIfNeeded(cmd, Me.CSVFeature)
                Dim boolRetractWasset As Boolean = Schreibe_RetractToItsMaximumPossibleValueIfNeeded(cmd, Me.CSVFeature)

                ' The long DK routine uses its own alignment block built from surface and hole
                ' point pairs.
                If CSVFeature.IsLangesLangloch Then
                    MessungNachVW10126DK = MessungLanglochLangDK(cmd)
                Else
                    MessungNachVW10126DK = MessungLanglochKurzDK(cmd)
                End If

                ' Restores are written at the moved cmd, after the whole measurement, and with the
                ' feature's arm assignment like every other command here.
                If boolPrehitWasSet Then
                    Schreibe_PrehitDistance(cmd, sngPrehit, CSVFeature.ArmAssignment)
                End If
                If boolRetractWasset Then
                    Schreibe_RetractDistance(cmd, sngRetract, CSVFeature.ArmAssignment)
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, String.Format("{0} - {1}", "clsWriteLangloch", "MessungNachVW10126DH"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Function

#End Region
#Region "Projection in die Ebene"
        ''' <summary>
        ''' Writes a step 38 comment whose text depends on IsLangesRechteckloch, then asks the
        ''' shared projection writer to project sMeasFeatureID onto the plane sIstebeneID; the final
        ''' True is passed through unchanged.
        ''' </summary>
        Public Function ProjektionAufIstebene1(ByRef cmd As PCDLRN.Command, sMeasFeatureID As String, sIstebeneID As String) As String
            ProjektionAufIstebene1 = String.Empty
            Try
                If cmd Is Nothing Then Return String.Empty
                ' The long variant's comment has two lines and mentions length and width; the
                ' other names the symmetry point.
                If CSVFeature.IsLangesRechteckloch Then
                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd,
                                                                     {
                                                                     "Schritt 38: Projektion von Rechteck 1 auf die Istebene 1 und",
                                                                     "Ausgabe Rechtecklochmittelpunkt, sowie optional Länge und Breite"
                                                                     },
                                                                     CSVFeature,
                                                                     ProcessINSFile.ProcessINSFile.ENUM_SCHRITT.Schritt38)
                Else
                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd,
                                                                     {
                                                                     "Schritt 38: Projektion von Symmetriepunkt 6 auf die Istebene 1 und Ausgabe Rechtecklochmittelpunkt"
                                                                     },
                                                                     CSVFeature,
                                                                     ProcessINSFile.ProcessINSFile.ENUM_SCHRITT.Schritt38)
                End If

                ' Uses the projection writer held in WritePCDCommandsFromCSVFeature, so that field
                ' must be set even though the comment above only needs CSVFeature.
                WritePCDCommandsFromCSVFeature.SchreibeProjection.LanglochInEbene(cmd,
                                                                                  sMeasFeatureID,
                                                                                  sIstebeneID,
                                                                                  True)

            Catch ex As Exception
                MessageBox.Show(ex.Message, String.Format("{0} - {1}", "clsWriteLangloch", "ProjektionAufIstebene1"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Function

#End Region

#Region "Vorausrichtung Langloch nach VW10126 mit vier Punkten"

        ''' <summary>
        ''' Same prehit and retract handling as MessungNachVW10126DK around the four-point
        ''' pre-alignment. Returns the ID of the second constructed midpoint, or an empty string
        ''' when cmd is Nothing or the pre-alignment fails.
        ''' </summary>
        Public Function VorausrichtungLanglochNachVW10126MitVierPunkten(ByRef cmd As PCDLRN.Command) As String
            VorausrichtungLanglochNachVW10126MitVierPunkten = String.Empty
            ' Built once and used as the message box title.
            Dim sFunctionname As String = String.Format("{0} - {1}", "clsWriteLangloch", "VorausrichtungLanglochNachVW10126MitVierPunkten")
            Try
                If cmd Is Nothing Then Return String.Empty
                ' Read before the helpers below can raise them, so the restore writes the original
                ' values.
                Dim sngPrehit As Double = GetCurrentPrehit(cmd)
                Dim sngRetract As Double = GetCurrentRetract(cmd)

                Dim boolPrehitWasSet As Boolean = Schreibe_PrehitToItsMaximumPossibleValueIfNeeded(cmd, Me.CSVFeature)
                Dim boolRetractWasset As Boolean = Schreibe_RetractToItsMaximumPossibleValueIfNeeded(cmd, Me.CSVFeature)

                ' The four-point routine runs for both long and short slots.
                If CSVFeature.IsLangesLangloch Then
                    VorausrichtungLanglochNachVW10126MitVierPunkten = VorausrichtungLanglochMitVierPunkten(cmd)
                Else
                    VorausrichtungLanglochNachVW10126MitVierPunkten = VorausrichtungLanglochMitVierPunkten(cmd)
                End If

                ' Only distances the helpers reported as set are written back, at cmd after the
                ' last offset command.
                If boolPrehitWasSet Then
                    Schreibe_PrehitDistance(cmd, sngPrehit, CSVFeature.ArmAssignment)
                End If
                If boolRetractWasset Then
                    Schreibe_RetractDistance(cmd, sngRetract, CSVFeature.ArmAssignment)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, sFunctionname, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Function
        ''' <summary>
        ''' Measures four points from GetLageBestHitsFlipDependent in the order 0, 2, 1, 3. After
        ''' the first point of each pair it shifts the coordinate system onto that point, then
        ''' constructs the pair's midpoint and shifts onto it. The result is the ID of the second
        ''' midpoint, so the hit list needs at least four entries.
        ''' </summary>
        Private Function VorausrichtungLanglochMitVierPunkten(ByRef cmd As PCDLRN.Command) As String
            Dim sFunctionname As String = String.Format("{0} - {1}", "clsWriteLangloch", "VorausrichtungLanglochMitVierPunkten")

            VorausrichtungLanglochMitVierPunkten = String.Empty
            Try

                ' Flip-dependent list: indices 0 and 2 form the first pair, 1 and 3 the second.
                Dim hits As clsVWHits = CSVFeature.Hitpattern.VWLochMessung.GetLageBestHitsFlipDependent

                ' One array per step comment; each is passed as the lines of a single comment
                ' command.
                Dim strKommentartext1(), strKommentartext1_1(), strKommentartext2(), strKommentartext2_1(), strKommentartext2_2(),
                   strKommentartext3(), strKommentartext3_1(), strKommentartext4(), strKommentartext5(), strKommentartext6() As String

                ' Only the four measurement comments depend on the point type: DG_x, DH and DK
                ' name the depth from the radius run-out and the direction, other types a
                ' material-dependent depth.
                Select Case CSVFeature.EnumVWMP
                    Case ENUM_VWMP.DG_x, ENUM_VWMP.DH, ENUM_VWMP.DK
                        ' "entgegen" is the default; only measurement in Durchzugsrichtung
                        ' switches the word to "in".
                        Dim eintauchrichtung As String = "entgegen"
                        If CSVFeature.IsMeasuredInDurchzugsRichtung Then eintauchrichtung = "in"
                        strKommentartext1 = {String.Format("Schritt 6: Messung Punkt 2 bei einer Eintauchtiefe von ca. 0,5 mm vom Radienauslauf ({0} Eintauchrichtung)", eintauchrichtung)}
                        strKommentartext2 = {String.Format("Schritt 8: Messung Punkt 3 bei einer Eintauchtiefe von ca. 0,5 mm vom Radienauslauf ({0} Eintauchrichtung)", eintauchrichtung)}
                        strKommentartext3 = {String.Format("Schritt 11: Messung Punkt 4 bei einer Eintauchtiefe von ca. 0,5 mm vom Radienauslauf ({0} Eintauchrichtung)", eintauchrichtung)}
                        strKommentartext4 = {String.Format("Schritt 13: Messung Punkt 5 bei einer Eintauchtiefe von ca. 0,5 mm vom Radienauslauf ({0} Eintauchrichtung)", eintauchrichtung)}
                    Case Else
                        strKommentartext1 = {"Schritt 6: Messung Punkt 2 bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"}
                        strKommentartext2 = {"Schritt 8: Messung Punkt 3 bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"}
                        strKommentartext3 = {"Schritt 11: Messung Punkt 4 bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"}
                        strKommentartext4 = {"Schritt 13: Messung Punkt 5 bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"}
                End Select

                ' The shift and construction comments are the same for every point type.
                strKommentartext1_1 = {"Schritt 7: Verschiebung des aktuellen KS in den Istpunkt 2 in Richtung der relevanten Ebenenachse"}
                strKommentartext2_1 = {"Schritt 9: Erzeugung Symmetriepunkt 1 aus den Istpunkten 2 und 3"}
                strKommentartext2_2 = {"Schritt 10: Verschiebung des aktuellen KS in den Symmetriepunkt 1 in Richtung der relevanten Ebenenachse"}
                strKommentartext3_1 = {"Schritt 12: Verschiebung des aktuellen KS in den Istpunkt 4 in Richtung der relevanten Ebenenachse"}
                strKommentartext5 = {"Schritt 14: Erzeugung Symmetriepunkt 2 aus den Istpunkten 4 und 5"}
                strKommentartext6 = {"Schritt 15: Verschiebung des aktuellen KS in den Symmetriepunkt 2 in Richtung der relevanten Ebenenachse"}

                Dim hitP2, hitP3 As clsVWHit
                ' Each comment is written immediately before the command it describes, so the
                ' program reads step by step.
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, strKommentartext1, CSVFeature, ENUM_SCHRITT.Schritt6)
                hitP2 = New clsVWHit

                ' Converted against cmd as it stands now; each later hit is converted after the
                ' offset commands written before it, so the order of these blocks matters.
                hitP2.VP = hits(0).VP.ToLocalCoordinates(cmd)
                ' IDs come from the POINT counter in write order: P2, P3, midpoint 1, P4, P5,
                ' midpoint 2.
                hitP2.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, hitP2.VP, CSVFeature.ArmAssignment, hitP2.ID)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, strKommentartext1_1, CSVFeature, ENUM_SCHRITT.Schritt7)
                ' POINT_MODE offset onto point 2; the following point 3 is therefore converted in
                ' the shifted system.
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd,
                                                                                            CSVFeature,
                                                                                            hitP2,
                                                                                            Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.POINT_MODE)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, strKommentartext2, CSVFeature, ENUM_SCHRITT.Schritt8)

                hitP3 = New clsVWHit
                ' Index 2, not 1: the second point of the first pair.
                hitP3.VP = hits(2).VP.ToLocalCoordinates(cmd)
                hitP3.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, hitP3.VP, CSVFeature.ArmAssignment, hitP3.ID)
                ' Plain average computed here from the already local points; for example P2 (10,
                ' 0, 0) and P3 (30, 4, 0) give (20, 2, 0).
                Dim p67Istpoint As WAI.Point = 0.5 * (hitP2.VP.Point + hitP3.VP.Point)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, strKommentartext2_1, CSVFeature, ENUM_SCHRITT.Schritt9)
                Dim sPkt67_Istpkt As String = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
                ' The constructed point references P2 and P3 by ID and is given the feature vector
                ' in local coordinates together with the computed average.
                ClsSharedSchreibeFeature.CONST_MID_POINT(cmd, p67Istpoint, CSVFeature.Vector.ToLocalCoordinates(cmd), hitP2.ID, hitP3.ID, sPkt67_Istpkt, CSVFeature.ArmAssignment)

                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, strKommentartext2_2, CSVFeature, ENUM_SCHRITT.Schritt10)
                ' The midpoint hit takes P3's vector and the constructed point's ID, so the offset
                ' below refers to the constructed point.
                Dim hit67Istpkt As New clsVWHit(p67Istpoint, hitP3.VP.Vector, sPkt67_Istpkt)
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd,
                                                                                            CSVFeature,
                                                                                            hit67Istpkt,
                                                                                            Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.POINT_MODE)
                ' The second pair starts after the shift onto midpoint 1, so its points are
                ' converted in that system.
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, strKommentartext3, CSVFeature, ENUM_SCHRITT.Schritt11)
                Dim hitP4 As New clsVWHit
                ' Index 1: the first point of the second pair.
                hitP4.VP = hits(1).VP.ToLocalCoordinates(cmd)
                hitP4.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, hitP4.VP, CSVFeature.ArmAssignment, hitP4.ID)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, strKommentartext3_1, CSVFeature, ENUM_SCHRITT.Schritt12)
                ' Shift onto P4 before measuring P5, mirroring the first pair.
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd,
                                                                                            CSVFeature,
                                                                                            hitP4,
                                                                                            Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.POINT_MODE)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, strKommentartext4, CSVFeature, ENUM_SCHRITT.Schritt13)
                Dim hitP5 As New clsVWHit
                ' Index 3: the second point of the second pair.
                hitP5.VP = hits(3).VP.ToLocalCoordinates(cmd)
                hitP5.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, hitP5.VP, CSVFeature.ArmAssignment, hitP5.ID)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, strKommentartext5, CSVFeature, ENUM_SCHRITT.Schritt14)
                ' Second midpoint built the same way from P4 and P5; its ID becomes the method's
                ' result.
                Dim P89_Istpunkt As WAI.Point = 0.5 * (hitP4.VP.Point + hitP5.VP.Point)
                Dim sPkt89_Istpkt As String = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
                ClsSharedSchreibeFeature.CONST_MID_POINT(cmd, P89_Istpunkt, CSVFeature.Vector.ToLocalCoordinates(cmd), hitP4.ID, hitP5.ID, sPkt89_Istpkt, CSVFeature.ArmAssignment)

                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, strKommentartext6, CSVFeature, ENUM_SCHRITT.Schritt15)
                ' Takes P5's vector, as the first midpoint took P3's.
                Dim hit89Istpkt As New clsVWHit(P89_Istpunkt, hitP5.VP.Vector, sPkt89_Istpkt)
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd,
                                                                                            CSVFeature,
                                                                                            hit89Istpkt,
                                                                                            Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.POINT_MODE)

                ' Leaves the insertion point after the last offset command so the caller continues
                ' behind the whole block.
                cmd.Parent.InsertionPointAfter(cmd)
                VorausrichtungLanglochMitVierPunkten = sPkt89_Istpkt
            Catch ex As Exception
                MessageBox.Show(ex.Message, sFunctionname, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Function

#End Region

#Region "Vorausrichtung Langloch kurz"
        ''' <summary>
        ''' Calls the four-point pre-alignment under its own message box title; it adds no prehit or
        ''' retract handling.
        ''' </summary>
        Private Function VorausrichtungLanglochLang(ByRef cmd As PCDLRN.Command) As String
            Dim sFunctionname As String = String.Format("{0} - {1}", "clsWriteLangloch", "VorausrichtungLanglochLang")

            VorausrichtungLanglochLang = String.Empty
            Try

                VorausrichtungLanglochLang = VorausrichtungLanglochMitVierPunkten(cmd)
            Catch ex As Exception
                MessageBox.Show(ex.Message, sFunctionname, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

        End Function

#End Region
#Region "MessungLanglochKurz"
        ''' <summary>
        ''' Writes the step 29 comment and a measured slot through MeasRoundSlot with an ID from the
        ''' SLOT counter, and returns that ID. The prehit and retract values are read and raised
        ''' here in addition to the reset done by MessungNachVW10126DG.
        ''' </summary>
        Private Function MessungLanglochKurzDG(ByRef cmd As PCDLRN.Command) As String
            Dim sFunctionname As String = String.Format("{0} - {1}", "clsWriteLangloch", "MessungLanglochKurzDG")

            MessungLanglochKurzDG = String.Empty
            Try
                ' Captured before the helpers below run.
                Dim sngPrehit As Double = GetCurrentPrehit(cmd)
                Dim sngRetract As Double = GetCurrentRetract(cmd)

                Dim boolPrehitWasSet As Boolean = Schreibe_PrehitToItsMaximumPossibleValueIfNeeded(cmd, Me.CSVFeature)
                Dim boolRetractWasset As Boolean = Schreibe_RetractToItsMaximumPossibleValueIfNeeded(cmd, Me.CSVFeature)

                ' The three-line text describes six points, three per half circle at 20, 90 and
                ' 160 degrees.
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd,
                                                                     {
                                                                     "Schritt 29: Messung des Langloches mit 6 Punkten – je drei an den beiden Halbkreisen",
                                                                     "mit einem Winkel des ersten Beschnittpunktes von 20 Grad, des zweiten Beschnittpunktes von 90 Grad",
                                                                     "und des dritten Beschnittpunktes von 160 Grad bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"
                                                                     },
                                                                     CSVFeature,
                                                                     ENUM_SCHRITT.Schritt29)

                ' Drawn from the SLOT counter before MeasRoundSlot runs, so the slot and the
                ' returned value share this ID.
                Dim sFeature_ID As String = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.SLOT)
                ' Returns the ID it passed in even if MeasRoundSlot failed; MessungLanglochLangDG
                ' instead returns MeasRoundSlot's result.
                MeasRoundSlot(cmd, sFeature_ID)
                cmd.Parent.InsertionPointAfter(cmd)
                MessungLanglochKurzDG = sFeature_ID

            Catch ex As Exception
                MessageBox.Show(ex.Message, sFunctionname, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Function

        ''' <summary>
        ''' Long slot: the SL3 assignment, then the block written by
        ''' SchreibeAusrichtenLangesLangloch, then the same slot measurement as the short form. cmd
        ''' is moved by each call in turn, so the measurement lands after that block.
        ''' </summary>
        Private Function MessungLanglochLangDG(ByRef cmd As PCDLRN.Command) As String
            Dim sFunctionname As String = String.Format("{0} - {1}", "clsWriteLangloch", "MessungLanglochLangDG")

            MessungLanglochLangDG = String.Empty
            Try

                ' Must come first: the block written next carries the expression SL3==1.
                WritePCDCommandsFromCSVFeature.SchreibeSuchlauf.SchreibeAssignmentForSL3(cmd)
                ' Leaves cmd on the block's closing command with the insertion point behind it.
                SchreibeAusrichtenLangesLangloch(cmd)
                ' Direction word for the DG_x comment; computed before the Select so the
                ' replacement text can use it.
                Dim eintauchrichtung As String = "in"
                If CSVFeature.IsMeasuredInDurchzugsRichtung = False Then eintauchrichtung = "entgegen"
                ' Default comment for every point type other than DG_x.
                Dim strKommentartext1() As String = {"Schritt 29: Messung des Langloches mit 6 Punkten – je drei an den beiden Halbkreisen,",
                                                     "mit einem Winkel des ersten Beschnittpunktes von 20 Grad, des zweiten Beschnittpunktes von 90 Grad",
                                                     "und des dritten Beschnittpunktes von 160 Grad bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"
                                                    }

                ' Only DG_x replaces the default; its third line names the depth from the radius
                ' run-out and the direction word.
                Select Case CSVFeature.EnumVWMP
                    Case ENUM_VWMP.DG_x
                        strKommentartext1 = {"Schritt 29: Messung des Langloches mit 6 Punkten – je drei an den beiden Halbkreisen,",
                                                     "mit einem Winkel des ersten Beschnittpunktes von 20 Grad, des zweiten Beschnittpunktes von 90 Grad und",
                                             String.Format("des dritten Punktes von 160 Grad bei einer Eintauchtiefe von 0,5 mm vom Radienauslauf ({0} Eintauchrichtung)", eintauchrichtung)
                                            }
                End Select
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd,
                                                                     strKommentartext1,
                                                                     CSVFeature,
                                                                     ENUM_SCHRITT.Schritt29)

                Dim sFeature_ID As String = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.SLOT)
                ' Takes MeasRoundSlot's result, which is empty when cmd was Nothing or the slot
                ' failed before its ID was set.
                sFeature_ID = MeasRoundSlot(cmd, sFeature_ID)
                cmd.Parent.InsertionPointAfter(cmd)
                MessungLanglochLangDG = sFeature_ID

            Catch ex As Exception
                MessageBox.Show(ex.Message, sFunctionname, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Function

        ''' <summary>
        ''' Writes one vector point per hit at measure depth, each preceded by a step comment chosen
        ''' by the hit's position: positions 0 to 5 map to steps 29 to 34. Hits past position 5 are
        ''' still written, without a comment. Returns an empty string.
        ''' </summary>
        Private Function MessungLanglochKurzDH(ByRef cmd As PCDLRN.Command) As String
            Dim sFunctionname As String = String.Format("{0} - {1}", "clsWriteLangloch", "MessungLanglochKurzDH")

            MessungLanglochKurzDH = String.Empty
            Try

                ' Flip-dependent hits at measure depth; the list order sets both the point order
                ' and which step text precedes each point.
                Dim clsLangLochHits As clsVWHits = CSVFeature.Hitpattern.VWLochMessung.GetFeatureHitsAtMeasureDepthFlipDependent ' hits at measureDepth flip dependent

                ' No ID is assigned here; the vector point writer receives the hit as it comes
                ' from the list.
                For Each fHit As clsVWHit In clsLangLochHits

                    ' Position looked up per iteration to pick the comment: 0 to 2 describe the
                    ' first half circle at 20, 90 and 160 degrees, 3 to 5 the second.
                    Select Case clsLangLochHits.IndexOf(fHit)
                        Case 0
                            Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd,
                                                                     {
                                                                     "Schritt 29: Messung des ersten Beschnittpunktes in der Lochung im ersten Halbkreis des Langloches",
                                                                     "mit einem Winkel von 20 Grad bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"
                                                                     },
                                                                     CSVFeature,
                                                                     ENUM_SCHRITT.Schritt29)

                        Case 1
                            Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd,
                                                                     {
                                                                     "Schritt 30: Messung des zweiten Beschnittpunktes in der Lochung im ersten Halbkreis des Langloches",
                                                                     "mit einem Winkel von 90 Grad bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"
                                                                     },
                                                                     CSVFeature,
                                                                     ENUM_SCHRITT.Schritt30)

                        Case 2
                            Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd,
                                                                     {
                                                                     "Schritt 31: Messung des dritten Beschnittpunktes in der Lochung im ersten Halbkreis des Langloches",
                                                                     "mit einem Winkel von 160 Grad bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"
                                                                     },
                                                                     CSVFeature,
                                                                     ENUM_SCHRITT.Schritt31)

                        Case 3
                            Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd,
                                                                     {
                                                                     "Schritt 32: Messung des vierten Beschnittpunktes in der Lochung im zweiten Halbkreis des Langloches",
                                                                     "mit einem Winkel von 20 Grad bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"
                                                                     },
                                                                     CSVFeature,
                                                                     ENUM_SCHRITT.Schritt32)

                        Case 4
                            Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd,
                                                                    {
                                                                    "Schritt 33: Messung des fünften Beschnittpunktes in der Lochung im zweiten Halbkreis des Langloches",
                                                                    "mit einem Winkel von 90 Grad bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"
                                                                    },
                                                                    CSVFeature,
                                                                    ENUM_SCHRITT.Schritt33)

                        Case 5
                            Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd,
                                                                     {
                                                                     "Schritt 34: Messung des sechsten Beschnittpunktes in der Lochung im zweiten Halbkreis des Langloches ",
                                                                     "mit einem Winkel von 160 Grad bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"
                                                                     },
                                                                     CSVFeature,
                                                                     ENUM_SCHRITT.Schritt34)

                    End Select
                    ' The point writer receives cmd ByRef, so each point follows the previous one
                    ' and its comment.
                    WritePCDCommandsFromCSVFeature.SchreibeVectorPoint.VektorPunktLochmessung(cmd, fHit)
                Next

                ' Leaves the insertion point behind the last point for the caller.
                cmd.Parent.InsertionPointAfter(cmd)
                MessungLanglochKurzDH = ""
            Catch ex As Exception
                MessageBox.Show(ex.Message, sFunctionname, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Function
        ''' <summary>
        ''' Same SL3 assignment and block as the long DG form, then the short DH point sequence;
        ''' returns that routine's empty string.
        ''' </summary>
        Private Function MessungLanglochLangDH(ByRef cmd As PCDLRN.Command) As String
            Dim sFunctionname As String = String.Format("{0} - {1}", "clsWriteLangloch", "MessungLanglochLangDH")

            MessungLanglochLangDH = String.Empty
            Try
                ' Written before the block so SL3 is assigned ahead of the expression SL3==1.
                WritePCDCommandsFromCSVFeature.SchreibeSuchlauf.SchreibeAssignmentForSL3(cmd)

                SchreibeAusrichtenLangesLangloch(cmd)
                ' The DH points are written after the block's closing command.
                MessungLanglochLangDH = MessungLanglochKurzDH(cmd)
            Catch ex As Exception
                MessageBox.Show(ex.Message, sFunctionname, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

        End Function

        ''' <summary>
        ''' For each of six edge points, measures a surface point, shifts the coordinate system onto
        ''' it in ALL_AXIS_MODE, then measures the matching point in the hole; steps 33 to 50
        ''' comment the eighteen commands. The edge list needs at least six entries and is measured
        ''' in index order 0 to 5. When the CSV carries no hit IDs, new POINT IDs are generated and
        ''' written back onto the edge points.
        ''' </summary>
        Private Function MessungLanglochKurzDK(ByRef cmd As PCDLRN.Command) As String
            Dim sFunctionname As String = String.Format("{0} - {1}", "clsWriteLangloch", "MessungLanglochKurzDK")

            MessungLanglochKurzDK = String.Empty
            Try

                ' ToList gives a list that can be indexed directly below.
                Dim clsVWEdgePoints As List(Of clsVWEdgePoint) = CSVFeature.Hitpattern.VWLochMessung.GetVWEdgePointsFlipDependent.ToList

                Dim clsP6_Langloch1, clsP7_Langloch1, clsP9_Langloch1, clsP8_Langloch1, clsP10_Langloch1, clsP12_Langloch1 As clsVWEdgePoint

                ' The variable names do not follow index order: index 2 is read into the P9
                ' variable and index 3 into P8, and the measurement below runs in index order 0 to
                ' 5.
                clsP6_Langloch1 = clsVWEdgePoints(0)
                clsP7_Langloch1 = clsVWEdgePoints(1)
                clsP9_Langloch1 = clsVWEdgePoints(2)
                clsP8_Langloch1 = clsVWEdgePoints(3)
                clsP10_Langloch1 = clsVWEdgePoints(4)
                clsP12_Langloch1 = clsVWEdgePoints(5)

                Dim strKommentartext14(), strKommentartext7(), strKommentartext8(), strKommentartext2(), strKommentartext1_1(),
                    strKommentartext1(), strKommentartext10(), strKommentartext3_2(), strKommentartext3(),
                    strKommentartext4(), strKommentartext4_3(), strKommentartext5(), strKommentartext6(),
                    strKommentartext5_1(), strKommentartext6_1(), strKommentartext7_1(), strKommentartext8_1(),
                    strKommentartext9() As String

                ' Only the comment texts depend on the point type: DH and DK name the distance
                ' from the collar's radius run-out, other types the distance from the nominal hole
                ' edge and a material-dependent depth.
                Select Case CSVFeature.EnumVWMP
                    Case ENUM_VWMP.DH, ENUM_VWMP.DK

                        ' Each edge point has three comments: surface point, shift onto it, hole
                        ' point.
                        strKommentartext14 = {"Schritt 33: Messung des ersten Flächenreferenzpunktes, am ersten Halbkreis des Langloches,",
                                              "mit einem Winkel von 20 Grad und im Abstand von 2 mm vom Radienauslauf des Kragen"}
                        strKommentartext7 = {"Schritt 34: Verschiebung des aktuellen KS in den Istpunkt 14"}
                        strKommentartext8 = {"Schritt 35: Messung des ersten Beschnittpunktes in der Lochung im ersten Halbkreis des Langloches",
                                             "mit einem Winkel von 20 Grad bei einer Eintauchtiefe von ca. 0,5 mm vom Radienauslauf (entgegen Eintauchrichtung"}
                        strKommentartext2 = {"Schritt 36: Messung des zweiten Flächenreferenzpunktes, am ersten Halbkreis des Langloches,",
                                             "mit einem Winkel von 90 Grad und im Abstand von 2 mm vom Radienauslauf des Kragen"}
                        strKommentartext1_1 = {"Schritt 37: Verschiebung des aktuellen KS in den Istpunkt 16"}
                        strKommentartext1 = {"Schritt 38: Messung des zweiten Beschnittpunktes in der Lochung im ersten Halbkreis des Langloches",
                                             "mit einem Winkel von 90 Grad bei einer Eintauchtiefe von ca. 0,5 mm vom Radienauslauf (entgegen Eintauchrichtung"}
                        strKommentartext10 = {"Schritt 39: Messung des dritten Flächenreferenzpunktes, am ersten Halbkreis des Langloches,",
                                              "mit einem Winkel von 160 Grad und im Abstand von 2 mm vom Radienauslauf des Kragen"}
                        strKommentartext3_2 = {"Schritt 40: Verschiebung des aktuellen KS in den Istpunkt 18"}
                        strKommentartext3 = {"Schritt 41: Messung des dritten Beschnittpunktes in der Lochung im ersten Halbkreis des Langloches",
                                             "mit einem Winkel von 160 Grad bei einer Eintauchtiefe von ca. 0,5 mm vom Radienauslauf (entgegen Eintauchrichtung"}
                        strKommentartext4 = {"Schritt 42: Messung des vierten Flächenreferenzpunktes, am zweiten Halbkreis des Langloches,",
                                             "mit einem Winkel von 20 Grad und im Abstand von 2 mm vom Radienauslauf des Kragen"}
                        strKommentartext4_3 = {"Schritt 43: Verschiebung des aktuellen KS in den Istpunkt 20"}
                        strKommentartext5 = {"Schritt 44: Messung des vierten Beschnittpunktes in der Lochung im zweiten Halbkreis des Langloches",
                                             "mit einem Winkel von 20 Grad bei einer Eintauchtiefe von ca. 0,5 mm vom Radienauslauf (entgegen Eintauchrichtung"}
                        strKommentartext6 = {"Schritt 45: Messung des fünften Flächenreferenzpunktes, am zweiten Halbkreis des Langloches,",
                                             "mit einem Winkel von 90 Grad und im Abstand von 2 mm vom Radienauslauf des Kragen"}
                        strKommentartext5_1 = {"Schritt 46: Verschiebung des aktuellen KS in den Istpunkt 22"}
                        strKommentartext6_1 = {"Schritt 47: Messung des fünften Beschnittpunktes in der Lochung im zweiten Halbkreis des Langloches",
                                               "mit einem Winkel von 90 Grad bei einer Eintauchtiefe von ca. 0,5 mm vom Radienauslauf (entgegen Eintauchrichtung"}
                        strKommentartext7_1 = {"Schritt 48: Messung des sechsten Flächenreferenzpunktes, am zweiten Halbkreis des Langloches,",
                                               "mit einem Winkel von 160 Grad und im Abstand von 2 mm vom Radienauslauf des Kragen"}
                        strKommentartext8_1 = {"Schritt 49: Verschiebung des aktuellen KS in den Istpunkt 24"}
                        strKommentartext9 = {"Schritt 50: Messung des sechsten Beschnittpunktes in der Lochung im zweiten Halbkreis des Langloches",
                                             "mit einem Winkel von 160 Grad bei einer Eintauchtiefe von ca. 0,5 mm vom Radienauslauf (entgegen Eintauchrichtung"}
                    Case Else
                        ' Same step numbers as the DH and DK texts, so the step sequence is the
                        ' same for every point type.
                        strKommentartext14 = {"Schritt 33: Messung des ersten Flächenreferenzpunktes, am ersten Halbkreis des Langloches,",
                                              "mit einem Winkel von 20 Grad und 2 mm vom Soll-Lochrand"}
                        strKommentartext7 = {"Schritt 34: Verschiebung des aktuellen KS in den Istpunkt 14"}
                        strKommentartext8 = {"Schritt 35: Messung des ersten Beschnittpunktes in der Lochung im ersten Halbkreis des Langloches",
                                             "mit einem Winkel von 20 Grad bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"}
                        strKommentartext2 = {"Schritt 36: Messung des zweiten Flächenreferenzpunktes, am ersten Halbkreis des Langloches,",
                                             "mit einem Winkel von 90 Grad und 2 mm vom Soll-Lochrand"}
                        strKommentartext1_1 = {"Schritt 37: Verschiebung des aktuellen KS in den Istpunkt 16"}
                        strKommentartext1 = {"Schritt 38: Messung des zweiten Beschnittpunktes in der Lochung im ersten Halbkreis des Langloches",
                                             "mit einem Winkel von 90 Grad bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"}
                        strKommentartext10 = {"Schritt 39: Messung des dritten Flächenreferenzpunktes, am ersten Halbkreis des Langloches,",
                                              "mit einem Winkel von 160 Grad und 2 mm vom Soll-Lochrand"}
                        strKommentartext3_2 = {"Schritt 40: Verschiebung des aktuellen KS in den Istpunkt 18"}
                        strKommentartext3 = {"Schritt 41: Messung des dritten Beschnittpunktes in der Lochung im ersten Halbkreis des Langloches",
                                             "mit einem Winkel von 160 Grad bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"}
                        strKommentartext4 = {"Schritt 42: Messung des vierten Flächenreferenzpunktes, am zweiten Halbkreis des Langloches,",
                                             "mit einem Winkel von 20 Grad und 2 mm vom Soll-Lochrand"}
                        strKommentartext4_3 = {"Schritt 43: Verschiebung des aktuellen KS in den Istpunkt 20"}
                        strKommentartext5 = {"Schritt 44: Messung des vierten Beschnittpunktes in der Lochung im zweiten Halbkreis des Langloches",
                                             "mit einem Winkel von 20 Grad bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"}
                        strKommentartext6 = {"Schritt 45: Messung des fünften Flächenreferenzpunktes, am zweiten Halbkreis des Langloches,",
                                             "mit einem Winkel von 90 Grad und 2 mm vom Soll-Lochrand"}
                        strKommentartext5_1 = {"Schritt 46: Verschiebung des aktuellen KS in den Istpunkt 22"}
                        strKommentartext6_1 = {"Schritt 47: Messung des fünften Beschnittpunktes in der Lochung im zweiten Halbkreis des Langloches",
                                               "mit einem Winkel von 90 Grad bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"}
                        strKommentartext7_1 = {"Schritt 48: Messung des sechsten Flächenreferenzpunktes, am zweiten Halbkreis des Langloches,",
                                               "mit einem Winkel von 160 Grad und 2 mm vom Soll-Lochrand"}
                        strKommentartext8_1 = {"Schritt 49: Verschiebung des aktuellen KS in den Istpunkt 24"}
                        strKommentartext9 = {"Schritt 50: Messung des sechsten Beschnittpunktes in der Lochung im zweiten Halbkreis des Langloches",
                                             "mit einem Winkel von 160 Grad bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"}
                End Select

                ' Approach to the first edge point: the between-move first, then the optional move
                ' to the surface hit; on the way back the same moves are written in reverse order.
                clsP6_Langloch1.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                If clsP6_Langloch1.MoveToMeasureSurfaceHit IsNot Nothing Then clsP6_Langloch1.MoveToMeasureSurfaceHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, strKommentartext14, CSVFeature, ENUM_SCHRITT.Schritt33)
                ' The hit starts with the edge point's stored surface ID; it is replaced only when
                ' HasHitIdDefinedInCSVFile is False.
                Dim hitP6_Punkt24 As New clsVWHit(clsP6_Langloch1.HitOnSurface.ToLocalCoordinates(cmd), clsP6_Langloch1.HitOnSurfaceID)
                If CSVFeature.HasHitIdDefinedInCSVFile = False Then
                    hitP6_Punkt24.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
                    ' Written back so the edge point carries the ID that was actually used in the
                    ' program.
                    clsP6_Langloch1.HitOnSurfaceID = hitP6_Punkt24.ID
                End If
                ' Surface point written with the feature's arm assignment.
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, hitP6_Punkt24.VP, CSVFeature.ArmAssignment, hitP6_Punkt24.ID)

                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, strKommentartext7, CSVFeature, ENUM_SCHRITT.Schritt34)
                ' ALL_AXIS_MODE offset onto the surface hit; the hole hit that follows is
                ' converted in this shifted system.
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, CSVFeature, hitP6_Punkt24, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.ALL_AXIS_MODE)
                ' Reverse of the approach: surface move first, then the between-move.
                If clsP6_Langloch1.MoveToMeasureSurfaceHit IsNot Nothing Then clsP6_Langloch1.MoveToMeasureSurfaceHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                clsP6_Langloch1.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, strKommentartext8, CSVFeature, ENUM_SCHRITT.Schritt35)
                ' Hole hit of the same edge point, built from its HitOnFeature data.
                Dim hitP7_Punkt3 As New clsVWHit(clsP6_Langloch1.HitOnFeature.ToLocalCoordinates(cmd), clsP6_Langloch1.HitOnFeatureID)
                If CSVFeature.HasHitIdDefinedInCSVFile = False Then
                    hitP7_Punkt3.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
                    ' Written back for the hole hit in the same way as for the surface hit.
                    clsP6_Langloch1.HitOnFeatureID = hitP7_Punkt3.ID
                End If
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, hitP7_Punkt3.VP, CSVFeature.ArmAssignment, hitP7_Punkt3.ID)

                ' Second edge point (index 1), same six-command pattern; the offset from the first
                ' edge point is still active when its points are converted.
                clsP7_Langloch1.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                If clsP7_Langloch1.MoveToMeasureSurfaceHit IsNot Nothing Then clsP7_Langloch1.MoveToMeasureSurfaceHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, strKommentartext2, CSVFeature, ENUM_SCHRITT.Schritt36)
                Dim hitP8_Punkt16 As New clsVWHit(clsP7_Langloch1.HitOnSurface.ToLocalCoordinates(cmd), clsP7_Langloch1.HitOnSurfaceID)
                If CSVFeature.HasHitIdDefinedInCSVFile = False Then
                    hitP8_Punkt16.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
                    clsP7_Langloch1.HitOnSurfaceID = hitP8_Punkt16.ID
                End If
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, hitP8_Punkt16.VP, CSVFeature.ArmAssignment, hitP8_Punkt16.ID)

                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, strKommentartext1_1, CSVFeature, ENUM_SCHRITT.Schritt37)
                ' Offset now moves onto the second surface hit, replacing the first as the active
                ' origin for the hole hit below.
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, CSVFeature, hitP8_Punkt16, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.ALL_AXIS_MODE)
                If clsP7_Langloch1.MoveToMeasureSurfaceHit IsNot Nothing Then clsP7_Langloch1.MoveToMeasureSurfaceHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                clsP7_Langloch1.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, strKommentartext1, CSVFeature, ENUM_SCHRITT.Schritt38)
                Dim hitP9_Punkt5 As New clsVWHit(clsP7_Langloch1.HitOnFeature.ToLocalCoordinates(cmd), clsP7_Langloch1.HitOnFeatureID)
                If CSVFeature.HasHitIdDefinedInCSVFile = False Then
                    hitP9_Punkt5.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
                    clsP7_Langloch1.HitOnFeatureID = hitP9_Punkt5.ID
                End If
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, hitP9_Punkt5.VP, CSVFeature.ArmAssignment, hitP9_Punkt5.ID)

                ' Third edge point (index 2), still the first half circle in the step texts.
                clsP9_Langloch1.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                If clsP9_Langloch1.MoveToMeasureSurfaceHit IsNot Nothing Then clsP9_Langloch1.MoveToMeasureSurfaceHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, strKommentartext10, CSVFeature, ENUM_SCHRITT.Schritt39)
                Dim hitP10_Punkt18 As New clsVWHit(clsP9_Langloch1.HitOnSurface.ToLocalCoordinates(cmd), clsP9_Langloch1.HitOnSurfaceID)
                If CSVFeature.HasHitIdDefinedInCSVFile = False Then
                    hitP10_Punkt18.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
                    clsP9_Langloch1.HitOnSurfaceID = hitP10_Punkt18.ID
                End If
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, hitP10_Punkt18.VP, CSVFeature.ArmAssignment, hitP10_Punkt18.ID)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, strKommentartext3_2, CSVFeature, ENUM_SCHRITT.Schritt40)


                ' The two blank lines above hold no commands; the offset follows step 40's comment
                ' directly.
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, CSVFeature, hitP10_Punkt18, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.ALL_AXIS_MODE)
                If clsP9_Langloch1.MoveToMeasureSurfaceHit IsNot Nothing Then clsP9_Langloch1.MoveToMeasureSurfaceHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                clsP9_Langloch1.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, strKommentartext3, CSVFeature, ENUM_SCHRITT.Schritt41)
                ' Hole hit of index 2, converted after the offset onto its own surface hit.
                Dim hitP11_Punkt9 As New clsVWHit(clsP9_Langloch1.HitOnFeature.ToLocalCoordinates(cmd), clsP9_Langloch1.HitOnFeatureID)
                If CSVFeature.HasHitIdDefinedInCSVFile = False Then
                    hitP11_Punkt9.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
                    clsP9_Langloch1.HitOnFeatureID = hitP11_Punkt9.ID
                End If
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, hitP11_Punkt9.VP, CSVFeature.ArmAssignment, hitP11_Punkt9.ID)

                ' Fourth edge point (index 3), the first point of the second half circle in the
                ' step texts.
                clsP8_Langloch1.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                If clsP8_Langloch1.MoveToMeasureSurfaceHit IsNot Nothing Then clsP8_Langloch1.MoveToMeasureSurfaceHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, strKommentartext4, CSVFeature, ENUM_SCHRITT.Schritt42)
                Dim hitP12_Punkt15 As New clsVWHit(clsP8_Langloch1.HitOnSurface.ToLocalCoordinates(cmd), clsP8_Langloch1.HitOnSurfaceID)
                If CSVFeature.HasHitIdDefinedInCSVFile = False Then
                    hitP12_Punkt15.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
                    clsP8_Langloch1.HitOnSurfaceID = hitP12_Punkt15.ID
                End If
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, hitP12_Punkt15.VP, CSVFeature.ArmAssignment, hitP12_Punkt15.ID)

                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, strKommentartext4_3, CSVFeature, ENUM_SCHRITT.Schritt43)
                ' ALL_AXIS_MODE offset onto the fourth surface hit.
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, CSVFeature, hitP12_Punkt15, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.ALL_AXIS_MODE)
                If clsP8_Langloch1.MoveToMeasureSurfaceHit IsNot Nothing Then clsP8_Langloch1.MoveToMeasureSurfaceHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                clsP8_Langloch1.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, strKommentartext5, CSVFeature, ENUM_SCHRITT.Schritt44)
                Dim hitP13_Punkt20 As New clsVWHit(clsP8_Langloch1.HitOnFeature.ToLocalCoordinates(cmd), clsP8_Langloch1.HitOnFeatureID)
                If CSVFeature.HasHitIdDefinedInCSVFile = False Then
                    hitP13_Punkt20.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
                    clsP8_Langloch1.HitOnFeatureID = hitP13_Punkt20.ID
                End If
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, hitP13_Punkt20.VP, CSVFeature.ArmAssignment, hitP13_Punkt20.ID)

                ' Fifth edge point (index 4).
                clsP10_Langloch1.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                If clsP10_Langloch1.MoveToMeasureSurfaceHit IsNot Nothing Then clsP10_Langloch1.MoveToMeasureSurfaceHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, strKommentartext6, CSVFeature, ENUM_SCHRITT.Schritt45)
                Dim hitP14_Punkt26 As New clsVWHit(clsP10_Langloch1.HitOnSurface.ToLocalCoordinates(cmd), clsP10_Langloch1.HitOnSurfaceID)
                If CSVFeature.HasHitIdDefinedInCSVFile = False Then
                    hitP14_Punkt26.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
                    clsP10_Langloch1.HitOnSurfaceID = hitP14_Punkt26.ID
                End If
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, hitP14_Punkt26.VP, CSVFeature.ArmAssignment, hitP14_Punkt26.ID)

                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, strKommentartext5_1, CSVFeature, ENUM_SCHRITT.Schritt46)
                ' Offset onto the fifth surface hit before its hole hit.
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, CSVFeature, hitP14_Punkt26, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.ALL_AXIS_MODE)
                If clsP10_Langloch1.MoveToMeasureSurfaceHit IsNot Nothing Then clsP10_Langloch1.MoveToMeasureSurfaceHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                clsP10_Langloch1.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, strKommentartext6_1, CSVFeature, ENUM_SCHRITT.Schritt47)
                Dim hitP15_Punkt22 As New clsVWHit(clsP10_Langloch1.HitOnFeature.ToLocalCoordinates(cmd), clsP10_Langloch1.HitOnFeatureID)
                If CSVFeature.HasHitIdDefinedInCSVFile = False Then
                    hitP15_Punkt22.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
                    clsP10_Langloch1.HitOnFeatureID = hitP15_Punkt22.ID
                End If
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, hitP15_Punkt22.VP, CSVFeature.ArmAssignment, hitP15_Punkt22.ID)

                ' Sixth edge point (index 5); its hole hit is the last command written here.
                clsP12_Langloch1.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                If clsP12_Langloch1.MoveToMeasureSurfaceHit IsNot Nothing Then clsP12_Langloch1.MoveToMeasureSurfaceHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, strKommentartext7_1, CSVFeature, ENUM_SCHRITT.Schritt48)
                Dim hitP16_Punkt28 As New clsVWHit(clsP12_Langloch1.HitOnSurface.ToLocalCoordinates(cmd), clsP12_Langloch1.HitOnSurfaceID)
                If CSVFeature.HasHitIdDefinedInCSVFile = False Then
                    hitP16_Punkt28.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
                    clsP12_Langloch1.HitOnSurfaceID = hitP16_Punkt28.ID
                End If
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, hitP16_Punkt28.VP, CSVFeature.ArmAssignment, hitP16_Punkt28.ID)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, strKommentartext8_1, CSVFeature, ENUM_SCHRITT.Schritt49)
                ' Last offset of the sequence; it stays active for whatever the caller writes
                ' next.
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, CSVFeature, hitP16_Punkt28, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.ALL_AXIS_MODE)
                If clsP12_Langloch1.MoveToMeasureSurfaceHit IsNot Nothing Then clsP12_Langloch1.MoveToMeasureSurfaceHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                clsP12_Langloch1.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, strKommentartext9, CSVFeature, ENUM_SCHRITT.Schritt50)
                Dim hitP17_Punkt24 As New clsVWHit(clsP12_Langloch1.HitOnFeature.ToLocalCoordinates(cmd), clsP12_Langloch1.HitOnFeatureID)
                If CSVFeature.HasHitIdDefinedInCSVFile = False Then
                    hitP17_Punkt24.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
                    clsP12_Langloch1.HitOnFeatureID = hitP17_Punkt24.ID
                End If
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, hitP17_Punkt24.VP, CSVFeature.ArmAssignment, hitP17_Punkt24.ID)

                ' Returns an empty string on success, the same as on failure.
                MessungLanglochKurzDK = String.Empty
            Catch ex As Exception
                MessageBox.Show(ex.Message, sFunctionname, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Function


        ''' <summary>
        ''' Long DK: the SL3 assignment, then the DK alignment block built from surface and hole
        ''' points, then the six-edge-point sequence of the short form.
        ''' </summary>
        Private Function MessungLanglochLangDK(ByRef cmd As PCDLRN.Command) As String
            Dim sFunctionname As String = String.Format("{0} - {1}", "clsWriteLangloch", "MessungLanglochLangDH")

            MessungLanglochLangDK = String.Empty
            Try
                ' Written before the block so SL3 is assigned ahead of the expression SL3==1.
                WritePCDCommandsFromCSVFeature.SchreibeSuchlauf.SchreibeAssignmentForSL3(cmd)
                ' Leaves cmd on the block's closing command, so the six edge points are written
                ' after the block.
                SchreibeAusrichtenLangesLanglochDK(cmd)
                MessungLanglochLangDK = MessungLanglochKurzDK(cmd)

            Catch ex As Exception
                MessageBox.Show(ex.Message, sFunctionname, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Function

        ''' <summary>
        ''' Writes a block for a long slot and returns its closing command, leaving Cmd and the
        ''' insertion point behind it. Two commands are added first: the opening one with text and
        ''' later the expression SL3==1, then the closing one. ClsUID handles let the method return
        ''' to each. Between them it measures two align hits, fits a line, turns the secondary axis
        ''' onto it, shifts onto the third hit and then onto the midpoint of the third and fourth.
        ''' </summary>
        Public Function SchreibeAusrichtenLangesLangloch(ByRef Cmd As PCDLRN.Command) As PCDLRN.Command
            SchreibeAusrichtenLangesLangloch = Nothing
            Dim sFunctionname As String = String.Format("{0} - {1}", "clsWriteRechteckloch", "SchreibeAusrichtenLangesLangloch")
            Dim clsLangLochHits As clsVWHits
            Try

                ' Both ends of the block are created before the body so the body can be inserted
                ' between them.
                Dim currentCommands As PCDLRN.Commands = Cmd.Parent
                currentCommands.InsertionPointAfter(Cmd)
                Cmd = currentCommands.Add(CType(89, OBTYPE), True)
                ' Text "1" in field 134 of the opening command; field 134 is overwritten by the
                ' expression below.
                Cmd.PutText("1", CType(134, ENUM_FIELD_TYPES), 0)
                Cmd.Marked = True
                'Assignment erzeugen
                Common.WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Sub_AssignArm(Cmd, CSVFeature.ArmAssignment, False)
                ' Text "3" in field 58 is set on both ends of the block.
                Cmd.PutText("3", CType(58, ENUM_FIELD_TYPES), 0)
                ' Records the opening command so it can be found again after the closing command
                ' has been added.
                Dim uidAssignAlignType As New Common.PCDWrapper.ClsUID(Cmd)

                currentCommands.InsertionPointAfter(Cmd)
                ' Closing command, added directly after the opening one.
                Cmd = currentCommands.Add(CType(82, OBTYPE), True)
                Common.WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Sub_AssignArm(Cmd, CSVFeature.ArmAssignment, False)
                Cmd.Marked = True
                Cmd.PutText("3", CType(58, ENUM_FIELD_TYPES), 0)
                ' Handle to the closing command, used at the end to leave the block.
                Dim uidEndifAssignAlignType As New Common.PCDWrapper.ClsUID(Cmd)
                ' Returns to the opening command; the expression is set only now, after the
                ' closing command exists.
                Cmd = uidAssignAlignType.FindCommandAndPositionCursorBehindIt
                Cmd.SetExpression("SL3==1", CType(134, ENUM_FIELD_TYPES), 0)
                ' Insertion point behind the opening command, so the body lands between the pair.
                currentCommands.InsertionPointAfter(Cmd)

                'Langloch ausrichten
                Dim eintauchrichtung As String = "in"
                ' "in" by default; measurement against Durchzugsrichtung switches the word to
                ' "entgegen".
                If CSVFeature.IsMeasuredInDurchzugsRichtung = False Then eintauchrichtung = "entgegen"
                Dim strKommentartext4(), strKommentartext6(), strKommentartext10(), strKommentartext12() As String
                ' Comments for the line, shift and midpoint steps do not depend on the point type.
                Dim strKommentartext8() As String = {"Schritt 21: Erzeugung einer Linie aus den Beschnittpunkten Istpunkt 6 und Istpunkt 7"}
                Dim strKommentartext9() As String = {"Schritt 22: Ausrichtung einer Ebenenachse des aktuellen KS an Istlinie 1",
                                                     "Schritt 23: Verschiebung des aktuellen KS in die Istlinie 1 in Richtung der relevanten Koordinatenachse"}
                Dim strKommentartext11() As String = {"Schritt 25: Verschiebung des aktuellen KS in den Istpunkt 8 in Richtung der relevanten Ebenenachse"}
                Dim strKommentartext13() As String = {"Schritt 27: Erzeugung Symmetriepunkt 3 aus den Istpunkten 8 und 9"}
                Dim strKommentartext14() As String = {"Schritt 28: Verschiebung des aktuellen KS in den Symmetriepunkt 3 in Richtung der relevanten Ebenenachse"}

                ' DG_x names the depth from the radius run-out and the direction word; others a
                ' material-dependent depth.
                Select Case CSVFeature.EnumVWMP

                    Case ENUM_VWMP.DG_x
                        strKommentartext4 = {"Schritt 19: Messung eines Beschnittpunktes in der Lochung, 1 mm vom Auslauf des ersten Halbkreises des Langloches",
                                             String.Format("bei einer Eintauchtiefe von 0,5 mm vom Radienauslauf ({0} Eintauchrichtung)", eintauchrichtung)}
                        strKommentartext6 = {"Schritt 20: Messung eines Beschnittpunktes in der Lochung, 1 mm vom Auslauf des zweiten Halbkreises des Langloches",
                                             String.Format("bei einer Eintauchtiefe von 0,5 mm vom Radienauslauf ({0} Eintauchrichtung)", eintauchrichtung)}
                        strKommentartext10 = {"Schritt 24: Messung eines Beschnittpunktes in der Lochung, in der Mitte des ersten Halbkreises des Langloches",
                                              String.Format("bei einer Eintauchtiefe von 0,5 mm vom Radienauslauf ({0} Eintauchrichtung)", eintauchrichtung)}
                        strKommentartext12 = {"Schritt 26: Messung eines Beschnittpunktes in der Lochung, in der Mitte des zweiten Halbkreises des Langloches",
                                              String.Format("bei einer Eintauchtiefe von 0,5 mm vom Radienauslauf ({0} Eintauchrichtung)", eintauchrichtung)}

                    Case Else
                        strKommentartext4 = {"Schritt 19: Messung eines Beschnittpunktes in der Lochung, 1 mm vom Auslauf des ersten Halbkreises des",
                                             "Langloches bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"}
                        strKommentartext6 = {"Schritt 20: Messung eines Beschnittpunktes in der Lochung, 1 mm vom Auslauf des zweiten Halbkreises des",
                                             "Langloches bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"}
                        strKommentartext10 = {"Schritt 24: Messung eines Beschnittpunktes in der Lochung, in der Mitte des ersten Halbkreises des Langloches",
                                              "bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"}
                        strKommentartext12 = {"Schritt 26: Messung eines Beschnittpunktes in der Lochung, in der Mitte des zweiten Halbkreises des Langloches",
                                              "bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"}

                End Select

                ' Step 19's comment precedes the first align hit.
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, strKommentartext4, CSVFeature, ENUM_SCHRITT.Schritt19)

                clsLangLochHits = CSVFeature.Hitpattern.VWLochMessung.GetFeatureHitsAtMeasureDepthFlipDependent

                ' The align hits need at least four entries: 0 and 1 define the line, 2 is the
                ' offset point, 2 and 3 give the midpoint.
                Dim clsAlignHits As clsVWHits = CSVFeature.Hitpattern.VWLochMessung.GetAlignHitsFlipDependent

                Dim hitP5 As New clsVWHit
                ' Converted against Cmd, which now sits inside the block.
                hitP5.VP = clsAlignHits(0).VP.ToLocalCoordinates(Cmd)
                ' Point IDs come from the POINT counter in write order.
                hitP5.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, hitP5.VP, CSVFeature.ArmAssignment, hitP5.ID)

                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, strKommentartext6, CSVFeature, ENUM_SCHRITT.Schritt20)

                Dim hitP6 As New clsVWHit
                hitP6.VP = clsAlignHits(1).VP.ToLocalCoordinates(Cmd)
                hitP6.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, hitP6.VP, CSVFeature.ArmAssignment, hitP6.ID)

                ' One comment command carries step 21; the following one carries steps 22 and 23
                ' together.
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, strKommentartext8, CSVFeature, ENUM_SCHRITT.Schritt21)
                ' Line ID from the LINE counter, passed to Schreibe_CONST_BF_LINE as its feature
                ' ID.
                Dim sLineID As String = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.LINE)
                ' Best-fit line through the first two hits; its command is needed below as the
                ' reference for turning the secondary axis.
                Dim CONST_BF_LINEcmd1 As PCDLRN.Command = Schreibe_CONST_BF_LINE(Cmd, sLineID, New String() {hitP5.ID, hitP6.ID})

                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, strKommentartext9, CSVFeature, ENUM_SCHRITT.Schritt23)
                ' The line command itself, not its ID, is passed, with DISTANCE_TO_FEATURE_CENTER
                ' offset mode.
                WritePCDCommandsFromCSVFeature.SchreibeAusrichtung.EindrehenDerNebenachseAufLineCommand(CONST_BF_LINEcmd1, Cmd, ClsWriteAlignment.ENUM_LINEOffSETMODE.DISTANCE_TO_FEATURE_CENTER)

                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, strKommentartext10, CSVFeature, ENUM_SCHRITT.Schritt24)
                Dim hitP7 As New clsVWHit
                ' Third align hit, converted after the alignment onto the line.
                hitP7.VP = clsAlignHits(2).VP.ToLocalCoordinates(Cmd)
                hitP7.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, hitP7.VP, CSVFeature.ArmAssignment, hitP7.ID)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, strKommentartext11, CSVFeature, ENUM_SCHRITT.Schritt25)
                ' POINT_MODE offset onto the third hit before the fourth is measured, so hitP8 is
                ' converted in the shifted system.
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(Cmd, CSVFeature, hitP7, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.POINT_MODE)

                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, strKommentartext12, CSVFeature, ENUM_SCHRITT.Schritt26)
                Dim hitP8 As New clsVWHit
                ' Fourth align hit, the partner of the third for the midpoint.
                hitP8.VP = clsAlignHits(3).VP.ToLocalCoordinates(Cmd)
                hitP8.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, hitP8.VP, CSVFeature.ArmAssignment, hitP8.ID)

                ' Midpoint of the third and fourth hits; for example (0, 5, 0) and (0, -5, 0) give
                ' (0, 0, 0).
                Dim cp As WAI.Point = 0.5 * (hitP7.VP.Point + hitP8.VP.Point)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, strKommentartext13, CSVFeature, ENUM_SCHRITT.Schritt27)
                Dim sCPID As String = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
                ' Constructed point referencing both hits by ID, with the feature vector in local
                ' coordinates.
                ClsSharedSchreibeFeature.CONST_MID_POINT(Cmd, cp, CSVFeature.Vector.ToLocalCoordinates(Cmd), hitP7.ID, hitP8.ID, sCPID, CSVFeature.ArmAssignment)

                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, strKommentartext14, CSVFeature, ENUM_SCHRITT.Schritt28)
                ' Midpoint hit with hitP7's vector and the constructed point's ID.
                Dim hit As New clsVWHit(cp, hitP7.VP.Vector, sCPID)
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(Cmd, CSVFeature, hit, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.POINT_MODE)

                ' Jumps behind the closing command so whatever the caller writes next lies outside
                ' the block.
                Cmd = uidEndifAssignAlignType.FindCommandAndPositionCursorBehindIt
                currentCommands.InsertionPointAfter(Cmd)

                ' The closing command is returned; Cmd refers to the same command.
                SchreibeAusrichtenLangesLangloch = Cmd
            Catch ex As Exception
                MessageBox.Show(ex.Message, sFunctionname, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Function


        ''' <summary>
        ''' DK variant of the block: the same opening and closing pair, but every measured point
        ''' comes from an edge point, with a surface hit and an ALL_AXIS_MODE offset before each
        ''' hole hit. The line is fitted through the hole hits of the first two edge points, and the
        ''' final shift goes to a symmetry point of the hole hits of the last two.
        ''' </summary>
        Public Function SchreibeAusrichtenLangesLanglochDK(ByRef Cmd As PCDLRN.Command) As PCDLRN.Command
            SchreibeAusrichtenLangesLanglochDK = Nothing
            Dim sFunctionname As String = String.Format("{0} - {1}", "clsWriteRechteckloch", "SchreibeAusrichtenLangesLanglochDK")
            Dim clsLangLochHits As clsVWHits
            Try

                ' The pair is created exactly as in SchreibeAusrichtenLangesLangloch; only the
                ' body differs.
                Dim currentCommands As PCDLRN.Commands = Cmd.Parent
                currentCommands.InsertionPointAfter(Cmd)
                Cmd = currentCommands.Add(CType(89, OBTYPE), True)
                Cmd.PutText("1", CType(134, ENUM_FIELD_TYPES), 0)
                Cmd.Marked = True
                'Assignment erzeugen
                Common.WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Sub_AssignArm(Cmd, CSVFeature.ArmAssignment, False)
                Cmd.PutText("3", CType(58, ENUM_FIELD_TYPES), 0)
                Dim uidAssignAlignType As New Common.PCDWrapper.ClsUID(Cmd)

                currentCommands.InsertionPointAfter(Cmd)
                Cmd = currentCommands.Add(CType(82, OBTYPE), True)
                Common.WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Sub_AssignArm(Cmd, CSVFeature.ArmAssignment, False)
                Cmd.Marked = True
                Cmd.PutText("3", CType(58, ENUM_FIELD_TYPES), 0)
                Dim uidEndifAssignAlignType As New Common.PCDWrapper.ClsUID(Cmd)
                ' Back to the opening command to set the expression once the closing command
                ' exists.
                Cmd = uidAssignAlignType.FindCommandAndPositionCursorBehindIt
                Cmd.SetExpression("SL3==1", CType(134, ENUM_FIELD_TYPES), 0)
                ' Body is inserted behind the opening command, between the pair.
                currentCommands.InsertionPointAfter(Cmd)

                clsLangLochHits = CSVFeature.Hitpattern.VWLochMessung.GetFeatureHitsAtMeasureDepthFlipDependent

                Dim clsAlignHits As clsVWHits = CSVFeature.Hitpattern.VWLochMessung.GetAlignHitsFlipDependent

                ' Edge points for alignment; at least four are needed.
                Dim VWEdgePoints As List(Of clsVWEdgePoint) = CSVFeature.Hitpattern.VWLochMessung.GetVWEdgePointsAlignFlipDependent.ToList

                ' Read as 0, 1, 3, 2: the third measured edge point is index 3 and the fourth is
                ' index 2.
                Dim clsP5_Punkt7Langloch1 As clsVWEdgePoint = VWEdgePoints(0)
                Dim clsP6_Punkt9Langloch1 As clsVWEdgePoint = VWEdgePoints(1)
                Dim clsP7_Punkt13Langloch1 As clsVWEdgePoint = VWEdgePoints(3)
                Dim clsP8_Punkt11Langloch1 As clsVWEdgePoint = VWEdgePoints(2)

                Dim strKommentartext4(), strKommentartext5_2(), strKommentartext6(), strKommentartext8(),
                strKommentartext7_3(), strKommentartext10(), strKommentartext9_10(), strKommentartext11_11(),
                strKommentartext12(), strKommentartext13_13(), strKommentartext14(), strKommentartext16(),
                strKommentartext15_12(), strKommentartext18(), strKommentartext16_14(), strKommentartext20() As String

                ' DH and DK name the distance from the collar's radius run-out; other types the
                ' distance from the nominal hole edge and a material-dependent depth.
                Select Case CSVFeature.EnumVWMP
                    Case ENUM_VWMP.DH, ENUM_VWMP.DK
                        strKommentartext4 = {"Schritt 16: Messung eines Flächenpunktes 1 mm vom Auslauf des ersten Halbkreises des",
                                             "Langloches und mit einem Abstand von 2 mm vom Radienauslauf des Kragens"}
                        strKommentartext6 = {"Schritt 18: Messung eines Punktes in der Lochung, 1 mm vom Auslauf des ersten Halbkreises",
                                             "Langloches und mit einem Abstand von 2 mm vom Radienauslauf des Kragens"}
                        strKommentartext8 = {"Schritt 19: Messung eines Flächenpunktes 1 mm vom Auslauf des zweiten Halbkreises des",
                                             "Langloches und mit einem Abstand von 2 mm vom Radienauslauf des Kragens"}
                        strKommentartext10 = {"Schritt 21: Messung eines Punktes in der Lochung, 1 mm vom Auslauf des zweiten Halbkreises",
                                              "Langloches und mit einem Abstand von 2 mm vom Radienauslauf des Kragens"}
                        strKommentartext12 = {"Schritt 25: Messung eines Flächenpunktes in der Mitte des ersten Halbkreises des",
                                              "Langloches und mit einem Abstand von 2 mm vom Radienauslauf des Kragens"}
                        strKommentartext14 = {"Schritt 27: Messung eines Punktes in der Lochung, in der Mitte des ersten Halbkreise",
                                              "des Langloches bei einer Eintauchtiefe von ca. 0,5 mm vom Radienauslauf (entgegen Eintauchrichtung"}
                        strKommentartext16 = {"Schritt 28: Messung eines Flächenpunktes in der Mitte des zweiten Halbkreises des",
                                              "Langloches und mit einem Abstand von 2 mm vom Radienauslauf des Kragens"}
                        strKommentartext18 = {"Schritt 30: Messung eines Punktes in der Lochung, in der Mitte des zweiten Halbkreise",
                                              "des Langloches bei einer Eintauchtiefe von ca. 0,5 mm vom Radienauslauf (entgegen Eintauchrichtung"}

                    Case Else
                        strKommentartext4 = {"Schritt 16: Messung eines Flächenpunktes 1 mm vom Auslauf des ersten Halbkreises des Langloches",
                                             "und 2 mm vom Soll-Lochrand"}
                        strKommentartext6 = {"Schritt 18: Messung eines Beschnittpunktes in der Lochung, 1 mm vom Auslauf des ersten Halbkreises",
                                             "des Langloches bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"}
                        strKommentartext8 = {"Schritt 19: Messung eines Flächenpunktes 1 mm vom Auslauf des zweiten Halbkreises des Langloches",
                                             "und 2 mm vom Soll-Lochrand"}
                        strKommentartext10 = {"Schritt 21: Messung eines Beschnittpunktes in der Lochung, 1 mm vom Auslauf des zweiten Halbkreises",
                                              "des Langloches bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"}
                        strKommentartext12 = {"Schritt 25: Messung eines Flächenpunktes in der Mitte des ersten Halbkreises des Langloches",
                                              "und 2 mm vom Soll-Lochrand"}
                        strKommentartext14 = {"Schritt 27: Messung eines Beschnittpunktes in der Lochung, in der Mitte des ersten Halbkreises des Langloches",
                                              "bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"}
                        strKommentartext16 = {"Schritt 28: Messung eines Flächenpunktes in der Mitte des zweiten Halbkreises des Langloches",
                                              "und 2 mm vom Soll-Lochrand"}
                        strKommentartext18 = {"Schritt 30: Messung eines Beschnittpunktes in der Lochung, in der Mitte des zweiten Halbkreises des Langloches",
                                              "bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"}
                End Select

                ' These comments do not depend on the point type.
                strKommentartext5_2 = {"Schritt 17: Verschiebung des aktuellen KS in den Istpunkt 6"}
                strKommentartext7_3 = {"Schritt 20: Verschiebung des aktuellen KS in den Istpunkt 8"}
                strKommentartext9_10 = {"Schritt 22: Erzeugung einer Linie aus den Beschnittpunkten Istpunkt 7 und Istpunkt 9"}
                strKommentartext11_11 = {"Schritt 23: Ausrichtung einer Ebenenachse des aktuellen KS an Istlinie 1",
                                         "Schritt 24: Verschiebung des aktuellen KS in die Istlinie 1 in Richtung der relevanten Koordinatenachse"}
                strKommentartext13_13 = {"Schritt 26: Verschiebung des aktuellen KS in den Istpunkt 10"}
                strKommentartext15_12 = {"Schritt 29: Verschiebung des aktuellen KS in den Istpunkt 12"}
                strKommentartext16_14 = {"Schritt 31: Erzeugung Symmetriepunkt 3 aus den Istpunkten 11 und 13"}
                strKommentartext20 = {"Schritt 32: Verschiebung des aktuellen KS in den Symmetriepunkt 3"}

                ' Approach to the first edge point: between-move, then the optional move to the
                ' surface hit.
                clsP5_Punkt7Langloch1.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(Cmd).WriteMoveCommand(Cmd)
                If clsP5_Punkt7Langloch1.MoveToMeasureSurfaceHit IsNot Nothing Then clsP5_Punkt7Langloch1.MoveToMeasureSurfaceHit.ToLocalCoordinates(Cmd).WriteMoveCommand(Cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, strKommentartext4, CSVFeature, ENUM_SCHRITT.Schritt16)

                ' Surface hit of the first edge point.
                Dim hitP5 As New clsVWHit(clsP5_Punkt7Langloch1.HitOnSurface.ToLocalCoordinates(Cmd), clsP5_Punkt7Langloch1.HitOnSurfaceID)
                ' Unlike MessungLanglochKurzDK, IDs here are always replaced by new POINT IDs
                ' whatever the CSV supplies, and they are not written back to the edge points.
                hitP5.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, hitP5.VP, CSVFeature.ArmAssignment, hitP5.ID)

                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, strKommentartext5_2, CSVFeature, ENUM_SCHRITT.Schritt17)
                ' ALL_AXIS_MODE offset onto the surface hit before the hole hit is converted.
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(Cmd, CSVFeature, hitP5, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.ALL_AXIS_MODE)

                ' Reverse of the approach before the hole hit.
                If clsP5_Punkt7Langloch1.MoveToMeasureSurfaceHit IsNot Nothing Then clsP5_Punkt7Langloch1.MoveToMeasureSurfaceHit.ToLocalCoordinates(Cmd).WriteMoveCommand(Cmd)
                clsP5_Punkt7Langloch1.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(Cmd).WriteMoveCommand(Cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, strKommentartext6, CSVFeature, ENUM_SCHRITT.Schritt18)
                ' Hole hit of the first edge point; it is one end of the line below.
                Dim hitP6 As New clsVWHit(clsP5_Punkt7Langloch1.HitOnFeature.ToLocalCoordinates(Cmd), clsP5_Punkt7Langloch1.HitOnFeatureID)
                hitP6.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, hitP6.VP, CSVFeature.ArmAssignment, hitP6.ID)

                ' Second edge point (index 1), same pattern.
                clsP6_Punkt9Langloch1.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(Cmd).WriteMoveCommand(Cmd)
                If clsP6_Punkt9Langloch1.MoveToMeasureSurfaceHit IsNot Nothing Then clsP6_Punkt9Langloch1.MoveToMeasureSurfaceHit.ToLocalCoordinates(Cmd).WriteMoveCommand(Cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, strKommentartext8, CSVFeature, ENUM_SCHRITT.Schritt19)
                Dim hitP7 As New clsVWHit(clsP6_Punkt9Langloch1.HitOnSurface.ToLocalCoordinates(Cmd), clsP6_Punkt9Langloch1.HitOnSurfaceID)
                hitP7.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, hitP7.VP, CSVFeature.ArmAssignment, hitP7.ID)

                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, strKommentartext7_3, CSVFeature, ENUM_SCHRITT.Schritt20)

                ' Offset onto the second surface hit.
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(Cmd, CSVFeature, hitP7, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.ALL_AXIS_MODE)

                If clsP6_Punkt9Langloch1.MoveToMeasureSurfaceHit IsNot Nothing Then clsP6_Punkt9Langloch1.MoveToMeasureSurfaceHit.ToLocalCoordinates(Cmd).WriteMoveCommand(Cmd)
                clsP6_Punkt9Langloch1.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(Cmd).WriteMoveCommand(Cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, strKommentartext10, CSVFeature, ENUM_SCHRITT.Schritt21)
                ' Hole hit of the second edge point, the other end of the line.
                Dim hitP8 As New clsVWHit(clsP6_Punkt9Langloch1.HitOnFeature.ToLocalCoordinates(Cmd), clsP6_Punkt9Langloch1.HitOnFeatureID)
                hitP8.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, hitP8.VP, CSVFeature.ArmAssignment, hitP8.ID)

                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, strKommentartext9_10, CSVFeature, ENUM_SCHRITT.Schritt22)
                ' Line ID from the LINE counter.
                Dim sLineID As String = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.LINE)

                ' Fitted through hitP6 and hitP8, the hole hits, not the surface hits used for the
                ' offsets.
                Dim CONST_BF_LINEcmd1 As PCDLRN.Command = Schreibe_CONST_BF_LINE(Cmd, sLineID, New String() {hitP6.ID, hitP8.ID})

                ' One comment command carries steps 23 and 24; it is tagged with step 24.
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, strKommentartext11_11, CSVFeature, ENUM_SCHRITT.Schritt24)
                ' Turns the secondary axis onto the line command in DISTANCE_TO_FEATURE_CENTER
                ' mode.
                WritePCDCommandsFromCSVFeature.SchreibeAusrichtung.EindrehenDerNebenachseAufLineCommand(CONST_BF_LINEcmd1, Cmd, ClsWriteAlignment.ENUM_LINEOffSETMODE.DISTANCE_TO_FEATURE_CENTER)

                ' Third measured edge point, read from index 3.
                clsP7_Punkt13Langloch1.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(Cmd).WriteMoveCommand(Cmd)
                If clsP7_Punkt13Langloch1.MoveToMeasureSurfaceHit IsNot Nothing Then clsP7_Punkt13Langloch1.MoveToMeasureSurfaceHit.ToLocalCoordinates(Cmd).WriteMoveCommand(Cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, strKommentartext12, CSVFeature, ENUM_SCHRITT.Schritt25)

                Dim hitP9 As New clsVWHit(clsP7_Punkt13Langloch1.HitOnSurface.ToLocalCoordinates(Cmd), clsP7_Punkt13Langloch1.HitOnSurfaceID)
                hitP9.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, hitP9.VP, CSVFeature.ArmAssignment, hitP9.ID)

                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, strKommentartext13_13, CSVFeature, ENUM_SCHRITT.Schritt26)
                ' Offset onto this surface hit before its hole hit.
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(Cmd, CSVFeature, hitP9, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.ALL_AXIS_MODE)

                If clsP7_Punkt13Langloch1.MoveToMeasureSurfaceHit IsNot Nothing Then clsP7_Punkt13Langloch1.MoveToMeasureSurfaceHit.ToLocalCoordinates(Cmd).WriteMoveCommand(Cmd)
                clsP7_Punkt13Langloch1.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(Cmd).WriteMoveCommand(Cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, strKommentartext14, CSVFeature, ENUM_SCHRITT.Schritt27)
                ' Hole hit hitP10, one input of the symmetry point.
                Dim hitP10 As New clsVWHit(clsP7_Punkt13Langloch1.HitOnFeature.ToLocalCoordinates(Cmd), clsP7_Punkt13Langloch1.HitOnFeatureID)
                hitP10.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, hitP10.VP, CSVFeature.ArmAssignment, hitP10.ID)

                ' Fourth measured edge point, read from index 2.
                clsP8_Punkt11Langloch1.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(Cmd).WriteMoveCommand(Cmd)
                If clsP8_Punkt11Langloch1.MoveToMeasureSurfaceHit IsNot Nothing Then clsP8_Punkt11Langloch1.MoveToMeasureSurfaceHit.ToLocalCoordinates(Cmd).WriteMoveCommand(Cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, strKommentartext16, CSVFeature, ENUM_SCHRITT.Schritt28)
                Dim hitP11 As New clsVWHit(clsP8_Punkt11Langloch1.HitOnSurface.ToLocalCoordinates(Cmd), clsP8_Punkt11Langloch1.HitOnSurfaceID)
                hitP11.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, hitP11.VP, CSVFeature.ArmAssignment, hitP11.ID)

                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, strKommentartext15_12, CSVFeature, ENUM_SCHRITT.Schritt29)
                ' Offset onto the last surface hit.
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(Cmd, CSVFeature, hitP11, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.ALL_AXIS_MODE)

                If clsP8_Punkt11Langloch1.MoveToMeasureSurfaceHit IsNot Nothing Then clsP8_Punkt11Langloch1.MoveToMeasureSurfaceHit.ToLocalCoordinates(Cmd).WriteMoveCommand(Cmd)
                clsP8_Punkt11Langloch1.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(Cmd).WriteMoveCommand(Cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, strKommentartext18, CSVFeature, ENUM_SCHRITT.Schritt30)
                ' Hole hit hitP12, the other input of the symmetry point.
                Dim hitP12 As New clsVWHit(clsP8_Punkt11Langloch1.HitOnFeature.ToLocalCoordinates(Cmd), clsP8_Punkt11Langloch1.HitOnFeatureID)
                hitP12.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, hitP12.VP, CSVFeature.ArmAssignment, hitP12.ID)

                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, strKommentartext16_14, CSVFeature, ENUM_SCHRITT.Schritt31)
                ' Built by the shared ConstPunkt writer from the hole hits hitP10 and hitP12, not
                ' averaged here as in the non-DK block.
                Dim SymmetriePunktcmd As PCDLRN.Command = WritePCDCommandsFromCSVFeature.SchreibeConstPunkt.SymmetriePunkt(Cmd, hitP10.ID, hitP12.ID, False)
                ' cp2 is created from Cmd at this point, after the symmetry point command was
                ' written.
                Dim cp2 As New WAI.Point(Cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, strKommentartext20, CSVFeature, ENUM_SCHRITT.Schritt32)
                ' Uses the symmetry point command's ID and hitP10's vector.
                Dim hitP12_1 As New clsVWHit(cp2, hitP10.Vector, SymmetriePunktcmd.ID)
                ' Final ALL_AXIS_MODE offset onto the symmetry point, still inside the block.
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(Cmd, CSVFeature, hitP12_1, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.ALL_AXIS_MODE)

                ' Leaves the block by jumping behind its closing command.
                Cmd = uidEndifAssignAlignType.FindCommandAndPositionCursorBehindIt
                currentCommands.InsertionPointAfter(Cmd)

                SchreibeAusrichtenLangesLanglochDK = Cmd
            Catch ex As Exception
                MessageBox.Show(ex.Message, sFunctionname, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Function

#End Region

#Region "Langloch Messung"

        ''' <summary>
        ''' Writes a measured slot: an optional plane, an opening slot command and its closing
        ''' command, the feature data, then one hit command per measure-depth hit between them, and
        ''' finally evaluates the slot. Returns the feature ID once it is set on the slot; a failure
        ''' before that leaves the result empty. cmd ends on the closing command, with the insertion
        ''' point behind it.
        ''' </summary>
        Public Function MeasRoundSlot(ByRef cmd As PCDLRN.Command, sFeatureID As String) As String
            MeasRoundSlot = String.Empty
            Dim sFunctionname As String = String.Format("{0} - {1}", "clsWriteLangloch", "MeasRoundSlot")
            Try
                ' Returns the empty result without writing anything.
                If cmd Is Nothing Then Return String.Empty

                Dim hits As clsVWHits = CSVFeature.Hitpattern.VWLochMessung.GetFeatureHitsAtMeasureDepthFlipDependent
                ' Center taken from the hit list and converted together with the vectors below.
                Dim center As WAI.Point = hits.Center
                ' The slot uses the unflipped vector, while the hits come from the flip-dependent
                ' list.
                Dim vecLocal As WAI.Vektor3 = CSVFeature.UnflippedVector.ToLocalCoordinates(cmd)
                Dim centerLocal As WAI.Point = center.ToLocalCoordinates(cmd)
                Dim orientLocal As WAI.Vektor3 = CSVFeature.OrientVector.ToLocalCoordinates(cmd)

                Dim currentCommands As PCDLRN.Commands = cmd.Parent
                currentCommands.InsertionPointAfter(cmd)
                ' Records the alignment active at the insertion point before anything is written
                ' here.
                CurrentAlignment = currentCommands.CurrentAlignment.AlignmentCommand

                ' Local writer built from the same feature and its background worker; only its
                ' generic feature writer is used.
                Dim writer As New ClsWritePCDCommandsFromCSVFeature(CSVFeature, CSVFeature.AsyncBackgroundWorker)
                Dim sPlaneID As String = String.Empty

                ' Only LOCHKOORDINATENSYSTEM writes a plane in the nominal hole direction first;
                ' its ID is kept for the slot's field 3 below. Other settings leave sPlaneID
                ' empty.
                Select Case CSVFeature.CSVSettings.Koordinatensystem
                    Case oCSVSettings.ENUM_KOORDINATENSYSTEM.LOCHKOORDINATENSYSTEM
                        ' cmd moves to the plane command, and its ID is read right after.
                        cmd = writer.SchreibeGenericFeature.EbeneInSollLochrichtung(cmd, Nothing)
                        sPlaneID = cmd.ID
                End Select

                ' The slot command and its closing command are both added before any hit, so the
                ' hits can be inserted between them.
                cmd = currentCommands.Add(CType(208, OBTYPE), True)
                currentCommands.InsertionPointAfter(cmd)
                Common.WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True
                ' Handle used twice: to return for the data and to return for the evaluation.
                Dim uidSlot As New Common.PCDWrapper.ClsUID(cmd)

                cmd = currentCommands.Add(CType(213, OBTYPE), True)
                currentCommands.InsertionPointAfter(cmd)
                cmd.Marked = True
                Dim uidEndMeas As New Common.PCDWrapper.ClsUID(cmd)

                ' Back to the slot command to set its options and data after the closing command
                ' exists.
                cmd = uidSlot.FindCommandAndPositionCursorBehindIt
                currentCommands.InsertionPointAfter(cmd)
                cmd.SetToggleString(1, CType(39, ENUM_FIELD_TYPES), 0)
                cmd.SetToggleString(2, CType(40, ENUM_FIELD_TYPES), 0)
                cmd.SetToggleString(1, CType(51, ENUM_FIELD_TYPES), 0)

                ' Axis classification of the local vector; used only when no plane was written.
                Dim axisType As ENUM_AXIS_TYPE = WAI.Structures.Vektor3.GetPCDLevelAxis(vecLocal)
                Dim iToggleIndex As Integer
                Select Case CSVFeature.CSVSettings.Koordinatensystem
                    Case oCSVSettings.ENUM_KOORDINATENSYSTEM.LOCHKOORDINATENSYSTEM
                        ' With a plane, toggle 1 of field 66 is set and the plane ID goes into
                        ' field 3.
                        cmd.SetToggleString(1, CType(66, ENUM_FIELD_TYPES), 0)
                        cmd.PutText(sPlaneID, CType(3, ENUM_FIELD_TYPES), 0)
                        cmd.ReDraw()
                    Case Else
                        ' Maps the axis type to a toggle index (axis value plus four, see
                        ' GetToggleIndexFromAxisType).
                        iToggleIndex = GetToggleIndexFromAxisType(axisType)
                        cmd.SetToggleString(iToggleIndex, CType(66, ENUM_FIELD_TYPES), 0)
                End Select
                cmd.ReDraw()

                Dim featCmd As PCDLRN.FeatCmd = cmd.FeatureCommand
                ' The scalars dVar1 and dVar2 are wrapped in points with zero Y and Z so they can
                ' go through PutData.
                Dim pVar1 As New WAI.Point(CSVFeature.dVar1, 0.0, 0.0)
                Dim pVar2 As New WAI.Point(CSVFeature.dVar2, 0.0, 0.0)

                ' All five data items use dataset 100 and coordinate system 13 with an empty
                ' alignment name, while the hits below pass the current alignment's ID.
                featCmd.PutData(vecLocal.ToPCDPointData, CType(1, FDATA_TYPES), CType(100, FDATA_DATASET), CType(13, FDATA_COORDSYS), "", CType(0, ENUM_PLANE_TYPE))
                featCmd.PutData(centerLocal.ToPCDPointData, CType(0, FDATA_TYPES), CType(100, FDATA_DATASET), CType(13, FDATA_COORDSYS), "", CType(0, ENUM_PLANE_TYPE))
                featCmd.PutData(orientLocal.ToPCDPointData, CType(2002, FDATA_TYPES), CType(100, FDATA_DATASET), CType(13, FDATA_COORDSYS), "", CType(0, ENUM_PLANE_TYPE))
                featCmd.PutData(pVar1.ToPCDPointData, CType(2000, FDATA_TYPES), CType(100, FDATA_DATASET), CType(13, FDATA_COORDSYS), "", CType(0, ENUM_PLANE_TYPE))
                featCmd.PutData(pVar2.ToPCDPointData, CType(14, FDATA_TYPES), CType(100, FDATA_DATASET), CType(13, FDATA_COORDSYS), "", CType(0, ENUM_PLANE_TYPE))
                ' The ID passed in is used as is; the result below reads it back from the feature.
                featCmd.ID = sFeatureID
                ' Set to the list count before the hits are written, so the two match; an empty
                ' list gives a slot with zero hits.
                featCmd.NumHits = hits.Count
                MeasRoundSlot = featCmd.ID

                ' Each hit is converted against the command written before it and inserted after
                ' it, with its vector written before its point.
                For Each hit As clsVWHit In hits
                    Dim hitPoint As WAI.Point = hit.VP.Point.ToLocalCoordinates(cmd)
                    Dim hitVector As WAI.Vektor3 = hit.VP.Vector.ToLocalCoordinates(cmd)
                    currentCommands.InsertionPointAfter(cmd)
                    ' Each hit command is added at the insertion point set just above.
                    cmd = currentCommands.Add(CType(104, OBTYPE), True)
                    currentCommands.InsertionPointAfter(cmd)
                    cmd.Marked = True
                    Dim hitFeatCmd As PCDLRN.FeatCmd = cmd.FeatureCommand
                    hitFeatCmd.PutData(hitVector.ToPCDPointData, CType(1, FDATA_TYPES), CType(100, FDATA_DATASET), CType(13, FDATA_COORDSYS), currentCommands.CurrentAlignment.ID, CType(0, ENUM_PLANE_TYPE))
                    hitFeatCmd.PutData(hitPoint.ToPCDPointData, CType(0, FDATA_TYPES), CType(100, FDATA_DATASET), CType(13, FDATA_COORDSYS), currentCommands.CurrentAlignment.ID, CType(0, ENUM_PLANE_TYPE))
                    ' The same two toggles are set on every hit.
                    cmd.SetToggleString(1, CType(232, ENUM_FIELD_TYPES), 0)
                    cmd.SetToggleString(2, CType(281, ENUM_FIELD_TYPES), 0)
                Next

                ' After all hits exist the slot is evaluated, then the cursor jumps behind the
                ' closing command so later writes fall outside the slot.
                cmd = uidSlot.FindCommandAndPositionCursorBehindIt
                featCmd.Evaluate(CType(3, EVALUATION_TYPES))
                cmd.ReDraw()
                currentCommands.InsertionPointAfter(cmd)
                cmd = uidEndMeas.FindCommandAndPositionCursorBehindIt
                currentCommands.InsertionPointAfter(cmd)
            Catch ex As Exception
                MessageBox.Show(ex.Message, sFunctionname, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Function

        ''' <summary>
        ''' Adds a constructed line command after Cmd with the ID passed as sProjPointID, references
        ''' each entry of sRefArr in order, sets its toggles, evaluates it and returns it. Cmd ends
        ''' on the new command with the insertion point behind it.
        ''' </summary>
        Public Function Schreibe_CONST_BF_LINE(ByRef Cmd As PCDLRN.Command, sProjPointID As String, sRefArr As String()) As PCDLRN.Command
            Schreibe_CONST_BF_LINE = Nothing
            Dim sFunctionname As String = String.Format("{0} - {1}", "clsWriteLangloch", "Schreibe_CONST_BF_LINE")
            Try
                Dim currentCommands As PCDLRN.Commands = Cmd.Parent
                currentCommands.InsertionPointAfter(Cmd)
                ' Added at the insertion point set after the incoming Cmd.
                Cmd = currentCommands.Add(CType(541, OBTYPE), True)
                Common.WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Sub_AssignArm(Cmd, CSVFeature.ArmAssignment, False)
                Cmd.PutText(sProjPointID, CType(2, ENUM_FIELD_TYPES), 0)
                Cmd.Marked = True
                ' Field indices start at 1 while the array starts at 0: {"P1", "P2"} puts P1 at
                ' index 1 and P2 at index 2. An empty array adds no references.
                For i As Integer = 1 To sRefArr.Length
                    Dim sRef As String = sRefArr(i - 1)
                    Cmd.PutText(sRef, CType(3, ENUM_FIELD_TYPES), i)
                Next
                Cmd.SetToggleString(1, CType(39, ENUM_FIELD_TYPES), 0)
                Cmd.SetToggleString(2, CType(50, ENUM_FIELD_TYPES), 0)
                Cmd.SetToggleString(2, CType(131, ENUM_FIELD_TYPES), 0)
                Cmd.SetToggleString(1, CType(794, ENUM_FIELD_TYPES), 0)
                ' Evaluated only after all references and toggles are set.
                Cmd.FeatureCommand.Evaluate(CType(3, EVALUATION_TYPES))
                currentCommands.InsertionPointAfter(Cmd)
                Cmd.ReDraw()
                Schreibe_CONST_BF_LINE = Cmd
            Catch ex As Exception
                MessageBox.Show(ex.Message, sFunctionname, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Function

        ''' <summary>
        ''' Writes a measured slot command of another numeric type with ID sMeasSlotID, its closing
        ''' command and one hit command per measure-depth hit, then stores the hit count as text and
        ''' evaluates it. Returns the closing command, with Cmd and the insertion point behind it.
        ''' </summary>
        Public Function Schreibe_MEASURED_SQUARE_SLOT(ByRef Cmd As PCDLRN.Command, sMeasSlotID As String) As PCDLRN.Command
            Schreibe_MEASURED_SQUARE_SLOT = Nothing
            Dim sFunctionname As String = String.Format("{0} - {1}", "clsWriteLangloch", "Schreibe_MEASURED_SQUARE_SLOT")
            Try
                Dim currentCommands As PCDLRN.Commands = Cmd.Parent
                currentCommands.InsertionPointAfter(Cmd)
                ' Hits read before any command is written.
                Dim hits As clsVWHits = CSVFeature.Hitpattern.VWLochMessung.GetFeatureHitsAtMeasureDepthFlipDependent

                Cmd = currentCommands.Add(CType(209, OBTYPE), True)
                ' Handle captured right after Add, before the arm assignment is applied.
                Dim uidSlot As New Common.PCDWrapper.ClsUID(Cmd)
                Common.WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Sub_AssignArm(Cmd, CSVFeature.ArmAssignment, False)
                Cmd.Marked = True

                ' Closing command added before the hits, as in MeasRoundSlot.
                Cmd = currentCommands.Add(CType(213, OBTYPE), True)
                Cmd.Marked = True
                Dim uidEndMeas As New Common.PCDWrapper.ClsUID(Cmd)

                ' Back to the slot command to set its ID and toggles.
                Cmd = uidSlot.FindCommandAndPositionCursorBehindIt
                Cmd.PutText(sMeasSlotID, CType(2, ENUM_FIELD_TYPES), 0)
                Cmd.Marked = True
                Cmd.SetToggleString(1, CType(51, ENUM_FIELD_TYPES), 0)
                Cmd.SetToggleString(2, CType(40, ENUM_FIELD_TYPES), 0)
                Cmd.SetToggleString(1, CType(39, ENUM_FIELD_TYPES), 0)

                For Each hit As clsVWHit In hits
                    Dim hitPoint As WAI.Point = hit.VP.Point.ToLocalCoordinates(Cmd)
                    Dim hitVector As WAI.Vektor3 = hit.VP.Vector.ToLocalCoordinates(Cmd)
                    ' Hit commands here also get the arm assignment, unlike the hits in
                    ' MeasRoundSlot.
                    Cmd = currentCommands.Add(CType(104, OBTYPE), True)
                    Common.WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Sub_AssignArm(Cmd, CSVFeature.ArmAssignment, False)
                    Cmd.Marked = True
                    Dim hitFeatCmd As PCDLRN.FeatCmd = Cmd.FeatureCommand
                    ' Vector and point are written against the current alignment's ID.
                    hitFeatCmd.PutData(hitVector.ToPCDPointData, CType(1, FDATA_TYPES), CType(100, FDATA_DATASET), CType(13, FDATA_COORDSYS), currentCommands.CurrentAlignment.ID, CType(0, ENUM_PLANE_TYPE))
                    hitFeatCmd.PutData(hitPoint.ToPCDPointData, CType(0, FDATA_TYPES), CType(100, FDATA_DATASET), CType(13, FDATA_COORDSYS), currentCommands.CurrentAlignment.ID, CType(0, ENUM_PLANE_TYPE))
                    Cmd.SetToggleString(1, CType(232, ENUM_FIELD_TYPES), 0)
                    Cmd.SetToggleString(2, CType(281, ENUM_FIELD_TYPES), 0)
                Next

                ' Returns to the slot command after all hits exist.
                Cmd = uidSlot.FindCommandAndPositionCursorBehindIt
                ' The count is written as text, for example six hits give "6".
                Cmd.PutText(CStr(hits.Count), CType(70, ENUM_FIELD_TYPES), 0)
                Cmd.SetToggleString(2, CType(66, ENUM_FIELD_TYPES), 0)
                Cmd.FeatureCommand.Evaluate(CType(3, EVALUATION_TYPES))
                Cmd.ReDraw()
                ' Cursor moves behind the closing command for the caller.
                Cmd = uidEndMeas.FindCommandAndPositionCursorBehindIt
                currentCommands.InsertionPointAfter(Cmd)
                Schreibe_MEASURED_SQUARE_SLOT = Cmd
            Catch ex As Exception
                MessageBox.Show(ex.Message, sFunctionname, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Function

        ''' <summary>
        ''' Builds a new clsVWHits on the same plane and picks eight of the measure-depth hits by
        ''' position: 0, 1, 2, 4, 5, 6, 7 and 9, skipping 3 and 8. The source must have at least ten
        ''' entries.
        ''' </summary>
        Private Function GetFeatureHitsInMeasOrder() As clsVWHits
            Dim sFunctionname As String = String.Format("{0} - {1}", "clsWriteLangloch", "GetFeatureHitsInMeasOrder")
            GetFeatureHitsInMeasOrder = Nothing
            Try

                ' The new list takes the source's plane and a fixed name.
                Dim hits As clsVWHits = New clsVWHits(CSVFeature, CSVFeature.Hitpattern.VWLochMessung.FeatureHitsAtMeasureDepth.Plane, "FeatureHitsInMeasOrder")

                hits.Add(CSVFeature.Hitpattern.VWLochMessung.FeatureHitsAtMeasureDepth.Item(0))
                hits.Add(CSVFeature.Hitpattern.VWLochMessung.FeatureHitsAtMeasureDepth.Item(1))
                hits.Add(CSVFeature.Hitpattern.VWLochMessung.FeatureHitsAtMeasureDepth.Item(2))
                hits.Add(CSVFeature.Hitpattern.VWLochMessung.FeatureHitsAtMeasureDepth.Item(4))
                hits.Add(CSVFeature.Hitpattern.VWLochMessung.FeatureHitsAtMeasureDepth.Item(5))
                hits.Add(CSVFeature.Hitpattern.VWLochMessung.FeatureHitsAtMeasureDepth.Item(6))
                hits.Add(CSVFeature.Hitpattern.VWLochMessung.FeatureHitsAtMeasureDepth.Item(7))
                hits.Add(CSVFeature.Hitpattern.VWLochMessung.FeatureHitsAtMeasureDepth.Item(9))

                Return hits
            Catch ex As Exception
                MessageBox.Show(ex.Message, sFunctionname, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Function

        ''' <summary>
        ''' Maps axis type 0 to 5 onto toggle indices 4 to 9, that is index = value + 4; for example
        ''' type 2 gives 6. Any other value returns 0.
        ''' </summary>
        Private Function GetToggleIndexFromAxisType(ByVal _AxisType As ENUM_AXIS_TYPE) As Integer
            GetToggleIndexFromAxisType = 0
            Try
                Select Case _AxisType
                    Case CType(0, ENUM_AXIS_TYPE)
                        GetToggleIndexFromAxisType = 4
                        ' Exit Function returns the index just assigned.
                        Exit Function
                    Case CType(1, ENUM_AXIS_TYPE)
                        GetToggleIndexFromAxisType = 5
                        Exit Function
                    Case CType(2, ENUM_AXIS_TYPE)
                        GetToggleIndexFromAxisType = 6
                        Exit Function
                    Case CType(3, ENUM_AXIS_TYPE)
                        GetToggleIndexFromAxisType = 7
                        Exit Function
                    Case CType(4, ENUM_AXIS_TYPE)
                        GetToggleIndexFromAxisType = 8
                        Exit Function
                    Case CType(5, ENUM_AXIS_TYPE)
                        GetToggleIndexFromAxisType = 9
                        Exit Function
                End Select
            Catch ex As Exception
                MessageBox.Show(ex.Message, String.Format("GetToggleIndexFromAxisType"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Function

#End Region
    End Class


End Namespace
