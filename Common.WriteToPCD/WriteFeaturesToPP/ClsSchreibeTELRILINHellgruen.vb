Imports Common.Math
Imports Common.ProcessINSFile.VWLochmessung
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.WriteToPCD.NS_WritePCDCommandsFromCSVFeature
Imports PCDLRN
Namespace WriteFeaturesToPP
''' <summary>
''' Holds the two helper writers that the measurement function reuses for every feature; these are
''' the class's only fields, so one instance can serve successive calls for different features.
''' </summary>
Public Class ClsSchreibeTELRILINHellgruen
#Region "Module represents DMIS Helper File in WearDMIS: 1_ Common Inspections_05_Hellgruen.HEL"

    ''' <summary>
    ''' Writes the measured feature for EnumVWMP values outside the six norm cases, using the
    ''' feature's measure depth, the calculated hit points and an ID chosen by strategy name.
    ''' </summary>
    Private ReadOnly FeatureMessungLochHellgruen As ClsFeatureMessungLochHellgruen
    ''' <summary>
    ''' Writes search run 1: the variable SL1 run for every type, the manual move into the hole
    ''' centre for non-norm types, and the shaft probing whose result becomes m_AlignmentID_SL1_2.
    ''' </summary>
    Private ReadOnly SchreibeSuchlauf1 As ClsSchreibeSuchlauf1

    ''' <summary>
    ''' Builds both helpers. If either constructor throws, the message is shown instead of the
    ''' exception propagating, and any field not yet assigned stays Nothing.
    ''' </summary>
    Sub New()

        Dim StrProcedureName As String = $"{NameOf(ClsSchreibeTELRILINHellgruen)} - Sub New()"
        Try

            FeatureMessungLochHellgruen = New ClsFeatureMessungLochHellgruen()
            SchreibeSuchlauf1 = New ClsSchreibeSuchlauf1()

        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, StrProcedureName, System.Windows.MessageBoxButton.OK,
                                    System.Windows.MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Appends the whole measurement sequence for curCSVFeature behind cmd and returns True once
    ''' every phase has been written. It returns False when recalling the evaluation alignment
    ''' fails, or when any exception occurs; in that case the message is shown first.
    ''' AsyncBackgroundWorker is optional and is also stored on the feature, which reports inner
    ''' progress through it.
    ''' </summary>
    Public Function Schreibe_TELRILIN_Hellgruen(ByRef cmd As PCDLRN.Command,
                                                                            curCSVFeature As ClsCSVFeature,
                                                                            Optional ByRef AsyncBackgroundWorker As System.ComponentModel.BackgroundWorker = Nothing) As Boolean
        Dim blnResult As Boolean = False
        ' Used as the title of the error message box, so a failure names this class and function.
        Dim StrProcedureName As String = $"{NameOf(ClsSchreibeTELRILINHellgruen)} - {NameOf(Schreibe_TELRILIN_Hellgruen)}"
        Try


            ' Only when m_IsXMLFileAskedFor is False: the PCDLRN insertion point is moved directly
            ' after cmd, so the commands written next land behind it. The parent chain is then
            ' walked from the command list up to the part program and the application.
            If m_IsXMLFileAskedFor = False Then
                Dim col As PCDLRN.Commands = cmd.Parent
                col.InsertionPointAfter(cmd)
                Dim PCD_PartProgs As PCDLRN.IPartProgram = col.Parent
                Dim PCDMainApplication As PCDLRN.Application = PCD_PartProgs.Parent.Parent
            End If

            ' Per-call writer bound to this feature and worker; its sub-writers (alignment, moves,
            ' search, plane, circle, slot, rectangle, projection) produce all the norm-specific
            ' commands below.
            Dim oSchreibeAutoMeasure As New ClsWritePCDCommandsFromCSVFeature(curCSVFeature, AsyncBackgroundWorker)

            ' Calculates the hole's hit points in CAD reference from the feature and cmd. The
            ' result later supplies FeatHits for the generic measurement, AlignHits for the
            ' secondary-axis alignment, and the flip-dependent prehit distance for VW_LG moves.
            Dim oVWLochmessung As ClsVWLochMessung = Module_HitPatternCaluclated.Berechne_AlleVWLochPunkteInCADReference(curCSVFeature, cmd)

            curCSVFeature.AsyncBackgroundWorker = AsyncBackgroundWorker

            ' A fresh status object drives the inner progress bar. Its maximum is the feature's
            ' step count, and it is shown here and hidden again only on the successful path at the
            ' end.
            curCSVFeature.StatusBarInfoTwo = New BasisKlassen.ClsStatusBarInfo
            curCSVFeature.StatusBarInfoTwo.PGBMaximum = curCSVFeature.GetStepsForVWNorm
            curCSVFeature.StatusBarInfoTwo.ForProgressbar = BasisKlassen.ClsStatusBarInfo.ENUM_PROGRESSBAR.INNERPROGRESSBAR
            curCSVFeature.StatusBarInfoTwo.Visibility = System.Windows.Visibility.Visible
            ' Receives exactly two header lines: the norm page for the chosen procedure, then the
            ' section number with its title.
            Dim HeaderInfo As New List(Of String)


            Select Case curCSVFeature.EnumVWMP

                Case ENUM_VWMP.VWRUNDLOCH
                    ' IsDurchmesserGGZehn selects the section for diameters of 10 mm and above, as
                    ' opposed to the smaller-diameter section. The same flag is used for VW_GA and
                    ' VWKRAGENRUNDLOCH.
                    If curCSVFeature.IsDurchmesserGGZehn = True Then
                        HeaderInfo.Add("Beginn der Schrittfolge für CA gemäß VW 10126-3-1: 2018-02 Seite 20")
                        HeaderInfo.Add("4.2.3.2" & " Messung Rundloch größer als 10 mm Durchmesser")
                    Else
                        HeaderInfo.Add("Beginn der Schrittfolge für CA gemäß VW 10126-3-1: 2018-02 Seite 17")
                        HeaderInfo.Add("4.2.3.1" & " Messung Rundloch bis 10 mm Durchmesser")

                    End If
                    ' The header is written as a comment without a report entry and is tagged with
                    ' the feature's arm assignment; every branch ends with this same call.
                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, HeaderInfo.ToArray, curCSVFeature.ArmAssignment)

                Case ENUM_VWMP.VWLANGLOCH

                    If curCSVFeature.IsLangesLangloch = True Then
                        HeaderInfo.Add("Beginn der Schrittfolge für DG gemäß VW 10126-3-2: 2018-02 Seite 12")
                        HeaderInfo.Add("4.1.3.1" & " Langes Langloch")
                    Else
                        HeaderInfo.Add("Beginn der Schrittfolge für DG gemäß VW 10126-3-2: 2018-02 Seite 15")
                        HeaderInfo.Add("4.1.3.2" & " Kurzes Langloch")
                    End If
                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, HeaderInfo.ToArray, curCSVFeature.ArmAssignment)

                Case ENUM_VWMP.VWRECHTECKLOCH

                    If curCSVFeature.IsLangesRechteckloch = True Then
                        HeaderInfo.Add("Beginn der Schrittfolge für EG gemäß VW 10126-3-3: 2018-02 Seite 13")
                        HeaderInfo.Add("4.1.3.1" & " Langes Reckeckloch")
                    Else
                        HeaderInfo.Add("Beginn der Schrittfolge für EG gemäß VW 10126-3-3: 2018-02 Seite 17")
                        HeaderInfo.Add("4.1.3.2" & " Kurzes Reckeckloch")
                    End If
                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, HeaderInfo.ToArray, curCSVFeature.ArmAssignment)

                Case ENUM_VWMP.VW_GA

                    If curCSVFeature.IsDurchmesserGGZehn = True Then
                        HeaderInfo.Add("Beginn der Schrittfolge für GA gemäß VW 10126-3-3: 2018-02 Seite 20")
                        HeaderInfo.Add("4.4.3.2" & " Messung N-Eckloch mit eingeschlossenem ∅ ≥ 10 mm")
                    Else
                        HeaderInfo.Add("Beginn der Schrittfolge für GA gemäß VW 10126-3-3: 2018-02 Seite 74")
                        HeaderInfo.Add("4.4.3.1" & " Messung N-Eckloch mit eingeschlossenem ∅ < 10mm")
                    End If
                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, HeaderInfo.ToArray, curCSVFeature.ArmAssignment)

                Case ENUM_VWMP.VWKRAGENRUNDLOCH
                    ' Defaults to the "in Durchzugsrichtung" wording. IsDefinedGegenläufig on the
                    ' MTA attributes switches to the opposite wording, which is then appended to
                    ' either section title.
                    Dim strGegenläufig As String = "in Durchzugsrichtung"
                    If curCSVFeature.MathAttibutesMTA.IsDefinedGegenläufig = True Then
                        strGegenläufig = "entgegen Durchzugsrichtung"
                    End If
                    If curCSVFeature.IsDurchmesserGGZehn = True Then
                        HeaderInfo.Add("Beginn der Schrittfolge für HA gemäß VW 10126-3-1: 2018-02 Seite 61")
                        HeaderInfo.Add("4.5.3.2" & " Kragenrundloch  ∅ ≥ 10 mm " & strGegenläufig)
                    Else
                        HeaderInfo.Add("Beginn der Schrittfolge für HA gemäß VW 10126-3-1: 2018-02 Seite 59")
                        HeaderInfo.Add("4.5.3.1" & " Kragenrundloch ∅ < 10mm " & strGegenläufig)
                    End If
                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, HeaderInfo.ToArray, curCSVFeature.ArmAssignment)


                Case ENUM_VWMP.VW_LG

                    If curCSVFeature.IsLangesLangloch = True Then
                        ' Within each length, IsMeasuredInDurchzugsRichtung picks the table, so
                        ' VW_LG has four header variants, Tabelle 15 to 18.
                        If curCSVFeature.IsMeasuredInDurchzugsRichtung = True Then
                            HeaderInfo.Add("Beginn der Schrittfolge für LG gemäß VW 10126-3-2: 2018-02 Seite 67 (Tabelle 15)")
                            HeaderInfo.Add("4.4.3.1" & " Langes Kragenlangloch in Durchzugsrichtung")
                        Else
                            HeaderInfo.Add("Beginn der Schrittfolge für LG gemäß VW 10126-3-2: 2018-02 Seite 71 (Tabelle 16)")
                            HeaderInfo.Add("4.4.3.2" & " Langes Kragenlangloch entgegen Durchzugsrichtung")
                        End If

                    Else
                        If curCSVFeature.IsMeasuredInDurchzugsRichtung = True Then
                            HeaderInfo.Add("Beginn der Schrittfolge für LG gemäß VW 10126-3-2: 2018-02 Seite 74 (Tabelle 17)")
                            HeaderInfo.Add("4.4.3.3" & " Kurzes Kragenlangloch in Durchzugsrichtung")
                        Else
                            HeaderInfo.Add("Beginn der Schrittfolge für LG gemäß VW 10126-3-2: 2018-02 Seite 77 (Tabelle 18)")
                            HeaderInfo.Add("4.4.3.4" & " Kurzes Kragenlangloch entgegen Durchzugsrichtung")
                        End If
                    End If
                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, HeaderInfo.ToArray, curCSVFeature.ArmAssignment)
            End Select

            ' Shifts the origin into the feature's nominal centre for every type, before the step
            ' 3 alignment is written.
            WriteAusrichtungNS.Module_NPVerschiebungAufCSVFeature.Schreibe_NPVerschiebungInDenSollmittelpunktDesFeatures(cmd, curCSVFeature)

            Dim strFarbe As String = String.Empty



            ' Step 3 depends on the coordinate system setting. CAD only notes that measurement
            ' stays in the local CAD system. WEAR and PPS add a rotation onto the nominal hole
            ' direction, and for every norm type except VWRUNDLOCH and VWKRAGENRUNDLOCH they also
            ' rotate onto the surface's secondary axis. Any other setting writes nothing.
            Select Case curCSVFeature.EnumVWMP

                Case ENUM_VWMP.VWRUNDLOCH,
                            ENUM_VWMP.VWKRAGENRUNDLOCH

                    Select Case curCSVFeature.CSVSettings.Koordinatensystem
                        Case oCSVSettings.ENUM_KOORDINATENSYSTEM.CAD
                            Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Messung erfolgt in lokalen CAD Koordinatensystem"},
                                                         curCSVFeature, ENUM_SCHRITT.SCHRITT_3)
                        Case oCSVSettings.ENUM_KOORDINATENSYSTEM.WEAR, oCSVSettings.ENUM_KOORDINATENSYSTEM.PPS
                            Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 3: Optional: Ausrichtung der Raumachse des aktuellen Koordinatensystems",
                                          "in Soll-Lochrichtung"},
                                                         curCSVFeature, ENUM_SCHRITT.SCHRITT_3)
                            oSchreibeAutoMeasure.SchreibeVWAusrichtung.EindrehenAufSollLochrichtung(cmd)
                        Case Else

                    End Select
                Case ENUM_VWMP.VWLANGLOCH
                    Select Case curCSVFeature.CSVSettings.Koordinatensystem
                        Case oCSVSettings.ENUM_KOORDINATENSYSTEM.CAD
                            Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Messung erfolgt in lokalen CAD Koordinatensystem"},
                                                     curCSVFeature, ENUM_SCHRITT.SCHRITT_3)
                        Case oCSVSettings.ENUM_KOORDINATENSYSTEM.WEAR, oCSVSettings.ENUM_KOORDINATENSYSTEM.PPS
                            Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 3: Optional: Ausrichtung der Raumachse des aktuellen Koordinatensystems",
                                                                                "in Soll-Lochrichtung des Langloches"},
                                                                 curCSVFeature, ENUM_SCHRITT.SCHRITT_3)
                            oSchreibeAutoMeasure.SchreibeVWAusrichtung.EindrehenAufSollLochrichtung(cmd)
                            oSchreibeAutoMeasure.SchreibeVWAusrichtung.EindrehenAufSollrichtungDerFlächeNebenachse(cmd)

                        Case Else

                    End Select

                Case ENUM_VWMP.VWRECHTECKLOCH
                    Select Case curCSVFeature.CSVSettings.Koordinatensystem
                        Case oCSVSettings.ENUM_KOORDINATENSYSTEM.CAD
                            Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Messung erfolgt in lokalen CAD Koordinatensystem"},
                                                         curCSVFeature, ENUM_SCHRITT.SCHRITT_3)
                        Case oCSVSettings.ENUM_KOORDINATENSYSTEM.WEAR, oCSVSettings.ENUM_KOORDINATENSYSTEM.PPS
                            Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 3: Optional: Ausrichtung der Raumachse des aktuellen Koordinatensystems in Soll-Lochrichtung und",
                                          "Ausrichtung einer Ebenenachse in Soll-Lochrichtung der Längsachse des Rechteckloches"},
                                                         curCSVFeature, ENUM_SCHRITT.SCHRITT_3)
                            oSchreibeAutoMeasure.SchreibeVWAusrichtung.EindrehenAufSollLochrichtung(cmd)
                            oSchreibeAutoMeasure.SchreibeVWAusrichtung.EindrehenAufSollrichtungDerFlächeNebenachse(cmd)

                        Case Else

                    End Select

                Case ENUM_VWMP.VW_GA
                    Select Case curCSVFeature.CSVSettings.Koordinatensystem
                        Case oCSVSettings.ENUM_KOORDINATENSYSTEM.CAD
                            Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Messung erfolgt in lokalen CAD Koordinatensystem"},
                                                curCSVFeature, ENUM_SCHRITT.SCHRITT_3)
                        Case oCSVSettings.ENUM_KOORDINATENSYSTEM.WEAR, oCSVSettings.ENUM_KOORDINATENSYSTEM.PPS
                            Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 3: Optional: Ausrichtung der Raumachse des aktuellen KS in Soll-Richtung der Fläche",
                                          "und Ausrichtung einer Ebenenachse auf eine Linie, die durch zwei gegenüberliegende",
                                          "Eckpunkte des N-Eckloches verläuft"},
                                                            curCSVFeature, ENUM_SCHRITT.SCHRITT_3)
                            oSchreibeAutoMeasure.SchreibeVWAusrichtung.EindrehenAufSollLochrichtung(cmd)
                            oSchreibeAutoMeasure.SchreibeVWAusrichtung.EindrehenAufSollrichtungDerFlächeNebenachse(cmd)

                        Case Else
                    End Select


                Case ENUM_VWMP.VW_LG
                    Select Case curCSVFeature.CSVSettings.Koordinatensystem
                        Case oCSVSettings.ENUM_KOORDINATENSYSTEM.CAD
                            Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Messung erfolgt in lokalen CAD Koordinatensystem"},
                                                         curCSVFeature, ENUM_SCHRITT.SCHRITT_3)
                        Case oCSVSettings.ENUM_KOORDINATENSYSTEM.WEAR, oCSVSettings.ENUM_KOORDINATENSYSTEM.PPS
                            Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 3: Optional: Ausrichtung der Raumachse des aktuellen Koordinatensystems in Soll-Lochrichtung und",
                                          "Ausrichtung einer Ebenenachse in Soll-Lochrichtung der Längsachse des Kragenlangloches"},
                                                         curCSVFeature, ENUM_SCHRITT.SCHRITT_3)
                            oSchreibeAutoMeasure.SchreibeVWAusrichtung.EindrehenAufSollLochrichtung(cmd)
                            oSchreibeAutoMeasure.SchreibeVWAusrichtung.EindrehenAufSollrichtungDerFlächeNebenachse(cmd)

                        Case Else

                    End Select

                Case Else
                    ' Non-norm types always get a rotation here. When the user setting
                    ' IsEinDrehenUeberWinkel is set, it is done by angle from m_CADKS onto
                    ' m_FeatureKS; otherwise it is done via generic features onto the plane.
                    If My.Settings.IsEinDrehenUeberWinkel = True Then
                        Schreibe_DMISLikeToPP.Schreibe_Ausrichten_EindrehenÜberWinkelVonMatrix1AufMatrix2_DMISLike(cmd, m_CADKS, m_FeatureKS, curCSVFeature, Nothing)
                    Else
                        Schreibe_DMISLikeToPP.Schreibe_Ausrichtung_EindrehenÜberGenericFeaturesAufPlane_DMISLike(cmd, curCSVFeature)
                    End If

            End Select

            ' Norm types skip this. Other types marked for vector flip get a thickness offset
            ' alignment before measuring. This call passes True with IsTranslateCadToPartMatrixXML
            ' True, whereas the matching call after measurement passes False for both.
            Select Case curCSVFeature.EnumVWMP
                Case ENUM_VWMP.VWRUNDLOCH,
                        ENUM_VWMP.VWLANGLOCH,
                        ENUM_VWMP.VWRECHTECKLOCH,
                        ENUM_VWMP.VW_GA,
                        ENUM_VWMP.VWKRAGENRUNDLOCH,
                        ENUM_VWMP.VW_LG

                Case Else
                    If curCSVFeature.IsMarkedForFlipVector = True Then
                        Dim IsTranslateCadToPartMatrix As Boolean = False
                        Dim IsTranslateCadToPartMatrixXML As Boolean = True
                        Module_OffsetAusrichtung.Schreibe_Ausrichtung_Offset_Thickness(cmd,
                                                                                                                                                                curCSVFeature,
                                                                                                                                                                        True,
                                                                                                                                                                                IsTranslateCadToPartMatrix, IsTranslateCadToPartMatrixXML)
                    End If
            End Select


            'Schritt 7 ff: Soll-Lochbereich fahren
            Select Case curCSVFeature.EnumVWMP
                ' Approach before search run 1. Five norm types move to the element centre at
                ' prehit distance along the surface vector, with an extra distance of 0. VW_LG
                ' uses the flip-dependent prehit distance from the hit calculation. Other types
                ' move along the feature normal vector.
                Case ENUM_VWMP.VWRUNDLOCH,
                        ENUM_VWMP.VWLANGLOCH,
                        ENUM_VWMP.VWRECHTECKLOCH,
                        ENUM_VWMP.VW_GA,
                        ENUM_VWMP.VWKRAGENRUNDLOCH
                    'Move by Central vector
                    oSchreibeAutoMeasure.SchreibeMove.InElementMitteAufVorhalteabstandZumVektorDerFlächeMitAbstand(cmd, 0)

                Case ENUM_VWMP.VW_LG
                    Dim dblPrehitDistance As Double = oVWLochmessung.GetPrehitDistanceFlipDependent
                    oSchreibeAutoMeasure.SchreibeMove.InElementMitteZumVektorDerFläche(cmd, dblPrehitDistance)

                Case Else
                    Schreibe_DMISLikeToPP.Schreibe_MoveCommandToFeatureCenterAlongFeatureNormalVector(cmd, curCSVFeature.ArmAssignment, curCSVFeature)

            End Select


            ' BooSwap starts False and is passed to both the manual centre move and the shaft
            ' probing. The variable SL1 run written next is written for every type before the
            ' type-specific run.
            Dim BooSwap As Boolean = False
            'Schritt 11: Suchlauf 1(Tastung)
            SchreibeSuchlauf1.Schreibe_Suchlauf1_VariableSL1(cmd, curCSVFeature, False)
            ' The ID returned by search run 1 is kept in m_AlignmentID_SL1_1. Norm types use the
            ' per-call search writer; all others use the manual move into the hole centre.
            Select Case curCSVFeature.EnumVWMP
                Case ENUM_VWMP.VWRUNDLOCH, ENUM_VWMP.VWLANGLOCH, ENUM_VWMP.VWRECHTECKLOCH, ENUM_VWMP.VW_GA, ENUM_VWMP.VWKRAGENRUNDLOCH, ENUM_VWMP.VW_LG
                    'DMIS Interface File: Write AlignmentUpdate_SL1_1 as ALS with ID m_AlignmentID_SL1_1
                    m_AlignmentID_SL1_1 = oSchreibeAutoMeasure.SchreibeSuchlauf.Suchlauf1(cmd)

                Case Else
                    m_AlignmentID_SL1_1 = SchreibeSuchlauf1.Schreibe_Suchlauf1_ManuelleInLochmitteFahren(cmd, curCSVFeature, BooSwap)

            End Select


            'Schritt 12: Messung Schaftantastung
            m_AlignmentID_SL1_2 = SchreibeSuchlauf1.Schreibe_Suchlauf1_Schaftantastung(cmd, curCSVFeature, "", BooSwap)
            ' Step texts for the plane measurement of VWLANGLOCH and VW_LG. Every other type keeps
            ' the single empty line, and these arrays are only read in the slot branch below.
            Dim strKommentar0 As String() = {""}
            Dim strKommentar1 As String() = {""}
            Select Case curCSVFeature.EnumVWMP
                Case ENUM_VWMP.VWLANGLOCH
                    strKommentar0 = {"Schritt 16: Messung der Ebene mit 4 Punkten im Abstand zum Soll-Lochrand von 3 mm"}
                Case ENUM_VWMP.VW_LG
                    strKommentar0 = {"Schritt 16: Messung der Ebene mit 4 Punkten im Abstand von 3 mm vom Radienauslauf des Kragen"}
            End Select

            ' Plane phase. In every norm branch m_IDMeasPlane is assigned twice: first the
            ' measured plane 1, then, after the rotation onto that plane, the plane written in
            ' plane direction. Only the second ID reaches the projection step. Step numbers in the
            ' comments differ by type, following each procedure's table.
            Select Case curCSVFeature.EnumVWMP

                Case ENUM_VWMP.VWRUNDLOCH, ENUM_VWMP.VW_GA

                    Schreibe_KommentarNoReport(cmd, New String() {"Schritt 18: Messung der Ebene mit 3 Punkten im Abstand zum Lochrand von 3 mm"},
                                                         curCSVFeature, ENUM_SCHRITT.SCHRITT_18)

                    m_IDMeasPlane = oSchreibeAutoMeasure.SchreibePlane.MessungIstEbene1(cmd)


                    Schreibe_KommentarNoReport(cmd, New String() {"Schritt 19: Ausrichtung der Raumachse des aktuellen KS in Normalenrichtung der Istebene 1",
                                                  "Schritt 20: Verschiebung des aktuellen KS in die Istebene 1 in Richtung der Raumachse"},
                                                         curCSVFeature, ENUM_SCHRITT.SCHRITT_19)
                    oSchreibeAutoMeasure.SchreibeVWAusrichtung.EindrehenAufIstebene1(cmd)
                    m_IDMeasPlane = oSchreibeAutoMeasure.SchreibeGenericFeature.EbeneInRichtungEbene(cmd)

                    ' Moves to the feature centre on the new plane, taking the flip-dependent
                    ' central approach move and converting it to local coordinates of the current
                    ' alignment before writing it.
                    curCSVFeature.FeatureMoves.GetCentralMoveToApproachFeatureFlipDependent().ToLocalCoordinates(cmd).WriteMoveCommand(cmd)


                ' Slot types measure the plane, rotate onto it, and move to the element centre at
                ' prehit distance along the nominal hole direction before writing the plane in
                ' plane direction. The VWRUNDLOCH/VW_GA branch writes that plane first and moves
                ' afterwards.
                Case ENUM_VWMP.VWLANGLOCH, ENUM_VWMP.VW_LG

                    strKommentar1 = {"Schritt 17: Ausrichtung der Raumachse des aktuellen KS in Normalenrichtung der Istebene 1",
                                       "Schritt 18: Verschiebung des aktuellen KS in die Istebene 1 in Richtung der Raumachse"}
                    Schreibe_KommentarNoReport(cmd, strKommentar0, curCSVFeature, ENUM_SCHRITT.SCHRITT_16)
                    m_IDMeasPlane = oSchreibeAutoMeasure.SchreibePlane.MessungIstEbene1(cmd)
                    Schreibe_KommentarNoReport(cmd, strKommentar1, curCSVFeature, ENUM_SCHRITT.SCHRITT_18)
                    oSchreibeAutoMeasure.SchreibeVWAusrichtung.EindrehenAufIstebene1(cmd)

                    'Move level with CAD plane in feature direction
                    oSchreibeAutoMeasure.SchreibeMove.InElementMitteAufVorhalteabstandZumVektorDerLochSollrichtung(cmd)

                    m_IDMeasPlane = oSchreibeAutoMeasure.SchreibeGenericFeature.EbeneInRichtungEbene(cmd)

                ' The rectangle branch has the same order as the slot branch, but uses steps 23 to
                ' 25 and a 4-point plane.
                Case ENUM_VWMP.VWRECHTECKLOCH

                    Schreibe_KommentarNoReport(cmd, New String() {"Schritt 23: Messung einer Ebene mit 4 Punkten im Abstand zum Lochrand von 3 mm"},
                                                 curCSVFeature, ENUM_SCHRITT.SCHRITT_23)
                    m_IDMeasPlane = oSchreibeAutoMeasure.SchreibePlane.MessungIstEbene1(cmd)

                    Schreibe_KommentarNoReport(cmd, New String() {"Schritt 24: Ausrichtung der Raumachse des aktuellen KS in Normalenrichtung der Istebene 1",
                                                  "Schritt 25: Verschiebung des aktuellen KS in die Istebene 1 in Richtung der Raumachse"},
                                                       curCSVFeature, ENUM_SCHRITT.SCHRITT_25)
                    oSchreibeAutoMeasure.SchreibeVWAusrichtung.EindrehenAufIstebene1(cmd)

                    'Move level with CAD plane in feature direction
                    oSchreibeAutoMeasure.SchreibeMove.InElementMitteAufVorhalteabstandZumVektorDerLochSollrichtung(cmd)

                    m_IDMeasPlane = oSchreibeAutoMeasure.SchreibeGenericFeature.EbeneInRichtungEbene(cmd)


                Case ENUM_VWMP.VWKRAGENRUNDLOCH
                    Schreibe_KommentarNoReport(cmd, New String() {"Schritt 18: Schritt 18: Messung der Ebene mit 3 Punkten im Abstand von 3 mm vom",
                                  "Radienauslauf der Lochung"}, curCSVFeature, ENUM_SCHRITT.SCHRITT_18)


                    m_IDMeasPlane = oSchreibeAutoMeasure.SchreibePlane.MessungIstEbene1(cmd)


                    Schreibe_KommentarNoReport(cmd, New String() {"Schritt 19: Ausrichtung der Raumachse des aktuellen KS in Normalenrichtung der Istebene 1",
                                 "Schritt 20: Verschiebung des aktuellen KS in die Istebene 1 in Richtung der Raumachse"},
                                                         curCSVFeature, ENUM_SCHRITT.SCHRITT_19)
                    oSchreibeAutoMeasure.SchreibeVWAusrichtung.EindrehenAufIstebene1(cmd)

                    m_IDMeasPlane = oSchreibeAutoMeasure.SchreibeGenericFeature.EbeneInRichtungEbene(cmd)

                    'Schritt 22: Move to Center of Feature on feature plane
                    curCSVFeature.FeatureMoves.GetCentralMoveToApproachFeatureFlipDependent().ToLocalCoordinates(cmd).WriteMoveCommand(cmd)

                ' Other types move to the feature centre along the plane normal both before and
                ' after the plane is measured with the shared feature writer; that single plane ID
                ' is kept for projection.
                Case Else
                    'Schritt 15: Normalen Messen
                    Schreibe_MoveCommandToFeatureCenterAlongPlaneNormalVector(cmd, curCSVFeature.ArmAssignment, curCSVFeature)
                    m_IDMeasPlane = ClsSharedSchreibeFeature.Messung_Ebene(cmd, curCSVFeature)
                    'Schritt 16: Vorhalteabstand zu Soll Ebene
                    'KS Soll-Ebene wird ins Element gefahren
                    Schreibe_MoveCommandToFeatureCenterAlongPlaneNormalVector(cmd, curCSVFeature.ArmAssignment, curCSVFeature)

            End Select

            'Schritt 22,24,30: Suchlauf Lochmitte
            Schreibe_Suchlauf2_CNCSucheLochmitte_DMISLike(cmd, curCSVFeature)

            ' After the hole-centre search, optional jump notes are written. Slot types get a note
            ' on where the short or long variant continues, and a VWRECHTECKLOCH that is not long
            ' gets a note pointing to step 36. VWLANGLOCH_KURZ and all other types write none.
            Select Case curCSVFeature.EnumVWMP
                Case ENUM_VWMP.VWLANGLOCH
                    Schreibe_KommentarNoReport(cmd, New String() {"Optional: Wenn die Definition kurzes Langloch zutrifft, dann weiter mit Schritt 29."},
                                                         curCSVFeature, ENUM_SCHRITT.SCHRITT_18)

                Case ENUM_VWMP.VWLANGLOCH_LANG, ENUM_VWMP.VW_LG
                    Schreibe_KommentarNoReport(cmd, New String() {"Optional: Wenn die Definition langes Langloch zutrifft",
                                                            "dann weiter mit Schritt 19. – sonst weiter mit Schritt 29."},
                                                      curCSVFeature, ENUM_SCHRITT.SCHRITT_18)

                Case ENUM_VWMP.VWRECHTECKLOCH
                    If curCSVFeature.IsLangesRechteckloch = False Then
                        Schreibe_KommentarNoReport(cmd, New String() {"Wenn die Definition kurzes Rechteckloch zutrifft, dann weiter mit Schritt 36."},
                                                        curCSVFeature, ENUM_SCHRITT.SCHRITT_25)

                    End If

                Case ENUM_VWMP.VWLANGLOCH_KURZ
                Case Else

            End Select

            'Schritt 29: Ausrichtung der Lochnebenachse
            Select Case curCSVFeature.EnumVWMP
                ' Step 29 rotation onto the hole's secondary axis. It is skipped for VWLANGLOCH,
                ' VWRECHTECKLOCH, VW_GA and VW_LG. All other types write it only when the hit
                ' calculation produced at least one alignment hit.
                Case ENUM_VWMP.VWLANGLOCH, ENUM_VWMP.VWRECHTECKLOCH, ENUM_VWMP.VW_GA, ENUM_VWMP.VW_LG

                Case Else
                    If oVWLochmessung.AlignHits.Count > 0 Then
                        Module_Ausrichtung_Lochnebenachse.Schreibe_Ausrichtung_Lochnebenachse(cmd, curCSVFeature)
                    End If
            End Select

            'Schritt 22: Messung des Rundloches als Kreis
            Dim strProjectGuid As String = String.Empty
            ' Writes the actual hole measurement, and every branch stores the returned ID in
            ' strProjectGuid for the projection. VWRUNDLOCH, VW_GA and VWKRAGENRUNDLOCH share the
            ' circle writer, each after its own step comment.
            Select Case curCSVFeature.EnumVWMP

                Case ENUM_VWMP.VWRUNDLOCH
                    Schreibe_KommentarNoReport(cmd, New String() {"Schritt 21: Messung des Rundloches als Kreis mit 4 Punkten bei einer Eintauchtiefe von",
                 "0,3 mm bei Stahl, 0,5 mm bei Aluminium "},
                                               curCSVFeature, ENUM_SCHRITT.SCHRITT_21)
                    strProjectGuid = oSchreibeAutoMeasure.SchreibeMeasCircle.MessungNachVW10126(cmd)

                Case ENUM_VWMP.VWLANGLOCH, ENUM_VWMP.VW_LG
                    strProjectGuid = oSchreibeAutoMeasure.SchreibeLangloch.MessungNachVW10126DG(cmd)


                Case ENUM_VWMP.VWRECHTECKLOCH
                    strProjectGuid = oSchreibeAutoMeasure.SchreibeRechteckloch.MessungNachVW10126(cmd)

                Case ENUM_VWMP.VW_GA
                    Schreibe_KommentarNoReport(cmd, New String() {"Schritt 21: Messung des N-Eckloches als Kreis mit N Punkten in der Lochung,",
                                  "immer in der Mitte der jeweiligen Seite, bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"},
                                                         curCSVFeature, ENUM_SCHRITT.SCHRITT_21)

                    strProjectGuid = oSchreibeAutoMeasure.SchreibeMeasCircle.MessungNachVW10126(cmd)
                Case ENUM_VWMP.VWKRAGENRUNDLOCH
                    Schreibe_KommentarNoReport(cmd, New String() {"Schritt 21: Messung des Kragenrundloches als Kreis mit 4 Punkten bei einer Eintauchtiefe von",
                  "0,5 mm vom Radienauslauf (in Eintauchrichtung)"},
                                                           curCSVFeature, ENUM_SCHRITT.SCHRITT_21)
                    'Schreibe Kreis
                    strProjectGuid = oSchreibeAutoMeasure.SchreibeMeasCircle.MessungNachVW10126(cmd)

                Case Else
                    ' For non-norm types the strategy name decides the ID. TELRILIN_HA and
                    ' TELRILIN_LE take the next circle ID, and TELRILIN_IG takes the next slot ID.
                    ' All branches pass the measure depth and the calculated FeatHits.
                    Select Case curCSVFeature.MST.StrategyName
                        Case "TELRILIN_HA", "TELRILIN_LE"
                            Dim strID As String = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.CIRCLE)
                            strProjectGuid = FeatureMessungLochHellgruen.SchreibeMeasFeature(cmd,
                                                                curCSVFeature,
                                                                curCSVFeature.MeasureDepth,
                                                                oVWLochmessung.FeatHits, strID)

                        Case "TELRILIN_IG"
                            Dim strID As String = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.SLOT)
                            strProjectGuid = FeatureMessungLochHellgruen.SchreibeMeasFeature(cmd,
                                                                curCSVFeature,
                                                                curCSVFeature.MeasureDepth,
                                                                oVWLochmessung.FeatHits, strID)

                        ' Any other strategy is measured under the CSV feature name, and its
                        ' result is stored in strProjectGuid for the projection.
                        Case Else
                            strProjectGuid = FeatureMessungLochHellgruen.SchreibeMeasFeature(cmd,
                                                                curCSVFeature,
                                                                curCSVFeature.MeasureDepth,
                                                                oVWLochmessung.FeatHits, curCSVFeature.CSVFeatureName)
                    End Select


            End Select

            ' Retreat to the element centre after measuring, using the same pattern as the
            ' approach. Norm types move at prehit distance along the surface vector, VW_LG uses
            ' the flip-dependent distance, and other types move along the plane normal.
            Select Case curCSVFeature.EnumVWMP
                Case ENUM_VWMP.VWRUNDLOCH, ENUM_VWMP.VWLANGLOCH, ENUM_VWMP.VWRECHTECKLOCH, ENUM_VWMP.VW_GA, ENUM_VWMP.VWKRAGENRUNDLOCH
                    'Move on center of feature
                    oSchreibeAutoMeasure.SchreibeMove.InElementMitteAufVorhalteabstandZumVektorDerFläche(cmd)
                Case ENUM_VWMP.VW_LG
                    Dim dblPrehitDistance As Double = oVWLochmessung.GetPrehitDistanceFlipDependent
                    oSchreibeAutoMeasure.SchreibeMove.InElementMitteZumVektorDerFläche(cmd, dblPrehitDistance)
                Case Else
                    Schreibe_MoveCommandToFeatureCenterAlongPlaneNormalVector(cmd, curCSVFeature.ArmAssignment, curCSVFeature)

            End Select


            ' Second flip-offset pass for marked non-norm types, now with all three flags False.
            ' It is followed by a constructed alignment on the plane.
            Select Case curCSVFeature.EnumVWMP
                Case ENUM_VWMP.VWRUNDLOCH, ENUM_VWMP.VWLANGLOCH, ENUM_VWMP.VWRECHTECKLOCH, ENUM_VWMP.VW_GA, ENUM_VWMP.VWKRAGENRUNDLOCH, ENUM_VWMP.VW_LG


                Case Else
                    If curCSVFeature.IsMarkedForFlipVector = True Then
                        Dim IsTranslateCadToPartMatrix As Boolean = False
                        Dim IsTranslateCadToPartMatrixXML As Boolean = False
                        Module_OffsetAusrichtung.Schreibe_Ausrichtung_Offset_Thickness(cmd,
                                                                                                                                                                curCSVFeature,
                                                                                                                                                                        False,
                                                                                                                                                                                IsTranslateCadToPartMatrix, IsTranslateCadToPartMatrixXML)
                        'Constructed Alignment is created for objects with Roational UV DOF
                        Schreibe_ConstructedAlignment_Plane(cmd, curCSVFeature)
                    End If
            End Select


            ' The step number in the activation note depends on the type: 22 for VWRUNDLOCH, VW_GA
            ' and VWKRAGENRUNDLOCH, 30 for the two slot types, and 37 for VWRECHTECKLOCH.
            Select Case curCSVFeature.EnumVWMP
                Case ENUM_VWMP.VWRUNDLOCH, ENUM_VWMP.VW_GA, ENUM_VWMP.VWKRAGENRUNDLOCH
                    Schreibe_KommentarNoReport(cmd, New String() {"Schritt 22: Aktivierung des Auswertekoordinatensystems"},
                                                        curCSVFeature, ENUM_SCHRITT.SCHRITT_22)
                Case ENUM_VWMP.VWLANGLOCH, ENUM_VWMP.VW_LG
                    Schreibe_KommentarNoReport(cmd, New String() {"Schritt 30: Aktivierung des Auswertekoordinatensystems"},
                                                                           curCSVFeature, ENUM_SCHRITT.SCHRITT_30)
                Case ENUM_VWMP.VWRECHTECKLOCH
                    Schreibe_KommentarNoReport(cmd, New String() {"Schritt 37: Aktivierung des Auswertekoordinatensystems"},
                                                                           curCSVFeature, ENUM_SCHRITT.SCHRITT_37)

            End Select


            ' Recalls the evaluation alignment. On failure the function returns False at once, so
            ' the projection and quality output are not written and the inner progress bar is not
            ' hidden.
            If Schreibe_RecallAlignment_RücksprungInsAKS_DMISLike(cmd, curCSVFeature) = False Then
                Return False
            End If

            ' Projects the measured feature, identified by strProjectGuid, onto plane
            ' m_IDMeasPlane. Among other types, TELRILIN_GA was measured under CSVFeatureName and
            ' is projected here as a circle. A strategy name not listed here gets no projection.
            Select Case curCSVFeature.EnumVWMP
                Case ENUM_VWMP.VWRUNDLOCH, ENUM_VWMP.VWKRAGENRUNDLOCH
                    'Schritt 24: Projektion GEO(X) = Loc(x)
                    Schreibe_ConstructedCircle_Projection(cmd, strProjectGuid, curCSVFeature, m_IDMeasPlane)

                Case ENUM_VWMP.VWLANGLOCH, ENUM_VWMP.VW_LG
                    Schreibe_ConstructedRoundSlot_Projection(cmd, strProjectGuid, curCSVFeature, m_IDMeasPlane)

                Case ENUM_VWMP.VWRECHTECKLOCH

                    oSchreibeAutoMeasure.SchreibeRechteckloch.ProjektionAufIstebene1(cmd, strProjectGuid, m_IDMeasPlane)

                Case ENUM_VWMP.VW_GA
                    oSchreibeAutoMeasure.SchreibeProjection.KreisInEbene(cmd, strProjectGuid, m_IDMeasPlane, True)

                Case Else
                    Select Case curCSVFeature.MST.StrategyName
                        Case "TELRILIN_HA", "TELRILIN_GA", "TELRILIN_LE"
                            Schreibe_ConstructedCircle_Projection(cmd, strProjectGuid, curCSVFeature, m_IDMeasPlane)

                        Case "TELRILIN_IG"
                            Schreibe_ConstructedRoundSlot_Projection(cmd, strProjectGuid, curCSVFeature, m_IDMeasPlane)

                    End Select

            End Select

            'Write statistic data to file per HAU
            Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, curCSVFeature, Nothing, ENUM_DIM_OUTPUTTYPE.VARIABLEN, Nothing)

            ' After the feature's quality criteria are written as variables, the inner progress
            ' bar is hidden, and ReportProgress with -1 hands the status object to the worker.
            curCSVFeature.StatusBarInfoTwo.Visibility = System.Windows.Visibility.Hidden
            curCSVFeature.AsyncBackgroundWorker.ReportProgress(-1, curCSVFeature.StatusBarInfoTwo)

            ' Reached only when no exception occurred and the alignment recall succeeded.
            blnResult = True
        Catch ex As Exception
            ' Any exception in the sequence is shown in a message box and the function returns
            ' False. Commands already inserted before the failure remain in the part program.
            System.Windows.MessageBox.Show(ex.Message, StrProcedureName, System.Windows.MessageBoxButton.OK,
                                    System.Windows.MessageBoxImage.Exclamation)
        End Try
        Return blnResult
    End Function

#End Region


End Class
End Namespace
