Imports Common.BasisKlassen.clsMathVWOMK
Imports System
Imports System.Exception
Imports System.Math
Imports System.Windows
Imports Microsoft.VisualBasic.CompilerServices
Imports PCDLRN
Imports Common.WriteToPCD.WriteFeaturesToPP
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.ProcessINSFile.VWLochmessung

Namespace WriteFeaturesToPP
''' <summary>
''' Writes the corner-distance check. Two pre-probing points give a line, and that line with the
''' corner plane gives the corner point. The two form points and their quality criteria follow. VWMP
''' decides whether plan IDs are reused (BP) or a second corner is built from the form points (BD).
''' </summary>
Public Class Schreibe_BD
    ''' <remarks>
    ''' Für PARLAM Version X+0
    ''' </remarks>
    Public Shared Sub Schreibe_TELRILIN_BD(ByRef cmd As PCDLRN.Command, ByVal curOPR As ProcessINSFile.ProcessINSFile.CSV_OPR)
        Try

            Dim RMEASID = curOPR.CSVFeature.Get_RMEASIDFromPartProgram(cmd.Parent)
            Dim parentCommands = cmd.Parent
            parentCommands.InsertionPointAfter(cmd)

            '*************************************************************************************
            '** Richte ein, falls gefordert. 
            Dim tAusrichtung As New ClsSchreibeAusrichtung(curOPR.CSVFeature)
            Dim rs As String = String.Empty
            ' The RMEAS alignment is written only when an RMEAS measurement is requested. rs is
            ' not read afterwards.
            If curOPR.CSVFeature.IsRMEASMeasurmentRequested(rs) Then tAusrichtung.RmeasAusrichtung(cmd, RMEASID)

            '******************************************************************************************************
            '** Gehe zur Bewegungs-Koordinate   (Wird für Inner/Outer verwendet) 
            '******************************************************************************************************
            Dim BewegungsKoordinate As Math.WAI.Point = Nothing
            ' For a flipped vector no approach point is computed, and BewegungsKoordinate stays
            ' Nothing.
            If curOPR.IsMarkedForFlipVector = False Then
                BewegungsKoordinate = Schreibe_DMISLikeToPP.Berechne_BewegungspunktFürTELRILIN_EDGE(curOPR).Point 'Nur für die Bewegungs-Koordinate
            End If

            ' beim Innen-Test: KEINE vorgelagerte Bewegung durchführen
            If curOPR.InnerOuterType = ProcessINSFile.ProcessINSFile.CSV_OPR.ENUM_INNEROUTER.INNER Then
                ' INNER clears the point. Every move below is guarded by OUTER, so INNER writes no
                ' approach moves.
                BewegungsKoordinate = Nothing
            End If
            If curOPR.InnerOuterType = ProcessINSFile.ProcessINSFile.CSV_OPR.ENUM_INNEROUTER.OUTER AndAlso BewegungsKoordinate IsNot Nothing Then
                'MOVE fährt und richtet auf das Zielmerkmal aus (da der Bohrer aktiv ist)
                Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, BewegungsKoordinate.X, BewegungsKoordinate.Y, BewegungsKoordinate.Z, curOPR.ArmAssignment)
            End If

            '******************************************************************************************************
            '** Temp Ebenen berechnen 
            '******************************************************************************************************
            Dim PairPPP1 As oPair = curOPR.Pairs.FindPairByRoleName("TELRILIN_PRE_PROBING_PT1")
            Dim PairPPP2 As oPair = curOPR.Pairs.FindPairByRoleName("TELRILIN_PRE_PROBING_PT2")
            Dim PairDP1 As oPair = curOPR.Pairs.FindPairByRoleName("TELRILIN_FORM_PT1")
            Dim PairDP2 As oPair = curOPR.Pairs.FindPairByRoleName("TELRILIN_FORM_PT2")
            Dim PairCORNERCPLN As oPair = curOPR.Pairs.FindPairByRoleName("TELRILIN_CORNER_PLN")
            Dim PairCORNERPT As oPair = curOPR.Pairs.FindPairByRoleName("TELRILIN_CORNER_PT")
            Dim cmdTemp As PCDLRN.Command = Nothing

            ' VWMP selects the corner handling. BP gives the constructed plane and point the plan
            ' IDs. BD adds a second construction from the form points. Any other value writes no
            ' corner criterion.
            Dim MP As String = curOPR.CSVFeature.VWMP
            ' All six roles are required. These checks run after the alignment and the first move
            ' are written, so those commands remain when one throws. The message names the missing
            ' pair and the operation ID.
            If PairPPP1 Is Nothing Then Throw New Exception(String.Format("{0} is Nothing - {1}", NameOf(PairPPP1), curOPR.ID))
            If PairPPP2 Is Nothing Then Throw New Exception(String.Format("{0} is Nothing - {1}", NameOf(PairPPP2), curOPR.ID))
            If PairDP1 Is Nothing Then Throw New Exception(String.Format("{0} is Nothing - {1}", NameOf(PairDP1), curOPR.ID))
            If PairDP2 Is Nothing Then Throw New Exception(String.Format("{0} is Nothing - {1}", NameOf(PairDP2), curOPR.ID))
            If PairCORNERCPLN Is Nothing Then Throw New Exception(String.Format("{0} is Nothing - {1}", NameOf(PairCORNERCPLN), curOPR.ID))
            If PairCORNERPT Is Nothing Then Throw New Exception(String.Format("{0} is Nothing - {1}", NameOf(PairCORNERPT), curOPR.ID))


            'V.01.03.13 Anpassung soll nur für die MP=VM(Vorsee-Meßpunkt) ausgeführt werden aber nicht für MP=BP(Bauteil-Mittelpunkt).
            ClsWriteFeaturesToPP.SchreibeAutoSurfaceFeatureForVWContourPoint(cmd, String.Empty, PairPPP1, curOPR.ArmAssignment)

            ' The POINT_MODE offset is built from the first pre-probing point, so every command
            ' written after it uses that offset alignment.
            Dim tVWHit = New clsVWHit(PairPPP1.CSVFeature)
            Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, PairPPP1.CSVFeature, tVWHit, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.POINT_MODE)

            'Outer MoveCommand
            If curOPR.InnerOuterType = ProcessINSFile.ProcessINSFile.CSV_OPR.ENUM_INNEROUTER.OUTER AndAlso BewegungsKoordinate IsNot Nothing Then
                'MOVE fährt und richtet auf das Zielmerkmal aus (da der Bohrer aktiv ist)
                Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, BewegungsKoordinate.X, BewegungsKoordinate.Y, BewegungsKoordinate.Z, curOPR.ArmAssignment)
            End If

            ClsWriteFeaturesToPP.SchreibeAutoSurfaceFeatureForVWContourPoint(cmd, String.Empty, PairPPP2, curOPR.ArmAssignment)

            'Outer MoveCommand
            If curOPR.InnerOuterType = ProcessINSFile.ProcessINSFile.CSV_OPR.ENUM_INNEROUTER.OUTER AndAlso BewegungsKoordinate IsNot Nothing Then
                'MOVE fährt und richtet auf das Zielmerkmal aus (da der Bohrer aktiv ist)
                Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, BewegungsKoordinate.X, BewegungsKoordinate.Y, BewegungsKoordinate.Z, curOPR.ArmAssignment)
            End If

            '*********************************************************
            '** CornerPLN erstellen 
            '*******************************************************
            Dim tOPR = New oPair(TryCast(PairCORNERCPLN.CSVFeature.Clone, ClsCSVFeature))
            ' csvTemp is the clone, so the generated name applies to it, while the original
            ' CORNER_PLN feature keeps its name.
            Dim csvTemp = tOPR.CSVFeature
            tOPR.CSVFeature.CSVFeatureName = GetID.GetNextID(tOPR.CSVFeature, GetID.ENUM_GETNEXTID_TYPE.PLANE) 'Wichtig wegen Dimension

            ' Nominal point and normal of the plane come from the cloned CORNER_PLN data.
            Dim pt = New Math.WAI.Point(CDbl(csvTemp.X), CDbl(csvTemp.Y), CDbl(csvTemp.Z))
            Dim Vec = New Math.WAI.Vektor3(CDbl(csvTemp.I), CDbl(csvTemp.J), CDbl(csvTemp.K))
            Dim DCMD As New Dictionary(Of String, String)
            cmdTemp = Schreibe_DMISLikeToPP.Schreibe_GenericFeature(cmd, "PLANE", tOPR.CSVFeature.CSVFeatureName, pt, Vec, DCMD, curOPR.ArmAssignment)
            ' With BP the plane takes the CORNER_PLN plan ID. Otherwise it keeps the generated ID.
            If MP = "BP" Then cmdTemp.ID = PairCORNERCPLN.CSVFeature.ID

            '*********************************************************
            '** Ebenen CONST_CAST_PLANE 
            '**               zu CONST_LINE 
            '*******************************************************
            Dim cmdTempP1 = Schreibe_DMISLikeToPP.Schreibe_CONST_CAST_PLANE(cmd, PairPPP1.CSVFeature, curOPR.ArmAssignment)
            Dim cmdTempP2 = Schreibe_DMISLikeToPP.Schreibe_CONST_CAST_PLANE(cmd, PairPPP2.CSVFeature, curOPR.ArmAssignment)
            Dim cmdl = Schreibe_DMISLikeToPP.Schreibe_CONST_INT_LINE(cmd, cmdTempP1.ID, cmdTempP2.ID, curOPR.CSVFeature)

            ' The corner point is constructed from that line and the corner plane, with the cloned
            ' plane data as its nominal source.
            Dim lstOBs = New List(Of String)
            lstOBs.Add(cmdl.ID)
            lstOBs.Add(cmdTemp.ID)
            Dim [CONST] = Schreibe_DMISLikeToPP.Schreibe_CONST_FEATURE(cmd, OBTYPE.PT, lstOBs, curOPR.ArmAssignment, String.Empty, csvTemp, New List(Of PutTextItem), False)
            ' With BP the point takes the CORNER_PT plan ID, which the BP criterion at the end
            ' refers to.
            If MP = "BP" Then [CONST].ID = PairCORNERPT.CSVFeature.ID

            ' The CIRCLE_MODE offset is built from the constructed corner point, so both form
            ' points are written in that alignment.
            tVWHit = New clsVWHit([CONST])
            Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, PairCORNERCPLN.CSVFeature, tVWHit, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.CIRCLE_MODE)

            '** ***************************************************************************************************
            '** Kopiereader, um den Zugriff über die CSVFeatures daauf zu machen. 
            '** Dieser Kopierer wird bei den Formmesspunkten verwendet. 
            '** Das Feature wird geklont und das original Feature bleibt unberührt. 
            '** *************************************************************************************************** 
            Dim tOPR1 = New oPair(TryCast(PairDP1.CSVFeature.Clone, ClsCSVFeature))
            tOPR1.CSVFeature.TG = Nothing
            tOPR1.CSVFeature.TXT = Nothing

            ClsWriteFeaturesToPP.SchreibeAutoSurfaceFeatureForVWContourPoint(cmd, String.Empty, tOPR1, curOPR.ArmAssignment)

            'Outer MoveCommand
            If curOPR.InnerOuterType = ProcessINSFile.ProcessINSFile.CSV_OPR.ENUM_INNEROUTER.OUTER AndAlso BewegungsKoordinate IsNot Nothing Then
                'MOVE fährt und richtet auf das Zielmerkmal aus (da der Bohrer aktiv ist)
                Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, BewegungsKoordinate.X, BewegungsKoordinate.Y, BewegungsKoordinate.Z, curOPR.ArmAssignment)
            End If

            ' Same cloning as for the first form point, so PairDP2 itself stays unchanged.
            Dim tOPR2 = New oPair(TryCast(PairDP2.CSVFeature.Clone, ClsCSVFeature))
            tOPR2.CSVFeature.TG = Nothing
            tOPR2.CSVFeature.TXT = Nothing

            ClsWriteFeaturesToPP.SchreibeAutoSurfaceFeatureForVWContourPoint(cmd, String.Empty, tOPR2, curOPR.ArmAssignment)

            'Outer MoveCommand
            If curOPR.InnerOuterType = ProcessINSFile.ProcessINSFile.CSV_OPR.ENUM_INNEROUTER.OUTER AndAlso BewegungsKoordinate IsNot Nothing Then
                'MOVE fährt und richtet auf das Zielmerkmal aus (da der Bohrer aktiv ist)
                Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, BewegungsKoordinate.X, BewegungsKoordinate.Y, BewegungsKoordinate.Z, curOPR.ArmAssignment)
            End If

            '** *********************************************************************************************
            '** Zurücksetzen des Ausrichtung auf das Datum (WKS)
            '** *********************************************************************************************
            tAusrichtung.RecallAlignment(cmd, "WKS")

            '*********************************************************************************************
            '** Qualitätskriterium zu den Formmeßpunkten  einfügen 
            '** Dieses steht immer in "CSVFeature.QK"
            '*********************************************************************************************
            Schreibe_DMISLikeToPP.Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, PairDP1.CSVFeature, Nothing, ENUM_DIM_OUTPUTTYPE.LOGFILE, Nothing)
            Schreibe_DMISLikeToPP.Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, PairDP2.CSVFeature, Nothing, ENUM_DIM_OUTPUTTYPE.LOGFILE, Nothing)

            ' Only BD and BP add a corner criterion. Other VWMP values end after the form-point
            ' criteria.
            Select Case MP
                Case "BD"
                    '*************************************************************************************************************************************************************
                    '** Hier die Berechnung  der Punkte von PairDP1 und PairDP2 mit XML-formel aufrufen. Aber erst nachdem die Bewegung und die Ausrichtung beim ersten Punkt stattgefunden hat 
                    '*************************************************************************************************************************************************************

                    'Zusätzlich zu BP wird bei BD noch ein Element eingefügt. 
                    Dim tPlaneCSV = PairDP1.CSVFeature
                    ' BD builds a second corner from the form points instead of the pre-probing
                    ' points. cmdl is overwritten with the new line.
                    Dim cmdTempCSVP1 = Schreibe_DMISLikeToPP.Schreibe_CONST_CAST_PLANE(cmd, tPlaneCSV, curOPR.ArmAssignment)
                    tPlaneCSV = PairDP2.CSVFeature
                    Dim cmdTempCSVP2 = Schreibe_DMISLikeToPP.Schreibe_CONST_CAST_PLANE(cmd, tPlaneCSV, curOPR.ArmAssignment)
                    cmdl = Schreibe_DMISLikeToPP.Schreibe_CONST_INT_LINE(cmd, cmdTempCSVP1.ID, cmdTempCSVP2.ID, curOPR.CSVFeature)

                    csvTemp = PairCORNERCPLN.CSVFeature
                    pt = New Math.WAI.Point(CDbl(csvTemp.X), CDbl(csvTemp.Y), CDbl(csvTemp.Z))
                    Vec = New Math.WAI.Vektor3(CDbl(csvTemp.I), CDbl(csvTemp.J), CDbl(csvTemp.K))
                    DCMD = New Dictionary(Of String, String)
                    ' This plane takes the original CORNER_PLN name, not a generated ID, and its
                    ' nominal comes from the unmodified feature.
                    cmdTemp = Schreibe_DMISLikeToPP.Schreibe_GenericFeature(cmd, "PLANE", PairCORNERCPLN.CSVFeature.CSVFeatureName, pt, Vec, DCMD, curOPR.ArmAssignment)

                    csvTemp = PairCORNERPT.CSVFeature
                    lstOBs = New List(Of String)
                    lstOBs.Add(cmdl.ID)
                    lstOBs.Add(cmdTemp.ID)
                    ' The point is named after CORNER_PT so the following criterion matches it.
                    [CONST] = Schreibe_DMISLikeToPP.Schreibe_CONST_FEATURE(cmd, OBTYPE.PT, lstOBs, curOPR.ArmAssignment, PairCORNERPT.CSVFeature.CSVFeatureName, csvTemp, New List(Of PutTextItem), False)

                    Schreibe_DMISLikeToPP.Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, csvTemp, Nothing, ENUM_DIM_OUTPUTTYPE.LOGFILE, Nothing)

                Case "BP"


                    ' For BP the criterion refers to CORNER_PT, whose ID was given to the point
                    ' built from the pre-probing line.
                    Schreibe_DMISLikeToPP.Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, PairCORNERPT.CSVFeature, Nothing, ENUM_DIM_OUTPUTTYPE.LOGFILE, Nothing)

            End Select
            parentCommands.InsertionPointAfter(cmd)

        Catch ex As Exception
            ' Errors are shown and swallowed. Commands written before the failure stay in the part
            ' program.
            System.Windows.MessageBox.Show(ex.Message, "Schreibe_TELRILIN_BD()", System.Windows.MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

    End Sub
End Class

''' <summary>
''' Writes the tangent check for one operation: pre-probing tangent and form points, then the
''' tangent and form points.
''' </summary>
Public Class Schreibe_BF


    Public Shared Sub Schreibe_TELRILIN_BF(ByRef cmd As PCDLRN.Command, ByVal curOPR As ProcessINSFile.ProcessINSFile.CSV_OPR)
        Try
            Dim RMEASID = curOPR.CSVFeature.Get_RMEASIDFromPartProgram(cmd.Parent)
            Dim parentCommands As PCDLRN.Commands = cmd.Parent
            parentCommands.InsertionPointAfter(cmd)

            '******************************************************************************************************
            '** Gehe zur Bewegungs-Koordinate  (Wird für Inner/Outer  sowie NONE_lmit_bewegen verwendet) 
            '******************************************************************************************************
            Dim BewegungsKoordinate As Math.WAI.Point = Nothing
            ' Flipped vectors get no approach point. Since every move checks for Nothing, they get
            ' no moves at all.
            If curOPR.IsMarkedForFlipVector = False Then
                BewegungsKoordinate = Schreibe_DMISLikeToPP.Berechne_BewegungspunktFürTELRILIN_EDGE(curOPR).Point 'Nur für die Bewegungs-Koordinate
            End If

            ' beim Contourschnitt mit OUTER_TEST (PartPatch) bzw. INNER_TEST (HolePatch) IMMER mit bewegen !!
            If BewegungsKoordinate IsNot Nothing Then
                'MOVE fährt und richtet auf das Zielmerkmal aus (da der Bohrer aktiv ist)
                Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, BewegungsKoordinate.X, BewegungsKoordinate.Y, BewegungsKoordinate.Z, curOPR.ArmAssignment)
            End If

            ' The loops fix the order PRE_PROBING_TNG_PT, PRE_PROBING_FORM_PT1, TNG_PT, FORM_PT1.
            ' Only the first pair per role is written, and a missing role is skipped silently. No
            ' alignment or quality criterion is written in this routine.
            For Each p In curOPR.Pairs
                If p.RoleName = "TELRILIN_PRE_PROBING_TNG_PT" Then
                    'Zuordnen, Verschieben und Schreiben des Echtmerkmals im Punkt                 
                    ClsWriteFeaturesToPP.SchreibeAutoSurfaceFeatureForVWContourPoint(cmd, RMEASID, p, curOPR.ArmAssignment)

                    'Inner MoveCommand
                    If BewegungsKoordinate IsNot Nothing Then
                        'MOVE fährt und richtet auf das Zielmerkmal aus (da der Bohrer aktiv ist)
                        Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, BewegungsKoordinate.X, BewegungsKoordinate.Y, BewegungsKoordinate.Z, curOPR.ArmAssignment)
                    End If
                    Exit For
                End If
            Next

            For Each p In curOPR.Pairs
                If p.RoleName = "TELRILIN_PRE_PROBING_FORM_PT1" Then
                    'Zuordnen, Verschieben und Schreiben des Echtmerkmals im Punkt                 
                    ClsWriteFeaturesToPP.SchreibeAutoSurfaceFeatureForVWContourPoint(cmd, RMEASID, p, curOPR.ArmAssignment)

                    'Inner MoveCommand
                    If BewegungsKoordinate IsNot Nothing Then
                        'MOVE fährt und richtet auf das Zielmerkmal aus (da der Bohrer aktiv ist)
                        Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, BewegungsKoordinate.X, BewegungsKoordinate.Y, BewegungsKoordinate.Z, curOPR.ArmAssignment)
                    End If
                    Exit For
                End If
            Next

            For Each p In curOPR.Pairs
                If p.RoleName = "TELRILIN_TNG_PT" Then
                    'Zuordnen, Verschieben und Schreiben des Echtmerkmals im Punkt                 
                    ClsWriteFeaturesToPP.SchreibeAutoSurfaceFeatureForVWContourPoint(cmd, RMEASID, p, curOPR.ArmAssignment)

                    'Inner MoveCommand
                    If BewegungsKoordinate IsNot Nothing Then
                        'MOVE fährt und richtet auf das Zielmerkmal aus (da der Bohrer aktiv ist)
                        Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, BewegungsKoordinate.X, BewegungsKoordinate.Y, BewegungsKoordinate.Z, curOPR.ArmAssignment)
                    End If
                    Exit For
                End If
            Next

            For Each p In curOPR.Pairs
                If p.RoleName = "TELRILIN_FORM_PT1" Then
                    'Zuordnen, Verschieben und Schreiben des Echtmerkmals im Punkt                 
                    ClsWriteFeaturesToPP.SchreibeAutoSurfaceFeatureForVWContourPoint(cmd, RMEASID, p, curOPR.ArmAssignment)

                    'Inner MoveCommand
                    If BewegungsKoordinate IsNot Nothing Then
                        'MOVE fährt und richtet auf das Zielmerkmal aus (da der Bohrer aktiv ist)
                        Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, BewegungsKoordinate.X, BewegungsKoordinate.Y, BewegungsKoordinate.Z, curOPR.ArmAssignment)
                    End If
                    Exit For
                End If
            Next

            ' Places the insertion point after cmd again before returning.
            parentCommands.InsertionPointAfter(cmd)
        Catch ex As Exception
            ' Errors are shown and swallowed. Commands written before the failure stay in the part
            ' program.
            System.Windows.MessageBox.Show(ex.Message, "Schreibe_TELRILIN_BF()", System.Windows.MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

    End Sub


End Class

End Namespace
