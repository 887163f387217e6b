' Works out tip/shank direction vectors for measurement operations and writes auto-feature and
' move commands into a PCDLRN command list. Get_TheTipShankVectorForTheOPR picks a reference
' feature and its MST, then adds the I/J/K vectors of pair features found by role name through
' FindFeatureInOPRFromRoleName and normalizes the sum. The writer methods share the class fields
' cmds and cmd: each new command is inserted after the current cmd and then becomes cmd. Later
' calls, such as the RMEAS variant or the coordinate update, act on that field. Errors are shown
' in message boxes and swallowed rather than passed on.
Imports Common.BasisKlassen
Imports Common.CommonEnumerations
Imports Common.Localization
Imports Common.Math.WAI
Imports Common.ProcessINSFile.ProcessINSFile

Namespace WriteFeaturesToPP
    Partial Public Class ClsWriteFeaturesToPP

        ''' <summary>
        ''' Returns a normalized direction for TELRILIN_EDGE operations, or Nothing for TORLARIA
        ''' settings, DIST/SYM, a missing role, an unsupported strategy or any caught error.
        ''' </summary>
        Public Shared Function [Get_TheTipShankVectorForTheOPR](curOPR As CSV_OPR) As Vektor3
            Dim oRet As Vektor3 = Nothing
            Try
                Dim iIndex As Integer

                Dim oCSVOprIndex As ClsCSVFeature
                Dim oMst As oCSV_MST
                ' For this company the whole calculation is skipped; assigning the function name
                ' and exiting returns Nothing just like Return Nothing.
                If curOPR.CSVFeature.CSVSettings.Firma = ENUM_COMPANIES.TORLARIA Then
                    Get_TheTipShankVectorForTheOPR = Nothing
                    Exit Function
                End If

                oCSVOprIndex = Nothing
                'Now we need a loop to decide actual strategy
                Select Case curOPR.OperationType
                    'Die beiden Aufnahmerichtungsvektoren jeweils plus dem ersten bzw zweitem gemittelt, ergibt den TipShankVektor
                    ' D.h. die Punkte Aufn Punkt 1; Aufn Punkt A; TP der MSTPair muss sein. Wird der TipShankVektor verlangt
                    ' dann muss mach erst die Aufnahmerichtung suchen Punkt 1 und dann folgt gleich danach Aufnahmepunkt 1 
                    ' Bei Drehdurchmesser ist es genau anders herum
                    Case "TELRILIN_EDGE"
                        ' If no pair has role TELRILIN_FORM_PT1, the last pair is used. With no pairs
                        ' at all the index is -1.
                        iIndex = curOPR.Pairs.Count - 1
                        For Each oPoint In curOPR.Pairs
                            If oPoint.RoleName = "TELRILIN_FORM_PT1" Then
                                iIndex = curOPR.Pairs.IndexOf(oPoint)
                                Exit For
                            End If
                        Next
                        ' With an empty Pairs list the -1 index lands outside the list, so the
                        ' lookup ends in the catch block and the function returns Nothing.
                        oCSVOprIndex = curOPR.Pairs(iIndex).CSVFeature
                    Case "DIST", "SYM"
                        'Für DIST und SYM dürfte das falsch sein (?), weil dann ergibt sich mit TIP + SHANK ja ein Vektor: Z.B Bei SYM Grundplane TIP = oben SHANK = unten im Ipp 
                        'Das macht soweit Sinn im Struktogramm
                        Return Nothing
                    Case Else
                        ' For every other operation type the reference feature is looked up by the
                        ' operation's own name in m_AllCSVFeatures.
                        oCSVOprIndex = m_AllCSVFeatures.FindCSVFeatureByName(curOPR.Name)
                End Select
                oMst = Nothing
                If oCSVOprIndex IsNot Nothing Then
                    oMst = oCSVOprIndex.MST
                End If
                ' A missing MST is raised as an exception so that the catch block below reports it
                ' with the operation name; oRet is still Nothing at that point.
                If oMst Is Nothing Then
                    Throw New Exception("Can't find MST for " & curOPR.Name)
                End If
                ' Only TELRILIN_EDGE is handled here; any other operation type that got past the
                ' first Select keeps oRet as Nothing.
                Select Case curOPR.OperationType
                    Case "TELRILIN_EDGE"
                        ' Each strategy names the two roles whose vectors are combined, and a
                        ' missing role returns Nothing rather than a partial vector.
                        Select Case oMst.StrategyName
                            Case "TELRILIN_BA"
                                Dim oP3 As ClsCSVFeature = FindFeatureInOPRFromRoleName("TELRILIN_FORM_PT1", curOPR)
                                Dim oP4 As ClsCSVFeature = FindFeatureInOPRFromRoleName("TELRILIN_FORM_PT2", curOPR)
                                If oP3 Is Nothing OrElse oP4 Is Nothing Then
                                    Return Nothing
                                End If
                                Dim vP3 As New Vektor3(oP3.I, oP3.J, oP3.K)
                                Dim vP4 As New Vektor3(oP4.I, oP4.J, oP4.K)
                                ' The sum of the two unit directions, normalized, points halfway
                                ' between them; for example (0,0,1) + (1,0,0) = (1,0,1) gives
                                ' about (0.707, 0, 0.707).
                                oRet = (vP3 + vP4).Normalize
                            Case "TELRILIN_BF" 'Strategie Bogen von 2 Linien; RoleName muss dann eigentlich Drehdurchmesser sein
                                Dim oP1 As ClsCSVFeature = FindFeatureInOPRFromRoleName("TELRILIN_FORM_PT1", curOPR)
                                Dim oP2 As ClsCSVFeature = FindFeatureInOPRFromRoleName("TELRILIN_TNG_PT", curOPR)
                                If oP1 Is Nothing OrElse oP2 Is Nothing Then
                                    Return Nothing
                                End If
                                Dim vP1 As New Vektor3(oP1.I, oP1.J, oP1.K)
                                Dim vP2 As New Vektor3(oP2.I, oP2.J, oP2.K)
                                ' For this strategy only the PT1 direction is normalized and
                                ' returned, although the tangent-point role must still be present
                                ' to get here.
                                oRet = vP1.Normalize
                            Case "TELRILIN_BK" 'Strategie Kreis von Ebene
                                Dim oP1 As ClsCSVFeature = FindFeatureInOPRFromRoleName("TELRILIN_PRE_PROBING_PT1", curOPR)
                                Dim oP2 As ClsCSVFeature = FindFeatureInOPRFromRoleName("TELRILIN_FORM_PT1", curOPR)
                                If oP1 Is Nothing OrElse oP2 Is Nothing Then
                                    Return Nothing
                                End If
                                Dim vP1 As New Vektor3(oP1.I, oP1.J, oP1.K)
                                Dim vP2 As New Vektor3(oP2.I, oP2.J, oP2.K)
                                oRet = (vP1 + vP2).Normalize
                            Case "TELRILIN_BH" 'Strategie Kreis von Ebene WeichPR
                                Dim oP1 As ClsCSVFeature = FindFeatureInOPRFromRoleName("TELRILIN_PRE_PROBING_PT1", curOPR)
                                Dim oP2 As ClsCSVFeature = FindFeatureInOPRFromRoleName("TELRILIN_FORM_PT1", curOPR)
                                If oP1 Is Nothing OrElse oP2 Is Nothing Then
                                    Return Nothing
                                End If
                                Dim vP1 As New Vektor3(oP1.I, oP1.J, oP1.K)
                                Dim vP2 As New Vektor3(oP2.I, oP2.J, oP2.K)
                                oRet = (vP1 + vP2).Normalize
                            Case "TELRILIN_BM", "TELRILIN_BN", "TELRILIN_BD" 'Strategie Schlitz in 3 Ebenen, auch die erste Ebeneneinmessung mit Kreis
                                Dim oP1 As ClsCSVFeature = FindFeatureInOPRFromRoleName("TELRILIN_FORM_PT1", curOPR)
                                Dim oP2 As ClsCSVFeature = FindFeatureInOPRFromRoleName("TELRILIN_FORM_PT2", curOPR)
                                If oP1 Is Nothing OrElse oP2 Is Nothing Then
                                    Return Nothing
                                End If
                                Dim vP1 As New Vektor3(oP1.I, oP1.J, oP1.K)
                                Dim vP2 As New Vektor3(oP2.I, oP2.J, oP2.K)
                                oRet = (vP1 + vP2).Normalize
                            Case "TELRILIN_BP" 'Strategie Abstand/Parallelität
                                Dim oP1 As ClsCSVFeature = FindFeatureInOPRFromRoleName("TELRILIN_MID_PT", curOPR)
                                Dim oP2 As ClsCSVFeature = FindFeatureInOPRFromRoleName("TELRILIN_FORM_PT1", curOPR)
                                If oP1 Is Nothing OrElse oP2 Is Nothing Then
                                    Return Nothing
                                End If
                                Dim vP1 As New Vektor3(oP1.I, oP1.J, oP1.K)
                                Dim vP2 As New Vektor3(oP2.I, oP2.J, oP2.K)
                                oRet = (vP1 + vP2).Normalize
                            Case Else
                                ' An unknown strategy only shows an information message; oRet
                                ' remains Nothing and is returned.
                                MessageBox.Show("Not yet supported: " & oMst.StrategyName, "Get_TheTipShankVectorForTheOPR()", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End Select
                End Select

            Catch ex As Exception
                Dim msg As String = String.Format(Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "WriteFeaturesToPP", "Get_TheTipShankVectorForTheOPR")
                MessageBox.Show(ex.Message, msg, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Return oRet
        End Function
        ''' <summary>
        ''' Finds the first pair whose RoleName equals sRoleName and returns that pair's CSVFeature,
        ''' or Nothing if no pair matches or an error is caught.
        ''' </summary>
        Public Shared Function [FindFeatureInOPRFromRoleName](ByVal sRoleName As String, curOPR As CSV_OPR) As ClsCSVFeature
            Dim oFeature As ClsCSVFeature = Nothing
            Try
                Dim iIndex As Integer = -1
                For Each oP In curOPR.Pairs
                    If oP.RoleName = sRoleName Then
                        iIndex = curOPR.Pairs.IndexOf(oP)
                        Exit For
                    End If
                Next
                ' -1 is kept only when the loop found no match, including when Pairs is empty.
                If iIndex = -1 Then
                    Return Nothing
                End If
                oFeature = curOPR.Pairs(iIndex).CSVFeature
            Catch ex As Exception
                MessageBox.Show(ex.Message, "FindFeatureInOPRFromRoleName", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Return oFeature
        End Function
        ''' <summary>
        ''' Builds a new auto-feature command from a CSV feature. In order, it sets the arm and ID,
        ''' writes the RMEAS reference, fills in type defaults, then sets parameters and finally
        ''' writes coordinates and vectors through
        ''' UpdateAutoElementKoordinatenUndVektorFürCSVFeature.
        ''' </summary>
        Private Sub SchreibeAutoElementKoordinatenUndVektorFürCSVFeature( _
                                                                         ByVal curCSVFeature As ClsCSVFeature, _
                                                                         Optional ByRef sRMEASID As String = Nothing)
            Try
                ' Uses the shared cmd from the previous write as the anchor, so consecutive calls
                ' produce commands in call order.
                cmds.InsertionPointAfter(cmd)

                ' The new command replaces the shared cmd, which all following lines and later
                ' callers work on.
                cmd = cmds.Add(curCSVFeature.PCDFeatureFeatureType, True)

                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)

                cmd.Marked = True
                cmd.ID = curCSVFeature.CSVFeatureName
                cmd.ShowIDOnCad = False

                cmd.SetMasterArm()

                ' When sRMEASID is Nothing the three result fields keep whatever the new command
                ' has by default.
                If sRMEASID IsNot Nothing Then 'muss eigentlich immer gesetzt sein
                    cmd.PutText(sRMEASID, PCDLRN.ENUM_FIELD_TYPES.ft_IntXRes)
                    cmd.PutText(sRMEASID, PCDLRN.ENUM_FIELD_TYPES.ft_IntYRes)
                    cmd.PutText(sRMEASID, PCDLRN.ENUM_FIELD_TYPES.ft_IntZRes)
                End If

                ' Defaults, report mode and thickness apply only to DCC features; non-DCC commands
                ' go straight to parameters and coordinates.
                If cmd.IsDCCFeature Then
                    Dim oFeatCmd As PCDLRN.FeatCmd
                    oFeatCmd = cmd.FeatureCommand
                    'Mit Defaults aus IPD füllen
                    'Default in Tabelleneinstellungen

                    Select Case curCSVFeature.PCDFeatureFeatureType
                        Case PCDLRN.OBTYPE.ot_DCC_Circle
                            Auto_CircleMitIPDDefaultsFüllen()

                        Case PCDLRN.OBTYPE.ot_DCC_RoundSlot_IR, PCDLRN.OBTYPE.ot_DCC_RoundSlot_OR
                            Auto_RoundslotMitIPDDefaultsFüllen()

                        Case PCDLRN.OBTYPE.ot_DCC_Shape_2D 'Polygon
                            Auto_PolygonMitIPDDefaultsFüllen()

                        Case PCDLRN.OBTYPE.ot_DCC_Surface_Feature
                            Auto_Surface_FeatureMitIPDDefaultsFüllen()

                        Case PCDLRN.OBTYPE.ot_DCC_Sphere
                            Auto_SphereMitIPDDefaultsFüllen()

                        ' Strip, point and 3D volume, like any type not listed, get no IPD
                        ' defaults.
                        Case PCDLRN.OBTYPE.ot_DCC_Strip
                        Case PCDLRN.OBTYPE.ot_DCC_Point
                        Case PCDLRN.OBTYPE.ot_DCC_Volume_3D
                    End Select

                    ' Toggle index 2 and zero thickness are set for every DCC type after its
                    ' defaults are filled in.
                    cmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.ft_Eval2DReportMode)
                    oFeatCmd.Thickness = 0
                End If

                'Spezielle Felder für AutoElement festlegen
                ' anschließend die Koordinaten des AutoElements je nach Typ füllen

                SchreibeAutoElement_ParameterFürCSVFeature(curCSVFeature)
                ' Passes the shared cmd that was just created, so coordinates go into this new
                ' command.
                UpdateAutoElementKoordinatenUndVektorFürCSVFeature(curCSVFeature, cmd)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "SchreibeAutoElementKoordinatenUndVektorFürCSVElement", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub
        ''' <summary>
        ''' Creates a command for a PMPFeature after the current cmd, sets arms and ID, and fills
        ''' coordinates through UpdateAutoElementKoordinatenUndVektor.
        ''' </summary>
        Public Sub SchreibeAutoElementKoordinatenUndVektor(curEl As PMPFeature, bDualArm As Boolean)
            Try
                Dim oPointData As PCDLRN.PointData = CreateObject("PCDLRN.PointData")

                cmds.InsertionPointAfter(cmd)

                cmd = cmds.Add(curEl.PCDFeaturetyp, True)
                cmd.Marked = True
                cmd.ID = curEl.ID
                cmd.ShowIDOnCad = False

                cmd.SetMasterArm()

                ' A slave arm is added only when dual-arm mode is on and YVal is strictly
                ' positive; YVal of 0 or less keeps only the master arm.
                If curEl.YVal > 0 And bDualArm = True Then
                    cmd.SetSlaveArm()
                End If

                ' A feature flagged by IsHauptaufnahmepunkt gets the HF_ prefix; this runs before
                ' the coordinate update, so that update sees the final ID.
                If curEl.AlnInfo IsNot Nothing Then
                    If curEl.AlnInfo.IsHauptaufnahmepunkt = True Then
                        cmd.ID = "HF_" & curEl.ID
                    End If
                End If

                UpdateAutoElementKoordinatenUndVektor(curEl, cmd)

            Catch ex As Exception
                MessageBox.Show(ex.Message, "SchreibeAutoElementKoordinatenUndVektor", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub
        ''' <summary>
        ''' Must run after nothing else has replaced cmd. It relies on
        ''' SchreibeAutoElementKoordinatenUndVektor leaving the new command in the shared cmd field.
        ''' </summary>
        Public Sub SchreibeAutoElementKoordinatenUndVektorRMEAS(curEl As PMPFeature, sRMEAS As String, bDualArm As Boolean, Optional HFString As String = Nothing)
            Try
                SchreibeAutoElementKoordinatenUndVektor(curEl, bDualArm)

                ' The prefix goes in front of any HF_ already added, so HFString "A_" with main
                ' point ID "P1" gives "A_HF_P1".
                If Not HFString Is Nothing Then
                    cmd.ID = HFString & cmd.ID
                End If

                ' The same RMEAS reference is written into all three result fields of the command.
                cmd.PutText(sRMEAS, PCDLRN.ENUM_FIELD_TYPES.ft_IntXRes)
                cmd.PutText(sRMEAS, PCDLRN.ENUM_FIELD_TYPES.ft_IntYRes)
                cmd.PutText(sRMEAS, PCDLRN.ENUM_FIELD_TYPES.ft_IntZRes)

            Catch ex As Exception
                GenericExeptionMessage(ex, "SchreibeAutoElementKoordinatenUndVektor")
            End Try
        End Sub
        ''' <summary>
        ''' Adds a move command at the list's current insertion point; unlike the feature writers,
        ''' it does not call InsertionPointAfter first.
        ''' </summary>
        Public Sub SchreibeMoveCommand(X As Double, Y As Double, Z As Double, ArmAssignment As ENUM_ARMASSIGNMENT)
            Try

                cmd = cmds.Add(PCDLRN.OBTYPE.ot_Move, True)

                Sub_AssignArm(cmd, ArmAssignment, False)

                cmd.Marked = True

                ' The final argument 0 selects the first entry of each axis field.
                cmd.PutText(X.ToString, PCDLRN.ENUM_FIELD_TYPES.ft_XAXIS, 0) 'vgl Normale etc: Im SymbolTable beginnt 
                cmd.PutText(Y.ToString, PCDLRN.ENUM_FIELD_TYPES.ft_YAXIS, 0)
                cmd.PutText(Z.ToString, PCDLRN.ENUM_FIELD_TYPES.ft_ZAXIS, 0)
                cmd.ReDraw()
            Catch ex As Exception
                GenericExeptionMessage(ex, "SchreibeMoveCommand")
            End Try
        End Sub

        ''' <summary>
        ''' Writes a CSV feature's vectors and position into an existing command. Surface features
        ''' also get a separate support normal, and every other type uses the same I/J/K for both
        ''' normal and end normal.
        ''' </summary>
        Public Sub UpdateAutoElementKoordinatenUndVektorFürCSVFeature( _
                                                                       ByVal curCSVFeature As ClsCSVFeature, _
                                                                       ByVal curCmd As PCDLRN.Command)
            Try
                ' PointData is created here but the vectors go through the FeatCmd from
                ' FeatureCommand.
                If curCmd.IsDCCFeature Then
                    Dim oPointData As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
                    Dim oFeatCmd As PCDLRN.FeatCmd
                    oFeatCmd = curCmd.FeatureCommand
                    'Variante "Feste Vektoren" vs "Variable Vektoren"
                    curCmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.ft_SuppRad2)

                    Select Case curCSVFeature.PCDFeatureFeatureType
                        Case PCDLRN.OBTYPE.ot_DCCSurface
                            oFeatCmd.PutVector(PCDLRN.FVECTOR_TYPES.fv_Normal, PCDLRN.FDATA_DATASET.dsValues, curCSVFeature.I, curCSVFeature.J, curCSVFeature.K)
                            ' Only the surface type uses the second vector I1/J1/K1; it becomes
                            ' the support normal.
                            oFeatCmd.PutVector(PCDLRN.FVECTOR_TYPES.fv_SupportNormal, PCDLRN.FDATA_DATASET.dsValues, curCSVFeature.I1, curCSVFeature.J1, curCSVFeature.K1)
                        Case Else
                            oFeatCmd.PutVector(PCDLRN.FVECTOR_TYPES.fv_Normal, PCDLRN.FDATA_DATASET.dsValues, curCSVFeature.I, curCSVFeature.J, curCSVFeature.K)
                            oFeatCmd.PutVector(PCDLRN.FVECTOR_TYPES.fv_EndNormal, PCDLRN.FDATA_DATASET.dsValues, curCSVFeature.I, curCSVFeature.J, curCSVFeature.K)
                    End Select
                End If

                ' Constructed features get their initial, normal and end-normal fields all set to
                ' the same I/J/K, so the three directions agree.
                If curCmd.IsConstructedFeature Then
                    'Hier noch die Managed Feld aktualisieren bzw. die Variablen Felder
                    curCmd.PutText(curCSVFeature.I, PCDLRN.ENUM_FIELD_TYPES.ft_IntINX)
                    curCmd.PutText(curCSVFeature.J, PCDLRN.ENUM_FIELD_TYPES.ft_IntINY)
                    curCmd.PutText(curCSVFeature.K, PCDLRN.ENUM_FIELD_TYPES.ft_IntINZ)
                    curCmd.PutText(curCSVFeature.I, PCDLRN.ENUM_FIELD_TYPES.ft_IntNX)
                    curCmd.PutText(curCSVFeature.J, PCDLRN.ENUM_FIELD_TYPES.ft_IntNY)
                    curCmd.PutText(curCSVFeature.K, PCDLRN.ENUM_FIELD_TYPES.ft_IntNZ)
                    curCmd.PutText(curCSVFeature.I, PCDLRN.ENUM_FIELD_TYPES.ft_IntENX)
                    curCmd.PutText(curCSVFeature.J, PCDLRN.ENUM_FIELD_TYPES.ft_IntENY)
                    curCmd.PutText(curCSVFeature.K, PCDLRN.ENUM_FIELD_TYPES.ft_IntENZ)
                End If

                curCmd.PutText(curCSVFeature.X, PCDLRN.ENUM_FIELD_TYPES.ft_XAXIS) 'vgl Normale etc: Im SymbolTable beginnt
                curCmd.PutText(curCSVFeature.Y, PCDLRN.ENUM_FIELD_TYPES.ft_YAXIS)
                curCmd.PutText(curCSVFeature.Z, PCDLRN.ENUM_FIELD_TYPES.ft_ZAXIS)
                ' The same X/Y/Z is used as the main position, the invoke point and the invoke end
                ' point, so start and end coincide.
                curCmd.PutText(curCSVFeature.X, PCDLRN.ENUM_FIELD_TYPES.ft_InvokePoint)
                curCmd.PutText(curCSVFeature.Y, PCDLRN.ENUM_FIELD_TYPES.ft_InvokePointY)
                curCmd.PutText(curCSVFeature.Z, PCDLRN.ENUM_FIELD_TYPES.ft_InvokePointZ)
                curCmd.PutText(curCSVFeature.X, PCDLRN.ENUM_FIELD_TYPES.ft_InvokePointENDPOINT)
                curCmd.PutText(curCSVFeature.Y, PCDLRN.ENUM_FIELD_TYPES.ft_InvokePointENDPOINTY)
                curCmd.PutText(curCSVFeature.Z, PCDLRN.ENUM_FIELD_TYPES.ft_InvokePointENDPOINTZ)

                ' Redrawing last shows every field written above on the command at once.
                curCmd.ReDraw()

            Catch ex As Exception
                GenericExeptionMessage(ex, "UpdateAutoElementKoordinatenUndVektorFürCSVFeature")
            End Try
        End Sub


    End Class
End Namespace
