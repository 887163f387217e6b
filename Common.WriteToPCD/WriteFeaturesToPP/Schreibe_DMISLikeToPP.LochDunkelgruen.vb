' Writes hole-measurement commands into a PC-DMIS part program through its automation Command API.
' The first function walks a feature's hit list. Depending on the measurement type, it writes each
' hit either through a writer object or as an auto vector point at its CAD-to-part transformed
' position. It raises prehit and retract temporarily and writes the original values back
' afterwards. The second function builds one auto circle command by filling numbered text and
' toggle fields, moves the insertion point behind it and returns its ID. Both functions share
' module state (ConstClassName, F, m_CadToPartDMISMatrix, m_AddedFeatures) and report any
' exception in a warning message box instead of rethrowing it.
Imports Common.ProcessThePPCommands.ProcessThePPCommands
Imports Common.ProcessFeatureErrorsDMIS
Imports Common.BasisKlassen
Imports Common.Math
Imports PCDLRN
Imports Common.VectorMath.Vector3D
Imports Common.ProcessINSFile
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.ProcessINSFile.VWLochmessung
Imports Common.ProcessINSFile.VWEckenmessung
Imports Common.ProcessINSFile.VWFeatureMessung
Imports Common.ProcessINSFile.VWAussenKreismessung
Imports Common.ProcessINSFile.VWGlattekante
Imports Common.ProcessINSFile.VWKanaemessung
Imports Common.ProcessINSFile.VWKreismessung
Imports Common.ProcessINSFile.VWLadeflaecheKreisVonAussenmessen
Imports Common.ProcessINSFile.VWLadeflaecheKreisVonInnenmessen
Imports Common.ProcessINSFile.VWLadeflaecheLochVonInnenmessen
Imports Common.ProcessINSFile.VWLadeflaechePlatteMessung
Imports Common.ProcessINSFile.VWLanglochmessung
Imports Common.ProcessINSFile.VWNutmessung
Imports Common.ProcessINSFile.VWEindrueckungVorschubachseAussenmessen
Imports Common.ProcessINSFile.VWSchweissfase
Imports Common.ProcessINSFile.VWSchlitzmessung
Imports Common.ProcessINSFile.VWVerdeckteKoordinaten
Imports Common.EllaVel
Imports Common.ProcessINSFile.VWStatistics
Imports Common.SerializableCommentClasses
Imports System.Math


