Option Explicit On
Option Strict On

Imports System.Windows.Forms
Imports PCDLRN
Imports Common.Math.WAI
Imports Common.PCDWrapper
Imports Common.ProcessINSFile.VWLochmessung
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.WriteToPCD.WriteFeaturesToPP

Namespace NS_WritePCDCommandsFromCSVFeature
    Public Class clsWriteRechteckloch
#Region " Properties"

        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _CSVFeature As ProcessINSFile.ProcessINSFile.ClsCSVFeature
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _WritePCDCommandsFromCSVFeature As ClsWritePCDCommandsFromCSVFeature

#End Region

#Region " New"
        ''' <summary>
        ''' Der Konstruktor
        ''' </summary>
        ''' <remarks>
        ''' 
        ''' </remarks>
        Public Sub New(ByVal curCSVFeature As ProcessINSFile.ProcessINSFile.ClsCSVFeature, ByVal curWritePCDCommandsFromCSVFeature As ClsWritePCDCommandsFromCSVFeature)
            Try

                _CSVFeature = curCSVFeature
                _WritePCDCommandsFromCSVFeature = curWritePCDCommandsFromCSVFeature

            Catch ex As Exception
                Dim sCaption As String = String.Format("{0} - Sub New()", GetType(clsWriteRechteckloch).Name)
                MessageBox.Show(ex.Message, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            End Try
        End Sub
#End Region

        Public Property CSVFeature As ProcessINSFile.ProcessINSFile.ClsCSVFeature
            Get
                Return _CSVFeature
            End Get
            Set(ByVal value As ProcessINSFile.ProcessINSFile.ClsCSVFeature)
                _CSVFeature = value
            End Set
        End Property

        Public Property WritePCDCommandsFromCSVFeature As ClsWritePCDCommandsFromCSVFeature
            Get
                Return _WritePCDCommandsFromCSVFeature
            End Get
            Set(ByVal value As ClsWritePCDCommandsFromCSVFeature)
                _WritePCDCommandsFromCSVFeature = value
            End Set
        End Property

#Region "Properties"

        Private _CurrentAlignment As AlignCmnd
        ''' <summary>
        ''' Abfrage und Setzen der Alignmentinformationen
        ''' </summary>
        Public Property CurrentAlignment As AlignCmnd
            Get
                Return _CurrentAlignment
            End Get
            Set(ByVal value As AlignCmnd)
                _CurrentAlignment = value
            End Set
        End Property

#End Region ' Properties

#Region " Sub Messung"

#Region "Function MessungNachVW10126(ByRef Cmd As Command) As String"
        ''' <summary>
        ''' Messung des Lochs mit 4 Punkten nach MELLETOR 10126
        ''' </summary>
        ''' <param name="Cmd">
        ''' Referenz auf das erzeugte CNC-Kommando
        ''' </param>
        ''' <remarks>
        ''' </remarks>
        Public Function MessungNachVW10126(ByRef cmd As PCDLRN.Command) As String
            Dim sMeasFeatureID As String = String.Empty

            Try
                If cmd Is Nothing Then
                    sMeasFeatureID = String.Empty
                    Return sMeasFeatureID
                End If

                ' Prehit and retract are set to their maximum before any hit is written and put
                ' back afterwards. If the measurement branch throws, control jumps to the Catch
                ' and the restore below is not executed.
                CSVFeature.Schreibe.PrehitRetract.ResetPrehitAndRetractToMaxValues(cmd)

                ' Abfrage, ob es sich um ein langes Rechteckloch handelt
                If CSVFeature.IsLangesRechteckloch = True Then
                    ' Messung eines langen Rechtecklochs
                    ' Wenn ja, dann Messung des langen Rechtecklochs
                    sMeasFeatureID = MessungRechtecklochLang(cmd)
                Else
                    ' Messung eines kurzen Rechtecklochs
                    ' Wenn nein, dann Messung des kurzen Rechtecklochs
                    sMeasFeatureID = MessungRechtecklochKurz(cmd)
                End If

                CSVFeature.Schreibe.PrehitRetract.SetPrehitAndRetractToPreviousValues(cmd)

            Catch ex As Exception
                Dim sCaption As String = String.Format("{0} - {1}", GetType(clsWriteRechteckloch).Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                MessageBox.Show(ex.Message, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

            Return sMeasFeatureID
        End Function
#End Region

#Region "Function MessungNachVW10126EK(ByRef cmd As PCDLRN.Command) As String"
        ''' <summary>
        ''' Vermessung nach MELLETOR 10126 Elektrischer Kontakt
        ''' </summary>
        ''' <param name="cmd"></param>
        ''' <remarks>
        ''' 
        ''' </remarks>
        Public Function MessungNachVW10126EK(ByRef cmd As PCDLRN.Command) As String
            Dim sMethod As String = String.Format("{0} - {1}", GetType(clsWriteRechteckloch).Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Dim sMeasFeatureID As String = String.Empty

            Try
                If cmd Is Nothing Then
                    sMeasFeatureID = String.Empty
                    Return sMeasFeatureID
                End If

                ' Both values are read before any raise happens, because the restore at the end
                ' writes exactly these saved values back.
                Dim dCurPreHit As Double = Schreibe_DMISLikeToPP.GetCurrentPrehit(cmd) ' aktueller Wert des Prehits speichern
                Dim dCurRetract As Double = Schreibe_DMISLikeToPP.GetCurrentRetract(cmd) ' aktueller Wert des Retracts speichern
                Dim bPrehitCorrected As Boolean
                Dim bRetractCorrected As Boolean
                ' The Boolean results record whether a value was actually changed. The saved value
                ' is written back only in that case, so nothing is rewritten when no raise took
                ' place. An exception in between skips the restore.
                bPrehitCorrected = Schreibe_DMISLikeToPP.Schreibe_PrehitToItsMaximumPossibleValueIfNeeded(cmd, CSVFeature) ' für hohe Bauteile den Prehit auf den max. möglichen Wert setzen
                bRetractCorrected = Schreibe_DMISLikeToPP.Schreibe_RetractToItsMaximumPossibleValueIfNeeded(cmd, CSVFeature) ' für hohe Bauteile den Retract auf den max. möglichen Wert setzen

                Dim alVWEdgePoints As clsVWEdgePoints = CSVFeature.Hitpattern.VWLochMessung.GetVWEdgePointsFlipDependent

                ' The number of edge points decides before IsLangesRechteckloch does. Six points
                ' always select the long method and four the short one. Only other counts fall
                ' back to the flag. The long method reads edge points 0 to 5 and the short one 0
                ' to 3. A fallback count below that throws inside the chosen method and is
                ' reported there.
                If alVWEdgePoints.Count = 6 Then
                    sMeasFeatureID = MessungRechtecklochLangEK(cmd)
                ElseIf alVWEdgePoints.Count = 4 Then
                    sMeasFeatureID = MessungRechtecklochKurzEK(cmd)
                Else
                    ' Abfrage, ob es sich um ein langes Rechteckloch handelt
                    If CSVFeature.IsLangesRechteckloch = True Then

                        ' Messung eines langen Rechtecklochs
                        ' Wenn ja, dann Messung des langen Rechtecklochs
                        sMeasFeatureID = MessungRechtecklochLangEK(cmd)
                    Else
                        ' Messung eines kurzen Rechtecklochs
                        ' Wenn nein, dann Messung des kurzen Rechtecklochs
                        sMeasFeatureID = MessungRechtecklochKurzEK(cmd)
                    End If
                End If

                ' Wenn nötig, den originalen PreHit und den originalen Retract wieder schreiben
                If bPrehitCorrected = True Then
                    Schreibe_DMISLikeToPP.Schreibe_PrehitDistance(cmd, dCurPreHit, CSVFeature.ArmAssignment)
                End If
                If bRetractCorrected = True Then
                    Schreibe_DMISLikeToPP.Schreibe_RetractDistance(cmd, dCurRetract, CSVFeature.ArmAssignment)
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, sMethod, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

            Return sMeasFeatureID
        End Function
#End Region

#End Region

#Region " Sub Projektion Feature nach Messung"

#Region "Function ProjektionAufIstebene1(ByRef cmd As PCDLRN.Command, sMeasFeatureID As String, sIstebeneID As String) As String"
        ''' <summary>
        ''' Sub zum Schreiben einer Projektion des Rechtecklochs (langes Rechteckloch oder symmetrischen Punkt 6 aus kurzem Rechteckloch auf die Istebene 1
        ''' </summary>
        ''' <param name="cmd">
        ''' Referenz auf das Command-Objekt, das das erste Kommando enthält
        ''' </param>
        ''' <param name="sMeasFeatureID"></param>
        ''' <param name="sIstebeneID"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ProjektionAufIstebene1(ByRef cmd As Command, sMeasFeatureID As String, sIstebeneID As String) As String
            ' Writes the step 38 comment and the projection of sMeasFeatureID onto sIstebeneID.
            ' Only the comment text depends on IsLangesRechteckloch.
            Dim sReturnID As String = String.Empty
            Try
                If cmd Is Nothing Then
                    sReturnID = String.Empty
                    Return sReturnID
                End If

                ' Projektion auf die Istebene 1
                ' Abfrage, ob es sich um ein langes Rechteckloch handelt
                If CSVFeature.IsLangesRechteckloch = True Then

                    ' Messung eines langen Rechtecklochs
                    ' Wenn ja, dann Messung des langen Rechtecklochs
                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 38: Projektion von Rechteck 1 auf die Istebene 1 und", "Ausgabe Rechtecklochmittelpunkt, sowie optional Länge und Breite"},
                        CSVFeature, ENUM_SCHRITT.SCHRITT_38) ' Kommentar für Hauptachse ausgeben
                Else
                    ' Messung eines kurzen Rechtecklochs
                    ' Wenn nein, dann Messung des kurzen Rechtecklochs
                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 38: Projektion von Symmetriepunkt 6 auf die Istebene 1 und Ausgabe Rechtecklochmittelpunkt"},
                        CSVFeature, ENUM_SCHRITT.SCHRITT_38) ' Kommentar für Hauptachse ausgeben
                End If

                ' The projection call is the same for both hole kinds.
                WritePCDCommandsFromCSVFeature.SchreibeProjection.LanglochInEbene(cmd, sMeasFeatureID, sIstebeneID, True)


            Catch ex As Exception
                Dim sCaption As String = String.Format("{0} - {1}", GetType(clsWriteRechteckloch).Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                MessageBox.Show(ex.Message, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

            Return sReturnID
        End Function
#End Region

#End Region

#Region " Sub BestFitSquareSlot"

        ''' <summary>
        ''' Adds a BESTFIT2D command directly behind cmd. Its inputs are an empty entry followed by
        ''' sFeatureList in list order. Returns the new command, which is also left in the caller's
        ''' cmd. A Nothing cmd is thrown, reported by the Catch, and the function returns Nothing.
        ''' </summary>
        Public Function BestFitSquareSlot(ByRef cmd As Command, sFeatureList As List(Of String)) As Command
            Dim sMethod As String = String.Format("{0} - {1}", GetType(clsWriteRechteckloch).Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
            BestFitSquareSlot = Nothing

            Try
                If cmd Is Nothing Then
                    Throw New Exception("cmd Is Nothing")
                End If

                Dim Cmds As Commands = cmd.Parent

                Cmds.InsertionPointAfter(cmd)

                cmd = Cmds.Add(OBTYPE.BESTFIT2D, True)
                cmd.Marked = True
                cmd.SetToggleString(2, ENUM_FIELD_TYPES.FLDT_COMPAR_TYPE, 0)
                cmd.SetToggleString(2, ENUM_FIELD_TYPES.FLDT_CNTRMAST, 0)
                '
                ' Own features
                sFeatureList.Insert(0, String.Empty)
                ' Get Feature to modify
                With cmd.FeatureCommand
                    .ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.PLANE) ' ID als "PLane-ID" setzen

                    ' sFeatureList is the caller's own list and keeps the entry inserted at
                    ' position 0 after return. Passing the same list again adds a further entry in
                    ' front.
                    For Each fID As String In sFeatureList
                        .AddInputFeat(fID)
                    Next
                    '
                    ' Evaluate feature and draw command
                    .Evaluate()
                End With
                cmd.ReDraw()
                ' The insertion point moves behind the new command, so the next command is written
                ' after the best fit.
                Cmds.InsertionPointAfter(cmd)

                BestFitSquareSlot = cmd

            Catch ex As Exception
                MessageBox.Show(ex.Message, sMethod, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

        End Function
#End Region

#Region " Sub Vorausrichtung nach MELLETOR 10126"

#Region "Function VorausrichtungNachVW10126(ByRef Cmd As Command) As Punkt"
        ''' <summary>
        ''' Schreibt eine Ausrichtung aufgrund der gemessenen Punkte bei der Messung nach MELLETOR 10126
        ''' </summary>
        ''' <param name="cmd">
        ''' Referenz auf das erste CNC-Kommande.
        ''' </param>
        ''' <remarks>
        ''' 
        ''' </remarks>
        Public Function VorausrichtungNachVW10126(ByRef cmd As PCDLRN.Command) As String
            Dim sSymmPointID As String = String.Empty

            Try
                If cmd Is Nothing Then
                    sSymmPointID = String.Empty
                    Return sSymmPointID
                End If

                ' Abfrage, ob es sich um ein langes Rechteckloch handelt
                If CSVFeature.IsLangesRechteckloch = True Then
                    ' Messung eines langen Rechtecklochs
                    ' Wenn ja, dann Messung des langen Rechtecklochs
                    sSymmPointID = VorausrichtungRechtecklochLang(cmd)
                Else
                    ' Messung eines kurzen Rechtecklochs
                    ' Wenn nein, dann Messung des kurzen Rechtecklochs
                    sSymmPointID = VorausrichtungRechtecklochKurz(cmd)
                End If

            Catch ex As Exception
                Dim sCaption As String = String.Format("{0} - {1}", GetType(clsWriteRechteckloch).Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                MessageBox.Show(ex.Message, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

            Return sSymmPointID
        End Function
#End Region

#Region "Function VorausrichtungRechtecklochKurz(ByRef Cmd As Command) As String"
        ''' <summary>
        ''' Schreibt eine Ausrichtung aufgrund der gemessenen Punkte bei der Messung eines kurzen Recht-eckslochs
        ''' </summary>
        ''' <param name="Cmd">
        ''' Referenz auf das erste CNC-Kommando.
        ''' </param>
        ''' <remarks>
        ''' Folgendes wird gemessen:
        ''' 1)	Punkt  im Abstand stehend zum Sollmittelpunkt
        ''' 2)	Mittlerer Punkt der ersen langen Rechteckloch-Seite (Symmetriepunkt 2)
        ''' 3)	Mittlerer Punkt der zweiten langen Rechteckloch-Seite (Symmetriepunkt 3)
        ''' 4)  Mittelpunkt aller bei der Vorausrichtung gemessenen Punkte (Symmetriepunkt 4)
        ''' </remarks>
        Private Function VorausrichtungRechtecklochKurz(ByRef Cmd As Command) As String
            ' Needs four entries in GetLageBestHitsFlipDependent. Entries 0 and 2 form the first
            ' pair and give symmetry point 1. Entries 1 and 3 form the second pair and give
            ' symmetry point 3. After each measured point and each midpoint the system is shifted
            ' into it. Returns the ID of symmetry point 3, or String.Empty if anything throws.
            Dim sMethod As String = String.Format("{0} - {1}", GetType(clsWriteRechteckloch).Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Dim sSymmPointID As String = String.Empty

            Try

                ' Bestimmung der Symmetriepunkte aus den gemessenen Punkten
                Dim m_clsVWHits As clsVWHits = CSVFeature.Hitpattern.VWLochMessung.GetLageBestHitsFlipDependent

                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 6: Messung Punkt 2 in der Mitte der ersten langen Seite",
                                                                                     "bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_06) ' Kommentar für Hauptachse ausgeben

                ' Istpunkt 2 erzeugen aus langer Rechteckloch-Seite links
                Dim clsVWHit As New clsVWHit
                ' The conversion takes Cmd as it stands now, after the alignments written so far.
                ' Each hit is therefore converted at its own place in the sequence, not all up
                ' front.
                clsVWHit.VP = m_clsVWHits(0).VP.ToLocalCoordinates(Cmd)
                clsVWHit.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen

                ' Kontaktpunkt mit RMS-Kugel in Lochmitte antasten
                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, clsVWHit.VP, CSVFeature.ArmAssignment, clsVWHit.ID)

                ' Verschiebung des aktuellen KS in den Istpunkt 2 in Richtung der relevanten Ebenenachse
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 7: Verschiebung des aktuellen KS in den Istpunkt 2 in Richtung der relevanten Ebenenachse "},
                        CSVFeature, ENUM_SCHRITT.SCHRITT_07) ' Kommentar für Hauptachse ausgeben
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(Cmd, CSVFeature, clsVWHit, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.POINT_MODE)


                ' Messung von Punkt 3 in der Mitte der zweiten langen Seite, bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 8: Messung Punkt 3 in der Mitte der zweiten langen Seite,",
                                                                                     "bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_08) ' Kommentar für Hauptachse ausgeben

                ' Istpunkt 3 erzeugen aus langer Rechteckloch-Seite links
                Dim clsVWHitPoint3 As New clsVWHit
                clsVWHitPoint3.VP = m_clsVWHits(2).VP.ToLocalCoordinates(Cmd)
                clsVWHitPoint3.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen

                ' Kontaktpunkt mit RMS-Kugel in Lochmitte antasten
                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, clsVWHitPoint3.VP, CSVFeature.ArmAssignment, clsVWHitPoint3.ID)

                ' Erzeugung Symmetriepunkt 1 aus den Istpunkten 2 und 3
                Dim SymmPointMeasPoint2and3 As Point = 0.5 * (clsVWHit.VP.Point + clsVWHitPoint3.VP.Point)
                ' The midpoint is the plain average of the two local points. Example: (10, 2, 0)
                ' and (10, -4, 0) give (10, -1, 0).
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 9: Erzeugung Symmetriepunkt 1 aus den Istpunkten 2 und 3"},
                        CSVFeature, ENUM_SCHRITT.SCHRITT_09) ' Kommentar für Hauptachse ausgeben
                Dim sSymmPoint1ID As String = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)

                ' Schreibe Konstruktion Mittelpunkt durch Setzen von 2 Punkten
                ClsSharedSchreibeFeature.CONST_MID_POINT(Cmd, SymmPointMeasPoint2and3, CSVFeature.Vector.ToLocalCoordinates(Cmd), clsVWHit.ID, clsVWHitPoint3.ID, sSymmPoint1ID, CSVFeature.ArmAssignment)

                ' Verschiebung des aktuellen KS in den Symmetriepunkt Istpunkt 1 in Richtung der relevanten Ebenenachse
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 10: Verschiebung des aktuellen KS in den Symmetriepunkt 1 in Richtung der relevanten Ebenenachse"},
                        CSVFeature, ENUM_SCHRITT.SCHRITT_10) ' Kommentar für Hauptachse ausgeben
                ' A midpoint has no probe direction of its own, so it takes the vector of the
                ' second hit of its pair.
                Dim clsVHWit1 As New clsVWHit(SymmPointMeasPoint2and3, clsVWHitPoint3.VP.Vector, sSymmPoint1ID)

                ' Verschiebung des aktuellen KS in den Symmetriepunkt 1 in Richtung der relevanten Ebenenachse
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(Cmd, CSVFeature, clsVHWit1, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.POINT_MODE)


                ' Messung von Punkt 6 in der Mitte der ersten langen Seite, bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 18: Messung Punkt 6 bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"},
                                                                 CSVFeature, ENUM_SCHRITT.SCHRITT_18) ' Kommentar für Hauptachse ausgeben

                ' Istpunkt 6 erzeugen aus langer Rechteckloch-Seite links
                Dim clsVWHitPoint6 As New clsVWHit
                clsVWHitPoint6.VP = m_clsVWHits(1).VP.ToLocalCoordinates(Cmd)
                clsVWHitPoint6.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen

                ' Kontaktpunkt mit RMS-Kugel in Lochmitte antasten
                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, clsVWHitPoint6.VP, CSVFeature.ArmAssignment, clsVWHitPoint6.ID)

                ' Verschiebung des aktuellen KS in den Punkt auf der Ebenenmitte in Richtung der relevanten Ebenenachse
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 19: Verschiebung des aktuellen KS in den Istpunkt 6 in Richtung der relevanten Ebenenachse"},
                                                                 CSVFeature, ENUM_SCHRITT.SCHRITT_19) ' Kommentar für Hauptachse ausgeben
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(Cmd, CSVFeature, clsVWHitPoint6, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.POINT_MODE)


                ' Messung von Punkt 7 in der Mitte der zweiten langen Seite, bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 20: Messung Punkt 7 bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"},
                                                                 CSVFeature, ENUM_SCHRITT.SCHRITT_20) ' Kommentar für Hauptachse ausgeben

                ' Istpunkt 7 erzeugen aus langer Rechteckloch-Seite links
                Dim clsVWHitPoint7 As New clsVWHit
                clsVWHitPoint7.VP = m_clsVWHits(3).VP.ToLocalCoordinates(Cmd)
                clsVWHitPoint7.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen

                ' Kontaktpunkt mit RMS-Kugel in Lochmitte antasten
                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, clsVWHitPoint7.VP, CSVFeature.ArmAssignment, clsVWHitPoint7.ID)

                ' Erzeugung Symmetriepunkt 3 aus den Istpunkten 6 und 7
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 21: Erzeugung Symmetriepunkt 3 aus den Istpunkten 6 und 7"},
                        CSVFeature, ENUM_SCHRITT.SCHRITT_21) ' Kommentar für Hauptachse ausgeben
                Dim SymmPointMeasPoint6and7 As Point = 0.5 * (clsVWHitPoint6.VP.Point + clsVWHitPoint7.VP.Point)
                Dim sSymmPoint3ID As String = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)

                ' Schreibe Konstruktion Mittelpunkt durch Setzen von 2 Punkten
                ClsSharedSchreibeFeature.CONST_MID_POINT(Cmd, SymmPointMeasPoint6and7, CSVFeature.Vector.ToLocalCoordinates(Cmd), clsVWHitPoint6.ID, clsVWHitPoint7.ID, sSymmPoint3ID, CSVFeature.ArmAssignment)

                ' Verschiebung des aktuellen KS in den Punkt auf der Ebenenmitte in Richtung der relevanten Ebenenachse
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 22: Verschiebung des aktuellen KS in den Symmetriepunkt 3 in Richtung der relevanten Ebenenachse"},
                        CSVFeature, ENUM_SCHRITT.SCHRITT_22) ' Kommentar für Hauptachse ausgeben
                Dim clsVHWit1AT1 As New clsVWHit(SymmPointMeasPoint6and7, clsVWHitPoint7.VP.Vector, sSymmPoint3ID)

                ' Verschiebung des aktuellen Koordinatensystems in den ermittelten Punkt in Richtung der relevanten Ebenenachse
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(Cmd, CSVFeature, clsVHWit1AT1, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.POINT_MODE)

                ' Leaves the insertion point behind the last written command, so the caller's next
                ' command follows the pre-alignment.
                Cmd.Parent.InsertionPointAfter(Cmd)
                sSymmPointID = clsVHWit1AT1.ID

            Catch ex As Exception
                MessageBox.Show(ex.Message, sMethod, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

            Return sSymmPointID
        End Function
#End Region

#Region "Function VorausrichtungRechtecklochLang(ByRef Cmd As Command) As Punkt"
        ''' <summary>
        ''' Schreibt eine Ausrichtung aufgrund der gemessenen Punkte bei der Messung eines langen Recht-eckslochs
        ''' </summary>
        ''' <param name="Cmd">
        ''' Referenz auf das erste CNC-Kommando.
        ''' </param>
        ''' <remarks>
        ''' Folgendes wird gemessen:
        ''' 1)	Punkt  im Abstand MessabstandVorausrichtung zum Sollmittelpunkt
        ''' 2)	Mittlerer Punkt der ersen langen Rechteckloch-Seite (Symmetriepunkt 2)
        ''' 3)	Mittlerer Punkt der zweiten langen Rechteckloch-Seite (Symmetriepunkt 3)
        ''' 4)  Mittelpunkt aller bei der Vorausrichtung gemessenen Punkte (Symmetriepunkt 4)
        ''' </remarks>
        Private Function VorausrichtungRechtecklochLang(ByRef Cmd As Command) As String
            ' Needs six entries in GetLageBestHitsFlipDependent, used in the pairs (1, 0), (3, 2)
            ' and (4, 5). The first two pairs give symmetry points 1 and 2 and the line through
            ' them that the plane axis is turned onto. The third pair gives symmetry point 3, into
            ' which the system is shifted last. Returns the ID of symmetry point 2, or
            ' String.Empty if anything throws.
            Dim sMethod As String = String.Format("{0} - {1}", GetType(clsWriteRechteckloch).Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Dim sSymmPointID As String = String.Empty

            Try

                ' Bestimmung der Symmetriepunkte aus den gemessenen Punkten
                Dim m_clsVWHits As clsVWHits = CSVFeature.Hitpattern.VWLochMessung.GetLageBestHitsFlipDependent

                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 6: Messung Punkt 2, im Abstand 2 mm vom Sollmittelpunkt,",
                                                                                     "bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_06) ' Kommentar für Hauptachse ausgeben

                ' Istpunkt 2 erzeugen aus langer Rechteckloch-Seite links
                Dim clsVWHit As New clsVWHit
                clsVWHit.VP = m_clsVWHits(1).VP.ToLocalCoordinates(Cmd)
                clsVWHit.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen

                ' Kontaktpunkt mit RMS-Kugel in Lochmitte antasten
                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, clsVWHit.VP, CSVFeature.ArmAssignment, clsVWHit.ID)

                ' Verschiebung des aktuellen KS in den Istpunkt 2 in Richtung der relevanten Ebenenachse
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 7: Verschiebung des aktuellen KS in den Istpunkt 2 in Richtung der relevanten Ebenenachse "},
                        CSVFeature, ENUM_SCHRITT.SCHRITT_07) ' Kommentar für Hauptachse ausgeben
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(Cmd, CSVFeature, clsVWHit, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.POINT_MODE)


                ' Messung von Punkt 3, im Abstand 2 mm vom Sollmittelpunkt, bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 8: Messung Punkt 3, im Abstand 2 mm vom Sollmittelpunkt,",
                                                                                     "bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_08) ' Kommentar für Hauptachse ausgeben

                ' Istpunkt 3 erzeugen aus langer Rechteckloch-Seite links
                Dim clsVWHitPoint3 As New clsVWHit
                clsVWHitPoint3.VP = m_clsVWHits(0).VP.ToLocalCoordinates(Cmd)
                clsVWHitPoint3.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen

                ' Kontaktpunkt mit RMS-Kugel in Lochmitte antasten
                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, clsVWHitPoint3.VP, CSVFeature.ArmAssignment, clsVWHitPoint3.ID)

                ' Erzeugung Symmetriepunkt 1 aus den Istpunkten 2 und 3
                Dim SymmPointMeasPoint2and3 As Point = 0.5 * (clsVWHit.VP.Point + clsVWHitPoint3.VP.Point)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 9: Erzeugung Symmetriepunkt 1 aus den Istpunkten 2 und 3"},
                        CSVFeature, ENUM_SCHRITT.SCHRITT_09) ' Kommentar für Hauptachse ausgeben
                Dim sSymmPoint1ID As String = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)

                ' Schreibe Konstruktion Mittelpunkt durch Setzen von 2 Punkten
                ClsSharedSchreibeFeature.CONST_MID_POINT(Cmd, SymmPointMeasPoint2and3, CSVFeature.Vector.ToLocalCoordinates(Cmd), clsVWHit.ID, clsVWHitPoint3.ID, sSymmPoint1ID, CSVFeature.ArmAssignment)

                ' Verschiebung des aktuellen KS in den Symmetriepunkt Istpunkt 1 in Richtung der relevanten Ebenenachse
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 10: Verschiebung des aktuellen KS in den Symmetriepunkt 1 in Richtung der relevanten Ebenenachse"},
                        CSVFeature, ENUM_SCHRITT.SCHRITT_10) ' Kommentar für Hauptachse ausgeben
                Dim clsVHWit1 As New clsVWHit(SymmPointMeasPoint2and3, clsVWHitPoint3.VP.Vector, sSymmPoint1ID)

                ' Verschiebung des aktuellen KS in den Symmetriepunkt 1 in Richtung der relevanten Ebenenachse
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(Cmd, CSVFeature, clsVHWit1, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.POINT_MODE)


                ' Messung von Punkt 4, im Abstand - 2 mm vom Sollmittelpunkt
                ' bei der ersten Seite bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 11: Messung Punkt 4, im Abstand - 2 mm vom Sollmittelpunkt,",
                                                                                     "bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_11) ' Kommentar für Hauptachse ausgeben

                ' Istpunkt 4 erzeugen aus langer Rechteckloch-Seite links
                Dim clsVWHitPoint4 As New clsVWHit
                clsVWHitPoint4.VP = m_clsVWHits(3).VP.ToLocalCoordinates(Cmd)
                clsVWHitPoint4.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen

                ' Kontaktpunkt mit RMS-Kugel in Lochmitte antasten
                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, clsVWHitPoint4.VP, CSVFeature.ArmAssignment, clsVWHitPoint4.ID)

                ' Verschiebung des aktuellen KS in den Istpunkt 4 in Richtung der relevanten Ebenenachse
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 12: Verschiebung des aktuellen KS in den Istpunkt 4 in Richtung der relevanten Ebenenachse"},
                                                                 CSVFeature, ENUM_SCHRITT.SCHRITT_12) ' Kommentar für Hauptachse ausgeben
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(Cmd, CSVFeature, clsVWHitPoint4, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.POINT_MODE)

                ' Messung von Punkt 5, im Abstand - 2 mm vom Sollmittelpunkt,
                ' bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 13: Messung Punkt 5, im Abstand - 2 mm vom Sollmittelpunkt,",
                                                                                     "bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_13) ' Kommentar für Hauptachse ausgeben

                ' Istpunkt 5 erzeugen aus langer Rechteckloch-Seite links
                Dim clsVWHitPoint5 As New clsVWHit
                clsVWHitPoint5.VP = m_clsVWHits(2).VP.ToLocalCoordinates(Cmd)
                clsVWHitPoint5.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen

                ' Kontaktpunkt mit RMS-Kugel in Lochmitte antasten
                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, clsVWHitPoint5.VP, CSVFeature.ArmAssignment, clsVWHitPoint5.ID)

                ' Erzeugung Symmetriepunkt 2 aus den Istpunkten 4 und 5
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 14: Erzeugung Symmetriepunkt 2 aus den Istpunkten 4 und 5"},
                        CSVFeature, ENUM_SCHRITT.SCHRITT_14) ' Kommentar für Hauptachse ausgeben
                Dim SymmPoint2 As Point = 0.5 * (clsVWHitPoint4.VP.Point + clsVWHitPoint5.VP.Point)
                Dim sSymmPoint2ID As String = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)

                ' Schreibe Konstruktion Mittelpunkt durch Setzen von 2 Punkten
                ClsSharedSchreibeFeature.CONST_MID_POINT(Cmd, SymmPoint2, CSVFeature.Vector.ToLocalCoordinates(Cmd), clsVWHitPoint4.ID, clsVWHitPoint5.ID, sSymmPoint2ID, CSVFeature.ArmAssignment)

                ' Erzeugung Linie aus den Symmetriepunkten 1 und 2
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 15: Erzeugung einer Linie aus den Symmetriepunkten 1 und 2"},
                        CSVFeature, ENUM_SCHRITT.SCHRITT_15) ' Kommentar für Hauptachse ausgeben
                ' A best fit through exactly two points is the line through symmetry points 1 and
                ' 2. This command must exist before the alignment call below, which takes it as
                ' input.
                Dim CommandLine As Command = WritePCDCommandsFromCSVFeature.SchreibeConstGerade.BestFitLine(Cmd, {sSymmPoint1ID, sSymmPoint2ID}.ToList)

                ' Ausrichtung der Ebenenachse des aktuellen KS am Line-Command ausrichten
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 16: Ausrichtung einer Ebenenachse des aktuellen KS an Istlinie 1",
                                                                                     "Schritt 17: Verschiebung des aktuellen KS in die Istlinie 1 in Richtung der relevanten Ebenenachse"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_17) ' Kommentar für Hauptachse ausgeben
                ' Points 6 and 7 are read and converted only after this call.
                WritePCDCommandsFromCSVFeature.SchreibeAusrichtung.EindrehenDerNebenachseAufLineCommand(CommandLine, Cmd, NS_WritePCDCommandsFromOPR.ClsWriteAlignment.ENUM_LINEOffSETMODE.DISTANCE_TO_FEATURE_CENTER)


                ' Messung von Punkt 6 in der Mitte der ersten langen Seite, bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 18: Messung Punkt 6 bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"},
                                                                 CSVFeature, ENUM_SCHRITT.SCHRITT_18) ' Kommentar für Hauptachse ausgeben

                ' Istpunkt 6 erzeugen aus langer Rechteckloch-Seite links
                Dim clsVWHitPoint6 As New clsVWHit
                clsVWHitPoint6.VP = m_clsVWHits(4).VP.ToLocalCoordinates(Cmd)
                clsVWHitPoint6.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen

                ' Kontaktpunkt mit RMS-Kugel in Lochmitte antasten
                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, clsVWHitPoint6.VP, CSVFeature.ArmAssignment, clsVWHitPoint6.ID)

                ' Verschiebung des aktuellen KS in den Punkt auf der Ebenenmitte in Richtung der relevanten Ebenenachse
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 19: Verschiebung des aktuellen KS in den Istpunkt 6 in Richtung der relevanten Ebenenachse"},
                                                                 CSVFeature, ENUM_SCHRITT.SCHRITT_19) ' Kommentar für Hauptachse ausgeben
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(Cmd, CSVFeature, clsVWHitPoint6, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.POINT_MODE)


                ' Messung von Punkt 7 in der Mitte der zweiten langen Seite, bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 20: Messung Punkt 7 bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"},
                                                                 CSVFeature, ENUM_SCHRITT.SCHRITT_20) ' Kommentar für Hauptachse ausgeben

                ' Istpunkt 7 erzeugen aus langer Rechteckloch-Seite links
                Dim clsVWHitPoint7 As New clsVWHit
                clsVWHitPoint7.VP = m_clsVWHits(5).VP.ToLocalCoordinates(Cmd)
                clsVWHitPoint7.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen

                ' Kontaktpunkt mit RMS-Kugel in Lochmitte antasten
                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, clsVWHitPoint7.VP, CSVFeature.ArmAssignment, clsVWHitPoint7.ID)

                ' Erzeugung Symmetriepunkt 3 aus den Istpunkten 6 und 7
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 21: Erzeugung Symmetriepunkt 3 aus den Istpunkten 6 und 7"},
                        CSVFeature, ENUM_SCHRITT.SCHRITT_21) ' Kommentar für Hauptachse ausgeben
                Dim SymmPointMeasPoint6and7 As Point = 0.5 * (clsVWHitPoint6.VP.Point + clsVWHitPoint7.VP.Point)
                Dim sSymmPoint3ID As String = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)

                ' Schreibe Konstruktion Mittelpunkt durch Setzen von 2 Punkten
                ClsSharedSchreibeFeature.CONST_MID_POINT(Cmd, SymmPointMeasPoint6and7, CSVFeature.Vector.ToLocalCoordinates(Cmd), clsVWHitPoint6.ID, clsVWHitPoint7.ID, sSymmPoint3ID, CSVFeature.ArmAssignment)

                ' Verschiebung des aktuellen KS in den Symmetriepunkt 3 in Richtung der relevanten Ebenachse
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 22: Verschiebung des aktuellen KS in den Symmetriepunkt 3 in Richtung der relevanten Ebenenachse"},
                        CSVFeature, ENUM_SCHRITT.SCHRITT_22) ' Kommentar für Hauptachse ausgeben
                Dim clsVHWit1AT1 As New clsVWHit(SymmPointMeasPoint6and7, clsVWHitPoint6.VP.Vector, sSymmPoint3ID)

                ' Verschiebung des aktuellen Koordinatensystems in den ermittelten Punkt in Richtung der relevanten Ebenenachse
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(Cmd, CSVFeature, clsVHWit1AT1, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.POINT_MODE)

                Cmd.Parent.InsertionPointAfter(Cmd)
                sSymmPointID = sSymmPoint2ID

            Catch ex As Exception
                MessageBox.Show(ex.Message, sMethod, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

            Return sSymmPointID
        End Function
#End Region

#End Region

#Region "MessungRechtecklochKurz(ByRef Cmd As Command) As String"
        ''' <summary>
        ''' Writes the four-hit measurement of a short slot.
        ''' GetFeatureHitsAtMeasureDepthFlipDependent must hold at least four hits. Hits 0 and 1
        ''' give a midpoint, and the system is shifted into it. Hits 2 and 3 give symmetry point 6,
        ''' whose ID is returned. String.Empty is returned after any failure.
        ''' </summary>
        Private Function MessungRechtecklochKurz(ByRef Cmd As Command) As String
            Dim sMethod As String = String.Format("{0} - {1}", GetType(clsWriteRechteckloch).Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Dim sReturnID As String = String.Empty

            Try

                ' Schreibt die Messung eines kurzen Rechtecklochs
                '******************************Messung eines kurzen Rechtecklochs durch 4 Punkte******************************
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 36: Messung des Rechteckloches mit 4 Punkten",
                                                                                     "bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium",
                                                                                     "Messung von 2 Punkten in der Mitte der jeweils langen Seite und Bildung des Symmetriepunktes"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_36) ' Kommentar für Hauptachse ausgeben

                Dim cFeatureHits As clsVWHits = CSVFeature.Hitpattern.VWLochMessung.GetFeatureHitsAtMeasureDepthFlipDependent
                Dim clsVWHit1 As New clsVWHit
                clsVWHit1.VP = cFeatureHits(0).VP.ToLocalCoordinates(Cmd)
                clsVWHit1.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)

                ' Kontaktpunkt mit RMS-Kugel in Lochmitte antasten
                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, clsVWHit1.VP, CSVFeature.ArmAssignment, clsVWHit1.ID)

                Dim clsVWHit2 As New clsVWHit
                clsVWHit2.VP = cFeatureHits(1).VP.ToLocalCoordinates(Cmd)
                clsVWHit2.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)

                ' Kontaktpunkt mit RMS-Kugel in Lochmitte antasten
                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, clsVWHit2.VP, CSVFeature.ArmAssignment, clsVWHit2.ID)

                ' Erzeugung Symmetriepunkt 3 aus den Istpunkten 2 und 3
                Dim SymmPoint3Msk As Point = 0.5 * (clsVWHit1.VP.Point + clsVWHit2.VP.Point)
                Dim SymmPoint3ID As String = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen

                ' Schreibe Konstruktion Mittelpunkt durch Setzen von 2 Punkten
                ClsSharedSchreibeFeature.CONST_MID_POINT(Cmd, SymmPoint3Msk, CSVFeature.Vector.ToLocalCoordinates(Cmd), clsVWHit1.ID, clsVWHit2.ID, SymmPoint3ID, CSVFeature.ArmAssignment)

                ' Verschiebung des aktuellen KS in den Symmetriepunkt in Richtung der relevanten Ebenenachse
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, "Verschiebung des aktuellen KS in den Symmetriepunkt 5 in Richtung der relevanten Ebenenachse",
                                                                 CSVFeature.ArmAssignment) ' Kommentar für Hauptachse ausgeben

                ' clsVHWit3 takes the first midpoint now. Reassigning SymmPoint3Msk for the second
                ' pair below does not change this hit.
                Dim clsVHWit3 As New clsVWHit(SymmPoint3Msk, clsVWHit2.VP.Vector, SymmPoint3ID)
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(Cmd, CSVFeature, clsVHWit3, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.POINT_MODE)

                ' Messung von 2 Punkten in der Mitte der jeweils kurzen Seite
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, "Messung von 2 Punkten in der Mitte der jeweils kurzen Seite und Bildung des Symmetriepunktes 6",
                                                                 CSVFeature.ArmAssignment) ' Kommentar für Hauptachse ausgeben

                ' 3. und 4. Punkt auf der kurzen Seite links
                Dim clsVWHit3 As New clsVWHit
                clsVWHit3.VP = cFeatureHits(2).VP.ToLocalCoordinates(Cmd)
                clsVWHit3.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)

                ' Kontaktpunkt mit RMS-Kugel in Lochmitte antasten
                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, clsVWHit3.VP, CSVFeature.ArmAssignment, clsVWHit3.ID)

                ' Istpunkt 4 erzeugen aus kurzer Rechteckloch-Seite links
                Dim clsVWHit4 As New clsVWHit
                clsVWHit4.VP = cFeatureHits(3).VP.ToLocalCoordinates(Cmd)
                clsVWHit4.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)

                ' Kontaktpunkt mit RMS-Kugel in Lochmitte antasten
                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, clsVWHit4.VP, CSVFeature.ArmAssignment, clsVWHit4.ID)

                ' Erzeugung Symmetriepunkt 6 aus den Istpunkten 4 und 5
                SymmPoint3Msk = 0.5 * (clsVWHit3.VP.Point + clsVWHit4.VP.Point)
                ' SymmPoint3Msk now holds the midpoint of hits 2 and 3. No shift follows this
                ' point; it is passed on to the caller only by its ID.
                Dim SymmPoint6ID As String = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)

                ' Schreibe Konstruktion Mittelpunkt durch Setzen von 2 Punkten
                ClsSharedSchreibeFeature.CONST_MID_POINT(Cmd, SymmPoint3Msk, CSVFeature.Vector.ToLocalCoordinates(Cmd), clsVWHit3.ID, clsVWHit4.ID, SymmPoint6ID, CSVFeature.ArmAssignment)

                Cmd.Parent.InsertionPointAfter(Cmd)
                sReturnID = SymmPoint6ID

            Catch ex As Exception
                MessageBox.Show(ex.Message, sMethod, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

            Return sReturnID
        End Function
#End Region

#Region "Function MessungRechtecklochLang(ByRef Cmd As Command)"
        ''' <summary>
        ''' Writes the SL3 assignment first, then the pre-alignment block whose opening command
        ''' carries the expression SL3==1, then the measurement. Only VWMP_08 writes a slot feature
        ''' and returns its ID. VWMP_09 and VWMP_10 write one vector point per hit at measuring
        ''' depth and return String.Empty. Any other EnumVWMP writes the comment and alignment but
        ''' no measurement, and also returns String.Empty.
        ''' </summary>
        Private Function MessungRechtecklochLang(ByRef Cmd As Command) As String
            Dim sMethod As String = String.Format("{0} - {1}", GetType(clsWriteRechteckloch).Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Dim sMesSlotID As String = String.Empty

            Try


                ' Schreibt die Zuweisung der Sicherheitsabstände übernommen werden
                WritePCDCommandsFromCSVFeature.SchreibeSuchlauf.SchreibeAssignmentForSL3(Cmd)

                ' Schreibt die Alignung für die notwendigen Vorausrichtungen
                SchreibeAusrichtenLangesRechteckloch(Cmd)

                '******************************Messung eines langen Rechtecklochs durch 4 Punkte******************************
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 36: Messung des Rechteckloches mit mind. 6 bis max. 8 Punkten auf vier Seiten gleichmäßig",
                                                                                     "verteilt, bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium",
                                                                                     "Bei 2 Punkten auf einer Seite – Antastung jeder im Abstand von 1 mm + Radius Tastkugel + Radius der",
                                                                                     "von der Lochkante, bei einem Punkt auf einer Seite – Antastung jeweils Mitte der Seite"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_36) ' Kommentar für Hauptachse ausgeben

                Select Case CSVFeature.EnumVWMP

                    Case ENUM_VWMP.VWMP_08
                        '*****************************************************************************
                        ' VWMP_08 Messung eines Rechtecklochs mit Schlitzmessung
                        ' Schreibt die MEssung des Schlitzes
                        Dim sNewSlotID As String = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.SLOT) ' nächste freie ID holen
                        WritePCDCommandsFromCSVFeature.SchreibeRechteckloch.SchreibeRechtecklochMeasFeature(Cmd, sNewSlotID)

                        ' Merken der MesSlot-ID
                        sMesSlotID = sNewSlotID

                    Case ENUM_VWMP.VWMP_09, ENUM_VWMP.VWMP_10
                        '*****************************************************************************
                        ' VWMP_09, VWMP_10 Messung Punkte
                        For Each clsVWHit As clsVWHit In CSVFeature.Hitpattern.VWLochMessung.GetFeatureHitsAtMeasureDepthFlipDependent
                            WritePCDCommandsFromCSVFeature.SchreibeVectorPoint.VektorPunktLochmessung(Cmd, clsVWHit)
                        Next
                End Select

                Cmd.Parent.InsertionPointAfter(Cmd)

            Catch ex As Exception
                MessageBox.Show(ex.Message, sMethod, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

            Return sMesSlotID
        End Function
#End Region

#Region "Private Function MessungRechtecklochKurzEK(ByRef cmd As PCDLRN.Command) As String"
        ''' <summary>
        ''' Messung eines Rechtecklochs mit 4 Punkten, nach MELLETOR-Econtact
        ''' </summary>
        ''' <param name="cmd"></param>
        ''' <returns></returns>
        ''' <remarks>
        ''' 
        ''' </remarks>
        Private Function MessungRechtecklochKurzEK(ByRef cmd As PCDLRN.Command) As String
            ' Needs four edge points: 0 and 1 on the long sides, 2 and 3 on the short sides. For
            ' each edge point the move between surface and feature hit is written twice, once
            ' before the surface hit and once before the cut hit. Returns String.Empty on every
            ' path. Symmetry point 5 and the short-side cut hits are handed on only through the
            ' lists on VWLochMessung.EK.
            Dim sMeasFeatureID As String
            Dim sMethod As String = String.Format("{0} - {1}", GetType(clsWriteRechteckloch).Name, System.Reflection.MethodBase.GetCurrentMethod().Name)

            sMeasFeatureID = String.Empty

            Try
                '******************************Messung eines kurzen Rechtecklochs durch 4 Punkte******************************

                Dim aEdgePoints As List(Of clsVWEdgePoint) = CSVFeature.Hitpattern.VWLochMessung.GetVWEdgePointsFlipDependent.ToList
                Dim clsVWEdgePoint1 As clsVWEdgePoint = aEdgePoints(0) ' Punkt auf erster langer Seite
                Dim clsVWEdgePoint3 As clsVWEdgePoint = aEdgePoints(1) ' Punkt auf zweiter langer Seite
                Dim clsVWEdgePoint1u2 As clsVWEdgePoint = aEdgePoints(2) ' Punkt auf erster kurzer Seite
                Dim clsVWEdgePoint1u4 As clsVWEdgePoint = aEdgePoints(3) ' Punkt auf zweiter kurzer Seite

                ' Erste lange Rechteckseite
                ' Messung eines Flächenreferenzpunktes (Punkt 16) in der Mitte der ersten langen Seite des Rechtecklochs, mit einem Abstand 2mm vom Soll-Lochrand
                clsVWEdgePoint1.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 40: Messung des ersten Flächenreferenzpunktes 2 mm vom Soll-Lochrand,",
                                                                                     "und in der Mitte der ersten langen Seite"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_40) ' Kommentar für Hauptachse ausgeben

                ' Setzen des Istpunktes 16 mit 2 mm Versatz zur Rechtecknut
                Dim clsVWHit16 As New clsVWHit(clsVWEdgePoint1.HitOnSurface.ToLocalCoordinates(cmd), clsVWEdgePoint1.HitOnSurfaceID)
                ' An ID already present on the edge point is kept. A fresh point ID is drawn only
                ' when that ID is Nothing or empty.
                If String.IsNullOrEmpty(clsVWHit16.ID) Then
                    clsVWHit16.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen
                End If

                ' Kontaktpunkt mit RMS-Kugel auf der Fläche antasten, in der Mitte der ersten langen Rechteckkante
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, clsVWHit16.VP, CSVFeature.ArmAssignment, clsVWHit16.ID)

                ' Verschiebung des aktuellen KS in den Istpunkt 16
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 41: Verschiebung des aktuellen KS in den Istpunkt 16"},
                        CSVFeature, ENUM_SCHRITT.SCHRITT_41) ' Kommentar für Hauptachse ausgeben

                ' Surface reference hits are shifted into with ALL_AXIS_MODE. Measured and
                ' constructed edge midpoints elsewhere in this class use POINT_MODE, matching the
                ' step texts that speak of the relevant plane axis.
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, CSVFeature, clsVWHit16, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.ALL_AXIS_MODE)

                ' Messung eines Beschnittpunktes (Punkt 17), in der Mitte der ersten langen Seite des Rechtecklochs
                ' bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium
                clsVWEdgePoint1.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 42: Messung des ersten Beschnittpunktes in der Lochung, bei einer Eintauchtiefe von 0,3 mm bei Stahl,",
                                                                                     "0,5 mm bei Aluminium und in der Mitte der ersten langen Seite"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_41) ' Kommentar für Hauptachse ausgeben

                ' Setzen des Istpunktes 17
                Dim clsVWHit17 As New clsVWHit(clsVWEdgePoint1.HitOnFeature.ToLocalCoordinates(cmd), clsVWEdgePoint1.HitOnFeatureID)
                If String.IsNullOrEmpty(clsVWHit17.ID) Then
                    clsVWHit17.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen
                End If

                ' Kontaktpunkt mit RMS-Kugel antasten, in der Mitte der ersten langen Rechteckkante
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, clsVWHit17.VP, CSVFeature.ArmAssignment, clsVWHit17.ID)

                ' zweite lange Rechteckseite
                ' Messung eines Flächenreferenzpunktes (Punkt 18) in der Mitte der zweiten langen Seite des Rechtecklochs, mit einem Abstand von 2 mm vom Soll-Lochrand
                clsVWEdgePoint3.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 43: Messung des zweiten Flächenreferenzpunktes 2 mm vom Soll-Lochrand",
                                                                                     "und in der Mitte der zweiten langen Seite"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_43) ' Kommentar für Hauptachse ausgeben

                ' Setzen des Istpunktes 18 mit 2 mm Versatz zur Rechtecknut
                Dim clsVWHit18 As New clsVWHit(clsVWEdgePoint3.HitOnSurface.ToLocalCoordinates(cmd), clsVWEdgePoint3.HitOnSurfaceID)
                If String.IsNullOrEmpty(clsVWHit18.ID) Then
                    clsVWHit18.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen
                End If

                ' Kontaktpunkt mit RMS-Kugel auf der Fläche antasten, in der Mitte der zweiten langen Rechteckkante
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, clsVWHit18.VP, CSVFeature.ArmAssignment, clsVWHit18.ID)

                ' Verschiebung des aktuellen KS in den Istpunkt 18
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 44: Verschiebung des aktuellen KS in den Istpunkt 18"},
                        CSVFeature, ENUM_SCHRITT.SCHRITT_44) ' Kommentar für Hauptachse ausgeben

                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, CSVFeature, clsVWHit18, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.ALL_AXIS_MODE)


                ' Messung eines Beschnittpunktes (Punkt 19), in der Mitte der zweiten langen Seite des Rechtecklochs
                ' bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium
                clsVWEdgePoint3.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 45: Messung des zweiten Beschnittpunktes in der Lochung, bei einer Eintauchtiefe von 0,3 mm bei Stahl,",
                                                                                     "0,5 mm bei Aluminium und in der Mitte der zweiten langen Seite"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_45) ' Kommentar für Hauptachse ausgeben

                ' Setzen des Istpunktes 19
                Dim clsVWHit19 As New clsVWHit(clsVWEdgePoint3.HitOnFeature.ToLocalCoordinates(cmd), clsVWEdgePoint3.HitOnFeatureID)
                If String.IsNullOrEmpty(clsVWHit19.ID) Then
                    clsVWHit19.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen
                End If

                ' Kontaktpunkt mit RMS-Kugel antasten, in der Mitte der zweiten langen Rechteckkante
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, clsVWHit19.VP, CSVFeature.ArmAssignment, clsVWHit19.ID)

                ' Erzeugung Symmetriepunkt 5 aus den Istpunkten 17 und 19
                Dim SymmPoint5 As New Point(0.5 * (clsVWEdgePoint1.HitOnFeature.Point + clsVWEdgePoint3.HitOnFeature.Point)) ' Punkt in Mitte zwischen Punkt 17 und Punkt 19
                ' Symmetry point 5 is averaged from the HitOnFeature points as stored on the edge
                ' points, before any local conversion. It is converted only when the midpoint
                ' command is written. Example: (0, 3, 0) and (0, -5, 0) give (0, -1, 0).
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Erzeugung Symmetriepunkt 5 aus den Istpunkten 17 und"},
                        CSVFeature, ENUM_SCHRITT.SCHRITT_45) ' Kommentar für Hauptachse ausgeben
                Dim sSymmPointID5 As String = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen

                ' Symmetriepunkt 5 erzeugen
                ClsSharedSchreibeFeature.CONST_MID_POINT(cmd, SymmPoint5.ToLocalCoordinates(cmd), CSVFeature.Vector.ToLocalCoordinates(cmd), clsVWHit17.ID, clsVWHit19.ID, sSymmPointID5, CSVFeature.ArmAssignment)

                ' Schreibt eine Translation in Richtung der relevanten Ebenenachse, basierend auf CommandPoint.ID
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Verschiebung des aktuellen KS in den Symmetriepunkt 5 in Richtung der relevanten Ebenenachse"},
                        CSVFeature, ENUM_SCHRITT.SCHRITT_45) ' Kommentar für Hauptachse ausgeben
                Dim clsVWHitPoint5 As New clsVWHit(SymmPoint5, clsVWEdgePoint3.HitOnFeature.Vector, sSymmPointID5)

                WritePCDCommandsFromCSVFeature.SchreibeAusrichtung.TransAlignVWHitRelevanteAchse(cmd, clsVWHitPoint5)
                ' RLKSymmetriePunktList is only appended to here, so writing the same feature
                ' twice adds the ID twice.
                CSVFeature.Hitpattern.VWLochMessung.EK.RLKSymmetriePunktList.Add(clsVWHitPoint5.ID)

                ' kurze Rechteckseite
                ' Messung eines Flächenreferenzpunktes (Punkt 20) in der Mitte der ersten kurzen Seite des Rechtecklochs, mit einem Abstand 2mm vom Soll-Lochrand
                clsVWEdgePoint1u2.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 46: Messung des dritten Flächenreferenzpunktes, in der Mitte der ersten kurzen Seite des",
                                                                                     "Rechteckloches und mit einem Abstand von 2 mm zum Soll-Lochrand"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_46) ' Kommentar für Hauptachse ausgeben

                ' Setzen des Istpunktes 20 mit 2 mm Versatz zur Rechtecknut
                Dim clsVWHit20 As New clsVWHit(clsVWEdgePoint1u2.HitOnSurface.ToLocalCoordinates(cmd), clsVWEdgePoint1u2.HitOnSurfaceID)
                If String.IsNullOrEmpty(clsVWHit20.ID) Then
                    clsVWHit20.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen
                End If

                ' Kontaktpunkt mit RMS-Kugel auf der Fläche antasten, in der Mitte der ersten kurzen Rechtecksseite
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, clsVWHit20.VP, CSVFeature.ArmAssignment, clsVWHit20.ID)

                ' Verschiebung des aktuellen KS in den Istpunkt 20
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 47: Verschiebung des aktuellen KS in den Istpunkt 20"},
                        CSVFeature, ENUM_SCHRITT.SCHRITT_47) ' Kommentar für Hauptachse ausgeben

                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, CSVFeature, clsVWHit20, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.ALL_AXIS_MODE)

                ' Messung eines Beschnittpunktes (Punkt 21), in der Mitte der ersten kurzen Seite des Rechtecklochs, bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium
                clsVWEdgePoint1u2.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 48: Messung des dritten Beschnittpunktes in der Lochung, in der Mitte der ersten kurzen Seite",
                                                                                     "des Rechteckloches und bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_48) ' Kommentar für Hauptachse ausgeben

                ' Setzen des Istpunktes 21 an Messtiefe
                Dim clsVWHit21 As New clsVWHit(clsVWEdgePoint1u2.HitOnFeature.ToLocalCoordinates(cmd), clsVWEdgePoint1u2.HitOnFeatureID)
                If String.IsNullOrEmpty(clsVWHit21.ID) Then
                    clsVWHit21.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen
                End If

                ' Kontaktpunkt mit RMS-Kugel antasten, in der Mitte der ersten kurzen Rechteckkante
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, clsVWHit21.VP, CSVFeature.ArmAssignment, clsVWHit21.ID)


                ' Speichern der Hits zur Berechnung von lageebene
                CSVFeature.Hitpattern.VWLochMessung.EK.RLKFeatureHitsAufKurzerSeiteList.Add(clsVWHit21.ID)

                ' Messung eines Flächenreferenzpunktes (Punkt 22) in der Mitte der zweiten kurzen Seite des Rechtecklochs, mit einem Abstand 2mm vom Soll-Lochrand
                clsVWEdgePoint1u4.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 52: Messung des fünften Flächenreferenzpunktes, in der Mitte der zweiten kurzen Seite des",
                                                                                     "Rechteckloches und mit einem Abstand von 2 mm zum Soll-Lochrand"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_52) ' Kommentar für Hauptachse ausgeben

                ' Setzen des Istpunktes 22 mit 2 mm Versatz zur Rechtecknut
                Dim clsVWHit22 As New clsVWHit(clsVWEdgePoint1u4.HitOnSurface.ToLocalCoordinates(cmd), clsVWEdgePoint1u4.HitOnSurfaceID)
                If String.IsNullOrEmpty(clsVWHit22.ID) Then
                    clsVWHit22.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen
                End If

                ' Kontaktpunkt mit RMS-Kugel auf der Fläche antasten, in der Mitte der zweiten kurzen Rechteckkante
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, clsVWHit22.VP, CSVFeature.ArmAssignment, clsVWHit22.ID)

                ' Verschiebung des aktuellen KS in den Istpunkt 22
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 53: Verschiebung des aktuellen KS in den Istpunkt 24"},
                        CSVFeature, ENUM_SCHRITT.SCHRITT_53) ' Kommentar für Hauptachse ausgeben

                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, CSVFeature, clsVWHit22, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.ALL_AXIS_MODE)

                ' Messung eines Beschnittpunktes (Punkt 23), in der Mitte der zweiten kurzen Seite des Rechtecklochs, bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium
                clsVWEdgePoint1u4.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 54: Messung des fünften Beschnittpunktes in der Lochung, in der Mitte der zweiten kurzen Seite des",
                                                                                     "Rechteckloches und bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_54) ' Kommentar für Hauptachse ausgeben

                ' Setzen des Istpunktes 23 an Messtiefe
                Dim clsVWHit23 As New clsVWHit(clsVWEdgePoint1u4.HitOnFeature.ToLocalCoordinates(cmd), clsVWEdgePoint1u4.HitOnFeatureID)
                If String.IsNullOrEmpty(clsVWHit23.ID) Then
                    clsVWHit23.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen
                End If

                ' Kontaktpunkt mit RMS-Kugel antasten, in der Mitte der zweiten kurzen Rechteckkante
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, clsVWHit23.VP, CSVFeature.ArmAssignment, clsVWHit23.ID)

                ' Speichern der Hits zur Berechnung von lageebene
                CSVFeature.Hitpattern.VWLochMessung.EK.RLKFeatureHitsAufKurzerSeiteList.Add(clsVWHit23.ID)

            Catch ex As Exception
                MessageBox.Show(ex.Message, sMethod, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

            Return sMeasFeatureID
        End Function
#End Region

#Region "Private Function MessungRechtecklochLangEK(ByRef cmd As PCDLRN.Command) As String"
        ''' <summary>
        ''' Messung eines Langen Rechtecklochs mit mehreren Punkten nach MELLETOR-Econtact
        ''' </summary>
        ''' <param name="cmd">
        ''' 
        ''' </param>
        ''' <returns></returns>
        ''' <remarks>
        ''' 
        ''' </remarks>
        Private Function MessungRechtecklochLangEK(ByRef cmd As PCDLRN.Command) As String
            ' Writes the SL3 assignment, the EK pre-alignment block and then six surface/cut hit
            ' pairs. Each surface hit is followed by an all-axis shift into it before the cut hit
            ' of the same edge point is probed. Returns String.Empty on every path. The cut hit
            ' IDs leave this method only through the lists on VWLochMessung.EK.
            Dim sMeasFeatureID As String
            Dim sMethod As String = String.Format("{0} - {1}", GetType(clsWriteRechteckloch).Name, System.Reflection.MethodBase.GetCurrentMethod().Name)


            sMeasFeatureID = String.Empty

            Try
                ' Schreibt die Zuweisung der Sicherheitsabstände übernommen werden
                WritePCDCommandsFromCSVFeature.SchreibeSuchlauf.SchreibeAssignmentForSL3(cmd)

                ' Schreibt die Alignung für die notwendigen Vorausrichtungen
                SchreibeAusrichtenLangesRechtecklochEK(cmd)


                ' List entries 0 to 5 are read below. With fewer than six entries the indexing
                ' throws, and the SL3 assignment and the alignment block written above remain in
                ' the program.
                Dim aEdgePoints As List(Of clsVWEdgePoint) = CSVFeature.Hitpattern.VWLochMessung.GetVWEdgePointsFlipDependent.ToList
                Dim clsVWEdgePoint1 As clsVWEdgePoint = aEdgePoints(0) ' 1. Punkt
                Dim clsVWEdgePoint1u2 As clsVWEdgePoint = aEdgePoints(1) ' 2. Punkt
                Dim clsVWEdgePoint3 As clsVWEdgePoint = aEdgePoints(2) ' 3. Punkt
                Dim clsVWEdgePoint1u4 As clsVWEdgePoint = aEdgePoints(3) ' 4. Punkt
                ' Entries 5 and 4 are taken in swapped order. Entry 5 is probed fifth, at the
                ' middle of the second short side (points 24 and 25), and entry 4 last (points 26
                ' and 27).
                Dim clsVWEdgePoint5 As clsVWEdgePoint = aEdgePoints(5)  ' 6. Punkt der Liste
                Dim clsVWEdgePoint1u6 As clsVWEdgePoint = aEdgePoints(4) ' 5. Punkt der Liste

                ' messen Punkt Istpunkt 16
                ' Messung eines Flächenreferenzpunktes (Punkt 16) 2 mm vom Soll-Lochrand
                ' und im Abstand von 1 mm + Radius Tastkugel + Radius der Verrundung  der ersten kurzen Seite des Rechtecklochs
                clsVWEdgePoint1.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 40: Messung des ersten Flächenreferenzpunktes 2 mm vom Soll-Lochrand und im Abstand",
                                                                                     "von 1 mm + Radius Tastkugel + Radius der Verrundung von der ersten kurzen Seite des Rechteckloches"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_40) ' Kommentar für Hauptachse ausgeben

                ' Setzen des Istpunktes 16 mit 2 mm Versatz zur Rechtecknut
                Dim clsVWHit16 As New clsVWHit(clsVWEdgePoint1.HitOnSurface.ToLocalCoordinates(cmd), clsVWEdgePoint1.HitOnSurfaceID)
                If String.IsNullOrEmpty(clsVWHit16.ID) Then
                    clsVWHit16.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen
                End If

                ' Kontaktpunkt mit RMS-Kugel auf der Fläche antasten
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, clsVWHit16.VP, CSVFeature.ArmAssignment, clsVWHit16.ID)

                ' Verschiebung des aktuellen Koordinatensystems in den Istpunkt 16
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 41: Verschiebung des aktuellen KS in den Istpunkt 16"},
                        CSVFeature, ENUM_SCHRITT.SCHRITT_41) ' Kommentar für Hauptachse ausgeben
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, CSVFeature, clsVWHit16, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.ALL_AXIS_MODE)


                ' Messung eines Beschnittpunktes (Punkt 17)
                ' bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium
                clsVWEdgePoint1.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 42: Messung des ersten Beschnittpunktes in der Lochung, bei einer Eintauchtiefe von 0,3 mm bei Stahl,",
                                                                                     "0,5 mm bei Aluminium und im Abstand von 1 mm + Radius Tastkugel + Radius der Verrundung",
                                                                                     "von der ersten kurzen Seite des Rechteckloches"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_41) ' Kommentar für Hauptachse ausgeben

                ' Setzen des Istpunktes 17
                Dim clsVWHit17 As New clsVWHit(clsVWEdgePoint1.HitOnFeature.ToLocalCoordinates(cmd), clsVWEdgePoint1.HitOnFeatureID)
                If String.IsNullOrEmpty(clsVWHit17.ID) Then
                    clsVWHit17.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen
                End If

                ' Kontaktpunkt mit RMS-Kugel antasten
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, clsVWHit17.VP, CSVFeature.ArmAssignment, clsVWHit17.ID)

                ' Antasten P18
                ' Messung eines Flächenreferenzpunktes (Punkt 18) 2 mm vom Soll-Lochrand
                clsVWEdgePoint1u2.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 43: Messung des zweiten Flächenreferenzpunktes 2 mm vom Soll-Lochrand und im Abstand",
                                                                                     "von 1 mm + Radius Tastkugel + Radius der Verrundung von der ersten kurzen Seite des Rechteckloches"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_43) ' Kommentar für Hauptachse ausgeben

                ' Setzen des Istpunktes 18 mit 2 mm Versatz zur Rechtecknut
                Dim clsVWHit18 As New clsVWHit(clsVWEdgePoint1u2.HitOnSurface.ToLocalCoordinates(cmd), clsVWEdgePoint1u2.HitOnSurfaceID)
                If String.IsNullOrEmpty(clsVWHit18.ID) Then
                    clsVWHit18.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen
                End If

                ' Kontaktpunkt mit RMS-Kugel auf der Fläche antasten
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, clsVWHit18.VP, CSVFeature.ArmAssignment, clsVWHit18.ID)

                ' Verschiebung des aktuellen KS in den Istpunkt 18
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 44: Verschiebung des aktuellen KS in den Istpunkt 18"},
                        CSVFeature, ENUM_SCHRITT.SCHRITT_44) ' Kommentar für Hauptachse ausgeben
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, CSVFeature, clsVWHit18, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.ALL_AXIS_MODE)


                ' Messung eines Beschnittpunktes (Punkt 19)
                ' bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium
                clsVWEdgePoint1u2.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 45: Messung des zweiten Beschnittpunktes in der Lochung, bei einer Eintauchtiefe von 0,3 mm bei Stahl,",
                                                                                     "0,5 mm bei Aluminium und im Abstand von 1 mm + Radius Tastkugel + Radius der Verrundung",
                                                                                     "von der ersten kurzen Seite des Rechteckloches"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_45) ' Kommentar für Hauptachse ausgeben

                ' Setzen des Istpunktes 19
                Dim clsVWHit19 As New clsVWHit(clsVWEdgePoint1u2.HitOnFeature.ToLocalCoordinates(cmd), clsVWEdgePoint1u2.HitOnFeatureID)
                If String.IsNullOrEmpty(clsVWHit19.ID) Then
                    clsVWHit19.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen
                End If

                ' Kontaktpunkt mit RMS-Kugel antasten
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, clsVWHit19.VP, CSVFeature.ArmAssignment, clsVWHit19.ID)


                ' Messung eines Flächenreferenzpunktes (Punkt 20) 2 mm vom Soll-Lochrand
                ' und in der Mitte der ersten kurzen Seite des Rechtecklochs
                clsVWEdgePoint3.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 46: Messung des dritten Flächenreferenzpunktes, in der Mitte der ersten kurzen Seite des",
                                                                                     "Rechteckloches und mit einem Abstand von 2 mm zum Soll-Lochrand"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_46) ' Kommentar für Hauptachse ausgeben

                ' Setzen des Istpunktes 20 mit 2 mm Versatz zur Rechtecknut 
                Dim clsVWHit20 As New clsVWHit(clsVWEdgePoint3.HitOnSurface.ToLocalCoordinates(cmd), clsVWEdgePoint3.HitOnSurfaceID)
                If String.IsNullOrEmpty(clsVWHit20.ID) Then
                    clsVWHit20.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen
                End If

                ' Kontaktpunkt mit RMS-Kugel auf der Fläche antasten
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, clsVWHit20.VP, CSVFeature.ArmAssignment, clsVWHit20.ID)
                ' Verschiebung des aktuellen KS in den Istpunkt 20
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 47: Verschiebung des aktuellen KS in den Istpunkt 20"},
                        CSVFeature, ENUM_SCHRITT.SCHRITT_47) ' Kommentar für Hauptachse ausgeben

                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, CSVFeature, clsVWHit20, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.ALL_AXIS_MODE)


                ' Messung eines Beschnittpunktes (Punkt 21), in der Mitte der ersten kurzen Seite des Rechtecklochs
                ' bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium
                clsVWEdgePoint3.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 48: Messung des dritten Beschnittpunktes in der Lochung, in der Mitte der ersten kurzen Seite",
                                                                                     "des Rechteckloches und bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_48) ' Kommentar für Hauptachse ausgeben

                ' Setzen des Istpunktes 21 an Messtiefe
                Dim clsVWHit21 As New clsVWHit(clsVWEdgePoint3.HitOnFeature.ToLocalCoordinates(cmd), clsVWEdgePoint3.HitOnFeatureID)
                If String.IsNullOrEmpty(clsVWHit21.ID) Then
                    clsVWHit21.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen
                End If

                ' Kontaktpunkt mit RMS-Kugel antasten
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, clsVWHit21.VP, CSVFeature.ArmAssignment, clsVWHit21.ID)


                ' Speichern der Hits zur Berechnung von lageebene
                CSVFeature.Hitpattern.VWLochMessung.EK.RLKFeatureHitsAufKurzerSeiteList.Add(clsVWHit21.ID)


                ' Messung eines Flächenreferenzpunktes (Punkt 22), mit einem Abstand 2mm vom Soll-Lochrand
                clsVWEdgePoint1u4.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 49: Messung des vierten Flächenreferenzpunktes, im Abstand von 1 mm + Radius Tastkugel + Radius de",
                                                                                     " Verrundungvon der zweiten kurzen Seite des Rechteckloches und 2 mm vom Soll-Lochrand"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_49) ' Kommentar für Hauptachse ausgeben

                ' Setzen des Istpunktes 22 mit 2 mm Versatz zur Rechtecknut
                Dim clsVWHit22 As New clsVWHit(clsVWEdgePoint1u4.HitOnSurface.ToLocalCoordinates(cmd), clsVWEdgePoint1u4.HitOnSurfaceID)
                If String.IsNullOrEmpty(clsVWHit22.ID) Then
                    clsVWHit22.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen
                End If

                ' Kontaktpunkt mit RMS-Kugel auf der Fläche antasten
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, clsVWHit22.VP, CSVFeature.ArmAssignment, clsVWHit22.ID)

                ' Verschiebung des aktuellen KS in den Istpunkt 22
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 50: Verschiebung des aktuellen KS in den Istpunkt 22"},
                        CSVFeature, ENUM_SCHRITT.SCHRITT_50) ' Kommentar für Hauptachse ausgeben

                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, CSVFeature, clsVWHit22, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.ALL_AXIS_MODE)


                ' Messung eines Beschnittpunktes (Punkt 23), bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium
                clsVWEdgePoint1u4.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 51: Messung des vierten Beschnittpunktes in der Lochung, im Abstand von 1 mm + Radius Tastkugel",
                                                                                     "+ Radius der Verrundung von der zweiten kurzen Seite des Rechteckloches und bei einer Eintauchtiefe von", "0,3 mm bei Stahl, 0,5 mm bei Aluminium"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_51) ' Kommentar für Hauptachse ausgeben

                ' Setzen des Istpunktes 23 an Messtiefe
                Dim clsVWHit23 As New clsVWHit(clsVWEdgePoint1u4.HitOnFeature.ToLocalCoordinates(cmd), clsVWEdgePoint1u4.HitOnFeatureID)
                If String.IsNullOrEmpty(clsVWHit23.ID) Then
                    clsVWHit23.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen
                End If

                ' Kontaktpunkt mit RMS-Kugel antasten
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, clsVWHit23.VP, CSVFeature.ArmAssignment, clsVWHit23.ID)

                ' Speichern der Hits zur Berechnung von lageebene
                CSVFeature.Hitpattern.VWLochMessung.EK.RLKFeatureHitsAufKurzerSeiteList.Add(clsVWHit23.ID)


                ' Messung eines Flächenreferenzpunktes P24 2 mm vom Soll-Lochrand
                ' in der Mitte der zweiten kurzen Seite des Rechtecklochs
                clsVWEdgePoint5.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 52: Messung des fünften Flächenreferenzpunktes, in der Mitte der zweiten kurzen Seite des",
                                                                                     "Rechteckloches und mit einem Abstand von 2 mm zum Soll-Lochrand"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_52) ' Kommentar für Hauptachse ausgeben

                ' Setzen des Istpunktes 24 mit 2 mm Versatz zur Rechtecknut
                Dim clsVWHit24 As New clsVWHit(clsVWEdgePoint5.HitOnSurface.ToLocalCoordinates(cmd), clsVWEdgePoint5.HitOnSurfaceID)
                If String.IsNullOrEmpty(clsVWHit24.ID) Then
                    clsVWHit24.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen
                End If

                ' Kontaktpunkt mit RMS-Kugel auf der Fläche antasten
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, clsVWHit24.VP, CSVFeature.ArmAssignment, clsVWHit24.ID)

                ' Verschiebung des aktuellen KS in den Istpunkt 24
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 53: Verschiebung des aktuellen KS in den Istpunkt 24"},
                        CSVFeature, ENUM_SCHRITT.SCHRITT_53) ' Kommentar für Hauptachse ausgeben

                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, CSVFeature, clsVWHit24, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.ALL_AXIS_MODE)

                ' Messung eines Beschnittpunktes in der Mitte der zweiten kurzen Seite des Rechtecklochs, bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium
                clsVWEdgePoint5.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 54: Messung des fünften Beschnittpunktes in der Lochung, in der Mitte der zweiten kurzen Seite des",
                                                                                     "Rechteckloches und bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_54) ' Kommentar für Hauptachse ausgeben

                ' Setzen des Istpunktes 25
                Dim clsVWHit31 As New clsVWHit(clsVWEdgePoint5.HitOnFeature.ToLocalCoordinates(cmd), clsVWEdgePoint5.HitOnFeatureID)
                If String.IsNullOrEmpty(clsVWHit31.ID) Then
                    clsVWHit31.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen
                End If

                ' Kontaktpunkt mit RMS-Kugel antasten
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, clsVWHit31.VP, CSVFeature.ArmAssignment, clsVWHit31.ID)

                ' Speichern der Hits zur Berechnung von lageebene
                CSVFeature.Hitpattern.VWLochMessung.EK.RLKFeatureHitsAufKurzerSeiteList.Add(clsVWHit31.ID)


                ' Messung eines Flächenreferenzpunktes P26 2 mm vom Soll-Lochrand
                ' und im Abstand von 1 mm + Radius Tastkugel + Radius der Verrundung
                ' von der zweiten kurzen Seite des Rechtecklochs
                clsVWEdgePoint1u6.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 55: Messung des sechsten Flächenreferenzpunktes, im Abstand von 1 mm + Radius Tastkugel + Radius der",
                                                                                     "Verrundung von der zweiten kurzen Seite des Rechteckloches und 2 mm vom Soll-Lochrand"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_55) ' Kommentar für Hauptachse ausgeben

                ' Setzen des Istpunktes 26 mit 2 mm Versatz zur Rechtecknut
                Dim clsVWHit26 As New clsVWHit(clsVWEdgePoint1u6.HitOnSurface.ToLocalCoordinates(cmd), clsVWEdgePoint1u6.HitOnSurfaceID)
                If String.IsNullOrEmpty(clsVWHit26.ID) Then
                    clsVWHit26.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen
                End If

                ' Kontaktpunkt mit RMS-Kugel auf der Fläche antasten
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, clsVWHit26.VP, CSVFeature.ArmAssignment, clsVWHit26.ID)

                ' Verschiebung des aktuellen KS in den Istpunkt 26
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 56: Verschiebung des aktuellen KS in den Istpunkt 26"},
                        CSVFeature, ENUM_SCHRITT.SCHRITT_56) ' Kommentar für Hauptachse ausgeben

                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, CSVFeature, clsVWHit26, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.ALL_AXIS_MODE)

                ' Messung eines Beschnittpunktes (Punkt 27), bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium
                clsVWEdgePoint1u6.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 57: Messung des sechsten Beschnittpunktes in der Lochung, im Abstand von 1 mm + Radius Tastkugel",
                                                                                     "+ Radius der Verrundung von der zweiten kurzen Seite des Rechteckloches und bei einer Eintauchtiefe von",
                                                                                     " 0,3 mm bei Stahl, 0,5 mm bei Aluminium"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_57) ' Kommentar für Hauptachse ausgeben

                ' Setzen des Istpunktes 27 an Messtiefe
                Dim clsVWHit27 As New clsVWHit(clsVWEdgePoint1u6.HitOnFeature.ToLocalCoordinates(cmd), clsVWEdgePoint1u6.HitOnFeatureID)
                If String.IsNullOrEmpty(clsVWHit27.ID) Then
                    clsVWHit27.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen
                End If

                ' Kontaktpunkt mit RMS-Kugel antasten
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, clsVWHit27.VP, CSVFeature.ArmAssignment, clsVWHit27.ID)

                ' Speichern der Hits zur Berechnung von lageebene
                CSVFeature.Hitpattern.VWLochMessung.EK.RLKFeatureHitsAufKurzerSeiteList.Add(clsVWHit27.ID)


                ' Aufnehmen der Punkte für die Berechnung der Lageebene
                CSVFeature.Hitpattern.VWLochMessung.EK.RLKFeatureHitsFürBerechnung.Add(clsVWHit19.ID)
                ' Together with clsVWHit19 on the line above, the six cut hits go in the order 19,
                ' 23, 27, 31, 17, 21, not in probing order. Hits 21, 23, 27 and 31 were already
                ' added to RLKFeatureHitsAufKurzerSeiteList, so their IDs appear in both lists.
                CSVFeature.Hitpattern.VWLochMessung.EK.RLKFeatureHitsFürBerechnung.Add(clsVWHit23.ID)
                CSVFeature.Hitpattern.VWLochMessung.EK.RLKFeatureHitsFürBerechnung.Add(clsVWHit27.ID)
                CSVFeature.Hitpattern.VWLochMessung.EK.RLKFeatureHitsFürBerechnung.Add(clsVWHit31.ID)
                CSVFeature.Hitpattern.VWLochMessung.EK.RLKFeatureHitsFürBerechnung.Add(clsVWHit17.ID)
                CSVFeature.Hitpattern.VWLochMessung.EK.RLKFeatureHitsFürBerechnung.Add(clsVWHit21.ID)


            Catch ex As Exception
                MessageBox.Show(ex.Message, sMethod, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

            Return sMeasFeatureID
        End Function
#End Region

#Region "Function SchreibeAusrichtenLangesRechteckloch(ByRef Cmd As Command) As Command"
        ''' <summary>
        ''' Writes the pre-alignment of a long slot as a BSCHS / BEFO2D bracket.
        ''' GetAlignHitsFlipDependent must hold at least four hits. Hits 0 and 1 give the line the
        ''' plane axis is turned onto. Hits 2 and 3 give symmetry point 4, into which the system is
        ''' shifted. With fewer hits the indexing throws after the bracket is already written, the
        ''' Catch shows the message, the function returns Nothing, and the commands written so far
        ''' stay in the program.
        ''' </summary>
        Private Function SchreibeAusrichtenLangesRechteckloch(ByRef Cmd As Command) As Command
            Dim sMethod As String = String.Format("{0} - {1}", GetType(clsWriteRechteckloch).Name, System.Reflection.MethodBase.GetCurrentMethod().Name)

            Dim clsUID1 As ClsUID
            Dim clsUID2 As ClsUID

            SchreibeAusrichtenLangesRechteckloch = Nothing

            Try
                Dim Cmds As Commands = Cmd.Parent
                ' Soll vor Ausrichtung eine Ebene gemessen werden, so wird das aktuelle Resultat als aktuelles Alignment verwendet
                Cmds.InsertionPointAfter(Cmd)
                ' Cmd is ByRef, so from here on the caller's variable refers to the newly added
                ' commands, not to the command that was passed in.
                Cmd = Cmds.Add(OBTYPE.BSCHS, True)
                ' SL3 first gets the literal 1. Once the BEFO2D command exists, this same command
                ' is found again by its UID and the field is given the expression SL3==1.
                Cmd.PutText("1", ENUM_FIELD_TYPES.FLDT_SL3, 0)
                Cmd.Marked = True
                ' Alle Achsen auf 0 setzen
                Schreibe_DMISLikeToPP.Sub_AssignArm(Cmd, CSVFeature.ArmAssignment, False)
                Cmd.PutText("3", ENUM_FIELD_TYPES.FLDT_BSCH_TYP, 0)
                ' positionieren auf das Schlusssuchlaufkommando, das für die spätere Positionierung des PPC 'mittels Positionieren aufs nächste Kommando' notwendig ist 
                clsUID1 = New ClsUID(Cmd)

                ' The BEFO2D command is added directly behind the BSCHS command first. The code
                ' then goes back behind the BSCHS command through clsUID1, so every hit, line and
                ' alignment written afterwards lands between the two. ClsUID is used because Cmd
                ' is reassigned by each Add and cannot serve as a bookmark.
                Cmds.InsertionPointAfter(Cmd)
                Cmd = Cmds.Add(OBTYPE.BEFO2D, True)
                ' Alle Achsen auf 0 setzen
                Schreibe_DMISLikeToPP.Sub_AssignArm(Cmd, CSVFeature.ArmAssignment, False)
                Cmd.Marked = True
                Cmd.PutText("3", ENUM_FIELD_TYPES.FLDT_BSCH_TYP, 0)

                ' Merken der UID des Ausrichtens
                clsUID2 = New ClsUID(Cmd)

                ' positionieren auf das Schlusssuchlaufkommando, das für die spätere Positionierung des PPC 'mittels Positionieren aufs nächste Kommando' notwendig ist 
                Cmd = clsUID1.FindCommandAndPositionCursorBehindIt()

                ' Auswertung des Cmd.TYPEs entsprechend der  Situation für den Fanuc
                Cmd.SetExpression("SL3==1", ENUM_FIELD_TYPES.FLDT_SL3, 0)

                Cmds.InsertionPointAfter(Cmd)

                ' Messung eines Beschnittpunktes (Punkt 8) bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 26: Messung eines Beschnittpunktes in der Lochung, im Abstand von 1 mm + Radius Tastkugel Radius der",
                                                                                     "Verrundung von der ersten kurzen Seite des Rechteckloches und bei einer Eintauchtiefe von 0,3 mm bei Stahl,",
                                                                                     "0,5 mm bei Aluminium"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_26) ' Kommentar für Hauptachse ausgeben

                ' GetAlignHitsFlipDependent must hold at least four hits. Hits 0 and 1 give the
                ' line, and hits 2 and 3 give symmetry point 4.
                Dim cFeatureAlignHits As clsVWHits = CSVFeature.Hitpattern.VWLochMessung.GetAlignHitsFlipDependent
                Dim cFeatureHits As clsVWHits = CSVFeature.Hitpattern.VWLochMessung.GetFeatureHitsAtMeasureDepthFlipDependent
                Dim clsVWHitP8 As New clsVWHit
                clsVWHitP8.VP = cFeatureAlignHits(0).VP.ToLocalCoordinates(Cmd)
                clsVWHitP8.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen

                ' Kontaktpunkt mit RMS-Kugel in Oberflächennormale antasten
                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, clsVWHitP8.VP, CSVFeature.ArmAssignment, clsVWHitP8.ID)

                ' Messung eines Beschnittpunktes (Punkt 9) bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 27: Messung eines Beschnittpunktes in der Lochung, im Abstand von 1 mm + Radius Tastkugel + Radius der",
                                                                                     "Verrundung von der zweiten kurzen Seite des Rechteckloches und bei einer Eintauchtiefe von 0,3 mm bei Stahl,",
                                                                                     "0,5 mm bei Aluminium"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_27) ' Kommentar für Hauptachse ausgeben

                Dim clsVWHitP9 As New clsVWHit
                clsVWHitP9.VP = cFeatureAlignHits(1).VP.ToLocalCoordinates(Cmd)
                clsVWHitP9.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen

                ' Kontaktpunkt mit RMS-Kugel in Oberflächennormale antasten
                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, clsVWHitP9.VP, CSVFeature.ArmAssignment, clsVWHitP9.ID)

                ' Erzeugung Gerade aus den Beschnittpunkten 8 und 9
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 28: Erzeugung einer Linie aus den Beschnittpunkten Istpunkt 8 und Istpunkt 9"},
                        CSVFeature, ENUM_SCHRITT.SCHRITT_28) ' Kommentar für Hauptachse ausgeben
                ' The line runs through cut points 8 and 9 only. The alignment call below turns
                ' the plane axis onto it.
                Dim CommandLine As Command = WritePCDCommandsFromCSVFeature.SchreibeConstGerade.BestFitLine(Cmd, {clsVWHitP8.ID, clsVWHitP9.ID}.ToList)

                ' Ausrichtung der Ebenenachse des aktuellen KS am Line-Command ausrichten
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 29: Ausrichtung einer Ebenenachse des aktuellen KS an Istlinie 2",
                                                                                     "Schritt 30: Verschiebung des aktuellen KS in die Istlinie 2 in Richtung der relevanten Koordinatenachse"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_30) 'Kommentar für relevanten Ebenenachse
                WritePCDCommandsFromCSVFeature.SchreibeAusrichtung.EindrehenDerNebenachseAufLineCommand(CommandLine, Cmd, NS_WritePCDCommandsFromOPR.ClsWriteAlignment.ENUM_LINEOffSETMODE.DISTANCE_TO_FEATURE_CENTER)

                ' Messung eines Beschnittpunktes (Punkt 10) in der Mitte der ersten kurzen Seite des Rechtecklochs
                ' bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 31: Messung eines Beschnittpunktes in der Lochung, in der Mitte der ersten kurzen Seite des",
                                                                                     "Rechteckloches und bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_31) ' Kommentar für Hauptachse ausgeben

                Dim clsVWHitP10 As New clsVWHit
                clsVWHitP10.VP = cFeatureAlignHits(2).VP.ToLocalCoordinates(Cmd)
                clsVWHitP10.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen

                ' Kontaktpunkt mit RMS-Kugel in Lochmitte antasten
                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, clsVWHitP10.VP, CSVFeature.ArmAssignment, clsVWHitP10.ID)

                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 32: Verschiebung des aktuellen KS in den Istpunkt 10 in Richtung der relevanten Ebenenachse"},
                            CSVFeature, ENUM_SCHRITT.SCHRITT_32) ' Kommentar für Hauptachse ausgeben
                ' Ausrichten in Richtung der ausgerichteten Normalen
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(Cmd, CSVFeature, clsVWHitP10, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.POINT_MODE)

                ' Messung eines Beschnittpunktes (Punkt 11) in der Mitte der zweiten kurzen Seite des Rechtecklochs, bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 33: Messung eines Beschnittpunktes in der Lochung, in der Mitte der zweiten kurzen Seite des",
                                                                                     "Rechteckloches und bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_33) ' Kommentar für Hauptachse ausgeben

                Dim clsVWHitP11 As New clsVWHit
                clsVWHitP11.VP = cFeatureAlignHits(3).VP.ToLocalCoordinates(Cmd)
                clsVWHitP11.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen

                ' Kontaktpunkt mit RMS-Kugel in Lochmitte antasten
                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, clsVWHitP11.VP, CSVFeature.ArmAssignment, clsVWHitP11.ID)

                ' Erzeugung Symmetriepunkt 4 aus den Beschnittpunkten 10 und 11
                Dim Point3ToPoint4 As Point = 0.5 * (clsVWHitP10.VP.Point + clsVWHitP11.VP.Point)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 34: Erzeugung Symmetriepunkt 4 aus den Istpunkten 10 und 11"},
                        CSVFeature, ENUM_SCHRITT.SCHRITT_34) ' Kommentar für Hauptachse ausgeben

                Dim sSymmPointID4 As String = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen
                ClsSharedSchreibeFeature.CONST_MID_POINT(Cmd, Point3ToPoint4, CSVFeature.Vector.ToLocalCoordinates(Cmd), clsVWHitP10.ID, clsVWHitP11.ID, sSymmPointID4, CSVFeature.ArmAssignment)

                ' Verschiebung des aktuellen KS in den Symmetriepunkt 4 in Richtung der relevanten Ebenenachse
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 35: Verschiebung des aktuellen KS in den Symmetriepunkt 4 in Richtung der relevanten Ebenenachse"},
                        CSVFeature, ENUM_SCHRITT.SCHRITT_35) ' Kommentar für Hauptachse ausgeben
                ' Symmetry point 4 takes the probe vector of hit 10 as its direction.
                Dim clsVHWit4 As New clsVWHit(Point3ToPoint4, clsVWHitP10.VP.Vector, sSymmPointID4)

                ' Verschiebung des aktuellen KS in den Symmetriepunkt 4 in Richtung der relevanten Ebenenachse
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(Cmd, CSVFeature, clsVHWit4, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.POINT_MODE)

                ' positionieren auf das Schlusssuchlaufkommando, das für die spätere Positionierung des PPC 'mittels Positionieren aufs nächste Kommando' notwendig ist 
                Cmd = clsUID2.FindCommandAndPositionCursorBehindIt()

                ' Einfügemarke hinter das letzte neue Kommando setzen
                Cmds.InsertionPointAfter(Cmd)
                ' Cmd was moved behind the BEFO2D command through clsUID2 just before this. The
                ' caller therefore continues after the whole block, not after the last hit inside
                ' it.
                SchreibeAusrichtenLangesRechteckloch = Cmd

            Catch ex As Exception
                MessageBox.Show(ex.Message, sMethod, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

        End Function
#End Region

#Region "Function SchreibeAusrichtenLangesRechtecklochEK(ByRef Cmd As Command) As Command"
        ''' <summary>
        ''' Builds the same BSCHS / BEFO2D bracket as the non-EK variant, but from
        ''' GetVWEdgePointsAlignFlipDependent. Each of the four edge points gives a surface hit, an
        ''' all-axis shift into it and a cut hit. Cut hits 9 and 11 give the line. Cut hits 13 and
        ''' 15 give symmetry point 4. One to three edge points make the indexing below throw before
        ''' any command is added, and the function then returns Nothing.
        ''' </summary>
        Private Function SchreibeAusrichtenLangesRechtecklochEK(ByRef Cmd As Command) As Command
            Dim sMethod As String = String.Format("{0} - {1}", GetType(clsWriteRechteckloch).Name, System.Reflection.MethodBase.GetCurrentMethod().Name)

            Dim clsUID1 As ClsUID
            Dim clsUID2 As ClsUID

            SchreibeAusrichtenLangesRechtecklochEK = Nothing

            Try
                Dim Cmds As Commands = Cmd.Parent
                ' Soll vor Ausrichtung eine Ebene gemessen werden, so wird das aktuelle Resultat als aktuelles Alignment verwendet
                Cmds.InsertionPointAfter(Cmd)

                Dim aEdgePoints As List(Of clsVWEdgePoint) = CSVFeature.Hitpattern.VWLochMessung.GetVWEdgePointsAlignFlipDependent.ToList
                ' An empty list ends here. The insertion point has already been moved behind Cmd,
                ' no command is written, and the caller gets Cmd back unchanged.
                If aEdgePoints.Count = 0 Then
                    SchreibeAusrichtenLangesRechtecklochEK = Cmd
                    Exit Function
                End If

                Dim clsVWEdgePoint1 As clsVWEdgePoint = aEdgePoints(0) ' 1. Punkt auf der kurzen Seite 1
                Dim clsVWEdgePoint2 As clsVWEdgePoint = aEdgePoints(1) ' 2. Punkt auf der kurzen Seite 2
                Dim clsVWEdgePoint5 As clsVWEdgePoint = aEdgePoints(2) ' 1. Punkt auf der kurzen Seite 3
                Dim clsVWEdgePoint6 As clsVWEdgePoint = aEdgePoints(3) ' 2. Punkt auf der kurzen Seite 4

                Cmd = Cmds.Add(OBTYPE.BSCHS, True)
                Cmd.PutText("1", ENUM_FIELD_TYPES.FLDT_SL3, 0)
                Cmd.Marked = True
                ' Alle Achsen auf 0 setzen
                Schreibe_DMISLikeToPP.Sub_AssignArm(Cmd, CSVFeature.ArmAssignment, False)
                Cmd.PutText("3", ENUM_FIELD_TYPES.FLDT_BSCH_TYP, 0)
                ' positionieren auf das Schlusssuchlaufkommando, das für die spätere Positionierung des PPC 'mittels Positionieren aufs nächste Kommando' notwendig ist 
                clsUID1 = New ClsUID(Cmd)

                ' As in the non-EK variant, the BEFO2D command goes in first and the cursor
                ' returns behind the BSCHS command. All following hits therefore sit inside the
                ' bracket.
                Cmds.InsertionPointAfter(Cmd)
                Cmd = Cmds.Add(OBTYPE.BEFO2D, True)
                ' Alle Achsen auf 0 setzen
                Schreibe_DMISLikeToPP.Sub_AssignArm(Cmd, CSVFeature.ArmAssignment, False)
                Cmd.Marked = True
                Cmd.PutText("3", ENUM_FIELD_TYPES.FLDT_BSCH_TYP, 0)

                ' Merken der UID des Ausrichtens
                clsUID2 = New ClsUID(Cmd)

                ' positionieren auf das Schlusssuchlaufkommando, das für die spätere Positionierung des PPC 'mittels Positionieren aufs nächste Kommando' notwendig ist 
                Cmd = clsUID1.FindCommandAndPositionCursorBehindIt()

                ' Auswertung des Cmd.TYPEs entsprechend der  Situation für den Fanuc
                Cmd.SetExpression("SL3==1", ENUM_FIELD_TYPES.FLDT_SL3, 0)

                Cmds.InsertionPointAfter(Cmd)

                ' Messung eines Flächenpunktes (Punkt 8) an der ersten kurzen Seite des Rechtecklochs,
                ' in Oberflächennormale und mit einem Abstand 2mm vom Soll-Lochrand
                clsVWEdgePoint1.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(Cmd).WriteMoveCommand(Cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 23: Messung eines Flächenpunktes im Abstand von 1 mm + Radius Tastkugel + Radius der Verrundung",
                                                                                     "von der ersten kurzen Seite des Rechteckloches und 2 mm vom Soll-Lochrand"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_23) ' Kommentar für Hauptachse ausgeben

                ' Kontaktpunkt P8 mit RMS-Kugel auf der Fläche antasten
                Dim clsVWHitP8 As New clsVWHit(clsVWEdgePoint1.HitOnSurface.ToLocalCoordinates(Cmd), clsVWEdgePoint1.HitOnSurfaceID)
                ' Unlike the measurement methods, the ID carried by the edge point is always
                ' replaced here by a fresh point ID.
                clsVWHitP8.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen

                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, clsVWHitP8.VP, CSVFeature.ArmAssignment, clsVWHitP8.ID)

                ' Verschiebung des aktuellen KS in den Istpunkt 8
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 24: Verschiebung des aktuellen KS in den Istpunkt 8"},
                                                                 CSVFeature, ENUM_SCHRITT.SCHRITT_24) ' Kommentar für Hauptachse ausgeben
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(Cmd, CSVFeature, clsVWHitP8, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.ALL_AXIS_MODE)

                ' Messung eines Beschnittpunktes (Punkt 9) an der ersten kurzen Seite des Rechteckloches
                ' bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium
                clsVWEdgePoint1.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(Cmd).WriteMoveCommand(Cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 25: Messung eines Beschnittpunktes in der Lochung, im Abstand von 1 mm + Radius Tastkugel + Radius der",
                                                                                     "Verrundung von der ersten kurzen Seite des Rechteckloches und bei einer Eintauchtiefe von 0,3 mm bei Stahl,",
                                                                                     "0,5 mm bei Aluminium"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_25) ' Kommentar für Hauptachse ausgeben

                ' Setzen des Istpunktes 9
                Dim clsVWHitP9 As New clsVWHit(clsVWEdgePoint1.HitOnFeature.ToLocalCoordinates(Cmd), clsVWEdgePoint1.HitOnFeatureID)
                clsVWHitP9.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen

                ' Kontaktpunkt mit RMS-Kugel antasten
                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, clsVWHitP9.VP, CSVFeature.ArmAssignment, clsVWHitP9.ID)

                ' Antasten P10: Messung eines Flächenpunktes (Punkt 10) an der zweiten kurzen Seite des Rechtecklochs, in Oberflächennormale und mit einem Abstand 2mm vom Soll-Lochrand
                clsVWEdgePoint2.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(Cmd).WriteMoveCommand(Cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 26: Messung eines Flächenpunktes im Abstand von 1 mm + Radius Tastkugel + Radius der Verrundung",
                                                                                     "von der zweiten kurzen Seite des Rechteckloches und 2 mm vom Soll-Lochrand"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_26) ' Kommentar für Hauptachse ausgeben

                ' Kontaktpunkt P10 mit RMS-Kugel auf der Fläche antasten
                Dim clsVWHitP10 As New clsVWHit(clsVWEdgePoint2.HitOnSurface.ToLocalCoordinates(Cmd), clsVWEdgePoint2.HitOnSurfaceID)
                clsVWHitP10.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen

                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, clsVWHitP10.VP, CSVFeature.ArmAssignment, clsVWHitP10.ID)

                ' Verschiebung des aktuellen KS in den Istpunkt 10
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 27: Verschiebung des aktuellen KS in den Istpunkt 10"},
                                                                 CSVFeature, ENUM_SCHRITT.SCHRITT_27) ' Kommentar für Hauptachse ausgeben

                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(Cmd, CSVFeature, clsVWHitP10, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.ALL_AXIS_MODE)

                ' Messung eines Beschnittpunktes (Punkt 11) an der zweiten kurzen Seite des Rechteckloches
                ' bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium
                clsVWEdgePoint2.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(Cmd).WriteMoveCommand(Cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 28: Messung eines Beschnittpunktes in der Lochung, im Abstand von 1 mm + Radius Tastkugel + Radius der",
                                                                                     "Verrundung von der zweiten kurzen Seite des Rechteckloches und bei einer Eintauchtiefe von 0,3 mm bei Stahl,",
                                                                                     "0,5 mm bei Aluminium"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_28) ' Kommentar für Hauptachse ausgeben

                ' Setzen des Istpunktes 11
                Dim clsVWHitP11 As New clsVWHit(clsVWEdgePoint2.HitOnFeature.ToLocalCoordinates(Cmd), clsVWEdgePoint2.HitOnFeatureID)
                clsVWHitP11.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen

                ' Kontaktpunkt mit RMS-Kugel antasten
                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, clsVWHitP11.VP, CSVFeature.ArmAssignment, clsVWHitP11.ID)

                ' Erzeugung einer Linie aus den Beschnittpunkten 9 und 11
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 29: Erzeugung einer Linie aus den Beschnittpunkten Istpunkt 9 und Istpunkt 11"},
                        CSVFeature, ENUM_SCHRITT.SCHRITT_29) ' Kommentar für Hauptachse ausgeben
                Dim sLineID As String = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.LINE) ' Line-ID holen
                ' The line runs through cut hits 9 and 11 only. Surface hits 8 and 10 serve only
                ' as shift targets.
                Dim CommandLine As Command = WritePCDCommandsFromCSVFeature.SchreibeConstGerade.BestFitLine(Cmd, {clsVWHitP9.ID, clsVWHitP11.ID}.ToList)

                ' Ausrichtung der Ebenenachse des aktuellen KS am Line-Command ausrichten
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {" Schritt 30: Ausrichtung einer Ebenenachse des aktuellen KS an Istlinie 2",
                                                                                     "Schritt 31: Verschiebung des aktuellen KS in die Istlinie 2 in Richtung der relevanten Koordinatenachse"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_31) 'Kommentar für relevanten Ebenenachse
                WritePCDCommandsFromCSVFeature.SchreibeAusrichtung.EindrehenDerNebenachseAufLineCommand(CommandLine, Cmd, NS_WritePCDCommandsFromOPR.ClsWriteAlignment.ENUM_LINEOffSETMODE.DISTANCE_TO_FEATURE_CENTER)


                ' Messung eines Flächenpunktes (Punkt 12) in Oberflächennormale und mit einem Abstand 2mm vom Soll-Lochrand
                clsVWEdgePoint5.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(Cmd).WriteMoveCommand(Cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 32: Messung eines Flächenpunktes in der Mitte der zweiten kurzen Seite des Rechteckloches",
                                                                                     "und 2 mm vom Soll-Lochrand"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_32) ' Kommentar für Hauptachse ausgeben

                ' Kontaktpunkt P12 mit RMS-Kugel auf der Fläche antasten
                Dim clsVWHitP12 As New clsVWHit(clsVWEdgePoint5.HitOnSurface.ToLocalCoordinates(Cmd), clsVWEdgePoint5.HitOnSurfaceID)
                clsVWHitP12.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen

                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, clsVWHitP12.VP, CSVFeature.ArmAssignment, clsVWHitP12.ID)

                ' Verschiebung des aktuellen KS in den Istpunkt 12
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 33: Verschiebung des aktuellen KS in den Istpunkt 12"},
                                                                 CSVFeature, ENUM_SCHRITT.SCHRITT_33) ' Kommentar für Hauptachse ausgeben

                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(Cmd, CSVFeature, clsVWHitP12, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.ALL_AXIS_MODE)

                ' Messung eines Beschnittpunktes (Punkt 13)
                ' bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium
                clsVWEdgePoint5.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(Cmd).WriteMoveCommand(Cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 34: Messung eines Beschnittpunktes in der Lochung, in der Mitte der zweiten kurzen Seite des",
                                                                                     "Rechteckloches und bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_34) ' Kommentar für Hauptachse ausgeben

                ' Setzen des Istpunktes 13 an Messtiefe
                Dim clsVWHitP13 As New clsVWHit(clsVWEdgePoint5.HitOnFeature.ToLocalCoordinates(Cmd), clsVWEdgePoint5.HitOnFeatureID)
                clsVWHitP13.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen

                ' Kontaktpunkt mit RMS-Kugel antasten
                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, clsVWHitP13.VP, CSVFeature.ArmAssignment, clsVWHitP13.ID)

                ' Messung eines Flächenpunktes (Punkt 14) in Oberflächennormale und mit einem Abstand 2mm vom Soll-Lochrand
                clsVWEdgePoint6.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(Cmd).WriteMoveCommand(Cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 35: Messung eines Flächenpunktes in der Mitte der ersten kurzen Seite des Rechteckloches",
                                                                                     "und 2 mm vom Soll-Lochrand"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_35) ' Kommentar für Hauptachse ausgeben

                ' Kontaktpunkt P14 mit RMS-Kugel auf der Fläche antasten
                Dim clsVWHitP14 As New clsVWHit(clsVWEdgePoint6.HitOnSurface.ToLocalCoordinates(Cmd), clsVWEdgePoint6.HitOnSurfaceID)
                clsVWHitP14.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen

                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, clsVWHitP14.VP, CSVFeature.ArmAssignment, clsVWHitP14.ID)

                ' Verschiebung des aktuellen KS in den Istpunkt 14
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 36: Verschiebung des aktuellen KS in den Istpunkt 14"},
                                                                 CSVFeature, ENUM_SCHRITT.SCHRITT_36) ' Kommentar für Hauptachse ausgeben

                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(Cmd, CSVFeature, clsVWHitP14, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.ALL_AXIS_MODE)

                ' Messung eines Beschnittpunktes (Punkt 15)
                ' bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium
                clsVWEdgePoint6.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(Cmd).WriteMoveCommand(Cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 37: Messung eines Beschnittpunktes in der Lochung, in der Mitte der ersten kurzen Seite des",
                                                                                     "Rechteckloches und bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"},
                                                                                     CSVFeature, ENUM_SCHRITT.SCHRITT_37) ' Kommentar für Hauptachse ausgeben

                ' Setzen des Istpunktes 15 an Messtiefe
                Dim clsVWHitP15 As New clsVWHit(clsVWEdgePoint6.HitOnFeature.ToLocalCoordinates(Cmd), clsVWEdgePoint6.HitOnFeatureID)
                clsVWHitP15.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen

                ' Kontaktpunkt mit RMS-Kugel antasten
                ClsSharedSchreibeFeature.ContactVectorPoint(Cmd, clsVWHitP15.VP, CSVFeature.ArmAssignment, clsVWHitP15.ID)

                ' Erzeugung Symmetriepunkt 4 aus den Beschnittpunkten 13 und 15
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 38: Erzeugung Symmetriepunkt 4 aus den Istpunkten 13 und 15"},
                        CSVFeature, ENUM_SCHRITT.SCHRITT_38) ' Kommentar für Hauptachse ausgeben
                Dim sSymmPointID4 As String = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT) ' nächste freie ID holen

                ' Symmetriepunkt 4 erzeugen
                Dim CmdConstPoint As Command = WritePCDCommandsFromCSVFeature.SchreibeConstPunkt.SymmetriePunkt(Cmd, clsVWHitP13.ID, clsVWHitP15.ID, False)
                ' Verschiebung des aktuellen KS in den Symmetriepunkt 4
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(Cmd, New String() {"Schritt 39: Verschiebung des aktuellen KS in den Symmetriepunkt 4"},
                        CSVFeature, ENUM_SCHRITT.SCHRITT_39) ' Kommentar für Hauptachse ausgeben

                ' Only the ID of the constructed symmetry point is passed on to the alignment.
                Dim clsVWHit4 As New clsVWHit(New Point(CmdConstPoint), clsVWHitP15.Vector, CmdConstPoint.ID)
                ' The shift into symmetry point 4 is written on all axes here. The non-EK variant
                ' shifts into its symmetry point in POINT_MODE.
                WritePCDCommandsFromCSVFeature.SchreibeAusrichtung.TransAlignAlleAchse(Cmd, clsVWHit4.ID)

                ' positionieren auf das Schlusssuchlaufkommando, das für die spätere Positionierung des PPC 'mittels Positionieren aufs nächste Kommando' notwendig ist 
                Cmd = clsUID2.FindCommandAndPositionCursorBehindIt()

                ' Einfügemarke hinter das letzte neue Kommando setzen
                Cmds.InsertionPointAfter(Cmd)
                SchreibeAusrichtenLangesRechtecklochEK = Cmd


            Catch ex As Exception
                MessageBox.Show(ex.Message, sMethod, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

        End Function
#End Region

        ''' <summary>
        ''' Writes an FCAR2D feature with one CPTCAR child per hit at measuring depth, followed by
        ''' an FEVALU command. The hit count is filled in only after the children exist, by going
        ''' back to the FCAR2D command through its UID. Leaves the insertion point and the caller's
        ''' Cmd behind the FEVALU command. With no hits the feature gets a hit count of 0 and FEVALU
        ''' follows it directly.
        ''' </summary>
        Public Function SchreibeRechtecklochMeasFeature(ByRef Cmd As Command, sMeasSlotID As String) As Command
            Dim sMethod As String = String.Format("{0} - {1}", GetType(clsWriteRechteckloch).Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
            SchreibeRechtecklochMeasFeature = Nothing

            Try
                Dim Cmds As Commands = Cmd.Parent

                Cmds.InsertionPointAfter(Cmd)
                Dim aFeatureHits As clsVWHits = CSVFeature.Hitpattern.VWLochMessung.GetFeatureHitsAtMeasureDepthFlipDependent

                Cmd = Cmds.Add(OBTYPE.FCAR2D, True)
                ' The UID is taken right after the Add, because Cmd is reassigned to every child
                ' and to FEVALU below.
                Dim clsUID1 As New ClsUID(Cmd)
                ' Alle Achsen auf 0 setzen
                Schreibe_DMISLikeToPP.Sub_AssignArm(Cmd, CSVFeature.ArmAssignment, False)
                ' Set feature ID
                Cmd.PutText(sMeasSlotID, ENUM_FIELD_TYPES.FLDT_FEAT_ID, 0)
                Cmd.Marked = True

                Cmd.SetToggleString(1, ENUM_FIELD_TYPES.FLDT_ENTITY, 0) ' Normalnutrichtung "in_direc"
                Cmd.SetToggleString(2, ENUM_FIELD_TYPES.FLDT_CNTRMAST, 0) ' Act = Ist-Rechteckdaten berücksichtigen
                Cmd.SetToggleString(1, ENUM_FIELD_TYPES.FLDT_B_IN, 0) ' Innerer Bereich ist Messbereich

                ' write CommandPoints
                For Each clsWAIVwHit As clsVWHit In aFeatureHits
                    Dim pPoint As Point = clsWAIVwHit.VP.Point.ToLocalCoordinates(Cmd) ' Punkt auf WP
                    Dim vVector As Vektor3 = clsWAIVwHit.VP.Vector.ToLocalCoordinates(Cmd) ' Vektor auf WP
                    Cmd = Cmds.Add(OBTYPE.CPTCAR, True)
                    ' Alle Achsen auf 0 setzen
                    Schreibe_DMISLikeToPP.Sub_AssignArm(Cmd, CSVFeature.ArmAssignment, False)
                    Cmd.Marked = True

                    With Cmd.FeatureCommand
                        ' Vector and position are written in workplane coordinates and tagged with
                        ' the alignment current in Cmds at the time of writing.
                        .PutData(vVector.ToPCDPointData, FDATA_TYPES.FDATA_IJK, FDATA_DATASET.FDATA_CONSTRUCTED, FDATA_COORDSYS.FDCOOSYS_WORKPLANE, Cmds.CurrentAlignment.ID)
                        .PutData(pPoint.ToPCDPointData, FDATA_TYPES.FDATA_POSITION, FDATA_DATASET.FDATA_CONSTRUCTED, FDATA_COORDSYS.FDCOOSYS_WORKPLANE, Cmds.CurrentAlignment.ID)
                    End With
                    Cmd.SetToggleString(1, ENUM_FIELD_TYPES.FLDT_CNTR_ASSOC, 0) ' Cp enthält bereits Fehlerinformation
                    Cmd.SetToggleString(2, ENUM_FIELD_TYPES.FLDT_CNT_REF_TYPE, 0) ' Referenzierung des Nennelements durch Identifikationsnummer
                Next

                ' Stattliches Kommando übernehmen
                Cmd = Cmds.Add(OBTYPE.FEVALU, True)
                Cmd.Marked = True
                Dim FEVALU As New ClsUID(Cmd)

                Cmd = clsUID1.FindCommandAndPositionCursorBehindIt()
                ' Both this count and the CPTCAR loop come from aFeatureHits, so the count equals
                ' the number of children written.
                Cmd.PutText(CStr(aFeatureHits.Count), ENUM_FIELD_TYPES.FLDT_HIT_COUNT, 0) ' Number of hits
                Cmd.SetToggleString(2, ENUM_FIELD_TYPES.PPC_LIB_X_FIELD, 0)

                ' Neuberechnung des Kommandos, da vieleicht die ExpressionFelder neu berechnet werden müssen
                Cmd.FeatureCommand.Evaluate()
                Cmd.ReDraw()

                '' Antasten zur Messung von Lageabweichungen in Drehrichtung wird in SchreibeFeatureSymmetrieLochWelle geschrieben

                ' Stattliches Kommando FEVALU übernehmen
                Cmd = FEVALU.FindCommandAndPositionCursorBehindIt()
                ' Cmd refers to the FEVALU command again, so the insertion point set below follows
                ' the whole feature.
                Cmd.ReDraw()

                Cmds.InsertionPointAfter(Cmd)
                SchreibeRechtecklochMeasFeature = clsUID1.FindCommandFromUid()
                SchreibeRechtecklochMeasFeature = Cmd


            Catch ex As Exception
                MessageBox.Show(ex.Message, sMethod, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Function

        ''' <summary>
        ''' Writes a CT_SQUARE feature with the theoretical size from dVar1 and dVar2 and the CAD
        ''' normal, orientation and centre. It then sets one theoretical hit per entry of
        ''' GetFeatureHitsAtMeasureDepthFlipDependent. NumHits is set to the number of
        ''' hits the loop writes. Returns the new command, which is also left in Cmd, or Nothing
        ''' after a failure.
        ''' </summary>
        Public Function Schreibe_CONTACT_SQUARE_SLOT(ByRef Cmd As Command, sMeasSlotID As String) As Command
            Dim sMethod As String = String.Format("{0} - {1}", GetType(clsWriteRechteckloch).Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Schreibe_CONTACT_SQUARE_SLOT = Nothing

            Try
                Dim Cmds As Commands = Cmd.Parent

                Cmds.InsertionPointAfter(Cmd)
                Dim aFeatureHits As clsVWHits = CSVFeature.Hitpattern.VWLochMessung.GetFeatureHitsAtMeasureDepthFlipDependent

                Cmd = Cmds.Add(OBTYPE.CT_SQUARE, True)
                Dim uid As New ClsUID(Cmd)
                Schreibe_DMISLikeToPP.Sub_AssignArm(Cmd, CSVFeature.ArmAssignment, False)
                Cmd.PutText(sMeasSlotID, ENUM_FIELD_TYPES.FLDT_FEAT_ID, 0)
                Cmd.Marked = True
                Cmd.SetToggleString(2, ENUM_FIELD_TYPES.FLDT_CNTRMAST, 0)
                Cmd.PutText("YES", ENUM_FIELD_TYPES.FLDT_RMSCPMS, 0)
                Cmd.SetToggleString(1, ENUM_FIELD_TYPES.FLDT_DO_FEAT, 0)
                Cmd.SetToggleString(1, ENUM_FIELD_TYPES.FLDT_B_IN, 0)
                Cmd.SetToggleString(1, ENUM_FIELD_TYPES.FLDT_TIP_CNT_COC, 0)
                Cmd.SetToggleString(2, ENUM_FIELD_TYPES.FLDT_SQRE_ASOC, 0)
                Cmd.SetToggleString(2, ENUM_FIELD_TYPES.FLDT_21_OMIT_ORI, 0)
                Cmd.SetToggleString(1, ENUM_FIELD_TYPES.FLDT_FDDATA_VIS, 0)
                Cmd.SetToggleString(1, ENUM_FIELD_TYPES.FLDT_DISPLAY_HITS, 0)
                Cmd.SetToggleString(2, ENUM_FIELD_TYPES.FLDT_MTA_WAIT_FOR_CNT, 0)
                Cmd.ReDraw()

                ' rotate slotten in ebene = 1
                Cmd.PutText("3", ENUM_FIELD_TYPES.FLDT_NOMTYPE2D, 0)

                ' freiraum auf 0
                Cmd.PutText("0", ENUM_FIELD_TYPES.FLDT_TWOHTCLR, 0)
                ' Freiraumaxe
                Cmd.PutText("0", ENUM_FIELD_TYPES.FLDT_MTA_TWOHTCLR, 0)
                ' rotate relativ auf eben = NO
                Cmd.PutText("DISABLED", ENUM_FIELD_TYPES.FLDT_AUX_SHOW_H, 0)
                ' rotate global == NO
                Cmd.PutText("NO", ENUM_FIELD_TYPES.FLDT_AXIS_TERR, 0)
                ' vektor relativ auf ebene = NO
                Cmd.PutText("NO", ENUM_FIELD_TYPES.FLDT_SYMLOBE, 0)

                With Cmd.FeatureCommand
                    .Inner = True
                    .NumHits = aFeatureHits.Count

                    ' dVar1 goes to TheoDiam and dVar2 to TheoLength. Both are also written as
                    ' point data below.
                    .TheoDiam = CSVFeature.dVar1 ' Durchmesser
                    .TheoLength = CSVFeature.dVar2 ' Länge

                    ' Only X carries the value. For example, dVar1 = 12 gives the point (12, 0,
                    ' 0).
                    Dim p1 As New Common.Math.WAI.Point(CSVFeature.dVar1, 0, 0)
                    Dim p2 As New Common.Math.WAI.Point(CSVFeature.dVar2, 0, 0)

                    ' duch/post pointdata = pointdata erklärt sich selbst
                    .PutData(p1.ToPCDPointData, FDATA_TYPES.FDATA_BREITE, FDATA_DATASET.FDATA_CONSTRUCTED)
                    .PutData(p2.ToPCDPointData, FDATA_TYPES.FDATA_LANGT, FDATA_DATASET.FDATA_CONSTRUCTED)

                    ' CAD info an feature cammand weiter geben
                    Dim vecFeatLöchVCAD As Common.Math.WAI.Vektor3 = CSVFeature.MathAttibutesMTA.FeatureVektorCAD.ToLocalCoordinates(Cmd)
                    Dim vecFeatLöchOrientCAD As Common.Math.WAI.Vektor3 = CSVFeature.MathAttibutesMTA.FeatureOrientVektorCAD.ToLocalCoordinates(Cmd)
                    Dim pntFeatLöchCenterCAD As Common.Math.WAI.Point = CSVFeature.MathAttibutesMTA.FeatureCenterCAD.ToLocalCoordinates(Cmd)

                    ' für RMS-Kugel normal und orient sind gleich - 
                    .PutData(vecFeatLöchVCAD.ToPCDPointData, FDATA_TYPES.FDATA_I, FDATA_DATASET.FDATA_CONSTRUCTED) ' I,J,K
                    .PutData(vecFeatLöchVCAD.ToPCDPointData, FDATA_TYPES.FDATA_DOUBLE_RING_NORM, FDATA_DATASET.FDATA_CONSTRUCTED) ' I,J,K
                    .PutData(vecFeatLöchVCAD.ToPCDPointData, FDATA_TYPES.FDATA_IJK, FDATA_DATASET.FDATA_CONSTRUCTED) ' I,J,K

                    .PutData(vecFeatLöchOrientCAD.ToPCDPointData, FDATA_TYPES.FDATA_ROTATION_AXIS, FDATA_DATASET.FDATA_CONSTRUCTED) ' vektor der orientierung

                    .PutData(pntFeatLöchCenterCAD.ToPCDPointData, FDATA_TYPES.FDATA_POSITION, FDATA_DATASET.FDATA_CONSTRUCTED) ' position


                    For Each clsWAIVwHit As clsVWHit In aFeatureHits
                        clsWAIVwHit.VP.Point.ToLocalCoordinates(Cmd)
                        Dim pPoint As Common.Math.WAI.Point = clsWAIVwHit.VP.Point.ToLocalCoordinates(Cmd) ' Punkt auf WP
                        Dim vVector As Common.Math.WAI.Vektor3 = clsWAIVwHit.VP.Vector.ToLocalCoordinates(Cmd) ' Vektor auf WP

                        ' Ermittlung der Werteachse sowie Richtung aus übergebenenen CommandPoint
                        Dim iIndex As Integer = aFeatureHits.IndexOf(clsWAIVwHit) + 1
                        ' SetHit counts from 1, so the hit at position 0 of aFeatureHits is set as
                        ' hit 1.
                        .SetHit(iIndex, FHITDATA_TYPES.FHIT_IJK, FDATA_DATASET.FDATA_CONSTRUCTED, vVector.I, vVector.J, vVector.K)
                        .SetHit(iIndex, FHITDATA_TYPES.FHIT_POSITION, FDATA_DATASET.FDATA_CONSTRUCTED, pPoint.X, pPoint.Y, pPoint.Z)
                    Next
                End With

                ' Neuberechnung des Kommandos, da vieleicht die ExpressionFelder neu berechnet werden müssen
                Cmd.FeatureCommand.Evaluate()
                Cmd.ReDraw()


                Cmds.InsertionPointAfter(Cmd)
                Schreibe_CONTACT_SQUARE_SLOT = Cmd


            Catch ex As Exception
                MessageBox.Show(ex.Message, sMethod, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Function

#Region "Function GetFeatureHitsInMeasOrder() As clsVWHits"
        ''' <summary>
        ''' Erzeugt die Punktliste der Punkte in der Messreihenfolge
        ''' </summary>
        ''' <returns>
        ''' Liste mit Punkten
        ''' </returns>
        ''' <remarks>
        ''' 
        ''' </remarks>
        Private Function GetFeatureHitsInMeasOrder() As clsVWHits
            ' Builds a new list of eight hits from FeatureHitsAtMeasureDepth, taking indices 0, 1,
            ' 2, 4, 5, 6, 7 and 9; entries 3 and 8 are not taken. The source must hold at least
            ' ten hits. Otherwise the indexing throws and the function returns Nothing after the
            ' message.
            Dim sMethod As String = String.Format("{0} - {1}", GetType(clsWriteRechteckloch).Name, System.Reflection.MethodBase.GetCurrentMethod().Name)

            GetFeatureHitsInMeasOrder = Nothing


            Try

                ' Messwerte abhängig von der Messreihenfolge in der Parameterliste speichern
                Dim clsFeatureHitsMeasOrder As New clsVWHits(CSVFeature,
                                                             CSVFeature.Hitpattern.VWLochMessung.FeatureHitsAtMeasureDepth.Plane,
                                                             "FeatureHitsInMeasOrder")
                clsFeatureHitsMeasOrder.Add(CSVFeature.Hitpattern.VWLochMessung.FeatureHitsAtMeasureDepth(0))        ' Import Punkte 1 als P14
                clsFeatureHitsMeasOrder.Add(CSVFeature.Hitpattern.VWLochMessung.FeatureHitsAtMeasureDepth(1))        ' Import Punkte 2 als P15
                clsFeatureHitsMeasOrder.Add(CSVFeature.Hitpattern.VWLochMessung.FeatureHitsAtMeasureDepth(2))        ' Import Punkte 3 als P18
                clsFeatureHitsMeasOrder.Add(CSVFeature.Hitpattern.VWLochMessung.FeatureHitsAtMeasureDepth(4))        ' Import Punkte 4 als P19
                clsFeatureHitsMeasOrder.Add(CSVFeature.Hitpattern.VWLochMessung.FeatureHitsAtMeasureDepth(5))        ' Import Punkte 5 als P21
                clsFeatureHitsMeasOrder.Add(CSVFeature.Hitpattern.VWLochMessung.FeatureHitsAtMeasureDepth(6))        ' Import Punkte 6 als P22
                clsFeatureHitsMeasOrder.Add(CSVFeature.Hitpattern.VWLochMessung.FeatureHitsAtMeasureDepth(7))        ' Import Punkte 7 als P23
                clsFeatureHitsMeasOrder.Add(CSVFeature.Hitpattern.VWLochMessung.FeatureHitsAtMeasureDepth(9))        ' Import Punkte 9 als P25

                Return clsFeatureHitsMeasOrder

            Catch ex As Exception
                MessageBox.Show(ex.Message, sMethod, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

        End Function
#End Region

#Region "Function GetToggleIndexFromAxisType(AxisType As ENUM_AXIS_TYPE) As Integer"
        ''' <summary>
        ''' Setzt den Index für den Toggle abhängig vom AxisType
        ''' </summary>
        ''' <param name="_AxisType">
        ''' Liefert den Axistype der Achse
        ''' </param>
        ''' <returns>
        ''' Index für die Toggle-Funktion bezüglich der Achse
        ''' </returns>
        ''' <remarks></remarks>
        Private Function GetToggleIndexFromAxisType(_AxisType As PCDLRN.ENUM_AXIS_TYPE) As Integer
            ' X, Y and Z linear axes map to 4, 5 and 6, and the OI, OJ and OK types to 7, 8 and 9.
            ' Every other axis type yields 0.
            Dim iReturnVal As Integer = 0 ' Componente unbekannt ist Null

            Try
                ' Index der Components festlegen, Kein "Rundtisch-Index" bei Dreh-Messmaschine möglich
                Select Case _AxisType
                    Case ENUM_AXIS_TYPE.ALTY_XLIN
                        iReturnVal = 4

                    Case ENUM_AXIS_TYPE.ALTY_YLIN
                        iReturnVal = 5

                    Case ENUM_AXIS_TYPE.ALTY_ZLIN
                        iReturnVal = 6

                    Case ENUM_AXIS_TYPE.ALTY_OI
                        iReturnVal = 7

                    Case ENUM_AXIS_TYPE.ALTY_OJ
                        iReturnVal = 8

                    Case ENUM_AXIS_TYPE.ALTY_OK
                        iReturnVal = 9

                End Select

            Catch ex As Exception
                MessageBox.Show(ex.Message, "GetToggleIndexFromAxisType", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

            Return iReturnVal
        End Function
#End Region


    End Class
End Namespace
