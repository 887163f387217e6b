' Adds constructed features to a part program through the PCDLRN command API. The features are a
' circle projected onto a plane, an alignment plane, a pierced point, two kinds of offset point,
' and a slot projected onto a plane. Each writer takes the caller's current command by reference
' and adds the new command to that command's parent collection. It then leaves the caller's
' variable pointing at the new command, so the next writer continues from there. After filling the
' name, the referenced features and the toggles, each writer evaluates and redraws the command and
' records its unique ID in the shared m_AddedFeatures list. The circle projection and both
' offset-point writers instead write an XML description when m_IsXMLFileAskedFor is set, and add
' no command in that case.
Imports System.Math
Imports Common.Math
Imports Common.BasisKlassen.ClsMisc
Imports Common.CommonEnumerations
Imports Common.CSVConverter.ENUMERATIONS
Imports Common.IPPData
Imports Common.Math.WAI
Imports Common.Math.WAI.Structures
Imports Common.PartProgramData.PCDKreis
Imports Common.PartProgramData.PCDLevel
Imports Common.PartProgramData.PCDLine
Imports Common.PartProgramData.PCDPierce
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.ProcessINSFile.ProcessINSFile.SetOfPlanes
Imports Common.ProcessINSFile.ProcessINSFile.SetOfPoints
Imports Common.ProcessThePPCommands
Imports Common.ProcessThePPCommands.ProcessThePPCommands
Imports Common.ProcessThePPCommands.ProcessThePPCommands.CommandList
Imports Common.ProcessThePPCommands.ProcessThePPCommands.oCmdUid
Imports Common.WriteToPCD.WriteFeatureData
Imports Common.WriteToPCD.WriteFeaturesToPP
Imports Common.WriteToPCD.WriteMiscToPP.Transformations
Imports Common.WriteToPCD.WriteModuleGlobalDeclarations

