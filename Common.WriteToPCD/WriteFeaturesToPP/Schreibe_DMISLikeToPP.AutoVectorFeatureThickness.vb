' Builds PC-DMIS auto vector point commands from a parsed CSV feature and nominal X, Y, Z and I,
' J, K values, in three variants. Each variant adds a new command to the Commands collection that
' owns the passed command, hands it back through the ByRef cmd parameter, and then fills the
' alignment references, toggles and fixed inspection fields. Schreibe_AutoVectorFeature_2 writes
' the nominals through FeatCmd.PutData. The OhneACTLThickness variant writes the vector fields as
' text with a zero sampling range, or sends the data to the XML writer instead. The
' WithACTLThickness variant writes the CSV thickness, handles vector flipping, fills the report
' datasets and evaluates the feature. The first and third variants share the module-level
' i_TheoPoint, i_TheoVector, i_TargPoint and i_ReportVector objects: _2 replaces them with new
' objects, while the thickness variant updates them in place with XYZ.
Imports System.Xml.Serialization
Imports PCDLRN
Imports PcdWrapper
Imports System.Windows.Forms
Imports System.Globalization

Imports Common.ProcessINSFile.ProcessINSFile.VerifyIf
Imports Common.ProcessINSFile.ProcessINSFile.FindInCollInsFile
Imports CSVFeatures = Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature

Imports Common.WriteToPCD.WriteFeaturesToPP.Module_GlobalDeclarations

