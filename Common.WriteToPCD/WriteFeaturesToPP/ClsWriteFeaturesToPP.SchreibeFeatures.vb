' Appends measurement-program commands to the PCDLRN command list, one PMPFeature at a time. It
' writes generic features, constructed sets with a hidden distance, axis and 3D distances chosen
' by the Erule string, point comments, and GD&T dimension groups with axis, form, angle and
' position parts. Every method uses the class's shared cmds collection and current command cmd: it
' moves the insertion point after cmd, adds a command, reassigns cmd to it and leaves cmd on the
' last command added, so successive calls write their commands in call order. The constructed-set,
' distance and GD&T writers put each command on the master arm and switch it to the slave arm when
' bDualArm is set and the feature's YVal is positive. Every method catches all exceptions and
' reports them through GenericExeptionMessage with its own name, leaving in place any commands
' already added.
Option Explicit On

Imports System.Windows.Forms
Imports PCDLRN

Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.BasisKlassen._clsGlobalVar
Imports Common.PCDWrapper
Imports Common.CommonEnumerations

Namespace WriteFeaturesToPP
Partial Public Class ClsWriteFeaturesToPP

#Region "Sub's und Function's zum Schreiben der Features"


    ''' <summary>
    ''' Adds one generic feature command after cmd that carries the feature's ID, origin point and
    ''' direction vector, and hides it; cmd then points at the new feature.
    ''' </summary>
    Public Sub SubSchreibeGenericFeature(ByVal curEl As PMPFeature, ByVal bDualArm As Boolean)
        Try

            'Hinzufügen generisches Feature
            cmds.InsertionPointAfter(cmd)
            cmd = cmds.Add(OBTYPE.obGeneric, True)
            cmd.Marked = True

            cmd.ID = curEl.ID
            cmd.ShowIDOnCad = False

            cmd.SetMasterArm()

            ' Arm choice repeated for each command in this class: YVal 12.5 with bDualArm True
            ' gives the slave arm, while YVal 0 or bDualArm False keeps the master arm set just
            ' above. VB's And evaluates both operands here.
            If curEl.YVal > 0 And bDualArm Then
                cmd.SetSlaveArm()
            End If

            ' Only a Featuretyp of "PLAN" switches toggle 2 of the generic-feature field; every
            ' other type keeps that field's default.
            Select Case curEl.Featuretyp
                Case "PLAN"
                    cmd.SetToggleString(2, ENUM_FIELD_TYPES.eFTGENERICFEATURE, 0)
            End Select
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.eFTHIDE, 0)


            With cmd.FeatureCommand
                ' Although this line sits inside the With, it is a call on cmd itself, not on
                ' FeatureCommand; only PutVector and PutPoint use the With target.
                cmd.SetToggleString(1, ENUM_FIELD_TYPES.eFTGENERICFEATUREPTTYPE, 0)
                ' Vector and point are written zero-indexed from XVec/YVec/ZVec and
                ' XVal/YVal/ZVal, so the feature sits at the nominal position and direction given
                ' by the input.
                .PutVector(FVECTOR_TYPES.fvtD1Z, FDATA_DATASET.fddsZeroIndexed, curEl.XVec, curEl.YVec, curEl.ZVec)
                .PutPoint(FPOINT_TYPES.fptOrigin, FDATA_DATASET.fddsZeroIndexed, curEl.XVal, curEl.YVal, curEl.ZVal)
            End With
            cmd.ReDraw()

        Catch ex As Exception
            GenericExeptionMessage(ex, "subSchreibeGenericFeature")
        End Try

    End Sub


    ''' <summary>
    ''' Writes any comment lines first, then a constructed set whose members are the IDs in
    ''' CALCFeatureIDs, then a distance command bound to that set; cmd ends on the distance.
    ''' </summary>
    Public Sub SubSchreibeConstructedSet(ByVal curEl As PMPFeature, ByVal bDualArm As Boolean)
        Try
            SchreibeKommentareZeile(curEl, bDualArm)

            'Hinzufügen konstruiertes Set
            cmds.InsertionPointAfter(cmd)
            cmd = cmds.Add(OBTYPE.obConstructedSet, True)
            cmd.Marked = True

            cmd.ID = curEl.ID
            cmd.ShowIDOnCad = False

            cmd.SetMasterArm()
            If curEl.YVal > 0 And bDualArm Then
                cmd.SetSlaveArm()
            End If

            ' Members are written at 1-based slots, so ["A","B"] fills slots 1 and 2. An empty
            ' array adds a set with no members, and a Nothing array throws on Length, so the Catch
            ' skips the distance command.
            For i As Integer = 0 To curEl.CALCFeatureIDs.Length - 1
                cmd.PutText(curEl.CALCFeatureIDs(i), ENUM_FIELD_TYPES.eFTGENERICCONSTRUCTEDSET, i + 1)
            Next
            cmd.ReDraw()

            'Hinzufügen eines Abstandes zwischen Marker und Set zur Aufnahme des Oberen Maßes, 
            'die Lage des Abstandes spielt keine Rolle, da dieses ausgeblendet wird
            cmds.InsertionPointAfter(cmd)
            cmd = cmds.Add(OBTYPE.obDistancePoint, True)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.eFTGENERICHASSETSORDISTANCE, 0)
            cmd.SetToggleString(2, ENUM_FIELD_TYPES.eFTROUTEONLYFEATURE, 0)

            With cmd.DimensionCommand
                ' Feat1 names the set just added through its ID, which ties this distance to it;
                ' with nominal and minus at zero, only the upper tolerance DTolUp is carried.
                .Feat1 = curEl.ID
                .NOMINAL = 0
                .Minus = 0
                .Plus = curEl.DTolUp
            End With
            cmd.ReDraw()
        Catch ex As Exception
            GenericExeptionMessage(ex, "subSchreibeConstructedSet")
        End Try

    End Sub


    ''' <summary>
    ''' Writes the distances that the four-character Erule requests between Ref1 and Ref2: positions
    ''' 1, 2 and 3 request X, Y and Z axis distances, and position 0 requests a plain 3D distance.
    ''' </summary>
    Public Sub SubSchreibeFunktionsMass(ByVal curEl As PMPFeature, ByVal bDualArm As Boolean)
        Try
            SchreibeKommentareZeile(curEl, bDualArm)

            'Hinzufügen Funktionsmaße
            If curEl.Erule.IndexOf("X"c) = 1 Then
                cmds.InsertionPointAfter(cmd)
                ' Each axis block first adds an XYZ-distance command whose axis-distance-colour
                ' toggle differs per axis (3 for X, 1 for Y, 2 for Z), then adds the Distance3D
                ' that carries the values.
                cmd = cmds.Add(OBTYPE.obXYZDistance, True)
                cmd.Marked = True
                cmd.SetToggleString(3, ENUM_FIELD_TYPES.eFTAXISDISTANCECOLOR, 0)


                cmds.InsertionPointAfter(cmd)
                cmd = cmds.Add(OBTYPE.obDistance3D, True)
                cmd.Marked = True


                cmd.ShowIDOnCad = False

                cmd.SetMasterArm()
                If curEl.YVal > 0 And bDualArm Then
                    cmd.SetSlaveArm()
                End If


                ' Measured parallel along X, with XVal as nominal and the X tolerances as limits;
                ' the Y and Z blocks below mirror this with their own axis, value and tolerances.
                With cmd.DimensionCommand
                    .Feat1 = curEl.Ref1
                    .Feat2 = curEl.Ref2
                    .AXIS = ENUM_DIM_AXISTYPE.dtpX
                    .ParallelPerpendicular = ENUM_DIM_PERP_PARALLEL.dtpParallelElmnts
                    .NOMINAL = curEl.XVal
                    .Minus = curEl.XTolLo
                    .Plus = curEl.XTolUp
                End With
                cmd.ReDraw()
            End If

            If curEl.Erule.IndexOf("Y"c) = 2 Then
                cmds.InsertionPointAfter(cmd)
                cmd = cmds.Add(OBTYPE.obXYZDistance, True)
                cmd.Marked = True
                cmd.SetToggleString(1, ENUM_FIELD_TYPES.eFTAXISDISTANCECOLOR, 0)

                cmds.InsertionPointAfter(cmd)
                cmd = cmds.Add(OBTYPE.obDistance3D, True)
                cmd.Marked = True


                cmd.ShowIDOnCad = False
                cmd.SetMasterArm()
                If curEl.YVal > 0 And bDualArm Then
                    cmd.SetSlaveArm()
                End If


                With cmd.DimensionCommand
                    .Feat1 = curEl.Ref1
                    .Feat2 = curEl.Ref2
                    .AXIS = ENUM_DIM_AXISTYPE.dtpY
                    .ParallelPerpendicular = ENUM_DIM_PERP_PARALLEL.dtpParallelElmnts

                    .NOMINAL = curEl.YVal
                    .Minus = curEl.YTolLo
                    .Plus = curEl.YTolUp
                End With
                cmd.ReDraw()
            End If

            If curEl.Erule.IndexOf("Z"c) = 3 Then
                cmds.InsertionPointAfter(cmd)
                cmd = cmds.Add(OBTYPE.obXYZDistance, True)
                cmd.Marked = True
                cmd.SetToggleString(2, ENUM_FIELD_TYPES.eFTAXISDISTANCECOLOR, 0)

                cmds.InsertionPointAfter(cmd)
                cmd = cmds.Add(OBTYPE.obDistance3D, True)
                cmd.Marked = True


                cmd.ShowIDOnCad = False
                cmd.SetMasterArm()
                If curEl.YVal > 0 And bDualArm Then
                    cmd.SetSlaveArm()
                End If


                With cmd.DimensionCommand
                    .Feat1 = curEl.Ref1
                    .Feat2 = curEl.Ref2
                    .AXIS = ENUM_DIM_AXISTYPE.dtpZ
                    .ParallelPerpendicular = ENUM_DIM_PERP_PARALLEL.dtpParallelElmnts
                    .NOMINAL = curEl.ZVal
                    .Minus = curEl.ZTolLo
                    .Plus = curEl.ZTolUp
                End With
                cmd.ReDraw()
            End If

            ' E is checked at index 0, yet its distance is written last, after any axis distances.
            ' It has no XYZ-distance companion and no axis, and uses DVal with the D tolerances.
            If curEl.Erule.IndexOf("E"c) = 0 Then
                cmds.InsertionPointAfter(cmd)
                cmd = cmds.Add(OBTYPE.obDistance3D, True)
                cmd.Marked = True
                cmd.ShowIDOnCad = False
                cmd.SetMasterArm()
                If curEl.YVal > 0 And bDualArm Then
                    cmd.SetSlaveArm()
                End If


                With cmd.DimensionCommand
                    .Feat1 = curEl.Ref1
                    .Feat2 = curEl.Ref2
                    .NOMINAL = curEl.DVal
                    .Minus = curEl.DTolLo
                    .Plus = curEl.DTolUp
                End With
                cmd.ReDraw()
            End If
        Catch ex As Exception
            GenericExeptionMessage(ex, "subSchreibeFunktionsMass")
        End Try

    End Sub

    ''' <summary>
    ''' Adds one point-comment command that holds T1 to T3 as separate lines and leaves cmd on it.
    ''' Callers run this before adding their own command, so the comment comes first.
    ''' </summary>
    Public Sub SchreibeKommentareZeile(ByVal curEl As PMPFeature, ByVal bDualArm As Boolean)
        Try
            ' A comment is written only when at least one of T1 to T3 is non-empty. In VB, a Nothing string compares
            ' equal to "", so Nothing behaves like empty.
            If curEl.T1 <> "" Or curEl.T2 <> "" Or curEl.T3 <> "" Then

                cmds.InsertionPointAfter(cmd)
                cmd = cmds.Add(OBTYPE.obComment, True)
                cmd.SetMasterArm()
                If curEl.YVal > 0 And bDualArm Then
                    cmd.SetSlaveArm()
                End If


                With cmd.CommentCommand
                    .CommentType = ENUM_PCD_COMMENT_TYPES.ePointCommentType
                    Dim i As Integer = 1
                    If curEl.T1 <> "" Then
                        .SetLine(i, curEl.T1)
                        i = i + 1
                    End If
                    If curEl.T2 <> "" Then
                        .SetLine(i, curEl.T2)
                        i = i + 1
                    End If
                    If curEl.T3 <> "" Then
                        .SetLine(i, curEl.T3)
                        i = i + 1
                    End If
                End With
                cmd.Marked = True
                cmd.ReDraw()

            End If
        Catch ex As Exception
            GenericExeptionMessage(ex, "SchreibeKommentareZeile")
        End Try

    End Sub


    ''' <summary>
    ''' Builds a GD&amp;T dimension group for Elpmp: a header command, axis parts, a type-specific
    ''' plane or diameter part, an angle part and optionally a true-position set, chosen from Erule,
    ''' the feature type and the plan properties. It writes the final header ID back into
    ''' Elpmp.PCD_DimensionID.
    ''' </summary>
    Public Sub SchreibeZugehörendesQualitätskriterium(ByRef Elpmp As PMPFeature, ByVal bDualArm As Boolean, Optional bWriteAfterIterativeAlignment As Boolean = False)
        Try

            ' A Nothing Elpmp only produces this message; execution continues, the first member
            ' access below throws, and the Catch reports it.
            If Elpmp Is Nothing Then MessageBox.Show("Elpmp Is Nothing")

            cmds.InsertionPointAfter(cmd)
            cmd = cmds.Add(OBTYPE.obGDTDimension, True)
            cmd.SetMasterArm()
            If Elpmp.YVal > 0 And bDualArm Then
                cmd.SetSlaveArm()
            End If
            If cmd Is Nothing Then MessageBox.Show("Cmd Is Nothing")

            ' With evaluates cmd.DimensionCommand once, so every unqualified member up to the
            ' matching End With targets the header dimension, even after cmd is reassigned to
            ' sub-commands.
            With cmd.DimensionCommand


                ' The localized display names are read so that Merkmalname can be compared with
                ' the option text in the current language.
                Dim DisplayLableID = res.Read_ResX(m_Language, "Displayname_MerkmalID_Option1")
                Dim DisplayLableFeatureID = res.Read_ResX(m_Language, "Displayname_MerkmalID_Option2")
                Select Case myVALVIVIAPlanProperties.Merkmalname

                    Case DisplayLableID
                    'IDs sind Ok!
                    Case DisplayLableFeatureID
                        Dim newID As String = ""
                        ' Option 2 keeps only the non-digit characters of the assigned ID and
                        ' appends "_" plus the feature ID, so "LNS1" with Elpmp.ID "P100" becomes
                        ' "LNS_P100". Any other Merkmalname leaves the ID unchanged.
                        For Each sign In .ID
                            If Char.IsDigit(sign) = False Then
                                newID = newID & sign
                            End If
                        Next
                        .ID = newID & "_" & Elpmp.ID
                End Select

                'Mantis - 7082 12.02.2018
                Elpmp.PCD_DimensionID = .ID 'PCD-ID des Merkmals speichern (z.B. 'LNS1')

                .Feat1 = Elpmp.ID

                ' Mantis - 7572
                If bWriteAfterIterativeAlignment = False AndAlso Elpmp.AlnInfo IsNot Nothing Then
                    .Feat1 = "HF_" + Elpmp.ID
                    cmd.SetToggleString(4, ENUM_FIELD_TYPES.eFTGDTDIMTRUEPOSMODIFIER, 0)
                End If

                If Elpmp.Erule = "NONE" Then
                    cmd.SetToggleString(4, ENUM_FIELD_TYPES.eFTGDTDIMTRUEPOSMODIFIER, 0)
                End If

                cmd.Marked = True

                Dim ExX As String = ""
                Dim ExY As String = ""
                Dim ExZ As String = ""
                Dim ExDP As String = ""
                ' With ERuleJaNein on, Erule characters 0 to 3 become the form/position flag and
                ' the X, Y and Z flags: "PX-Z" gives ExDP "P", ExX "X", ExY "-" and ExZ "Z". An
                ' Erule shorter than four characters throws here, after the header was already
                ' added.
                If myVALVIVIAPlanProperties.ERuleJaNein = True Then
                    ExDP = Elpmp.Erule.Chars(0)
                    ExX = Elpmp.Erule.Chars(1)
                    ExY = Elpmp.Erule.Chars(2)
                    ExZ = Elpmp.Erule.Chars(3)
                Else
                    'In den Strukturelementen ist diese Abfrage unabhängig vom Merkmal, da in den Elementen direkt das Merkmal angezeugt ist P bei Position usw
                    'sonst is H bei iterative Alignment bei jedem Merkmal angezeigt
                    ExDP = "P"
                End If

                ' For types 648, 650, 651 and 654 after iterative alignment, ExDP becomes "_",
                ' which matches neither "P" nor "D". The true-position set below is then always
                ' skipped, and the diameter parts are written only when ERuleJaNein is off.
                If bWriteAfterIterativeAlignment = True Then

                    Select Case Elpmp.PCDFeaturetyp
                        Case 648, 650, 651, 654
                            ExDP = "_" 'Ungültiges Optionszeichen deaktivieren nach Rollout 11
                    End Select

                End If

                ' Each axis part is added when its flag letter is present, or when ERuleJaNein is
                ' off, which writes all three. These parts are added without another
                ' InsertionPointAfter call and carry that axis's tolerances.
                If ExX = "X" Or myVALVIVIAPlanProperties.ERuleJaNein = False Then
                    cmd = cmds.Add(OBTYPE.obGDTDimensionAxisX, True)
                    cmd.SetMasterArm()
                    If Elpmp.YVal > 0 And bDualArm Then
                        cmd.SetSlaveArm()
                    End If


                    With cmd.DimensionCommand
                        .Plus = Elpmp.XTolUp 'PCDLRN-Parameter gleich PCDParameter
                        .Minus = Elpmp.XTolLo 'PCDLRN-Parameter gleich PCDParameter
                    End With
                    cmd.Marked = True

                End If

                If ExY = "Y" Or myVALVIVIAPlanProperties.ERuleJaNein = False Then
                    cmd = cmds.Add(OBTYPE.obGDTDimensionAxisY, True)
                    cmd.SetMasterArm()
                    If Elpmp.YVal > 0 And bDualArm Then
                        cmd.SetSlaveArm()
                    End If

                    With cmd.DimensionCommand
                        .Plus = Elpmp.YTolUp 'PCDLRN-Parameter gleich PCDParameter
                        .Minus = Elpmp.YTolLo 'PCDLRN-Parameter gleich PCDParameter

                    End With
                    cmd.Marked = True
                End If

                If ExZ = "Z" Or myVALVIVIAPlanProperties.ERuleJaNein = False Then
                    cmd = cmds.Add(OBTYPE.obGDTDimensionAxisZ, True)
                    cmd.SetMasterArm()
                    If Elpmp.YVal > 0 And bDualArm Then
                        cmd.SetSlaveArm()
                    End If

                    With cmd.DimensionCommand
                        .Plus = Elpmp.ZTolUp 'PCDLRN-Parameter gleich PCDParameter
                        .Minus = Elpmp.ZTolLo 'PCDLRN-Parameter gleich PCDParameter

                    End With
                    cmd.Marked = True
                End If

                'An dieser Stelle gibt es keine richtige Unterscheidung zwischen Gruppe und Gruppe/Gruppe

                Select Case Elpmp.PCDFeaturetyp
                    ' Only types 641 and 642 get a plane part, 648 a diameter part, and 650 and
                    ' 651 both a diameter and a diameter-axis part, all with the D tolerances; any
                    ' other type adds nothing here.
                    Case 641, 642 'nicht Tangentialebene und geschnittene Tangentialebene
                        If ExDP = "P" Or myVALVIVIAPlanProperties.ERuleJaNein = False Then
                            cmd = cmds.Add(OBTYPE.obGDTDimensionPlane, True)
                            cmd.SetMasterArm()
                            If Elpmp.YVal > 0 And bDualArm Then
                                cmd.SetSlaveArm()
                            End If

                            With cmd.DimensionCommand
                                .Plus = Elpmp.DTolUp 'PCDLRN-Parameter gleich PCDParameter
                                .Minus = Elpmp.DTolLo 'PCDLRN-Parameter gleich PCDParameter

                            End With
                            cmd.Marked = True
                        End If
                    Case 648 'Tangentialebene
                        If ExDP = "D" Or myVALVIVIAPlanProperties.ERuleJaNein = False Then
                            cmd = cmds.Add(OBTYPE.obGDTDimensionDiameter, True)
                            cmd.SetMasterArm()
                            If Elpmp.YVal > 0 And bDualArm Then
                                cmd.SetSlaveArm()
                            End If

                            With cmd.DimensionCommand
                                .Plus = Elpmp.DTolUp 'PCDLRN-Parameter gleich PCDParameter
                                .Minus = Elpmp.DTolLo 'PCDLRN-Parameter gleich PCDParameter

                            End With
                            cmd.Marked = True
                        End If
                    Case 650, 651
                        If ExDP = "D" Or myVALVIVIAPlanProperties.ERuleJaNein = False Then
                            cmd = cmds.Add(OBTYPE.obGDTDimensionDiameter, True)
                            cmd.SetMasterArm()

                            With cmd.DimensionCommand
                                If Elpmp.YVal > 0 And bDualArm Then
                                    cmd.SetSlaveArm()
                                End If
                                .Plus = Elpmp.DTolUp 'PCDLRN-Parameter gleich PCDParameter
                                .Minus = Elpmp.DTolLo 'PCDLRN-Parameter gleich PCDParameter

                            End With
                            cmd.Marked = True

                            cmd = cmds.Add(OBTYPE.obGDTDimensionDiameterAxis, True)
                            cmd.SetMasterArm()
                            If Elpmp.YVal > 0 And bDualArm Then
                                cmd.SetSlaveArm()
                            End If

                            With cmd.DimensionCommand
                                .Plus = Elpmp.DTolUp 'PCDLRN-Parameter gleich PCDParameter
                                .Minus = Elpmp.DTolLo 'PCDLRN-Parameter gleich PCDParameter

                            End With
                            cmd.Marked = True

                        End If

                End Select

                'AngleCommands
                cmd = cmds.Add(OBTYPE.obGDTDimensionAngle, True)
                cmd.SetMasterArm()
                If Elpmp.YVal > 0 And bDualArm Then
                    cmd.SetSlaveArm()
                End If

                ' The angle part just added is written for every feature, whatever its Erule or
                ' type, and is redrawn before the optional position set.
                cmd.Marked = True
                cmd.ReDraw()

                'Positioncommands
                If ExDP = "P" And myVALVIVIAPlanProperties.PositionJaNein = True Then

                    ' The true-position set is written only when ExDP is "P" and PositionJaNein is
                    ' on. With ERuleJaNein off, ExDP defaults to "P" unless the
                    ' iterative-alignment override replaced it.
                    cmd = cmds.Add(OBTYPE.obGDTDimensionTruPos, True)
                    cmd.SetMasterArm()
                    If Elpmp.YVal > 0 And bDualArm Then
                        cmd.SetSlaveArm()
                    End If
                    With cmd.DimensionCommand

                        Select Case myVALVIVIAPlanProperties.Merkmalname

                            ' This inner With targets the new TruPos command, so option 2 renames
                            ' it to "POS_" plus the feature ID, for example "POS_P100", without
                            ' touching the header's ID. The resource strings are read again for
                            ' each comparison.
                            Case res.Read_ResX(m_Language, "Displayname_MerkmalID_Option1")
                            'IDs sind Ok!
                            Case res.Read_ResX(m_Language, "Displayname_MerkmalID_Option2")
                                .ID = "POS_" & Elpmp.ID
                        End Select

                        ' Feat1 here is always the plain feature ID, even when the header used the
                        ' "HF_" prefix.
                        .Feat1 = Elpmp.ID
                    End With
                    cmd.Marked = True

                    cmd = cmds.Add(OBTYPE.obGDTDimensionTruPos21, True)
                    cmd.SetMasterArm()
                    If Elpmp.YVal > 0 And bDualArm Then
                        cmd.SetSlaveArm()
                    End If

                    With cmd.DimensionCommand
                        .TruePositionModifier = (ENUM_DIM_TP_MODIFIER.dtpNone)

                        ' The position tolerance comes from PTol, and the true-position modifier
                        ' is set to none.
                        .Plus = Elpmp.PTol 'PCDLRN-Parameter gleich PCDParameter

                    End With
                    cmd.Marked = True

                    cmd = cmds.Add(OBTYPE.obGDTDimensionTruPosFeat, True)
                    cmd.SetMasterArm()
                    If Elpmp.YVal > 0 And bDualArm Then
                        cmd.SetSlaveArm()
                    End If
                    cmd.Marked = True
                    ' The position-feature part closes the set and is redrawn, and cmd stays on it
                    ' for the next writer.
                    cmd.ReDraw()
                End If
            End With


        Catch ex As Exception
            GenericExeptionMessage(ex, "SchreibeZugehörendesQualitätskriterium")
        End Try

    End Sub

#End Region


End Class
End Namespace
