' Sorts a set of features into alignment and regular features, checks that the alignment markings
' are complete, and picks the level, rotate and origin axes for a 3-2-1 alignment.
' FktCheckIfAlignmentIsValid looks for a token starting with "RPS" in T1, T2 or T3 of each
' feature. It takes the first word that begins with F, f, H or h as the alignment string and turns
' its letters into per-axis flags on the feature's AlnInfo. It then checks the counts and calls
' FindTheLevelRotateOriginFeatures. That routine sets IsLevel, IsRotate and IsOrigin on the same
' feature objects and hands the axis letters back through ByRef strings.
' RecallThePRSFeaturesAs_CONSTFeatures_AfterTheAlignmentWasExecuted separately chains new commands
' after the shared cmd, one for each alignment feature.
Option Strict Off
Imports System.Drawing
Imports System.Windows.Forms
Imports Common.PCDWrapper
Imports Common.BasisKlassen
Imports Common.EllaVel
Imports Common.CommonEnumerations
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.ProcessThePPCommands.ProcessThePPCommands

Imports Common.Localization.Localization


Imports Common.ProcessThePPCommands

Namespace WriteFeaturesToPP
    Partial Public Class ClsWriteFeaturesToPP

#Region "Create _ PP program"
        ''' <summary>
        ''' Fills elPMPAlnFeatures and elPMPRegularFeatures from allPMPFeatures and returns the
        ''' level, rotate and origin axis letters through sFAxis3, sHAxis2 and sHAxis1. It returns
        ''' True only when all three count checks pass. Each failure adds a hint to sErrorString,
        ''' and any exception is reported and gives False.
        ''' </summary>
        Function FktCheckIfAlignmentIsValid(ByRef sFAxis3 As String, ByRef sHAxis2 As String, ByRef sHAxis1 As String, ByRef elPMPAlnFeatures As PMPFeatures, ByRef elPMPRegularFeatures As PMPFeatures, ByRef sErrorString As String, ByRef allPMPFeatures As PMPFeatures) As Boolean
            ' Stays False on every early jump to ExitLBL and on exceptions. It is set only after
            ' the last check passes.
            Dim tmpResponse As Boolean = False
            Try
                '-------------------------------------------  Split out the Alignment Features  -------------------------------------------
                'split out the features for the Alignment and put all Alignment Features in [elPMPAlnFeatures]

                Dim oAlnFeature As New PMPFeature
                Dim oPMPAlnInfo As New PMPAlnInfo

                ' A feature with no "RPS" token goes straight to the regular list. A feature with
                ' such a token goes to the alignment list once an alignment word is found in it.
                For Each oAlnFeature In allPMPFeatures
                    Dim FeatureElements() As String = {}
                    Dim bRPSFounded As Boolean = False
                    Dim sRPSPrototyp As String = ""
                    ' T1, T2 and T3 are checked in that order. When more than one starts with
                    ' "RPS", the later one overwrites sRPSPrototyp and wins. The length test keeps
                    ' Substring from throwing on strings shorter than three characters.
                    If oAlnFeature.T1 IsNot Nothing Then
                        If oAlnFeature.T1.Length >= 3 Then
                            If oAlnFeature.T1.Substring(0, 3) = "RPS" Then
                                sRPSPrototyp = oAlnFeature.T1
                                bRPSFounded = True
                            End If
                        End If
                    End If
                    If oAlnFeature.T2 IsNot Nothing Then
                        If oAlnFeature.T2.Length >= 3 Then
                            If oAlnFeature.T2.Substring(0, 3) = "RPS" Then
                                sRPSPrototyp = oAlnFeature.T2
                                bRPSFounded = True
                            End If
                        End If
                    End If
                    If oAlnFeature.T3 IsNot Nothing Then
                        If oAlnFeature.T3.Length >= 3 Then
                            If oAlnFeature.T3.Substring(0, 3) = "RPS" Then
                                sRPSPrototyp = oAlnFeature.T3
                                bRPSFounded = True
                            End If
                        End If
                    End If
                    If bRPSFounded Then
                        '--------------------
                        FeatureElements = sRPSPrototyp.Split(CType(" ", Char))
                        CleanArray(FeatureElements)
                        'now loop through all the Feature Elements of this PCD Feature

                        Dim AlignIndex1 As Integer = 0
                        Dim tmpElement As String

                        ' Only the first word whose first character is F, f, H or h is used; Exit
                        ' For ignores any later ones. IndexOfAny = 0 means the letter is at the
                        ' start of the word, so "RPS Fz Hxy" yields "Fz". Element 0 always begins
                        ' with "RPS", so it can never match.
                        For iIndex1 = 0 To FeatureElements.Length - 1 Step 1
                            tmpElement = FeatureElements(iIndex1)

                            'check if the Element is an ALIGNMENT (Hauptaussrichtung)
                            If tmpElement.IndexOfAny(CType("FfHh", Char())) = 0 Then
                                AlignIndex1 = iIndex1
                                ' Each matching feature gets a new AlnInfo object of its own. All
                                ' later flags are written into that object through the feature
                                ' stored in elPMPAlnFeatures.
                                oPMPAlnInfo = New PMPAlnInfo
                                oPMPAlnInfo.AlnString = tmpElement
                                oAlnFeature.AlnInfo = oPMPAlnInfo
                                elPMPAlnFeatures.Add(oAlnFeature)
                                Exit For

                            End If
                        Next iIndex1


                        ' AlignIndex1 keeps its start value 0 when no word matched, because
                        ' element 0 cannot match. So 0 here means "RPS" was present but no
                        ' alignment word followed it.
                        If AlignIndex1 <= 0 Then            'keine Alignment Feature gefunden
                            elPMPRegularFeatures.Add(oAlnFeature)
                        End If
                        '----------------------
                    Else
                        elPMPRegularFeatures.Add(oAlnFeature)
                    End If
                Next oAlnFeature

                '-------------------------------------------   Create the new 3-2-1   --------------------------------------------
                Dim elPMPFeature1 As PMPFeature

                '-------------------------------------------    Alignment Feature Type analysieren und speichern   -------------------------------------------
                Dim iCntF, iCntH, iCntSmallf, iCntSmallh As Integer
                ' These totals run across all alignment features, not per feature. They count the
                ' axis letters that follow each group letter.
                iCntF = 0    'zum zählen alle Kombinationen im Alignment
                iCntH = 0    'zum zählen alle Kombinationen im Alignment
                iCntSmallf = 0
                iCntSmallh = 0
                For Each elPMPFeature1 In elPMPAlnFeatures
                    Dim oAlnAxisH As New PMPAlnAxis
                    Dim oAlnAxisF As New PMPAlnAxis
                    Dim oAdjustAxish As New PMPAlnAxis
                    Dim oAdjustAxisf As New PMPAlnAxis
                    ' Reads the alignment string one character at a time as a small state machine.
                    ' F, H, f or h selects the current group. Each x, y or z after it sets that
                    ' axis in the group's object and raises the group's counter, and any other
                    ' character is ignored. Example: "Hxy" adds 2 to iCntH and sets AlnFeature_H.X
                    ' and AlnFeature_H.Y.
                    Dim chAlignElement As CharEnumerator = elPMPFeature1.AlnInfo.AlnString.GetEnumerator
                    'find out where the Alignment for each feature goes Haupt-Aufnahme or Fein-Aufnahme

                    Dim bH, bF, bSmallf, bSmallh As Boolean
                    bH = False
                    bF = False
                    bSmallf = False
                    bSmallh = False
                    While chAlignElement.MoveNext
                        Select Case chAlignElement.Current
                            ' The match is case-sensitive. Uppercase H and F both mark the feature
                            ' as IsHauptaufnahmepunkt, which is the only thing the later axis
                            ' count looks at. Lowercase h and f set only IsSmallh or IsSmallf.
                            Case CType("H", Char)
                                bH = True
                                bF = False
                                bSmallf = False
                                bSmallh = False
                                elPMPFeature1.AlnInfo.IsHauptaufnahmepunkt = True
                            Case CType("F", Char)
                                bH = False
                                bF = True
                                bSmallf = False
                                bSmallh = False
                                elPMPFeature1.AlnInfo.IsHauptaufnahmepunkt = True
                            Case CType("h", Char)
                                bH = False
                                bF = False
                                bSmallf = False
                                bSmallh = True
                                elPMPFeature1.AlnInfo.IsSmallh = True
                            Case CType("f", Char)
                                bH = False
                                bF = False
                                bSmallf = True
                                bSmallh = False
                                elPMPFeature1.AlnInfo.IsSmallf = True
                            Case CType("x", Char)
                                If bH Then
                                    iCntH += 1
                                    oAlnAxisH.X = True
                                ElseIf bF Then
                                    iCntF += 1
                                    oAlnAxisF.X = True
                                ElseIf bSmallh Then
                                    iCntSmallh += 1
                                    oAdjustAxish.X = True
                                ElseIf bSmallf Then
                                    iCntSmallf += 1
                                    oAdjustAxisf.X = True
                                End If
                            Case CType("y", Char)
                                If bH Then
                                    iCntH += 1
                                    oAlnAxisH.Y = True
                                ElseIf bF Then
                                    iCntF += 1
                                    oAlnAxisF.Y = True
                                ElseIf bSmallh Then
                                    iCntSmallh += 1
                                    oAdjustAxish.Y = True
                                ElseIf bSmallf Then
                                    iCntSmallf += 1
                                    oAdjustAxisf.Y = True
                                End If
                            Case CType("z", Char)
                                If bH Then
                                    iCntH += 1
                                    oAlnAxisH.Z = True
                                ElseIf bF Then
                                    iCntF += 1
                                    oAlnAxisF.Z = True
                                ElseIf bSmallh Then
                                    iCntSmallh += 1
                                    oAdjustAxish.Z = True
                                ElseIf bSmallf Then
                                    iCntSmallf += 1
                                    oAdjustAxisf.Z = True
                                End If
                            Case Else
                                'nix
                        End Select

                    End While  'each char

                    ' All four axis objects are assigned even when none of their flags were set.
                    ' This lets the later loops read AlnFeature_F and AlnFeature_H without
                    ' checking for Nothing.
                    elPMPFeature1.AlnInfo.AlnFeature_H = oAlnAxisH
                    elPMPFeature1.AlnInfo.AlnFeature_F = oAlnAxisF
                    elPMPFeature1.AlnInfo.AdjustFeature_h = oAdjustAxish
                    elPMPFeature1.AlnInfo.AdjustFeature_f = oAdjustAxisf

                Next elPMPFeature1  'for Alignment element

                '-------------------------------------------       Nochmal überprüfung, ob das Alignment-Set vollständig vorhanden ist   -------------------------------------------
                Dim bAlignmentSetComplete As Boolean = True
                ' At least three axis letters must follow F, counted across all features. For
                ' example, three features marked "Fz" give iCntF = 3.
                If iCntF < 3 Then
                    Dim sHint As String = res.Read_ResX(m_Language, "msgNotEnoughLevelFeatures")
                    System.Windows.Forms.MessageBox.Show(res.Read_ResX(m_Language, "msgNotEnoughLevelFeatures"), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    sErrorString &= vbNewLine & sHint
                    bAlignmentSetComplete = False
                    GoTo ExitLBL
                End If
                ' F and H letters together must reach six. For example, three "Fz" plus "Hxy" plus
                ' "Hy" gives 3 + 3 = 6. Like the check above, a failure shows a message box, adds
                ' the hint and jumps to ExitLBL.
                If iCntF + iCntH < 6 Then
                    Dim sHint As String = res.Read_ResX(m_Language, "msgNotEnoughHauptaufnahmepunkte")
                    System.Windows.Forms.MessageBox.Show(sHint, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    sErrorString &= vbNewLine & sHint
                    bAlignmentSetComplete = False
                    GoTo ExitLBL
                End If

                '----------------------------------------------------------------------------------------------------------------------------------------'
                'bestimmte Features für Level, Rotate und Origin auswerten 
                '----------------------------------------------------------------------------------------------------------------------------------------'
                '   wir setzen immer HpP dazu und gehen wieder in der F-H-H-F Reihenfolge nach, wenn danach z.B. 
                '   H-h als Regel verwendet wird oder auch nur f-f, muss ein HP definiert werden, der oberste, 
                '   falls in z.B. die 3-2-1 Methode verwendet wird Wird innerhalb der Matrix eine Zeile nicht vergeben, 
                '   muss dort auch keine Alignment Methode vorhanden sein, aber es können auch mehrere sein'

                Dim iCntXAxisHFound As Integer = 0
                Dim iCntYAxisHFound As Integer = 0
                Dim iCntZAxisHFound As Integer = 0

                ' Counts, per axis, how many F or H flags are set on features marked
                ' IsHauptaufnahmepunkt. Despite the variable names, F flags are included. Example:
                ' Fz, Fz, Fz, Hxy, Hy gives X = 1, Y = 2, Z = 3.
                For Each elPMPFeature1 In elPMPAlnFeatures
                    If elPMPFeature1.AlnInfo.IsHauptaufnahmepunkt = True Then
                        If elPMPFeature1.AlnInfo.AlnFeature_F.X = True Then
                            iCntXAxisHFound += 1
                        End If
                        If elPMPFeature1.AlnInfo.AlnFeature_F.Y = True Then
                            iCntYAxisHFound += 1
                        End If
                        If elPMPFeature1.AlnInfo.AlnFeature_F.Z = True Then
                            iCntZAxisHFound += 1
                        End If

                        If elPMPFeature1.AlnInfo.AlnFeature_H.X = True Then
                            iCntXAxisHFound += 1
                        End If
                        If elPMPFeature1.AlnInfo.AlnFeature_H.Y = True Then
                            iCntYAxisHFound += 1
                        End If
                        If elPMPFeature1.AlnInfo.AlnFeature_H.Z = True Then
                            iCntZAxisHFound += 1
                        End If

                    End If

                Next elPMPFeature1

                ' With the counts X = 1, Y = 2, Z = 3, Z becomes the level axis, Y the rotate axis
                ' and X the origin axis. The three ByRef strings receive "Z", "Y" and "X" in that
                ' order.
                FindTheLevelRotateOriginFeatures(elPMPAlnFeatures, iCntXAxisHFound, iCntYAxisHFound, iCntZAxisHFound, sFAxis3, sHAxis2, sHAxis1)

                'zur Sicherheit nochmal prüfen ob immer 3 Level vorhanden sind
                Dim iCntLevelCheck, iCntRotateCheck, iCntOriginCheck As Integer
                iCntLevelCheck = 0
                iCntRotateCheck = 0
                iCntOriginCheck = 0
                ' Counts the roles that FindTheLevelRotateOriginFeatures actually assigned. In the
                ' example, the three Fz features are level, Hxy and Hy are rotate, and Hxy is also
                ' origin, giving 3, 2 and 1. One feature may hold more than one role.
                For Each elPMPFeature1 In elPMPAlnFeatures
                    If elPMPFeature1.AlnInfo.IsLevel = True Then
                        iCntLevelCheck += 1
                    End If
                    If elPMPFeature1.AlnInfo.IsRotate = True Then
                        iCntRotateCheck += 1
                    End If
                    If elPMPFeature1.AlnInfo.IsOrigin = True Then
                        iCntOriginCheck += 1
                    End If
                Next elPMPFeature1
                If iCntLevelCheck < 3 Or iCntRotateCheck < 2 Or iCntOriginCheck < 1 Then
                    Dim sHint As String = res.Read_ResX(m_Language, "msgErrorInAlignmentVerification_ERRORNotEnoughLevelRotateOriginFeatures")
                    ' Unlike the two earlier checks, this failure shows no message box. It only
                    ' adds the hint and the three counts to sErrorString.
                    sErrorString &= vbNewLine & sHint &
                vbNewLine & vbNewLine & "FindTheLevelRotateOriginFeatures" &
                vbNewLine & "Level  : " & iCntLevelCheck &
                vbNewLine & "Rotate : " & iCntRotateCheck &
                vbNewLine & "Origin : " & iCntOriginCheck & vbNewLine & vbNewLine
                    bAlignmentSetComplete = False
                    GoTo ExitLBL
                End If

                tmpResponse = bAlignmentSetComplete

' The label sits inside the Try block, so every GoTo skips straight to Return with tmpResponse
' still False.
ExitLBL:
            Catch exp As Exception
                GenericExeptionMessage(exp, "fktCheckIfAlignmentIsValid")
            End Try

            Return tmpResponse

        End Function
        ''' <summary>
        ''' Picks the level axis as one whose count is at least 3 and the rotate axis as one whose
        ''' count is exactly 2, then takes the remaining axis as origin without checking its count.
        ''' The three Ifs are independent and no flag is ever cleared. If more than one condition
        ''' holds, a later block overwrites the strings and adds more flags. If no axis reaches 3,
        ''' or no other axis has exactly 2, nothing is set, and the caller's role check then fails.
        ''' </summary>
        Private Sub FindTheLevelRotateOriginFeatures(ByRef curAlnFeautes As PMPFeatures, ByVal iCntXAxis As Integer, ByVal iCntYAxis As Integer, ByVal iCntZAxis As Integer, ByRef sLevelAxis As String, ByRef sRotateAxis As String, ByRef sOriginAxis As String)
            Try
                'wenn noch freie Alignment features verfügbar sind, dann nur die mit H Haupt für X, Y, Z Z dann um Rotate und origin zu bestimmen
                '                                                      Origin	        Rotate          Level
                '3-2-1-Methode mit x-Richtung als Hauptebene  X=1 	y=0,5	z=0,5    X=2     Y=1     Z=1,6
                '3-2-1-Methode mit y-Richtung als Hauptebene  Y=1 	x=0,5	z=0,5    X=1     Y=2     Z=1,6
                '3-2-1-Methode mit z-Richtung als Hauptebene  X=1 	y=0,5	z=0,5    X=1     Y=1     Z=2

                If iCntXAxis >= 3 Then              'X-Achse ist Hauptebene
                    ' Only F flags mark level features. Rotate and origin further down accept
                    ' either F or H flags on the axis.
                    For Each elPMPFeature1 As PMPFeature In curAlnFeautes
                        If elPMPFeature1.AlnInfo.AlnFeature_F.X = True Then
                            elPMPFeature1.AlnInfo.IsLevel = True
                        End If
                    Next elPMPFeature1

                    sLevelAxis = "X"

                    ' If Y and Z both count 2, this block and the next one both run. The strings
                    ' end up as rotate Z and origin Y, and features flagged on Y or Z carry both
                    ' IsRotate and IsOrigin.
                    If iCntYAxis = 2 Then           'Y-Achse ist Rotate Achse
                        For Each elPMPFeature1 As PMPFeature In curAlnFeautes
                            If elPMPFeature1.AlnInfo.AlnFeature_H.Y = True Or elPMPFeature1.AlnInfo.AlnFeature_F.Y = True Then
                                elPMPFeature1.AlnInfo.IsRotate = True
                            End If
                        Next elPMPFeature1

                        sRotateAxis = "Y"

                        For Each elPMPFeature1 As PMPFeature In curAlnFeautes
                            ' Every feature flagged on the origin axis becomes an origin feature,
                            ' whatever that axis's count is.
                            If elPMPFeature1.AlnInfo.AlnFeature_H.Z = True Or elPMPFeature1.AlnInfo.AlnFeature_F.Z = True Then
                                elPMPFeature1.AlnInfo.IsOrigin = True
                            End If
                        Next elPMPFeature1

                        sOriginAxis = "Z"
                    End If

                    If iCntZAxis = 2 Then           'das selbe nochmal mit Z-Achse als Rotate Achse
                        For Each elPMPFeature1 As PMPFeature In curAlnFeautes
                            If elPMPFeature1.AlnInfo.AlnFeature_H.Z = True Or elPMPFeature1.AlnInfo.AlnFeature_F.Z = True Then
                                elPMPFeature1.AlnInfo.IsRotate = True
                            End If
                        Next elPMPFeature1

                        sRotateAxis = "Z"
                        For Each elPMPFeature1 As PMPFeature In curAlnFeautes
                            If elPMPFeature1.AlnInfo.AlnFeature_H.Y = True Or elPMPFeature1.AlnInfo.AlnFeature_F.Y = True Then
                                elPMPFeature1.AlnInfo.IsOrigin = True
                            End If
                        Next elPMPFeature1

                        sOriginAxis = "Y"
                    End If
                End If

                ' Same scheme with Y as the level axis. X or Z can serve as the rotate axis, and
                ' the other one becomes origin.
                If iCntYAxis >= 3 Then          'Y-Achse als Hauptebene 
                    For Each elPMPFeature1 As PMPFeature In curAlnFeautes
                        If elPMPFeature1.AlnInfo.AlnFeature_F.Y = True Then
                            elPMPFeature1.AlnInfo.IsLevel = True
                        End If
                    Next elPMPFeature1

                    sLevelAxis = "Y"

                    If iCntXAxis = 2 Then
                        For Each elPMPFeature1 As PMPFeature In curAlnFeautes
                            If elPMPFeature1.AlnInfo.AlnFeature_H.X = True Or elPMPFeature1.AlnInfo.AlnFeature_F.X = True Then
                                elPMPFeature1.AlnInfo.IsRotate = True
                            End If
                        Next elPMPFeature1

                        sRotateAxis = "X"
                        For Each elPMPFeature1 As PMPFeature In curAlnFeautes
                            If elPMPFeature1.AlnInfo.AlnFeature_H.Z = True Or elPMPFeature1.AlnInfo.AlnFeature_F.Z = True Then
                                elPMPFeature1.AlnInfo.IsOrigin = True
                            End If
                        Next elPMPFeature1

                        sOriginAxis = "Z"
                    End If

                    If iCntZAxis = 2 Then
                        For Each elPMPFeature1 As PMPFeature In curAlnFeautes
                            If elPMPFeature1.AlnInfo.AlnFeature_H.Z = True Or elPMPFeature1.AlnInfo.AlnFeature_F.Z = True Then
                                elPMPFeature1.AlnInfo.IsRotate = True
                            End If
                        Next elPMPFeature1

                        sRotateAxis = "Z"
                        For Each elPMPFeature1 As PMPFeature In curAlnFeautes
                            If elPMPFeature1.AlnInfo.AlnFeature_H.X = True Or elPMPFeature1.AlnInfo.AlnFeature_F.X = True Then
                                elPMPFeature1.AlnInfo.IsOrigin = True
                            End If
                        Next elPMPFeature1
                        sOriginAxis = "X"
                    End If

                End If

                ' Same scheme with Z as the level axis. This is the branch taken by the worked
                ' example in the caller.
                If iCntZAxis >= 3 Then          'Z-Achse als Hauptebene 
                    For Each elPMPFeature1 As PMPFeature In curAlnFeautes
                        If elPMPFeature1.AlnInfo.AlnFeature_F.Z = True Then
                            elPMPFeature1.AlnInfo.IsLevel = True
                        End If
                    Next elPMPFeature1
                    sLevelAxis = "Z"
                    If iCntXAxis = 2 Then
                        For Each elPMPFeature1 As PMPFeature In curAlnFeautes
                            If elPMPFeature1.AlnInfo.AlnFeature_H.X = True Or elPMPFeature1.AlnInfo.AlnFeature_F.X = True Then
                                elPMPFeature1.AlnInfo.IsRotate = True
                            End If
                        Next elPMPFeature1

                        sRotateAxis = "X"
                        For Each elPMPFeature1 As PMPFeature In curAlnFeautes
                            If elPMPFeature1.AlnInfo.AlnFeature_H.Y = True Or elPMPFeature1.AlnInfo.AlnFeature_F.Y = True Then
                                elPMPFeature1.AlnInfo.IsOrigin = True
                            End If
                        Next elPMPFeature1

                        sOriginAxis = "Y"
                    End If

                    If iCntYAxis = 2 Then
                        For Each elPMPFeature1 As PMPFeature In curAlnFeautes
                            If elPMPFeature1.AlnInfo.AlnFeature_H.Y = True Or elPMPFeature1.AlnInfo.AlnFeature_F.Y = True Then
                                elPMPFeature1.AlnInfo.IsRotate = True
                            End If
                        Next elPMPFeature1
                        sRotateAxis = "Y"
                        For Each elPMPFeature1 As PMPFeature In curAlnFeautes
                            If elPMPFeature1.AlnInfo.AlnFeature_H.X = True Or elPMPFeature1.AlnInfo.AlnFeature_F.X = True Then
                                elPMPFeature1.AlnInfo.IsOrigin = True
                            End If
                        Next elPMPFeature1
                        sOriginAxis = "X"
                    End If
                End If

            Catch exp As Exception
                GenericExeptionMessage(exp, "FindTheLevelRotateOriginFeatures")
            End Try
        End Sub
        ''' <summary>
        ''' Walks the alignment features and adds a command for each one of type 648. Each new
        ''' command follows the previous one because cmd is reassigned on every add. The new command
        ''' gets a "CF_" ID plus the feature's ID, updated coordinates and vectors, a toggle
        ''' setting, a redraw and a mark. The types 649, 650 and 651 skip the rest of the loop body.
        ''' </summary>
        Public Sub RecallThePRSFeaturesAs_CONSTFeatures_AfterTheAlignmentWasExecuted(elPMPAlnFeatures As PMPFeatures)
            Dim oPMPAlnFeature As PMPFeature
            Try
                For Each oPMPAlnFeature In elPMPAlnFeatures
                    ' Setting the insertion point after cmd before each add keeps the new commands
                    ' in the same order as elPMPAlnFeatures.
                    cmds.InsertionPointAfter(cmd)
                    Select Case oPMPAlnFeature.PCDFeaturetyp
                        Case 648
                            cmd = cmds.Add(CType(525, PCDLRN.OBTYPE), True)
                            cmd.PutText(oPMPAlnFeature.DVal.ToString, CType(34, PCDLRN.ENUM_FIELD_TYPES), 0)
                        Case 649
                            Continue For
                        Case 650
                            Continue For
                        Case 651
                            Continue For

                    End Select

                    ' The command ID gets the "CF_" prefix, while the raw feature ID is written
                    ' into a text field of the same command.
                    cmd.ID = "CF_" & oPMPAlnFeature.ID
                    cmd.PutText(oPMPAlnFeature.ID, CType(3, PCDLRN.ENUM_FIELD_TYPES), 0)

                    'update the Coordinates and the Vectors
                    UpdateAutoElementKoordinatenUndVektor(oPMPAlnFeature, cmd)
                    ' These run only after UpdateAutoElementKoordinatenUndVektor has written the
                    ' coordinates, so the redraw shows the updated values.
                    cmd.SetToggleString(1, CType(40, PCDLRN.ENUM_FIELD_TYPES), 0)
                    cmd.ReDraw()
                    cmd.Marked = True
                Next
            Catch exp As Exception
                ' An exception stops the loop at the failing feature. Commands already added stay
                ' in place, and only the message is shown.
                MessageBox.Show(exp.Message, My.Application.Info.ProductName & " - RecallThePRSFeaturesAs_CONSTFeatures_AfterTheAlignmentWasExecuted", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

        End Sub
        ''' <summary>
        ''' Copies the entries that are neither empty nor Nothing, in order, into a new array and
        ''' hands it back through ByRef. If no entry remains, the result is a one-element array
        ''' holding Nothing rather than an empty array.
        ''' </summary>
        Private Sub CleanArray(ByRef sArr() As String)
            Dim i, k As Integer
            Dim sArr2(0) As String

            For i = 0 To sArr.Length - 1 Step 1
                If sArr(i) <> "" Then
                    ' k starts at 0, so the first kept entry fills the slot created by Dim
                    ' sArr2(0). ReDim Preserve then grows the array by one slot for each further
                    ' entry.
                    ReDim Preserve sArr2(k)
                    sArr2(k) = sArr(i)
                    k = k + 1
                End If
            Next i
            sArr = sArr2
        End Sub
#End Region
    End Class
End Namespace
