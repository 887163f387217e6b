' Appends commands to the PCDLRN command list for corner-point constructions and for a
' tolerance-driven repeat loop. Every writer uses the shared cmds and cmd the same way: it sets
' the insertion point after cmd, adds a command and keeps it in cmd. Each new command therefore
' lands after the last one written, and later steps can still patch it. The corner writers build a
' comment banner, auto elements plus VAP_ copies, a PLANE_ per measured feature, a LINE_ through
' those planes, and finally the corner point and its own plane. They call the other writers of
' this class for elements, comment lines and quality criteria. Failures go to
' GenericExeptionMessage with the method name and end the method.
Imports System.IO
Imports Common.CommonEnumerations
Imports Common.Math.FgmBasis
Imports Common.Math.WAI
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.WriteToPCD.WriteFeaturesToPP.WriteIPPCommands
Imports IPD_Classes
Imports PCDLRN

Namespace WriteFeaturesToPP
    Partial Public Class ClsWriteFeaturesToPP

#Region "Eckpunkt"


        ''' <summary>Schreibt die Kommentarzeilen zu "Cornerpunkt Element" im PP-File</summary>
        ''' <param name="oEl">Zu schreibender Featurename</param>
        ''' <remarks>
        ''' </remarks>
        Private Sub SchreibeKommentarZeilenCornerpunkt(oEl As PMPFeature)
            Try 'nur im Zweiarmprg. den Slavearm umschalten; Einarmprg. wurde noch nicht analysiert und getestet
                ' Inserting after the current cmd and then replacing cmd places the banner
                ' directly after the last written command and makes it the anchor for whatever is
                ' written next.
                cmds.InsertionPointAfter(cmd)
                cmd = cmds.Add(OBTYPE.OB_COMMENT, True)
                cmd.SetMasterArm()
                ' The arm stays master unless the program is two-armed and the feature lies at
                ' positive Y. For example, YVal 12.5 in a two-arm program switches to the slave
                ' arm, while YVal 0 or a one-arm program keeps the master arm set just above; And
                ' evaluates both operands.
                If oEl.YVal > 0 And myVALVIVIAPlanProperties.ZweiarmProgrammJaNein = True Then cmd.SetSlaveArm()
                ' The ID joins all RMEASFeatureIDs with a comma and a space, so IDs A1 and A2 give
                ' "Cornerpunkt (A1, A2)". The same text serves as the comment's ID and as its
                ' middle line.
                cmd.ID = "Cornerpunkt (" & String.Join(", ", oEl.RMEASFeatureIDs) & ")"
                Dim Kommentar As Comment = cmd.CommentCommand
                Kommentar.ID = "Cornerpunkt (" & String.Join(", ", oEl.RMEASFeatureIDs) & ")"
                Kommentar.CommentType = ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_NORMAL
                cmd.SetToggleString(1, ENUM_FIELD_TYPES.FLD_STEP_ID, 0)

                Dim myRPSFeaturesString = String.Join(",", oEl.RMEASFeatureIDs)
                ' The comment's three text lines form a banner: the title framed by two dashed
                ' rules.
                Kommentar.SetLine(1, "-----------------------------------------------------------------------------")
                Kommentar.SetLine(2, "Cornerpunkt (" & String.Join(", ", oEl.RMEASFeatureIDs) & ")")
                Kommentar.SetLine(3, "-----------------------------------------------------------------------------")

            Catch ex As Exception
                ' Any exception is reported with the method name and swallowed; a comment already
                ' added by then stays in the command list and in cmd.
                GenericExeptionMessage(ex, "SchreibeKommentarZeilenCornerpunkt")
            End Try
        End Sub

        ''' <summary>Schreibt die abhängige Ebene und das Element</summary>
        ''' <param name="curEl">Das zu schreibende Element</param>
        ''' <remarks>
        ''' PPFile:
        ''' [PLANE_vfp_Rop_ConjW_H8_AB] , EXP , 1 , I 
        '''  FVECTOR,SPEC,NAT ,-0.250847,-0.023091,-0.967812 
        '''  FPOINT ,SPEC,NAT , 3080.62, 1909.44,-2001.04 
        '''  MOVE   ,....,... ,vfp_Rop_ConjW_H8_AB 
        ''' </remarks>
        Private Sub SchreibeAbhängigeEbeneImElement(curEl As PMPFeature)
            Try
                ' Writes a plane named PLANE_ plus the element ID right after cmd. The LINE_ and
                ' point commands of the corner writers refer to it by exactly this name, so a
                ' change of the prefix here must be matched there.
                cmds.InsertionPointAfter(cmd)
                cmd = cmds.Add(OBTYPE.OB_PLANE, True)
                cmd.Marked = True
                cmd.ID = "PLANE_" & curEl.ID
                Dim fc = cmd.FeatureCommand
                cmd.SetToggleString(1, ENUM_FIELD_TYPES.FLD_CLC_PUNKT_TYPE, 0)
                ' The plane takes the element's vector (XVec, YVec, ZVec) and the element's
                ' coordinates (XVal, YVal, ZVal), both in dataset 1.
                fc.PutVector(FVECTOR_TYPES.FT_VECTOR_1, FDATA_DATASET.FD_DATASET_1, curEl.XVec, curEl.YVec, curEl.ZVec)
                fc.PutPoint(FPOINT_TYPES.FT_POINT_0, FDATA_DATASET.FD_DATASET_1, curEl.XVal, curEl.YVal, curEl.ZVal)
                ' FLD_PLANE_IDA names the element itself, so the element must already be written
                ' before this plane; the corner writers call this only after each element's block.
                cmd.PutText(curEl.ID, ENUM_FIELD_TYPES.FLD_PLANE_IDA, 0)
                cmd.SetToggleString(1, ENUM_FIELD_TYPES.FLD_MODE, 0)
                cmd.SetToggleString(1, ENUM_FIELD_TYPES.FLD_BEZUG_ABH_EBENE, 0)
                cmd.SetToggleString(1, ENUM_FIELD_TYPES.FLD_SS_LN_AUTO_MEAS, 0)
            Catch ex As Exception
                ' Errors are reported under this method's name, and a plane already added may be
                ' left partly filled.
                GenericExeptionMessage(ex, "SchreibeAbhängigeEbeneImElement")
            End Try

        End Sub
        ''' <summary>
        ''' Builds a corner from three measured features when RMeasFeatures holds exactly three; for
        ''' any other count only the comment banner is written. The order is feature 0, a VAP_ copy
        ''' of feature 1, feature 2 and feature 1, then the corner vector, the PLANE_ of features 1
        ''' and 2, the LINE_ through them, the corner point and its own plane.
        ''' </summary>
        Public Sub SchreibenDerVierCornerpunktElemente(RMeasFeatures As PMPFeatures, Cornerpunkt As PMPFeature)
            Try
                Dim iCount As Integer
                ' VAPEl is a fresh feature; below, only its position, vector, ID and feature type
                ' are filled.
                Dim VAPEl As New PMPFeature

                ' The banner uses feature 0 and is written before the count check, so it appears
                ' even when nothing else is written.
                SchreibeKommentarZeilenCornerpunkt(RMeasFeatures(0))
                If RMeasFeatures.Count = 3 Then
                    '1. Vergleichsachspunkt anfahrbare Punkte
                    iCount += 1
                    ' Feature 0 is written as an auto element with the program's arm setting.
                    ' Unlike features 1 and 2, it gets no comment line or quality criterion in
                    ' this method.
                    SchreibeAutoElementKoordinatenUndVektor(RMeasFeatures(0), myVALVIVIAPlanProperties.ZweiarmProgrammJaNein)
                    ' 2. Vergleichsachspunkt
                    VAPEl.XVal = RMeasFeatures(1).XVal
                    VAPEl.YVal = RMeasFeatures(1).YVal
                    VAPEl.ZVal = RMeasFeatures(1).ZVal
                    VAPEl.XVec = RMeasFeatures(1).XVec
                    VAPEl.YVec = RMeasFeatures(1).YVec
                    VAPEl.ZVec = RMeasFeatures(1).ZVec
                    ' The VAP_ copy keeps feature 1's coordinates, vector and feature type and
                    ' differs only in its ID, so F2 becomes VAP_F2 and the same position is
                    ' written a second time under its own name.
                    VAPEl.ID = "VAP_" & RMeasFeatures.Item(1).ID
                    VAPEl.PCDFeaturetyp = RMeasFeatures.Item(1).PCDFeaturetyp
                    SchreibeAutoElementKoordinatenUndVektor(VAPEl, myVALVIVIAPlanProperties.ZweiarmProgrammJaNein)

                    'der Wiederholungsbefehl
                    cmd.PutText(RMeasFeatures(0).ID, ENUM_FIELD_TYPES.FLD_MANUALFEATID, 0)
                    ' These repeat fields go to the command cmd holds after the preceding write,
                    ' and they name feature 0. With the two blocks below, the chain runs from the
                    ' VAP_ copy to feature 0, from feature 2 to the VAP_ copy, and from feature 1
                    ' to feature 2. Each block must directly follow its own write, since cmd moves
                    ' on with the next one.
                    cmd.PutText(RMeasFeatures(0).ID, ENUM_FIELD_TYPES.FLD_WDH_ENDN_ID, 0)
                    cmd.PutText(RMeasFeatures(0).ID, ENUM_FIELD_TYPES.FLD_WDH_ENDP_ID, 0)

                    'den 3. Punkt anfahrbar
                    SchreibeAutoElementKoordinatenUndVektor(RMeasFeatures(2), myVALVIVIAPlanProperties.ZweiarmProgrammJaNein)

                    cmd.PutText(VAPEl.ID, ENUM_FIELD_TYPES.FLD_MANUALFEATID, 0)
                    cmd.PutText(VAPEl.ID, ENUM_FIELD_TYPES.FLD_WDH_ENDN_ID, 0)
                    cmd.PutText(VAPEl.ID, ENUM_FIELD_TYPES.FLD_WDH_ENDP_ID, 0)
                    cmd.ReDraw()

                    ' Comment line and quality criterion for feature 2 follow its element and
                    ' repeat fields, before feature 1 is written.
                    SchreibeKommentareZeile(RMeasFeatures(2), myVALVIVIAPlanProperties.ZweiarmProgrammJaNein)
                    SchreibeZugehörendesQualitätskriterium(RMeasFeatures(2), myVALVIVIAPlanProperties.ZweiarmProgrammJaNein, False)

                    ' Feature 1 itself comes last of the three, after its VAP_ copy and after
                    ' feature 2.
                    SchreibeAutoElementKoordinatenUndVektor(RMeasFeatures(1), myVALVIVIAPlanProperties.ZweiarmProgrammJaNein)

                    cmd.PutText(RMeasFeatures(2).ID, ENUM_FIELD_TYPES.FLD_MANUALFEATID, 0)
                    cmd.PutText(RMeasFeatures(2).ID, ENUM_FIELD_TYPES.FLD_WDH_ENDN_ID, 0)
                    cmd.PutText(RMeasFeatures(2).ID, ENUM_FIELD_TYPES.FLD_WDH_ENDP_ID, 0)
                    cmd.ReDraw()


                    SchreibeKommentareZeile(RMeasFeatures(1), myVALVIVIAPlanProperties.ZweiarmProgrammJaNein)
                    SchreibeZugehörendesQualitätskriterium(RMeasFeatures(1), myVALVIVIAPlanProperties.ZweiarmProgrammJaNein, False)

                    ' The corner vector is the cross product of feature 1's and feature 2's
                    ' vectors, in that order. Vectors (1,0,0) and (0,1,0) give (0,0,1), swapping
                    ' them gives (0,0,-1), and parallel vectors give (0,0,0).
                    Dim Vek1 As New Vektor3
                    Dim eVek0, eVek2 As New Vektor3
                    Vek1.I = RMeasFeatures(1).XVec
                    Vek1.J = RMeasFeatures(1).YVec
                    Vek1.K = RMeasFeatures(1).ZVec
                    eVek2.I = RMeasFeatures(2).XVec
                    eVek2.J = RMeasFeatures(2).YVec
                    eVek2.K = RMeasFeatures(2).ZVec
                    eVek0 = Structures.Vektor3.Cross(Vek1, eVek2)
                    ' Only the vector of Cornerpunkt is replaced; its coordinates stay as passed
                    ' in and are written unchanged into the point below.
                    Cornerpunkt.XVec = eVek0.I
                    Cornerpunkt.YVec = eVek0.J
                    Cornerpunkt.ZVec = eVek0.K


                    ' Both planes are written only now, after their elements exist, because each
                    ' names its element in FLD_PLANE_IDA; the line below refers to them as PLANE_
                    ' plus the feature ID.
                    SchreibeAbhängigeEbeneImElement(RMeasFeatures(1))
                    SchreibeAbhängigeEbeneImElement(RMeasFeatures(2))


                    cmds.InsertionPointAfter(cmd)
                    ' The line is named LINE_ plus the corner ID and takes feature 1's plane in
                    ' slot 1 and feature 2's plane in slot 2.
                    cmd = cmds.Add(OBTYPE.OB_LINE, True)
                    cmd.Marked = True
                    cmd.ID = "LINE_" & Cornerpunkt.ID
                    cmd.PutText("PLANE_" & RMeasFeatures(1).ID, ENUM_FIELD_TYPES.FLD_PLANE_IDA, 1)
                    cmd.PutText("PLANE_" & RMeasFeatures(2).ID, ENUM_FIELD_TYPES.FLD_PLANE_IDA, 2)

                    cmd.SetToggleString(1, ENUM_FIELD_TYPES.FLD_MODE, 0)
                    cmd.SetToggleString(1, ENUM_FIELD_TYPES.FLD_ELEMENT_TYPE, 0)
                    cmd.SetToggleString(1, ENUM_FIELD_TYPES.FLD_SS_LN_AUTO_MEAS, 0)
                    cmd.ReDraw()

                    cmds.InsertionPointAfter(cmd)
                    cmd = cmds.Add(OBTYPE.OB_POINT, True)   'Das Vektorelement wird als OB_Point dargestellt
                    cmd.Marked = True
                    cmd.ID = Cornerpunkt.ID 'Nur den Namen setzen, vor dem Schreiben der Abhängigen Ebene, muss erst des Elements fertig geschrieben sein.
                    cmd.SetToggleString(1, ENUM_FIELD_TYPES.FLD_CLC_PUNKT_TYPE, 0)

                    Dim fc = cmd.FeatureCommand
                    ' The point carries the cross-product vector and the corner coordinates. It
                    ' refers to LINE_ and PLANE_ of the corner ID in slots 1 and 2, and that
                    ' PLANE_ is the plane written at the end of this method.
                    fc.PutVector(FVECTOR_TYPES.FT_VECTOR_1, FDATA_DATASET.FD_DATASET_1, Cornerpunkt.XVec, Cornerpunkt.YVec, Cornerpunkt.ZVec)
                    fc.PutPoint(FPOINT_TYPES.FT_POINT_0, FDATA_DATASET.FD_DATASET_1, Cornerpunkt.XVal, Cornerpunkt.YVal, Cornerpunkt.ZVal)
                    cmd.PutText("LINE_" & Cornerpunkt.ID, ENUM_FIELD_TYPES.FLD_PLANE_IDA, 1)
                    cmd.PutText("PLANE_" & Cornerpunkt.ID, ENUM_FIELD_TYPES.FLD_PLANE_IDA, 2)
                    cmd.SetToggleString(1, ENUM_FIELD_TYPES.FLD_MODE, 0)
                    cmd.SetToggleString(1, ENUM_FIELD_TYPES.FLD_ELEMENT_TYPE, 0)
                    cmd.SetToggleString(1, ENUM_FIELD_TYPES.FLD_SS_LN_AUTO_MEAS, 0)
                    cmd.ReDraw()

                    ' The corner point gets its comment line and quality criterion right after its
                    ' command, before its own plane.
                    SchreibeKommentareZeile(Cornerpunkt, myVALVIVIAPlanProperties.ZweiarmProgrammJaNein)
                    SchreibeZugehörendesQualitätskriterium(Cornerpunkt, myVALVIVIAPlanProperties.ZweiarmProgrammJaNein, False)

                    ' Its own plane refers to the corner point, so it follows the finished point.
                    SchreibeAbhängigeEbeneImElement(Cornerpunkt)
                End If

            Catch ex As Exception
                ' Errors anywhere above are reported under this name; commands written up to that
                ' point remain in the list.
                GenericExeptionMessage(ex, "SchreibenDerVierCornerpunktElemente")
            End Try

        End Sub

        ''' <summary>
        ''' Builds a corner from exactly two measured features; for any other count only the banner
        ''' from feature 0 is written. The order is VAP_ copies of features 0 and 1, then features 0
        ''' and 1 with comment and quality criterion, the corner vector and both PLANE_ commands.
        ''' After those come the LINE_, a STARTPLANE_ constructed plane, the corner point and its
        ''' own plane.
        ''' </summary>
        Public Sub SchreibenDerDreiCornerpunktElemente(RMeasFeatures As PMPFeatures, Cornerpunkt As PMPFeature)
            Try
                SchreibeKommentarZeilenCornerpunkt(RMeasFeatures(0))

                ' Both VAP_ features start empty; below, only their position, vector, ID and
                ' feature type are set.
                Dim VAPEl1 As New PMPFeature
                Dim VAPEl2 As New PMPFeature
                If RMeasFeatures.Count = 2 Then
                    '1. Vergleichsachspunkt anfahrbare Punkte
                    Dim iCount = 0 + 1

                    'den projizierten Vergleichspunkt und den mittleren Cornerpunkt bestimmen
                    Dim vecRMEAS1 As New Vektor3
                    Dim vecCornerpnkt As New Vektor3
                    Dim vecVAP1 As New Vektor3
                    vecRMEAS1.I = RMeasFeatures(0).XVal
                    vecRMEAS1.J = RMeasFeatures(0).YVal
                    vecRMEAS1.K = RMeasFeatures(0).ZVal
                    vecCornerpnkt.I = Cornerpunkt.XVal
                    vecCornerpnkt.J = Cornerpunkt.YVal
                    vecCornerpnkt.K = Cornerpunkt.ZVal
                    Dim vecVAP1R As New Vektor3


                    vecVAP1R = vecRMEAS1 - vecCornerpnkt
                    vecVAP1R = vecVAP1R.Normalize
                    vecVAP1 = vecRMEAS1 + (2.8 * vecVAP1R)
                    VAPEl1.XVal = vecVAP1.I
                    VAPEl1.YVal = vecVAP1.J
                    VAPEl1.ZVal = vecVAP1.K


                    ' VAPEl1 takes feature 0's coordinates, vector and feature type with the VAP_
                    ' prefix, so F1 gives VAP_F1.
                    VAPEl1.XVal = RMeasFeatures(0).XVal
                    VAPEl1.YVal = RMeasFeatures(0).YVal
                    VAPEl1.ZVal = RMeasFeatures(0).ZVal
                    VAPEl1.XVec = RMeasFeatures(0).XVec
                    VAPEl1.YVec = RMeasFeatures(0).YVec
                    VAPEl1.ZVec = RMeasFeatures(0).ZVec
                    VAPEl1.ID = "VAP_" & RMeasFeatures(0).ID
                    VAPEl1.PCDFeaturetyp = RMeasFeatures.Item(0).PCDFeaturetyp
                    SchreibeAutoElementKoordinatenUndVektor(VAPEl1, myVALVIVIAPlanProperties.ZweiarmProgrammJaNein)

                    ' 2. Vergleichsachspunkt

                    VAPEl2.XVal = RMeasFeatures(1).XVal
                    VAPEl2.YVal = RMeasFeatures(1).YVal
                    VAPEl2.ZVal = RMeasFeatures(1).ZVal
                    VAPEl2.XVec = RMeasFeatures(1).XVec
                    VAPEl2.YVec = RMeasFeatures(1).YVec
                    VAPEl2.ZVec = RMeasFeatures(1).ZVec
                    ' VAPEl2 is the same kind of copy for feature 1, written directly after
                    ' VAPEl1.
                    VAPEl2.ID = "VAP_" & RMeasFeatures.Item(1).ID
                    VAPEl2.PCDFeaturetyp = RMeasFeatures.Item(1).PCDFeaturetyp
                    SchreibeAutoElementKoordinatenUndVektor(VAPEl2, myVALVIVIAPlanProperties.ZweiarmProgrammJaNein)

                    'die Wiederholungsbefehle( 1.VAP 2.Punkt 3.VAP)
                    cmd.PutText(VAPEl1.ID, ENUM_FIELD_TYPES.FLD_MANUALFEATID, 0)
                    ' The repeat fields chain the writes in the order VAP1, VAP2, feature 0,
                    ' feature 1. VAP2's command refers to VAP1, feature 0 refers to VAP2, and
                    ' feature 1 refers to feature 0. Each set lands on the command cmd holds after
                    ' the preceding write.
                    cmd.PutText(VAPEl1.ID, ENUM_FIELD_TYPES.FLD_WDH_ENDN_ID, 0)
                    cmd.PutText(VAPEl1.ID, ENUM_FIELD_TYPES.FLD_WDH_ENDP_ID, 0)


                    'den anfahrbaren Punkt
                    SchreibeAutoElementKoordinatenUndVektor(RMeasFeatures(0), myVALVIVIAPlanProperties.ZweiarmProgrammJaNein)

                    cmd.PutText(VAPEl2.ID, ENUM_FIELD_TYPES.FLD_MANUALFEATID, 0)
                    cmd.PutText(VAPEl2.ID, ENUM_FIELD_TYPES.FLD_WDH_ENDN_ID, 0)
                    cmd.PutText(VAPEl2.ID, ENUM_FIELD_TYPES.FLD_WDH_ENDP_ID, 0)


                    ' Feature 0 receives its comment line and quality criterion after its repeat
                    ' fields, before feature 1 is written.
                    SchreibeKommentareZeile(RMeasFeatures(0), myVALVIVIAPlanProperties.ZweiarmProgrammJaNein)
                    SchreibeZugehörendesQualitätskriterium(RMeasFeatures(0), myVALVIVIAPlanProperties.ZweiarmProgrammJaNein, False)

                    ' Feature 1 is written only after feature 0 is complete; its repeat fields
                    ' then point back to feature 0.
                    SchreibeAutoElementKoordinatenUndVektor(RMeasFeatures(1), myVALVIVIAPlanProperties.ZweiarmProgrammJaNein)

                    cmd.PutText(RMeasFeatures(0).ID, ENUM_FIELD_TYPES.FLD_MANUALFEATID, 0)
                    cmd.PutText(RMeasFeatures(0).ID, ENUM_FIELD_TYPES.FLD_WDH_ENDN_ID, 0)
                    cmd.PutText(RMeasFeatures(0).ID, ENUM_FIELD_TYPES.FLD_WDH_ENDP_ID, 0)
                    cmd.ReDraw()

                    SchreibeKommentareZeile(RMeasFeatures(1), myVALVIVIAPlanProperties.ZweiarmProgrammJaNein)
                    SchreibeZugehörendesQualitätskriterium(RMeasFeatures(1), myVALVIVIAPlanProperties.ZweiarmProgrammJaNein, False)

                    ' The corner vector is the cross product of feature 0's and feature 1's
                    ' vectors, in that order; for example, (0,0,1) and (1,0,0) give (0,1,0).
                    Dim vec1 As New Vektor3
                    Dim vec0, vec2 As New Vektor3
                    vec1.I = RMeasFeatures(0).XVec
                    vec1.J = RMeasFeatures(0).YVec
                    vec1.K = RMeasFeatures(0).ZVec
                    vec2.I = RMeasFeatures(1).XVec
                    vec2.J = RMeasFeatures(1).YVec
                    vec2.K = RMeasFeatures(1).ZVec
                    vec0 = Structures.Vektor3.Cross(vec1, vec2)
                    Cornerpunkt.XVec = vec0.I
                    Cornerpunkt.YVec = vec0.J
                    Cornerpunkt.ZVec = vec0.K


                    ' The planes follow their already written features, and the line below refers
                    ' to them as PLANE_ plus the feature ID.
                    SchreibeAbhängigeEbeneImElement(RMeasFeatures(0))
                    SchreibeAbhängigeEbeneImElement(RMeasFeatures(1))

                    'Das Element FLD_PLANE_IDA voreinstellen
                    cmds.InsertionPointAfter(cmd)
                    ' LINE_ plus the corner ID takes feature 0's plane in slot 1 and feature 1's
                    ' plane in slot 2.
                    cmd = cmds.Add(OBTYPE.OB_LINE, True)
                    cmd.Marked = True
                    cmd.ID = "LINE_" & Cornerpunkt.ID
                    cmd.PutText("PLANE_" & RMeasFeatures(0).ID, ENUM_FIELD_TYPES.FLD_PLANE_IDA, 1)
                    cmd.PutText("PLANE_" & RMeasFeatures(1).ID, ENUM_FIELD_TYPES.FLD_PLANE_IDA, 2)

                    cmd.SetToggleString(1, ENUM_FIELD_TYPES.FLD_MODE, 0)
                    cmd.SetToggleString(1, ENUM_FIELD_TYPES.FLD_ELEMENT_TYPE, 0)
                    cmd.SetToggleString(1, ENUM_FIELD_TYPES.FLD_SS_LN_AUTO_MEAS, 0)
                    cmd.ReDraw()


                    'Die Startebene CornerPunkt schreiben
                    cmds.InsertionPointAfter(cmd)
                    ' The constructed plane gets the corner point and corner vector twice. The
                    ' first set goes into the PNT/VEC fields and the second into the POI/DIR
                    ' fields. The values use the default ToString of the doubles. Its name is
                    ' apart from "PLANE_", which the corner point's own dependent plane takes.
                    cmd = cmds.Add(OBTYPE.OB_CONST_PLANE, True)
                    cmd.Marked = True
                    cmd.ID = "STARTPLANE_" & Cornerpunkt.ID
                    cmd.PutText(Cornerpunkt.XVal.ToString, ENUM_FIELD_TYPES.FLD_PNT_0_0_X, 0)
                    cmd.PutText(Cornerpunkt.YVal.ToString, ENUM_FIELD_TYPES.FLD_PNT_0_0_Y, 0)
                    cmd.PutText(Cornerpunkt.ZVal.ToString, ENUM_FIELD_TYPES.FLD_PNT_0_0_Z, 0)
                    cmd.PutText(Cornerpunkt.XVec.ToString, ENUM_FIELD_TYPES.FLD_VEC_1_1_X, 0)
                    cmd.PutText(Cornerpunkt.YVec.ToString, ENUM_FIELD_TYPES.FLD_VEC_1_1_Y, 0)
                    cmd.PutText(Cornerpunkt.ZVec.ToString, ENUM_FIELD_TYPES.FLD_VEC_1_1_Z, 0)
                    cmd.PutText(Cornerpunkt.XVal.ToString, ENUM_FIELD_TYPES.FLD_POI0_0_X, 0)
                    cmd.PutText(Cornerpunkt.YVal.ToString, ENUM_FIELD_TYPES.FLD_POI0_0_Y, 0)
                    cmd.PutText(Cornerpunkt.ZVal.ToString, ENUM_FIELD_TYPES.FLD_POI0_0_Z, 0)
                    cmd.PutText(Cornerpunkt.XVec.ToString, ENUM_FIELD_TYPES.FLD_DIR1_0_X, 0)
                    cmd.PutText(Cornerpunkt.YVec.ToString, ENUM_FIELD_TYPES.FLD_DIR1_0_Y, 0)
                    cmd.PutText(Cornerpunkt.ZVec.ToString, ENUM_FIELD_TYPES.FLD_DIR1_0_Z, 0)

                    cmd.SetToggleString(2, ENUM_FIELD_TYPES.FLD_PLN_POINT_COUNT, 0)
                    cmd.SetToggleString(1, ENUM_FIELD_TYPES.FLD_PLN_DIR_COUNT, 0)
                    cmd.SetToggleString(1, ENUM_FIELD_TYPES.FLD_MODE, 0)

                    ' The point follows the line and the start plane because it references both
                    ' by name.
                    cmds.InsertionPointAfter(cmd)
                    cmd = cmds.Add(OBTYPE.OB_POINT, True)   'Das Vektorelement wird als OB_Point dargestellt
                    cmd.Marked = True
                    cmd.ID = Cornerpunkt.ID 'Nur den Namen setzen, vor dem Schreiben der Abhängigen Ebene, muss erst das Element schreiben
                    '     Element mit Daten füllen
                    cmd.SetToggleString(1, ENUM_FIELD_TYPES.FLD_CLC_PUNKT_TYPE, 0)

                    Dim fc = cmd.FeatureCommand
                    ' The point carries the cross-product vector and the corner coordinates as
                    ' passed in, the same values that went into the start plane.
                    fc.PutVector(FVECTOR_TYPES.FT_VECTOR_1, FDATA_DATASET.FD_DATASET_1, Cornerpunkt.XVec, Cornerpunkt.YVec, Cornerpunkt.ZVec)
                    fc.PutPoint(FPOINT_TYPES.FT_POINT_0, FDATA_DATASET.FD_DATASET_1, Cornerpunkt.XVal, Cornerpunkt.YVal, Cornerpunkt.ZVal)
                    cmd.PutText("LINE_" & Cornerpunkt.ID, ENUM_FIELD_TYPES.FLD_PLANE_IDA, 1)
                    cmd.PutText("STARTPLANE_" & Cornerpunkt.ID, ENUM_FIELD_TYPES.FLD_PLANE_IDA, 2)
                    cmd.SetToggleString(1, ENUM_FIELD_TYPES.FLD_MODE, 0)
                    cmd.SetToggleString(1, ENUM_FIELD_TYPES.FLD_ELEMENT_TYPE, 0)
                    cmd.SetToggleString(1, ENUM_FIELD_TYPES.FLD_SS_LN_AUTO_MEAS, 0)
                    cmd.ReDraw()


                    ' Comment line and quality criterion follow the corner point, before its own
                    ' plane.
                    SchreibeKommentareZeile(Cornerpunkt, myVALVIVIAPlanProperties.ZweiarmProgrammJaNein)
                    SchreibeZugehörendesQualitätskriterium(Cornerpunkt, myVALVIVIAPlanProperties.ZweiarmProgrammJaNein, False)

                    ' Its own plane refers to the corner point, so it follows the finished point.
                    SchreibeAbhängigeEbeneImElement(Cornerpunkt)
                End If
            Catch ex As Exception
                ' Errors are reported under this method's name; commands already written stay in
                ' the list.
                GenericExeptionMessage(ex, "SchreibenDerDreiCornerpunktElemente")
            End Try


        End Sub

        ''' <summary>
        '''         Schreibt vor der eigentlichen RPS-Teach-Schleife die Reglerbedingungs-Befehle
        ''' </summary>
        ''' <param name="elPmp">Das zu schreibende Element</param>
        ''' <param name="bcheckFeature"></param>
        ''' <remarks>
        '''   [    CMD    ]-----------------------------------
        '''        FLOWCTL
        '''        Assign,CHK_R16003139,If(R16003139.Z.OUTTOL,0,1)
        ''' 
        '''   [2    CMD    ]-----------------------------------
        '''        FLOWCTL
        '''        Assign,CHK_R16003139,If(R16003139.Y.OUTTOL,0,CHK_R16003139)
        ''' 
        '''   [3    CMD    ]-----------------------------------
        '''        FLOWCTL
        '''        Assign,CHK_R16003139,If(R16003139.X.OUTTOL,0,CHK_R16003139)
        ''' 
        '''   [4    CMD    ]-----------------------------------
        '''        REPEAT,IF,....,,CHK_R16003139 == 0,....,....,....,......,.,.,.,.,.,.,.,.,.,Y,0,.,0
        ''' 
        '''   [5    CMD    ]-----------------------------------
        '''        FLOWCTL
        '''        Assign,CHK_H_RPS_CHG,1
        ''' 
        ''' [6    CMD    ]-----------------------------------
        '''        FLOWCTL
        '''        Label,R16003139_DO
        ''' 
        ''' [7    CMD    ]-----------------------------------
        '''        STEP  ,....,... ,Y,0,.,0
        ''' 
        '''  </remarks>
        Public Sub SchreibeWiederHolschleifeFürHilfRPSPunkte(elPmp As PMPFeature, bcheckFeature As Boolean)
            Try
                ' With bcheckFeature False nothing is written, and cmd stays where it was.
                If bcheckFeature Then
                    ' What an in-tolerance axis assigns: 1 before the first assignment, then the
                    ' variable itself, so an earlier out-of-tolerance axis keeps it at 0.
                    Dim sInTol As String = "1"

                    'Verschiebung in X-Richtung
                    If elPmp.AlnInfo.AdjustFeature_f.X Or elPmp.AlnInfo.AdjustFeature_h.X Then
                        ' An X check is written when the X flag is set in either AdjustFeature_f
                        ' or AdjustFeature_h; Or evaluates both flags. The Y and Z blocks below
                        ' follow the same rule.
                        cmds.InsertionPointAfter(cmd)
                        cmd = cmds.Add(OBTYPE.OB_FLOWCTL, True) 'Steuerbefehl für eine Flusskontrolle(Label,Abfrage,Schleife,Funktion)
                        Dim flowCmd = cmd.FlowControlCommand
                        ' Every axis writes the same variable, CHK_ plus the element ID. At run
                        ' time the value is 0 when that axis or an axis assigned before it is out
                        ' of tolerance and 1 otherwise.
                        ' Example: R16003139 gives CHK_R16003139 = If(R16003139.X.OUTTOL,0,1).
                        flowCmd.SetLeftSideOfAssignment("CHK_" & elPmp.ID)
                        flowCmd.SetRightSideOfAssignment("If(" & elPmp.PCD_DimensionID & ".X.OUTTOL,0," & sInTol & ")")
                        sInTol = "CHK_" & elPmp.ID
                        cmd.Marked = True
                    End If


                    'Verschiebung in Y-Richtung
                    '  <MESSWERT_NENN TYP="1" NR="1" ACHSE="Y">1102.055</MESSWERT_NENN>

                    If elPmp.AlnInfo.AdjustFeature_f.Y Or elPmp.AlnInfo.AdjustFeature_h.Y Then
                        cmds.InsertionPointAfter(cmd)
                        cmd = cmds.Add(OBTYPE.OB_FLOWCTL, True) 'Steuerbefehl für eine Flusskontrolle(Label,Abfrage,Schleife,Funktion)
                        Dim flowCmd = cmd.FlowControlCommand
                        flowCmd.SetLeftSideOfAssignment("CHK_" & elPmp.ID)
                        ' Example with only Y and Z flagged: Y assigns If(D.Y.OUTTOL,0,1) and Z
                        ' assigns If(D.Z.OUTTOL,0,CHK_ID). Here D is PCD_DimensionID and ID is the
                        ' element ID, so the condition uses the dimension ID while the variable
                        ' uses the element ID.
                        flowCmd.SetRightSideOfAssignment("If(" & elPmp.PCD_DimensionID & ".Y.OUTTOL,0," & sInTol & ")")
                        sInTol = "CHK_" & elPmp.ID
                        cmd.Marked = True
                    End If

                    'Verschiebung in Z-Richtung
                    ' <MESSWERT_NENN TYP="1" NR="1" ACHSE="Z">-897.009</MESSWERT_NENN>

                    If elPmp.AlnInfo.AdjustFeature_f.Z Or elPmp.AlnInfo.AdjustFeature_h.Z Then
                        cmds.InsertionPointAfter(cmd)
                        cmd = cmds.Add(OBTYPE.OB_FLOWCTL, True) 'Steuerbefehl für eine Flusskontrolle(Label,Abfrage,Schleife,Funktion)
                        Dim flowCmd = cmd.FlowControlCommand
                        flowCmd.SetLeftSideOfAssignment("CHK_" & elPmp.ID)
                        flowCmd.SetRightSideOfAssignment("If(" & elPmp.PCD_DimensionID & ".Z.OUTTOL,0," & sInTol & ")")
                        sInTol = "CHK_" & elPmp.ID

                        cmd.Marked = True
                    End If

                    cmds.InsertionPointAfter(cmd)
                    ' The repeat runs while CHK_ plus the ID equals 0, that is, while any
                    ' assigned axis check is out of tolerance.
                    cmd = cmds.Add(OBTYPE.OB_REP, True) 'Steuerbefehl für eine Repeat-Schleife
                    Dim flowCmd1 = cmd.FlowControlCommand
                    flowCmd1.Expression = "CHK_" & elPmp.ID & " == 0"
                    cmd.Marked = True
                    cmd.ReDraw()

                    'Was in der Teachschleife gefunden wurde
                    '!! Muss Wiederholbar sein
                    cmd = cmds.Add(OBTYPE.OB_FLOWCTL, True) 'Steuerbefehl für eine Flusskontrolle(Label,Abfrage,Schleife,Funktion)

                    ' This assignment sets CHK_H_RPS_CHG to the constant 1, whatever the element.
                    Dim flowCmd2 = cmd.FlowControlCommand
                    flowCmd2.SetLeftSideOfAssignment("CHK_H_RPS_CHG")
                    flowCmd2.SetRightSideOfAssignment("1")

                    cmd.Marked = True
                    cmd.ReDraw()

                    'Hilfpunkt auf z-Richtung verschieben im Repeat
                    cmds.InsertionPointAfter(cmd)
                    cmd = cmds.Add(OBTYPE.OB_LABEL, True)
                    Dim c = cmd.FlowControlCommand
                    ' The label is the element ID plus _DO, so R16003139 gives R16003139_DO.
                    c.Label = elPmp.ID & "_DO"
                    cmd.Marked = True
                    cmd.ReDraw()

                    cmds.InsertionPointAfter(cmd)
                    ' A step command ends the block; no fields are set on it here.
                    cmd = cmds.Add(OBTYPE.OB_STEP, True)
                    cmd.Marked = True
                    cmd.ReDraw()
                End If
            Catch ex As Exception
                ' Errors are reported under this method's name; flow-control commands already
                ' added remain in the list.
                GenericExeptionMessage(ex, "SchreibeWiederHolschleifeFürHilfRPSPunkte")
            End Try
        End Sub

#End Region

    End Class
End Namespace
