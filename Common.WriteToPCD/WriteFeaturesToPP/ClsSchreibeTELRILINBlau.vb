Imports System.Globalization
Imports Common.CommonSTCCD
Imports Common.BasisKlassen
Imports Common.Math.WAI
Imports Common.Math.WAI.MathExtensions
Imports Common.Math.WAI.Structures
Imports Common.ProcessINSFile
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.WriteToPCD.WriteAusrichtungNS.Module_NPVerschiebungAufCSVFeature
Imports Common.WriteToPCD.NS_WritePCDCommandsFromCSVFeature
Imports Common.WriteToPCD.WriteFeaturesToPP
Imports Common.WriteToPCD.WriteAusrichtungNS

Namespace WriteFeaturesToPP
    ''' <summary>
    ''' Writes the command sequence for one hole feature into a PC-DMIS part program. CK, DK, EK,
    ''' GK, HK, IK and IOK follow fixed step sequences. All other types go through a generic path
    ''' selected by the strategy name.
    ''' </summary>
    Public Class ClsSchreibeTELRILINBlau

        ''' <summary>
        ''' Assigned only in Sub New. Every feature type uses it for the SL1 variable and for the
        ''' shaft-probing search run. The types that fall into Case Else also write their first
        ''' search run through it. One instance therefore serves all calls of Schreibe_TELRILIN_Blau
        ''' made on this object.
        ''' </summary>
        Private ReadOnly SchreibeSuchlauf1 As ClsSchreibeSuchlauf1
        ''' <summary>
        ''' A class instance to view the CSV Feature Class
        ''' </summary>
        ''' <remarks></remarks>
        Private _CSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature
        ''' <summary>
        ''' A class instance to hold the localization strings
        ''' </summary>
        ''' <remarks></remarks>
        Private Localize As Common.Localization.CSVConverterView.ViewModel.Localize = TryCast(System.Windows.Application.Current.TryFindResource("AppLocalize"), Common.Localization.CSVConverterView.ViewModel.Localize)

        ''' <summary>
        ''' If creating ClsSchreibeSuchlauf1 throws, the message is shown and the instance is still
        ''' created with SchreibeSuchlauf1 Nothing. The first search-run call in Schreibe_TELRILIN_Blau
        ''' then throws, and that error is shown as well.
        ''' </summary>
        Public Sub New()
            ' The caption of the warning box names the class and the constructor, joined by a
            ' spaced hyphen, for example "ClsSchreibeTELRILINBlau - Sub New()".
            Dim catchErrorMessage As String = String.Format("{0} - {1}", "ClsSchreibeTELRILINBlau", "Sub New()")
            Try
                ' Creating the search-run writer is the only step guarded here. Any exception it
                ' raises is caught, so construction of this class still finishes and the caller
                ' receives an instance.
                SchreibeSuchlauf1 = New ClsSchreibeSuchlauf1
            Catch ex As Exception
                ' The warning box is modal and blocks the constructing thread until the user
                ' closes it. The exception is not rethrown, so the caller does not learn of the
                ' failure.
                System.Windows.MessageBox.Show(ex.Message, catchErrorMessage, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning)
            Finally

            End Try
        End Sub
        ''' <summary>
        ''' Get the CSV Feature class
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property CSVFeature() As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature
            Get
                ' Returns the feature last stored by Schreibe_TELRILIN_Blau or by the setter.
                ' Before either has run it is Nothing.
                Return _CSVFeature
            End Get
            Set(value As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature)
                ' Plain field store with no checks. Schreibe_TELRILIN_Blau overwrites this value
                ' on every call, so a value set from outside lasts only until the next write.
                _CSVFeature = value
            End Set
        End Property

        ''' <summary>
        ''' cmd marks where all commands are inserted. curCSVFeature is stored in CSVFeature and
        ''' receives AsyncBackgroundWorker and a new StatusBarInfoTwo, which the progress reports
        ''' use.
        ''' </summary>
        Public Function Schreibe_TELRILIN_Blau( _
                                                ByRef cmd As PCDLRN.Command, _
                                                ByVal curCSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature, _
                                                ByRef AsyncBackgroundWorker As System.ComponentModel.BackgroundWorker) As Boolean
            ' Starts True. Only the CAD error check, the missing edge points check and the Catch
            ' block set it to False. A generic feature that reaches the end without an exception
            ' returns it unchanged.
            Dim ReturnValue As Boolean = True
            ' Caption for the warning box of this method. Both format arguments are literals, so
            ' the culture passed to Format does not change the text.
            Dim catchErrorMessage As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsSchreibeTELRILINBlau", "Schreibe_TELRILIN_Blau")
            Try
                ' cmd must belong to a Commands collection, because the insertion point below is
                ' set on that collection. The Application reference on the next line is taken by
                ' climbing three Parent levels from it.
                Dim Commands As PCDLRN.Commands = cmd.Parent
                Dim PCDApplication As PCDLRN.Application = Commands.Parent.Parent.Parent
                ' The EK branch reads the feature through the CSVFeature property rather than
                ' through the parameter, so this store must come before that branch. After it,
                ' both names refer to the same object.
                CSVFeature = curCSVFeature
                ' The localization object is looked up again on each call. TryCast yields Nothing,
                ' rather than throwing, when the resource is missing or has another type.
                Localize = TryCast(System.Windows.Application.Current.TryFindResource("AppLocalize"), Common.Localization.CSVConverterView.ViewModel.Localize)
                ' New commands are inserted after cmd, so each Schreibe call below adds at the
                ' insertion point and the order of the calls is the order of the commands in the
                ' part program. Moving a call moves its command.
                Commands.InsertionPointAfter(cmd)
                ' The hit pattern is computed here against cmd. Its MP part carries the CAD error
                ' flag tested below and the central approach moves that the typed branches write
                ' later. Those branches read MP without a Nothing check, so typed features need MP
                ' set. On the generic path, the AlignHits count decides whether the secondary-axis
                ' alignment is written.
                Dim vwlm As Common.ProcessINSFile.VWLochmessung.ClsVWLochMessung = Common.WriteToPCD.WriteFeaturesToPP.Module_HitPatternCaluclated.Berechne_AlleVWLochPunkteInCADReference(curCSVFeature, cmd)
                '************************************************************
                'Only for test
                '************************************************************
                If bWriteANC Then
                    ' Test output only. These points are inserted before the CAD error check, so
                    ' they stay in the part program even when the function then leaves with False
                    ' because of that check.
                    Schreibe_Alle_VW_PointsForLochGruen_ToPPAsAutoVectorPoints(cmd, curCSVFeature)
                End If
                '************************************************************
                'Only for test
                '************************************************************
                If Not vwlm.MP Is Nothing Then
                    ' When CAD access failed, the function ends here with False. This call has not
                    ' yet created a StatusBarInfoTwo, so Finally acts only if the feature object
                    ' still carries one from an earlier call.
                    If vwlm.MP.HasErrorsDuringAccessCAD Then
                        ReturnValue = False
                        Exit Function
                    End If
                End If
                ' The empty default remains only when MST is Nothing. The typed feature types
                ' never read this variable again, and the generic path overwrites it from MST
                ' before it uses it.
                Dim strategyName As String = String.Empty
                ' Only this read checks MST for Nothing. The generic path reads MST.StrategyName
                ' again without a check, so features that reach it need MST set.
                If Not curCSVFeature.MST Is Nothing Then
                    strategyName = curCSVFeature.MST.StrategyName
                End If
                ' One writer object is built per call from this feature and this worker. Its
                ' sub-writers for alignment, search runs, slots, rectangle holes, hexagons,
                ' circles, projections and constructions all take cmd. The typed feature types
                ' write most of their steps through them.
                Dim WriteCommandsFromCSVFeature As New Common.WriteToPCD.NS_WritePCDCommandsFromCSVFeature.ClsWritePCDCommandsFromCSVFeature(curCSVFeature, AsyncBackgroundWorker)
                '***********************************************************************************************************************************************************************
                'Inserted on 18.08.2016
                'for use of 'EckKragenPunkt' of CK,DK,EK,GK,HK,IK
                '***********************************************************************************************************************************************************************
                Dim vwedgep As Common.ProcessINSFile.VWLochmessung.clsVWEdgePoints = curCSVFeature.Hitpattern.VWLochMessung.GetVWEdgePointsFlipDependent
                ' vwedgep, read just above for every type, supplies the hit lists that the typed
                ' branches later project and fit. This Select fills the module-level
                ' m_VW_PointsForFeatureMeasurement. The Nothing check, the test output and the
                ' generic loops read that list afterwards.
                Select Case curCSVFeature.EnumVWMP
                    Case ENUM_VWMP.CK, _
                        ENUM_VWMP.DK, _
                        ENUM_VWMP.EK, _
                        ENUM_VWMP.GK, _
                        ENUM_VWMP.HK, _
                        ENUM_VWMP.IK, _
                        ENUM_VWMP.IOK
                        ' The generic strategy loops read this value again, so it must come from
                        ' this call. It replaces any value left from an earlier feature.
                        m_VW_PointsForFeatureMeasurement = curCSVFeature.Hitpattern.VWLochMessung.MP.VWEdgePoints.GetTELRILINEdgePointHitsListFlipDependent.ToList
                    Case Else
                        ' Each type not listed above gets its edge points computed against cmd.
                        ' The result may be Nothing, and the check below then records the feature
                        ' as not imported.
                        m_VW_PointsForFeatureMeasurement = Berechne_DieVWEdgePointsForLochBlauMeasurment(cmd, curCSVFeature)
                End Select
                '***********************************************************************************************************************************************************************
                'Only for test
                '************************************************************
                If bWriteANC Then
                    ' Test output of the points chosen above. It is written only when bWriteANC is
                    ' set, and it is written before the points are checked for Nothing.
                    Schreibe_Alle_VW_PointsForLochBlau_ToPPAsAutoVectorPoints(cmd, curCSVFeature)
                End If
                '************************************************************
                If m_VW_PointsForFeatureMeasurement Is Nothing Then
                    ' Only Nothing counts as a failure here. An empty list passes, and the later
                    ' For Each loops over it then run zero times. For the typed types the list
                    ' comes from ToList, which returns a list or throws, so only the generic
                    ' computation can lead into this branch.
                    m_CSVFeaturesToWrite.allCSVFeaturesThatDidNotImport.Add(curCSVFeature)
                    ReturnValue = False
                    Exit Function
                End If
                ' From here on the feature carries this call's worker. The progress report at the
                ' end and the one in Finally use this reference, not the parameter.
                curCSVFeature.AsyncBackgroundWorker = AsyncBackgroundWorker
                ' A new status object is created on each call, so no progress state carries over
                ' from an earlier feature. Finally tests this property for Nothing before it hides
                ' the bar.
                curCSVFeature.StatusBarInfoTwo = New ClsStatusBarInfo
                ' The maximum is the step count from GetStepsForVWNorm. The bar is made visible
                ' here and hidden again in Finally.
                curCSVFeature.StatusBarInfoTwo.PGBMaximum = curCSVFeature.GetStepsForVWNorm()
                ' Directs this status object at the second progress bar. Both reports at the end
                ' pass the object itself as the user state.
                curCSVFeature.StatusBarInfoTwo.ForProgressbar = ClsStatusBarInfo.ENUM_PROGRESSBAR.ProgressbarTwo
                curCSVFeature.StatusBarInfoTwo.Visibility = System.Windows.Visibility.Visible
                ' Filled only for the typed feature types. Every other type passes through the
                ' Select below without an opening comment.
                Dim listKommentar As New List(Of String)
                'Protocol of friday, 06.09.2013
                Select Case curCSVFeature.EnumVWMP
                    ' CK has a single fixed sequence, so no flag is tested before its two comment
                    ' lines.
                    Case ENUM_VWMP.CK
                        listKommentar.Add("Beginn der Schrittfolge für CK gemäß VW 10126-3-1: 2018-02 Seite 17")
                        listKommentar.Add("4.4.3 Messstrategie CK ")
                        ' This overload takes the arm assignment. The step comments further down
                        ' use another overload, which takes the feature and a step number.
                        Schreibe_KommentarNoReport(cmd, listKommentar.ToArray, curCSVFeature.ArmAssignment)
                    Case ENUM_VWMP.DK
                        ' DK picks between two comment texts with IsLangesLangloch. Later in this
                        ' method, DK uses the same slot measurement and the same constructions
                        ' whichever text was chosen.
                        If curCSVFeature.IsLangesLangloch Then
                            listKommentar.Add("Beginn der Schrittfolge für DK gemäß VW 10126-3-2: 2018-02 Seite 47")
                            listKommentar.Add("4.3.3.1 Messung langes Langloch")
                        Else
                            listKommentar.Add("Beginn der Schrittfolge für DK gemäß VW 10126-3-2: 2018-02 Seite 53")
                            listKommentar.Add("4.2.3.2 Messung kurzes Langloch")
                        End If
                        Schreibe_KommentarNoReport(cmd, listKommentar.ToArray, curCSVFeature.ArmAssignment)
                    Case ENUM_VWMP.EK
                        ' EK is split by IsLangesRechteckloch. Unlike DK, the same flag is tested
                        ' again when the constructions are written, so long and short EK also
                        ' differ in their later steps.
                        If curCSVFeature.IsLangesRechteckloch Then
                            listKommentar.Add("Beginn der Schrittfolge für EK gemäß VW 10126-3-3: 2018-02 Seite 55")
                            listKommentar.Add("4.3.3.1 Messung langes Rechteckloch")
                        Else
                            listKommentar.Add("Beginn der Schrittfolge für EK gemäß VW 10126-3-3: 2018-02 Seite 62 Tabelle 12")
                            listKommentar.Add("4.3.3.2 Messung kurzes Rechteckloch")
                        End If
                        Schreibe_KommentarNoReport(cmd, listKommentar.ToArray, curCSVFeature.ArmAssignment)
                    Case ENUM_VWMP.GK
                        'Beginn der Schrittfolge für GK
                        listKommentar.Add("Beginn der Schrittfolge für GK gemäß VW 10126-3-3: 2018-02 Seite 102")
                        listKommentar.Add("4.6.3 N-Eckloch Freiform GK")
                        Schreibe_KommentarNoReport(cmd, listKommentar.ToArray, curCSVFeature.ArmAssignment)
                    Case ENUM_VWMP.HK
                        'Beginn der Schrittfolge für HK
                        listKommentar.Add("Beginn der Schrittfolge für HK gemäß VW 10126-3-1: 2018-02 Seite 93")
                        listKommentar.Add("4.7.2 Kragenrundloch HK")
                        Schreibe_KommentarNoReport(cmd, listKommentar.ToArray, curCSVFeature.ArmAssignment)
                    Case ENUM_VWMP.IK, _
                         ENUM_VWMP.IOK
                        ' IK and IOK have four variants: a long or a short slot, each with
                        ' IsMeasuredInDurchzugsRichtung True or False. Here only the comment text
                        ' depends on these flags.
                        If curCSVFeature.IsLangesLangloch Then
                            If curCSVFeature.IsMeasuredInDurchzugsRichtung Then
                                listKommentar.Add("Beginn der Schrittfolge für IK gemäß VW 10126-3-2: 2018-02 Seite 125 Tabelle 27")
                                listKommentar.Add("4.6.3.1 Langes Kragenlangloch in Durchzugsrichtung")
                            Else
                                listKommentar.Add("Beginn der Schrittfolge für IK gemäß VW 10126-3-2: 2018-02 Seite 132 Tabelle 28")
                                listKommentar.Add("4.6.3.2 Langes Kragenlangloch entgegen Durchzugsrichtung")
                            End If
                        Else
                            If curCSVFeature.IsMeasuredInDurchzugsRichtung Then
                                listKommentar.Add("Beginn der Schrittfolge für IK gemäß VW 10126-3-2: 2018-02 Seite 138 Tabelle 29")
                                listKommentar.Add("4.6.3.3 Kurzes Kragenlangloch in Durchzugsrichtung")
                            Else
                                listKommentar.Add("Beginn der Schrittfolge für IK gemäß VW 10126-3-2: 2018-02 Seite 143 Tabelle 30")
                                listKommentar.Add("4.6.3.4 Kurzes Kragenlangloch entgegen Durchzugsrichtung")
                            End If
                        End If
                        ' All typed branches write their opening comment at this point. The normal
                        ' vector point move that follows is then written for every type.
                        Schreibe_KommentarNoReport(cmd, listKommentar.ToArray, curCSVFeature.ArmAssignment)
                End Select
                'Insert a normal vector point for augmentation on plane of center of look for hitpattern
                Schreibe_NPVerschiebungInDenSollmittelpunktDesFeatures(cmd, curCSVFeature)
                'Alignment of the feature coordinate system

                '*******************************************************************************************************
                'Implemented due to sequence of steps like in Rerun of AROB Model November 2013
                'Decision on Tuesday, 15.04.2014 10:27
                '*******************************************************************************************************
                Select Case curCSVFeature.EnumVWMP
                    ' Step 3 depends on both the feature type and CSVSettings.Koordinatensystem.
                    ' The approach move written later is converted with the alignment active at
                    ' cmd, so it sees whatever these rotations produce.
                    Case ENUM_VWMP.CK, _
                        ENUM_VWMP.DK, _
                        ENUM_VWMP.EK, _
                        ENUM_VWMP.HK
                        ' FK writes only a comment. The two other listed values also rotate into
                        ' the nominal hole direction. Any other Koordinatensystem writes neither
                        ' comment nor alignment.
                        Select Case curCSVFeature.CSVSettings.Koordinatensystem
                            Case oCSVSettings.ENUM_KOORDINATENSYSTEM.FK
                                Schreibe_KommentarNoReport(cmd, New String() {"Messung erfolgt in lokalen CAD Koordinatensystem"}, curCSVFeature, ENUM_SCHRITT.Schritt_03)
                            Case oCSVSettings.ENUM_KOORDINATENSYSTEM.TK, _
                                oCSVSettings.ENUM_KOORDINATENSYSTEM.IXVIVAN_Trailer_Coordinate
                                Schreibe_KommentarNoReport(cmd, New String() {"Schritt 3: Optional: Ausrichtung der Raumachse des aktuellen Koordinatensystems", "in Soll-Lochrichtung"}, curCSVFeature, ENUM_SCHRITT.Schritt_03)
                                ' For CK, DK, EK and HK, only the main-axis rotation into the
                                ' nominal hole direction is written.
                                WriteCommandsFromCSVFeature.SchreibeVWAusrichtung.EindrehenAufSollLochrichtung(cmd)
                        End Select
                    Case ENUM_VWMP.GK
                        ' Unlike CK to HK, a rotation of the secondary axis follows the main-axis
                        ' rotation.
                        Select Case curCSVFeature.CSVSettings.Koordinatensystem
                            Case oCSVSettings.ENUM_KOORDINATENSYSTEM.FK
                                Schreibe_KommentarNoReport(cmd, New String() {"Messung erfolgt in lokalen CAD Koordinatensystem"}, curCSVFeature, ENUM_SCHRITT.Schritt_03)
                            Case oCSVSettings.ENUM_KOORDINATENSYSTEM.TK, _
                                oCSVSettings.ENUM_KOORDINATENSYSTEM.IXVIVAN_Trailer_Coordinate
                                Schreibe_KommentarNoReport(cmd, New String() {"Schritt 3: Optional: Ausrichtung der Raumachse des aktuellen KS in Soll-Lochrichtung", "und Ausrichtung einer Ebenenachse auf eine Linie, die durch zwei gegenüberliegende", "Eckpunkte des N-Eckloches verläuft"}, curCSVFeature, ENUM_SCHRITT.Schritt_03)
                                WriteCommandsFromCSVFeature.SchreibeVWAusrichtung.EindrehenAufSollLochrichtung(cmd)
                                WriteCommandsFromCSVFeature.SchreibeVWAusrichtung.EindrehenAufSollLochrichtungNebenachse(cmd)
                        End Select
                    Case ENUM_VWMP.IK, _
                        ENUM_VWMP.IOK
                        ' IK and IOK write the same two rotations as GK. Only the text of the step
                        ' comment differs.
                        Select Case curCSVFeature.CSVSettings.Koordinatensystem
                            Case oCSVSettings.ENUM_KOORDINATENSYSTEM.FK
                                Schreibe_KommentarNoReport(cmd, New String() {"Messung erfolgt in lokalen CAD Koordinatensystem"}, curCSVFeature, ENUM_SCHRITT.Schritt_03)
                            Case oCSVSettings.ENUM_KOORDINATENSYSTEM.TK, _
                                oCSVSettings.ENUM_KOORDINATENSYSTEM.IXVIVAN_Trailer_Coordinate
                                Schreibe_KommentarNoReport(cmd, New String() {"Schritt 3: Optional: Ausrichtung der Raumachse des aktuellen Koordinatensystems in Soll-Richtung der Fläche", "und Ausrichtung einer Ebenenachse in Soll-Lochrichtung der Längsachse des Kragenlangloches"}, curCSVFeature, ENUM_SCHRITT.Schritt_03)
                                WriteCommandsFromCSVFeature.SchreibeVWAusrichtung.EindrehenAufSollLochrichtung(cmd)
                                WriteCommandsFromCSVFeature.SchreibeVWAusrichtung.EindrehenAufSollLochrichtungNebenachse(cmd)
                        End Select
                    ' My.Settings.IsEinDrehenUeberWinkel selects between two alignments: the angle
                    ' alignment from m_CADKS to m_FeatureKS, and the alignment through generic
                    ' features.
                    Case Else
                        'Ausrichtung von zwei Koordinatensystemen zur Deckung bringen
                        '***************************************************************************************************************************************
                        'Properties of the GUI view in VW-Regiemodus are set as proposed on 14.11.2014
                        '***************************************************************************************************************************************
                        If My.Settings.IsEinDrehenUeberWinkel Then
                            'mit kino
                            Schreibe_Ausrichten_EindrehenÜberWinkelVonMatrix1AufMatrix2_DMISLike(cmd, m_CADKS, m_FeatureKS, curCSVFeature, Nothing)
                        Else
                            'ohne kino
                            Schreibe_Ausrichtung_EindrehenÜberGenericFeaturesAufLochrichtung_DMISLike(cmd, curCSVFeature)
                        End If
                End Select
                Select Case curCSVFeature.EnumVWMP
                    ' CK, DK and EK write no offset alignment before the approach move.
                    Case ENUM_VWMP.CK, _
                        ENUM_VWMP.DK, _
                        ENUM_VWMP.EK
                    ' GK, HK, IK and IOK also write none, so both empty groups behave the same.
                    Case ENUM_VWMP.GK, _
                        ENUM_VWMP.HK, _
                        ENUM_VWMP.IK, _
                        ENUM_VWMP.IOK
                    Case Else
                        ' Only flipped features of the generic types get this offset alignment. It
                        ' is written again after the measurement with both the third argument and
                        ' IsTranslateCadToPartMatrixXML False.
                        If curCSVFeature.IsMarkedForFlipVector Then
                            Dim IsTranslateCadToPartMatrix As Boolean = False
                            Dim IsTranslateCadToPartMatrixXML As Boolean = True
                            ' IsTranslateCadToPartMatrix is False in both offset calls. Only the
                            ' third argument and the XML flag differ between the call before the
                            ' measurement and the call after it.
                            Schreibe_Ausrichtung_Offset_Thickness(cmd, curCSVFeature, True, IsTranslateCadToPartMatrix, IsTranslateCadToPartMatrixXML)
                        End If
                End Select
                'Move zur Soll Lochposition

                '*******************************************************************************************************
                'Implemented due to sequence of steps like in Rerun of AROB Model November 2013
                'Decision on Tuesday, 15.04.2014 10:27
                '*******************************************************************************************************
                Select Case curCSVFeature.EnumVWMP
                    Case ENUM_VWMP.CK, _
                        ENUM_VWMP.DK, _
                        ENUM_VWMP.EK, _
                        ENUM_VWMP.GK, _
                        ENUM_VWMP.HK, _
                        ENUM_VWMP.IK, _
                        ENUM_VWMP.IOK
                        ' The central approach move is converted into local coordinates of the
                        ' alignment active at cmd. It must therefore stay after the alignment
                        ' steps above.
                        vwlm.MP.Moves.GetCentralMoveToApproachFeatureFlipDependent().ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                    Case Else
                        ' The generic types approach along the feature normal vector using the arm
                        ' assignment, instead of the precomputed central move that the typed types
                        ' use.
                        Schreibe_MoveCommandToFeatureCenterAlongFeatureNormalVector(cmd, curCSVFeature.ArmAssignment, curCSVFeature)
                End Select
                ' Starts False. It is handed to the two search-run writers of SchreibeSuchlauf1
                ' used below. The first search run of the typed types does not receive it.
                Dim bSL1_VariableInSL11 As Boolean = False
                ' The SL1 variable is written for every type before any search run.
                SchreibeSuchlauf1.Schreibe_Suchlauf1_VariableSL1(cmd, curCSVFeature, False)
                ' The first search run returns an alignment ID, which is kept in the module-level
                ' m_AlignmentID_SL1_1. It replaces the value left by any earlier feature.
                Select Case curCSVFeature.EnumVWMP
                    Case ENUM_VWMP.CK, _
                        ENUM_VWMP.DK, _
                        ENUM_VWMP.EK, _
                        ENUM_VWMP.GK, _
                        ENUM_VWMP.HK, _
                        ENUM_VWMP.IK, _
                        ENUM_VWMP.IOK
                        ' The typed types write search run 1 through SchreibeSuchlauf on the
                        ' per-call writer object, not through the shared SchreibeSuchlauf1.
                        m_AlignmentID_SL1_1 = WriteCommandsFromCSVFeature.SchreibeSuchlauf.Suchlauf1(cmd)
                    Case Else
                        ' Generic types write their first search run through
                        ' Schreibe_Suchlauf1_ManuelleInLochmitteFahren of the shared instance,
                        ' passing the SL1 flag.
                        m_AlignmentID_SL1_1 = SchreibeSuchlauf1.Schreibe_Suchlauf1_ManuelleInLochmitteFahren(cmd, curCSVFeature, bSL1_VariableInSL11)
                End Select
                'Suchlauf1.Schaftantastung

                '*******************************************************************************************************
                'Implemented due to sequence of steps like in Rerun of AROB Model November 2013
                'Decision on Tuesday, 15.04.2014 10:27
                '*******************************************************************************************************
                m_AlignmentID_SL1_2 = SchreibeSuchlauf1.Schreibe_Suchlauf1_Schaftantastung(cmd, curCSVFeature, "", bSL1_VariableInSL11)
                ' The shaft-probing search run just above is written for every type, so each
                ' measurement here follows it in the part program. Its alignment ID is kept in
                ' m_AlignmentID_SL1_2.
                Select Case curCSVFeature.EnumVWMP
                    Case ENUM_VWMP.DK, _
                        ENUM_VWMP.IK, _
                        ENUM_VWMP.IOK
                        ' IK and IOK share the slot measurement written for DK. CK is not listed,
                        ' so CK falls into Case Else and is measured by the generic edge point
                        ' path.
                        WriteCommandsFromCSVFeature.SchreibeLangloch.MessungNachVW10126DK(cmd)
                    Case ENUM_VWMP.EK
                        ' EK, GK and HK each have their own measurement writer on the per-call
                        ' writer object. DK, IK and IOK share one writer.
                        WriteCommandsFromCSVFeature.SchreibeRechteckloch.MessungNachVW10126EK(cmd)
                    Case ENUM_VWMP.GK
                        WriteCommandsFromCSVFeature.SchreibeHexagon.MessungNachVW10126GK(cmd)
                    Case ENUM_VWMP.HK
                        WriteCommandsFromCSVFeature.SchreibeMeasCircle.MessungNachVW10126HK(cmd)
                    Case Else
                        ' The secondary-axis alignment and the repeated approach move are written
                        ' only when align hits exist. The edge point measurement is written either
                        ' way.
                        If vwlm.AlignHits.Count > 0 Then
                            'Ausrichten Lochnebenachse 
                            Schreibe_Ausrichtung_Lochnebenachse(cmd, curCSVFeature)
                            ' This second approach move is written after the secondary-axis
                            ' alignment, so in the part program it follows that alignment.
                            Schreibe_MoveCommandToFeatureCenterAlongFeatureNormalVector(cmd, curCSVFeature.ArmAssignment, curCSVFeature)
                        End If
                        ' Written for every generic type. The later generic constructions refer to
                        ' the points of m_VW_PointsForFeatureMeasurement by their HitOnFeatureID.
                        Schreibe_VWEdgePointMessung_DMISLike(cmd, curCSVFeature)
                End Select
                'Move To Center of feature
                Dim aListSurfaceHitsID As New List(Of String)
                ' Both lists start empty. aListSurfaceHitsID is reused as a scratch input list by
                ' many constructions below, so at any point it holds only what was set just
                ' before.
                Dim aListFeatureHitsID As New List(Of String)

                '*******************************************************************************************************
                'Implemented due to sequence of steps like in Rerun of AROB Model November 2013
                'Decision on Tuesday, 15.04.2014 10:27
                '*******************************************************************************************************
                Select Case curCSVFeature.EnumVWMP
                    Case ENUM_VWMP.CK, _
                        ENUM_VWMP.DK, _
                        ENUM_VWMP.EK, _
                        ENUM_VWMP.GK, _
                        ENUM_VWMP.HK, _
                        ENUM_VWMP.IK, _
                        ENUM_VWMP.IOK
                        ' This is the same central move as before the search runs. It is now
                        ' converted with the alignment that is active at cmd after the search runs
                        ' and the measurement.
                        vwlm.MP.Moves.GetCentralMoveToApproachFeatureFlipDependent().ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                    Case Else
                        ' The generic types return to the feature center along the normal vector.
                        ' The optional extra move follows.
                        Schreibe_MoveCommandToFeatureCenterAlongFeatureNormalVector(cmd, curCSVFeature.ArmAssignment, curCSVFeature)
                        ' Only the generic path writes this extra move, at
                        ' My.Settings.MoveDistance.
                        If My.Settings.IsMoveAfter Then
                            Schreibe_MoveCommandToFeatureCenterAlongFeatureNormalVectorWithDistance(cmd, My.Settings.MoveDistance, curCSVFeature)
                        End If
                End Select
                Select Case curCSVFeature.EnumVWMP
                    Case ENUM_VWMP.CK, _
                        ENUM_VWMP.DK, _
                        ENUM_VWMP.EK, _
                        ENUM_VWMP.HK
                    Case ENUM_VWMP.GK, _
                        ENUM_VWMP.IK, _
                        ENUM_VWMP.IOK
                    Case Else
                        If curCSVFeature.IsMarkedForFlipVector Then
                            Dim IsTranslateCadToPartMatrix As Boolean = False
                            Dim IsTranslateCadToPartMatrixXML As Boolean = False
                            ' This is the second offset alignment for flipped generic features. It
                            ' is written after the measurement and the moves.
                            Schreibe_Ausrichtung_Offset_Thickness(cmd, curCSVFeature, False, IsTranslateCadToPartMatrix, IsTranslateCadToPartMatrixXML)
                        End If
                End Select
                ' These stay Nothing unless a branch below sets them. The generic tail reads cmdPt
                ' and cmdLn only for the six TELRILIN strategies that set them.
                Dim cmdPt As PCDLRN.Command = Nothing
                Dim cmdLn As PCDLRN.Command = Nothing
                Dim vpPCDCoordinateSystem As Common.Math.WAI.VectorPoint = Nothing
                ' Holds the command IDs of projected points. On the generic path, the first loop
                ' appends to it, and the list is cleared before the second loop.
                Dim listPointsProjected As New List(Of String)
                ' Every typed branch of this Select ends with Return True. The construction tail
                ' after it therefore runs only for types that fall into Case Else.
                Select Case curCSVFeature.EnumVWMP
                    ' In CK each step takes IDs returned by earlier steps. No step can move before
                    ' the step that creates its inputs.
                    Case ENUM_VWMP.CK
                        'state of document 26.08.2016
                        Schreibe_KommentarNoReport(cmd, New String() {"Schritt 28: Erzeugung einer Sollebene im Soll-Flächenschnittpunkt", "normal zur Soll-Lochrichtung"}, curCSVFeature, ENUM_SCHRITT.Schritt_28)
                        ' The nominal plane in the hole direction. Its ID is the target of the
                        ' projection, the reference of the perpendicular line and an input of the
                        ' second plane.
                        cmdPt = WriteCommandsFromCSVFeature.SchreibeGenericFeature.EbeneInSollLochrichtung(cmd, Nothing)
                        'state of document 26.08.2016
                        Schreibe_KommentarNoReport(cmd, New String() {"Schritt 29: Projektion der Istpunkte 7, 9, 11 und 13 auf die Sollebene 1"}, curCSVFeature, ENUM_SCHRITT.Schritt_29)
                        ' Projects the feature hit IDs of vwedgep onto that plane. The returned
                        ' IDs become the input of the construction that follows.
                        listPointsProjected = WriteCommandsFromCSVFeature.SchreibeProjection.PunkteInEbene(cmd, vwedgep.FeatureHitsIDList, cmdPt.ID)
                        'state of document 26.08.2016
                        Schreibe_KommentarNoReport(cmd, New String() {"Schritt 30: Erzeugung eines Kreises aus den Projektionspunkten 1 bis 4"}, curCSVFeature, ENUM_SCHRITT.Schritt_30)
                        Dim cmdCrcle As PCDLRN.Command
                        ' The circle is built from the projected point IDs, with m_FeatureCenter
                        ' and m_FeatureNormalVector as nominals. Its ID is used twice more: for
                        ' the perpendicular line and for the final projection.
                        cmdCrcle = Schreibe_CONST_FEATURE_2(cmd, CType(521, PCDLRN.OBTYPE), m_FeatureCenter, m_FeatureNormalVector, listPointsProjected, _
                                           curCSVFeature.ArmAssignment, _
                                           String.Empty, curCSVFeature, New List(Of PutTextItem), False)
                        'state of document 26.08.2016
                        Schreibe_KommentarNoReport(cmd, New String() {"Schritt 31: Erzeugung einer Linie durch den Kreismittelpunkt des Projektionskreises 1", "und senkrecht zur Sollebene 1"}, curCSVFeature, ENUM_SCHRITT.Schritt_31)
                        ' The line passes through the circle and stands perpendicular to the
                        ' nominal plane cmdPt.
                        cmdLn = WriteCommandsFromCSVFeature.SchreibeConstGerade.InElementSenkrechtZuEbene(cmd, cmdCrcle.ID, cmdPt.ID)
                        Schreibe_KommentarNoReport(cmd, New String() {"Schritt 32: Erzeugung einer Best Fit Ebene aus den Istpunkten 7, 9, 11 und 13"}, curCSVFeature, ENUM_SCHRITT.Schritt_32)
                        aListSurfaceHitsID = vwedgep.SurfaceHitsIDList
                        Dim cmdPl As PCDLRN.Command
                        ' Best fit plane from the surface hits of vwedgep, held in
                        ' aListSurfaceHitsID. This plane and the line are the two inputs of the
                        ' intersection that follows.
                        cmdPl = Schreibe_CONST_FEATURE_2(cmd, CType(571, PCDLRN.OBTYPE), m_FeatureCenter, m_FeatureNormalVector, aListSurfaceHitsID, _
                                           curCSVFeature.ArmAssignment, _
                                           String.Empty, curCSVFeature, New List(Of PutTextItem), False)
                        Schreibe_KommentarNoReport(cmd, New String() {"Schritt 33: Verschneidung der Linie 1 mit Istebene 1"}, curCSVFeature, ENUM_SCHRITT.Schritt_33)
                        Dim cmdCg As PCDLRN.Command
                        ' Intersection of cmdLn and cmdPl, passed in that order. Its point is read
                        ' back right after to compute the offset.
                        cmdCg = Schreibe_CONST_FEATURE_2(cmd, CType(516, PCDLRN.OBTYPE), m_FeatureCenter, m_FeatureNormalVector, New List(Of String)(New String() {cmdLn.ID, cmdPl.ID}), _
                                           curCSVFeature.ArmAssignment, _
                                           String.Empty, curCSVFeature, New List(Of PutTextItem), False)
                        Schreibe_KommentarNoReport(cmd, New String() {"Schritt 34: Verschiebung des Schnittpunktes 1 um die Solldifferenz in den Soll-PMP Punkt (Die", "Solldifferenz ist der Verschiebewert vom Soll-Flächenschnittpunkt zum Soll-PMP Punkt)"}, curCSVFeature, ENUM_SCHRITT.Schritt_34)
                        Dim ptOFF As Common.Math.WAI.Point = m_FeatureCenter.ToLocalCoordinates(cmd)
                        Dim pt1 As New Common.Math.WAI.Point(cmdCg)
                        ' ptA is the nominal center minus the point read from the intersection
                        ' command, both taken in the alignment active at cmd. The recall below
                        ' changes that alignment, so both must be taken before it. Example: center
                        ' (10, 0, 5) and intersection (10, 0, 3) give an offset of (0, 0, 2).
                        Dim ptA As Common.Math.WAI.Point = ptOFF - pt1
                        Dim cmdPtOff As PCDLRN.Command
                        ' The offset point takes cmdCg as its only input and ptA as the offset.
                        ' The intersection plus the nominal center minus the intersection puts its
                        ' nominal on the local nominal center.
                        cmdPtOff = Schreibe_CONST_OFFSET_POINT(cmd, New List(Of String)(New String() {cmdCg.ID}), _
                                           curCSVFeature.ArmAssignment, _
                                           String.Empty, curCSVFeature, ptA, New List(Of PutTextItem))
                        'state of document 26.08.2016
                        Schreibe_KommentarNoReport(cmd, New String() {"Schritt 35: Erzeugung einer Sollebene im Move Punkt 1, normal zur Soll-Lochrichtung"}, curCSVFeature, ENUM_SCHRITT.Schritt_35)
                        ' Second plane, built from the nominal plane and the offset point. It is
                        ' the target of the final projection.
                        Dim cmdCONST_PLANE_2 As PCDLRN.Command = Schreibe_CONST_FEATURE_2(cmd, CType(578, PCDLRN.OBTYPE), m_FeatureCenter, m_FeatureNormalVector, New List(Of String)(New String() {cmdPt.ID, cmdPtOff.ID}), _
                                           curCSVFeature.ArmAssignment, _
                                           String.Empty, curCSVFeature, New List(Of PutTextItem), False)
                        'state of document 26.08.2016
                        Schreibe_KommentarNoReport(cmd, New String() {"Schritt 36: Aktivierung des Auswertekoordinatensystems"}, curCSVFeature, ENUM_SCHRITT.Schritt_36)
                        ' The recall follows the offset point and the second plane and precedes
                        ' the final projection. Moving it changes the alignment in which ptA was
                        ' computed.
                        Schreibe_RecallAlignment_RücksprungInsAKS_DMISLike(cmd, curCSVFeature)
                        Schreibe_KommentarNoReport(cmd, New String() {"Schritt 37: Projektion des Projektionskreises 1 auf die Sollebene 2 und", "Ausgabe Kreismittelpunkt sowie optional Durchmesser des Projektionskreises 2"}, curCSVFeature, ENUM_SCHRITT.Schritt_37)
                        ' Projects the circle onto the second plane. This command is written after
                        ' the recall, so it follows the evaluation alignment in the part program.
                        Dim cmdProjection As PCDLRN.Command = Schreibe_CONST_FEATURE_2(cmd, CType(522, PCDLRN.OBTYPE), m_FeatureCenter, m_FeatureNormalVector, New List(Of String)(New String() {cmdCrcle.ID, cmdCONST_PLANE_2.ID}), _
                                           curCSVFeature.ArmAssignment, _
                                           String.Empty, curCSVFeature, New List(Of PutTextItem), False)
                        ' CK, GK and HK give the final projection the CSV feature name.
                        ' Intermediate features keep their generated IDs.
                        cmdProjection.ID = curCSVFeature.CSVFeatureName
                        ' Writes the quality criterion of the CSV feature with output type value
                        ' 2. The branch then returns, and Finally hides the progress bar.
                        Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, curCSVFeature, Nothing, CType(2, PCDLRN.ENUM_DIM_OUTPUTTYPE), Nothing)
                        '***************************************************************************************************************************
                        Return True
                    ' These are the same ten steps as CK, but written through the slot, plane and
                    ' point writers of the per-call writer object. Those writers take and return
                    ' command IDs directly instead of going through Schreibe_CONST_FEATURE_2.
                    Case ENUM_VWMP.DK, _
                         ENUM_VWMP.IK, _
                         ENUM_VWMP.IOK
                        'state of document 26.08.2016
                        Dim vsSchritt51 As String() = New String() {"Schritt 51: Erzeugung einer Sollebene im Soll-Flächenschnittpunkt, normal zur Soll-Lochrichtung"}
                        Dim vsSchritt52 As String() = New String() {"Schritt 52: Projektion der Istpunkte 15, 17, 19 und 21, 23, 25 auf die Sollebene 1"}
                        Dim vsSchritt53 As String() = New String() {"Schritt 53: Erzeugung eines Langloches aus den Projektionspunkten 1 bis 6"}
                        Dim vsSchritt54 As String() = New String() {"Schritt 54: Erzeugung einer Linie durch den Mittelpunkt von Langloch 1 und senkrecht zur Sollebene 1"}
                        Dim vsSchritt55 As String() = New String() {"Schritt 55: Erzeugung einer Best Fit Ebene aus den Istpunkten 15, 17, 19, 21, 23 und 25"}
                        Dim vsSchritt56 As String() = New String() {"Schritt 56: Verschneidung der Istlinie 2 mit der Istebene 1"}
                        Dim vsSchritt57 As String() = New String() {"Schritt 57: Verschiebung des Schnittpunktes 1 um die Solldifferenz in den Soll-PMP Punkt (Die", "Solldifferenz ist der Verschiebewert vom Soll-Flächenschnittpunkt zum Soll-PMP Punkt)"}
                        Dim vsSchritt58 As String() = New String() {"Schritt 58: Erzeugung einer Sollebene im Move Punkt 1, normal zur Soll-Lochrichtung"}
                        Dim vsSchritt59 As String() = New String() {"Schritt 59: Aktivierung des Auswertekoordinatensystems"}
                        Dim vsSchritt60 As String() = New String() {"Schritt 60: Projektion von Langloch 1 auf die Sollebene 2 und", "Ausgabe Langlochmittelpunkt, sowie optional Länge und Breite (∅)"}

                        Schreibe_KommentarNoReport(cmd, vsSchritt51, curCSVFeature, ENUM_SCHRITT.Schritt_51)
                        cmdPt = WriteCommandsFromCSVFeature.SchreibeGenericFeature.EbeneInSollLochrichtung(cmd, Nothing)
                        Schreibe_KommentarNoReport(cmd, vsSchritt52, curCSVFeature, ENUM_SCHRITT.Schritt_52)
                        listPointsProjected = WriteCommandsFromCSVFeature.SchreibeProjection.PunkteInEbene(cmd, vwedgep.FeatureHitsIDList, cmdPt.ID)
                        Schreibe_KommentarNoReport(cmd, vsSchritt53, curCSVFeature, ENUM_SCHRITT.Schritt_53)
                        ' Best fit round slot from the projected IDs. Its ID is projected again in
                        ' the final step.
                        Dim cmdRoundSlot As PCDLRN.Command = WriteCommandsFromCSVFeature.SchreibeLangloch.BestFitRoundSlot(cmd, listPointsProjected)
                        Schreibe_KommentarNoReport(cmd, vsSchritt54, curCSVFeature, ENUM_SCHRITT.Schritt_54)
                        Dim cmdGeradeSenkrecht As PCDLRN.Command = WriteCommandsFromCSVFeature.SchreibeConstGerade.InElementSenkrechtZuEbene(cmd, cmdRoundSlot.ID, cmdPt.ID)
                        Schreibe_KommentarNoReport(cmd, vsSchritt55, curCSVFeature, ENUM_SCHRITT.Schritt_55)
                        Dim cmdPl As PCDLRN.Command = WriteCommandsFromCSVFeature.SchreibeConstPlane.BestFitPlane(cmd, vwedgep.SurfaceHitsIDList)
                        Schreibe_KommentarNoReport(cmd, vsSchritt56, curCSVFeature, ENUM_SCHRITT.Schritt_56)
                        ' The perpendicular line and the fitted plane intersect in a point. This
                        ' branch and both EK paths pass False as the last argument.
                        Dim cmdPtIntersect As PCDLRN.Command = WriteCommandsFromCSVFeature.SchreibeConstPunkt.SchnittpunktLineMitEbene(cmd, cmdGeradeSenkrecht.ID, cmdPl.ID, False)
                        Schreibe_KommentarNoReport(cmd, vsSchritt57, curCSVFeature, ENUM_SCHRITT.Schritt_57)
                        Dim ptOFF As Common.Math.WAI.Point = m_FeatureCenter.ToLocalCoordinates(cmd)
                        Dim pt1 As New Common.Math.WAI.Point(cmdPtIntersect)
                        ' This is the same offset as for CK, applied to the slot intersection
                        ' point.
                        Dim ptA As Common.Math.WAI.Point = ptOFF - pt1
                        ' Offset point from the intersection, using ptA. False is passed here,
                        ' while short EK passes True to the same writer.
                        Dim cmdOffsetPointPtIntersect As PCDLRN.Command = WriteCommandsFromCSVFeature.SchreibeConstPunkt.OffsetPunkt(cmd, cmdPtIntersect.ID, ptA, False)
                        Schreibe_KommentarNoReport(cmd, vsSchritt58, curCSVFeature, ENUM_SCHRITT.Schritt_58)
                        ' Plane through the offset point, parallel to the nominal plane cmdPt. It
                        ' is the target of the final projection.
                        Dim cmdPLaneParallel As PCDLRN.Command = WriteCommandsFromCSVFeature.SchreibeConstPlane.InElementParallelZuEbene(cmd, cmdOffsetPointPtIntersect.ID, cmdPt.ID)
                        Schreibe_KommentarNoReport(cmd, vsSchritt59, curCSVFeature, ENUM_SCHRITT.Schritt_59)
                        Schreibe_RecallAlignment_RücksprungInsAKS_DMISLike(cmd, curCSVFeature)
                        Schreibe_KommentarNoReport(cmd, vsSchritt60, curCSVFeature, ENUM_SCHRITT.Schritt_60)
                        ' The slot is projected onto the parallel plane after the recall, with
                        ' True as the last argument. No rename to the CSV feature name follows in
                        ' this branch.
                        WriteCommandsFromCSVFeature.SchreibeProjection.LanglochInEbene(cmd, cmdRoundSlot.ID, cmdPLaneParallel.ID, True)
                        Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, curCSVFeature, Nothing, CType(2, PCDLRN.ENUM_DIM_OUTPUTTYPE), Nothing)
                        Return True
                    Case ENUM_VWMP.EK
                        'Aussprache am 24.02.2016 (Mail: 23.02.2016 16:43) Protokoll: 08.02.2016
                        'Erzeugt wird eine Vergleichsgerade zu jeder Eckpunktgrunde die gegenüberliegt. Kreuzungspunkt zwischen der ElementSchnittGrunde und der Gerade
                        'gibt die PrjektumLochPkt
                        Dim vwekp As Common.ProcessINSFile.VWLochmessung.ClsEK = CSVFeature.Hitpattern.VWLochMessung.EK
                        If Not CSVFeature.IsLangesRechteckloch Then
                            'state of document 26.08.2016
                            Schreibe_KommentarNoReport(cmd, New String() {"Schritt 58: Erzeugung einer Sollebene im Soll-Flächenschnittpunkt, normal zur Soll-Lochrichtung"}, curCSVFeature, ENUM_SCHRITT.Schritt_58)
                            cmdPt = WriteCommandsFromCSVFeature.SchreibeGenericFeature.EbeneInSollLochrichtung(cmd, Nothing)
                            'state of document 26.08.2016
                            Schreibe_KommentarNoReport(cmd, New String() {"Schritt 59: Projektion der Istpunkte 21 und 25 auf die Sollebene 1"}, curCSVFeature, ENUM_SCHRITT.Schritt_59)
                            ' Short EK projects only RLKFeatureHitsAufKurzerSeiteList, not the
                            ' vwedgep feature hits that the other types use.
                            listPointsProjected = WriteCommandsFromCSVFeature.SchreibeProjection.PunkteInEbene(cmd, vwekp.RLKFeatureHitsAufKurzerSeiteList, cmdPt.ID)
                            'state of document 26.08.2016
                            Schreibe_KommentarNoReport(cmd, New String() {"Schritt 60: Erzeugung Symmetriepunkt 6 aus den Projektionspunkten 3 und 5"}, curCSVFeature, ENUM_SCHRITT.Schritt_60)
                            ' Only the first two projected IDs are used, so
                            ' RLKFeatureHitsAufKurzerSeiteList must yield at least two points.
                            ' With fewer, the indexing throws, the error is shown, and the
                            ' commands already inserted for this feature stay in the program.
                            Dim cmdPtSym As PCDLRN.Command = WriteCommandsFromCSVFeature.SchreibeConstPunkt.SymmetriePunkt(cmd, listPointsProjected(0), listPointsProjected(1), False)
                            'state of document 26.08.2016
                            Schreibe_KommentarNoReport(cmd, New String() {"Schritt 61: Erzeugung einer Linie senkrecht zur Sollebene 1 und durch den Symmetriepunkt 6"}, curCSVFeature, ENUM_SCHRITT.Schritt_61)
                            ' For short EK, the perpendicular line goes through the symmetry point
                            ' instead of through a fitted feature.
                            Dim cmdGeradeSenkrecht As PCDLRN.Command = WriteCommandsFromCSVFeature.SchreibeConstGerade.InElementSenkrechtZuEbene(cmd, cmdPtSym.ID, cmdPt.ID)
                            'state of document 26.08.2016
                            Schreibe_KommentarNoReport(cmd, New String() {"Schritt 62: Erzeugung einer Best Fit Ebene aus den Istpunkten 17, 19, 21 und 25"}, curCSVFeature, ENUM_SCHRITT.Schritt_62)
                            aListSurfaceHitsID = vwedgep.SurfaceHitsIDList
                            ' Best fit plane from the surface hits of vwedgep, as for the other
                            ' types.
                            Dim cmdPl As PCDLRN.Command = WriteCommandsFromCSVFeature.SchreibeConstPlane.BestFitPlane(cmd, vwedgep.SurfaceHitsIDList)
                            'state of document 26.08.2016
                            Schreibe_KommentarNoReport(cmd, New String() {"Schritt 63: Verschneidung der Istlinie 3 mit der Istebene 1"}, curCSVFeature, ENUM_SCHRITT.Schritt_63)
                            Dim cmdPtIntersect As PCDLRN.Command = WriteCommandsFromCSVFeature.SchreibeConstPunkt.SchnittpunktLineMitEbene(cmd, cmdGeradeSenkrecht.ID, cmdPl.ID, False)
                            'state of document 26.08.2016
                            Schreibe_KommentarNoReport(cmd, New String() {"Schritt 64: Verschiebung des Schnittpunktes 1 um die Solldifferenz in den Soll-PMP Punkt (Die", "Solldifferenz ist der Verschiebewert vom Soll-Flächenschnittpunkt zum Soll-PMP Punkt)"}, curCSVFeature, ENUM_SCHRITT.Schritt_64)
                            ' EK takes the nominal center from MathAttibutesMTA.FeatureCenterCAD
                            ' rather than from m_FeatureCenter.
                            Dim ptOFF As Common.Math.WAI.Point = curCSVFeature.MathAttibutesMTA.FeatureCenterCAD.ToLocalCoordinates(cmd)
                            Dim pt1 As New Common.Math.WAI.Point(cmdPtIntersect)
                            Dim ptA As Common.Math.WAI.Point = ptOFF - pt1
                            ' True is passed as the last argument here, unlike the other offset
                            ' point calls in this method.
                            Dim cmdOffsetPointPtIntersect As PCDLRN.Command = WriteCommandsFromCSVFeature.SchreibeConstPunkt.OffsetPunkt(cmd, cmdPtIntersect.ID, ptA, True)
                            'state of document 26.08.2016
                            Schreibe_KommentarNoReport(cmd, New String() {"Schritt 66: Aktivierung des Auswertekoordinatensystems"}, curCSVFeature, ENUM_SCHRITT.Schritt_66)
                            ' For short EK the recall is the last step before the quality
                            ' criterion.
                            Schreibe_RecallAlignment_RücksprungInsAKS_DMISLike(cmd, curCSVFeature)
                            Schreibe_KommentarNoReport(cmd, New String() {"Schritt 67: Ausgabe Move Punkt 1 (Rechtecklochmittelpunkt)"}, curCSVFeature, ENUM_SCHRITT.Schritt_66)
                            Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, curCSVFeature, Nothing, CType(2, PCDLRN.ENUM_DIM_OUTPUTTYPE), Nothing)
                            ' Short EK ends with the offset point. No second plane or projection
                            ' is written.
                            Return True
                        Else
                            ' This test repeats the outer one. The long EK steps are the only code
                            ' in this Else.
                            If CSVFeature.IsLangesRechteckloch Then
                                'state of document 26.08.2016
                                Schreibe_KommentarNoReport(cmd, New String() {"Schritt 58: Erzeugung einer Sollebene im Soll-Flächenschnittpunkt, normal zur Soll-Lochrichtung"}, curCSVFeature, ENUM_SCHRITT.Schritt_58)
                                cmdPt = WriteCommandsFromCSVFeature.SchreibeGenericFeature.EbeneInSollLochrichtung(cmd, Nothing)
                                'state of document 26.08.2016
                                Schreibe_KommentarNoReport(cmd, New String() {"Schritt 59: Projektion der Istpunkte 17, 19, 21, 23, 25 und 27 auf die Sollebene 1"}, curCSVFeature, ENUM_SCHRITT.Schritt_59)
                                ' Long EK projects RLKFeatureHitsFürBerechnung from the EK hit
                                ' pattern.
                                listPointsProjected = WriteCommandsFromCSVFeature.SchreibeProjection.PunkteInEbene(cmd, CSVFeature.Hitpattern.VWLochMessung.EK.RLKFeatureHitsFürBerechnung, cmdPt.ID)
                                'state of document 26.08.2016
                                Schreibe_KommentarNoReport(cmd, New String() {"Schritt 60: Erzeugung eines Rechteckloches aus den Projektionspunkten 1 bis 6"}, curCSVFeature, ENUM_SCHRITT.Schritt_60)
                                ' cmdCrcle holds the result of BestFitSquareSlot here.
                                Dim cmdCrcle As PCDLRN.Command = WriteCommandsFromCSVFeature.SchreibeRechteckloch.BestFitSquareSlot(cmd, listPointsProjected)
                                'state of document 26.08.2016
                                Schreibe_KommentarNoReport(cmd, New String() {"Schritt 61: Erzeugung einer Linie durch den Mittelpunkt von Rechteck 1 und senkrecht zur Sollebene 1"}, curCSVFeature, ENUM_SCHRITT.Schritt_61)
                                Dim cmdGeradeSenkrecht As PCDLRN.Command = WriteCommandsFromCSVFeature.SchreibeConstGerade.InElementSenkrechtZuEbene(cmd, cmdCrcle.ID, cmdPt.ID)
                                'state of document 26.08.2016
                                Schreibe_KommentarNoReport(cmd, New String() {"Schritt 62: Erzeugung einer Best Fit Ebene aus den Istpunkten 17, 19, 21, 23, 25 und 27"}, curCSVFeature, ENUM_SCHRITT.Schritt_62)
                                Dim cmdPl As PCDLRN.Command = WriteCommandsFromCSVFeature.SchreibeConstPlane.BestFitPlane(cmd, vwedgep.SurfaceHitsIDList)
                                'state of document 26.08.2016
                                Schreibe_KommentarNoReport(cmd, New String() {"Schritt 63: Verschneidung der Istlinie 3 mit der Istebene 1"}, curCSVFeature, ENUM_SCHRITT.Schritt_63)
                                Dim cmdPtIntersect As PCDLRN.Command = WriteCommandsFromCSVFeature.SchreibeConstPunkt.SchnittpunktLineMitEbene(cmd, cmdGeradeSenkrecht.ID, cmdPl.ID, False)
                                'state of document 26.08.2016
                                Schreibe_KommentarNoReport(cmd, New String() {"Schritt 64: Verschiebung des Schnittpunktes 1 um die Solldifferenz in den Soll-PMP Punkt (Die", "Solldifferenz ist der Verschiebewert vom Soll-Flächenschnittpunkt zum Soll-PMP Punkt)"}, curCSVFeature, ENUM_SCHRITT.Schritt_64)
                                Dim ptOFF As Common.Math.WAI.Point = curCSVFeature.MathAttibutesMTA.FeatureCenterCAD.ToLocalCoordinates(cmd)
                                Dim pt1 As New Common.Math.WAI.Point(cmdPtIntersect)
                                Dim ptA As Common.Math.WAI.Point = ptOFF - pt1
                                ' Same offset computation as short EK, again from
                                ' FeatureCenterCAD, but with False as the last argument.
                                Dim cmdOffsetPt As PCDLRN.Command = WriteCommandsFromCSVFeature.SchreibeConstPunkt.OffsetPunkt(cmd, cmdPtIntersect.ID, ptA, False)
                                'state of document 26.08.2016
                                Schreibe_KommentarNoReport(cmd, New String() {"Schritt 65: Erzeugung einer Sollebene im Move Punkt 1, normal zur Soll-Lochrichtung"}, curCSVFeature, ENUM_SCHRITT.Schritt_66)
                                Dim cmdPLaneParallel As PCDLRN.Command = WriteCommandsFromCSVFeature.SchreibeConstPlane.InElementParallelZuEbene(cmd, cmdOffsetPt.ID, cmdPt.ID)
                                'state of document 26.08.2016
                                Schreibe_KommentarNoReport(cmd, New String() {"Schritt 66: Aktivierung des Auswertekoordinatensystems"}, curCSVFeature, ENUM_SCHRITT.Schritt_66)
                                Schreibe_RecallAlignment_RücksprungInsAKS_DMISLike(cmd, curCSVFeature)
                                'state of document 26.08.2016
                                Schreibe_KommentarNoReport(cmd, New String() {"Schritt 67: Projektion von Rechteck 1 auf die Sollebene 2 und", "Ausgabe Rechtecklochmittelpunkt, sowie optional Länge und Breite"}, curCSVFeature, ENUM_SCHRITT.Schritt_66)
                                ' The square slot is projected onto the parallel plane with the
                                ' same projection writer that DK uses for its slot.
                                WriteCommandsFromCSVFeature.SchreibeProjection.LanglochInEbene(cmd, cmdCrcle.ID, cmdPLaneParallel.ID, True)
                                Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, curCSVFeature, Nothing, CType(2, PCDLRN.ENUM_DIM_OUTPUTTYPE), Nothing)
                                Return True
                            End If
                        End If
                    ' GK follows the CK construction with six hits instead of four. It projects
                    ' vwedgep.FeatureHitsList rather than FeatureHitsIDList.
                    Case ENUM_VWMP.GK
                        'state of document 26.08.2016
                        Schreibe_KommentarNoReport(cmd, New String() {"Schritt 34: Erzeugung einer Sollebene im Soll-Flächenschnittpunkt, normal zur Soll-Lochrichtung"}, curCSVFeature, ENUM_SCHRITT.Schritt_34)
                        cmdPt = WriteCommandsFromCSVFeature.SchreibeGenericFeature.EbeneInSollLochrichtung(cmd, Nothing)
                        'state of document 26.08.2016
                        Schreibe_KommentarNoReport(cmd, New String() {"Schritt 35: Projektion der Istpunkte 7, 9, 11, 13, 15 und 17 auf die Sollebene 1"}, curCSVFeature, ENUM_SCHRITT.Schritt_35)
                        listPointsProjected = WriteCommandsFromCSVFeature.SchreibeProjection.PunkteInEbene(cmd, vwedgep.FeatureHitsList, cmdPt.ID)
                        'state of document 26.08.2016
                        Schreibe_KommentarNoReport(cmd, New String() {"Schritt 36: Erzeugung eines Kreises aus den Projektionspunkten 1 bis 6"}, curCSVFeature, ENUM_SCHRITT.Schritt_36)
                        Dim cmdCrcle As PCDLRN.Command
                        cmdCrcle = Schreibe_CONST_FEATURE_2(cmd, CType(521, PCDLRN.OBTYPE), m_FeatureCenter, m_FeatureNormalVector, listPointsProjected, _
                                           curCSVFeature.ArmAssignment, _
                                           String.Empty, curCSVFeature, New List(Of PutTextItem), False)
                        'state of document 26.08.2016
                        Schreibe_KommentarNoReport(cmd, New String() {"Schritt 37: Erzeugung einer Linie durch den Kreismittelpunkt des Projektionskreises 1 und senkrecht zur Sollebene1"}, curCSVFeature, ENUM_SCHRITT.Schritt_37)
                        cmdLn = WriteCommandsFromCSVFeature.SchreibeConstGerade.InElementSenkrechtZuEbene(cmd, cmdCrcle.ID, cmdPt.ID)
                        'state of document 26.08.2016
                        Schreibe_KommentarNoReport(cmd, New String() {"Schritt 38: Erzeugung einer Best Fit Ebene aus den Istpunkten 7, 9, 11, 13, 15 und 17"}, curCSVFeature, ENUM_SCHRITT.Schritt_38)
                        Dim cmdPl As PCDLRN.Command
                        ' Unlike CK and HK, GK fits this plane through
                        ' SchreibeConstPlane.BestFitPlane.
                        cmdPl = WriteCommandsFromCSVFeature.SchreibeConstPlane.BestFitPlane(cmd, vwedgep.SurfaceHitsIDList)
                        'state of document 26.08.2016
                        Schreibe_KommentarNoReport(cmd, New String() {"Schritt 39: Verschneidung der Linie 1 mit Istebene 1"}, curCSVFeature, ENUM_SCHRITT.Schritt_39)
                        Dim cmdCg As PCDLRN.Command
                        cmdCg = Schreibe_CONST_FEATURE_2(cmd, CType(516, PCDLRN.OBTYPE), m_FeatureCenter, m_FeatureNormalVector, New List(Of String)(New String() {cmdLn.ID, cmdPl.ID}), _
                                           curCSVFeature.ArmAssignment, _
                                           String.Empty, curCSVFeature, New List(Of PutTextItem), False)
                        'state of document 26.08.2016
                        Schreibe_KommentarNoReport(cmd, New String() {"Schritt 40: Verschiebung des Schnittpunktes 1 um die Solldifferenz in den Soll-PMP Punkt (Die", "Solldifferenz ist der Verschiebewert vom Soll-Flächenschnittpunkt zum Soll-PMP Punkt)"}, curCSVFeature, ENUM_SCHRITT.Schritt_40)
                        Dim ptOFF As Common.Math.WAI.Point = m_FeatureCenter.ToLocalCoordinates(cmd)
                        Dim pt1 As New Common.Math.WAI.Point(cmdCg)
                        Dim ptA As Common.Math.WAI.Point = ptOFF - pt1
                        Dim cmdPtOff As PCDLRN.Command
                        cmdPtOff = Schreibe_CONST_OFFSET_POINT(cmd, New List(Of String)(New String() {cmdCg.ID}), _
                                           curCSVFeature.ArmAssignment, _
                                           String.Empty, curCSVFeature, ptA, New List(Of PutTextItem))
                        'state of document 26.08.2016
                        Schreibe_KommentarNoReport(cmd, New String() {"Schritt 41: Erzeugung einer Sollebene im Move Punkt 1, normal zur Soll-Lochrichtung"}, curCSVFeature, ENUM_SCHRITT.Schritt_41)
                        Dim cmdCONST_PLANE_2 As PCDLRN.Command = Schreibe_CONST_FEATURE_2(cmd, CType(578, PCDLRN.OBTYPE), m_FeatureCenter, m_FeatureNormalVector, New List(Of String)(New String() {cmdPt.ID, cmdPtOff.ID}), _
                                           curCSVFeature.ArmAssignment, _
                                           String.Empty, curCSVFeature, New List(Of PutTextItem), False)
                        'state of document 26.08.2016
                        Schreibe_KommentarNoReport(cmd, New String() {"Schritt 42: Aktivierung des Auswertekoordinatensystems"}, curCSVFeature, ENUM_SCHRITT.Schritt_42)
                        Schreibe_RecallAlignment_RücksprungInsAKS_DMISLike(cmd, curCSVFeature)
                        Schreibe_KommentarNoReport(cmd, New String() {"Schritt 43: Projektion des Projektionskreises 1 auf die Sollebene 2 und", "Ausgabe Kreismittelpunkt sowie optional Durchmesser des Projektionskreises 2"}, curCSVFeature, ENUM_SCHRITT.Schritt_43)
                        Dim cmdProjection As PCDLRN.Command = Schreibe_CONST_FEATURE_2(cmd, CType(522, PCDLRN.OBTYPE), m_FeatureCenter, m_FeatureNormalVector, New List(Of String)(New String() {cmdCrcle.ID, cmdCONST_PLANE_2.ID}), _
                                           curCSVFeature.ArmAssignment, _
                                           String.Empty, curCSVFeature, New List(Of PutTextItem), False)
                        cmdProjection.ID = curCSVFeature.CSVFeatureName
                        Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, curCSVFeature, Nothing, CType(2, PCDLRN.ENUM_DIM_OUTPUTTYPE), Nothing)
                        Return True
                    Case ENUM_VWMP.HK
                        'state of document 26.08.2016
                        Dim vsSchritt28 As String() = New String() {"Schritt 28: Erzeugung einer Sollebene im Soll-Flächenschnittpunkt", "normal zur Soll-Lochrichtung"}
                        Dim vsSchritt29 As String() = New String() {"Schritt 29: Projektion der Istpunkte 7, 9, 11 und 13 auf die Sollebene"}
                        Dim vsSchritt30 As String() = New String() {"Schritt 30: Erzeugung eines Kreises aus den Projektionspunkten 1 bis 4"}
                        Dim vsSchritt31 As String() = New String() {"Schritt 31: Erzeugung einer Linie durch den Kreismittelpunkt des Projektionskreises 1 und", "senkrecht zur Sollebene1"}
                        Dim vsSchritt32 As String() = New String() {"Schritt 32: Erzeugung einer Best Fit Ebene aus den Istpunkten 7, 9, 11 und 1"}
                        Dim vsSchritt33 As String() = New String() {"Schritt 33: Verschneidung der Linie 1 mit Istebene 1"}
                        Dim vsSchritt34 As String() = New String() {"Schritt 34: Verschiebung des Schnittpunktes 1 um die Solldifferenz in den Soll-PMP Punkt (Die", "Solldifferenz ist der Verschiebewert vom Soll-Flächenschnittpunkt zum Soll-PMP Punkt)"}
                        Dim vsSchritt35 As String() = New String() {"Schritt 35: Erzeugung einer Sollebene im Move Punkt 1, normal zur Soll-Lochrichtung"}
                        Dim vsSchritt36 As String() = New String() {"Schritt 36: Aktivierung des Auswertekoordinatensystems"}
                        Dim vsSchritt37 As String() = New String() {"Schritt 37: Projektion des Projektionskreises 1 auf die Sollebene 2 und", "Ausgabe Kreismittelpunkt sowie optional Durchmesser des Projektionskreises 2"}

                        Schreibe_KommentarNoReport(cmd, vsSchritt28, curCSVFeature, ENUM_SCHRITT.Schritt_28)
                        cmdPt = WriteCommandsFromCSVFeature.SchreibeGenericFeature.EbeneInSollLochrichtung(cmd, Nothing)
                        Schreibe_KommentarNoReport(cmd, vsSchritt29, curCSVFeature, ENUM_SCHRITT.Schritt_29)
                        listPointsProjected = WriteCommandsFromCSVFeature.SchreibeProjection.PunkteInEbene(cmd, vwedgep.FeatureHitsList, cmdPt.ID)
                        Schreibe_KommentarNoReport(cmd, vsSchritt30, curCSVFeature, ENUM_SCHRITT.Schritt_30)
                        Dim cmdCrcle As PCDLRN.Command = Schreibe_CONST_FEATURE_2(cmd, CType(521, PCDLRN.OBTYPE), m_FeatureCenter, m_FeatureNormalVector, listPointsProjected, _
                                           curCSVFeature.ArmAssignment, String.Empty, curCSVFeature, New List(Of PutTextItem), False)
                        Schreibe_KommentarNoReport(cmd, vsSchritt31, curCSVFeature, ENUM_SCHRITT.Schritt_31)
                        Dim cmdGerade As PCDLRN.Command = WriteCommandsFromCSVFeature.SchreibeConstGerade.InElementSenkrechtZuEbene(cmd, cmdCrcle.ID, cmdPt.ID)
                        Schreibe_KommentarNoReport(cmd, vsSchritt32, curCSVFeature, ENUM_SCHRITT.Schritt_32)
                        aListSurfaceHitsID = vwedgep.SurfaceHitsIDList
                        Dim cmdPl As PCDLRN.Command = Schreibe_CONST_FEATURE_2(cmd, CType(571, PCDLRN.OBTYPE), m_FeatureCenter, m_FeatureNormalVector, aListSurfaceHitsID, _
                                           curCSVFeature.ArmAssignment, _
                                           String.Empty, curCSVFeature, New List(Of PutTextItem), False)
                        Schreibe_KommentarNoReport(cmd, vsSchritt33, curCSVFeature, ENUM_SCHRITT.Schritt_33)
                        ' Intersection of the perpendicular line cmdGerade with the fitted plane
                        ' cmdPl.
                        Dim cmdCg As PCDLRN.Command = Schreibe_CONST_FEATURE_2(cmd, CType(516, PCDLRN.OBTYPE), m_FeatureCenter, m_FeatureNormalVector, New List(Of String)(New String() {cmdGerade.ID, cmdPl.ID}), _
                                           curCSVFeature.ArmAssignment, _
                                           String.Empty, curCSVFeature, New List(Of PutTextItem), False)
                        Schreibe_KommentarNoReport(cmd, vsSchritt34, curCSVFeature, ENUM_SCHRITT.Schritt_34)
                        Dim ptOFF As Common.Math.WAI.Point = m_FeatureCenter.ToLocalCoordinates(cmd)
                        Dim pt1 As New Common.Math.WAI.Point(cmdCg)
                        Dim ptA As Common.Math.WAI.Point = ptOFF - pt1
                        Dim cmdPtOff As PCDLRN.Command
                        cmdPtOff = Schreibe_CONST_OFFSET_POINT(cmd, New List(Of String)(New String() {cmdCg.ID}), _
                                           curCSVFeature.ArmAssignment, _
                                           String.Empty, curCSVFeature, ptA, New List(Of PutTextItem))
                        Schreibe_KommentarNoReport(cmd, vsSchritt35, curCSVFeature, ENUM_SCHRITT.Schritt_35)
                        Dim cmdCONST_PLANE_2 As PCDLRN.Command = Schreibe_CONST_FEATURE_2(cmd, CType(578, PCDLRN.OBTYPE), _
                                                            m_FeatureCenter, m_FeatureNormalVector, _
                                                            New List(Of String)(New String() {cmdPt.ID, cmdPtOff.ID}), _
                                           curCSVFeature.ArmAssignment, _
                                           String.Empty, curCSVFeature, New List(Of PutTextItem), False)
                        Schreibe_KommentarNoReport(cmd, vsSchritt36, curCSVFeature, ENUM_SCHRITT.Schritt_36)
                        ' As in CK, the recall comes before the projection. ptA was computed in
                        ' the alignment active before the recall.
                        Schreibe_RecallAlignment_RücksprungInsAKS_DMISLike(cmd, curCSVFeature)
                        Schreibe_KommentarNoReport(cmd, vsSchritt37, curCSVFeature, ENUM_SCHRITT.Schritt_37)
                        Dim cmdProjection As PCDLRN.Command = Schreibe_CONST_FEATURE_2(cmd, CType(522, PCDLRN.OBTYPE), m_FeatureCenter, m_FeatureNormalVector, New List(Of String)(New String() {cmdCrcle.ID, cmdCONST_PLANE_2.ID}), _
                                           curCSVFeature.ArmAssignment, _
                                           String.Empty, curCSVFeature, New List(Of PutTextItem), False)
                        cmdProjection.ID = curCSVFeature.CSVFeatureName
                        Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, curCSVFeature, Nothing, CType(2, PCDLRN.ENUM_DIM_OUTPUTTYPE), Nothing)
                        Return True
                    Case Else
                        strategyName = curCSVFeature.MST.StrategyName
                        ' Only these six names build the projection plane and the first set of
                        ' projected points. Any other strategy name writes nothing in this Select
                        ' and goes on to the common recall.
                        Select Case strategyName
                            Case "TELRILIN_CD", _
                                 "TELRILIN_DI", _
                                 "TELRILIN_EI", _
                                 "TELRILIN_GD", _
                                 "TELRILIN_II", _
                                 "TELRILIN_HD"
                                ' The axis comes from UnflippedSurfaceVector, not from a flipped
                                ' vector.
                                Dim PCDAxis As PCDLRN.ENUM_AXIS_TYPE
                                PCDAxis = Common.Math.WAI.Structures.Vektor3.GetPCDLevelAxisForVW(curCSVFeature.UnflippedSurfaceVector, False)
                                ' Each axis value maps to a unit vector at the origin: 0 to +Z, 1
                                ' to +X, 2 to +Y, 3 to -Z, 4 to -X, 5 to -Y. Any other value
                                ' leaves vpPCDCoordinateSystem Nothing, and reading its Point
                                ' below then throws.
                                Select Case PCDAxis
                                    Case CType(4, PCDLRN.ENUM_AXIS_TYPE)
                                        vpPCDCoordinateSystem = New Common.Math.WAI.VectorPoint(0, 0, 0, -1, 0, 0)
                                    Case CType(1, PCDLRN.ENUM_AXIS_TYPE)
                                        vpPCDCoordinateSystem = New Common.Math.WAI.VectorPoint(0, 0, 0, 1, 0, 0)
                                    Case CType(5, PCDLRN.ENUM_AXIS_TYPE)
                                        vpPCDCoordinateSystem = New Common.Math.WAI.VectorPoint(0, 0, 0, 0, -1, 0)
                                    Case CType(2, PCDLRN.ENUM_AXIS_TYPE)
                                        vpPCDCoordinateSystem = New Common.Math.WAI.VectorPoint(0, 0, 0, 0, 1, 0)
                                    Case CType(3, PCDLRN.ENUM_AXIS_TYPE)
                                        vpPCDCoordinateSystem = New Common.Math.WAI.VectorPoint(0, 0, 0, 0, 0, -1)
                                    Case CType(0, PCDLRN.ENUM_AXIS_TYPE)
                                        vpPCDCoordinateSystem = New Common.Math.WAI.VectorPoint(0, 0, 0, 0, 0, 1)
                                End Select
                                ' The workplane is activated before the plane and the projections
                                ' built on this axis.
                                Schreibe_ActiveWorkplane(cmd, PCDAxis, curCSVFeature.ArmAssignment)
                                ' On this path nothing has been added to aListSurfaceHitsID yet,
                                ' so this construction gets an empty input list.
                                cmdPt = Schreibe_CONST_FEATURE_2(cmd, CType(576, PCDLRN.OBTYPE), vpPCDCoordinateSystem.Point, vpPCDCoordinateSystem.Vector, aListSurfaceHitsID, _
                                                   curCSVFeature.ArmAssignment, String.Empty, curCSVFeature, New List(Of PutTextItem), False)
                                ' Inside the loop this variable is replaced per edge point by a
                                ' fresh two-item list: the hit ID, then the plane ID. After the
                                ' loop it holds only the last pair, and it is cleared again
                                ' further down.
                                aListSurfaceHitsID.Clear()
                                ' One projected point is written per edge point, in list order.
                                ' Each takes the hit and the plane cmdPt as its two inputs.
                                For Each vwedgpts As Common.ProcessINSFile.VWLochmessung.clsVWEdgePoint In m_VW_PointsForFeatureMeasurement
                                    aListSurfaceHitsID = New List(Of String)
                                    aListSurfaceHitsID.Add(vwedgpts.HitOnFeatureID)
                                    aListSurfaceHitsID.Add(cmdPt.ID)
                                    Dim vp As New Common.Math.WAI.VectorPoint
                                    ' Hit points are transformed with m_CadToPartDMISMatrix before
                                    ' projection. Projecting onto the plane through the origin
                                    ' drops the component along the axis. With axis +Z, (12, 3,
                                    ' 40) becomes (12, 3, 0).
                                    vp.Vector = Transform_VectorForward_CADToPart(m_CadToPartDMISMatrix, vwedgpts.HitOnFeature.Vector)
                                    vp.Point = Transform_PointForward_CADToPart(m_CadToPartDMISMatrix, vwedgpts.HitOnFeature.Point)
                                    ' The plane is rebuilt for each point from the same origin and
                                    ' axis vector, so it has the same nominal as cmdPt.
                                    Dim pl As Common.Math.WAI.Plane = New Common.Math.WAI.Plane(vpPCDCoordinateSystem.Point, vpPCDCoordinateSystem.Vector)
                                    Dim pt As Common.Math.WAI.Point = Common.Math.WAI.Structures.Point3.ProjectPointToPlane(vp.Point, pl)
                                    Dim cmdPtPrjctd As PCDLRN.Command
                                    ' Each projected point has pt as its nominal and the plane
                                    ' normal as its vector, so all of them carry the workplane
                                    ' axis.
                                    cmdPtPrjctd = Schreibe_CONST_FEATURE_2(cmd, CType(512, PCDLRN.OBTYPE), pt, pl.Vector, aListSurfaceHitsID, _
                                                                        curCSVFeature.ArmAssignment, _
                                                                        String.Empty, curCSVFeature, New List(Of PutTextItem), False)
                                    ' ProjectedPointsOnPlaneID is overwritten by the second
                                    ' projection loop for the same six strategies.
                                    vwedgpts.ProjectedPointsOnPlaneID = cmdPtPrjctd.ID
                                    ' listPointsProjected collects these IDs in loop order for the
                                    ' construction that follows the recall.
                                    listPointsProjected.Add(cmdPtPrjctd.ID)
                                    ' aListFeatureHitsID collects the measured hit IDs. It is the
                                    ' input of the construction at measuring depth and is cleared
                                    ' after it.
                                    aListFeatureHitsID.Add(vwedgpts.HitOnFeatureID)
                                Next
                        End Select
                End Select
                ' Every type in Case Else reaches this recall, including strategies outside the
                ' six names. It comes before the result constructions, so they follow it in the
                ' part program.
                Schreibe_RecallAlignment_RücksprungInsAKS_DMISLike(cmd, curCSVFeature)
                ' MST is read again here. A feature without MST has already failed at the strategy
                ' Select.
                Dim strat As String = curCSVFeature.MST.StrategyName
                ' These are the same six names as in the Select above, and only they built cmdPt
                ' and the projected point list used here. Other strategies take the Else branch.
                If strat = "TELRILIN_CD" OrElse strat = "TELRILIN_DI" OrElse strat = "TELRILIN_EI" OrElse strat = "TELRILIN_GD" OrElse strat = "TELRILIN_II" OrElse strat = "TELRILIN_HD" Then
                    aListSurfaceHitsID.Clear()
                    Select Case curCSVFeature.MST.StrategyName
                        ' Circle strategies pass the circle straight into the next construction.
                        ' Slot and square-slot strategies first build one more feature from the
                        ' slot alone and pass only that one on.
                        Case "TELRILIN_CD", "TELRILIN_GD", "TELRILIN_HD" 'Symetrische Stecke angefahren
                            ' The circle is fitted straight from the projected point IDs. Its ID
                            ' alone becomes the input of the center feature.
                            Dim cmdProjectedCircle As PCDLRN.Command = Schreibe_CONST_FEATURE_2(cmd, CType(521, PCDLRN.OBTYPE), m_FeatureCenter, m_FeatureNormalVector, listPointsProjected, _
                                           curCSVFeature.ArmAssignment, _
                                           String.Empty, curCSVFeature, New List(Of PutTextItem), False)
                            aListSurfaceHitsID.Add(cmdProjectedCircle.ID)
                        Case "TELRILIN_DI", "TELRILIN_II"
                            ' For DI and II the projected slot is fitted first. A second
                            ' construction then takes the slot's ID as its only input, and only
                            ' that result is passed on.
                            Dim cmdProjectedSlot As PCDLRN.Command = Schreibe_CONST_FEATURE_2(cmd, CType(506, PCDLRN.OBTYPE), m_FeatureCenter, m_FeatureNormalVector, listPointsProjected, _
                                           curCSVFeature.ArmAssignment, _
                                           String.Empty, curCSVFeature, New List(Of PutTextItem), False)
                            aListSurfaceHitsID.Clear()
                            aListSurfaceHitsID.Add(cmdProjectedSlot.ID)
                            Dim cmdSlotCenter As PCDLRN.Command = Schreibe_CONST_FEATURE_2(cmd, CType(517, PCDLRN.OBTYPE), m_FeatureCenter, m_FeatureNormalVector, aListSurfaceHitsID, _
                                           curCSVFeature.ArmAssignment, _
                                           String.Empty, curCSVFeature, New List(Of PutTextItem), False)
                            aListSurfaceHitsID.Clear()
                            aListSurfaceHitsID.Add(cmdSlotCenter.ID)
                        Case "TELRILIN_EI"
                            ' EI does the same with a square slot construction.
                            Dim cmdProjectedSquareSlot As PCDLRN.Command = Schreibe_CONST_FEATURE_2(cmd, CType(590, PCDLRN.OBTYPE), m_FeatureCenter, m_FeatureNormalVector, listPointsProjected, _
                                           curCSVFeature.ArmAssignment, _
                                           String.Empty, curCSVFeature, New List(Of PutTextItem), False)
                            aListSurfaceHitsID.Clear()
                            aListSurfaceHitsID.Add(cmdProjectedSquareSlot.ID)
                            Dim cmdSquareSlotCenter As PCDLRN.Command = Schreibe_CONST_FEATURE_2(cmd, CType(517, PCDLRN.OBTYPE), m_FeatureCenter, m_FeatureNormalVector, aListSurfaceHitsID, _
                                           curCSVFeature.ArmAssignment, _
                                           String.Empty, curCSVFeature, New List(Of PutTextItem), False)
                            aListSurfaceHitsID.Clear()
                            aListSurfaceHitsID.Add(cmdSquareSlotCenter.ID)
                    End Select
                    ' This construction takes the single ID prepared by the strategy branch above,
                    ' with the nominal center and normal vector. It is the first input of the
                    ' intersection below.
                    Dim cmdCenterFeature As PCDLRN.Command = Schreibe_CONST_FEATURE_2(cmd, CType(545, PCDLRN.OBTYPE), m_FeatureCenter, m_FeatureNormalVector, aListSurfaceHitsID, _
                                           curCSVFeature.ArmAssignment, _
                                           String.Empty, curCSVFeature, New List(Of PutTextItem), False)
                    Dim listPutText As New List(Of PutTextItem)
                    ' The surface vector is taken into part coordinates with the same matrix as
                    ' the hits above. It is used only for the offset written later.
                    Dim vSurfaceVectorPart As Common.Math.WAI.Vektor3 = Transform_VectorForward_CADToPart(m_CadToPartDMISMatrix, curCSVFeature.UnflippedSurfaceVector)
                    ' For flipped features other than TELRILIN_HD and TELRILIN_II, the depth becomes
                    ' ThicknessOffset minus MeasureDepth. Example: ThicknessOffset 2.0 and
                    ' MeasureDepth 0.5 give 1.5.
                    Dim dMeasureDepth As Double = curCSVFeature.MeasureDepth
                    If curCSVFeature.IsMarkedForFlipVector Then
                        Select Case curCSVFeature.MST.StrategyName
                            Case "TELRILIN_HD", "TELRILIN_II"
                            Case Else
                                dMeasureDepth = CDbl(curCSVFeature.ThicknessOffset) - curCSVFeature.MeasureDepth
                        End Select
                    End If
                    'Berechnen des Hüllpunktes in Messtiefe
                    Dim ptDepth As Common.Math.WAI.Point = m_FeatureCenter - dMeasureDepth * curCSVFeature.UnflippedSurfaceVector
                    ' ptDepth lies dMeasureDepth against the unflipped surface vector from the
                    ' center. Example: center (100, 50, 0), vector (0, 0, 1) and depth 0.5 give
                    ' (100, 50, -0.5). The distances below are measured from the plane through
                    ' this point.
                    Dim listDistances As New List(Of Double)
                    For Each vwedgpts As Common.ProcessINSFile.VWLochmessung.clsVWEdgePoint In m_VW_PointsForFeatureMeasurement
                        ' Each value is the negated DistancePointPlane of the hit from the depth
                        ' plane. It is stored as a field 74 text for item index + 1. IndexOf
                        ' returns the first match, so an edge point object listed twice gets the
                        ' same index twice. ToString uses the current culture, so a German system
                        ' writes "0,5" rather than "0.5".
                        Dim dDistance As Double = Common.Math.WAI.Structures.Point3.DistancePointPlane(vwedgpts.HitOnFeature.Point, New Common.Math.WAI.Plane(ptDepth, curCSVFeature.UnflippedSurfaceVector))
                        listDistances.Add(-dDistance)
                        listPutText.Add(New PutTextItem(m_VW_PointsForFeatureMeasurement.IndexOf(vwedgpts) + 1, CType(74, PCDLRN.ENUM_FIELD_TYPES), (-dDistance).ToString()))
                    Next
                    Dim cmdHullFeature As PCDLRN.Command = Nothing
                    Select Case curCSVFeature.MST.StrategyName
                        ' TELRILIN_II and TELRILIN_HD build this feature from the measured hits
                        ' without the distance texts. The other strategies use type 575 and
                        ' receive listPutText.
                        Case "TELRILIN_II", "TELRILIN_HD"
                            cmdHullFeature = Schreibe_CONST_FEATURE_2(cmd, CType(571, PCDLRN.OBTYPE), ptDepth, curCSVFeature.UnflippedSurfaceVector, aListFeatureHitsID, _
                                           curCSVFeature.ArmAssignment, _
                                           String.Empty, curCSVFeature, New List(Of PutTextItem), False)
                        Case Else
                            cmdHullFeature = Schreibe_CONST_FEATURE_2(cmd, CType(575, PCDLRN.OBTYPE), ptDepth, curCSVFeature.UnflippedSurfaceVector, aListFeatureHitsID, _
                                           curCSVFeature.ArmAssignment, _
                                           String.Empty, curCSVFeature, listPutText, False)
                    End Select
                    ' The distance texts have been used. The list is cleared so that it can carry
                    ' the three offset components next.
                    listPutText.Clear()
                    aListSurfaceHitsID.Clear()
                    ' The center feature and the hull feature, in that order, are the inputs of
                    ' the intersection at measuring depth.
                    aListSurfaceHitsID.Add(cmdCenterFeature.ID)
                    aListSurfaceHitsID.Add(cmdHullFeature.ID)
                    ' The intersection has ptDepth and the unflipped surface vector as nominals.
                    ' Its ID becomes the only input of the offset point.
                    Dim cmdIntersection As PCDLRN.Command = Schreibe_CONST_FEATURE_2(cmd, CType(516, PCDLRN.OBTYPE), ptDepth, curCSVFeature.UnflippedSurfaceVector, aListSurfaceHitsID, _
                                           curCSVFeature.ArmAssignment, _
                                           String.Empty, curCSVFeature, New List(Of PutTextItem), False)
                    aListSurfaceHitsID.Clear()
                    aListSurfaceHitsID.Add(cmdIntersection.ID)
                    ' The default offset is MeasureDepth along the surface vector in part
                    ' coordinates. Flipped TELRILIN_HD and TELRILIN_II use minus MeasureDepth. Other flipped
                    ' strategies use ThicknessOffset minus MeasureDepth. Example with vector (0,
                    ' 0, 1), depth 0.5 and thickness 2: unflipped gives (0, 0, 0.5), flipped
                    ' TELRILIN_HD gives (0, 0, -0.5), flipped TELRILIN_CD gives (0, 0, 1.5).
                    Dim ptOffset As Common.Math.WAI.Point = (vSurfaceVectorPart * curCSVFeature.MeasureDepth).ToPoint()
                    If curCSVFeature.IsMarkedForFlipVector Then
                        Select Case curCSVFeature.MST.StrategyName
                            Case "TELRILIN_HD", "TELRILIN_II"
                                ptOffset = (vSurfaceVectorPart * -dMeasureDepth).ToPoint()
                            Case Else
                                ptOffset = (vSurfaceVectorPart * dMeasureDepth).ToPoint()
                        End Select
                    End If
                    listPutText.Clear()
                    ' The offset components are written as text in the current culture, like the
                    ' distances above.
                    listPutText.Add(New PutTextItem(1, CType(74, PCDLRN.ENUM_FIELD_TYPES), ptOffset.X.ToString()))
                    listPutText.Add(New PutTextItem(2, CType(74, PCDLRN.ENUM_FIELD_TYPES), ptOffset.Y.ToString()))
                    listPutText.Add(New PutTextItem(3, CType(74, PCDLRN.ENUM_FIELD_TYPES), ptOffset.Z.ToString()))
                    ' The nominal of the offset point is ptDepth plus ptOffset. cmdLn, built next
                    ' from cmdPt and this point, is the second input of every projected point
                    ' below.
                    Dim cmdOffsetPoint As PCDLRN.Command = Schreibe_CONST_FEATURE_2(cmd, CType(511, PCDLRN.OBTYPE), ptDepth + ptOffset, curCSVFeature.UnflippedSurfaceVector, aListSurfaceHitsID, _
                                           curCSVFeature.ArmAssignment, _
                                           String.Empty, curCSVFeature, listPutText, False)
                    aListSurfaceHitsID.Clear()
                    aListSurfaceHitsID.Add(cmdPt.ID)
                    aListSurfaceHitsID.Add(cmdOffsetPoint.ID)
                    ' cmdLn now holds this construction, which replaces the Nothing set at the
                    ' top.
                    cmdLn = Schreibe_CONST_FEATURE_2(cmd, CType(578, PCDLRN.OBTYPE), m_FeatureCenter, curCSVFeature.UnflippedSurfaceVector, aListSurfaceHitsID, _
                                           curCSVFeature.ArmAssignment, _
                                           String.Empty, curCSVFeature, New List(Of PutTextItem), False)
                Else
                    ' Other strategies leave cmdLn Nothing. They match no branch of the Select
                    ' below, so that value is never read.
                    Schreibe_ProjektionAllerVWEdgePunkteInSollebene(cmd, curCSVFeature)
                End If
                ' Both lists are emptied so that the result feature is built only from the points
                ' of the second projection.
                listPointsProjected.Clear()
                ' Both lists are emptied for every generic strategy, including those outside the
                ' six names.
                aListFeatureHitsID.Clear()
                'Konstruktion der Projektionspunkte auf die Projektionsebene
                Select Case curCSVFeature.MST.StrategyName
                    ' Unlike the first loop, the points here are projected without the CAD-to-part
                    ' transform, onto the plane through the nominal center. Each refers to cmdLn
                    ' instead of cmdPt.
                    Case "TELRILIN_CD", "TELRILIN_GD", "TELRILIN_HD" 'Symetrische Stecke angefahren
                        For Each vwedgpts As Common.ProcessINSFile.VWLochmessung.clsVWEdgePoint In m_VW_PointsForFeatureMeasurement
                            ' The scratch list is cleared for each point, so each projected point
                            ' gets exactly two inputs.
                            aListSurfaceHitsID.Clear()
                            aListSurfaceHitsID.Add(vwedgpts.HitOnFeatureID)
                            aListSurfaceHitsID.Add(cmdLn.ID)
                            ' Points are projected onto the plane through m_FeatureCenter normal
                            ' to UnflippedSurfaceVector. Example with center (100, 50, 0) and
                            ' vector (0, 0, 1): hit (104, 50, -1) becomes (104, 50, 0).
                            Dim pl As Common.Math.WAI.Plane = New Common.Math.WAI.Plane(m_FeatureCenter, curCSVFeature.UnflippedSurfaceVector)
                            Dim pt As Common.Math.WAI.Point = Common.Math.WAI.Structures.Point3.ProjectPointToPlane(vwedgpts.HitOnFeature.Point, pl)
                            Dim cmdPtPrjctd As PCDLRN.Command = Schreibe_CONST_FEATURE_2(cmd, CType(512, PCDLRN.OBTYPE), pt, curCSVFeature.UnflippedSurfaceVector, aListSurfaceHitsID, _
                                                                curCSVFeature.ArmAssignment, _
                                                                String.Empty, curCSVFeature, New List(Of PutTextItem), False)
                            ' This overwrites the ID stored by the first loop. After the call,
                            ' each edge point refers to its second projected point.
                            vwedgpts.ProjectedPointsOnPlaneID = cmdPtPrjctd.ID
                            listPointsProjected.Add(cmdPtPrjctd.ID)
                        Next
                        ' Fitted only from the second set of projected IDs, because the list was
                        ' cleared before this loop.
                        Dim cmdResultCircle As PCDLRN.Command = Schreibe_CONST_FEATURE_2(cmd, CType(521, PCDLRN.OBTYPE), m_FeatureCenter, m_FeatureNormalVector, listPointsProjected, _
                                           curCSVFeature.ArmAssignment, _
                                           String.Empty, curCSVFeature, New List(Of PutTextItem), False)
                        ' The result circle carries the CSV feature name. The slot and square-slot
                        ' branches do the same.
                        cmdResultCircle.ID = curCSVFeature.CSVFeatureName
                    ' Same loop for the slot strategies. The result is a slot construction named
                    ' after the CSV feature.
                    Case "TELRILIN_DI", "TELRILIN_II"
                        For Each vwedgpts As Common.ProcessINSFile.VWLochmessung.clsVWEdgePoint In m_VW_PointsForFeatureMeasurement
                            aListSurfaceHitsID.Clear()
                            aListSurfaceHitsID.Add(vwedgpts.HitOnFeatureID)
                            aListSurfaceHitsID.Add(cmdLn.ID)
                            Dim pl As Common.Math.WAI.Plane = New Common.Math.WAI.Plane(m_FeatureCenter, curCSVFeature.UnflippedSurfaceVector)
                            Dim pt As Common.Math.WAI.Point = Common.Math.WAI.Structures.Point3.ProjectPointToPlane(vwedgpts.HitOnFeature.Point, pl)
                            Dim cmdPtPrjctd As PCDLRN.Command = Schreibe_CONST_FEATURE_2(cmd, CType(512, PCDLRN.OBTYPE), pt, curCSVFeature.UnflippedSurfaceVector, aListSurfaceHitsID, _
                                                                curCSVFeature.ArmAssignment, _
                                                                String.Empty, curCSVFeature, New List(Of PutTextItem), False)
                            vwedgpts.ProjectedPointsOnPlaneID = cmdPtPrjctd.ID
                            listPointsProjected.Add(cmdPtPrjctd.ID)
                        Next
                        Dim cmdResultSlot As PCDLRN.Command = Schreibe_CONST_FEATURE_2(cmd, CType(506, PCDLRN.OBTYPE), m_FeatureCenter, m_FeatureNormalVector, listPointsProjected, _
                                           curCSVFeature.ArmAssignment, _
                                           String.Empty, curCSVFeature, New List(Of PutTextItem), False)
                        cmdResultSlot.ID = curCSVFeature.CSVFeatureName
                    ' Same loop for TELRILIN_EI, ending in a square slot construction named after
                    ' the CSV feature.
                    Case "TELRILIN_EI"
                        For Each vwedgpts As Common.ProcessINSFile.VWLochmessung.clsVWEdgePoint In m_VW_PointsForFeatureMeasurement
                            aListSurfaceHitsID.Clear()
                            aListSurfaceHitsID.Add(vwedgpts.HitOnFeatureID)
                            aListSurfaceHitsID.Add(cmdLn.ID)
                            Dim pl As Common.Math.WAI.Plane = New Common.Math.WAI.Plane(m_FeatureCenter, curCSVFeature.UnflippedSurfaceVector)
                            Dim pt As Common.Math.WAI.Point = Common.Math.WAI.Structures.Point3.ProjectPointToPlane(vwedgpts.HitOnFeature.Point, pl)
                            Dim cmdPtPrjctd As PCDLRN.Command = Schreibe_CONST_FEATURE_2(cmd, CType(512, PCDLRN.OBTYPE), pt, curCSVFeature.UnflippedSurfaceVector, aListSurfaceHitsID, _
                                                                curCSVFeature.ArmAssignment, _
                                                                String.Empty, curCSVFeature, New List(Of PutTextItem), False)
                            vwedgpts.ProjectedPointsOnPlaneID = cmdPtPrjctd.ID
                            listPointsProjected.Add(cmdPtPrjctd.ID)
                        Next
                        Dim cmdResultSquareSlot As PCDLRN.Command = Schreibe_CONST_FEATURE_2(cmd, CType(590, PCDLRN.OBTYPE), m_FeatureCenter, m_FeatureNormalVector, listPointsProjected, _
                                           curCSVFeature.ArmAssignment, _
                                           String.Empty, curCSVFeature, New List(Of PutTextItem), False)
                        cmdResultSquareSlot.ID = curCSVFeature.CSVFeatureName
                End Select
                ' Reached by every generic type, also by strategies that wrote no result feature
                ' in the Select above. It uses the same output type value 2 as the typed branches.
                Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, curCSVFeature, Nothing, CType(2, PCDLRN.ENUM_DIM_OUTPUTTYPE), Nothing)
                curCSVFeature.StatusBarInfoTwo.Visibility = System.Windows.Visibility.Hidden
                ' ReportProgress passes -1 through unchanged as the percentage. The worker must
                ' have WorkerReportsProgress enabled, or this call throws
                ' InvalidOperationException.
                curCSVFeature.AsyncBackgroundWorker.ReportProgress(-1, curCSVFeature.StatusBarInfoTwo)
            Catch ex As Exception
                ' Any exception in the steps above lands here. Commands already inserted for this
                ' feature stay in the part program, and the function returns normally with False.
                ReturnValue = False
                ' Shown modally, with the caption built at the start of the method.
                System.Windows.MessageBox.Show(ex.Message, catchErrorMessage, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning)
            Finally
                ' Finally runs on every exit, including Exit Function and the Return True of the
                ' typed branches, so the progress bar is hidden even when the tail is skipped. On
                ' the generic path the hide and report just before are repeated here, so the
                ' receiver gets the hidden state twice.
                If Not curCSVFeature.StatusBarInfoTwo Is Nothing Then
                    curCSVFeature.StatusBarInfoTwo.Visibility = System.Windows.Visibility.Hidden
                    ' The worker read here is the one attached to the feature. If this call left
                    ' before attaching its own, that can be a worker from an earlier call.
                    curCSVFeature.AsyncBackgroundWorker.ReportProgress(-1, curCSVFeature.StatusBarInfoTwo)
                End If
            End Try
            ' ReturnValue is set to False when CAD access failed, no edge points were found,
            ' or an exception was caught. An exception is shown in a message box, and the
            ' function then returns False. The typed branches return True directly.
            Return ReturnValue
        End Function
    End Class
End Namespace
