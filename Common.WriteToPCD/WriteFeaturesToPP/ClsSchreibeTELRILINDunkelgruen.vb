' Generates the command sequence that measures one hole feature and inserts it into the open
' PCDLRN part program directly after a given anchor command. Schreibe_TELRILIN_Dunkelgruen
' branches on the feature's EnumVWMP value. CB, DH, EH, GB and HB follow a numbered step procedure
' driven by a ClsWritePCDCommandsFromCSVFeature helper and a precomputed hit pattern. Every other
' value takes a generic path whose rotations depend on the IsEinDrehenUeberWinkel setting. Both
' paths run in the same order: nominal-center shift, orientation, approach move, search run 1,
' plane measurement, search run 2, hole measurement, then construction of the evaluated feature
' and its quality output. Alignment and plane IDs such as m_IDMeasPlane and m_AlignmentID_SL1_1
' are written into shared members so later steps can reference them, and a secondary status bar
' shows progress until the Finally block hides it.
Imports System.ComponentModel
Imports System.Globalization
Imports Common.BasisKlassen
Imports Common.Math.WAI
Imports Common.ProcessINSFile
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.ProcessINSFile.ProcessINSFile.oCSVSettings
Imports Common.ProcessINSFile.VWLochmessung
Imports Common.WriteToPCD.NS_WritePCDCommandsFromCSVFeature
Imports Common.WriteToPCD.WriteAusrichtungNS
Imports PCDLRN