Namespace WriteFeaturesToPP
Partial Public Module Schreibe_DMISLikeToPP

    ' ***********************************************************************************************************
    ' * Funktion        : Function Schreibe_FeatureMessungLochDunkelgruen_DMISLike  
    ' *
    ' * Beschreibung    : Funktion schreibt die Lochmessung mittels Perimeter
    ' * 
    ' ***********************************************************************************************************
    Public Function Schreibe_FeatureMessungLochDunkelgruen_DMISLike(ByRef cmd As Command,
                                           ByRef curCSVFeature As ClsCSVFeature) _
                                           As List(Of Common.ProcessINSFile.VWLochmessung.clsVWEdgePoint)

        ' Used only as the caption of the warning box in the Catch block, so an error message
        ' names the function that failed.
        Dim strFunctionName As String = String.Format(Globalization.CultureInfo.CurrentCulture, "{0} - {1}", ConstClassName,
                                                      "Schreibe_FeatureMessungLochDunkelgruen_DMISLike")

        Dim gelochtMessungList As New List(Of Common.ProcessINSFile.VWLochmessung.clsVWEdgePoint)

        Try
            ' The parent command collection is needed to reach the current alignment and its
            ' CAD-to-part matrix.
            Dim aCommands As Commands = cmd.Parent

            ' Perimeter holes get the Schritt 21 comment once up front. The VDA variant writes
            ' nothing here because it gets one step comment per hit inside the loop. Every other
            ' type gets a generic command-sequence comment with the feature name.
            Select Case curCSVFeature.EnumVWMP
                Case ENUM_VWMP.SX_VWMP_PERIMETER_HOLE
                    Schreibe_KommentarNoReport(cmd, {"Schritt 21: Messung von 4 Punkten in der Lochung bei einer Eintauchtiefe von",
                                                    "0,3 mm bei Stahl, 0,5 mm bei Aluminium "}, curCSVFeature, ENUM_SCHRITT.Schritt21)
                Case ENUM_VWMP.SX_VWMP_PERIMETER_HOLE_VDA
                Case Else
                    Schreibe_KommentarNoReport(cmd, "$$ BEFEHLSFOLGE FUER LOCHMESSUNG " & curCSVFeature.CSVFeatureName, curCSVFeature.ArmAssignment)
            End Select

            ' The current prehit and retract are read before the calls below can raise them. These
            ' saved values are what gets written back after the loop.
            Dim dPrehitDist As Double = GetCurrentPrehit(cmd)
            Dim dRetractDist As Double = GetCurrentRetract(cmd)

            Dim aAlignmentCommand As AlignCmnd = Nothing
            Dim aCadToPartMatrix As DmisMatrix = Nothing

            ' Read unconditionally because both the TELRILIN strategies and the perimeter types
            ' take their matrix from this alignment command.
            aAlignmentCommand = aCommands.CurrentAlignment.AlignmentCommand

            ' Strategies TELRILIN_HB and TELRILIN_IH use the CAD-to-part matrix of the current alignment.
            ' All other strategies use the module-wide m_CadToPartDMISMatrix.
            Select Case curCSVFeature.GetMessStrategyName
                Case "TELRILIN_HB", "TELRILIN_IH"
                    aCadToPartMatrix = aAlignmentCommand.CadToPartMatrix
                Case Else
                    aCadToPartMatrix = m_CadToPartDMISMatrix
            End Select

            ' This override wins over the strategy choice above. For example, a perimeter hole
            ' whose strategy is not TELRILIN_HB or TELRILIN_IH first gets m_CadToPartDMISMatrix,
            ' then is switched to the alignment matrix here.
            Select Case curCSVFeature.EnumVWMP
                Case ENUM_VWMP.SX_VWMP_PERIMETER_HOLE, ENUM_VWMP.SX_VWMP_PERIMETER_HOLE_VDA
                    aCadToPartMatrix = aAlignmentCommand.CadToPartMatrix
            End Select

            ' Each call reports whether it actually changed the setting. Only a True result
            ' triggers the restore after the loop, so an unchanged setting is never rewritten.
            Dim bPrehitPosModified As Boolean = Schreibe_PrehitToItsMaximumPossibleValueIfNeeded(cmd, curCSVFeature)
            Dim bRetractPosModified As Boolean = Schreibe_RetractToItsMaximumPossibleValueIfNeeded(cmd, curCSVFeature)

            ' The writer object is built once per feature and reused for every hit written through
            ' SchreibeVectorPoint.
            Dim writePCDCommand As New NS_WritePCDCommandsFromCSVFeature.ClsWritePCDCommandsFromCSVFeature(curCSVFeature, curCSVFeature.AsyncBackgroundWorker)


            ' By default the full hit list is used. Perimeter types replace it with the subset
            ' returned at measure depth, which depends on the flip state.
            Dim listFeatureHits As List(Of Common.ProcessINSFile.VWLochmessung.clsVWHit) = curCSVFeature.Hitpattern.VWLochMessung.FeatHits
            ' bei Langlochmessung eine reduzierte Punktemenge nehmen
            Select Case curCSVFeature.EnumVWMP
                Case ENUM_VWMP.SX_VWMP_PERIMETER_HOLE, ENUM_VWMP.SX_VWMP_PERIMETER_HOLE_VDA
                    listFeatureHits = curCSVFeature.Hitpattern.VWLochMessung.GetFeatureHitsAtMeasureDepthFlipDependent
            End Select

            ' Per hit, the step runs: transform the point, write the type-specific command, then
            ' record the unique ID of cmd in m_AddedFeatures.
            For Each aClsHit As Common.ProcessINSFile.VWLochmessung.clsVWHit In listFeatureHits

                ' The transformed point is computed for every hit, but only the generic branch
                ' uses it. The perimeter branches hand the untransformed hit to the writer.
                Dim vektPunktLochmessung As New Common.Math.WAI.VectorPoint
                ' ==================================================================================================================
                ' 04.07.2019: Referenzsystem beim Vektoren schreiben entscheidet über das Drehverhalten der Taster
                ' bei Langlochmessung CAD->Teil nehmen sonst teilebezogen

                '' Transformation CAD -> Teil (bzw. 0-Lage)
                vektPunktLochmessung = Transform_VectorPointForward_CADToPart(aCadToPartMatrix,
                                                                                        aClsHit.VP)

                Select Case curCSVFeature.EnumVWMP

                    Case ENUM_VWMP.SX_VWMP_PERIMETER_HOLE_VDA
                        ' ==================================================================================================================
                        ' Langlochmessung
                        Select Case listFeatureHits.IndexOf(aClsHit)
                            Case 0
                                Schreibe_KommentarNoReport(cmd, {"Schritt 29: Messung des ersten Beschnittpunktes in der Lochung im ersten Halbkreis des Langloches",
                                                                "mit einem Winkel von 20 Grad bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"}, curCSVFeature, ENUM_SCHRITT.Schritt29)
                            Case 1
                                Schreibe_KommentarNoReport(cmd, {"Schritt 30: Messung des zweiten Beschnittpunktes in der Lochung im ersten Halbkreis des Langloches",
                                                                "mit einem Winkel von 90 Grad bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"}, curCSVFeature, ENUM_SCHRITT.Schritt30)
                            Case 2
                                Schreibe_KommentarNoReport(cmd, {"Schritt 31: Messung des dritten Beschnittpunktes in der Lochung im ersten Halbkreis des Langloches",
                                                                 "mit einem Winkel von 160 Grad bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"}, curCSVFeature, ENUM_SCHRITT.Schritt31)
                            Case 3
                                Schreibe_KommentarNoReport(cmd, {"Schritt 32: Messung des vierten Beschnittpunktes in der Lochung im zweiten Halbkreis des Langloches",
                                                                "mit einem Winkel von 20 Grad bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"}, curCSVFeature, ENUM_SCHRITT.Schritt32)
                            Case 4
                                Schreibe_KommentarNoReport(cmd, {"Schritt 33: Messung des fünften Beschnittpunktes in der Lochung im zweiten Halbkreis des Langloches",
                                                                "mit einem Winkel von 90 Grad bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"}, curCSVFeature, ENUM_SCHRITT.Schritt33)

                            Case 5
                                Schreibe_KommentarNoReport(cmd, {"Schritt 34: Messung des sechsten Beschnittpunktes in der Lochung im zweiten Halbkreis des Langloches ",
                                                                "mit einem Winkel von 160 Grad bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"}, curCSVFeature, ENUM_SCHRITT.Schritt34)
                        End Select

                        ' The hit object itself is passed, not the transformed point, so the
                        ' writer works from the hit's own data.
                        writePCDCommand.SchreibeVectorPoint.VektorPunktLochmessung(cmd, aClsHit)

                    Case ENUM_VWMP.SX_VWMP_PERIMETER_HOLE

                        writePCDCommand.SchreibeVectorPoint.VektorPunktLochmessung(cmd, aClsHit)

                    Case Else
                        ' Writes an auto vector point at the transformed coordinates in the
                        ' current alignment. The returned ID is stored on the hit, so the caller's
                        ' hit objects carry the PC-DMIS feature ID afterwards.
                        aClsHit.ID = Schreibe_AutoVectorFeature(curCSVFeature, cmd, vektPunktLochmessung.Point.X, vektPunktLochmessung.Point.Y, vektPunktLochmessung.Point.Z, vektPunktLochmessung.Vector.I, vektPunktLochmessung.Vector.J, vektPunktLochmessung.Vector.K, "<Current Alignment>", Nothing)

                End Select

                ' ==================================================================================================================
                Dim gelochtComment As New oCmdUid()
                ' The unique ID is taken from whatever command cmd refers to after the hit was
                ' written. One entry is added to m_AddedFeatures per hit.
                cmd.GetUniqueID(gelochtComment.Hi, gelochtComment.Lo)
                m_AddedFeatures.Add(gelochtComment)
            Next aClsHit
            ' ==================================================================================================================

            If bPrehitPosModified = True Then
                ' Writes back the value saved before the loop, restoring the original prehit for
                ' the commands that follow.
                Schreibe_PrehitDistance(cmd, dPrehitDist, curCSVFeature.ArmAssignment)
            End If

            If bRetractPosModified = True Then
                ' Same restore for retract, using the value saved before it was raised.
                Schreibe_RetractDistance(cmd, dRetractDist, curCSVFeature.ArmAssignment)
            End If


        Catch ex As Exception
            ' An exception at any point ends processing. Remaining hits are not written, and the
            ' prehit/retract restore is skipped because it sits inside the Try. The function still
            ' returns normally after the box is closed.
            MessageBox.Show(ex.Message, strFunctionName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        Return gelochtMessungList

    End Function

    ' ***********************************************************************************************************
    ' * Funktion        : Function Schreibe_AutoKreisPutText  
    ' *
    ' * Beschreibung    : Funktion schreibt einen normalen Kreis mit Putbefehlen, Näherungskreis, d.h. der Kreis
    ' *                   wird nicht im Dialog definiert, sondern von PC-DMIS als Big Hit Kreis automatisch vermessen.
    ' *                   Dialogänderungen können von PC-DMIS nicht schreibend geöffnet werden.
    ' * Aufrufliste     : Schreibe_Kreis_KreisGeschlitztVerdeckt_DMISLike
    ' *                   Schreibe_Kreis_BoundingcircleHoleLocationAbsolute_DMISLike
    ' *                   Schreibe_BoundingcircleHole_Loch_DMIS
    ' *                   Schreibe_BoundingcircleSlot_Loch_DMIS
    ' *                   Schreibe_BoundingcircleRound_Kreis_DMIS
    ' *                   Schreibe_KreisVDA_Kreis_DMIS
    ' * Parameter	    : 
    ' *                   sMeasFeatureID           (ID)
    ' *                   FeatNormalVector         enthaelt die Vektoren des Features.
    ' *                   FeatOrientVector         Der Orientierungsvektor fuer DMIS
    ' *                   sDEPTH                   Meistens 0
    ' *                   sTHEO_DIAM               Nenndurchmesser des Kreises
    ' *                   sHITS                    Anzahl Punkte
    ' *                   sSTART_ANG               Startwinkel
    ' *                   sEND_ANG                 Endwinkel
    ' *                   sCW_CCW                  Messrichtung CW oder CCW
    ' * Return Werte    : "Schreibe_AutoKreisPutText" String, PC-DMIS-ID um das Feature anzufahren
    ' * 
    ' ***********************************************************************************************************
    Public Function Schreibe_AutoKreisPutText(ByRef cmd As PCDLRN.Command,
                                                         curCSVFeature As ClsCSVFeature,
                                                         sMeasFeatureID As String,
                                                         FeatNormalVector As Common.Math.WAI.Vektor3,
                                                         FeatOrientVector As Common.Math.WAI.Vektor3,      ' ===14.12.12 
                                                         FeatNormalVectorUnflipped As Common.Math.WAI.Vektor3, ' === 05.04.13
                                                         sDEPTH As String,
                                                         sTHEO_DIAM As String,
                                                         sHITS As String,
                                                         sSTART_ANG As String, sEND_ANG As String, sCW_CCW As String) As String

        ' Stays empty unless every step through the ID read succeeds, so callers receive an empty
        ' string on any failure.
        Dim ls As String = String.Empty
        Dim strFunctionName As String = String.Format(Globalization.CultureInfo.CurrentCulture, "{0} - {1}", ConstClassName,
                                                      "Schreibe_AutoKreisPutText")


        '' 19-02-2009: DMIS & PC-DMIS Auto Feature Kreis
        Try
            ' The collection is taken from the incoming command before cmd is reassigned below.
            Dim aCommands As Commands = cmd.Parent

            ' Because cmd is ByRef, the caller's variable points to the new circle command from
            ' here on. All later PutText and SetToggleString calls target that new command.
            cmd = aCommands.Add(612, True)  ' Features/Auto Features/Circle
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            ' The measured feature name passed by the caller becomes the name shown for the new
            ' command.
            cmd.PutText(sMeasFeatureID, 2, 0) ' Measured Feature Name
            cmd.Marked = True

            cmd.SetToggleString(3, 41, 0)
            '' dialog-Start
            cmd.PutText("0", 77, 0)
            '' <== dialog-End

            Dim Point As New Common.Math.WAI.Point
            Dim Del_Point As New Common.Math.WAI.Point
            ' The centre starts at the origin and is shifted along the normal by the depth.
            ' Example: normal (0,0,1) with sDEPTH "2" gives (0,0,2). CDbl uses the current
            ' culture, and non-numeric text throws into the Catch block.
            Point.XYZ(0.0, 0.0, 0.0)
            Del_Point.XYZ(0.0, 0.0, 0.0)

            ' Depth
            Del_Point += FeatNormalVector * CDbl(sDEPTH)
            ' The same offset point is used as the centre, the construction start point and the
            ' inspection point written below.
            Point = Del_Point

            ' Norm Vector(PC - DMIS Normal Vector)
            cmd.PutText(FeatNormalVector.I.ToString(F), 16, 0)
            ' The one normal vector is written into three field groups (normal, construction,
            ' inspection) so that all of them agree.
            cmd.PutText(FeatNormalVector.J.ToString(F), 17, 0)
            cmd.PutText(FeatNormalVector.K.ToString(F), 18, 0)
            cmd.PutText(Del_Point.X.ToString(F), 7, 0)
            cmd.PutText(Del_Point.Y.ToString(F), 8, 0)
            cmd.PutText(Del_Point.Z.ToString(F), 9, 0)

            ' ===14.12.12 '' ORIIJK ist der Dreherachsen Vektor
            cmd.PutText(FeatOrientVector.I.ToString(F), 103, 0)
            ' The orientation vector goes into its own fields, separate from the normal.
            cmd.PutText(FeatOrientVector.J.ToString(F), 104, 0)
            cmd.PutText(FeatOrientVector.K.ToString(F), 105, 0)

            ' Construction Vector       
            cmd.PutText(FeatNormalVector.I.ToString(F), 25, 0)
            cmd.PutText(FeatNormalVector.J.ToString(F), 26, 0)
            cmd.PutText(FeatNormalVector.K.ToString(F), 27, 0)
            ' Construction Start Point
            cmd.PutText(Del_Point.X.ToString(F), 22, 0)
            cmd.PutText(Del_Point.Y.ToString(F), 23, 0)
            cmd.PutText(Del_Point.Z.ToString(F), 24, 0)

            ' Inspection Vector Point
            cmd.PutText(FeatNormalVector.I.ToString(F), 31, 0)
            cmd.PutText(FeatNormalVector.J.ToString(F), 32, 0)
            cmd.PutText(FeatNormalVector.K.ToString(F), 33, 0)
            ' Inspection Vector Point
            cmd.PutText(Point.X.ToString(), 19, 0)
            cmd.PutText(Point.Y.ToString(), 20, 0)
            cmd.PutText(Point.Z.ToString(), 21, 0)

            ' Mitte
            cmd.PutText("NO", 49, 0)

            ' Start Winkel
            cmd.PutText(sSTART_ANG, 98, 0)
            ' End Winkel
            cmd.PutText(sEND_ANG, 99, 0)

            Dim go As Variable = cmd.SolveExpression("GETSETTING(""LangStr(6599)"")")
            go.StringValue.GetType()
            go.StringValue.ToCharArray()

            ' ==================================================================================================================
            ' Check Messrichtung
            '
            ' 05.04.2013: CW/CCW richtig setzen
            '
            ' ==================================================================================================================
            Select Case sCW_CCW
                ' Only the exact values CCW and CW set the direction toggle. Any other text leaves
                ' that toggle as it was.
                Case "CCW"
                    cmd.SetToggleString(1, 793, 0)
                Case "CW"
                    cmd.SetToggleString(2, 793, 0)
                Case Else
            End Select

            cmd.SetToggleString(2, 42, 0)
            cmd.SetToggleString(1, 40, 0)
            cmd.SetToggleString(1, 48, 0)

            ' NormalUnflipped (für CAD->DMIS Vektor)
            cmd.PutText(FeatNormalVectorUnflipped.I.ToString(F), 121, 0)
            ' The unflipped normal is stored separately from the possibly flipped normal written
            ' above, keeping both available in the command.
            cmd.PutText(FeatNormalVectorUnflipped.J.ToString(F), 122, 0)
            cmd.PutText(FeatNormalVectorUnflipped.K.ToString(F), 123, 0)

            cmd.SetToggleString(1, 39, 0)
            ' All three reference fields are set to the current alignment, the same reference the
            ' vector values were written in.
            cmd.PutText("<Current Alignment>", 524, 0) ' 524 <Current Alignment>
            cmd.PutText("<Current Alignment>", 525, 0)
            cmd.PutText("<Current Alignment>", 526, 0)

            cmd.SetToggleString(1, 51, 0)  ' 51 TOCHECK Spalte
            cmd.SetToggleString(3, 233, 0)
            cmd.SetToggleString(1, 533, 0)

            cmd.PutText("NO", 512, 0)
            cmd.SetToggleString(1, 162, 0)
            cmd.SetToggleString(1, 287, 0)
            cmd.SetToggleString(1, 288, 0) ' Autom Projekt
            cmd.PutText("", 189, 0)

            ' Hits
            cmd.PutText(sHITS, 70, 0)

            '' Exclusion Cycle 
            cmd.PutText("0", 78, 0)
            ' The exclusion fields are all set to zero.
            cmd.PutText("0", 73, 0)
            cmd.PutText("0", 72, 0)
            cmd.PutText("0", 75, 0)

            ' 15.03.2019: Rasterausschnitt nach unten korrigieren, wenn doch der Kreis im Inneren liegen sollte
            cmd.SetToggleString(1, 45, 0)
            ' The exclusion grid angle is zeroed together with the toggle set just before it.
            cmd.PutText("0", 79, 0) ' Exclusion Grid Angle

            cmd.PutText("DISABLED", 47, 0)  ' Enable/Disable Points : Voreinstellung "Enabled"
            cmd.PutText("NO", 461, 0)
            cmd.PutText("NO", 46, 0)

            ' BASIC DEFN
            cmd.PutText("NO", 236, 0)
            ' The nominal diameter is written to both the basic and the actual definition, so both
            ' start out equal.
            cmd.PutText(sTHEO_DIAM, 34, 0)

            ' ACTUAL DEFN
            cmd.PutText(sTHEO_DIAM, 29, 0)

            ' Redrawn only after every field has been set, so the displayed command reflects the
            ' complete definition.
            cmd.ReDraw()
            '=========================
            aCommands.InsertionPointAfter(cmd)
            '=========================

            ls = cmd.ID


        Catch ex As Exception
            MessageBox.Show(ex.Message, strFunctionName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try


        Return ls

    End Function

End Module

End Namespace
