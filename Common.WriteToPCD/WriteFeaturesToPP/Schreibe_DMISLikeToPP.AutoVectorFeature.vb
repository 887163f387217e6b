' Builds feature commands in a part program through the PCDLRN automation interface. It makes a
' generic geometry feature from a point, a vector and optional expressions, and two kinds of auto
' vector point. Each method adds a new command to the Parent collection of the command it is
' given, inserting it after the marked command, and overwrites the ByRef cmd so the caller then
' holds the new command. The two auto vector methods first store their input in the shared fields
' i_TheoPoint and i_TheoVector, so those fields reflect the most recent call. Each method catches
' every exception, shows its message in a warning box and returns Nothing or an empty string
' instead of throwing.
Imports Common.BasisKlassen.GeoWerte
Imports Common.Math
Imports Common.BasisKlassen.WFeature
Imports Common.Localization
Imports Common.PCDWrapper
Imports Common.WriteToPCD.WriteFeaturesToPP.WFeature.Infrastruktur
Imports Common.ProcessIPDFile.ProcessIPDFile
Imports Common.ProcessINSFile.ProcessINSFile
Imports System.Runtime.InteropServices
Imports Common.BasisKlassen
Imports Common.ProcessINSFile.VWLochmessung
Imports Common.BasisKlassen.WFeature.WFPreProbCircle
Imports Common.ProcessINSFile
Imports Common.ProcessINSFile.ProcessINSFile.clsAlignmentCS
Imports Common.CommonEnumerations.Common