Namespace WriteFeaturesToPP
''' <summary>
''' Wraps a ClsSchreibeSuchlauf1 instance that is created once in the constructor and reused for
''' every feature written through this object.
''' </summary>
Public Class ClsSchreibeTELRILINDunkelgruen
    ''' <summary>
    ''' Shared by all calls; it writes the variable search run 1 for every type, the manual move
    ''' into the hole center on the generic path, and the shaft probing step.
    ''' </summary>
    Private ReadOnly SchreibeSuchlauf1 As ClsSchreibeSuchlauf1

    ''' <summary>
    ''' Errors are shown in a message box rather than rethrown, so construction completes even when
    ''' the search-run writer could not be created.
    ''' </summary>
    Public Sub New()
        ' Caption for the message box shown when construction fails.
        Dim StrFunctionName As String = String.Format("{0} - {1}",
                                                      "ClsSchreibeTELRILINDunkelgruen", "Sub New()")
        Try

            SchreibeSuchlauf1 = New ClsSchreibeSuchlauf1()

        Catch ex As Exception
            Windows.MessageBox.Show(ex.Message, StrFunctionName, Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the complete measurement sequence for one hole feature right after cmd. cmd is ByRef,
    ''' and the special branches reassign it to the generic plane they write, so the caller's
    ''' reference changes too. curCSVFeature supplies the type, flags, settings and step count; its
    ''' AsyncBackgroundWorker and StatusBarInfoTwo are overwritten here. Errors are caught and
    ''' shown, not rethrown.
    ''' </summary>
    Public Sub Schreibe_TELRILIN_Dunkelgruen(ByRef cmd As Command, ByVal curCSVFeature As ClsCSVFeature,
                                        ByRef AsyncBackgroundWorker As BackgroundWorker)
        ' Caption used by the catch block's message box.
        Dim StrFunctionName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}",
                                                     "ClsSchreibeTELRILINDunkelgruen", "Schreibe_TELRILIN_Dunkelgruen")
        Try
            ' Parent Command Collection in pcd.Lrn
            Dim myPCDLRNCmds As Commands = cmd.Parent
            Dim myPCDLRNApp = myPCDLRNCmds.Parent.Parent.Parent

            ' Einfügepunkt für Befehle in pcd.lrn
            myPCDLRNCmds.InsertionPointAfter(cmd)

            ' New commands land after cmd because the insertion point was set just above. This
            ' helper bundles the sub-writers for alignment, search run, plane, circle, slot,
            ' rectangle, projection and constructions, and only the CB, DH, EH, GB and HB branches
            ' call it; the generic path relies mostly on Schreibe_DMISLikeToPP.
            Dim curSchreibeVWPCDFeature As New ClsWritePCDCommandsFromCSVFeature(curCSVFeature, AsyncBackgroundWorker)

            'Erstellen aller für Lochmittelpunktes benötigter Hitlisten in Meas MCS
            Dim curVWLochmessung As ClsVWLochMessung = Module_HitPatternCaluclated.Berechne_AlleVWLochPunkteInCADReference(curCSVFeature, cmd)

#If ERZEUGEEBENENFÜRJEDENHIT Then
            ' Compiled only when ERZEUGEEBENENFÜRJEDENHIT is defined; otherwise no extra point
            ' commands are written at this point.
            Schreibe_DMISLikeToPP.Schreibe_Alle_VW_PointsForLochGruen_ToPPAsAutoVectorPoints(cmd, curCSVFeature)
#End If


            ' Beginn der Berechnung, Statusbar aktivieren

            curCSVFeature.AsyncBackgroundWorker = AsyncBackgroundWorker

            ' A fresh status object is attached for every feature, and its maximum comes from the
            ' feature's step count. Whatever path or error ends the method, the Finally block
            ' hides it again.
            curCSVFeature.StatusBarInfoTwo = New ClsStatusBarInfo
            curCSVFeature.StatusBarInfoTwo.PGBMaximum = curCSVFeature.GetStepsForVWNorm()
            curCSVFeature.StatusBarInfoTwo.ForProgressbar = ClsStatusBarInfo.ENUM_PROGRESSBAR.STATUSBARINFOTWO
            curCSVFeature.StatusBarInfoTwo.Visibility = Windows.Visibility.Visible

            ' Collects the header lines that name the procedure variant. Only the five special
            ' types add lines; for any other type the list stays empty and no header comment is
            ' written.
            Dim lstMessages As New List(Of String)
            ' Each special type chooses between two header texts with a flag on the feature:
            ' IsDurchmesserGGZehn for CB, GB and HB, IsLangesLangloch for DH, and
            ' IsLangesRechteckloch for EH.
            Select Case curCSVFeature.EnumVWMP
                ' 4.3 Ind_CB
                Case ENUM_VWMP.CB
                    If curCSVFeature.IsDurchmesserGGZehn Then
                        lstMessages.Add("Beginn der Schrittfolge für CB gemäß VW 10126-3-1: 2018-02 Seite 33")
                        lstMessages.Add("4.3.3.2 Messung Rundloch größer als 10 mm Durchmesser")
                    Else
                        lstMessages.Add("Beginn der Schrittfolge für CB gemäß VW 10126-3-1: 2018-02 Seite 30")
                        lstMessages.Add("4.3.3.1 Messung Rundloch bis 10 mm Durchmesser")
                    End If

                    ' 4.2 Ind_DH
                Case ENUM_VWMP.DH
                    If curCSVFeature.IsLangesLangloch Then
                        lstMessages.Add("Beginn der Schrittfolge für DH gemäß VW 10126-3-2: 2018-02 Seite 27")
                        lstMessages.Add("4.2.3.1 Messung langes Langloch")
                    Else
                        lstMessages.Add("Beginn der Schrittfolge für DH gemäß VW 10126-3-2: 2018-02 Seite 31")
                        lstMessages.Add("4.2.3.2 Messung kurzes Langloch")
                    End If

                    ' 4.2 Ind_EH
                Case ENUM_VWMP.EH
                    If curCSVFeature.IsLangesRechteckloch Then
                        lstMessages.Add("Beginn der Schrittfolge für EH gemäß VW 10126-3-3: 2018-02 Seite 31")
                        lstMessages.Add("4.2.3.1 Langes Reckeckloch")
                    Else
                        lstMessages.Add("Beginn der Schrittfolge für EG gemäß VW 10126-3-3: 2018-02 Seite 35")
                        lstMessages.Add("4.2.3.2 Kurzes Reckeckloch")
                    End If

                    ' 4.5 Ind_GB
                Case ENUM_VWMP.GB
                    If curCSVFeature.IsDurchmesserGGZehn Then
                        lstMessages.Add("Beginn der Schrittfolge für GB gemäß VW 10126-3-3: 2018-02 Seite 89")
                        lstMessages.Add("4.5.3.2 N-Eckloch mit eingeschlossenem Durchmesser ≥ 10 mm")
                    Else
                        lstMessages.Add("Beginn der Schrittfolge für GB gemäß VW 10126-3-3: 2018-02 Seite 86")
                        lstMessages.Add("4.5.3.1 N-Eckloch mit eingeschlossenem Durchmesser < 10 mm")
                    End If

                    ' 4.5 Ind_HB
                Case ENUM_VWMP.HB
                    ' HB appends the probing direction to its variant line; the default text
                    ' applies whenever IsMeasuredInDurchzugsRichtung is False.
                    Dim RichtungStr As String = "entgegen Durchzugsrichtung"
                    If curCSVFeature.IsMeasuredInDurchzugsRichtung Then
                        RichtungStr = "in Durchzugsrichtung"
                    End If

                    If curCSVFeature.IsDurchmesserGGZehn Then
                        lstMessages.Add("Beginn der Schrittfolge für HB gemäß VW 10126-3-1: 2018-02 Seite 89")
                        lstMessages.Add(String.Format("{0} {1}", "4.6.3.2 Kragenrundloch größer 10 mm Durchmesser", RichtungStr))
                    Else
                        lstMessages.Add("Beginn der Schrittfolge für HB gemäß VW 10126-3-1: 2018-02 Seite 79")
                        lstMessages.Add(String.Format("{0} {1}", "4.6.3.1 Kragenrundloch bis 10 mm Durchmesser", RichtungStr))
                    End If
            End Select

            ' All header lines are written as one comment block with the arm assignment. The Count
            ' check skips the comment for generic types, whose list is empty.
            If lstMessages.Count > 0 Then
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, lstMessages.ToArray, curCSVFeature.ArmAssignment)

            End If

            Dim NorminalDepthWithThicknessOffeset = curCSVFeature.ThicknessOffset

            ' Assigned only on the generic path, from the feature's strategy name. There it
            ' decides whether a second projection and slot fit are written.
            Dim TechnologyName As String = String.Empty

            ' The origin shift into the feature's nominal center is written for every type, before
            ' any rotation or move below.
            Schreibe_NPVerschiebungInDenSollmittelpunktDesFeatures(cmd, curCSVFeature)

            ' Empty case list: the special types skip this rotation. Only generic types rotate
            ' from m_CADKS to m_FeatureKS here, and only when IsEinDrehenUeberWinkel is set.
            Select Case curCSVFeature.EnumVWMP
                Case ENUM_VWMP.CB,
                     ENUM_VWMP.DH,
                     ENUM_VWMP.EH,
                     ENUM_VWMP.GB,
                     ENUM_VWMP.HB

                Case Else
                    If My.Settings.IsEinDrehenUeberWinkel Then
                        Schreibe_DMISLikeToPP.Schreibe_Ausrichten_EindrehenÜberWinkelVonMatrix1AufMatrix2_DMISLike(cmd, m_CADKS, m_FeatureKS, curCSVFeature, Nothing)
                    End If
            End Select

            ' Special types never receive the thickness offset alignment, neither here nor after
            ' the hole measurement.
            Select Case curCSVFeature.EnumVWMP
                Case ENUM_VWMP.CB,
                     ENUM_VWMP.DH,
                     ENUM_VWMP.EH,
                     ENUM_VWMP.GB,
                     ENUM_VWMP.HB

                Case Else
                    If curCSVFeature.IsMarkedForFlipVector Then
                        Dim IsTranslateCadToPartMatrix As Boolean = False
                        Dim IsTranslateCadToPartMatrixXML As Boolean = True
                        ' This offset alignment before measuring passes True as third argument and
                        ' for IsTranslateCadToPartMatrixXML. The call after the hole measurement passes
                        ' False for both, so the two calls are not interchangeable.
                        Schreibe_Ausrichtung_Offset_Thickness(cmd, curCSVFeature, True,
                                                              IsTranslateCadToPartMatrix, IsTranslateCadToPartMatrixXML)
                    End If
            End Select

            ''Part 1
            Select Case curCSVFeature.EnumVWMP
                ' CB and HB rotate only the primary axis onto the nominal surface direction. For
                ' CAD only a comment is written; ALIGNFEATUREKS and PLANEKS write the comment
                ' followed by the rotation; any other setting writes nothing.
                Case ENUM_VWMP.CB,
                     ENUM_VWMP.HB
                    ' a) Optional Ausrichten des Koordinatensystems durch den Bediener.
                    Select Case curCSVFeature.CSVSettings.Koordinatensystem
                        Case ENUM_KOORDINATENSYSTEM.CAD
                            Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Messung erfolgt in lokalen CAD Koordinatensystem"}, curCSVFeature, ENUM_SCHRITT.SCHRITT3)
                        Case ENUM_KOORDINATENSYSTEM.ALIGNFEATUREKS, ENUM_KOORDINATENSYSTEM.PLANEKS
                            Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 3: Optional: Ausrichtung der Raumachse des aktuellen Koordinatensystems",
                                                                                    "in Soll-Richtung der Fläche"}, curCSVFeature, ENUM_SCHRITT.SCHRITT3)

                            curSchreibeVWPCDFeature.SchreibeVWAusrichtung.EindrehenAufSollrichtungDerFläche(cmd)
                    End Select

                ' Same choice of coordinate system as for CB and HB, but with the secondary-axis
                ' rotation written right after the primary one.
                Case ENUM_VWMP.DH,
                     ENUM_VWMP.EH,
                     ENUM_VWMP.GB
                    ' a) Optional Ausrichten des Koordinatensystems durch den Bediener.
                    Select Case curCSVFeature.CSVSettings.Koordinatensystem
                        Case ENUM_KOORDINATENSYSTEM.CAD
                            Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Messung erfolgt in lokalen CAD Koordinatensystem"}, curCSVFeature, ENUM_SCHRITT.SCHRITT3)
                        Case ENUM_KOORDINATENSYSTEM.ALIGNFEATUREKS, ENUM_KOORDINATENSYSTEM.PLANEKS
                            Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 3: Optional: Ausrichtung der Raumachse des aktuellen Koordinatensystems",
                                                                                    "in Soll-Richtung der Fläche"}, curCSVFeature, ENUM_SCHRITT.SCHRITT3)

                            curSchreibeVWPCDFeature.SchreibeVWAusrichtung.EindrehenAufSollrichtungDerFläche(cmd)
                            curSchreibeVWPCDFeature.SchreibeVWAusrichtung.EindrehenAufSollrichtungDerFlächeNebenachse(cmd)
                    End Select

                Case Else

                    ' Ausrichtung der Raumachse des aktuellen Koordinatensystems gemäß Soll-normale Fläche
                    If My.Settings.IsEinDrehenUeberWinkel Then
                        ' Forced False before the angle-based rotation from the feature system to
                        ' the plane system. Only the later plane-to-feature rotation sets it True,
                        ' and that flag is reset straight after the call.
                        Schreibe_DMISLikeToPP.IsRecallThePreviousComputedMatrixes = False
                        Schreibe_DMISLikeToPP.Schreibe_Ausrichten_EindrehenÜberWinkelVonMatrix1AufMatrix2_DMISLike(cmd, m_FeatureKS, m_PlaneKS, curCSVFeature, Nothing)
                    Else
                        ' Without IsEinDrehenUeberWinkel, the rotation onto the plane is built
                        ' from generic features instead of from angles.
                        Schreibe_DMISLikeToPP.Schreibe_Ausrichtung_EindrehenÜberGenericFeaturesAufPlane_DMISLike(cmd, curCSVFeature)
                    End If
            End Select

            ' Verschiebung des aktuellen Koordinatensystems entlang der Raumachse
            Dim curPoint As Common.Math.WAI.Point = Nothing
            ' For the special types, the approach move comes from curVWLochmessung, the hole
            ' pattern computed at the start from the feature and cmd. Generic types move to the
            ' feature center along the plane normal instead, and curPoint stays Nothing for them.
            Select Case curCSVFeature.EnumVWMP
                Case ENUM_VWMP.CB,
                     ENUM_VWMP.DH,
                     ENUM_VWMP.EH,
                     ENUM_VWMP.GB,
                     ENUM_VWMP.HB
                    ' The central approach move, chosen according to the flip state, is converted
                    ' into local coordinates at cmd and then written as a move command.
                    curPoint = CType(curVWLochmessung.MP.Moves.GetCentralMoveToApproachFeatureFlipDependent(), Common.Math.WAI.Point).ToLocalCoordinates(cmd)
                    curPoint.WriteMoveCommand(cmd)
                Case Else
                    ' Verschiebung des aktuellen KS zur übergebenen Fläche, Verschiebung in Richtung der Raumachse
                    Schreibe_DMISLikeToPP.Schreibe_MoveCommandToFeatureCenterAlongPlaneNormalVector(cmd, curCSVFeature.ArmAssignment, curCSVFeature)
            End Select


            ' Festlegung Suchlauf 1
            Dim IsVariableSL1OrSL1_2 As Boolean = True
            ' Written for every type before the search run itself, with False as the third
            ' argument.
            SchreibeSuchlauf1.Schreibe_Suchlauf1_VariableSL1(cmd, curCSVFeature, False)

            ' Start des Suchlaufes 1
            ' Suchlauf 1

            Select Case curCSVFeature.EnumVWMP
                ' The alignment ID of search run 1 is stored in m_AlignmentID_SL1_1. Special types
                ' use the helper's search run; generic types use the manual move into the hole
                ' center with IsVariableSL1OrSL1_2 set to True.
                Case ENUM_VWMP.CB,
                     ENUM_VWMP.DH,
                     ENUM_VWMP.EH,
                     ENUM_VWMP.GB,
                     ENUM_VWMP.HB
                    m_AlignmentID_SL1_1 = curSchreibeVWPCDFeature.SchreibeSuchlauf.Suchlauf1(cmd)

                Case Else
                    m_AlignmentID_SL1_1 = SchreibeSuchlauf1.Schreibe_Suchlauf1_ManuelleInLochmitteFahren(cmd, curCSVFeature, IsVariableSL1OrSL1_2)
            End Select

            ' Suchlauf 1 Start
            Dim tmp As String = ""
            ' Shaft probing runs for every type and stores its alignment ID in
            ' m_AlignmentID_SL1_2.
            m_AlignmentID_SL1_2 = SchreibeSuchlauf1.Schreibe_Suchlauf1_Schaftantastung(cmd, curCSVFeature, tmp, IsVariableSL1OrSL1_2)

            ' Measures actual plane 1, using the step numbering of each type's procedure.
            ' m_IDMeasPlane first receives the measured plane and is then overwritten with the
            ' result of EbeneInRichtungEbene. Every later intersection with m_IDMeasPlane
            ' therefore uses that second feature.
            Select Case curCSVFeature.EnumVWMP
                Case ENUM_VWMP.CB,
                     ENUM_VWMP.GB
                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 18: Messung der Ebene mit 3 Punkten im Abstand zum Lochrand von 3 mm"}, curCSVFeature,
                                                                     ENUM_SCHRITT.SCHRITT18)
                    m_IDMeasPlane = curSchreibeVWPCDFeature.SchreibePlane.MessungIstEbene1(cmd)

                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 19: Ausrichtung der Raumachse des aktuellen KS in Normalenrichtung der Istebene 1",
                                    "Schritt 20: Verschiebung des aktuellen KS in die Istebene 1 in Richtung der Raumachse"},
                                                                              curCSVFeature, ENUM_SCHRITT.SCHRITT19)
                    ' Ausrichtung der Raumachse des aktuellen KS in Normalenrichtung der Istebene 1
                    curSchreibeVWPCDFeature.SchreibeVWAusrichtung.EindrehenAufIstebene1(cmd)

                    ' Verschiebung des aktuellen KS in die Istebene 1 in Richtung der Raumachse
                    m_IDMeasPlane = curSchreibeVWPCDFeature.SchreibeGenericFeature.EbeneInRichtungEbene(cmd)

                ' DH makes the same three calls as CB and GB. Its comment texts name 4 plane
                ' points and step numbers 16 to 18.
                Case ENUM_VWMP.DH
                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 16: Messung der Ebene mit 4 Punkten im Abstand zum Soll-Lochrand von 3 mm"}, curCSVFeature,
                                                                     ENUM_SCHRITT.SCHRITT16)
                    m_IDMeasPlane = curSchreibeVWPCDFeature.SchreibePlane.MessungIstEbene1(cmd)

                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 17: Ausrichtung der Raumachse des aktuellen KS in Normalenrichtung der Istebene 1",
                                    "Schritt 18: Verschiebung des aktuellen KS in die Istebene 1 in Richtung der Raumachse"},
                                                                              curCSVFeature, ENUM_SCHRITT.SCHRITT17)
                    ' Ausrichtung der Raumachse des aktuellen KS in Normalenrichtung der Istebene 1
                    curSchreibeVWPCDFeature.SchreibeVWAusrichtung.EindrehenAufIstebene1(cmd)

                    ' Verschiebung des aktuellen KS in die Istebene 1 in Richtung der Raumachse
                    m_IDMeasPlane = curSchreibeVWPCDFeature.SchreibeGenericFeature.EbeneInRichtungEbene(cmd)


                ' EH follows the same sequence under step numbers 23 to 25, with 4 points named in
                ' its comment.
                Case ENUM_VWMP.EH
                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 23: Messung einer Ebene mit 4 Punkten im Abstand zum Lochrand von 3 mm"}, curCSVFeature,
                                                                     ENUM_SCHRITT.SCHRITT23)
                    m_IDMeasPlane = curSchreibeVWPCDFeature.SchreibePlane.MessungIstEbene1(cmd)

                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 24: Ausrichtung der Raumachse des aktuellen KS in Normalenrichtung der Istebene 1",
                                    "Schritt 25: Verschiebung des aktuellen KS in die Istebene 1 in Richtung der Raumachse"},
                                                                              curCSVFeature, ENUM_SCHRITT.SCHRITT24)
                    ' Ausrichtung der Raumachse des aktuellen KS in Normalenrichtung der Istebene 1
                    curSchreibeVWPCDFeature.SchreibeVWAusrichtung.EindrehenAufIstebene1(cmd)

                    ' Verschiebung des aktuellen KS in die Istebene 1 in Richtung der Raumachse
                    m_IDMeasPlane = curSchreibeVWPCDFeature.SchreibeGenericFeature.EbeneInRichtungEbene(cmd)

                ' HB makes the same calls as CB; only the comment text differs, placing the points
                ' relative to the radius run-out.
                Case ENUM_VWMP.HB  ' Kragenrundloch wie TELRILIN EG
                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 18: Messung einer Ebene mit 3 Punkten im Abstand von 3 mm vom",
                                                                           "Radienauslauf der Lochung"}, curCSVFeature, ENUM_SCHRITT.SCHRITT18)
                    m_IDMeasPlane = curSchreibeVWPCDFeature.SchreibePlane.MessungIstEbene1(cmd)

                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 19: Ausrichtung der Raumachse des aktuellen KS in Normalenrichtung der Istebene 1",
                                    "Schritt 20: Verschiebung des aktuellen KS in die Istebene 1 in Richtung der Raumachse"},
                                                                              curCSVFeature, ENUM_SCHRITT.SCHRITT19)
                    ' Ausrichtung der Raumachse des aktuellen KS in Normalenrichtung der Istebene 1
                    curSchreibeVWPCDFeature.SchreibeVWAusrichtung.EindrehenAufIstebene1(cmd)

                    ' Verschiebung des aktuellen KS in die Istebene 1 in Richtung der Raumachse
                    m_IDMeasPlane = curSchreibeVWPCDFeature.SchreibeGenericFeature.EbeneInRichtungEbene(cmd)

                ' Generic types measure the plane through the shared feature writer. When
                ' angle-based rotation is off, m_IDMeasPlane later feeds the construction of the
                ' plane system.
                Case Else
                    'Messung einer Ebene mit 3 Punkten nach dem dritten Zeitzeichen
                    ' oder etwa 0,5/1,0 mm vom Loch - Rand (je nach Materialstärke)
                    m_IDMeasPlane = ClsSharedSchreibeFeature.Messung_Ebene(cmd, curCSVFeature)
            End Select


            ' Verschiebung des aktuellen Koordinatensystems entlang der Raumachse
            Select Case curCSVFeature.EnumVWMP
                ' The approach point is converted again at the current cmd, after the plane
                ' alignments written above. This second curPoint is the one CB, DH, GB and HB
                ' later write again during evaluation.
                Case ENUM_VWMP.CB,
                     ENUM_VWMP.DH,
                     ENUM_VWMP.EH,
                     ENUM_VWMP.GB,
                     ENUM_VWMP.HB
                    curPoint = CType(curVWLochmessung.MP.Moves.GetCentralMoveToApproachFeatureFlipDependent(), Common.Math.WAI.Point).ToLocalCoordinates(cmd)
                    curPoint.WriteMoveCommand(cmd)

                Case Else
                    Schreibe_DMISLikeToPP.Schreibe_MoveCommandToFeatureCenterAlongPlaneNormalVector(cmd, curCSVFeature.ArmAssignment,
                                                                                                   curCSVFeature)
            End Select

            'Grob auer schnell
            Schreibe_DMISLikeToPP.Schreibe_Suchlauf2_CNCSucheLochmitte_DMISLike(cmd, curCSVFeature)

            ' After search run 2, the special types rotate onto the nominal hole direction only
            ' when the setting is ALIGNFEATUREKS; any other setting leaves the current alignment
            ' unchanged. DH, EH and GB also rotate the secondary axis.
            Select Case curCSVFeature.EnumVWMP
                Case ENUM_VWMP.CB,
                     ENUM_VWMP.HB

                    Select Case curCSVFeature.CSVSettings.Koordinatensystem
                        Case ENUM_KOORDINATENSYSTEM.ALIGNFEATUREKS
                            ' ............Ausrichtung des Koordinatensystems der Messung des Langlochespas.
                            Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, "Ausrichtung der Raumachse des aktuellen Koordinatensystems in Soll-Richtung des Rundlochs",
                                                                             curCSVFeature.ArmAssignment)
                            curSchreibeVWPCDFeature.SchreibeVWAusrichtung.EindrehenAufSollLochrichtung(cmd)

                        Case Else

                    End Select

                Case ENUM_VWMP.DH,
                     ENUM_VWMP.EH,
                     ENUM_VWMP.GB
                    Select Case curCSVFeature.CSVSettings.Koordinatensystem
                        Case ENUM_KOORDINATENSYSTEM.ALIGNFEATUREKS
                            ' ............Ausrichtung des Koordinatensystems der Messung des Langlochespas.
                            Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, "Ausrichtung der Raumachse des aktuellen Koordinatensystems in Soll-Richtung des Rechteckloches",
                                                                             curCSVFeature.ArmAssignment)
                            curSchreibeVWPCDFeature.SchreibeVWAusrichtung.EindrehenAufSollLochrichtung(cmd)
                            curSchreibeVWPCDFeature.SchreibeVWAusrichtung.EindrehenAufSollLochrichtungNebenachse(cmd)

                        Case Else

                    End Select

                Case Else
                    ' 2 Teil Teilmit der Erstellung der FeatureKS

                    If My.Settings.IsEinDrehenUeberWinkel Then
                        ' Set True only for this plane-to-feature rotation; the other two
                        ' angle-based rotations on the generic path set it False first.
                        Schreibe_DMISLikeToPP.IsRecallThePreviousComputedMatrixes = True

                        Schreibe_DMISLikeToPP.Schreibe_Ausrichten_EindrehenÜberWinkelVonMatrix1AufMatrix2_DMISLike(cmd, m_PlaneKS, m_FeatureKS, curCSVFeature, Nothing)

                        ' The variable IsRecallThePreviousComputedMatrixes must set to False after each calling of Schreibe_Ausrichten_EindrehenÜberWinkelVonMatrix1AufMatrix2_DMISLike()
                        Schreibe_DMISLikeToPP.IsRecallThePreviousComputedMatrixes = False
                    Else
                        ' The non-angle variant builds the feature system from features instead.
                        Schreibe_DMISLikeToPP.Schreibe_Ausrichtung_ErstelleFeatureKS_DMISLike(cmd, curCSVFeature)
                    End If

            End Select


            ' The tilt of the hole axis is aligned for every type except DH and EH, and only when
            ' the computed hole pattern has alignment hits. An empty AlignHits list skips the
            ' step.
            Select Case curCSVFeature.EnumVWMP
                Case ENUM_VWMP.DH,
                     ENUM_VWMP.EH
                Case Else
                    ' Ausrichtung Kippung der Lochachse

                    If curVWLochmessung.AlignHits.Count > 0 Then
                        Schreibe_Ausrichtung_Lochnebenachse(cmd, curCSVFeature)
                    End If

            End Select

            ' A circle ID is drawn up front as a default. Every branch that reads it first
            ' replaces it with the ID of the circle or slot it constructs.
            Dim IDCircleTELRILIN As String = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.CIRCLE)
            ' Filled only by the EH rectangle measurement, and read only by the short-rectangle
            ' construction further down.
            Dim strSquareSlotID As String = String.Empty

            ' Measures the hole contour. CB, GB and HB use single points through the circle
            ' writer, DH uses the slot writer, EH the rectangle writer, and generic types use
            ' Schreibe_FeatureMessungLochDunkelgruen_DMISLike.
            Select Case curCSVFeature.EnumVWMP
                Case ENUM_VWMP.CB
                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 21: Messung von 4 Punkten in der Lochung bei einer Eintauchtiefe von", "0,3 mm bei Stahl, 0,5 mm bei Aluminium "},
                                                                    curCSVFeature, ENUM_SCHRITT.SCHRITT21)

                    curSchreibeVWPCDFeature.SchreibeMeasCircle.MessungNachVW10126MitEinzelpunkten(cmd)


                Case ENUM_VWMP.DH
                    curSchreibeVWPCDFeature.SchreibeLangloch.MessungNachVW10126DH(cmd)

                Case ENUM_VWMP.EH
                    ' Only EH keeps the returned feature ID, because the short rectangle builds
                    ' its line from it instead of from a fitted slot.
                    strSquareSlotID = curSchreibeVWPCDFeature.SchreibeRechteckloch.MessungNachVW10126(cmd)

                Case ENUM_VWMP.GB
                    ' Bei einem N-Eck kann entschieden werden mit wieviel Punkten gemessen werden soll
                    ' Beachte: der Punkt wird in der Mitte der Seite gemessen

                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 21: Messung des N-Eckloches mit N Punkten in der Lochung, immer in der Mitte der jeweiligen Seite,",
                                                                                "bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"},
                                                                    curCSVFeature, ENUM_SCHRITT.SCHRITT21)

                    curSchreibeVWPCDFeature.SchreibeMeasCircle.MessungNachVW10126MitEinzelpunkten(cmd)

                Case ENUM_VWMP.HB
                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 21: Messung von 4 Punkten in der Lochung bei einer Eintauchtiefe von",
                                                                           "ca. 0,5 mm vom Radienauslauf (in Eintauchrichtung)"},
                                                                           curCSVFeature, ENUM_SCHRITT.SCHRITT21)

                    curSchreibeVWPCDFeature.SchreibeMeasCircle.MessungNachVW10126MitEinzelpunkten(cmd)


                Case Else
                    Schreibe_DMISLikeToPP.Schreibe_FeatureMessungLochDunkelgruen_DMISLike(cmd, curCSVFeature)

            End Select

            ' Generic types marked for a flip vector get the thickness offset alignment after the
            ' hole measurement, with False for all three flags, followed by a constructed
            ' alignment plane.
            Select Case curCSVFeature.EnumVWMP
                Case ENUM_VWMP.DH,
                        ENUM_VWMP.EH,
                        ENUM_VWMP.CB,
                        ENUM_VWMP.GB,
                        ENUM_VWMP.HB

                Case Else
                    ' Ausrichtung Offsetverschiebung in Richtung Dickenoffset
                    If curCSVFeature.IsMarkedForFlipVector Then
                        Dim IsTranslateCadToPartMatrix As Boolean = False
                        Dim IsTranslateCadToPartMatrixXML As Boolean = False
                        Schreibe_Ausrichtung_Offset_Thickness(cmd, curCSVFeature, False, IsTranslateCadToPartMatrix, IsTranslateCadToPartMatrixXML)

                        Schreibe_DMISLikeToPP.Schreibe_ConstructedAlignment_Plane(cmd, curCSVFeature)
                    End If

            End Select


            ' Generic path only. It rotates back from the feature system to the plane system, or
            ' builds the plane system from m_IDMeasPlane, and moves to the feature center along
            ' the plane normal. It moves further by MoveDistance when IsMoveAfter is set, and then
            ' recalls the evaluation alignment.
            Select Case curCSVFeature.EnumVWMP
                Case ENUM_VWMP.DH,
                        ENUM_VWMP.EH,
                        ENUM_VWMP.CB,
                        ENUM_VWMP.GB,
                        ENUM_VWMP.HB

                Case Else
                    ' Ausrichten der Raumachse des aktuellen Koordinatensystems in Normalenrichtung der Ebene 1 (gemessene Ebene)
                    If My.Settings.IsEinDrehenUeberWinkel Then
                        Schreibe_DMISLikeToPP.IsRecallThePreviousComputedMatrixes = False

                        Schreibe_DMISLikeToPP.Schreibe_Ausrichten_EindrehenÜberWinkelVonMatrix1AufMatrix2_DMISLike(cmd, m_FeatureKS, m_PlaneKS, curCSVFeature, Nothing)
                    Else
                        Schreibe_DMISLikeToPP.Schreibe_Ausrichtung_ErstellePlaneKS_DMISLike(cmd, m_IDMeasPlane, curCSVFeature)
                    End If

                    Schreibe_DMISLikeToPP.Schreibe_MoveCommandToFeatureCenterAlongPlaneNormalVector(cmd, curCSVFeature.ArmAssignment,
                                                                                                           curCSVFeature)

                    If My.Settings.IsMoveAfter Then
                        Schreibe_DMISLikeToPP.Schreibe_MoveCommandToFeatureCenterAlongPlaneNormalVectorWithDistance(cmd, My.Settings.MoveDistance,
                                                                                                           curCSVFeature.ArmAssignment)
                    End If

                    Schreibe_DMISLikeToPP.Schreibe_RecallAlignment_RücksprungInsAKS_DMISLike(cmd, curCSVFeature)
            End Select

            'Part3 Sollebene1 festlegen
            'Festlegung Sollebene2


            Dim IDOfSollebene2 As String = String.Empty
            ' A plane ID is drawn for every type, but only the five special branches use it; the
            ' generic path obtains its own Sollebene 2 instead.
            Dim IDSollebene1 As String = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.PLANE)

            ' CB and HB build nominal plane 1 through the hole center, normal to the nominal hole
            ' direction. They project the hits, fit a circle, and lay a line through its center
            ' normal to plane 1. That line is intersected with actual plane 1, and nominal plane 2
            ' passes through the intersection parallel to plane 1. The circle is then projected
            ' onto plane 2 and reported.
            Select Case curCSVFeature.EnumVWMP
                Case ENUM_VWMP.CB,
                     ENUM_VWMP.HB


                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 22: Erzeugung einer Sollebene im Lochmittelpunkt, normal zur Soll-Lochrichtung"}, curCSVFeature,
                                            ENUM_SCHRITT.SCHRITT22)

                    ' cmd is replaced with the command returned by WriteGenericPlane. The
                    ' following calls in this branch, and the caller through ByRef, therefore use
                    ' that plane command as their anchor.
                    cmd = curCSVFeature.MathAttibutesMTA.LineInSolllochRichtungCAD.ToLocalCoordinates(cmd).WriteGenericPlane(cmd, IDSollebene1)

                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 23: Projektion der Istpunkte 6 bis 9 auf die Sollebene 1"}, curCSVFeature,
                             ENUM_SCHRITT.SCHRITT23)

                    ' Only the hits at measuring depth, chosen according to the flip state, are
                    ' projected. The circle fit below takes its points from
                    ' GetProjectedFeatureHits.
                    curSchreibeVWPCDFeature.SchreibeProjection.PunkteInEbene(cmd, curVWLochmessung.GetFeatureHitsAtMeasureDepthFlipDependent.HitsList, IDSollebene1)


                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 24: Erzeugung eines Kreises aus den Projektionspunkten 1 bis 4"}, curCSVFeature,
                             ENUM_SCHRITT.SCHRITT24)

                    ' Erzeugung des Kreises aus den Projektionspunkten 1 bis 4.
                    IDCircleTELRILIN = Schreibe_DMISLikeToPP.Schreibe_ConstructedCircle_Festfit3D(cmd,
                             GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.CIRCLE), curCSVFeature,
                             curVWLochmessung.GetProjectedFeatureHits())

                    ' The line is built from IDCircleTELRILIN, which the fit just above has set to
                    ' the constructed circle.
                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 25: Erzeugung einer Linie durch den Kreismittelpunkt des Projektionskreises 1",
                                                                            "und senkrecht zur Sollebene 1"}, curCSVFeature,
             ENUM_SCHRITT.SCHRITT25)

                    ' Erzeugung der Linie 1
                    Dim curLine1 As Command

                    curLine1 = curSchreibeVWPCDFeature.SchreibeConstGerade.InElementSenkrechtZuEbene(cmd, IDCircleTELRILIN, IDSollebene1)


                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 26: Verschneidung der Linie 1 mit der Istebene 1"}, curCSVFeature,
             ENUM_SCHRITT.SCHRITT26)


                    ' Erzeugung des Istpunktes 1
                    Dim IDIstPCDPoint1_1 As String
                    ' Point 1 is the intersection of the line with m_IDMeasPlane, the plane last
                    ' set by EbeneInRichtungEbene; only its ID is kept.
                    IDIstPCDPoint1_1 = curSchreibeVWPCDFeature.SchreibeConstPunkt.SchnittpunktLineMitEbene(cmd, curLine1.ID, m_IDMeasPlane, False).ID


                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 27: Erzeugung einer Sollebene im Schnittpunkt 1, normal zur Soll-Lochrichtung"}, curCSVFeature,
                             ENUM_SCHRITT.SCHRITT27)


                    ' Nominal plane 2 passes through point 1 and stays parallel to nominal plane
                    ' 1.
                    Dim curPlane2 As Command = curSchreibeVWPCDFeature.SchreibeConstPlane.InElementParallelZuEbene(cmd, IDIstPCDPoint1_1, IDSollebene1)

                    '' Verschiebung des Aktuellen Koordinatensystems entlang der Raumachse
                    curPoint.WriteMoveCommand(cmd)


                    ' Before this step, the move to curPoint from the second approach is written
                    ' again. The evaluation alignment is recalled after all constructions and
                    ' before the projection that produces the output.
                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 28: Aktivierung des Auswertekoordinatensystems"}, curCSVFeature,
         ENUM_SCHRITT.SCHRITT28)

                    Schreibe_DMISLikeToPP.Schreibe_RecallAlignment_RücksprungInsAKS_DMISLike(cmd, curCSVFeature)

                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 29: Projektion des Projektionskreises 1 auf die Sollebene 2 und",
                                            "Ausgabe Kreismittelpunkt sowie optional Durchmesser des Projektionskreises 2"}, curCSVFeature,
         ENUM_SCHRITT.SCHRITT29)

                    ' The fitted circle, not the individual points, is projected onto plane 2. The
                    ' last argument is True here, as in the slot projections of DH and long EH.
                    curSchreibeVWPCDFeature.SchreibeProjection.KreisInEbene(cmd, IDCircleTELRILIN, curPlane2.ID, True)

                    ' Every special branch, and the generic branch too, ends with this quality
                    ' criterion call using output type value 2.
                    Schreibe_DMISLikeToPP.Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, curCSVFeature, Nothing, CType(2, ENUM_DIM_OUTPUTTYPE), Nothing)

                ' DH follows the CB sequence with a round slot instead of a circle, under step
                ' numbers 35 to 42.
                Case ENUM_VWMP.DH
                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 35: Erzeugung einer Sollebene im Lochmittelpunkt, normal zur Soll-Lochrichtung"}, curCSVFeature,
                                        ENUM_SCHRITT.SCHRITT35)

                    cmd = curCSVFeature.MathAttibutesMTA.LineInSolllochRichtungCAD.ToLocalCoordinates(cmd).WriteGenericPlane(cmd, IDSollebene1)

                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 36: Projektion der Istpunkte 10, 11, 12 und 13, 14, 15 auf die Sollebene 1"}, curCSVFeature,
                                                    ENUM_SCHRITT.SCHRITT36)

                    curSchreibeVWPCDFeature.SchreibeProjection.PunkteInEbene(cmd, curVWLochmessung.GetFeatureHitsAtMeasureDepthFlipDependent.HitsList, IDSollebene1)

                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 37: Erzeugung eines Langloches aus den Projektionspunkten 1 bis 6"}, curCSVFeature,
             ENUM_SCHRITT.SCHRITT37)

                    'Erzeugung eines "Constructed Slot" aus den Projektionspunkten 1 bis 6
                    IDCircleTELRILIN = Schreibe_DMISLikeToPP.Schreibe_ConstructedRoundSlot_Festfit3D(cmd,
             GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.SLOT), curCSVFeature,
             curVWLochmessung.GetProjectedFeatureHits())

                    ' The slot ID returned by the fit has replaced IDCircleTELRILIN and now
                    ' anchors the perpendicular line.
                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 38: Erzeugung einer Linie durch den Mittelpunkt von Langloch 1 und senkrecht zur Sollebene 1"}, curCSVFeature,
                                          ENUM_SCHRITT.SCHRITT38)

                    Dim curLine2 As Command = curSchreibeVWPCDFeature.SchreibeConstGerade.InElementSenkrechtZuEbene(cmd, IDCircleTELRILIN, IDSollebene1)

                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 39: Verschneidung der Istlinie 2 mit der Istebene 1"}, curCSVFeature,
             ENUM_SCHRITT.SCHRITT39)

                    Dim IDPCDPoint1 As String = curSchreibeVWPCDFeature.SchreibeConstPunkt.SchnittpunktLineMitEbene(cmd, curLine2.ID, m_IDMeasPlane, False).ID

                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 40: Erzeugung einer Sollebene im Schnittpunkt 1, normal zur Soll-Lochrichtung "}, curCSVFeature,
                                            ENUM_SCHRITT.SCHRITT40)

                    Dim curPlane As Command = curSchreibeVWPCDFeature.SchreibeConstPlane.InElementParallelZuEbene(cmd, IDPCDPoint1, IDSollebene1)

                    '' Verschiebung des Aktuellen Koordinatensystems entlang der Raumachse
                    curPoint.WriteMoveCommand(cmd)

                    ' The move written just before reuses curPoint from the second approach move.
                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 41: Aktivierung des Auswertekoordinatensystems"}, curCSVFeature,
                      ENUM_SCHRITT.SCHRITT41)

                    Schreibe_DMISLikeToPP.Schreibe_RecallAlignment_RücksprungInsAKS_DMISLike(cmd, curCSVFeature)

                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 42: Projektion von Langloch 1 auf die Sollebene 2 und",
                                            "Ausgabe Langlochmittelpunkt, sowie optional Länge und Breite"}, curCSVFeature,
         ENUM_SCHRITT.SCHRITT42)

                    ' The slot is projected with LanglochInEbene, the same method the long
                    ' rectangle uses.
                    curSchreibeVWPCDFeature.SchreibeProjection.LanglochInEbene(cmd, IDCircleTELRILIN, curPlane.ID, True)

                    Schreibe_DMISLikeToPP.Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, curCSVFeature, Nothing, CType(2, ENUM_DIM_OUTPUTTYPE), Nothing)

                ' EH splits on IsLangesRechteckloch. The long case fits a square slot and projects
                ' it like DH. The short case builds its line from the measured rectangle's ID and
                ' reports only the intersection point.
                Case ENUM_VWMP.EH

                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 37: Erzeugung einer Sollebene im Lochmittelpunkt, normal zur Soll-Lochrichtung"}, curCSVFeature,
                      ENUM_SCHRITT.SCHRITT37)
                    cmd = curCSVFeature.MathAttibutesMTA.LineInSolllochRichtungCAD.ToLocalCoordinates(cmd).WriteGenericPlane(cmd, IDSollebene1)

                    If curCSVFeature.IsLangesRechteckloch Then
                        Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 38: Projektion der Istpunkte 12 bis 17 auf die Sollebene 1"}, curCSVFeature,
                                 ENUM_SCHRITT.SCHRITT38)

                        curSchreibeVWPCDFeature.SchreibeProjection.PunkteInEbene(cmd, curVWLochmessung.GetFeatureHitsAtMeasureDepthFlipDependent.HitsList, IDSollebene1)

                        Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 39: Erzeugung eines Rechteckloches aus den Projektionspunkten 1 bis 6"}, curCSVFeature,
                                 ENUM_SCHRITT.SCHRITT39)

                        ' The fitted square slot's ID replaces IDCircleTELRILIN for the line and
                        ' the final projection.
                        IDCircleTELRILIN = Schreibe_DMISLikeToPP.Schreibe_ConstructedSquareSlot_Festfit3D(cmd,
                                 GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.SLOT), curCSVFeature,
                                 curVWLochmessung.GetProjectedFeatureHits())

                        Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 40: Erzeugung einer Linie senkrecht zur Sollebene 1 und durch den Mittelpunkt von Rechteck 1"}, curCSVFeature,
                 ENUM_SCHRITT.SCHRITT40)

                        Dim tmpLine0 As Command
                        tmpLine0 = curSchreibeVWPCDFeature.SchreibeConstGerade.InElementSenkrechtZuEbene(cmd, IDCircleTELRILIN, IDSollebene1)

                        Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 41: Verschneidung der Istlinie 3 mit der Istebene 1"}, curCSVFeature,
                 ENUM_SCHRITT.SCHRITT41)

                        Dim tmpPoint0 As Command
                        tmpPoint0 = curSchreibeVWPCDFeature.SchreibeConstPunkt.SchnittpunktLineMitEbene(cmd, tmpLine0.ID, m_IDMeasPlane, False)

                        Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 42: Erzeugung einer Sollebene im Schnittpunkt 1, normal zur Soll-Lochrichtung"}, curCSVFeature,
                 ENUM_SCHRITT.SCHRITT42)

                        Dim tmpPlane0 As Command
                        tmpPlane0 = curSchreibeVWPCDFeature.SchreibeConstPlane.InElementParallelZuEbene(cmd, tmpPoint0.ID, IDSollebene1)

                        '' Verschiebung des Aktuellen Koordinatensystems entlang der Raumachse
                        curPoint = CType(curVWLochmessung.MP.Moves.GetCentralMoveToApproachFeatureFlipDependent(), Common.Math.WAI.Point).ToLocalCoordinates(cmd)
                        ' Unlike the other branches, the long EH case converts the approach point
                        ' again at the current cmd before writing the move.
                        curPoint.WriteMoveCommand(cmd)

                        Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 43: Aktivierung des Auswertekoordinatensystems"}, curCSVFeature,
             ENUM_SCHRITT.SCHRITT43)

                        Schreibe_DMISLikeToPP.Schreibe_RecallAlignment_RücksprungInsAKS_DMISLike(cmd, curCSVFeature)

                        Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 44: Projektion von Rechteck 1 auf die Sollebene 2 und",
                                                "Ausgabe Rechtecklochmittelpunkt, sowie optional Länge und Breite"}, curCSVFeature,
             ENUM_SCHRITT.SCHRITT44)

                        curSchreibeVWPCDFeature.SchreibeProjection.LanglochInEbene(cmd, IDCircleTELRILIN, tmpPlane0.ID, True)
                    Else
                        ' The short case skips the square slot fit, plane 2 and the move; its line
                        ' starts from strSquareSlotID, set by the rectangle measurement.
                        Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Wenn die Definition kurzes Langloch zutrifft, dann weiter mit Schritt 40."}, curCSVFeature,
                 ENUM_SCHRITT.SCHRITT40)

                        Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 40: Erzeugung einer Linie senkrecht zur Sollebene 1 und durch den Symmetriepunkt 6"}, curCSVFeature,
                 ENUM_SCHRITT.SCHRITT40)

                        Dim tmpLine1 As Command
                        tmpLine1 = curSchreibeVWPCDFeature.SchreibeConstGerade.InElementSenkrechtZuEbene(cmd, strSquareSlotID, IDSollebene1)

                        Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 41: Verschneidung der Istlinie 3 mit der Istebene 1"}, curCSVFeature,
                 ENUM_SCHRITT.SCHRITT41)

                        ' Unlike the other intersections, this call passes True as its last
                        ' argument. After it, the short case goes straight to recalling the
                        ' evaluation alignment.
                        curSchreibeVWPCDFeature.SchreibeConstPunkt.SchnittpunktLineMitEbene(cmd, tmpLine1.ID, m_IDMeasPlane, True)

                        Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Wenn die Definition kurzes Langloch zutrifft, dann weiter mit Schritt 43"}, curCSVFeature,
                 ENUM_SCHRITT.SCHRITT42)

                        Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 43: Aktivierung des Auswertekoordinatensystems"}, curCSVFeature,
             ENUM_SCHRITT.SCHRITT43)

                        Schreibe_DMISLikeToPP.Schreibe_RecallAlignment_RücksprungInsAKS_DMISLike(cmd, curCSVFeature)

                        Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 44: Ausgabe Schnittpunkt 1 (Rechtecklochmittelpunkt)"}, curCSVFeature,
             ENUM_SCHRITT.SCHRITT44)
                    End If

                    ' One quality output call serves both EH cases.
                    Schreibe_DMISLikeToPP.Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, curCSVFeature, Nothing, CType(2, ENUM_DIM_OUTPUTTYPE), Nothing)

                ' GB makes the same calls as CB; only its step texts speak of N points instead of
                ' four.
                Case ENUM_VWMP.GB

                    'N Punkte Kreis führen zum Kreis der durch diese Punkte geht
                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 22: Erzeugung einer Sollebene im Lochmittelpunkt, normal zur Soll-Lochrichtung"}, curCSVFeature,
                                            ENUM_SCHRITT.SCHRITT22)

                    cmd = curCSVFeature.MathAttibutesMTA.LineInSolllochRichtungCAD.ToLocalCoordinates(cmd).WriteGenericPlane(cmd, IDSollebene1)

                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 23: Schritt 23: Projektion der Istpunkte 6 bis X auf die Sollebene 1"}, curCSVFeature,
                             ENUM_SCHRITT.SCHRITT23)

                    curSchreibeVWPCDFeature.SchreibeProjection.PunkteInEbene(cmd, curVWLochmessung.GetFeatureHitsAtMeasureDepthFlipDependent.HitsList, IDSollebene1)

                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 24: Erzeugung eines Kreises aus den Projektionspunkten 1 bis N"}, curCSVFeature,
                             ENUM_SCHRITT.SCHRITT24)

                    IDCircleTELRILIN = Schreibe_DMISLikeToPP.Schreibe_ConstructedCircle_Festfit3D(cmd,
                         GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.CIRCLE), curCSVFeature,
                         curVWLochmessung.GetProjectedFeatureHits())

                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 25: Erzeugung einer Linie durch den Kreismittelpunkt des Projektionskreises 1 und senkrecht zur Sollebene 1"}, curCSVFeature,
                             ENUM_SCHRITT.SCHRITT25)


                    Dim curLine2 As Command = curSchreibeVWPCDFeature.SchreibeConstGerade.InElementSenkrechtZuEbene(cmd, IDCircleTELRILIN, IDSollebene1)

                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 26: Verschneidung der Linie 1 mit der Istebene 1"}, curCSVFeature,
             ENUM_SCHRITT.SCHRITT26)

                    Dim IDIstPCDPoint1_1 As String
                    IDIstPCDPoint1_1 = curSchreibeVWPCDFeature.SchreibeConstPunkt.SchnittpunktLineMitEbene(cmd, curLine2.ID, m_IDMeasPlane, False).ID

                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 27: Erzeugung einer Sollebene im Schnittpunkt 1, normal zur Soll-Lochrichtung"}, curCSVFeature,
                             ENUM_SCHRITT.SCHRITT27)

                    'Erzeugung der Sollbene 2
                    Dim curPlane2 As Command = curSchreibeVWPCDFeature.SchreibeConstPlane.InElementParallelZuEbene(cmd, IDIstPCDPoint1_1, IDSollebene1)

                    '' Verschiebung des Aktuellen Koordinatensystems entlang der Raumachse
                    curPoint.WriteMoveCommand(cmd)

                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 28: Aktivierung des Auswertekoordinatensystems"}, curCSVFeature,
         ENUM_SCHRITT.SCHRITT28)

                    Schreibe_DMISLikeToPP.Schreibe_RecallAlignment_RücksprungInsAKS_DMISLike(cmd, curCSVFeature)

                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 29: Projektion des Projektionskreises 1 auf die Sollebene 2 und",
                                            "Ausgabe Kreismittelpunkt sowie optional Durchmesser des Projektionskreises 2"}, curCSVFeature,
         ENUM_SCHRITT.SCHRITT29)

                    curSchreibeVWPCDFeature.SchreibeProjection.KreisInEbene(cmd, IDCircleTELRILIN, curPlane2.ID, True)

                    Schreibe_DMISLikeToPP.Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, curCSVFeature, Nothing, CType(2, ENUM_DIM_OUTPUTTYPE), Nothing)

                ' Generic evaluation: project the measured hits into the nominal plane and fit a
                ' round slot from the projected hits. Sollebene 2 is then derived from that slot
                ' and the projected point collection.
                Case Else

                    ' Returns the ID of the projected point collection. This first call passes
                    ' Nothing as its last argument; the second projection passes IDOfSollebene2.
                    Dim IDColOfMeasPointsInPCDCMD As String = Schreibe_DMISLikeToPP.Schreibe_ProjektionDerLochGruenPunkteInSollebene(cmd, "$$ PUNKTPROJEKTION IN SOLLEBENE FUER", curCSVFeature, curVWLochmessung.FeatHits, Nothing)
                    TechnologyName = curCSVFeature.MST.StrategyName

                    ' Ind_DH, Ind_EH, Ind_HB, Laser, Plasma immer mit Strategy 2
                    IDCircleTELRILIN = Schreibe_DMISLikeToPP.Schreibe_ConstructedRoundSlot_Festfit3D(cmd,
                                    GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.SLOT), curCSVFeature,
                                    curVWLochmessung.GetProjectedFeatureHits())

                    ' Festlegung Sollebene 2
                    IDOfSollebene2 = Schreibe_DMISLikeToPP.Schreibe_Sollebene2Festlegen(cmd, IDCircleTELRILIN, IDColOfMeasPointsInPCDCMD, curCSVFeature, Nothing)

                    TechnologyName = curCSVFeature.MST.StrategyName
                    ' Only the strategy TELRILIN_IH projects again into Sollebene 2 and fits a second
                    ' slot named after the feature itself. Every other strategy keeps the slot
                    ' from the first projection.
                    If TechnologyName = "TELRILIN_IH" Then
                        ' The return value of the second fit is not stored, so IDCircleTELRILIN
                        ' keeps the slot from the first projection.
                        Schreibe_DMISLikeToPP.Schreibe_ProjektionDerLochGruenPunkteInSollebene(cmd, "$$ PUNKTPROJEKTION IN SOLLEBENE2 FUER", curCSVFeature, curVWLochmessung.FeatHits, IDOfSollebene2)
                        Schreibe_DMISLikeToPP.Schreibe_ConstructedRoundSlot_Festfit3D(cmd,
                                                                            curCSVFeature.CSVFeatureName, curCSVFeature,
                             curVWLochmessung.GetProjectedFeatureHits())

                    End If

                    ' Quality output with the same output type value as the special branches.
                    Schreibe_DMISLikeToPP.Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, curCSVFeature, Nothing, CType(2, ENUM_DIM_OUTPUTTYPE), Nothing)

                    ' Hides the status bar and reports it; the Finally block repeats the same two
                    ' calls on every path.
                    curCSVFeature.StatusBarInfoTwo.Visibility = Windows.Visibility.Hidden
                    curCSVFeature.AsyncBackgroundWorker.ReportProgress(-1, curCSVFeature.StatusBarInfoTwo)

            End Select

        Catch objException As Exception
            ' An exception ends the remaining steps. Commands already inserted stay in the
            ' program, and the error is shown instead of being passed to the caller.
            Windows.MessageBox.Show(objException.Message, StrFunctionName, Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
        Finally
            ' Runs after success and after errors, so the secondary status bar does not stay
            ' visible once this method returns.
            curCSVFeature.StatusBarInfoTwo.Visibility = Windows.Visibility.Hidden
            curCSVFeature.AsyncBackgroundWorker.ReportProgress(-1, curCSVFeature.StatusBarInfoTwo)
        End Try

    End Sub


End Class
End Namespace
