' Writes the "Suchlauf 1" section of a PCDLRN part program for one CSV feature by adding commands
' to the command list that owns the passed command. Each method treats the ByRef cmd as a moving
' cursor: every Add returns the new command, FindByUniqueID jumps back to one remembered earlier,
' and InsertionPointAfter decides where the next Add lands. Schreibe_Suchlauf1_VariableSL1 defines
' the SL1 variable, and the IF blocks written by the other two methods test it, so it has to be
' written before them. The methods share module-level state such as m_PlaneKS, m_FeatureKS,
' m_AddedFeatures, m_LastAlignmentUID and m_RefAlignmentID_SL1, and both functions return an
' alignment ID that stays empty when an exception is caught.
Imports System.Globalization
Imports Common.BasisKlassen
Imports Common.CommonEnumerations
Imports Common.Math
Imports Common.Math.WAI
Imports Common.PCDWrapper
Imports Common.ProcessINSFile
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.ProcessINSFile.ProcessINSFile.oCSVSettings
Imports Common.ProcessINSFile.VWLochmessung
Imports Common.ProcessINSFile.modGlobalVariables
Imports Common.WriteToPCD.GetID
Imports Common.WriteToPCD.NS_WritePCDCommandsFromCSVFeature
Imports Common.WriteToPCD.NS_WritePCDCommandsFromOPR
Imports Common.WriteToPCD.NS_WritePCDCommandsFromAutomaticPCDLRNFile
Imports Common.WriteToPCD.Schreibe_DMISLikeToPP
Imports Common.WriteToPCD.Module_Vorausrichten
Imports Common.WriteToPCD.Module_GlobalDeclarations
Imports Common.WriteToPCD.Module_VorausrichtungÜberVAP
Imports Common.WriteToPCD.Module_VorausrichtungÜberEbenenMessung_LB