Namespace WriteFeaturesToPP
    Partial Public Module Schreibe_DMISLikeToPP

        ''' <summary>
        ''' Adds a laser surface point when IsLaserProbeActive reports a laser on the incoming
        ''' command, otherwise an auto vector point, and replaces the caller's cmd with the new
        ''' command. The nominal point and vector go in through FeatCmd.PutData rather than through
        ''' text fields. Returns the new command's ID, or String.Empty if any step throws, because
        ''' the result is set to empty first and only reassigned on the last line of the Try.
        ''' </summary>
        Public Function Schreibe_AutoVectorFeature_2(ByVal curCSVFeature As CSVFeatures, _
                                                     ByRef cmd As PCDLRN.Command, _
                                                     ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal I As Double, ByVal J As Double, ByVal K As Double, _
                                                     Optional ByVal RMeasFeature As String = "<Current Alignment>", Optional ByVal FeatureID As String = Nothing) As String

            Schreibe_AutoVectorFeature_2 = String.Empty
            Try
                Dim CSVDefaults As Common.ProcessIPDFile.ProcessIPDFile.IPDDefaults = Nothing

                ' Without a CSV feature no defaults, arm or generated point ID are written.
                If curCSVFeature IsNot Nothing Then
                    ' If we have a Feature, We want the defaults for the that feature
                    CSVDefaults = curCSVFeature.Parent.IPDDefaults
                End If


                ' Replaces the shared i_TheoPoint and i_TheoVector with new objects built from the
                ' arguments. Later calls that use XYZ on these fields, such as the thickness
                ' variant, then write into these new objects.
                i_TheoPoint = New Common.Math.WAI.Point(X, Y, Z).ToPCDPointData
                i_TheoVector = New Common.Math.WAI.Vektor3(I, J, K).ToPCDPointData

                ' An explicit Nothing argument bypasses the optional default, so the default is
                ' restored here. The three alignment-ID fields below then all receive the same
                ' name.
                If RMeasFeature Is Nothing Then
                    RMeasFeature = "<Current Alignment>"
                End If

                Dim MeasFeature() As String = {RMeasFeature, RMeasFeature, RMeasFeature}

                ' The new command goes into the same Commands collection that owns the passed
                ' command, so cmd must not be Nothing. A Nothing cmd throws here and the method
                ' returns String.Empty.
                Dim commands As PCDLRN.Commands = cmd.Parent

                ' The probe check looks at the incoming command, before cmd is replaced by the new
                ' one.
                If IsLaserProbeActive(cmd) = True Then
                    cmd = commands.Add(PCDLRN.OBTYPE.LASER_SURFACE_POINT, True)
                Else
                    cmd = commands.Add(PCDLRN.OBTYPE.AUTO_VECTOR_POINT, True)
                End If
                ' FeatCmd is taken right after Add, so all PutData calls below target the new
                ' command.
                Dim FeatCmd As PCDLRN.FeatCmd = cmd.FeatureCommand
                If curCSVFeature IsNot Nothing Then Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                ' Fill in the misc items used in all probe configurations
                ' Only for the laser probe. ( For contact probe since day it is not it is used)
                If (CSVDefaults IsNot Nothing) Then
                    ' Laser defaults are written only when CSV defaults exist and the new command
                    ' is a laser feature. A contact auto vector point gets no IPD defaults in this
                    ' method, unlike in Schreibe_AutoVectorFeature_WithACTLThickness.
                    If (Common.ProcessINSFile.ProcessINSFile.VerifyIf.IsLaserFeature(cmd)) Then
                        CSVDefaults.DefLaserSurfacePoint.Write_Defaults(cmd)
                    End If
                End If

                ' The generated point ID is written only when a CSV feature is given. An explicit
                ' FeatureID set further down still replaces the command ID.
                If curCSVFeature IsNot Nothing Then cmd.PutText(GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT), PCDLRN.ENUM_FIELD_TYPES.FTYPE_POINT_ID)

                cmd.Marked = True

                ' set the Theo data
                FeatCmd.PutData(i_TheoVector, FDATA_TYPES.DT_THEO_CONST, FDATA_DATASET.CurrentSet, FDATA_COORDSYS.CurrentAlignment)
                ' The same theoretical vector also fills both user constant slots, whereas the
                ' thickness variant stores the report vector there.
                FeatCmd.PutData(i_TheoVector, FDATA_TYPES.DT_CONST_USER1, FDATA_DATASET.CurrentSet, FDATA_COORDSYS.CurrentAlignment)
                FeatCmd.PutData(i_TheoVector, FDATA_TYPES.DT_CONST_USER2, FDATA_DATASET.CurrentSet, FDATA_COORDSYS.CurrentAlignment)

                ' The MA_COORD toggle is set before the three alignment-name fields are filled
                ' with RMeasFeature.
                cmd.SetToggleString(Cmd_Toggles.PCD_MA_COORD, PCDLRN.ENUM_FIELD_TYPES.FTYPE_TOGGLE4)

                cmd.PutText(RMeasFeature, PCDLRN.ENUM_FIELD_TYPES.FTYPE_MEAS_ALIGN_NOM_ID1)
                cmd.PutText(RMeasFeature, PCDLRN.ENUM_FIELD_TYPES.FTYPE_MEAS_ALIGN_NOM_ID2)
                cmd.PutText(RMeasFeature, PCDLRN.ENUM_FIELD_TYPES.FTYPE_MEAS_ALIGN_NOM_ID3)

                cmd.SetToggleString(Cmd_Toggles.PCD_FEAT_ANGLE, PCDLRN.ENUM_FIELD_TYPES.FTYPE_TOGGLE24)
                cmd.SetToggleString(Cmd_Toggles.PCD_SYMBOL_NO, PCDLRN.ENUM_FIELD_TYPES.FTYPE_TOGGLE38)

                ' The reference frame and toggles 13, 22, 23 and 16 are switched off. The fixed
                ' fields get constant text: an empty comment, plan number 0, method ID 2,
                ' frequency 0 and one measurement point.
                cmd.PutText("NO", PCDLRN.ENUM_FIELD_TYPES.FTYPE_REF_FRAME_SPECIFIED)
                cmd.SetToggleString(Cmd_Toggles.PCD_TOG_NO, PCDLRN.ENUM_FIELD_TYPES.FTYPE_TOGGLE13)

                cmd.SetToggleString(Cmd_Toggles.PCD_TOG_NO, PCDLRN.ENUM_FIELD_TYPES.FTYPE_TOGGLE22)
                cmd.SetToggleString(Cmd_Toggles.PCD_TOG_NO, PCDLRN.ENUM_FIELD_TYPES.FTYPE_TOGGLE23)

                cmd.PutText("", PCDLRN.ENUM_FIELD_TYPES.FTYPE_PART_PROGRAM_COMMENT)
                cmd.PutText("0", PCDLRN.ENUM_FIELD_TYPES.FTYPE_INSP_PLAN_NUMBER)
                cmd.PutText("2", PCDLRN.ENUM_FIELD_TYPES.FTYPE_MAETHOD_OF_MEASURE_ID)
                cmd.SetToggleString(Cmd_Toggles.PCD_TOG_NO, PCDLRN.ENUM_FIELD_TYPES.FTYPE_TOGGLE16)
                cmd.PutText("0", PCDLRN.ENUM_FIELD_TYPES.FTYPE_INSP_FREQUENCY)
                cmd.PutText("NO", PCDLRN.ENUM_FIELD_TYPES.FTYPE_REMOVE_FROM_PROGRAM)
                cmd.PutText("1", PCDLRN.ENUM_FIELD_TYPES.FTYPE_NUM_MEAS_POINTS)
                cmd.SetToggleString(Cmd_Toggles.PCD_BESTFIT_LS, PCDLRN.ENUM_FIELD_TYPES.FTYPE_TOGGLE5)

                ' The first redraw follows the text and toggle edits. The 3D theoretical point is
                ' written after it, and a second redraw follows the optional ID change.
                cmd.ReDraw()

                ' set the Theo data for the point
                FeatCmd.PutData(i_TheoPoint, FDATA_TYPES.DT_THEO_3D_POINT, FDATA_DATASET.CurrentSet, FDATA_COORDSYS.CurrentAlignment)

                ' A caller-supplied FeatureID replaces whatever ID the command holds at this
                ' point, including one built from the generated point ID.
                If FeatureID IsNot Nothing Then cmd.ID = FeatureID

                cmd.ReDraw()

                ' The return value is read back from the command, so it is the ID the command
                ' actually holds after the assignment.
                Schreibe_AutoVectorFeature_2 = cmd.ID
            Catch ex As Exception
                ' Errors are reported through GenericExeptionMessage and not rethrown. The caller
                ' then gets String.Empty, while cmd may already refer to the partly filled new
                ' command.
                GenericExeptionMessage(ex, "Schreibe_AutoVectorFeature_2")
            End Try

        End Function

        ''' <summary>
        ''' Write a vector feature without the ACTL thickness.
        ''' </summary>
        ''' <param name="cmd">The Command from wich all the vector parameters will be taken.</param>
        ''' <param name="curCSVFeature">With this parameter we can know the feature's ID.</param>
        ''' <returns>Name of the feature.</returns>
        Public Function Schreibe_AutoVectorFeature_OhneACTLThickness(ByVal curCSVFeature As CSVFeatures,
                                                                     ByRef cmd As PCDLRN.Command,
                                                                     ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal I As Double, ByVal J As Double, ByVal K As Double,
                                                                     Optional ByVal RMeasFeature As String = "<Current Alignment>", Optional ByVal FeatureID As String = Nothing) As String
            ' String.Empty is also the result in XML mode, because only the PC-DMIS branch assigns
            ' cmd.ID to the return value.
            Schreibe_AutoVectorFeature_OhneACTLThickness = String.Empty
            Try

                ' Restores the default name when Nothing is passed explicitly, as in the other
                ' variants.
                If RMeasFeature Is Nothing Then
                    RMeasFeature = "<Current Alignment>"
                End If

                ' MeasFeature is passed only to the XML writer; the PC-DMIS branch uses
                ' RMeasFeature directly.
                Dim MeasFeature() As String = {RMeasFeature, RMeasFeature, RMeasFeature}

                ' When m_IsXMLFileAskedFor is set, nothing is added to the part program. Instead
                ' the point and vector go to m_XMLTextWriter together with FeatureID and the three
                ' alignment names, and cmd stays unchanged.
                If m_IsXMLFileAskedFor = True Then
                    Dim curVect As New Common.Math.WAI.VectorPoint(X, Y, Z, I, J, K)
                    Schreibe_PCDCommandsInXMLDatei.XMLSchreibe_AutoVectorFeature(m_XMLTextWriter, curCSVFeature, curVect, FeatureID, MeasFeature)
                Else
                    Dim commands As PCDLRN.Commands = cmd.Parent
                    ' Always use the regular vector feature. It will not matter with a laser but any will accept a vector feature without a thickness
                    ' As our Thickness is going to be replaced by a computation of the CAD to find the actual point height is going to be replaced later in the code
                    ' by multiplying the vector I,J, K with the ACTL Thickness that has just been read from the CAD or part program
                    cmd = commands.Add(PCDLRN.OBTYPE.AUTO_VECTOR_POINT, True)
                    ' In this branch curCSVFeature is read without a Nothing check here and in the
                    ' ID, flip and unflipped-vector steps, so this branch needs a CSV feature. A
                    ' Nothing feature throws and the result stays empty.
                    Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)

                    ' Fill in the misc items used in all probe configurations
                    cmd.SetToggleString(Cmd_Toggles.PCD_VECT_BASED_ONE_PT, PCDLRN.ENUM_FIELD_TYPES.FTYPE_SCAN_BASED_AUTOFEATURE)


                    ' A sampling range of 0 goes with the one-point vector mode set above, so no
                    ' thickness is stored. The thickness variant writes CSVFeature.Thick into this
                    ' same field.
                    cmd.PutText("0", PCDLRN.ENUM_FIELD_TYPES.FTYPE_POINT_SAMPLING_RANGE)
                    ' The point ID always comes from GetNextID here; FeatureID can still replace
                    ' the command ID at the end.
                    cmd.PutText(GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT), PCDLRN.ENUM_FIELD_TYPES.FTYPE_POINT_ID)

                    cmd.Marked = True

                    ' Set the Current
                    cmd.PutText(I.ToString(F), PCDLRN.ENUM_FIELD_TYPES.FTYPE_POINT1_UNIT_VECTOR_I)
                    cmd.PutText(J.ToString(F), PCDLRN.ENUM_FIELD_TYPES.FTYPE_POINT1_UNIT_VECTOR_J)
                    cmd.PutText(K.ToString(F), PCDLRN.ENUM_FIELD_TYPES.FTYPE_POINT1_UNIT_VECTOR_K)
                    ' The same I, J, K are copied into the point-1, workpiece and
                    ' contacting-member vector fields, so all three vector field groups agree.
                    cmd.PutText(I.ToString(F), PCDLRN.ENUM_FIELD_TYPES.FTYPE_WORKPIECE_VECTOR_VI)
                    cmd.PutText(J.ToString(F), PCDLRN.ENUM_FIELD_TYPES.FTYPE_WORKPIECE_VECTOR_VJ)
                    cmd.PutText(K.ToString(F), PCDLRN.ENUM_FIELD_TYPES.FTYPE_WORKPIECE_VECTOR_VK)
                    cmd.PutText(I.ToString(F), PCDLRN.ENUM_FIELD_TYPES.FTYPE_CONTACTING_MEMBER_VECTOR_VI)
                    cmd.PutText(J.ToString(F), PCDLRN.ENUM_FIELD_TYPES.FTYPE_CONTACTING_MEMBER_VECTOR_VJ)
                    cmd.PutText(K.ToString(F), PCDLRN.ENUM_FIELD_TYPES.FTYPE_CONTACTING_MEMBER_VECTOR_VK)

                    ' Both branches write X, Y, Z into the same nine coordinate fields. They
                    ' differ only in that the unflagged branch first calls
                    ' Compute_TARGForTELRILIN_CUT_PT when the feature's OPR is flagged for
                    ' flipping.
                    If curCSVFeature.IsMarkedForFlipVector = True Then
                        cmd.PutText(X.ToString, PCDLRN.ENUM_FIELD_TYPES.FTYPE_POINT1_UNIT_VECTOR_X)
                        cmd.PutText(Y.ToString, PCDLRN.ENUM_FIELD_TYPES.FTYPE_POINT1_UNIT_VECTOR_Y)
                        cmd.PutText(Z.ToString, PCDLRN.ENUM_FIELD_TYPES.FTYPE_POINT1_UNIT_VECTOR_Z)
                        cmd.PutText(X.ToString, PCDLRN.ENUM_FIELD_TYPES.FTYPE_WORKPIECE_VECTOR_X)
                        cmd.PutText(Y.ToString, PCDLRN.ENUM_FIELD_TYPES.FTYPE_WORKPIECE_VECTOR_Y)
                        cmd.PutText(Z.ToString, PCDLRN.ENUM_FIELD_TYPES.FTYPE_WORKPIECE_VECTOR_Z)
                        cmd.PutText(X.ToString, PCDLRN.ENUM_FIELD_TYPES.FTYPE_CONTACTING_MEMBER_VECTOR_X)
                        cmd.PutText(Y.ToString, PCDLRN.ENUM_FIELD_TYPES.FTYPE_CONTACTING_MEMBER_VECTOR_Y)
                        cmd.PutText(Z.ToString, PCDLRN.ENUM_FIELD_TYPES.FTYPE_CONTACTING_MEMBER_VECTOR_Z)
                    Else
                        ' OPR is checked for Nothing before its flag is read, so a feature without
                        ' OPR skips the computation.
                        If (curCSVFeature.OPR IsNot Nothing) Then
                            If (curCSVFeature.OPR.IsMarkedForFlipVector = True) Then
                                curCSVFeature.Compute_TARGForTELRILIN_CUT_PT(X, Y, Z, True)
                            End If
                        End If
                        cmd.PutText(X.ToString, PCDLRN.ENUM_FIELD_TYPES.FTYPE_POINT1_UNIT_VECTOR_X)
                        cmd.PutText(Y.ToString, PCDLRN.ENUM_FIELD_TYPES.FTYPE_POINT1_UNIT_VECTOR_Y)
                        cmd.PutText(Z.ToString, PCDLRN.ENUM_FIELD_TYPES.FTYPE_POINT1_UNIT_VECTOR_Z)
                        cmd.PutText(X.ToString, PCDLRN.ENUM_FIELD_TYPES.FTYPE_WORKPIECE_VECTOR_X)
                        cmd.PutText(Y.ToString, PCDLRN.ENUM_FIELD_TYPES.FTYPE_WORKPIECE_VECTOR_Y)
                        cmd.PutText(Z.ToString, PCDLRN.ENUM_FIELD_TYPES.FTYPE_WORKPIECE_VECTOR_Z)
                        cmd.PutText(X.ToString, PCDLRN.ENUM_FIELD_TYPES.FTYPE_CONTACTING_MEMBER_VECTOR_X)
                        cmd.PutText(Y.ToString, PCDLRN.ENUM_FIELD_TYPES.FTYPE_CONTACTING_MEMBER_VECTOR_Y)
                        cmd.PutText(Z.ToString, PCDLRN.ENUM_FIELD_TYPES.FTYPE_CONTACTING_MEMBER_VECTOR_Z)
                    End If

                    ' Point-2 vector fields take the I, J, K arguments. The three feature-vector
                    ' fields take the feature's unflipped components, so they come from
                    ' curCSVFeature and not from the arguments.
                    cmd.PutText(I.ToString(F), PCDLRN.ENUM_FIELD_TYPES.FTYPE_POINT2_UNIT_VECTOR_I)
                    cmd.PutText(J.ToString(F), PCDLRN.ENUM_FIELD_TYPES.FTYPE_POINT2_UNIT_VECTOR_J)
                    cmd.PutText(K.ToString(F), PCDLRN.ENUM_FIELD_TYPES.FTYPE_POINT2_UNIT_VECTOR_K)
                    cmd.PutText(CDbl(curCSVFeature.IUnflipped).ToString(F), PCDLRN.ENUM_FIELD_TYPES.FTYPE_FEATURE_VECTOR1)
                    cmd.PutText(CDbl(curCSVFeature.JUnflipped).ToString(F), PCDLRN.ENUM_FIELD_TYPES.FTYPE_FEATURE_VECTOR2)
                    cmd.PutText(CDbl(curCSVFeature.KUnflipped).ToString(F), PCDLRN.ENUM_FIELD_TYPES.FTYPE_FEATURE_VECTOR3)

                    ' Toggle and alignment fields follow the same order as in
                    ' Schreibe_AutoVectorFeature_2.
                    cmd.SetToggleString(Cmd_Toggles.PCD_MA_COORD, PCDLRN.ENUM_FIELD_TYPES.FTYPE_TOGGLE4)

                    ' the toggle will need to be the same as the toggle for the cooresponding point
                    cmd.PutText(RMeasFeature, PCDLRN.ENUM_FIELD_TYPES.FTYPE_MEAS_ALIGN_NOM_ID1)
                    cmd.PutText(RMeasFeature, PCDLRN.ENUM_FIELD_TYPES.FTYPE_MEAS_ALIGN_NOM_ID2)
                    cmd.PutText(RMeasFeature, PCDLRN.ENUM_FIELD_TYPES.FTYPE_MEAS_ALIGN_NOM_ID3)

                    cmd.SetToggleString(Cmd_Toggles.PCD_FEAT_ANGLE, PCDLRN.ENUM_FIELD_TYPES.FTYPE_TOGGLE24)

                    ' Fill in the Contact Defaults
                    cmd.SetToggleString(Cmd_Toggles.PCD_SYMBOL_NO, PCDLRN.ENUM_FIELD_TYPES.FTYPE_TOGGLE38)
                    cmd.PutText("NO", PCDLRN.ENUM_FIELD_TYPES.FTYPE_REF_FRAME_SPECIFIED)

                    cmd.SetToggleString(Cmd_Toggles.PCD_TOG_NO, PCDLRN.ENUM_FIELD_TYPES.FTYPE_TOGGLE13)
                    cmd.SetToggleString(Cmd_Toggles.PCD_TOG_NO, PCDLRN.ENUM_FIELD_TYPES.FTYPE_TOGGLE22)
                    cmd.SetToggleString(Cmd_Toggles.PCD_TOG_NO, PCDLRN.ENUM_FIELD_TYPES.FTYPE_TOGGLE23)
                    cmd.PutText("", PCDLRN.ENUM_FIELD_TYPES.FTYPE_PART_PROGRAM_COMMENT)
                    cmd.PutText("0", PCDLRN.ENUM_FIELD_TYPES.FTYPE_INSP_PLAN_NUMBER)
                    cmd.PutText("2", PCDLRN.ENUM_FIELD_TYPES.FTYPE_MAETHOD_OF_MEASURE_ID)
                    cmd.SetToggleString(Cmd_Toggles.PCD_TOG_NO, PCDLRN.ENUM_FIELD_TYPES.FTYPE_TOGGLE16)
                    cmd.PutText("0", PCDLRN.ENUM_FIELD_TYPES.FTYPE_INSP_FREQUENCY)
                    cmd.PutText("NO", PCDLRN.ENUM_FIELD_TYPES.FTYPE_REMOVE_FROM_PROGRAM)
                    cmd.PutText("1", PCDLRN.ENUM_FIELD_TYPES.FTYPE_NUM_MEAS_POINTS)
                    cmd.SetToggleString(Cmd_Toggles.PCD_BESTFIT_LS, PCDLRN.ENUM_FIELD_TYPES.FTYPE_TOGGLE5)

                    ' An explicit FeatureID replaces the generated point ID as the command ID.
                    If FeatureID IsNot Nothing Then cmd.ID = FeatureID

                    ' Returns the ID read back from the new command; this is the only place the
                    ' PC-DMIS branch sets the result.
                    Schreibe_AutoVectorFeature_OhneACTLThickness = cmd.ID
                End If

            Catch ex As Exception
                ' Errors are reported through GenericExeptionMessage and not rethrown. The caller
                ' then gets String.Empty, and cmd may already refer to the new command.
                GenericExeptionMessage(ex, "Schreibe_AutoVectorFeature_OhneACTLThickness")
            End Try

        End Function

        ''' <summary>
        ''' Write a vector feature with the THICK parameter of the CSV.
        ''' </summary>
        ''' <param name="cmd">The Feature Command.</param>
        ''' <returns>Last command of the feature.</returns>
        Public Function Schreibe_AutoVectorFeature_WithACTLThickness(ByVal CSVFeature As CSVFeatures,
                                                                     ByRef cmd As PCDLRN.Command, ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal I As Double, ByVal J As Double, ByVal K As Double,
                                                                     Optional ByVal RMeasFeature As String = "<Current Alignment>", Optional ByVal FeatureID As String = Nothing) As PCDLRN.Command

            ' The result starts as the incoming command and is only updated near the end. On any
            ' exception the caller therefore gets back the original command object, even though
            ' the ByRef cmd may already refer to the newly added one.
            Schreibe_AutoVectorFeature_WithACTLThickness = cmd

            ' astrProcedure joins ConstClassName and the method name with " - ". It is used as the
            ' caption of the error message box in the Catch block.
            Dim astrProcedure As String = String.Format(CultureInfo.CurrentCulture(),
                                                        "{0} - {1}",
                                                        ConstClassName,
                                                        "Schreibe_AutoVectorFeature_WithACTLThickness")

            Try
                ' A Nothing command is turned into an exception with a readable message, which the
                ' Catch block shows, instead of failing on cmd.Parent.
                If cmd Is Nothing Then Throw New Exception("cmd Is Nothing")

                Dim commands As PCDLRN.Commands = cmd.Parent
                ' Places the insertion point after the incoming command, so the command added
                ' below follows it in the part program.
                commands.InsertionPointAfter(cmd)

                ' Unlike the other variants, CSVFeature is required here. Its Parent, flags,
                ' thickness, settings and comment are read throughout without Nothing checks.
                Dim CSVDefaults As Common.ProcessIPDFile.ProcessIPDFile.IPDDefaults = CSVFeature.Parent.IPDDefaults

                ' Only the literal default name is resolved to the part program's RMEAS ID. Any
                ' other value, including Nothing or empty, is used as given; an empty or Nothing
                ' value also skips the read-back warning further down.
                If String.Equals(RMeasFeature, "<Current Alignment>") Then
                    RMeasFeature = CSVFeature.Get_RMEASIDFromPartProgram(cmd.Parent)
                End If

                Dim MeasFeature() As String = {RMeasFeature, RMeasFeature, RMeasFeature}

                Dim curVect As New Common.Math.WAI.VectorPoint(X, Y, Z, I, J, K)

                ' Perhap we have to flip the Vector here
                If (CSVFeature.IsMarkedForFlipVector = True) Then
                    ' When the feature is flagged for flipping, the vector comes from the negated
                    ' unflipped components instead of I, J, K. For example, an unflipped vector
                    ' (0, 0, 1) becomes (0, 0, -1).
                    curVect.Vector.I = -CSVFeature.IUnflipped
                    curVect.Vector.J = -CSVFeature.JUnflipped
                    curVect.Vector.K = -CSVFeature.KUnflipped
                End If

                ' The theoretical point, theoretical vector and target start from curVect, and the
                ' report vector starts from the unflipped vector. The flip branch below overwrites
                ' the target and report vector. All four are shared module-level objects updated
                ' in place.
                i_TheoPoint.XYZ(curVect.Point.X, curVect.Point.Y, curVect.Point.Z)
                i_TheoVector.XYZ(curVect.Vector.I, curVect.Vector.J, curVect.Vector.K)
                i_TargPoint.XYZ(curVect.Point.X, curVect.Point.Y, curVect.Point.Z)
                i_ReportVector.XYZ(CSVFeature.UnflippedVector.I, CSVFeature.UnflippedVector.J, CSVFeature.UnflippedVector.K)

                ' The probe type is judged on the incoming command; the second check below runs on
                ' the new command.
                If IsLaserProbeActive(cmd) = True Then
                    cmd = commands.Add(PCDLRN.OBTYPE.LASER_SURFACE_POINT, True)
                Else
                    cmd = commands.Add(PCDLRN.OBTYPE.AUTO_VECTOR_POINT, True)
                End If

                ' The arm assignment comes before the defaults, so the defaults are written to a
                ' command that already has its arm.
                Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)

                ' Fill in the Defaults Values
                If IsLaserProbeActive(cmd) = True Then
                    ' Deal with defaults for Vector Feature driven by a Laser Probe (Perceptron)
                    If (CSVDefaults IsNot Nothing) Then
                        ' Laser defaults apply only when CSV defaults exist; with no defaults the
                        ' command keeps whatever values Add gave it.
                        CSVDefaults.DefLaserSurfacePoint.Write_Defaults(cmd)
                    End If
                Else
                    ' Regular Contact Probe ( Renishaw )
                    If (CSVDefaults IsNot Nothing) Then
                        CSVDefaults.DefAutoVectorPoint.Write_Defaults(cmd)
                    End If
                End If

                If CSVFeature.IsMarkedForFlipVector = True Then
                    ' The target is the point moved Thick along the flipped vector. For example,
                    ' point (10, 0, 5), flipped vector (0, 0, -1) and Thick 2 give target (10, 0,
                    ' 3). The report vector is the negated flipped vector, here (0, 0, 1), which
                    ' is the unflipped direction.
                    Dim ptTarget As New Common.Math.WAI.Point()
                    ' Compute the target of the vector using the same process as the Laser
                    ptTarget = curVect.Point + CSVFeature.Thick * curVect.Vector
                    i_TargPoint.XYZ(ptTarget.X, ptTarget.Y, ptTarget.Z)
                    i_ReportVector.XYZ(-curVect.Vector.I, -curVect.Vector.J, -curVect.Vector.K)
                    'automatic vector Flip Toggle
                    cmd.SetToggleString(Cmd_Toggles.PCD_VECT_BASED_TWO_PTS, PCDLRN.ENUM_FIELD_TYPES.FTYPE_SCAN_BASED_AUTOFEATURE)
                Else
                    ' Write the ACTL Thickness in the part program
                    cmd.SetToggleString(Cmd_Toggles.PCD_VECT_BASED_ONE_PT, PCDLRN.ENUM_FIELD_TYPES.FTYPE_SCAN_BASED_AUTOFEATURE)
                End If
                ' The CSV thickness is written as the sampling range in both the two-point flipped
                ' mode and the one-point mode.
                cmd.PutText(CSVFeature.Thick, PCDLRN.ENUM_FIELD_TYPES.FTYPE_POINT_SAMPLING_RANGE)

                ' FeatCmd is fetched after the toggles and thickness are set, and it is the handle
                ' used for the ID and all dataset writes below.
                Dim FeatCmd As PCDLRN.FeatCmd = cmd.FeatureCommand

                If FeatureID Is Nothing Then
                    ' Without FeatureID, the next generated point ID becomes the feature ID
                    ' through FeatCmd.ID. The other variants instead write the generated value to
                    ' the point-ID field.
                    FeatCmd.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
                Else
                    FeatCmd.ID = FeatureID
                End If

                ' Always put the vector data into the default Dataset otherwise we cause the points in the calc record to be over written
                ' since we delay their creatiom
                FeatCmd.PutData(i_TheoVector, FDATA_TYPES.DT_THEO_CONST, FDATA_DATASET.CurrentSet, FDATA_COORDSYS.CurrentAlignment)
                ' Both user slots get the report vector, so for a flipped feature they hold the
                ' opposite direction to the theoretical vector.
                FeatCmd.PutData(i_ReportVector, FDATA_TYPES.DT_CONST_USER1, FDATA_DATASET.CurrentSet, FDATA_COORDSYS.CurrentAlignment)
                FeatCmd.PutData(i_ReportVector, FDATA_TYPES.DT_CONST_USER2, FDATA_DATASET.CurrentSet, FDATA_COORDSYS.CurrentAlignment)

                ' The command is marked only after its ID and vector datasets are in place.
                cmd.Marked = True

                ' Fill in the Vector Values
                cmd.PutText(I.ToString(F), PCDLRN.ENUM_FIELD_TYPES.FTYPE_POINT2_UNIT_VECTOR_I)
                ' Point-2 vector fields take the original I, J, K arguments, not the possibly
                ' flipped curVect vector.
                cmd.PutText(J.ToString(F), PCDLRN.ENUM_FIELD_TYPES.FTYPE_POINT2_UNIT_VECTOR_J)
                cmd.PutText(K.ToString(F), PCDLRN.ENUM_FIELD_TYPES.FTYPE_POINT2_UNIT_VECTOR_K)

                cmd.SetToggleString(Cmd_Toggles.PCD_MA_COORD, PCDLRN.ENUM_FIELD_TYPES.FTYPE_TOGGLE4)

                ' SetExpression is used here instead of PutText. The three fields are read back
                ' below to check that the alignment name was accepted.
                cmd.SetExpression(RMeasFeature, PCDLRN.ENUM_FIELD_TYPES.FTYPE_MEAS_ALIGN_NOM_ID1)
                cmd.SetExpression(RMeasFeature, PCDLRN.ENUM_FIELD_TYPES.FTYPE_MEAS_ALIGN_NOM_ID2)
                cmd.SetExpression(RMeasFeature, PCDLRN.ENUM_FIELD_TYPES.FTYPE_MEAS_ALIGN_NOM_ID3)

                cmd.SetToggleString(Cmd_Toggles.PCD_FEAT_ANGLE, PCDLRN.ENUM_FIELD_TYPES.FTYPE_TOGGLE24)

                Dim pnt1 As String = cmd.GetText(PCDLRN.ENUM_FIELD_TYPES.FTYPE_MEAS_ALIGN_NOM_ID1)
                Dim pnt2 As String = cmd.GetText(PCDLRN.ENUM_FIELD_TYPES.FTYPE_MEAS_ALIGN_NOM_ID2)
                Dim pnt3 As String = cmd.GetText(PCDLRN.ENUM_FIELD_TYPES.FTYPE_MEAS_ALIGN_NOM_ID3)

                ' The warning is shown only for an explicit alignment name. If any of the three
                ' fields reads back empty, a message box names FeatureID, which appears as empty
                ' text when FeatureID is Nothing, and processing continues.
                If Not String.Equals(RMeasFeature, "<Current Alignment>") AndAlso Not String.IsNullOrEmpty(RMeasFeature) Then
                    If String.IsNullOrEmpty(pnt1) OrElse String.IsNullOrEmpty(pnt2) OrElse String.IsNullOrEmpty(pnt3) Then

                        Dim strErrorMessage As String = String.Concat("Couldn't write the RMEAS Feature : ", FeatureID)

                        MessageBox.Show(strErrorMessage, "Schreibe_DMISLikeToPP - Schreibe_AutoVectorFeature_WithACTLThickness()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                End If

                cmd.SetToggleString(Cmd_Toggles.PCD_SYMBOL_NO, PCDLRN.ENUM_FIELD_TYPES.FTYPE_TOGGLE38)
                cmd.PutText("NO", PCDLRN.ENUM_FIELD_TYPES.FTYPE_REF_FRAME_SPECIFIED)
                cmd.SetToggleString(Cmd_Toggles.PCD_TOG_NO, PCDLRN.ENUM_FIELD_TYPES.FTYPE_TOGGLE13)
                cmd.SetToggleString(Cmd_Toggles.PCD_TOG_NO, PCDLRN.ENUM_FIELD_TYPES.FTYPE_TOGGLE22)
                cmd.SetToggleString(Cmd_Toggles.PCD_TOG_NO, PCDLRN.ENUM_FIELD_TYPES.FTYPE_TOGGLE23)
                cmd.PutText("", PCDLRN.ENUM_FIELD_TYPES.FTYPE_PART_PROGRAM_COMMENT)
                cmd.PutText("0", PCDLRN.ENUM_FIELD_TYPES.FTYPE_INSP_PLAN_NUMBER)
                cmd.PutText("2", PCDLRN.ENUM_FIELD_TYPES.FTYPE_MAETHOD_OF_MEASURE_ID)
                cmd.PutText("NO", PCDLRN.ENUM_FIELD_TYPES.FTYPE_REMOVE_FROM_PROGRAM)
                cmd.PutText("1", PCDLRN.ENUM_FIELD_TYPES.FTYPE_NUM_MEAS_POINTS)
                cmd.SetToggleString(Cmd_Toggles.PCD_BESTFIT_LS, PCDLRN.ENUM_FIELD_TYPES.FTYPE_TOGGLE5)

                ' Must be executed last.
                Dim strMeasurePoint As String = cmd.GetText(PCDLRN.ENUM_FIELD_TYPES.FTYPE_MEASURE_BY_DESIGN_SPECIFIED)

                ' CopID is written only when it is set and differs from the value already in the
                ' field, so an identical value is not written again.
                If Not String.IsNullOrEmpty(CSVFeature.CSVSettings.CopID) AndAlso Not String.Equals(strMeasurePoint, CSVFeature.CSVSettings.CopID) Then
                    Debug.WriteLine("Schreibe_AutoVectorFeature_WithACTLThickness->CSVFeature.CSVSettings.CopID={0}", CSVFeature.CSVSettings.CopID)
                    cmd.PutText(CSVFeature.CSVSettings.CopID, PCDLRN.ENUM_FIELD_TYPES.FTYPE_MEASURE_BY_DESIGN_SPECIFIED)
                End If

                Dim strVectorComment As String = String.Empty
                ' Add Part Program Comment for SFAS Point plan
                strVectorComment = CSVFeature.GetPRSOrESPAlignCommentForFeature(CSVFeature)

                ' An empty result keeps the empty comment written above. Otherwise the comment is
                ' written, then read back only for the debug trace.
                If Not String.IsNullOrEmpty(strVectorComment) Then
                    cmd.PutText(strVectorComment, PCDLRN.ENUM_FIELD_TYPES.FTYPE_PART_PROGRAM_COMMENT)

                    Dim strNewComment As String = cmd.GetText(PCDLRN.ENUM_FIELD_TYPES.FTYPE_PART_PROGRAM_COMMENT)

                    Debug.WriteLine("Schreibe_DMISLikeToPP.Schreibe_AutoVectorFeature_WithACTLThickness.WriteCommentStamp(strVectorComment={0}, strNewCommentText={1})", strVectorComment, strNewComment)
                End If

                ' Now Ensure the correct Theoritical Data is loaded into the report sets.
                FeatCmd.PutData(i_TheoPoint, FDATA_TYPES.DT_THEO_3D_POINT, FDATA_DATASET.Set_2, FDATA_COORDSYS.CurrentAlignment)
                ' The theoretical point goes into report datasets 2 and 3, and the target point
                ' into dataset 27. The vectors stay in the current set.
                FeatCmd.PutData(i_TheoPoint, FDATA_TYPES.DT_THEO_3D_POINT, FDATA_DATASET.Set_3, FDATA_COORDSYS.CurrentAlignment)
                ' Need to now load the target data
                FeatCmd.PutData(i_TargPoint, FDATA_TYPES.DT_THEO_3D_POINT, FDATA_DATASET.Set_27, FDATA_COORDSYS.CurrentAlignment)

                ' Evaluate comes after every field and dataset has been written, so it works on
                ' the final values of the command.
                FeatCmd.Evaluate(EVALUATION_TYPES.EvalPlanFeatureMeasurePoint)

                ' Only on success does the result become the new command.
                Schreibe_AutoVectorFeature_WithACTLThickness = cmd
                cmd.ReDraw()
                ' Moving the insertion point after the new command places the next added command
                ' behind this feature.
                commands.InsertionPointAfter(cmd)

            Catch ex As Exception
                ' Errors are shown in a message box captioned with astrProcedure and are not
                ' rethrown. The returned value is then the original command set at the start.
                MessageBox.Show(ex.Message, astrProcedure, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

        End Function

    End Module
End Namespace
