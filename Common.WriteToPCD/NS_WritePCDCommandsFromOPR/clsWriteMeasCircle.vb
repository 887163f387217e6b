' Writes hole-measurement sequences into the PCDLRN part program. Each public entry point takes
' the command after which new commands go and sets prehit and retract for the measurement. It then
' inserts step comments, probe hits, constructed midpoints, offset alignments or an automatic
' circle assembled from raw hits, and afterwards puts prehit and retract back. Hole geometry comes
' from CSVFeature.Hitpattern.VWLochMessung, IDs come from GetNextID, and the probe arm comes from
' CSVFeature.ArmAssignment. Because cmd is passed ByRef throughout, a helper that reassigns it
' hands the caller the command it last positioned on. Exceptions are caught in every method and
' shown in a message box instead of being rethrown, and the method then returns whatever msg held
' at that point.
Imports System.Windows.Forms
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.WriteToPCD.WriteFeaturesToPP
Imports Common.PCDWrapper
Imports Common.WriteToPCD.WriteFeaturesToPP.GetID
Imports Common.Math.WAI
Imports PCDLRN
Imports Common.WriteToPCD.NS_WritePCDCommandsFromCSVFeature
Imports Common.ProcessINSFile
Imports Common.ProcessINSFile.VWLochmessung