Namespace WriteFeaturesToPP
    Partial Public Module Schreibe_DMISLikeToPP

        ''' <summary>
        ''' Schreibt einen Projektionskreis in das PP, der Werkstückebene als auch Basisebene sein kann
        ''' </summary>
        ''' <param name="cmd"></param>
        ''' <param name="sFeatureToProject"></param>
        ''' <param name="curCSVFeature"></param>
        ''' <param name="sPlaneFeature"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Schreibe_ConstructedCircle_Projection(ByRef cmd As PCDLRN.Command,
                                                              ByVal sFeatureToProject As String,
                                                              ByVal curCSVFeature As ClsCSVFeature,
                                                              ByVal sPlaneFeature As String) As String

            ' The result is preset to empty so that a caller gets an empty string when anything in
            ' the Try block throws, because the Catch only reports the exception.
            Schreibe_ConstructedCircle_Projection = String.Empty

            Try

                Dim hcmds As PCDLRN.Commands
                ' Parent is read before cmd is replaced, so the new command goes into the same
                ' collection the caller's command belongs to.
                hcmds = cmd.Parent

                ' The comment line depends on the VWMP kind: AXISMIDPL and AXISMIDPLA get the
                ' numbered step 23 comment, and every other kind gets a plain $$ line naming the
                ' feature.
                Select Case curCSVFeature.EnumVWMP
                    Case ENUM_VWMP.AXISMIDPL, ENUM_VWMP.AXISMIDPLA
                        Schreibe_KommentarNoReport(cmd, {"Schritt 23: Projektion des Istkreises 2 auf die Istebene 1 und", "Ausgabe Kreismittelpunkt sowie optional Durchmesser des Projektionskreises 1"}, curCSVFeature, ENUM_SCHRITT.SCHRITT_23)
                    Case Else
                        Schreibe_KommentarNoReport(cmd, "$$ KREISPROJEKTION AUF SOLLEBENE2 FUER " & curCSVFeature.CSVFeatureName, curCSVFeature.ArmAssignment)
                End Select

                ' In XML mode the nominal point and direction of the CSV feature go to the XML
                ' writer together with both referenced names and Var1. No command is added, so cmd
                ' is left as the caller passed it.
                If m_IsXMLFileAskedFor = True Then
                    Dim oPoint As WAI.Point = New WAI.Point(curCSVFeature.X, curCSVFeature.Y, curCSVFeature.Z)
                    Dim oVec As WAI.Vektor3 = New WAI.Vektor3(curCSVFeature.I, curCSVFeature.J, curCSVFeature.K)

                    Schreibe_PCDCommandsInXMLDatei.XMLSchreibe_ConstructedProjectionCircle(m_XMLTextWriter, oPoint, oVec, sFeatureToProject, sPlaneFeature, curCSVFeature.CSVFeatureName, curCSVFeature.Var1)
                Else
                    ' cmd is ByRef, so from here on the caller's variable refers to the new
                    ' projected-circle command rather than the one passed in.
                    cmd = hcmds.Add(PCDLRN.OBTYPE.PCD_FEAT_CALC_CIRCLE_PROJTD)
                    ' The arm assignment is applied right after the command is created, before any
                    ' field is filled.
                    Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                    cmd.PutText(curCSVFeature.CSVFeatureName, PCDLRN.ENUM_FIELD_TYPES.FIELD_NAME, 0)
                    cmd.Marked = True
                    ' Index 1 of FIELD_FEAT_1 takes the circle to project and index 2 the plane to
                    ' project onto, matching the order of this function's parameters.
                    cmd.PutText(sFeatureToProject, PCDLRN.ENUM_FIELD_TYPES.FIELD_FEAT_1, 1)
                    cmd.PutText(sPlaneFeature, PCDLRN.ENUM_FIELD_TYPES.FIELD_FEAT_1, 2)
                    cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.FIELD_6, 0)
                    cmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.FIELD_7, 0)
                    cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.FIELD_SET_EXECUTE, 0)
                    ' The feature is evaluated, computed and redrawn only after its name, both
                    ' references and the toggles are in place.
                    cmd.FeatureCommand.Evaluate()
                    cmd.Compute()
                    cmd.ReDraw()
                    ' The Hi/Lo unique ID of the new command is appended to m_AddedFeatures, the
                    ' shared list that every writer in this module adds to.
                    Dim oUid As New oCmdUid
                    cmd.GetUniqueID(oUid.Hi, oUid.Lo)
                    m_AddedFeatures.Add(oUid)
                End If

                ' XML mode returns the CSV feature name because no command exists; command mode
                ' returns the ID read back from the new command, not the name that was written
                ' into it.
                Schreibe_ConstructedCircle_Projection = If(m_IsXMLFileAskedFor, curCSVFeature.CSVFeatureName, cmd.ID)
            Catch ex As Exception
                ' GenericExeptionMessage reports the exception and nothing is rethrown, so the
                ' function falls through with its empty result.
                GenericExeptionMessage(ex, "Schreibe_ConstructedCircle_Projection")
            End Try
        End Function

        ''' <summary>
        ''' Adds an alignment plane command whose name comes from GetNextID, after first setting the
        ''' active workplane. The workplane axis is picked from the feature's unflipped direction.
        ''' Unlike the projection and offset writers, it has no XML branch and writes no comment
        ''' line.
        ''' </summary>
        Public Function Schreibe_ConstructedAlignment_Plane(ByRef cmd As PCDLRN.Command,
                                                            ByVal curCSVFeature As ClsCSVFeature) As String

            Schreibe_ConstructedAlignment_Plane = String.Empty

            Try

                Dim hcmds As PCDLRN.Commands
                Dim PCDAxis As PCDLRN.ENUM_AXIS_TYPE
                Dim oVektor As New WAI.Vektor3

#Disable Warning BC42104 ' Auf die Variable "oVektor" wird verwiesen, bevor ihr ein Wert zugewiesen wurde. Bei Ausfhrung kann eine NullReferenceException auftreten.
                oVektor = Transform_VectorForward_CADToPart(m_CadToPartDMISMatrix, m_FeatureNormalVector)
#Enable Warning BC42104 ' Auf die Variable "oVektor" wird verwiesen, bevor ihr ein Wert zugewiesen wurde. Bei Ausfhrung kann eine NullReferenceException auftreten.

                ' Welche PCD-Achse liegt am nächsten am Seitenvektor?
                PCDAxis = GetPCDLevelAxisForVW(New WAI.Vektor3(curCSVFeature.IUnflipped, curCSVFeature.JUnflipped, curCSVFeature.KUnflipped), False)

                ' The workplane is written before the plane command is added; hcmds is read from
                ' cmd only after this call.
                Schreibe_ActiveWorkplane(cmd, PCDAxis, curCSVFeature.ArmAssignment)

                hcmds = cmd.Parent

                ' The plane ID is drawn from GetNextID with the PLANE type. It is kept in the
                ' shared field m_IDMeasPlane, which is also the value returned on success.
                m_IDMeasPlane = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.PLANE)
                cmd = hcmds.Add(PCDLRN.OBTYPE.PCD_FEAT_ALIGNMT_PLANE)
                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                cmd.Marked = True
                cmd.PutText(m_IDMeasPlane, PCDLRN.ENUM_FIELD_TYPES.FIELD_NAME)
                cmd.FeatureCommand.Evaluate()
                cmd.Compute()
                cmd.ReDraw()
                Dim oUid As New oCmdUid
                cmd.GetUniqueID(oUid.Hi, oUid.Lo)
                m_AddedFeatures.Add(oUid)

                Schreibe_ConstructedAlignment_Plane = m_IDMeasPlane

            Catch ex As Exception
                GenericExeptionMessage(ex, "Schreibe_ConstructedAlignment_Plane")
            End Try
        End Function

        ''' <summary>
        ''' Es wird der Schnittpunkt der Kegelachse mit der Istebene berechnet
        ''' </summary>
        ''' <param name="cmd"></param>
        ''' <param name="curCSVFeature"></param>
        ''' <param name="sFeatureToPierce"></param>
        ''' <param name="sPlaneFeature"></param>
        ''' <param name="sPiercedPoint"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Schreibe_ConstructedPoint_Pierced(ByRef cmd As PCDLRN.Command,
                                                          ByVal curCSVFeature As ClsCSVFeature,
                                                          ByVal sFeatureToPierce As String,
                                                          ByVal sPlaneFeature As String,
                                                          ByVal sPiercedPoint As String) As String

            Schreibe_ConstructedPoint_Pierced = String.Empty

            Try

                Dim hcmds As PCDLRN.Commands
                Dim oNormVek As New WAI.Vektor3

#Disable Warning BC42104 ' Auf die Variable "oNormVek" wird verwiesen, bevor ihr ein Wert zugewiesen wurde. Bei Ausfhrung kann eine NullReferenceException auftreten.
                oNormVek = Transform_VectorForward_CADToPart(m_CadToPartDMISMatrix, m_FeatureNormalVector)
#Enable Warning BC42104 ' Auf die Variable "oNormVek" wird verwiesen, bevor ihr ein Wert zugewiesen wurde. Bei Ausfhrung kann eine NullReferenceException auftreten.

                ' As in the other writers, the collection is captured while cmd still refers to
                ' the caller's command.
                hcmds = cmd.Parent

                ' With a Normteil, its type decides the comment text, and only the cone axis
                ' reverses the normal. Without one, the strategies TELRILIN_LA and TELRILIN_LF reverse it.
                If curCSVFeature.Normteil IsNot Nothing Then

                    Select Case curCSVFeature.Normteil.Typ
                        Case NORMTEILTYP.STANDARDKEGELACHSE

                            Schreibe_KommentarNoReport(cmd, "$$ VERSCHNEIDUNG DER KEGELACHSE MIT DER ISTEBENE FUER " & curCSVFeature.CSVFeatureName, curCSVFeature.ArmAssignment)
                            oNormVek = -oNormVek 'Normvektor Kegelachse muss zurückzeigen.

                        Case NORMTEILTYP.STANDARDZYLINDERACHSE

                            Schreibe_KommentarNoReport(cmd, "$$ VERSCHNEIDUNG DER ACHSE MIT DER ISTEBENE FUER " & curCSVFeature.CSVFeatureName, curCSVFeature.ArmAssignment)

                        Case Else

                            Schreibe_KommentarNoReport(cmd, "$$ VERSCHNEIDUNG DER ZYLINDERACHSE MIT DER ISTEBENE FUER " & curCSVFeature.CSVFeatureName, curCSVFeature.ArmAssignment)
                    End Select

                Else

                    Select Case curCSVFeature.GetMessStrategyName()
                        Case "TELRILIN_LA", "TELRILIN_LF"
                            oNormVek = -oNormVek
                    End Select

                End If

                ' The pierced point is built from the feature to pierce at index 1 and the plane
                ' at index 2. There is no XML branch here, so a command is always added.
                cmd = hcmds.Add(PCDLRN.OBTYPE.PCD_FEAT_CALC_PIERCEDPOINT)
                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                cmd.Marked = True
                cmd.PutText(sPiercedPoint, PCDLRN.ENUM_FIELD_TYPES.FIELD_NAME)
                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.FIELD_6)
                cmd.PutText(sFeatureToPierce, PCDLRN.ENUM_FIELD_TYPES.FIELD_FEAT_1, 1)
                cmd.PutText(sPlaneFeature, PCDLRN.ENUM_FIELD_TYPES.FIELD_FEAT_1, 2)
                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.FIELD_SET_EXECUTE)
                cmd.FeatureCommand.Evaluate()
                cmd.Compute()
                cmd.ReDraw()
                Dim oUid As New oCmdUid
                cmd.GetUniqueID(oUid.Hi, oUid.Lo)
                m_AddedFeatures.Add(oUid)

                ' The caller-supplied name is returned, not an ID read back from the command.
                Schreibe_ConstructedPoint_Pierced = sPiercedPoint

            Catch ex As Exception
                GenericExeptionMessage(ex, "Schreibe_ConstructedPoint_Pierced")
            End Try
        End Function

        ''' <summary>
        ''' Verschiebt einen Istpunkt um den Offset entlang der Raumachse
        ''' </summary>
        ''' <param name="cmd"></param>
        ''' <param name="curCSVFeature"></param>
        ''' <param name="sFeatureToOffsetID"></param>
        ''' <param name="sOffsetPointID"></param>
        ''' <param name="dOffset"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Schreibe_ConstructedPoint_Offset(ByRef cmd As PCDLRN.Command,
                                                         ByVal curCSVFeature As ClsCSVFeature,
                                                         ByVal sFeatureToOffsetID As String,
                                                         ByVal sOffsetPointID As String,
                                                         ByVal dOffset As Double) As String

            Schreibe_ConstructedPoint_Offset = String.Empty

            Try

                Dim hcmds As PCDLRN.Commands
                Dim oNormVek As New WAI.Vektor3
                Dim dOffsetFuerXML As Double

#Disable Warning BC42104 ' Auf die Variable "oNormVek" wird verwiesen, bevor ihr ein Wert zugewiesen wurde. Bei Ausfhrung kann eine NullReferenceException auftreten.
                ' The feature normal is transformed from CAD to part coordinates with
                ' m_CadToPartDMISMatrix. The offset is applied along this direction.
                oNormVek = Transform_VectorForward_CADToPart(m_CadToPartDMISMatrix, m_FeatureNormalVector)
#Enable Warning BC42104 ' Auf die Variable "oNormVek" wird verwiesen, bevor ihr ein Wert zugewiesen wurde. Bei Ausfhrung kann eine NullReferenceException auftreten.

                ' dOffset and dOffsetFuerXML start equal and are negated together, so they stay
                ' equal in every branch below.
                dOffsetFuerXML = dOffset
                ' For TELRILIN_LA or TELRILIN_LF with the flip mark, the normal is reversed and
                ' the offset kept; in every other case the offset is negated. Both give the same
                ' displacement: a normal of (0,0,1) and an offset of 2 yield (0,0,-2) either way,
                ' because (-n)·2 equals n·(-2). Only the normal handed to the XML writer differs
                ' in sign between the branches.
                Select Case curCSVFeature.Get_MessStrategyFromStandardPart()
                    Case "TELRILIN_LA", "TELRILIN_LF"
                        If curCSVFeature.IsMarkedForFlipVector Then
                            oNormVek = -oNormVek
                        Else
                            dOffset *= -1
                            dOffsetFuerXML *= -1
                        End If
                    Case Else
                        dOffset *= -1
                        dOffsetFuerXML *= -1
                End Select

                hcmds = cmd.Parent

                ' The comment line is written before the mode check, so it precedes the offset
                ' point in both modes.
                Schreibe_KommentarNoReport(cmd, "$$ MOVEN DES ISTPUNKTES ENTLANG DER RAUMACHSE " & curCSVFeature.CSVFeatureName, curCSVFeature.ArmAssignment)

                If m_IsXMLFileAskedFor = True Then

                    ' Each component is the normal component times the signed offset, formatted
                    ' with F. For example, a normal of (0.6,0,0.8) and a dOffset of 5 outside the
                    ' flip case give -3, 0 and -4.
                    Dim sVar(2) As String
                    sVar(0) = (oNormVek.I * dOffsetFuerXML).ToString(F)
                    sVar(1) = (oNormVek.J * dOffsetFuerXML).ToString(F)
                    sVar(2) = (oNormVek.K * dOffsetFuerXML).ToString(F)

                    ' The XML point is the displacement vector dOffset·normal itself, not the
                    ' moved point.
                    Dim oPoint As WAI.Point = New WAI.Point((dOffset * oNormVek).ToPoint())

                    Schreibe_PCDCommandsInXMLDatei.XMLSchreibe_ConstructedOffsetPoint(m_XMLTextWriter, oPoint, oNormVek, sVar, sFeatureToOffsetID, sOffsetPointID)

                Else
                    ' Add the offseted Point
                    cmd = hcmds.Add(PCDLRN.OBTYPE.PCD_FEAT_CALC_OFFSETPOINT)
                    Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                    cmd.Marked = True

                    cmd.PutText(sOffsetPointID, PCDLRN.ENUM_FIELD_TYPES.FIELD_NAME, 0)
                    cmd.PutText(sFeatureToOffsetID, PCDLRN.ENUM_FIELD_TYPES.FIELD_FEAT_1)
                    cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.FIELD_6)
                    ' The three displacement components go into FIELD_Z at indices 1, 2 and 3,
                    ' using the same expressions as the XML strings above.
                    cmd.PutText((oNormVek.I * dOffsetFuerXML).ToString(F), PCDLRN.ENUM_FIELD_TYPES.FIELD_Z, 1)
                    cmd.PutText((oNormVek.J * dOffsetFuerXML).ToString(F), PCDLRN.ENUM_FIELD_TYPES.FIELD_Z, 2)
                    cmd.PutText((oNormVek.K * dOffsetFuerXML).ToString(F), PCDLRN.ENUM_FIELD_TYPES.FIELD_Z, 3)
                    cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.FIELD_SET_EXECUTE)
                    cmd.FeatureCommand.Evaluate()
                    cmd.Compute()
                    cmd.ReDraw()
                    Dim oUid As New oCmdUid
                    cmd.GetUniqueID(oUid.Hi, oUid.Lo)
                    m_AddedFeatures.Add(oUid)

                End If

                ' The caller's sOffsetPointID is returned in both modes.
                Schreibe_ConstructedPoint_Offset = sOffsetPointID

            Catch ex As Exception
                GenericExeptionMessage(ex, "Schreibe_ConstructedPoint_Offset")
            End Try
        End Function

        ''' <summary>
        ''' Adds an offset point based on the reference feature, with a displacement equal to the
        ''' difference between this feature's nominal position and the reference feature's nominal
        ''' position.
        ''' </summary>
        Public Function Schreibe_ConstructedPoint_Offset_TELRILIN_ZZ(ByRef cmd As PCDLRN.Command,
                                                                ByVal curCSVFeature As ClsCSVFeature,
                                                                ByVal curCSVRefFeature As ClsCSVFeature) As String

            ' The result stays empty if reading either feature, creating the COM objects or
            ' building the command throws.
            Schreibe_ConstructedPoint_Offset_TELRILIN_ZZ = String.Empty

            Try

                Dim hcmds As PCDLRN.Commands
                Dim oPointData As PCDLRN.PointData
                Dim oVectorData As PCDLRN.PointData

                hcmds = cmd.Parent

                ' Both PointData objects are created through COM before the mode check, but they
                ' are only used in the command branch, where they carry this feature's nominal
                ' point and direction.
                oPointData = CreateObject("PCDLRN.PointData")
                oVectorData = CreateObject("PCDLRN.PointData")

                oPointData.XYZ(curCSVFeature.X, curCSVFeature.Y, curCSVFeature.Z)
                oVectorData.IJK(curCSVFeature.I, curCSVFeature.J, curCSVFeature.K)

                ' Example: the feature at (10,5,0) and the reference at (8,5,1) give dX = 2, dY =
                ' 0 and dZ = -1, so the reference position plus the offset equals the feature's
                ' nominal position.
                Dim dX As Double = curCSVFeature.X - curCSVRefFeature.X
                Dim dY As Double = curCSVFeature.Y - curCSVRefFeature.Y
                Dim dZ As Double = curCSVFeature.Z - curCSVRefFeature.Z

                If m_IsXMLFileAskedFor = True Then
                    Dim sVar = {dX.ToString(F), dY.ToString(F), dZ.ToString(F)}
                    ' In XML mode the base is the reference feature's point and direction, and the
                    ' new point gets the plain feature name rather than the OP_ prefix used in the
                    ' command branch.
                    Dim oPoint As New WAI.Point(curCSVRefFeature.X, curCSVRefFeature.Y, curCSVRefFeature.Z)
                    Dim oVec As New WAI.Vektor3(curCSVRefFeature.I, curCSVRefFeature.J, curCSVRefFeature.K)

                    Schreibe_PCDCommandsInXMLDatei.XMLSchreibe_ConstructedOffsetPoint(m_XMLTextWriter, oPoint, oVec, sVar, curCSVRefFeature.CSVFeatureName, curCSVFeature.CSVFeatureName)
                Else
                    cmd = hcmds.Add(PCDLRN.OBTYPE.PCD_FEAT_CALC_OFFSETPOINT)
                    Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                    cmd.Marked = True

                    With cmd.FeatureCommand
                        .PutData(oPointData, PCDLRN.FDATA_TYPES.FDT_PNT_1ST, PCDLRN.FDATA_DATASET.FDS_PNT_1ST_START_PNT, PCDLRN.FDATA_COORDSYS.FDC_PNT_1ST_CARTESIAN)
                        .PutData(oVectorData, PCDLRN.FDATA_TYPES.FDT_PNT_2ND, PCDLRN.FDATA_DATASET.FDS_PNT_1ST_START_PNT, PCDLRN.FDATA_COORDSYS.FDC_PNT_1ST_CARTESIAN)

                        ' The command is named with an OP_ prefix, while the value returned at the
                        ' end is the unprefixed feature name in both modes.
                        cmd.PutText("OP_" & curCSVFeature.CSVFeatureName, PCDLRN.ENUM_FIELD_TYPES.FIELD_NAME, 0)
                        Dim curID As String = String.Empty
                        ' A reference that already exists in the program has its current ID looked
                        ' up in hcmds; otherwise its IDFullNameInPP is used. SetExpression then
                        ' writes that ID into FIELD_FEAT_1.
                        If curCSVRefFeature.IsAlreadyPresentInPP Then
                            curID = curCSVRefFeature.Get_CurrentIDFromPartProgram(hcmds)
                        Else
                            curID = curCSVRefFeature.IDFullNameInPP
                        End If
                        cmd.SetExpression(curID, PCDLRN.ENUM_FIELD_TYPES.FIELD_FEAT_1)
                        cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.FIELD_6)
                        cmd.PutText(dX.ToString(F), PCDLRN.ENUM_FIELD_TYPES.FIELD_Z, 1)
                        cmd.PutText(dY.ToString(F), PCDLRN.ENUM_FIELD_TYPES.FIELD_Z, 2)
                        cmd.PutText(dZ.ToString(F), PCDLRN.ENUM_FIELD_TYPES.FIELD_Z, 3)
                        ' Evaluate runs on the FeatureCommand once the point data, the reference
                        ' and the three offsets are set.
                        .Evaluate()
                    End With

                    cmd.ReDraw()
                    Dim oUid As New oCmdUid
                    cmd.GetUniqueID(oUid.Hi, oUid.Lo)
                    m_AddedFeatures.Add(oUid)
                End If

                ' The plain CSV feature name is returned regardless of mode.
                Schreibe_ConstructedPoint_Offset_TELRILIN_ZZ = curCSVFeature.CSVFeatureName

            Catch ex As Exception
                GenericExeptionMessage(ex, "Schreibe_ConstructedPoint_Offset_TELRILIN_ZZ")
            End Try
        End Function

        ''' <summary>
        ''' Langloch Feature im PP-Programm anlegen
        ''' </summary>
        ''' <param name="cmd"></param>
        ''' <param name="curCSVFeature"></param>
        ''' <param name="sFeatureToProject"></param>
        ''' <param name="sPlaneFeature"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Schreibe_ConstructedRoundSlot_Projection(ByRef cmd As PCDLRN.Command,
                                                                  ByVal sFeatureToProject As String,
                                                                  ByVal curCSVFeature As ClsCSVFeature,
                                                                  ByVal sPlaneFeature As String) As String

            ' The result stays empty if writing the comment or building the slot command throws.
            Schreibe_ConstructedRoundSlot_Projection = String.Empty

            Try

                Dim hcmds As PCDLRN.Commands

                hcmds = cmd.Parent

                ' SLOTBEZELLABMT and VWFSlotBezel get the numbered step 31 comment,
                ' SLOTENDGRINDABMT gets no comment line at all, and every other kind gets a plain
                ' $$ line naming the feature.
                Select Case curCSVFeature.EnumVWMP
                    Case ENUM_VWMP.SLOTBEZELLABMT, ENUM_VWMP.VWFSlotBezel
                        Schreibe_KommentarNoReport(cmd, {"Schritt 31: Projektion von Langloch 1 auf die Istebene 1",
                                                        "Ausgabe Langlochmittelpunkt, sowie optional Länge und Breite"}, curCSVFeature, ENUM_SCHRITT.SCHRITT_31)

                    Case ENUM_VWMP.SLOTENDGRINDABMT

                    Case Else

                        Schreibe_KommentarNoReport(cmd, "$$ PROJEKTION LANGLOCH AUF SOLLEBENE2 FUER " & curCSVFeature.CSVFeatureName, curCSVFeature.ArmAssignment)

                End Select

                ' There is no XML branch: a projected-slot command is always added, with the slot
                ' at index 1 and the plane at index 2 of FIELD_FEAT_1.
                cmd = hcmds.Add(PCDLRN.OBTYPE.PCD_FEAT_CALC_SLOT_PROJTD)
                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                cmd.PutText(curCSVFeature.CSVFeatureName, PCDLRN.ENUM_FIELD_TYPES.FIELD_NAME, 0)
                cmd.PutText(sFeatureToProject, PCDLRN.ENUM_FIELD_TYPES.FIELD_FEAT_1, 1)
                cmd.PutText(sPlaneFeature, PCDLRN.ENUM_FIELD_TYPES.FIELD_FEAT_1, 2)
                cmd.Marked = True
                ' Here Evaluate runs before the FIELD_6, FIELD_7 and execute toggles are set,
                ' which is the opposite order to the circle projection; any change to one writer's
                ' field sequence should take this into account.
                cmd.FeatureCommand.Evaluate()
                cmd.Marked = True
                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.FIELD_6)
                cmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.FIELD_7)
                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.FIELD_SET_EXECUTE)
                cmd.ReDraw()
                Dim oUid As New oCmdUid
                cmd.GetUniqueID(oUid.Hi, oUid.Lo)
                m_AddedFeatures.Add(oUid)

                ' The CSV feature name is returned rather than the command's ID.
                Schreibe_ConstructedRoundSlot_Projection = curCSVFeature.CSVFeatureName

            Catch ex As Exception
                GenericExeptionMessage(ex, "Schreibe_ConstructedRoundSlot_Projection")
            End Try
        End Function

    End Module
End Namespace