Namespace WriteFeaturesToPP
    Partial Public Module Schreibe_DMISLikeToPP


        ''' <summary>
        ''' Maps sType to a nominal data type toggle and adds a drop geo shape command. It writes
        ''' Center and Vector as both nominal and actual values, sets an object number, and then
        ''' applies expressions from the dictionary. It returns the new command, or Nothing for an
        ''' unsupported type or any exception. cmd is replaced as soon as the command is added, so a
        ''' later failure still leaves the caller pointing at a partly filled command.
        ''' </summary>
        Public Function Schreibe_GenericFeature(ByRef cmd As PCDLRN.Command,
                                                   ByVal sType As String,
                                                   ByVal sID As String,
                                                   ByVal Center As WAI.Point,
                                                   ByVal Vector As WAI.Vektor3,
                                                   ByVal ExpressionDictionary As Dictionary(Of String, String),
                                                   ByVal ArmAssignment As ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT) As PCDLRN.Command




            Dim ReturnValue As PCDLRN.Command = Nothing

            Dim FktName As String = $"{ConstClassName} - {NameOf(Schreibe_GenericFeature)}"

            Try

                ' Toggle value for the nominal data type field, taken from sType as given: POINT
                ' gives 1, PLANE gives 2 and CIRCLE gives 4.
                Dim i_IstFlaeche As Integer = 1

                Select Case sType
                    Case "POINT"
                        i_IstFlaeche = 1
                    Case "CIRCLE"
                        i_IstFlaeche = 4
                    Case "PLANE"
                        i_IstFlaeche = 2
                    Case Else
                        ' An unsupported type returns before the part program is touched, so
                        ' nothing is added and the function result is Nothing.
                        MessageBox.Show("Unsupported type: " & sType, NameOf(Schreibe_GenericFeature), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Function
                End Select


                Dim j As PCDLRN.Commands

                ' The new command goes into the collection that owns cmd. Without a parent, the
                ' exception below is caught and only shown as a warning.
                j = cmd.Parent
                If j Is Nothing Then
                    Throw New Exception("cmds Is Nothing")
                End If

                ' ''holen neue Punktnummer
                Dim strNextId As String = String.Empty
                ' Only L and R produce an ID. Any other arm value leaves strNextId empty, and that
                ' empty text becomes the object number when sID is also empty. The lookup runs
                ' even when the caller supplies sID.
                Select Case ArmAssignment
                    Case ENUM_ARMASSIGNMENT.L
                        strNextId = GetID.Get_NextAvailable_IDInPartProgram("L", My.Settings.ConstGenericFeatID, My.Settings.CounterGenericFeat_L, j)

                    Case ENUM_ARMASSIGNMENT.R
                        strNextId = GetID.Get_NextAvailable_IDInPartProgram("R", My.Settings.ConstGenericFeatID, My.Settings.CounterGenericFeat_R, j)

                End Select

                ' InsAfterMarked places the new command after the marked one, and the assignment
                ' also updates the caller's variable because cmd is ByRef.
                cmd = j.Add(PCDLRN.OBTYPE.OBJ_DROP_GEO_SHAPE, InsAfterMarked:=True)

                Sub_AssignArm(cmd, ArmAssignment, False)

                cmd.Marked = True
                ' Nominal and actual receive identical vector and coordinate values, so the
                ' feature starts with actual equal to nominal.
                cmd.PutText(Vector.I, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_NOMINAL_DIRECTIONAL_VECTOR_x)
                cmd.PutText(Vector.J, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_NOMINAL_DIRECTIONAL_VECTOR_y)
                cmd.PutText(Vector.K, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_NOMINAL_DIRECTIONAL_VECTOR_z)

                cmd.PutText(Vector.I, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_ACTUAL_DIRECTIONAL_VECTOR_x)
                cmd.PutText(Vector.J, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_ACTUAL_DIRECTIONAL_VECTOR_y)
                cmd.PutText(Vector.K, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_ACTUAL_DIRECTIONAL_VECTOR_z)

                cmd.PutText(Center.X, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_NOMINAL_COORDINATE_x)
                cmd.PutText(Center.Y, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_NOMINAL_COORDINATE_y)
                cmd.PutText(Center.Z, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_NOMINAL_COORDINATE_z)

                cmd.PutText(Center.X, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_ACTUAL_COORDINATE_x)
                cmd.PutText(Center.Y, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_ACTUAL_COORDINATE_y)
                cmd.PutText(Center.Z, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_ACTUAL_COORDINATE_z)

                ' A caller-supplied sID takes priority, and the generated ID is only the fallback.
                ' For example, an empty sID with arm L uses the next free L ID found in the part
                ' program.
                If String.IsNullOrEmpty(sID) Then
                    sID = strNextId
                End If

                cmd.PutText(sID, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_NUMBER)


                ' The toggle chosen from sType goes to the nominal data type, while the coordinate
                ' system and R-MEAS vector toggles are fixed at 1 for every type.
                cmd.SetToggleString(i_IstFlaeche, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_NOMINAL_DATA_TYPE)
                '1 = xyz
                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_NOMINAL_COORDINATE_SYSTEM)
                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_R_MEAS_VECTOR_ENABLE)

                cmd.ShowIDOnCad = 0

                Dim sExpr As String

                ' Expressions are applied after the literal coordinates, and only for keys that
                ' are present, so a missing key keeps the value taken from Center. Keys must match
                ' the dictionary's own comparer. A Nothing dictionary throws here, after the
                ' command has already been added.
                If ExpressionDictionary.ContainsKey("THEO_X") = True Then sExpr = ExpressionDictionary("THEO_X") : cmd.SetExpression(sExpr, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_NOMINAL_COORDINATE_x)
                If ExpressionDictionary.ContainsKey("MEAS_X") = True Then sExpr = ExpressionDictionary("MEAS_X") : cmd.SetExpression(sExpr, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_ACTUAL_COORDINATE_x)
                If ExpressionDictionary.ContainsKey("THEO_Y") = True Then sExpr = ExpressionDictionary("THEO_Y") : cmd.SetExpression(sExpr, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_NOMINAL_COORDINATE_y)
                If ExpressionDictionary.ContainsKey("MEAS_Y") = True Then sExpr = ExpressionDictionary("MEAS_Y") : cmd.SetExpression(sExpr, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_ACTUAL_COORDINATE_y)
                If ExpressionDictionary.ContainsKey("THEO_Z") = True Then sExpr = ExpressionDictionary("THEO_Z") : cmd.SetExpression(sExpr, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_NOMINAL_COORDINATE_z)
                If ExpressionDictionary.ContainsKey("MEAS_Z") = True Then sExpr = ExpressionDictionary("MEAS_Z") : cmd.SetExpression(sExpr, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_ACTUAL_COORDINATE_z)
                ' The diameter keys are the only source of a size value in this method, because
                ' Center and Vector carry none.
                If ExpressionDictionary.ContainsKey("THEO_DIAM") = True Then sExpr = ExpressionDictionary("THEO_DIAM") : cmd.SetExpression(sExpr, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_GEOMETRY_NOMINAL_SIZE_1)
                If ExpressionDictionary.ContainsKey("MEAS_DIAM") = True Then sExpr = ExpressionDictionary("MEAS_DIAM") : cmd.SetExpression(sExpr, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_GEOMETRY_ACTUAL_SIZE_1)

                ReturnValue = cmd

            Catch ex As Exception
                ' Failures reach the caller only as this message box followed by a Nothing result,
                ' which looks the same as an unsupported type.
                MessageBox.Show(ex.Message, FktName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

            Return ReturnValue
        End Function




        ''' <summary>
        ''' Adds one auto vector point for curCSVFeature at X, Y, Z with the unit vector I, J, K and
        ''' returns its ID. The command type depends on the active probe. The approach direction,
        ''' the optimized vector and the datasets that receive the point depend on RoleName,
        ''' IsMarkedForFlipVector and EnumVWMP. RMeasFeature goes to all three R-MEAS axes, and
        ''' FeatureID, when given, replaces the generated ID.
        ''' </summary>
        Public Function Schreibe_AutoVectorFeature(ByVal curCSVFeature As ClsCSVFeature,
                                                   ByRef cmd As PCDLRN.Command,
                                                   ByVal X As Double, ByVal Y As Double, ByVal Z As Double,
                                                   ByVal I As Double, ByVal J As Double, ByVal K As Double,
                                                   Optional ByVal RMeasFeature As String = "<Current Alignment>",
                                                   Optional ByVal FeatureID As String = Nothing) As String

            'WICHTIG!!!! Vektor I J K ist immer normiert und das soll er auch immer bleiben!


            Dim ReturnValue As String = String.Empty

            Dim FktName As String = $"{ConstClassName} - {NameOf(Schreibe_AutoVectorFeature)}"

            Try

                ' Stays Nothing when no feature is passed, and in that case the laser defaults
                ' below are skipped.
                Dim oLocalDefault As IPDDefaults = Nothing
                If curCSVFeature IsNot Nothing Then
                    oLocalDefault = curCSVFeature.Parent.IPDDefaults
                End If

                ' The shared fields are set from the raw inputs before any command is created.
                i_TheoPoint = (New WAI.Point(X, Y, Z)).ToPCDPointData
                i_TheoVector = (New WAI.Vektor3(I, J, K)).ToPCDPointData

                Dim wpTheo As WAI.Point
                wpTheo = New WAI.Point(X, Y, Z)
                Dim vecTheo As WAI.Point
                vecTheo = New WAI.Point(I, J, K)

                ' The Optional default applies only when the argument is omitted. An explicit
                ' Nothing is turned back into the current alignment text here.
                If RMeasFeature Is Nothing Then RMeasFeature = "<Current Alignment>"

                Dim ListRefMeas As String() = {RMeasFeature, RMeasFeature, RMeasFeature}

                Dim cmds As PCDLRN.Commands
                cmds = cmd.Parent


                'if Laser use Laser Surface
                If VerifyIf.IsLaserProbeActive(cmd) = True Then
                    cmd = cmds.Add(PCDLRN.OBTYPE.OBJ_PROJ_ON_SURFACE, InsAfterMarked:=True)
                Else
                    ' Any other probe gets a drop geo projection command. Both branches insert
                    ' after the marked command and replace cmd for the caller.
                    cmd = cmds.Add(PCDLRN.OBTYPE.OBJ_DROP_GEO_PROJ, InsAfterMarked:=True)
                End If

                ' Wraps the newly added command and provides the WFeature.PutData calls used for
                ' all dataset writes below, so it must come after the Add.
                Dim myWrpCMD As New ClsCommandWrapper(cmd, Nothing)
                Dim DropZ As Boolean = cmd.FeatureCommand.DropZifVector

                'L/R Arm
                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)


                'Laser??
                If oLocalDefault IsNot Nothing Then
                    ' Laser surface defaults are written only when the new command is a laser
                    ' feature and the feature's parent carries IPD defaults.
                    If VerifyIf.IsLaserFeature(cmd) = True Then
                        oLocalDefault.DefLaserSurfacePoint.Write_Defaults(cmd)
                    End If
                End If

                'diese abfrage heißen autofeats
                Select Case curCSVFeature.RoleName
                    ' Both Nothing and an empty RoleName match vbNullString. These roles always
                    ' get direction 3, whatever IsMarkedForFlipVector says. Every other role gets
                    ' 2 when marked for flip and 3 otherwise. Thick is written in every branch.
                    Case vbNullString, "TELRILIN_CUT_PT", "TELRILIN_PRE_PROBING_CUT_PT"
                        '> #VECTOR.VEC_TO_COMP_PT = KEEP VECTOR UNFLIPPED FOR TARGET POINTS - VECTOR.VEC_TO_COMP_PT is same value as VECTOR.OPTIMIZED_CUT_BASE_VECTOR_UNFLIPPED
                        cmd.SetToggleString(3, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_APPROACH_RETRACT_DISTANCE_DIRECTION)
                        '"BF_THICK"
                        cmd.PutText(curCSVFeature.Thick, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_BEAD_OPTION_NOMINAL_HEIGHT)

                    Case Else
                        'Normalfall

                        If curCSVFeature.IsMarkedForFlipVector = True Then 'CMP

                            '> #TARGFORVEC.VEC_TO_COMP_PT = FLIP VECTOR BY SETTING  "APPROACH_RETRACT_DISTANCE_DIRECTION" to 2. THAT CHANGES THE SIGN "NEGATIVE" OF VECTOR TO "POSITIVE" OF VECTOR
                            'flip = 2
                            cmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_APPROACH_RETRACT_DISTANCE_DIRECTION)
                            '"BF_THICK"
                            cmd.PutText(curCSVFeature.Thick, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_BEAD_OPTION_NOMINAL_HEIGHT)
                        Else

                            cmd.SetToggleString(3, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_APPROACH_RETRACT_DISTANCE_DIRECTION)
                            '"BF_THICK"
                            cmd.PutText(curCSVFeature.Thick, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_BEAD_OPTION_NOMINAL_HEIGHT)
                        End If
                End Select

                ' The point number comes from GetNextID. A non-Nothing FeatureID further down
                ' still replaces it through cmd.ID.
                cmd.PutText(GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT), PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_NUMBER)
                cmd.Marked = True

                'falls Standard -> Pt + Vec
                'falls KeepVec -> Pt

                'Target Vector
                myWrpCMD.WFeature.PutData((New WAI.Point(I, J, K)).ToPCDPointData(),
                                          PCDLRN.FDATA_TYPES.AFDATA_NOMINAL_DIRECTIONAL_VECTOR,
                                          PCDLRN.FDATA_DATASET.AFDATA_MAIN_DATASET,
                                          PCDLRN.FDATA_COORDSYS.FEAT_ACTIVE_COORDINATES)

                'Target Vector
                myWrpCMD.WFeature.PutData((New WAI.Point(I, J, K)).ToPCDPointData(),
                                          PCDLRN.FDATA_TYPES.AFDATA_ACTUAL_DIRECTIONAL_VECTOR,
                                          PCDLRN.FDATA_DATASET.AFDATA_MAIN_DATASET,
                                          PCDLRN.FDATA_COORDSYS.FEAT_ACTIVE_COORDINATES)

                ' The nominal and actual vectors above are always I, J, K. For OPTIMIZED_VECTOR
                ' the optimized vector is also I, J, K. Every other value uses VectorUnflipped
                ' instead, so the optimized vector need not match the nominal one.
                Select Case curCSVFeature.EnumVWMP
                    Case ProcessINSFile.ProcessINSFile.ENUM_VWMP.OPTIMIZED_VECTOR

                        'PutData schreibt das Optimized... bei StemVector flipval rein aber er hat bereits die Riochtigen OPT TELRILIN drin!

                        'Optimized Vector
                        myWrpCMD.WFeature.PutData((New WAI.Point(I, J, K)).ToPCDPointData(),
                                                  PCDLRN.FDATA_TYPES.AFDATA_OPTIMIZED_SURFACE_VECTOR,
                                                  PCDLRN.FDATA_DATASET.AFDATA_MAIN_DATASET,
                                                  PCDLRN.FDATA_COORDSYS.FEAT_ACTIVE_COORDINATES)


                    Case Else
                        'Optimized Vector
                        myWrpCMD.WFeature.PutData((curCSVFeature.VectorUnflipped).ToPCDPointData,
                                                  PCDLRN.FDATA_TYPES.AFDATA_OPTIMIZED_SURFACE_VECTOR,
                                                  PCDLRN.FDATA_DATASET.AFDATA_MAIN_DATASET,
                                                  PCDLRN.FDATA_COORDSYS.FEAT_ACTIVE_COORDINATES)

                End Select


                ' In the flipped path, only the two TELRILIN cut roles get the main nominal point.
                ' All other roles store the point in secondary datasets 2 and 3 and in estimated
                ' bead point 1.
                If curCSVFeature.IsMarkedForFlipVector = True Then 'in FCMP is flipped

                    '2 ist FCMP
                    'if flipped then we have to set OPTIMIZED_SURFACE_POINT = ACTUAL_BEAD_PT1  = ACTUAL_BEAD_PT2 = ACTUAL_BEAD_PT2

                    Select Case curCSVFeature.RoleName
                        Case "TELRILIN_CUT_PT", "TELRILIN_PRE_PROBING_CUT_PT"
                            myWrpCMD.WFeature.PutData(wpTheo.ToPCDPointData, PCDLRN.FDATA_TYPES.AFDATA_NPOINT, PCDLRN.FDATA_DATASET.AFDATA_MAIN_DATASET, PCDLRN.FDATA_COORDSYS.FEAT_ACTIVE_COORDINATES)
                        Case Else

                            myWrpCMD.WFeature.PutData(wpTheo.ToPCDPointData, PCDLRN.FDATA_TYPES.AFDATA_NPOINT, PCDLRN.FDATA_DATASET.AFDATA_SECONDARY_DATASET2, PCDLRN.FDATA_COORDSYS.FEAT_ACTIVE_COORDINATES)
                            myWrpCMD.WFeature.PutData(wpTheo.ToPCDPointData, PCDLRN.FDATA_TYPES.AFDATA_NPOINT, PCDLRN.FDATA_DATASET.AFDATA_SECONDARY_DATASET3, PCDLRN.FDATA_COORDSYS.FEAT_ACTIVE_COORDINATES)


                            'Measured
                            If curCSVFeature.RoleName Is Nothing Then
                                ' A RoleName of Nothing keeps the bead point on the surface. Any
                                ' other role, including an empty string, offsets the point along
                                ' the vector by dThick. Example: point (100, 0, 0) with vector (0,
                                ' 0, 1) and dThick 2 gives (100, 0, 2).
                                myWrpCMD.WFeature.PutData(wpTheo.ToPCDPointData, PCDLRN.FDATA_TYPES.AFDATA_NPOINT, PCDLRN.FDATA_DATASET.AFDATA_BF_BASE_PTS_ESTIMATED_BEAD_PT1, PCDLRN.FDATA_COORDSYS.FEAT_ACTIVE_COORDINATES)
                            Else
                                myWrpCMD.WFeature.PutData((wpTheo + curCSVFeature.dThick * vecTheo).ToPCDPointData, PCDLRN.FDATA_TYPES.AFDATA_NPOINT, PCDLRN.FDATA_DATASET.AFDATA_BF_BASE_PTS_ESTIMATED_BEAD_PT1, PCDLRN.FDATA_COORDSYS.FEAT_ACTIVE_COORDINATES)
                            End If

                    End Select

                Else

                    ' Unflipped path. When the OPR feature is marked for flip, its target is
                    ' computed from X, Y, Z first, and only afterwards is the main nominal point
                    ' written from X, Y, Z.
                    If curCSVFeature.OPR IsNot Nothing Then
                        If curCSVFeature.OPR.IsMarkedForFlipVector = True Then
                            curCSVFeature.Compute_TARGForTELRILIN_CUT_PT(X, Y, Z, True)
                        End If
                    End If


                    'Optimized Point
                    Dim wpMeas As New WAI.Point(X, Y, Z)
                    myWrpCMD.WFeature.PutData((wpMeas).ToPCDPointData,
                                              PCDLRN.FDATA_TYPES.AFDATA_NPOINT,
                                              PCDLRN.FDATA_DATASET.AFDATA_MAIN_DATASET,
                                              PCDLRN.FDATA_COORDSYS.FEAT_ACTIVE_COORDINATES)

                End If


                'RMeas
                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_R_MEAS_VECTOR_ENABLE)

                ' The same RMeasFeature text goes to X, Y and Z, so one reference serves all three
                ' axes. From here to the bead option toggle, the settings match
                ' Schreibe_AutoVectorFeature_2 setting for setting, so a change to one usually
                ' needs the same change in the other.
                cmd.PutText(RMeasFeature, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_R_MEAS_VECTOR_X)
                cmd.PutText(RMeasFeature, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_R_MEAS_VECTOR_Y)
                cmd.PutText(RMeasFeature, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_R_MEAS_VECTOR_Z)


                'align vector
                'alignment vector of feature option= complement of Optimized
                cmd.SetToggleString(3, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_FEATURE_ALIGNMENT_VECTOR_OPTION)

                'Forward SCAN if needed
                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_SCAN_FORWARD_ENABLE)

                'TOOL PROBE
                cmd.PutText("NO", PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_TOOL_DEFAULTS_USE_CURRENT_TOOL_PROBE_STATUS)

                'scan
                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_L_SCAN_RADIUS_MULTISTATION_ENABLE)
                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_MULTISTATION_BORE_SCAN_ENABLE)
                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_MULTISTATION_BORE_SCAN_PATTERN_ENABLE)

                'L_SCAN
                cmd.PutText("", PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_BEAD_OPTION_L_SCAN_AUTO)


                'autoapproach
                cmd.PutText("0", PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_APPROACH_DISTANCE)
                'preferred approach
                cmd.PutText("2", PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_PREFERRED_APPROACH)

                ' 130 Multiprobe
                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_MULTI_PROBE)
                '20 Grid probe
                cmd.PutText("0", PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_GRID_Y_RANGE_GRID_PROBING)
                'Siotnumber
                cmd.PutText("NO", PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_UNCERTAINTY_ID)

                'failure
                cmd.PutText("1", PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_FEATURE_FAILURE_OPTION)


                'toggle Beadoption AUTO Feature
                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_BEAD_OR_REF_OPTION_FEATURE_OPTION)


                ' Only a non-Nothing FeatureID overrides the generated number. An empty string is
                ' still assigned as the ID.
                If FeatureID IsNot Nothing Then
                    'PPIDOverride
                    cmd.ID = FeatureID
                End If

                ' Fast evaluation runs after all fields are set, so it sees the final vectors,
                ' points and options. The input point is then written again to secondary dataset
                ' 3, so that dataset holds X, Y, Z whatever the evaluation left there.
                cmd.FeatureCommand.Evaluate(PCDLRN.EVALUATION_TYPES.EVALUATION_FAST)

                'Schreibe Orig. Hit
                myWrpCMD.WFeature.PutData(wpTheo.ToPCDPointData,
                                          PCDLRN.FDATA_TYPES.AFDATA_NPOINT,
                                          PCDLRN.FDATA_DATASET.AFDATA_SECONDARY_DATASET3,
                                          PCDLRN.FDATA_COORDSYS.FEAT_ACTIVE_COORDINATES)



                ' Redraw shows the finished command. Moving the insertion point after it places
                ' the next added command behind this one.
                cmd.ReDraw()
                cmds.InsertionPointAfter(cmd)

                ' Returns the ID after any FeatureID override. On an exception the empty initial
                ' value is returned instead.
                ReturnValue = cmd.ID

            Catch ex As Exception
                MessageBox.Show(ex.Message, FktName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

            Return ReturnValue
        End Function


        ''' <summary>
        ''' Variant driven by a clsVWHit. It takes the point and vector from VWHit.VP, writes
        ''' nominal, optimized and actual vectors that are all equal to that vector, applies the
        ''' same fixed settings as Schreibe_AutoVectorFeature and uses VWHit.ID as the ID. It sets
        ''' no arm, thickness, approach direction, laser defaults or generated number. It does not
        ''' evaluate and does not move the insertion point. It returns the ID, or an empty string on
        ''' failure.
        ''' </summary>
        Public Function Schreibe_AutoVectorFeature_2(ByVal VWHit As clsVWHit,
                                                     ByRef cmd As PCDLRN.Command) As String

            'WICHTIG!!!! Vektor I J K ist immer normiert und das soll er auch immer bleiben!

            Dim ReturnValue As String = String.Empty

            Dim FktName As String = $"{ConstClassName} - {NameOf(Schreibe_AutoVectorFeature_2)}"

            Try

                ' The shared fields are the PutData payloads below, so they must be set before any
                ' write.
                i_TheoPoint = (VWHit.VP.Point).ToPCDPointData
                i_TheoVector = (VWHit.VP.Vector).ToPCDPointData

                ' R-MEAS is always the current alignment here, with no parameter to change it.
                Dim RefMeas As String = "<Current Alignment>"

                Dim j As PCDLRN.Commands
                j = cmd.Parent


                'if Laser use Laser Surface
                If VerifyIf.IsLaserProbeActive(cmd) = True Then
                    cmd = j.Add(PCDLRN.OBTYPE.OBJ_PROJ_ON_SURFACE, InsAfterMarked:=True)
                Else
                    ' Same probe-dependent choice of command type as in
                    ' Schreibe_AutoVectorFeature, and cmd is again replaced for the caller.
                    cmd = j.Add(PCDLRN.OBTYPE.OBJ_DROP_GEO_PROJ, InsAfterMarked:=True)
                End If

                Dim curFCMD As PCDLRN.FeatCmd
                ' The FeatCmd is fetched once and reused for every PutData call, instead of going
                ' through a wrapper.
                curFCMD = cmd.FeatureCommand
                Dim DropZ As Boolean = curFCMD.DropZifVector

                cmd.Marked = True


                ' All three vector datasets receive the same vector, so no flipped or unflipped
                ' vector is applied in this variant.
                curFCMD.PutData(i_TheoVector,
                         PCDLRN.FDATA_TYPES.AFDATA_NOMINAL_DIRECTIONAL_VECTOR,
                         PCDLRN.FDATA_DATASET.AFDATA_MAIN_DATASET,
                         PCDLRN.FDATA_COORDSYS.FEAT_ACTIVE_COORDINATES)

                curFCMD.PutData(i_TheoVector,
                               PCDLRN.FDATA_TYPES.AFDATA_OPTIMIZED_SURFACE_VECTOR,
                               PCDLRN.FDATA_DATASET.AFDATA_MAIN_DATASET,
                               PCDLRN.FDATA_COORDSYS.FEAT_ACTIVE_COORDINATES)

                curFCMD.PutData(i_TheoVector,
                               PCDLRN.FDATA_TYPES.AFDATA_ACTUAL_DIRECTIONAL_VECTOR,
                               PCDLRN.FDATA_DATASET.AFDATA_MAIN_DATASET,
                               PCDLRN.FDATA_COORDSYS.FEAT_ACTIVE_COORDINATES)


                'RMeas
                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_R_MEAS_VECTOR_ENABLE)
                ' One reference text is written to all three R-MEAS axes.
                cmd.PutText(RefMeas, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_R_MEAS_VECTOR_X)
                cmd.PutText(RefMeas, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_R_MEAS_VECTOR_Y)
                cmd.PutText(RefMeas, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_R_MEAS_VECTOR_Z)

                'align vector
                'alignment vector of feature option= complement of Optimized
                cmd.SetToggleString(3, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_FEATURE_ALIGNMENT_VECTOR_OPTION)

                'Forward SCAN if needed
                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_SCAN_FORWARD_ENABLE)

                'TOOL PROBE
                cmd.PutText("NO", PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_TOOL_DEFAULTS_USE_CURRENT_TOOL_PROBE_STATUS)

                'scan
                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_L_SCAN_RADIUS_MULTISTATION_ENABLE)
                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_MULTISTATION_BORE_SCAN_ENABLE)
                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_MULTISTATION_BORE_SCAN_PATTERN_ENABLE)

                'L_SCAN
                cmd.PutText("", PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_BEAD_OPTION_L_SCAN_AUTO)


                'autoapproach
                cmd.PutText("0", PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_APPROACH_DISTANCE)
                'preferred approach
                cmd.PutText("2", PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_PREFERRED_APPROACH)

                ' 130 Multiprobe
                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_MULTI_PROBE)
                '20 Grid probe
                cmd.PutText("0", PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_GRID_Y_RANGE_GRID_PROBING)
                'Siotnumber
                cmd.PutText("NO", PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_UNCERTAINTY_ID)

                'failure
                cmd.PutText("1", PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_OBJECT_FEATURE_FAILURE_OPTION)


                'toggle Beadoption AUTO Feature
                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.FIELD_TYPE_BEAD_OR_REF_OPTION_FEATURE_OPTION)

                ' The point is written only after this first redraw, followed by the ID from
                ' VWHit.
                cmd.ReDraw()

                curFCMD.PutData(i_TheoPoint,
                                PCDLRN.FDATA_TYPES.AFDATA_NPOINT,
                                PCDLRN.FDATA_DATASET.AFDATA_MAIN_DATASET,
                                PCDLRN.FDATA_COORDSYS.FEAT_ACTIVE_COORDINATES)

                'PPIDOverride
                cmd.ID = VWHit.ID

                ' The second redraw shows the command with the point and the ID from VWHit.
                cmd.ReDraw()

                ReturnValue = cmd.ID


            Catch ex As Exception
                ' Errors surface only as this warning box. The caller then receives the empty
                ' initial ID.
                MessageBox.Show(ex.Message, FktName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

            Return ReturnValue
        End Function

    End Module
End Namespace