Namespace NS_WritePCDCommandsFromOPR
    ''' <summary>
    ''' Contains functions to create the common nom-report elements of the measuring of circles from INS.lrn
    ''' </summary>
    Public Class clsWriteMeasCircle


#Region "Constructor"

        ''' <summary>
        ''' Stores the feature being written and the writer object whose helpers
        ''' (SchreibeVectorPoint, SchreibeVWAusrichtung) the measuring routines call later. Both
        ''' must be set before any measuring function runs, because those functions dereference
        ''' CSVFeature without a null check.
        ''' </summary>
        Public Sub New(ByVal curCSVFeature As ClsCSVFeature, ByVal curWritePCDCommandsFromCSVFeature As ClsWritePCDCommandsFromCSVFeature)

            Dim ProcedureName As String = String.Format("{0} - Sub New()", NameOf(clsWritePlane))
            Try
                _CSVFeature = curCSVFeature
                _WritePCDCommandsFromCSVFeature = curWritePCDCommandsFromCSVFeature
            Catch ex As Exception
                MessageBox.Show(ex.Message, ProcedureName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Sub

#End Region

#Region "properties"
        ''' <summary>
        ''' Backing field for CSVFeature. It is Protected, so derived classes can read the feature
        ''' directly without going through the property.
        ''' </summary>
        Protected _CSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature
        ''' <summary>
        ''' The feature whose hit pattern, vectors, arm assignment, ID counters and measured-element
        ''' dictionary feed every command this class writes.
        ''' </summary>
        Public Property CSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature
            Get
                Return _CSVFeature
            End Get
            Set(value As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature)
                _CSVFeature = value
            End Set
        End Property
        ''' <summary>
        ''' Backing field for WritePCDCommandsFromCSVFeature. It is Protected in the same way as
        ''' _CSVFeature.
        ''' </summary>
        Protected _WritePCDCommandsFromCSVFeature As Common.WriteToPCD.NS_WritePCDCommandsFromCSVFeature.ClsWritePCDCommandsFromCSVFeature
        ''' <summary>
        ''' Writer supplying the vector-point helper used by MessungMitEinzelPunkten and the
        ''' alignment helper used at the end of VorausrichtungMeasCirleGroß.
        ''' </summary>
        Public Property WritePCDCommandsFromCSVFeature As Common.WriteToPCD.NS_WritePCDCommandsFromCSVFeature.ClsWritePCDCommandsFromCSVFeature
            Get
                Return _WritePCDCommandsFromCSVFeature
            End Get
            Set(value As Common.WriteToPCD.NS_WritePCDCommandsFromCSVFeature.ClsWritePCDCommandsFromCSVFeature)
                _WritePCDCommandsFromCSVFeature = value
            End Set
        End Property

        ''' <summary>
        ''' Backing field for CurrentAlignment. It is written only by the two circle routines in
        ''' this class.
        ''' </summary>
        Private _CurrentAlignment As PCDLRN.AlignCmnd
        ''' <summary>
        ''' Holds the alignment command that was active at the insertion point when
        ''' VorausrichtungMeasCirleGroß or MeasCircleCA last started. Each call overwrites it.
        ''' </summary>
        Public Property CurrentAlignment() As PCDLRN.AlignCmnd
            Get
                Return _CurrentAlignment
            End Get
            Set(ByVal value As PCDLRN.AlignCmnd)
                _CurrentAlignment = value
            End Set
        End Property


#End Region

#Region "functions"

        ''' <summary>
        ''' Writes the final hole measurement as individual vector points, bracketed by the
        ''' prehit/retract reset and restore. Returns String.Empty, because MessungMitEinzelPunkten
        ''' never assigns its result.
        ''' </summary>
        Public Function MessungNachVW10126MitEinzelpunkten(ByRef cmd As PCDLRN.Command) As String
            Dim msg As String = String.Empty
            Try
                If cmd Is Nothing Then
                    msg = String.Empty
                    Exit Try
                End If
                ' Prehit and retract are changed before any hit is written, so every point
                ' inserted below is programmed with those settings.
                CSVFeature.Schreibe.PrehitRetract.ResetPrehitAndRetractToMaxValues(cmd)
                ' Both branches call MessungMitEinzelPunkten, so the diameter flag does not change
                ' the commands this method writes.
                If CSVFeature.IsDurchmesserGGZehn Then
                    msg = MessungMitEinzelPunkten(cmd)
                Else
                    msg = MessungMitEinzelPunkten(cmd)
                End If
                ' The restore runs on the cmd that the measurement left behind through ByRef, so
                ' the reset values end up after the inserted hits.
                CSVFeature.Schreibe.PrehitRetract.SetPrehitAndRetractToPreviousValues(cmd)
            Catch ex As Exception
                Dim ProcedureName As String = String.Format("{0} - {1}", NameOf(clsWriteLangloch), NameOf(MessungNachVW10126MitEinzelpunkten))
                MessageBox.Show(ex.Message, ProcedureName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
            Return msg
        End Function

        ''' <summary>
        ''' Final measurement as one automatic circle built from raw hits (MeasCircleCA). It returns
        ''' that circle's ID, or an empty string when cmd is Nothing.
        ''' </summary>
        Public Function MessungNachVW10126(ByRef cmd As PCDLRN.Command) As String
            Dim msg As String = String.Empty
            Dim ProcedureName As String = String.Format("{0} - {1}", NameOf(clsWriteMeasCircle), NameOf(MessungNachVW10126))
            Try
                If cmd Is Nothing Then
                    msg = String.Empty
                    Exit Try
                End If
                ' Same bracket as the other entry points: reset before the circle, restore after
                ' it.
                CSVFeature.Schreibe.PrehitRetract.ResetPrehitAndRetractToMaxValues(cmd)
                ' MeasCircleCA reassigns cmd to the second marker command it created, so the
                ' restore on the next line is placed after the circle block.
                msg = MeasCircleCA(cmd)
                CSVFeature.Schreibe.PrehitRetract.SetPrehitAndRetractToPreviousValues(cmd)
            Catch ex As Exception
                MessageBox.Show(ex.Message, ProcedureName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
            Return msg
        End Function

        ''' <summary>
        ''' Final measurement variant that probes four surface/edge hit pairs with
        ''' MessungKragenrundlochHK. The returned string stays empty, because that routine never
        ''' sets its result.
        ''' </summary>
        Public Function MessungNachVW10126HK(ByRef cmd As PCDLRN.Command) As String
            Dim msg As String = String.Empty
            Dim ProcedureName As String = String.Format("{0} - {1}", NameOf(clsWriteMeasCircle), NameOf(MessungNachVW10126HK))
            Try
                If cmd Is Nothing Then
                    msg = String.Empty
                    Exit Try
                End If
                CSVFeature.Schreibe.PrehitRetract.ResetPrehitAndRetractToMaxValues(cmd)
                ' The restore that follows uses whatever cmd the edge routine leaves behind after
                ' writing its moves, comments and hits.
                msg = MessungKragenrundlochHK(cmd)
                CSVFeature.Schreibe.PrehitRetract.SetPrehitAndRetractToPreviousValues(cmd)
            Catch ex As Exception
                MessageBox.Show(ex.Message, ProcedureName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
            Return msg
        End Function

        ''' <summary>
        ''' Pre-alignment for this hole variant. Holes flagged by IsDurchmesserGGZehn get a step-16
        ''' comment followed by the automatic search circle. All other holes get the four-point
        ''' sequence with symmetry points. The result is the circle ID or the second symmetry point
        ''' ID.
        ''' </summary>
        Public Function VorausrichtungNachVW10126HA(ByRef cmd As PCDLRN.Command) As String
            Dim msg As String = String.Empty
            Try
                'Ref: Dokument "Vorgehen_CMM-Automatelauf" (Seite 24)
                If cmd Is Nothing Then
                    msg = String.Empty
                    Exit Try
                End If
                CSVFeature.Schreibe.PrehitRetract.ResetPrehitAndRetractToMaxValues(cmd)
                ' The diameter flag decides between one automatic circle and the five-point
                ' construction (points 2 to 5 plus two midpoints).
                If CSVFeature.IsDurchmesserGGZehn Then
                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 16: Messung des Kragenrundloches als Kreis mit 3 Punkten bei einer Eintauchtiefe von", "0,5 mm vom Radienauslauf (in Eintauchrichtung)"}, CSVFeature, ENUM_SCHRITT.Schritt16)
                    msg = VorausrichtungMeasCirleGroß(cmd)
                Else
                    ' Vorausrichtung4PunkteRundlochKlein writes its own step comments 6 to 15, so
                    ' no comment is inserted in this branch.
                    msg = Vorausrichtung4PunkteRundlochKlein(cmd)
                End If
                CSVFeature.Schreibe.PrehitRetract.SetPrehitAndRetractToPreviousValues(cmd)
            Catch ex As Exception
                Dim ProcedureName As String = String.Format("{0} - {1}", NameOf(clsWriteLangloch), NameOf(VorausrichtungNachVW10126HA))
                MessageBox.Show(ex.Message, ProcedureName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
            Return msg
        End Function

        ''' <summary>
        ''' Pre-alignment variant that always uses the four-point sequence, whatever the diameter
        ''' flag. It returns the ID of the second symmetry point.
        ''' </summary>
        Public Function VorausrichtungNachVW10126HK(ByRef cmd As PCDLRN.Command) As String
            Dim msg As String = String.Empty
            Try
                If cmd Is Nothing Then
                    msg = String.Empty
                    Exit Try
                End If
                CSVFeature.Schreibe.PrehitRetract.ResetPrehitAndRetractToMaxValues(cmd)
                ' With no diameter check, a large hole of this kind is also aligned through points
                ' 2 to 5.
                msg = Vorausrichtung4PunkteRundlochKlein(cmd)
                CSVFeature.Schreibe.PrehitRetract.SetPrehitAndRetractToPreviousValues(cmd)
            Catch ex As Exception
                Dim ProcedureName As String = String.Format("{0} - {1}", NameOf(clsWriteLangloch), NameOf(VorausrichtungNachVW10126HA))
                MessageBox.Show(ex.Message, ProcedureName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
            Return msg
        End Function

        ''' <summary>
        ''' Same branching as VorausrichtungNachVW10126HA, but prehit and retract are handled
        ''' locally. The current values are read first, the maximum is written only when needed, and
        ''' each value is written back only if it was changed.
        ''' </summary>
        Public Function VorausrichtungNachVW10126(ByRef cmd As PCDLRN.Command) As String
            Dim msg As String = String.Empty
            Try
                If cmd Is Nothing Then
                    msg = String.Empty
                    Exit Try
                End If
                ' Read before any change, so the values restored later are the ones that were in
                ' force at the insertion point.
                Dim curPrehit As Double = GetCurrentPrehit(cmd)
                Dim curRetract As Double = GetCurrentRetract(cmd)
                ' Each helper reports whether it actually wrote a new distance. The flags decide
                ' below whether a restoring command is needed at all, so no redundant
                ' prehit/retract commands are inserted.
                Dim bPrehitChanged As Boolean = Schreibe_PrehitToItsMaximumPossibleValueIfNeeded(cmd, CSVFeature)
                Dim bRetractChanged As Boolean = Schreibe_RetractToItsMaximumPossibleValueIfNeeded(cmd, CSVFeature)
                'Ref: Dokument "Vorgehen_CMM-Automatelauf" (Seite 22)
                If CSVFeature.IsDurchmesserGGZehn Then
                    ' The step-16 text here names sheet-material depths, unlike the radius-run-out
                    ' wording used in the HA variant.
                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 16: Messung des Rundloches als Kreis mit 3 Punkten bei einer Eintauchtiefe von", "0,3 mm bei Stahl, 0,5 mm bei Aluminium "}, CSVFeature, ENUM_SCHRITT.Schritt16)
                    msg = VorausrichtungMeasCirleGroß(cmd)
                Else
                    msg = Vorausrichtung4PunkteRundlochKlein(cmd)
                End If
                ' Restoration uses the cmd that the measurement routine left behind through ByRef,
                ' so the old distances take effect after the inserted measurement.
                If bPrehitChanged Then
                    'Reset previous prehit
                    Schreibe_PrehitDistance(cmd, curPrehit, CSVFeature.ArmAssignment)
                End If
                If bRetractChanged Then
                    'Reset previous retract
                    Schreibe_RetractDistance(cmd, curRetract, CSVFeature.ArmAssignment)
                End If
            Catch ex As Exception
                Dim ProcedureName As String = String.Format("{0} - {1}", NameOf(clsWriteLangloch), NameOf(VorausrichtungNachVW10126))
                MessageBox.Show(ex.Message, ProcedureName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
            Return msg
        End Function


        ''' <summary>
        ''' Pre-alignment variant with the same diameter branching and reset/restore bracket as the
        ''' HA variant, differing only in the step-16 comment text.
        ''' </summary>
        Public Function VorausrichtungNachVW10126GA(ByRef cmd As PCDLRN.Command) As String
            Dim msg As String = String.Empty
            Try
                If cmd Is Nothing Then
                    msg = String.Empty
                    Exit Try
                End If
                CSVFeature.Schreibe.PrehitRetract.ResetPrehitAndRetractToMaxValues(cmd)
                ' True selects the automatic search circle. False selects the four-point
                ' construction with its own step comments.
                If CSVFeature.IsDurchmesserGGZehn Then
                    Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, New String() {"Schritt 16: Messung des N-Eckloches als Kreis mit 3 Punkten", "bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"}, CSVFeature, ENUM_SCHRITT.Schritt16)
                    msg = VorausrichtungMeasCirleGroß(cmd)
                Else
                    msg = Vorausrichtung4PunkteRundlochKlein(cmd)
                End If
                CSVFeature.Schreibe.PrehitRetract.SetPrehitAndRetractToPreviousValues(cmd)
            Catch ex As Exception
                Dim ProcedureName As String = String.Format("{0} - {1}", NameOf(clsWriteLangloch), NameOf(VorausrichtungNachVW10126GA))
                MessageBox.Show(ex.Message, ProcedureName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
            Return msg
        End Function

        ''' <summary>
        ''' Pre-alignment variant that always writes the four-point sequence inside the
        ''' reset/restore bracket, like the HK variant.
        ''' </summary>
        Public Function VorausrichtungNachVW10126GK(ByRef cmd As PCDLRN.Command) As String
            Dim msg As String = String.Empty
            Try
                If cmd Is Nothing Then
                    msg = String.Empty
                    Exit Try
                End If
                CSVFeature.Schreibe.PrehitRetract.ResetPrehitAndRetractToMaxValues(cmd)
                msg = Vorausrichtung4PunkteRundlochKlein(cmd)
                CSVFeature.Schreibe.PrehitRetract.SetPrehitAndRetractToPreviousValues(cmd)
            Catch ex As Exception
                Dim ProcedureName As String = String.Format("{0} - {1}", NameOf(clsWriteLangloch), NameOf(VorausrichtungNachVW10126GK))
                MessageBox.Show(ex.Message, ProcedureName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
            Return msg
        End Function

        ''' <summary>
        ''' Writes one vector point per hit at measuring depth. The hit list already accounts for a
        ''' flipped feature, so it is written as is and in list order. The result is String.Empty.
        ''' </summary>
        Private Function MessungMitEinzelPunkten(ByRef cmd As PCDLRN.Command) As String
            Dim ProcedureName As String = String.Format("{0} - {1}", NameOf(clsWriteLangloch), NameOf(MessungMitEinzelPunkten))
            Dim msg As String = String.Empty
            Try
                ' Every hit returned here is written, so the number of points equals the count of
                ' this collection. An empty collection writes nothing.
                Dim FinalHits As clsVWHits = CSVFeature.Hitpattern.VWLochMessung.GetFeatureHitsAtMeasureDepthFlipDependent
                ' VektorPunktLochmessung receives cmd ByRef, so any repositioning it does carries
                ' over to the next point in the loop.
                For Each curHit As clsVWHit In FinalHits
                    WritePCDCommandsFromCSVFeature.SchreibeVectorPoint.VektorPunktLochmessung(cmd, curHit)
                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, ProcedureName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Return msg
        End Function


        ''' <summary>
        ''' Builds the pre-alignment from four measured points, using the hit list in the order 0,
        ''' 2, 1, 3. After each point or symmetry point, it writes an offset alignment into that
        ''' point along the relevant plane axis. It returns the ID of symmetry point 2. The hit list
        ''' must hold at least four entries, because indices 0 to 3 are read.
        ''' </summary>
        Private Function Vorausrichtung4PunkteRundlochKlein(ByRef cmd As PCDLRN.Command) As String
            Dim ProcedureName As String = String.Format("{0} - {1}", NameOf(clsWriteLangloch), NameOf(Vorausrichtung4PunkteRundlochKlein))
            Dim msg As String = String.Empty
            Try
                ' These hits describe the best-position pattern and take the flip state into
                ' account. Indices 0 and 2 form the first opposite pair, and 1 and 3 form the
                ' second.
                Dim VWHits As clsVWHits = CSVFeature.Hitpattern.VWLochMessung.GetLageBestHitsFlipDependent
                ' The default step texts name penetration depths for steel and aluminium. Two hole
                ' types swap them for radius-run-out texts below.
                Dim SchritteKommentar2 As String() = {"Schritt 6: Messung Punkt 2 bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"}
                Dim SchritteKommentar3 As String() = {"Schritt 8: Messung Punkt 3 bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"}
                Dim SchritteKommentar4 As String() = {"Schritt 11: Messung Punkt 4 bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"}
                Dim SchritteKommentar5 As String() = {"Schritt 13: Messung Punkt 5 bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"}

                ' Only Radlochsonderform and Ovallochgueltig change the texts. Any other type
                ' keeps the defaults from above.
                Select Case CSVFeature.EnumVWMP
                    Case ENUM_VWMP.Radlochsonderform,
                       ENUM_VWMP.Ovallochgueltig
                        SchritteKommentar2 = {"Schritt 6: Messung Punkt 2 bei einer Eintauchtiefe von 0,5 mm vom Radienauslauf",
                                          "(entgegen Eintauchrichtung)"}
                        SchritteKommentar3 = {"Schritt 8: Messung Punkt 3 bei einer Eintauchtiefe von 0,5 mm vom Radienauslauf",
                                          "(entgegen Eintauchrichtung)"}
                        SchritteKommentar4 = {"Schritt 11: Messung Punkt 4 bei einer Eintauchtiefe von 0,5 mm vom Radienauslauf",
                                          "(entgegen Eintauchrichtung)"}
                        SchritteKommentar5 = {"Schritt 13: Messung Punkt 5 bei einer Eintauchtiefe von 0,5 mm vom Radienauslauf",
                                          "(entgegen Eintauchrichtung)"}
                    Case Else

                End Select

                ' The step comment is written before the point it describes, so it appears right
                ' above that point in the program.
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, SchritteKommentar2, CSVFeature, ENUM_SCHRITT.Schritt6)

                'Punkt 2 messen ( Punkt 1 wird in clsCreateReportCommandsFromCSV Schritte 0-5 bereits gemessen.)
                Dim VWHit2 As New Common.ProcessINSFile.VWLochmessung.clsVWHit
                ' Hit 0 is converted to local coordinates at cmd before the offset alignment for
                ' it exists. Its ID is drawn fresh from the point counter.
                VWHit2.VP = VWHits(0).VP.ToLocalCoordinates(cmd)
                VWHit2.ID = GetNextID(CSVFeature, ENUM_GETNEXTID_TYPE.POINT)
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, VWHit2.VP, CSVFeature.ArmAssignment, VWHit2.ID)

                'Ursprung verschieben in Punkt2
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 7: Verschiebung des aktuellen KS in den Istpunkt 2" &
                                                                       " in Richtung der relevanten Ebenenachse"}, CSVFeature, ENUM_SCHRITT.Schritt7)
                ' Moves the current coordinate system into point 2 in POINT_MODE, so point 3 is
                ' written after this shift.
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, CSVFeature, VWHit2, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.POINT_MODE)

                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, SchritteKommentar3, CSVFeature, ENUM_SCHRITT.Schritt8)
                'Punkt 3 messen
                Dim VWHit3 As New Common.ProcessINSFile.VWLochmessung.clsVWHit
                ' Point 3 takes hit index 2, the hit opposite hit 0, so points 2 and 3 span the
                ' first pair used for the midpoint.
                VWHit3.VP = VWHits(2).VP.ToLocalCoordinates(cmd)
                VWHit3.ID = GetNextID(CSVFeature, ENUM_GETNEXTID_TYPE.POINT)
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, VWHit3.VP, CSVFeature.ArmAssignment, VWHit3.ID)

                'Mittelpunkt 1 berechnen
                Dim vecMid As Common.Math.WAI.Point = ((0.5) * (VWHit2.VP.Point + VWHit3.VP.Point))
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 9: Erzeugung Symmetriepunkt 1 aus den Istpunkten 2 und 3"},
                                                       CSVFeature, ENUM_SCHRITT.Schritt9)
                Dim vecMidID As String = GetNextID(CSVFeature, ENUM_GETNEXTID_TYPE.POINT)
                ' The symmetry point is the average of the two local points. For example, point 2
                ' at (5, 0, -1) and point 3 at (-5, 0, -1) give (0, 0, -1). It is written as a
                ' constructed midpoint referencing both point IDs, with the feature's nominal
                ' vector in local coordinates.
                ClsSharedSchreibeFeature.CONST_MID_POINT(cmd, vecMid, CSVFeature.Vector.ToLocalCoordinates(cmd), VWHit2.ID, VWHit3.ID, vecMidID, CSVFeature.ArmAssignment)

                'Ursprung verschieben in Mittelpunkt 1
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 10: Verschiebung des aktuellen KS in den Symmetriepunkt 1" &
                                                       " in Richtung der relevanten Ebenenachse"},
                                       CSVFeature, ENUM_SCHRITT.Schritt10)
                ' The midpoint is wrapped as a hit that takes point 3's vector, so the offset
                ' alignment helper can treat it like a measured point.
                Dim vwHitMid1 As New Common.ProcessINSFile.VWLochmessung.clsVWHit(vecMid, VWHit3.VP.Vector, vecMidID)
                ' After this shift, points 4 and 5 are written relative to symmetry point 1.
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, CSVFeature, vwHitMid1, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.POINT_MODE)

                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, SchritteKommentar4, CSVFeature, ENUM_SCHRITT.Schritt11)
                'Punkt 4 messen
                Dim VWHit4 As New Common.ProcessINSFile.VWLochmessung.clsVWHit
                ' Point 4 takes hit index 1, and point 5 below takes index 3, forming the second
                ' opposite pair.
                VWHit4.VP = VWHits(1).VP.ToLocalCoordinates(cmd)
                VWHit4.ID = GetNextID(CSVFeature, ENUM_GETNEXTID_TYPE.POINT)
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, VWHit4.VP, CSVFeature.ArmAssignment, VWHit4.ID)

                'Ursprung verschieben in Punkt 4
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 12: Verschiebung des aktuellen KS in den Istpunkt 4" &
                                                       " in Richtung der relevanten Ebenenachse"},
                                       CSVFeature, ENUM_SCHRITT.Schritt12)
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, CSVFeature, VWHit4, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.POINT_MODE)

                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, SchritteKommentar5, CSVFeature, ENUM_SCHRITT.Schritt13)
                'Punkt 5 messen
                Dim VWHit5 As New Common.ProcessINSFile.VWLochmessung.clsVWHit
                ' Hit index 3 is the last entry read, which is why at least four hits are
                ' required.
                VWHit5.VP = VWHits(3).VP.ToLocalCoordinates(cmd)
                VWHit5.ID = GetNextID(CSVFeature, ENUM_GETNEXTID_TYPE.POINT)
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, VWHit5.VP, CSVFeature.ArmAssignment, VWHit5.ID)

                'Mittelpunkt 2 berechnen
                Dim vecMid2 As Common.Math.WAI.Point = ((0.5) * (VWHit4.VP.Point + VWHit5.VP.Point))
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 14: Erzeugung Symmetriepunkt 2 aus den Istpunkten 4 und 5"},
                                                       CSVFeature, ENUM_SCHRITT.Schritt14)
                Dim vecMidID2 As String = GetNextID(CSVFeature, ENUM_GETNEXTID_TYPE.POINT)
                ClsSharedSchreibeFeature.CONST_MID_POINT(cmd, vecMid2, CSVFeature.Vector.ToLocalCoordinates(cmd), VWHit4.ID, VWHit5.ID, vecMidID2, CSVFeature.ArmAssignment)

                'Ursprung verschieben in Mittelpunkt 2
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 15: Verschiebung des aktuellen KS in den Symmetriepunkt 2" &
                                                       " in Richtung der relevanten Ebenenachse"},
                                       CSVFeature, ENUM_SCHRITT.Schritt15)
                ' Same wrapping as for symmetry point 1, but with point 5's vector.
                Dim vwHitMid2 As New Common.ProcessINSFile.VWLochmessung.clsVWHit(vecMid2, VWHit5.VP.Vector, vecMidID2)
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, CSVFeature, vwHitMid2, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.POINT_MODE)

                ' Puts the insertion point back after cmd, so whatever the caller writes next,
                ' such as the prehit/retract restore, follows this block.
                cmd.Parent.InsertionPointAfter(cmd)

                ' The caller receives the ID of symmetry point 2, the origin of the last offset
                ' alignment written.
                msg = vecMidID2
            Catch ex As Exception
                MessageBox.Show(ex.Message, ProcedureName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Return msg
        End Function

        ''' <summary>
        ''' Writes an automatic circle search. It writes a generic plane in the hole's target
        ''' direction, then a command of type 202, then raw hits of type 104, then a command of type
        ''' 213, and finally the step-17 alignment onto the measured circle. The 202 command is
        ''' registered as "KreisSuchlauf1" in the feature's measured-element dictionary, and the new
        ''' circle ID is returned.
        ''' </summary>
        Private Function VorausrichtungMeasCirleGroß(ByRef cmd As PCDLRN.Command) As String
            Dim ProcedureName As String = String.Format("{0} - {1}", NameOf(clsWriteLangloch), NameOf(VorausrichtungMeasCirleGroß))
            Dim msg As String = String.Empty
            Try
                ' The public callers already guard against Nothing. The check is repeated here so
                ' that this routine also returns an empty string on its own.
                If cmd Is Nothing Then
                    msg = String.Empty
                    Exit Try
                End If
                'Get the real center of the measured hole
                Dim VWHits As clsVWHits = CSVFeature.Hitpattern.VWLochMessung.GetLageBestHitsFlipDependent

                ' The nominal center is taken from the hit collection's Center before anything is
                ' converted. It is turned into local coordinates on the next lines, using the
                ' original cmd.
                Dim vecCenter As Common.Math.WAI.Point = VWHits.Center
                ' The unflipped vector is used here, although the hits themselves are
                ' flip-dependent.
                Dim vec As Common.Math.WAI.Vektor3 = CSVFeature.UnflippedVector.ToLocalCoordinates(cmd)
                Dim vecCenter_Neu As Common.Math.WAI.Point = vecCenter.ToLocalCoordinates(cmd)

                Dim Parent As PCDLRN.Commands
                Parent = cmd.Parent
                Parent.InsertionPointAfter(cmd)
                ' Captured before the plane and circle are added, so it holds the alignment that
                ' was active at the original insertion point.
                CurrentAlignment = Parent.CurrentAlignment.AlignmentCommand

                '### Write the measuring circle ### '
                'Create a measuring plane (CA101u) for the automatic measuring of the measuring circle
                Dim planeID As String = String.Empty
                'Ref: Dokument "Vorgehen CMM-Automatelauf" Kap. 3.6.4,Kap. 3.6.5
                planeID = GetID.GetNextID(CSVFeature, ENUM_GETNEXTID_TYPE.PLANE)
                ' WriteGenericPlane returns the command it wrote, so cmd now points at the plane.
                ' planeID was reserved just before so the circle can reference it below.
                cmd = CSVFeature.LineInLochSollRichtung.ToLocalCoordinates(cmd).WriteGenericPlane(cmd, planeID) 'Ref: Verfahrensanweisung Lochmessung
                ' Added immediately after the plane. From here on, cmd alternates between newly
                ' added commands and commands looked up again by unique ID.
                cmd = Parent.Add(202, True)
                Parent.InsertionPointAfter(cmd)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True
                ' The unique ID (Hi/Lo) is recorded so the command can be found again later with
                ' FindByUniqueID. This still works after more commands have been inserted around
                ' it.
                Dim idGemessenesElementID As New Common.PCDWrapper.ClsUID(cmd)
                ' Registers this element so later steps can find it under the key
                ' "KreisSuchlauf1".
                CSVFeature.GemesseneElementeDictionary.Add("KreisSuchlauf1", idGemessenesElementID)

                'Create DFK command (DFK201u, DFK101v) for circle
                '  DFK Ebene messen (DFK201u)
                cmd = Parent.Add(213, True) 'DFK Element
                ' The 213 command goes directly after the 202 command. Hits added later are
                ' inserted between these two.
                Parent.InsertionPointAfter(cmd)
                cmd.Marked = True
                ' Its unique ID is kept so the insertion point can jump past it at the end, after
                ' all hits are in place.
                Dim idKreisSuchlauf1Dfk1 As New Common.PCDWrapper.ClsUID(cmd)
                ' Returns to the 202 command to configure it. The insertion point set next makes
                ' the first hit land right after it.
                cmd = Parent.FindByUniqueID(idGemessenesElementID.Hi, idGemessenesElementID.Lo)  'Ursprünglich aktuelles Makro 70_Cr_Measure_Circle1_Ebene_authomatic
                Parent.InsertionPointAfter(cmd)
                ' The toggle indices and values are passed exactly as the trailing notes label
                ' them. The PL3 field is filled with planeID through PutText below.
                cmd.SetToggleString(1, 39, 0) 'PL3


                cmd.SetToggleString(2, 40, 0) 'Auto
                cmd.SetToggleString(1, 51, 0) 'Minimum Anzahl Hits
                cmd.SetToggleString(1, 66, 0) '2D
                ' Links the circle to the plane written above by putting that plane's ID into the
                ' text field that the PL3 toggle refers to.
                cmd.PutText(planeID, 3, 0)
                cmd.ReDraw()


                ' The feature data is set on the 202 command while cmd still refers to it, before
                ' the loop reassigns cmd.
                Dim feat As PCDLrn.FeatCmd = cmd.FeatureCommand
                ' A point is built with CSVFeature.dVar1 in X and zero in Y and Z, and passed as
                ' data type 6 below.
                Dim popupPoint As New Common.Math.WAI.Point(CSVFeature.dVar1, 0, 0)
                ' The vector goes in as data type 1 and the center as type 0. All three are
                ' written against the alignment current at this insertion point.
                feat.PutData(vec.ToPCDPointData, 1, 100, 13, Parent.CurrentAlignment.ID, 0)
                feat.PutData(vecCenter_Neu.ToPCDPointData, 0, 100, 13, Parent.CurrentAlignment.ID, 0)
                feat.PutData(popupPoint.ToPCDPointData, 6, 100, 13, Parent.CurrentAlignment.ID, 0)

                'Kreis als DFK-Kreis (DFK101v)  (Kreis positionieren) ##
                feat.ID = GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.CIRCLE)
                ' The ID just assigned to the circle becomes the return value, whether or not the
                ' later steps succeed.
                msg = feat.ID

                ' Each iteration converts the hit relative to the current cmd, which is the 202
                ' command on the first pass and the previous hit afterwards. Hits end up in list
                ' order between the 202 and 213 commands.
                For Each VWHit As clsVWHit In VWHits
                    Dim vwHit_LocalCoordinates_Point As Common.Math.WAI.Point = VWHit.VP.Point.ToLocalCoordinates(cmd)
                    Dim vwHit_LocalCoordinates_Vector As Common.Math.WAI.Vektor3 = VWHit.VP.Vector.ToLocalCoordinates(cmd)

                    '### Write the rawhit ###
                    Parent.InsertionPointAfter(cmd)
                    ' Each raw hit is added after the previous one, so with three hits the order
                    ' is 202, hit 1, hit 2, hit 3, 213.
                    cmd = Parent.Add(104, True)
                    Parent.InsertionPointAfter(cmd)
                    cmd.Marked = True
                    Dim hitFeat As PCDLRN.FeatCmd = cmd.FeatureCommand
                    ' The vector is written as data type 1 and the point as type 0, the same
                    ' layout used for the circle itself.
                    hitFeat.PutData(vwHit_LocalCoordinates_Vector.ToPCDPointData, 1, 100, 13, Parent.CurrentAlignment.ID, 0)
                    hitFeat.PutData(vwHit_LocalCoordinates_Point.ToPCDPointData, 0, 100, 13, Parent.CurrentAlignment.ID, 0)
                    cmd.SetToggleString(1, 232, 0)
                    cmd.SetToggleString(2, 281, 0)
                Next

                ' NumHits is set to the size of the collection that was iterated, so it matches
                ' the number of 104 commands just inserted.
                feat.NumHits = VWHits.Count
                ' Looks up the 202 command again and redraws it once its hits and hit count are in
                ' place.
                cmd = Parent.FindByUniqueID(idGemessenesElementID.Hi, idGemessenesElementID.Lo)
                cmd.ReDraw()
                Parent.InsertionPointAfter(cmd)
                ' Moving the insertion point after the 213 command makes the step-17 comment and
                ' alignment follow the whole circle block. cmd keeps that command for the caller
                ' through ByRef.
                cmd = Parent.FindByUniqueID(idKreisSuchlauf1Dfk1.Hi, idKreisSuchlauf1Dfk1.Lo)
                Parent.InsertionPointAfter(cmd)

                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 17: Verschiebung des aktuellen KS in den Mittelpunkt des Istkreises 1",
                                                                       "in Richtung der beiden relevanten Ebenenachsen"}, CSVFeature, ENUM_SCHRITT.Schritt17)
                ' The helper writes the alignment that shifts the coordinate system into the
                ' center of the measured circle.
                WritePCDCommandsFromCSVFeature.SchreibeVWAusrichtung.AusrichtungMeasCircleSuchlauf1(cmd)

            Catch ex As Exception
                MessageBox.Show(ex.Message, ProcedureName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
            Return msg
        End Function

        ''' <summary>
        ''' Writes the final automatic circle at measuring depth. It follows the same command layout
        ''' as VorausrichtungMeasCirleGroß, but it writes no new plane and does not register the
        ''' element in the dictionary. Instead, the PL3 field refers to the plane stored under
        ''' "Istebene1", and the feature is evaluated after its hits are written. Returns the circle
        ''' ID.
        ''' </summary>
        Public Function MeasCircleCA(ByRef cmd As PCDLRN.Command) As String
            Dim msg As String = String.Empty
            Try
                If cmd Is Nothing Then
                    msg = String.Empty
                    Exit Try
                End If

                'Get the real center of the measured hole
                Dim VWHits As clsVWHits = CSVFeature.Hitpattern.VWLochMessung.GetFeatureHitsAtMeasureDepthFlipDependent
                ' Stays empty when no "Istebene1" entry exists or its command cannot be found. In
                ' that case an empty plane reference is written into the circle.
                Dim PlaneToRefer As String = String.Empty
                If CSVFeature.GemesseneElementeDictionary.ContainsKey("Istebene1") Then
                    Dim ActCommand As PCDLRN.Command = CSVFeature.GemesseneElementeDictionary("Istebene1").FindCommandFromUid
                    ' The stored unique ID is resolved to a live command, and that command's ID
                    ' text is what the circle references.
                    If ActCommand IsNot Nothing Then PlaneToRefer = ActCommand.ID
                End If

                ' Nominal center of the measuring-depth hits, converted to local coordinates
                ' relative to the original cmd on the next lines.
                Dim vecCenter As Common.Math.WAI.Point = VWHits.Center
                Dim vec As Common.Math.WAI.Vektor3 = CSVFeature.UnflippedVector.ToLocalCoordinates(cmd)
                Dim vecCenter_Neu As Common.Math.WAI.Point = vecCenter.ToLocalCoordinates(cmd)

                Dim Parent As PCDLRN.Commands
                Parent = cmd.Parent
                Parent.InsertionPointAfter(cmd)
                ' Overwrites CurrentAlignment with the alignment active at the original insertion
                ' point, just as the pre-alignment circle routine does.
                CurrentAlignment = Parent.CurrentAlignment.AlignmentCommand

                Dim AuswertePunktId As String = String.Empty

                '### Write the measuring circle ### '
                'Create a measuring plane (CA101u) for the automatic measuring of the measuring circle
                Dim tmpClsWritePCDCommandsFromCSVFeature As New ClsWritePCDCommandsFromCSVFeature(CSVFeature, CSVFeature.AsyncBackgroundWorker)
                ' Same command type as the pre-alignment circle. Its unique ID is kept so the
                ' feature can be found again once the hits are in.
                cmd = Parent.Add(202, True)
                Parent.InsertionPointAfter(cmd)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True
                Dim idGemessenesElementID As New Common.PCDWrapper.ClsUID(cmd)

                'DFK Punkt messen (DFK201u)
                cmd = Parent.Add(213, True) 'DFK Point Element
                ' Placed right after the 202 command. The raw hits are later inserted between the
                ' two.
                Parent.InsertionPointAfter(cmd)
                cmd.Marked = True
                Dim idKreisSuchlauf1Dfk1 As New Common.PCDWrapper.ClsUID(cmd)
                ' Returns to the 202 command to set toggles and data, and moves the insertion
                ' point so the first hit follows it directly.
                cmd = Parent.FindByUniqueID(idGemessenesElementID.Hi, idGemessenesElementID.Lo)  'Ursprünglich aktuelles Makro 70_Cr_Measure_Circle1_Ebene_authomatic
                Parent.InsertionPointAfter(cmd)
                cmd.SetToggleString(1, 39, 0) 'PL3
                cmd.SetToggleString(2, 40, 0) 'Auto
                cmd.SetToggleString(1, 51, 0) 'Minimum Anzahl Hits
                cmd.SetToggleString(1, 66, 0) '2D
                ' Writes the ID of the "Istebene1" command, not a freshly written plane, into the
                ' field used for the plane reference.
                cmd.PutText(PlaneToRefer, 3, 0)
                cmd.ReDraw()
                Dim ExpressionText As String = cmd.GetText(3, 0) 'PL3
                Dim feat As PCDLRN.FeatCmd
                feat = cmd.FeatureCommand
                Dim popupPoint As New Common.Math.WAI.Point(CSVFeature.dVar1, 0, 0)
                ' The vector, center and dVar1 point are written with data types 1, 0 and 6,
                ' matching the layout of the pre-alignment circle.
                feat.PutData(vec.ToPCDPointData, 1, 100, 13, Parent.CurrentAlignment.ID, 0)
                feat.PutData(vecCenter_Neu.ToPCDPointData, 0, 100, 13, Parent.CurrentAlignment.ID, 0)
                feat.PutData(popupPoint.ToPCDPointData, 6, 100, 13, Parent.CurrentAlignment.ID, 0)

                'Kreis als DFK-Kreis (DFK101v) ##
                feat.ID = GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.CIRCLE)
                ' The circle ID is reserved from the circle counter and returned to
                ' MessungNachVW10126.
                msg = feat.ID

                ' Each hit is converted relative to the current cmd and appended after the
                ' previous hit, keeping list order between the 202 and 213 commands.
                For Each VWHit As clsVWHit In VWHits
                    Dim vwHit_LocalCoordinates_Point As Common.Math.WAI.Point = VWHit.VP.Point.ToLocalCoordinates(cmd)
                    Dim vwHit_LocalCoordinates_Vector As Common.Math.WAI.Vektor3 = VWHit.VP.Vector.ToLocalCoordinates(cmd)

                    '### Write the rawhit ###
                    Parent.InsertionPointAfter(cmd)
                    ' Each raw hit gets the same data layout and toggle values as in the
                    ' pre-alignment loop.
                    cmd = Parent.Add(104, True) 'DFK Point Element
                    Parent.InsertionPointAfter(cmd)
                    cmd.Marked = True
                    Dim hitFeat As PCDLRN.FeatCmd = cmd.FeatureCommand
                    hitFeat.PutData(vwHit_LocalCoordinates_Vector.ToPCDPointData, 1, 100, 13, Parent.CurrentAlignment.ID, 0)
                    hitFeat.PutData(vwHit_LocalCoordinates_Point.ToPCDPointData, 0, 100, 13, Parent.CurrentAlignment.ID, 0)
                    cmd.SetToggleString(1, 232, 0)
                    cmd.SetToggleString(2, 281, 0)
                Next

                'Fill feature with hits
                cmd = Parent.FindByUniqueID(idGemessenesElementID.Hi, idGemessenesElementID.Lo)
                ' Evaluate runs on the feature object obtained before the loop, which is the 202
                ' command now looked up again, after all raw hits exist.
                feat.Evaluate(3)
                ' The hit count is set to the number of hits iterated, after evaluation, and the
                ' command is redrawn next.
                feat.NumHits = VWHits.Count
                cmd.ReDraw()

                Parent.InsertionPointAfter(cmd)
                ' Ends with cmd and the insertion point on the 213 command, so the caller's
                ' restore call lands after the whole circle block.
                cmd = Parent.FindByUniqueID(idKreisSuchlauf1Dfk1.Hi, idKreisSuchlauf1Dfk1.Lo)
                Parent.InsertionPointAfter(cmd)

            Catch ex As Exception
                Dim ProcedureName As String = String.Format("{0} - {1}", NameOf(clsWriteMeasCircle), NameOf(MeasCircleCA))
                MessageBox.Show(ex.Message, ProcedureName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
            Return msg
        End Function

        ''' <summary>
        ''' Probes four edge points. For each one it moves toward the surface, probes a surface
        ''' reference hit, offsets the coordinate system into it in all axes, moves back and probes
        ''' the matching hit in the hole. The steps are numbered 16 to 27, and the hits 6 to 13. It
        ''' returns String.Empty, because msg is never assigned.
        ''' </summary>
        Private Function MessungKragenrundlochHK(ByRef cmd As PCDLRN.Command) As String
            Dim ProcedureName As String = String.Format("{0} - {1}", NameOf(clsWriteRechteckloch), NameOf(MessungKragenrundlochHK))
            Dim msg As String = String.Empty
            Try
                ' Step texts are prepared as arrays here. Step 21 is written with an inline text
                ' further down instead of its prepared array.
                Dim SchritteKommentar16 As String() = {"Schritt 16: Messung des ersten Flächenreferenzpunktes im Abstand von 2 mm vom",
                                                                                     "Radienauslauf der Lochung"}
                Dim SchritteKommentar17 As String() = {"Schritt 17: Verschiebung des aktuellen KS in den Istpunkt 6"}
                Dim SchritteKommentar18 As String() = {"Schritt 18: Messung des ersten Beschnittpunktes in der Lochung",
                                                                                     "bei einer Eintauchtiefe von ca. 0,5 mm vom Radienauslauf (in Eintauchrichtung)"}
                Dim SchritteKommentar19 As String() = {"Schritt 19: Messung des zweiten Flächenreferenzpunktes im Abstand von 2 mm vom",
                                                                                     "Radienauslauf der Lochung"}
                Dim SchritteKommentar20 As String() = {"Schritt 20: Verschiebung des aktuellen KS in den Istpunkt 8"}
                Dim SchritteKommentar21 As String() = {"Schritt 21: Messung des zweiten Beschnittpunktes in der Lochung",
                                                                                     "bei einer Eintauchtiefe von ca. 0,5 mm vom Radienauslauf (in Eintauchrichtung)"}
                Dim SchritteKommentar22 As String() = {"Schritt 22: Messung des dritten Flächenreferenzpunktes im Abstand von 2 mm vom",
                                                                                     "Radienauslauf der Lochung"}
                Dim SchritteKommentar23 As String() = {"Schritt 23: Verschiebung des aktuellen KS in den Istpunkt 10"}
                Dim SchritteKommentar24 As String() = {"Schritt 24: Messung des dritten Beschnittpunktes in der Lochung",
                                                                                     "bei einer Eintauchtiefe von ca. 0,5 mm vom Radienauslauf (in Eintauchrichtung)"}
                Dim SchritteKommentar25 As String() = {"Schritt 25: Messung des vierten Flächenreferenzpunktes im Abstand von 2 mm vom",
                                                                                     "Radienauslauf der Lochung"}
                Dim SchritteKommentar26 As String() = {"Schritt 26: Verschiebung des aktuellen KS in den Istpunkt 12"}
                Dim SchritteKommentar27 As String() = {"Schritt 27: Messung des vierten Beschnittpunktes in der Lochung",
                                                                                     "bei einer Eintauchtiefe von ca. 0,5 mm vom Radienauslauf (in Eintauchrichtung)"}

                ' The edge points are taken flip-dependent and copied into a list. Indices 0 to 3
                ' are read, so at least four entries are required.
                Dim VWEdgePoints As List(Of clsVWEdgePoint) = CSVFeature.Hitpattern.VWLochMessung.GetVWEdgePointsFlipDependent.ToList
                ' Edge points 1 and 3 are noted as reaching to the radius in the vertical
                ' direction, and points 2 and 4 as lying on the radius.
                Dim VWEdgePoint1 As clsVWEdgePoint = VWEdgePoints.Item(0) 'Hit bis zum Radius und in vertikaler Richtung
                Dim VWEdgePoint2 As clsVWEdgePoint = VWEdgePoints.Item(1) 'Hit auf dem Radius
                Dim VWEdgePoint3 As clsVWEdgePoint = VWEdgePoints.Item(2) 'Hit bis zum Radius und in vertikaler Richtung
                Dim VWEdgePoint4 As clsVWEdgePoint = VWEdgePoints.Item(3) 'Hit auf dem Radius

                '### Move to the first edge ###
                VWEdgePoint1.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                ' The approach first moves to the point between surface and feature hit, then to
                ' MoveToMeasureSurfaceHit if one is set. If it is Nothing, that move is skipped.
                If VWEdgePoint1.MoveToMeasureSurfaceHit IsNot Nothing Then CType(VWEdgePoint1.MoveToMeasureSurfaceHit,Common.Math.WAI.Point).ToLocalCoordinates(cmd).WriteMoveCommand(cmd)

                '### Measure first point on the surface of the hole ### (Schritt 16)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, SchritteKommentar16, CSVFeature, ENUM_SCHRITT.Schritt16)
                ' The surface hit is converted to local coordinates at this moment and keeps the
                ' edge point's own surface-hit ID when it has one.
                Dim VWHit6 As New clsVWHit(VWEdgePoint1.HitOnSurface.ToLocalCoordinates(cmd), VWEdgePoint1.HitOnSurfaceID)
                ' A null or empty ID falls back to a new point ID from the counter, so every
                ' written hit has an identifier.
                If String.IsNullOrEmpty(VWHit6.ID) Then VWHit6.ID = GetNextID(CSVFeature, ENUM_GETNEXTID_TYPE.POINT)
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, VWHit6.VP, CSVFeature.ArmAssignment, VWHit6.ID)

                'Shift coordinate system to first edge point which has been measured ### (Schritt 17)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, SchritteKommentar17, CSVFeature, ENUM_SCHRITT.Schritt17)
                ' ALL_AXIS_MODE moves the origin into this surface hit in all axes, unlike the
                ' POINT_MODE offsets of the four-point pre-alignment.
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, CSVFeature, VWHit6, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.ALL_AXIS_MODE)

                '### Measure second point on the edge of the hole ### (Schritt 18)
                If VWEdgePoint1.MoveToMeasureSurfaceHit IsNot Nothing Then CType(VWEdgePoint1.MoveToMeasureSurfaceHit,Common.Math.WAI.Point).ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                ' The moves are repeated in reverse order (surface move first, then the
                ' intermediate point) to lead the probe back before the hole hit.
                VWEdgePoint1.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, SchritteKommentar18, CSVFeature, ENUM_SCHRITT.Schritt18)
                ' The hole hit is converted only after the offset above has been written, so it is
                ' created in the coordinate system shifted into the surface hit.
                Dim VWHit7 As New clsVWHit(VWEdgePoint1.HitOnFeature.ToLocalCoordinates(cmd), VWEdgePoint1.HitOnFeatureID)
                If String.IsNullOrEmpty(VWHit7.ID) Then VWHit7.ID = GetNextID(CSVFeature, ENUM_GETNEXTID_TYPE.POINT)
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, VWHit7.VP, CSVFeature.ArmAssignment, VWHit7.ID)

                '### Move to the next edge ###
                VWEdgePoint2.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                ' Edge point 2 is approached in the same two-move order, again with the optional
                ' surface move.
                If VWEdgePoint2.MoveToMeasureSurfaceHit IsNot Nothing Then CType(VWEdgePoint2.MoveToMeasureSurfaceHit,Common.Math.WAI.Point).ToLocalCoordinates(cmd).WriteMoveCommand(cmd)

                '### Measure first point on the surface of the hole ### (Schritt 19)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, SchritteKommentar19, CSVFeature, ENUM_SCHRITT.Schritt19)
                ' Hit 8 is the surface reference that the step-20 offset shifts into.
                Dim VWHit8 As New clsVWHit(VWEdgePoint2.HitOnSurface.ToLocalCoordinates(cmd), VWEdgePoint2.HitOnSurfaceID)
                If String.IsNullOrEmpty(VWHit8.ID) Then VWHit8.ID = GetNextID(CSVFeature, ENUM_GETNEXTID_TYPE.POINT)
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, VWHit8.VP, CSVFeature.ArmAssignment, VWHit8.ID)

                'Shift coordinate system to edge point which has been measured
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, SchritteKommentar20, CSVFeature, ENUM_SCHRITT.Schritt20)
                ' Every edge pair resets the origin to its own surface hit, so each hole hit is
                ' relative to the surface point just measured.
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, CSVFeature, VWHit8, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.ALL_AXIS_MODE)

                '### Measure second point on the edge of the hole ###
                If VWEdgePoint2.MoveToMeasureSurfaceHit IsNot Nothing Then CType(VWEdgePoint2.MoveToMeasureSurfaceHit,Common.Math.WAI.Point).ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                VWEdgePoint2.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                ' This step comment is passed inline instead of using SchritteKommentar21.
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Schritt 21: Messung des zweiten Punktes in der Lochung,",
                                                                       "bei einer Eintauchtiefe von ca. 0,5 mm vom Radienauslauf (in Eintauchrichtung"}, CSVFeature, ENUM_SCHRITT.Schritt21)
                Dim VWHit9 As New clsVWHit(VWEdgePoint2.HitOnFeature.ToLocalCoordinates(cmd), VWEdgePoint2.HitOnFeatureID)
                If String.IsNullOrEmpty(VWHit9.ID) Then VWHit9.ID = GetNextID(CSVFeature, ENUM_GETNEXTID_TYPE.POINT)
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, VWHit9.VP, CSVFeature.ArmAssignment, VWHit9.ID)

                '### Move to the next edge ###
                VWEdgePoint3.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                ' Edge point 3 repeats the pattern: approach, surface hit 10, offset, return
                ' moves, hole hit 11.
                If VWEdgePoint3.MoveToMeasureSurfaceHit IsNot Nothing Then CType(VWEdgePoint3.MoveToMeasureSurfaceHit,Common.Math.WAI.Point).ToLocalCoordinates(cmd).WriteMoveCommand(cmd)

                '### Measure first point on the surface of the hole ### (Schritt 22)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, SchritteKommentar22, CSVFeature, ENUM_SCHRITT.Schritt22)
                ' If the edge point supplies no surface-hit ID, a new point ID is drawn here.
                Dim VWHit10 As New clsVWHit(VWEdgePoint3.HitOnSurface.ToLocalCoordinates(cmd), VWEdgePoint3.HitOnSurfaceID)
                If String.IsNullOrEmpty(VWHit10.ID) Then VWHit10.ID = GetNextID(CSVFeature, ENUM_GETNEXTID_TYPE.POINT)
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, VWHit10.VP, CSVFeature.ArmAssignment, VWHit10.ID)

                'Shift coordinate system to edge point which has been measured ### (Schritt 23)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, SchritteKommentar23, CSVFeature, ENUM_SCHRITT.Schritt23)
                ' The offset into hit 10 applies to everything written after it, until the next
                ' offset.
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, CSVFeature, VWHit10, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.ALL_AXIS_MODE)

                '### Measure second point on the edge of the hole ### (Schritt 24)
                If VWEdgePoint3.MoveToMeasureSurfaceHit IsNot Nothing Then CType(VWEdgePoint3.MoveToMeasureSurfaceHit,Common.Math.WAI.Point).ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                VWEdgePoint3.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, SchritteKommentar24, CSVFeature, ENUM_SCHRITT.Schritt24)
                Dim VWHit11 As New clsVWHit(VWEdgePoint3.HitOnFeature.ToLocalCoordinates(cmd), VWEdgePoint3.HitOnFeatureID)
                If String.IsNullOrEmpty(VWHit11.ID) Then VWHit11.ID = GetNextID(CSVFeature, ENUM_GETNEXTID_TYPE.POINT)
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, VWHit11.VP, CSVFeature.ArmAssignment, VWHit11.ID)

                '### Move to the next edge ### (Schritt 25)
                VWEdgePoint4.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                ' Last edge point: approach, surface hit 12, offset, return moves, hole hit 13.
                If VWEdgePoint4.MoveToMeasureSurfaceHit IsNot Nothing Then CType(VWEdgePoint4.MoveToMeasureSurfaceHit, Common.Math.WAI.Point).ToLocalCoordinates(cmd).WriteMoveCommand(cmd)

                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, SchritteKommentar25, CSVFeature, ENUM_SCHRITT.Schritt25)
                ' The surface hit keeps the ID supplied by the edge point when one is present.
                Dim VWHit12 As New clsVWHit(VWEdgePoint4.HitOnSurface.ToLocalCoordinates(cmd), VWEdgePoint4.HitOnSurfaceID)
                If String.IsNullOrEmpty(VWHit12.ID) Then VWHit12.ID = GetNextID(CSVFeature, ENUM_GETNEXTID_TYPE.POINT)
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, VWHit12.VP, CSVFeature.ArmAssignment, VWHit12.ID)

                'Shift coordinate system to edge point which has been measured ### Schritt 26
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, SchritteKommentar26, CSVFeature, ENUM_SCHRITT.Schritt26)
                ' After this offset, the coordinate system stays at hit 12 for the commands the
                ' caller writes next.
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, CSVFeature, VWHit12, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.ALL_AXIS_MODE)

                '### Measure second point on the edge of the hole ###
                If VWEdgePoint4.MoveToMeasureSurfaceHit IsNot Nothing Then CType(VWEdgePoint4.MoveToMeasureSurfaceHit, Common.Math.WAI.Point).ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                ' The same reverse move order is used before the final hole hit.
                VWEdgePoint4.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)

                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, SchritteKommentar27, CSVFeature, ENUM_SCHRITT.Schritt27)
                ' Hit 13 is the last command this routine writes. No insertion point is reset
                ' afterwards.
                Dim VWHit13 As New clsVWHit(VWEdgePoint4.HitOnFeature.ToLocalCoordinates(cmd), VWEdgePoint4.HitOnFeatureID)
                If String.IsNullOrEmpty(VWHit13.ID) Then VWHit13.ID = GetNextID(CSVFeature, ENUM_GETNEXTID_TYPE.POINT)
                ClsSharedSchreibeFeature.ContactVectorPoint(cmd, VWHit13.VP, CSVFeature.ArmAssignment, VWHit13.ID)

            Catch ex As Exception
                MessageBox.Show(ex.Message, ProcedureName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Return msg
        End Function

        ''' <summary>
        ''' Maps an axis type to a toggle index by adding four. Values 0 to 5 give 4 to 9, for
        ''' example 2 gives 6. Any other value leaves the initial 0.
        ''' </summary>
        Private Function GetToggleIndexFromAxisType(ByVal _AxisType As PCDLRN.ENUM_AXIS_TYPE) As Integer
            Dim toggleIndex As Integer = 0
            Try
                ' The cases compare the enum's underlying numbers directly, so the mapping depends
                ' on those numeric values and not on the member names.
                Select Case _AxisType
                    Case 0
                        toggleIndex = 4
                    Case 1
                        toggleIndex = 5
                    Case 2
                        toggleIndex = 6
                    Case 3
                        toggleIndex = 7
                    Case 4
                        toggleIndex = 8
                    Case 5
                        toggleIndex = 9
                    Case Else

                End Select
            Catch ex As Exception
                MessageBox.Show(ex.Message, "GetToggleIndexFromAxisType", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            ' Returns 0 for unmatched input, and also when the catch block has shown a message.
            Return toggleIndex
        End Function

#End Region

    End Class
End Namespace