Namespace WriteFeaturesToPP
    ''' <summary>
    ''' Builds the commands for search run 1 in two ways: by probing the shaft with
    ''' position-detection hits, or by prompting the operator to drive into the hole centre. A third
    ''' method writes the SL1 variable that chooses between them when the program runs.
    ''' </summary>
    Public Class ClsSchreibeSuchlauf1

        ''' <summary>
        ''' Created once in the constructor and used only by the shaft-probing path, for feature
        ''' types that have no dedicated pre-alignment writer.
        ''' </summary>
        Private ReadOnly VorausrichtungÜberLochmessung As ClsVorausrichtungÜberLochmessung

        ''' <summary>
        ''' If creating the helper throws, the error is only shown in a message box, so the field
        ''' stays Nothing and a later shaft-probing call for an unlisted type fails inside its own
        ''' Try.
        ''' </summary>
        Public Sub New()
            ' Used only as the message box title if construction fails.
            Dim sProcedureName As String = String.Format("{0} - {1}", "ClsSchreibeTELRILINHellgruen", "Sub New()")

            Try
                VorausrichtungÜberLochmessung = New ClsVorausrichtungÜberLochmessung
            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, sProcedureName, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
            End Try
        End Sub

        ' '' 
        ' '' <param name="cmd">Aktueller PCDLRN-Befehl</param>
        ' '' <param name="curCSVFeature">Aktuelle CSV Feature</param>
        ' '' <param name="sMeasPlaneID">Mess-Ebene-ID</param>
        ' '' <param name="IsRotateToPlaneKS">Flag für Ausrichtung KS in Ebene</param>
        ' ''
        Public Function Schreibe_Suchlauf1_Schaftantastung(ByRef cmd As PCDLRN.Command,
                                                           ByVal curCSVFeature As ProcessINSFile.ProcessINSFile.ClsCSVFeature,
                                                           ByRef sMeasPlaneID As String,
                                                           Optional ByRef IsRotateToPlaneKS As Boolean = False) As String

            ' Starts empty and is set only as the very last step of the Try, so any exception
            ' before that makes the caller receive an empty string.
            Dim RefAlignmentID As String = String.Empty
            Dim sProcedureName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsSchreibeSuchlauf1", "Schreibe_Suchlauf1_Schaftantastung")

            Try

                ' Parent is the command collection of the part program; every Add, FindByUniqueID
                ' and InsertionPointAfter below works on this collection.
                Dim PPCmds As PCDLRN.Commands = cmd.Parent
                Dim curPrePoint As Double = GetCurrentPrehit(cmd)

                ''--* read out generic measplan feature name
                Dim MessStrategieName As String = curCSVFeature.GetMessStrategyName

                '' Objektklasse mit allen relevanten Methoden zum schreiben von einzelnen Pcdlrn-Befehlssätzen
                Dim oSchreibeFeatureMitParent As New ClsWritePCDCommandsFromCSVFeature(curCSVFeature, curCSVFeature.AsyncBackgroundWorker)
                ' Used only for the swivelled case of PLANETOPLANEOBERKANTE and
                ' PLANETODOPPELTEHALBRUND; the other types rotate through the
                ' SchreibeVWAusrichtung member of the feature writer.
                Dim oSchreibeAlignment As New oWriteAlignmentCommandsForVW(curCSVFeature)

                ''--* create If-block for LoopID
                Dim uidIF As ClsUID = oSchreibeFeatureMitParent.SchreibeSuchlauf.IfBlockFürSuchlauf2(cmd)

                ' Hole-measurement data of the hit pattern; its VAP hits, position-detection
                ' (Lagebest) hits and plane-on-top hits drive every branch below.
                Dim oVWLochMessung As ClsVWLochMessung = curCSVFeature.Hitpattern.VWLochMessung

                ' The VAP hits are passed to the VAP pre-alignment first and then to the move
                ' between VAP and the first position-detection point.
                Dim oVAPhits As ProcessINSFile.VWLochmessung.clsVWHits = oVWLochMessung.VapHits

                ''--* VIW-010-126: Create move command before VAP-Alignment
                Schreibe_Ausrichtung_VorausrichtungÜberVAP(cmd,
                                                           curCSVFeature,
                                                           oVAPhits)

                ''--* read out generic measplan feature name
                Dim GenericFeatureName As String = curCSVFeature.GetMessStrategyName

                ''--* B-727
                Dim lagebestHitsAvailable As Boolean

                ''--* VIW-010-127 Lageerkennungspunkte positionieren
                If oVWLochMessung.LagebestHits.Count > 0 Then
                    ' This block runs only when position-detection hits exist. The flag is reset
                    ' here and becomes True only for the TELRILIN strategy names listed below, so
                    ' every other strategy still gets the fallback moves that check the flag.
                    lagebestHitsAvailable = False

                    ' Strategy names are matched as exact, case-sensitive strings; a name that is
                    ' not listed leaves the flag False and no extra move is written.
                    Select Case GenericFeatureName
                        Case "TELRILIN_LB", "TELRILIN_LA"
                            lagebestHitsAvailable = True
                            ' Only LB and LA get an explicit move from the VAP points to the first
                            ' position-detection point on the circle; LD, LF, LG and HM only set
                            ' the flag.
                            Schreibe_MoveCommand_LB_BetweenVAPAnd1stLageerkennungspunktOnCircle(cmd, oVWLochMessung.LagebestHits, oVAPhits, curCSVFeature)

                        Case "TELRILIN_LD", "TELRILIN_LF", "TELRILIN_LG", "TELRILIN_HM"
                            lagebestHitsAvailable = True
                            '' nothing to do here
                    End Select

                    ''--* Create Objekt class for write methods
                    Dim oSchreibeFeatureNewBase As ClsWritePCDCommandsFromCSVFeature = New ClsWritePCDCommandsFromCSVFeature(curCSVFeature, curCSVFeature.AsyncBackgroundWorker)

                    ''--* Ausrichtung via Lageerkennungspunkte!
                    Select Case curCSVFeature.EnumVWMP
                        ' First of four positioning steps, all chosen by feature type: approach
                        ' the hole, pre-align after VAP, approach the centre again, and rotate
                        ' back.
                        Case ENUM_VWMP.PLANETOPLANEOBERKANTE,
                             ENUM_VWMP.PLANETODOPPELTEHALBRUND
                            ''--* Lochzentrum ansteuern
                            CType(curCSVFeature.FeatureMoves.GetCentralMoveToApproachFeatureFlipDependent, Point).ToLocalCoordinates(cmd).WriteMoveCommand(cmd)

                            ''--* EP GESCHWENKT
                            Select Case curCSVFeature.CSVSettings.Koordinatensystem
                                ' Only in a swivelled coordinate system is a non-reported comment
                                ' written, followed by a rotation of the spatial axis into the
                                ' nominal hole direction; in other systems only the centre move is
                                ' written.
                                Case ENUM_KOORDINATENSYSTEM.GESCHWENKT
                                    Schreibe_KommentarNoReport(cmd,
                                                               New String() {"Ausrichtung der Raumachse des aktuellen Koordinatensystems",
                                                                             "in Lochsollrichtung"},
                                                               curCSVFeature.ArmAssignment)
                                    oSchreibeAlignment.EindrehenAufSollLochrichtung(cmd)
                            End Select

                        ' Same as the group above, except that after the main axis the secondary
                        ' axis is also rotated, so that X dimensions are reported along the
                        ' nominal hole direction.
                        Case ENUM_VWMP.PLANETOPLANE,
                             ENUM_VWMP.LAGERINNENRING,
                             ENUM_VWMP.GEKRÜMMTEFLÄCHE,
                             ENUM_VWMP.ENGEZUSAMMENBAU
                            ''--* Lochzentrum ansteuern
                            CType(curCSVFeature.FeatureMoves.GetCentralMoveToApproachFeatureFlipDependent, Point).ToLocalCoordinates(cmd).WriteMoveCommand(cmd)

                            ''--* EP GESCHWENKT
                            Select Case curCSVFeature.CSVSettings.Koordinatensystem
                                Case ENUM_KOORDINATENSYSTEM.GESCHWENKT
                                    Schreibe_KommentarNoReport(cmd,
                                                               New String() {"Ausrichtung der Raumachse des aktuellen Koordinatensystems",
                                                                             "in Lochsollrichtung"},
                                                               curCSVFeature.ArmAssignment)
                                    oSchreibeFeatureNewBase.SchreibeVWAusrichtung.EindrehenAufSollLochrichtung(cmd)

                                    '' Nebenachse ausrichten für Maß X
                                    oSchreibeFeatureNewBase.SchreibeVWAusrichtung.EindrehenAufSollLochrichtungNebenachse(cmd)
                            End Select


                        ' These types only approach the hole centre here; any rotation they need
                        ' is written in the later steps.
                        Case ENUM_VWMP.VORMONTAGEBOHRUNG,
                             ENUM_VWMP.RECHTECKLOCH,
                             ENUM_VWMP.KZ,
                             ENUM_VWMP.KREISAUSSCHNITT,
                             ENUM_VWMP.HALBRONDUNDNAHT,
                             ENUM_VWMP.ENGEZUSAMMENBAUPASSE,
                             ENUM_VWMP.DOPPELTEHALBRUND,
                             ENUM_VWMP.DOPPELTEHALBRUNDPASSE,
                             ENUM_VWMP.PLANETOGTP,
                             ENUM_VWMP.LAGERAUSSENRING,
                             ENUM_VWMP.NIETL
                            ''--* Lochzentrum ansteuern
                            CType(curCSVFeature.FeatureMoves.GetCentralMoveToApproachFeatureFlipDependent, Point).ToLocalCoordinates(cmd).WriteMoveCommand(cmd)

                        ' LR is positioned at the element centre, held off by the approach
                        ' distance along the nominal hole vector, instead of at the hole centre.
                        Case ENUM_VWMP.LR
                            ''--* Positionierung in Mitte Lagerand auf Vorhalteabstand
                            oSchreibeFeatureNewBase.SchreibeMove.InElementMitteAufVorhalteabstandZumVektorDerLochSollrichtung(cmd)


                        ' For unlisted types a rotation is written only when the caller asks for
                        ' the plane coordinate system. The setting picks either an angle-based
                        ' rotation from m_PlaneKS to m_FeatureKS or a rotation built from generic
                        ' features; the same choice is made in reverse further down.
                        Case Else
                            ''--* Ausrichten über EP Kreiszentrum auf Fl.-Haupt-Achse ...über norml. auf Maß
                            If IsRotateToPlaneKS Then
                                If My.Settings.IsEinDrehenUeberWinkel Then
                                    Schreibe_Ausrichten_EindrehenÜberWinkelVonMatrix1AufMatrix2_DMISLike(cmd,
                                                                                                         m_PlaneKS,
                                                                                                         m_FeatureKS,
                                                                                                         curCSVFeature,
                                                                                                         Nothing)
                                Else
                                    Schreibe_Ausrichtung_EindrehenÜberGenericFeaturesAufLochrichtung_DMISLike(cmd, curCSVFeature)
                                End If
                            End If
                    End Select

                    ''--* auf VAP Fahren
                    If lagebestHitsAvailable = False Then
                        ' The list below is exactly the set of types handled by name in the
                        ' positioning step. Only an unlisted type without a recognised strategy
                        ' name gets a move to the feature centre along the feature normal.
                        Select Case curCSVFeature.EnumVWMP
                            Case ENUM_VWMP.VORMONTAGEBOHRUNG,
                                 ENUM_VWMP.PLANETOPLANEOBERKANTE,
                                 ENUM_VWMP.LR,
                                 ENUM_VWMP.RECHTECKLOCH,
                                 ENUM_VWMP.PLANETOPLANE,
                                 ENUM_VWMP.LAGERINNENRING,
                                 ENUM_VWMP.KZ,
                                 ENUM_VWMP.GEKRÜMMTEFLÄCHE,
                                 ENUM_VWMP.KREISAUSSCHNITT,
                                 ENUM_VWMP.HALBRONDUNDNAHT,
                                 ENUM_VWMP.ENGEZUSAMMENBAU,
                                 ENUM_VWMP.ENGEZUSAMMENBAUPASSE,
                                 ENUM_VWMP.DOPPELTEHALBRUND,
                                 ENUM_VWMP.PLANETODOPPELTEHALBRUND,
                                 ENUM_VWMP.DOPPELTEHALBRUNDPASSE,
                                 ENUM_VWMP.PLANETOGTP,
                                 ENUM_VWMP.LAGERAUSSENRING,
                                 ENUM_VWMP.NIETL
                                ''nothing to do here
                            Case Else
                                ' Reached only when the flag is False, which means the strategy
                                ' name matched none of the TELRILIN names above.
                                Schreibe_MoveCommandToFeatureCenterAlongFeatureNormalVector(cmd, curCSVFeature.ArmAssignment, curCSVFeature)
                        End Select
                    End If

                    ' For the cap-nut strategy the approach hit is offset from the first VAP point
                    ' by the cap nut's H2 dimension; this indexes VapHits(0), so at least one VAP
                    ' hit has to exist.
                    If GenericFeatureName = "TELRILIN_HM" Then
                        Move_ToApproachHit_ByOffset(cmd,
                                                    curCSVFeature,
                                                    oVWLochMessung.VapHits(0).VP,
                                                    curCSVFeature.Normteil.Hutmutter.H2)
                    End If

                    ''--* VIW-010-126 Move command after VAP-Alignment
                    Select Case curCSVFeature.EnumVWMP
                        ' Second step: the pre-alignment after VAP. Each type group gets its own
                        ' writer (circle, four-point slot, rectangular hole or its GA/GK/HA/HK
                        ' variant), and unlisted types fall back to the hole-measurement
                        ' pre-alignment built from the position-detection hits.
                        Case ENUM_VWMP.VORMONTAGEBOHRUNG,
                             ENUM_VWMP.PLANETOPLANEOBERKANTE,
                             ENUM_VWMP.LR
                            ' Circle-based pre-alignment after VAP for the drilled-hole,
                            ' upper-edge plane and LR types.
                            oSchreibeFeatureNewBase.SchreibeMeasCircle.VorausrichtungNachVW10126(cmd)

                        Case ENUM_VWMP.RECHTECKLOCH,
                             ENUM_VWMP.PLANETOPLANE,
                             ENUM_VWMP.LAGERINNENRING,
                             ENUM_VWMP.PLANETOGTP,
                             ENUM_VWMP.LAGERAUSSENRING,
                             ENUM_VWMP.NIETL
                            ' Only this writer is followed by an explicit insertion-point reset to
                            ' the current command, which anchors the next commands directly after
                            ' what it returns.
                            oSchreibeFeatureNewBase.SchreibeLangloch.VorausrichtungLanglochNachVW10126MitVierPunkten(cmd)
                            '' Insertion point setzen
                            PPCmds.InsertionPointAfter(cmd)

                        Case ENUM_VWMP.KZ,
                             ENUM_VWMP.GEKRÜMMTEFLÄCHE,
                             ENUM_VWMP.KREISAUSSCHNITT
                            ' KZ, curved surface and circle-segment types use the rectangular-hole
                            ' writer's pre-alignment.
                            oSchreibeFeatureNewBase.SchreibeRechteckloch.VorausrichtungNachVW10126(cmd)

                        Case ENUM_VWMP.HALBRONDUNDNAHT,
                             ENUM_VWMP.ENGEZUSAMMENBAU
                            oSchreibeFeatureNewBase.SchreibeMeasCircle.VorausrichtungNachVW10126GA(cmd)

                        Case ENUM_VWMP.ENGEZUSAMMENBAUPASSE
                            oSchreibeFeatureNewBase.SchreibeMeasCircle.VorausrichtungNachVW10126GK(cmd)

                        Case ENUM_VWMP.DOPPELTEHALBRUND,
                             ENUM_VWMP.PLANETODOPPELTEHALBRUND
                            oSchreibeFeatureNewBase.SchreibeMeasCircle.VorausrichtungNachVW10126HA(cmd)

                        Case ENUM_VWMP.DOPPELTEHALBRUNDPASSE
                            oSchreibeFeatureNewBase.SchreibeMeasCircle.VorausrichtungNachVW10126HK(cmd)

                        ' Uses the field created in the constructor; it receives the
                        ' position-detection hits, which this block has just checked to be
                        ' non-empty.
                        Case Else
                            '-> B-611
                            '-> B-1702
                            '-> B-2355 
                            VorausrichtungÜberLochmessung.Schreibe_Ausrichtung_VorausrichtungÜberLochmessung(cmd,
                                                                                                           curCSVFeature,
                                                                                                           oVWLochMessung.LagebestHits)
                    End Select

                    ''--* Lochzentrum ansteuern (call sub if needed)
                    Select Case curCSVFeature.EnumVWMP
                        ' Third step: these types simply approach the hole centre again after
                        ' being pre-aligned.
                        Case ENUM_VWMP.VORMONTAGEBOHRUNG,
                             ENUM_VWMP.RECHTECKLOCH,
                             ENUM_VWMP.HALBRONDUNDNAHT,
                             ENUM_VWMP.ENGEZUSAMMENBAUPASSE,
                             ENUM_VWMP.PLANETOGTP,
                             ENUM_VWMP.LAGERAUSSENRING,
                             ENUM_VWMP.NIETL
                            ''--* Lochzentrum ansteuern
                            CType(curCSVFeature.FeatureMoves.GetCentralMoveToApproachFeatureFlipDependent, Point).ToLocalCoordinates(cmd).WriteMoveCommand(cmd)

                        ' Here the rotation, done only in a swivelled system, targets the nominal
                        ' direction of the surface rather than the hole direction, and is done
                        ' before the centre move.
                        Case ENUM_VWMP.PLANETOPLANEOBERKANTE,
                             ENUM_VWMP.LR
                            ''--* EP GESCHWENKT
                            Select Case curCSVFeature.CSVSettings.Koordinatensystem
                                Case ENUM_KOORDINATENSYSTEM.GESCHWENKT
                                    ' Not reported, like the comments above; it tells the reader
                                    ' of the program why the following alignment rotates the
                                    ' spatial axis.
                                    Schreibe_KommentarNoReport(cmd,
                                                               New String() {"Ausrichtung der Raumachse des aktuellen Koordinatensystems",
                                                                             "in Soll-Richtung der Fläche"},
                                                               curCSVFeature.ArmAssignment)
                                    oSchreibeFeatureNewBase.SchreibeVWAusrichtung.EindrehenAufSollrichtungDerFläche(cmd)
                            End Select

                            ''--* Lochzentrum ansteuern
                            CType(curCSVFeature.FeatureMoves.GetCentralMoveToApproachFeatureFlipDependent, Point).ToLocalCoordinates(cmd).WriteMoveCommand(cmd)

                        ' Like the previous group, but the secondary axis of the surface is also
                        ' rotated before the centre move.
                        Case ENUM_VWMP.PLANETOPLANE,
                             ENUM_VWMP.LAGERINNENRING,
                             ENUM_VWMP.GEKRÜMMTEFLÄCHE,
                             ENUM_VWMP.KREISAUSSCHNITT,
                             ENUM_VWMP.ENGEZUSAMMENBAU,
                             ENUM_VWMP.DOPPELTEHALBRUND,
                             ENUM_VWMP.PLANETODOPPELTEHALBRUND,
                             ENUM_VWMP.DOPPELTEHALBRUNDPASSE
                            ''--* EP GESCHWENKT
                            Select Case curCSVFeature.CSVSettings.Koordinatensystem
                                Case ENUM_KOORDINATENSYSTEM.GESCHWENKT
                                    Schreibe_KommentarNoReport(cmd,
                                                               New String() {"Ausrichtung der Raumachse des aktuellen Koordinatensystems",
                                                                             "in Soll-Richtung der Fläche"},
                                                               curCSVFeature.ArmAssignment)
                                    oSchreibeFeatureNewBase.SchreibeVWAusrichtung.EindrehenAufSollrichtungDerFläche(cmd)

                                    '' Nebenachse ausrichten für Maß X
                                    oSchreibeFeatureNewBase.SchreibeVWAusrichtung.EindrehenAufSollrichtungDerFlächeNebenachse(cmd)
                            End Select

                            ''--* Lochzentrum ansteuern
                            CType(curCSVFeature.FeatureMoves.GetCentralMoveToApproachFeatureFlipDependent, Point).ToLocalCoordinates(cmd).WriteMoveCommand(cmd)

                        ' Unlisted types get a centre move along the normal only if no TELRILIN
                        ' name matched; otherwise the position-detection moves already placed the
                        ' probe.
                        Case Else
                            ' Checking the same flag here keeps an unlisted type from being moved
                            ' to the centre along the normal a second time without
                            ' position-detection moves in between.
                            If lagebestHitsAvailable = False Then
                                Schreibe_MoveCommandToFeatureCenterAlongFeatureNormalVector(cmd,
                                                                                            curCSVFeature.ArmAssignment,
                                                                                            curCSVFeature)
                            End If

                    End Select

                    ''--* VIW-010-128 Ausrichten zu Lochsollrichtung für Genericsverwerendes Unterprogramm:
                    ''-- Exclusion of these programs
                    Select Case curCSVFeature.EnumVWMP
                        ' Fourth step, rotating back: the listed types already have their final
                        ' orientation and write nothing here.
                        Case ENUM_VWMP.VORMONTAGEBOHRUNG,
                             ENUM_VWMP.PLANETOPLANEOBERKANTE,
                             ENUM_VWMP.LR,
                             ENUM_VWMP.RECHTECKLOCH,
                             ENUM_VWMP.PLANETOPLANE,
                             ENUM_VWMP.LAGERINNENRING,
                             ENUM_VWMP.KZ,
                             ENUM_VWMP.GEKRÜMMTEFLÄCHE,
                             ENUM_VWMP.KREISAUSSCHNITT,
                             ENUM_VWMP.HALBRONDUNDNAHT,
                             ENUM_VWMP.ENGEZUSAMMENBAU,
                             ENUM_VWMP.ENGEZUSAMMENBAUPASSE,
                             ENUM_VWMP.DOPPELTEHALBRUND,
                             ENUM_VWMP.PLANETODOPPELTEHALBRUND,
                             ENUM_VWMP.DOPPELTEHALBRUNDPASSE,
                             ENUM_VWMP.PLANETOGTP,
                             ENUM_VWMP.LAGERAUSSENRING,
                             ENUM_VWMP.NIETL

                        Case Else
                            ' This mirrors the rotation written in the positioning step, with the
                            ' matrices swapped (m_FeatureKS to m_PlaneKS), so the axis rotated
                            ' into the hole direction earlier is rotated back to the plane system.
                            If IsRotateToPlaneKS Then
                                If My.Settings.IsEinDrehenUeberWinkel Then
                                    Schreibe_Ausrichten_EindrehenÜberWinkelVonMatrix1AufMatrix2_DMISLike(cmd,
                                                                                                         m_FeatureKS,
                                                                                                         m_PlaneKS,
                                                                                                         curCSVFeature,
                                                                                                         Nothing)
                                Else
                                    ' The generic-feature variant aligns to the plane, matching
                                    ' the earlier variant that aligned to the hole direction.
                                    Schreibe_Ausrichtung_EindrehenÜberGenericFeaturesAufPlane_DMISLike(cmd, curCSVFeature)
                                End If
                            End If
                    End Select
                End If

                ''--* B-727 Ausrichten über Lagerandpunkt zu Kreisbahn
                If MessStrategieName = "TELRILIN_LA" OrElse MessStrategieName = "TELRILIN_LB" OrElse MessStrategieName = "TELRILIN_LG" Then
                    ' This runs outside the position-detection block, so for LA, LB and LG the
                    ' move from the third position-detection point to the plane on top and the
                    ' plane-based pre-alignment are written even when LagebestHits is empty.
                    Schreibe_MoveCommand_LB_Between3rdstLageerkennungspunktOnCircleAndPlaneOnTop(cmd, curCSVFeature, oVWLochMessung.LagebestHits, oVWLochMessung.PlaneOnTopHits, False)
                    ' A new PLANE ID is reserved here so the plane measured on top gets a unique
                    ' name.
                    Schreibe_Ausrichtung_VorausrichtungÜberEbenenMessung_LB(cmd, curCSVFeature, oVWLochMessung.PlaneOnTopHits, GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.PLANE))
                End If

                ''--* Am Anfang des If-Blocks einrücken
                cmd = uidIF.FindCommandAndPositionCursorBehindIt

                ' The cursor was moved back to the IF command just before this, so setting the
                ' insertion point after it makes the following commands land at the start of the
                ' IF block.
                PPCmds.InsertionPointAfter(cmd)

                ''--* Create new Reference for current LoopIdentifier
                RefAlignmentID = GetCurrentAlignmentID(curCSVFeature)

            Catch ex As Exception
                ' Errors are only shown, so the program may be left partly written and the caller
                ' receives an empty alignment ID.
                System.Windows.MessageBox.Show(ex.Message, sProcedureName, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
            End Try

            ' On success this is the alignment that is current once all the commands above have
            ' been written.
            Return RefAlignmentID
        End Function

        ''' <summary>
        ''' Writes an IF SL1==1 block that prompts the operator to drive the probe into the hole
        ''' centre, takes that position as an actual point, builds a new alignment from it, and
        ''' leaves the insertion point after the jump command created at the start.
        ''' </summary>
        Public Function Schreibe_Suchlauf1_ManuelleInLochmitteFahren(ByRef cmd As PCDLRN.Command,
                                                                     ByVal curCSVFeature As ProcessINSFile.ProcessINSFile.ClsCSVFeature,
                                                                     ByVal IsRotateToPlaneKS As Boolean) As String

            ' Stays empty if anything throws; otherwise it becomes the ID of the new SL2
            ' alignment.
            Dim RefAlignmentID As String = String.Empty
            Dim sProcedureName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsSchreibeSuchlauf1", "Schreibe_Suchlauf1_ManuelleInLochmitteFahren")

            Try
                ' All Add calls below append to this collection at its insertion point; cmd only
                ' tracks the command most recently added or found.
                Dim PPCmds As PCDLRN.Commands = cmd.Parent
                Dim curPrePoint As Double = GetCurrentPrehit(cmd)
                ' The normal written into the manual point's vector and normal fields; it decides
                ' along which direction the later moves approach.
                Dim NormalVector As New Vektor3

                ' The plane normal or the feature normal is transformed from CAD into part
                ' coordinates with the module-wide DMIS matrix, depending on whether the caller
                ' rotates into the plane system.
                If IsRotateToPlaneKS Then
                    NormalVector = Transform_VectorForward_CADToPart(m_CadToPartDMISMatrix, m_PlaneNormalVector)
                Else
                    NormalVector = Transform_VectorForward_CADToPart(m_CadToPartDMISMatrix, m_FeatureNormalVector)
                End If


                ''--* Normalenvektor in Lokale Koordinaten umrechnen
                Select Case curCSVFeature.EnumVWMP
                    ' For PLANETOPLANE the transformed value is replaced by the plane normal
                    ' converted into the local coordinates at cmd, so the CAD-to-part result is
                    ' not used for that type.
                    Case ENUM_VWMP.PLANETOPLANE
                        NormalVector = m_PlaneNormalVector.ToLocalCoordinates(cmd)
                End Select
                ''--* Create UID Object
                Dim Suchlauf1UID As New ClsUID
                ' Remembers the jump command so that, after the IF block has been filled in, the
                ' insertion point can be put back behind it.
                Dim Suchlauf1InPlaneUID As New ClsUID

                Dim sTemp As String
                Dim SprungzielIDPlane As String

                ' The IF is created with a placeholder expression "1"; the real test is set
                ' further down, after the command has been found again by its unique ID.
                cmd = PPCmds.Add(PCDLRN.OBTYPE.IF_, True)
                cmd.PutText("1", PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_EXPRESSION, 0)
                ' The UID is captured right away because cmd is reused for every later Add and the
                ' IF has to be found again.
                cmd.GetUniqueID(Suchlauf1UID.Hi, Suchlauf1UID.Lo)

                '' Assign current arm Toggle-Ein/Aus
                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)

                cmd.Marked = True
                cmd.PutText("3", PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_UID4_LO, 0)

                '' Insertion point setzen
                PPCmds.InsertionPointAfter(cmd)

                ' Added right after the IF; its UID becomes the final anchor for the insertion
                ' point when this method returns.
                cmd = PPCmds.Add(PCDLRN.OBTYPE.JUMPL_, True)
                '' Assign current arm Toggle-Ein/Aus
                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                cmd.Marked = True
                cmd.PutText("3", PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_UID4_LO, 0)

                cmd.GetUniqueID(Suchlauf1InPlaneUID.Hi, Suchlauf1InPlaneUID.Lo)

                ''--* Find SL1 variable '' Find appropriate SL1 if-block

                cmd = PPCmds.FindByUniqueID(Suchlauf1UID.Hi, Suchlauf1UID.Lo)
                ' The block runs only when SL1 equals 1, which Schreibe_Suchlauf1_VariableSL1
                ' writes when the Suchlauf1 setting is NO; with YES (SL1 = 2) or an unknown
                ' setting (SL1 = 0) the manual prompt is skipped.
                cmd.SetExpression("SL1==" & 1, PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_EXPRESSION, 0)

                '' Insertion point setzen
                PPCmds.InsertionPointAfter(cmd)

                '' Einfache Lageinformation im LH "bitte fahren Sie auf die Lochmitte von {FEATURENAME}"
                sTemp = res.Read_ResX(m_Language, "PCDComment_PleaseMoveTheProbeToTheCenterOf") & " " & curCSVFeature.CSVFeatureName

                PPCmds.InsertionPointAfter(cmd)

                ' The prompt text is the localised message from the resources followed by the
                ' feature name, written into the comment's expression field.
                cmd = PPCmds.Add(PCDLRN.OBTYPE.COMMENT_CMD_, True)
                '' Assign current arm Toggle-Ein/Aus
                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                cmd.Marked = True
                cmd.PutText("", PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_TEXT, 0)
                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_INCLUDE_NL, 0)
                cmd.PutText(sTemp, PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_TEXT_EXPR_FIELD, 1)
                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_FROM_LIST, 0)
                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_INCLUDE_RV, 0)
                cmd.PutText("NO", PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_IGNORE_DESCRIP, 0)
                cmd.PutText("0", PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_REPORT_LEVEL, 0)

                ' A new unique POINT ID is reserved for the manual point; the three measurement
                ' commands below refer to it by this ID.
                SprungzielIDPlane = GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)

                '' VIW-010-211 Punkt Sprungziel PlaneInPlane
                cmd = PPCmds.Add(PCDLRN.OBTYPE.TARGET_BINARY, True)
                '' Assign current arm Toggle-Ein/Aus
                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                ' Added before the point, this command gives the jump a target in front of the
                ' manual point.
                cmd.Marked = True
                cmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_UID4_LO, 0)


                ' The point has nominal position 0,0,0 and uses the chosen normal both as its
                ' vector and as its surface normal, so only the direction is predefined and the
                ' operator's probe position supplies the location.
                cmd = PPCmds.Add(PCDLRN.OBTYPE.POINT_UV_I_J_K, True)
                '' Assign current arm Toggle-Ein/Aus
                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                cmd.Marked = True
                cmd.PutText(SprungzielIDPlane, PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_TEXT, 0)
                cmd.PutText("0", PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_FLOAT_U, 0)
                cmd.PutText("0", PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_FLOAT_V, 0)
                cmd.PutText("0", PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_FLOAT_W, 0)
                cmd.PutText(NormalVector.I.ToString, PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_FLOAT_I, 0)
                cmd.PutText(NormalVector.J.ToString, PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_FLOAT_J, 0)
                cmd.PutText(NormalVector.K.ToString, PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_FLOAT_K, 0)
                cmd.PutText("0", PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_FLOAT_DI, 0)
                cmd.PutText("0", PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_FLOAT_DJ, 0)
                cmd.PutText("0", PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_FLOAT_DK, 0)
                cmd.PutText(NormalVector.I.ToString, PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_FLOAT_NI, 0)
                cmd.PutText(NormalVector.J.ToString, PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_FLOAT_NJ, 0)
                cmd.PutText(NormalVector.K.ToString, PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_FLOAT_NK, 0)
                ' Marks the point as an actual, which makes the probe position taken when the
                ' program runs the point's value.
                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_ACTUAL, 0)

                Dim ActualCmdUIDLastPoint As New ProcessThePPCommands.ProcessThePPCommands.oCmdUid
                cmd.GetUniqueID(ActualCmdUIDLastPoint.Hi, ActualCmdUIDLastPoint.Lo)
                ' Recorded in the module-wide list of features this program writer has added, so
                ' later steps can find the point again by its UID.
                m_AddedFeatures.Add(ActualCmdUIDLastPoint)

                '' Save new reference AlignmentID: SL1.
                m_RefAlignmentID_SL1 = GetCurrentAlignmentID(curCSVFeature)
                Dim AlignmentID As String = PPCmds.CurrentAlignment.ID

                ''--* read current setting
                Dim ToleranceKreisPrüfenIstSetzen As PCDLRN.Variable = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")

                ' '  Create new Alignment
                Dim AlignmentIDSL2 As String = GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)
                ' Two instance entries for the new alignment: the value read from the setting
                ' expression and the base alignment, which is the current alignment for
                ' PLANETOPLANE and PLANETOPLANEOBERKANTE and the learn-mode alignment for all
                ' other types.
                Dim AlignmentInstance() As String
                Select Case curCSVFeature.EnumVWMP
                    Case ENUM_VWMP.PLANETOPLANE,
                         ENUM_VWMP.PLANETOPLANEOBERKANTE
                        AlignmentInstance = New String() {ToleranceKreisPrüfenIstSetzen.StringValue,
                                                          PPCmds.CurrentAlignment.ID}
                    Case Else
                        AlignmentInstance = New String() {ToleranceKreisPrüfenIstSetzen.StringValue,
                                                          m_AlignmentID_LearnMode}
                End Select

                '' Add AlignmentRem
                cmd = PPCmds.Add(PCDLRN.OBTYPE.REMLN_CMD_, True)
                '' Assign current arm Toggle-Ein/Aus
                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                cmd.Marked = True
                ' The alignment gets the newly reserved SL2 ID, which is also returned to the
                ' caller.
                cmd.PutText(AlignmentIDSL2, PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_TEXT, 0)
                cmd.PutText(AlignmentInstance(0), PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_INSTANCE, 1)
                cmd.PutText(AlignmentInstance(1), PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_INSTANCE, 2)
                cmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_ACTIVATED, 0)


                ' Kept in the module-wide field so that, once its dependent commands exist, the
                ' alignment can be found again and redrawn.
                cmd.GetUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)


                ''--* Move to first  VAP Point in our case the position of the PrePoint
                cmd = PPCmds.Add(PCDLRN.OBTYPE.MEAS_PNTS_, True)
                '' Assign current arm Toggle-Ein/Aus
                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                ' Three measurement commands follow, each referring to the manual point by ID with
                ' a different hit-set toggle, so the new alignment is built from the operator's
                ' position.
                cmd.Marked = True
                cmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_HIT_SET_LIST, 0)
                cmd.PutText(SprungzielIDPlane, PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_INSTANCE, 0)


                cmd = PPCmds.Add(PCDLRN.OBTYPE.MEAS_PNTS_, True)
                '' Assign current arm Toggle-Ein/Aus
                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                cmd.Marked = True
                cmd.SetToggleString(3, PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_HIT_SET_LIST, 0)
                cmd.PutText(SprungzielIDPlane, PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_INSTANCE, 0)



                cmd = PPCmds.Add(PCDLRN.OBTYPE.MEAS_PNTS_, True)
                '' Assign current arm Toggle-Ein/Aus
                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                cmd.Marked = True

                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_HIT_SET_LIST, 0)
                cmd.PutText(SprungzielIDPlane, PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_INSTANCE, 0)

                '' Move on last active hit and do realignment
                cmd = PPCmds.Add(PCDLRN.OBTYPE.MODIFY_DESIGN_, True)
                '' Assign current arm Toggle-Ein/Aus
                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                ' Its UID is taken next so that the cursor can come back here after the jump to
                ' the alignment for the redraw.
                cmd.Marked = True

                ''--* Add the redraw command for last alignment
                Dim CmdUidRefreshCommando As New ProcessThePPCommands.ProcessThePPCommands.oCmdUid
                cmd.GetUniqueID(CmdUidRefreshCommando.Hi, CmdUidRefreshCommando.Lo)

                '' Select  Alignment with Last Activated point
                cmd = PPCmds.FindByUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)
                ' The alignment is redrawn only after the points and the modification command that
                ' depend on it have been added.
                cmd.ReDraw()

                '' Select  next CallCommand with the current uid
                cmd = PPCmds.FindByUniqueID(CmdUidRefreshCommando.Hi, CmdUidRefreshCommando.Lo)
                ' The cursor is first returned to the modification command, then a second jump
                ' target is added for the move that follows.
                cmd = PPCmds.Add(PCDLRN.OBTYPE.TARGET_BINARY, True)
                '' Assign current arm Toggle-Ein/Aus
                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                cmd.Marked = True
                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_UID4_LO, 0)

                ' PLANETOPLANE is moved to the element centre on the approach distance along the
                ' surface vector; all other types move to the feature centre along the plane
                ' normal.
                Select Case curCSVFeature.EnumVWMP
                    Case ENUM_VWMP.PLANETOPLANE
                        ''--* Variante B
                        Dim curobjClsSchreibeFeatureMitParent_SL2_template As New ClsWritePCDCommandsFromCSVFeature(curCSVFeature, curCSVFeature.AsyncBackgroundWorker)
                        curobjClsSchreibeFeatureMitParent_SL2_template.SchreibeMove.InElementMitteAufVorhalteabstandZumVektorDerFläche(cmd)
                    Case Else
                        ''--* VariabteA
                        Schreibe_MoveCommandToFeatureCenterAlongPlaneNormalVector(cmd, curCSVFeature.ArmAssignment, curCSVFeature)
                End Select


                ''--* Insertion point setzen
                cmd = PPCmds.FindByUniqueID(Suchlauf1InPlaneUID.Hi, Suchlauf1InPlaneUID.Lo)
                ' Puts the insertion point behind the jump command, so whatever the caller writes
                ' next follows the manual block rather than the last move.
                PPCmds.InsertionPointAfter(cmd)
                ' Set only after all commands were written without an exception.
                RefAlignmentID = AlignmentIDSL2

            Catch ex As Exception
                ' On failure the message is shown and an empty string is returned, even if some
                ' commands were already added.
                System.Windows.MessageBox.Show(ex.Message, sProcedureName, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
            End Try

            Return RefAlignmentID
        End Function

        ''' <summary>
        ''' Writes a comment header and the SL1 variable whose value chooses the search-run branch
        ''' when the program runs; it has to come before the IF blocks that test SL1.
        ''' </summary>
        Public Sub Schreibe_Suchlauf1_VariableSL1(ByRef cmd As PCDLRN.Command,
                                        ByVal CurCSVFeature As ProcessINSFile.ProcessINSFile.ClsCSVFeature,
                                        Optional ByVal IsForcedLageErkennung As Boolean = False)


            Try
                ' Both commands are appended at the current insertion point of the owning
                ' collection.
                Dim PPCmds As PCDLRN.Commands = cmd.Parent

                cmd = PPCmds.Add(PCDLRN.OBTYPE.COMMENT_CMD_, True)
                '' Assign current arm Toggle-Ein/Aus
                Sub_AssignArm(cmd, CurCSVFeature.ArmAssignment, False)
                cmd.Marked = True
                ' The comment is written with its text in the expression field, so "$$ SUCHLAUF 1"
                ' appears in the program as a marker for this section.
                cmd.SetToggleString(4, PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_INCLUDE_NL, 0)
                cmd.PutText("$$ SUCHLAUF 1", PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_TEXT_EXPR_FIELD, 1)
                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_FROM_LIST, 0)

                '' Create Variable LoopIdentifier
                cmd = PPCmds.Add(PCDLRN.OBTYPE.VARIABLE_, True)
                '' Assign current arm Toggle-Ein/Aus
                Sub_AssignArm(cmd, CurCSVFeature.ArmAssignment, False)
                cmd.Marked = True
                ' The variable name must match exactly the "SL1" used in the IF expressions
                ' written by the other methods.
                cmd.PutText("SL1", PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_ID, 0)

                ' Stays "0" when the setting is neither NO nor YES, so an IF testing SL1==1 is not
                ' entered in that case.
                Dim sVariableValue As String = "0"

                Select Case CurCSVFeature.CSVSettings.Suchlauf1
                    Case ENUM_SUCHLAUF.NO
                        ' Example: Suchlauf1 = NO gives SL1 = 1, which makes the SL1==1 block of
                        ' the manual hole-centre method run.
                        sVariableValue = "1"
                        '--> C-379
                    Case ENUM_SUCHLAUF.YES
                        ' YES gives SL1 = 2, so the manual block that tests for 1 is skipped.
                        sVariableValue = "2"
                End Select

                ' Writing the value into the expression field after the name completes the
                ' assignment SL1 = value.
                cmd.PutText(sVariableValue, PCDLRN.ENUM_FIELD_TYPES.ENUM_FT_EXPRESSION, 0)
                '' Insertion point setzen
                PPCmds.InsertionPointAfter(cmd)

            Catch ex As Exception
                ' Unlike the two functions, errors here are reported through the shared
                ' GenericExeptionMessage helper instead of a message box built in place.
                GenericExeptionMessage(ex, "Schreibe_Suchlauf1_VariableSL1")
            End Try

        End Sub
    End Class

End Namespace
