' Writes feature data from two sources into commands of an open PCDLRN part program: PMPFeature
' items and ClsCSVFeature rows that may carry strategy data in MST.
' UpdateAutoElementKoordinatenUndVektor fills position and vector fields of a given command and,
' for DCC features, hands on to SchreibeAutoElement_Parameter, which fills defaults and sizes per
' feature type. The two parameter writers and UpdateAutoElement_NebenVektor act on the class field
' cmd, which must already point at the command being edited. Each method catches its own
' exceptions and reports them instead of passing them to the caller.
Option Strict Off
Option Explicit On


Imports Common.WriteToPCD
Imports System.Globalization

Imports Common.BasisKlassen
Imports hdf = Common.WriteToPCD.HandleDifferentFeatures
Imports PCDLRN
Imports Common.ProcessINSFile
Imports csvViewmodel

Namespace Global.Common
Namespace WriteToPCD
Namespace WriteFeaturesToPP
Partial Public Class ClsWriteFeaturesToPP

    ''' <summary>
    ''' Copies a PMPFeature's position and direction into curCmd. DCC features get their vectors
    ''' through the feature command and then their type-specific parameters. Constructed features
    ''' get the main vector as text in three field triples. Every command then gets XVal/YVal/ZVal
    ''' in three more triples. A failure at any step skips the remaining writes, and the exception
    ''' goes to GenericExeptionMessage.
    ''' </summary>
    Public Sub UpdateAutoElementKoordinatenUndVektor(ByVal curEl As ProcessINSFile.ProcessINSFile.PMPFeature, ByVal curCmd As PCDLRN.Command)
        Try
            If curCmd.IsDCCFeature Then
                Dim myPointData As PCDLRN.PointData = CType(CreateObject("PCDLRN.PointData"), PCDLRN.PointData)
                Dim myFeatCmd As PCDLRN.FeatCmd = curCmd.FeatureCommand

                ' Runs before the type switch, so every DCC feature has this toggle set whatever
                ' its type.
                curCmd.SetToggleString(1, CType(43, PCDLRN.ENUM_FIELD_TYPES), 0)
                Select Case curEl.PCDFeaturetyp
                    Case PCDObjektTyp.Kante_642 'Flächenvektor ist bei Kante immer der Punktvektor
                        ' The stored option is compared with the edge text of both resource
                        ' languages, so a value saved while the program ran in the other
                        ' language still matches.
                        If myVALVIVIAPlanProperties.KantenPunktVektorIsEdgeVector = res.Read_ResX("de", "Displayname_Description_KantenPunktVektorIsEdgeVector_Option2") OrElse
                           myVALVIVIAPlanProperties.KantenPunktVektorIsEdgeVector = res.Read_ResX("gb", "Displayname_Description_KantenPunktVektorIsEdgeVector_Option2") Then
                            ' With Option2 chosen, the main vector goes to vector type 1 and the
                            ' secondary axis vector to type 19. The Else branch swaps these two
                            ' targets.
                            myFeatCmd.PutVector(CType(1, PCDLRN.FVECTOR_TYPES), CType(100, PCDLRN.FDATA_DATASET), curEl.XVec, curEl.YVec, curEl.ZVec)
                            myFeatCmd.PutVector(CType(19, PCDLRN.FVECTOR_TYPES), CType(100, PCDLRN.FDATA_DATASET), curEl.XNebenachseVec, curEl.YNebenachseVec, curEl.ZNebenachseVec)
                        Else
                            myFeatCmd.PutVector(CType(19, PCDLRN.FVECTOR_TYPES), CType(100, PCDLRN.FDATA_DATASET), curEl.XVec, curEl.YVec, curEl.ZVec)
                            myFeatCmd.PutVector(CType(1, PCDLRN.FVECTOR_TYPES), CType(100, PCDLRN.FDATA_DATASET), curEl.XNebenachseVec, curEl.YNebenachseVec, curEl.ZNebenachseVec)
                        End If
                    Case Else
                        ' Non-edge features put the main vector into both vector type 1 and type
                        ' 36. The secondary axis vector is not written on this path.
                        myFeatCmd.PutVector(CType(1, PCDLRN.FVECTOR_TYPES), CType(100, PCDLRN.FDATA_DATASET), curEl.XVec, curEl.YVec, curEl.ZVec)
                        myFeatCmd.PutVector(CType(36, PCDLRN.FVECTOR_TYPES), CType(100, PCDLRN.FDATA_DATASET), curEl.XVec, curEl.YVec, curEl.ZVec)
                End Select
                ' Acts on the class field cmd, not on curCmd, so cmd has to reference the same
                ' command for the parameters to reach it.
                SchreibeAutoElement_Parameter(curEl)
            End If
            If curCmd.IsConstructedFeature Then
                ' Constructed features get the same main vector in three field triples. A command
                ' that is both DCC and constructed receives both kinds of write.
                curCmd.PutText(curEl.XVec, CType(16, PCDLRN.ENUM_FIELD_TYPES), 0)
                curCmd.PutText(curEl.YVec, CType(17, PCDLRN.ENUM_FIELD_TYPES), 0)
                curCmd.PutText(curEl.ZVec, CType(18, PCDLRN.ENUM_FIELD_TYPES), 0)

                curCmd.PutText(curEl.XVec, CType(31, PCDLRN.ENUM_FIELD_TYPES), 0)
                curCmd.PutText(curEl.YVec, CType(32, PCDLRN.ENUM_FIELD_TYPES), 0)
                curCmd.PutText(curEl.ZVec, CType(33, PCDLRN.ENUM_FIELD_TYPES), 0)

                curCmd.PutText(curEl.XVec, CType(25, PCDLRN.ENUM_FIELD_TYPES), 0)
                curCmd.PutText(curEl.YVec, CType(26, PCDLRN.ENUM_FIELD_TYPES), 0)
                curCmd.PutText(curEl.ZVec, CType(27, PCDLRN.ENUM_FIELD_TYPES), 0)
            End If
            ' Runs for every command, DCC, constructed or neither: the point values XVal, YVal and
            ' ZVal are written into three field triples.
            curCmd.PutText(curEl.XVal, CType(7, PCDLRN.ENUM_FIELD_TYPES), 0)
            curCmd.PutText(curEl.YVal, CType(8, PCDLRN.ENUM_FIELD_TYPES), 0)
            curCmd.PutText(curEl.ZVal, CType(9, PCDLRN.ENUM_FIELD_TYPES), 0)

            curCmd.PutText(curEl.XVal, CType(19, PCDLRN.ENUM_FIELD_TYPES), 0)
            curCmd.PutText(curEl.YVal, CType(20, PCDLRN.ENUM_FIELD_TYPES), 0)
            curCmd.PutText(curEl.ZVal, CType(21, PCDLRN.ENUM_FIELD_TYPES), 0)

            curCmd.PutText(curEl.XVal, CType(22, PCDLRN.ENUM_FIELD_TYPES), 0)
            curCmd.PutText(curEl.YVal, CType(23, PCDLRN.ENUM_FIELD_TYPES), 0)
            curCmd.PutText(curEl.ZVal, CType(24, PCDLRN.ENUM_FIELD_TYPES), 0)

            cmd.ReDraw()
        Catch ex As Exception
            GenericExeptionMessage(ex, "UpdateAutoElementKoordinatenUndVektor")
        End Try
    End Sub

    ''' <summary>
    ''' Writes only the secondary axis vector into the feature command of the class field cmd. The
    ''' target is chosen by cmd.Type rather than by the feature's own type, and the write goes to
    ''' dataset 2 instead of the dataset 100 used elsewhere in this class. Types other than the
    ''' three listed are left untouched.
    ''' </summary>
    Public Sub UpdateAutoElement_NebenVektor(ByVal curEl As ProcessINSFile.ProcessINSFile.PMPFeature)
        Try
            Dim myPointData As PCDLRN.PointData = CType(CreateObject("PCDLRN.PointData"), PCDLRN.PointData)
            Dim myFeatCmd As PCDLRN.FeatCmd = cmd.FeatureCommand
            Select Case cmd.Type
                Case PCDObjektTyp.Kante_642
                    myFeatCmd.PutVector(CType(19, PCDLRN.FVECTOR_TYPES), CType(2, PCDLRN.FDATA_DATASET), curEl.XNebenachseVec, curEl.YNebenachseVec, curEl.ZNebenachseVec)
                Case PCDObjektTyp.Bohrung_650, PCDObjektTyp.Zapfen_651
                    ' An all-zero secondary vector leaves the stored vector as it was. For
                    ' example, (0, 0, 0) is skipped, while (0, 0, 1) is written to vector type
                    ' 2002.
                    If curEl.XNebenachseVec = 0.0# And curEl.YNebenachseVec = 0.0# And curEl.ZNebenachseVec = 0.0# Then
                    Else
                        myFeatCmd.PutVector(CType(2002, PCDLRN.FVECTOR_TYPES), CType(2, PCDLRN.FDATA_DATASET), curEl.XNebenachseVec, curEl.YNebenachseVec, curEl.ZNebenachseVec)
                    End If
            End Select
        Catch ex As Exception
            GenericExeptionMessage(ex, "UpdateAutoElement_NebenVektor")
        End Try
    End Sub

    ''' <summary>
    ''' Fills size, secondary vector, hit counts and strategy parameters of the class field cmd from
    ''' a ClsCSVFeature. Only DCC commands are changed; for any other command the method just moves
    ''' the insertion point and redraws. Errors, including a missing cmd, are shown in a message box
    ''' titled with myFunctionName and are not rethrown.
    ''' </summary>
    Public Sub SchreibeAutoElement_ParameterFürCSVFeature(curCSVFeature As ClsCSVFeature)
        Dim myFunctionName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}",
                                                     "WriteFeaturesToPP",
                                                     "SchreibeAutoElement_ParameterFürCSVFeature")
        Try
            If cmd Is Nothing Then Throw New Exception("cmd Is Nothing")

            ' Moves the parent program's insertion point to just after cmd before anything is
            ' written.
            cmd.Parent.InsertionPointAfter(cmd)

            If cmd.IsDCCFeature Then
                Dim myFeatCmd As PCDLRN.FeatCmd = cmd.FeatureCommand
                Dim myPointData As PCDLRN.PointData = TryCast(CreateObject("PCDLRN.PointData"), PCDLRN.PointData)
                Select Case curCSVFeature.PCDFeatureFeatureType
                    Case PCDObjektTyp.Bohrung_650, PCDObjektTyp.Zapfen_651
                        ' Slots and studs use I1/J1/K1 as vector type 2002, Var1 as data type 6
                        ' and Var2 as data type 14, all in dataset 100 and coordinate system 13.
                        myFeatCmd.PutVector(CType(2002, PCDLRN.FVECTOR_TYPES), CType(100, PCDLRN.FDATA_DATASET),
                                            curCSVFeature.I1, curCSVFeature.J1, curCSVFeature.K1)
                        myPointData.X = curCSVFeature.Var1
                        myFeatCmd.PutData(myPointData, CType(6, PCDLRN.FDATA_TYPES), CType(100, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))
                        myPointData.X = curCSVFeature.Var2
                        myFeatCmd.PutData(myPointData, CType(14, PCDLRN.FDATA_TYPES), CType(100, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))

                        If curCSVFeature.MST IsNot Nothing Then
                            ' The listed strategy names fix both initial and permanent hits at 3.
                            ' Any other strategy name keeps the command's current hit counts.
                            Select Case curCSVFeature.MST.StrategyName
                                Case "TELRILIN_DG", "TELRILIN_DH", "TELRILIN_DI"
                                    myFeatCmd.InitHits = 3
                                    myFeatCmd.PermHits = 3
                                Case "TELRILIN_EG", "TELRILIN_EH", "TELRILIN_EI"
                                    myFeatCmd.InitHits = 3
                                    myFeatCmd.PermHits = 3
                            End Select
                        End If
                    Case PCDObjektTyp.Kreis_648 'Kreis
                        ' Circles take only Var2, as data type 6. Var1 and the I1/J1/K1 vector are
                        ' not used for them.
                        myPointData.X = curCSVFeature.Var2
                        myFeatCmd.PutData(myPointData, CType(6, PCDLRN.FDATA_TYPES), CType(100, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))

                        If curCSVFeature.MST IsNot Nothing Then
                            Select Case curCSVFeature.MST.StrategyName
                                Case "TELRILIN_CA", "TELRILIN_CB", "TELRILIN_CD"
                                    myFeatCmd.InitHits = 3
                                    myFeatCmd.PermHits = 3
                            End Select
                        End If
                    Case PCDObjektTyp.Kugel_657
                        'Kugel
                        myPointData.X = curCSVFeature.Var2
                        myFeatCmd.PutData(myPointData, CType(6, PCDLRN.FDATA_TYPES), CType(100, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))
                        ' After its size is written, the sphere also has a toggle field set, which
                        ' no other type gets in this method.
                        cmd.SetToggleString(1, CType(40, PCDLRN.ENUM_FIELD_TYPES), 0)
                    Case 654
                        'Sechseck
                        Dim myPointDataSechseckVektor As PCDLRN.PointData = CType(CreateObject("PCDLRN.PointData"), PCDLRN.PointData)
                        ' The direction written below is not I1/J1/K1. It is the vector returned
                        ' by GetRotatedVectorForHexagon for this feature and the value 30, which
                        ' replaces the PointData created on the previous line.
                        myPointDataSechseckVektor = curCSVFeature.GetRotatedVectorForHexagon(curCSVFeature, 30)
                        ' The text 6 goes into a command field before the size and the vector are
                        ' written.
                        cmd.PutText("6", CType(489, PCDLRN.ENUM_FIELD_TYPES), 0)
                        myPointData.X = curCSVFeature.Var2
                        myFeatCmd.PutData(myPointData, CType(6, PCDLRN.FDATA_TYPES), CType(100, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))

                        myFeatCmd.PutVector(CType(2002, PCDLRN.FVECTOR_TYPES), CType(100, PCDLRN.FDATA_DATASET),
                                            myPointDataSechseckVektor.I, myPointDataSechseckVektor.J, myPointDataSechseckVektor.K)

                        If curCSVFeature.MST IsNot Nothing Then
                            Select Case curCSVFeature.MST.StrategyName
                                Case "TELRILIN_CA", "TELRILIN_CB", "TELRILIN_CD"
                                    myFeatCmd.InitHits = 3
                                    myFeatCmd.PermHits = 3
                            End Select
                        End If
                    ' These three type codes, like any code not listed, get no type-specific
                    ' writes but still pass through both parameter loops below.
                    Case 649 'Ebene
                    Case 652 'Ellipse
                    Case 653 'NURBS
                End Select


                If curCSVFeature.MST IsNot Nothing Then
                    ' Parameter übergeben
                    For Each cParam In curCSVFeature.mst.ParamPairs
                        Select Case cParam.ParamName
                            Case "TELRILIN_OFFSET_PROBING_PT"
                                myFeatCmd.Depth = cParam.ParamValue
                            Case "TELRILIN_DIST_PLANE_PT"
                                myFeatCmd.Spacer = cParam.ParamValue
                            Case Else
                                m_CSVFeaturesToWrite.allNotYetSupportedParamValue.Add(cParam)
                        End Select

                    Next
                End If

                ' Marking and redrawing happen after the first pass, whether or not the feature
                ' had a strategy.
                cmd.Marked = True
                cmd.ReDraw()

                If curCSVFeature.mst Is Nothing Then

                Else
                    ' Istwerte entsprechend Strategiedatei ersetzen
                    For Each cParam In curCSVFeature.mst.ParamPairs

                        Select Case cParam.ParamName

                            Case "TELRILIN_OFFSET_PROBING_PT"
                                cmd.PutText(cParam.ParamValue, CType(78, PCDLRN.ENUM_FIELD_TYPES), 0)

                            Case "TELRILIN_PROBE_BALL_RADIUS"

                            Case "TELRILIN_DIST_FORM_PT1"

                            Case "TELRILIN_DIST_PRE_PROBING_PT1"

                            Case "TELRILIN_DIST_FORM_PT2"

                            Case "TELRILIN_DIST_PRE_PROBING_PT2"

                            Case "TELRILIN_DIST_FORM_PT_BK"

                            Case "TELRILIN_DIST_PRE_PROBING_PT_BK"

                            Case "TELRILIN_DIST_PLANE_PT"
                                cmd.PutText(cParam.ParamValue, CType(75, PCDLRN.ENUM_FIELD_TYPES), 0)

                        End Select
                    Next
                End If
            End If


            ' Runs for DCC and non-DCC commands alike, so the command is redrawn even when nothing
            ' was written to it.
            cmd.ReDraw()

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, myFunctionName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
        End Try

    End Sub

    ''' <summary>
    ''' Fills IPD defaults and sizes into the class field cmd according to elPMP.PCDFeaturetyp. A
    ''' size of zero or less falls back to a fixed value: for a slot or stud, DVal 0 and LVal 12
    ''' give 10 and 12; for a circle, DVal -1 gives 10; for a sphere, DVal 0 gives 25. This method
    ''' does not check IsDCCFeature itself; the call in UpdateAutoElementKoordinatenUndVektor is
    ''' made only for DCC commands.
    ''' </summary>
    Public Sub SchreibeAutoElement_Parameter(ByVal elPMP As ProcessINSFile.ProcessINSFile.PMPFeature)
        Dim myFunctionName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}",
                                                     "WriteFeaturesToPP",
                                                     "SchreibeAutoElement_Parameter")
        Try
            If cmd Is Nothing Then Throw New Exception("cmd Is Nothing")

            cmd.Parent.InsertionPointAfter(cmd)

            Dim myFeatCmd As PCDLRN.FeatCmd = cmd.FeatureCommand

            Dim myPointData As PCDLRN.PointData = TryCast(CreateObject("PCDLRN.PointData"), PCDLRN.PointData)

            ' Dialogwerte werden aus IPD-Datei gelesen
            Select Case elPMP.PCDFeaturetyp
                Case PCDObjektTyp.Bohrung_650, PCDObjektTyp.Zapfen_651
                    ' Each branch first fills the IPD defaults for its type and then writes the
                    ' feature's own values. Where both write the same field, the feature value is
                    ' the one that remains.
                    Auto_RoundslotMitIPDDefaultsFüllen()
                    myFeatCmd.PutVector(CType(2002, PCDLRN.FVECTOR_TYPES), CType(100, PCDLRN.FDATA_DATASET), elPMP.XNebenachseVec, elPMP.YNebenachseVec, elPMP.ZNebenachseVec)
                    If elPMP.DVal > 0.0 Then
                        myPointData.X = elPMP.DVal
                        myFeatCmd.PutData(myPointData, CType(6, PCDLRN.FDATA_TYPES), CType(100, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))
                    Else
                        myPointData.X = 10
                        myFeatCmd.PutData(myPointData, CType(6, PCDLRN.FDATA_TYPES), CType(100, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))
                    End If
                    If elPMP.LVal > 0.0 Then
                        myPointData.X = elPMP.LVal
                        myFeatCmd.PutData(myPointData, CType(14, PCDLRN.FDATA_TYPES), CType(100, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))
                    Else
                        myPointData.X = 20
                        myFeatCmd.PutData(myPointData, CType(14, PCDLRN.FDATA_TYPES), CType(100, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))
                    End If
                Case PCDObjektTyp.Kreis_648
                    Auto_CircleMitIPDDefaultsFüllen()
                    ' Circles put the secondary vector into vector type 29 rather than 2002.
                    myFeatCmd.PutVector(CType(29, PCDLRN.FVECTOR_TYPES), CType(100, PCDLRN.FDATA_DATASET), elPMP.XNebenachseVec, elPMP.YNebenachseVec, elPMP.ZNebenachseVec)
                    If elPMP.DVal > 0.0 Then
                        myPointData.X = elPMP.DVal
                        myFeatCmd.PutData(myPointData, CType(6, PCDLRN.FDATA_TYPES), CType(100, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))
                    Else
                        myPointData.X = 10
                        myFeatCmd.PutData(myPointData, CType(6, PCDLRN.FDATA_TYPES), CType(100, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))
                    End If
                Case PCDObjektTyp.Kugel_657
                    Auto_SphereMitIPDDefaultsFüllen()
                    If elPMP.DVal > 0.0 Then
                        myPointData.X = elPMP.DVal
                        myFeatCmd.PutData(myPointData, CType(6, PCDLRN.FDATA_TYPES), CType(100, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))
                    Else
                        myPointData.X = 25
                        myFeatCmd.PutData(myPointData, CType(6, PCDLRN.FDATA_TYPES), CType(100, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))
                    End If
                Case PCDObjektTyp.Kante_642
                    Auto_Edge_Feature_MitIPDDefaultsFüllen()
                ' Type 643 reaches no defaults routine at all, while every type not listed gets
                ' the surface defaults.
                Case 643
                Case Else
                    Auto_Surface_FeatureMitIPDDefaultsFüllen()
            End Select

            cmd.Marked = True
            cmd.ReDraw()
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, myFunctionName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
        End Try

    End Sub

End Class

End Namespace
End Namespace
End Namespace
