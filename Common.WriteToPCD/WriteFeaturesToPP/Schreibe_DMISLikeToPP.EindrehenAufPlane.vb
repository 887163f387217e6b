' Builds an alignment in the PCDLRN command list that turns the current coordinate system onto a
' stored feature and plane. The stored feature and plane vectors and the feature center are moved
' into part coordinates and normalized. Four generic helper features are written at that center,
' and a level step and a rotate step reference them by ID. State is shared through
' Module_GlobalDeclarations: the input vectors, center and plane level axis must be set before the
' call. The helper IDs, rotate axis, alignment UID and the CAD-to-part matrix are written back for
' later commands.
Namespace WriteFeaturesToPP
    Partial Public Module Schreibe_DMISLikeToPP

        ''' <summary>
        ''' Returns the ID of the "_PO" helper, or an empty string on failure. cmd is ByRef and is
        ''' reassigned to every added command, so on return the caller holds whatever command the
        ''' last reassignment chose.
        ''' </summary>
        Public Function Schreibe_Ausrichtung_EindrehenÜberGenericFeaturesAufPlane_DMISLike(ByRef cmd As PCDLRN.Command, ByRef curCSVFeature As ProcessINSFile.ProcessINSFile.ClsCSVFeature) As String
            ' Only assigned on the last line of the Try block, so any exception leaves it empty
            ' and the caller gets an empty string.
            Dim ParentCommand = String.Empty
            Try


                ' The collection that owns the incoming cmd; every command below is added to it,
                ' so the new alignment lands in the same program as cmd.
                Dim Commands = cmd.Parent
                Dim FeatureNormalVector As New Common.Math.WAI.Vektor3
                Dim FeatureOrientVector As New Common.Math.WAI.Vektor3
                Dim PlaneOrientVector As New Common.Math.WAI.Vektor3
                Dim PlaneNormalVector As New Common.Math.WAI.Vektor3
                Dim FeatureCenter As New Common.Math.WAI.Point


                'Transformation der Vektoren Feature und Plane in Features-/ Koordinaten
                FeatureNormalVector = Schreibe_DMISLikeToPP.Transform_VectorForward_CADToPart(Module_GlobalDeclarations.m_CadToPartDMISMatrix, Module_GlobalDeclarations.m_FeatureNormalVector)
                ' The matrix read here is the one left by the previous alignment; it is only
                ' replaced near the end of this function, so these transforms use the old part
                ' coordinates.
                FeatureOrientVector = Schreibe_DMISLikeToPP.Transform_VectorForward_CADToPart(Module_GlobalDeclarations.m_CadToPartDMISMatrix, Module_GlobalDeclarations.m_FeatureOrientVector)
                PlaneOrientVector = Schreibe_DMISLikeToPP.Transform_VectorForward_CADToPart(Module_GlobalDeclarations.m_CadToPartDMISMatrix, Module_GlobalDeclarations.m_PlaneOrientVector)
                FeatureCenter = Schreibe_DMISLikeToPP.Transform_PointForward_CADToPart(Module_GlobalDeclarations.m_CadToPartDMISMatrix, Module_GlobalDeclarations.m_FeatureCenter)
                PlaneNormalVector = Schreibe_DMISLikeToPP.Transform_VectorForward_CADToPart(Module_GlobalDeclarations.m_CadToPartDMISMatrix, Module_GlobalDeclarations.m_PlaneNormalVector)


                'Normierung der Vektoren Feature und Plane in Features-/ Koordinaten
                FeatureNormalVector = Common.Math.WAI.Structures.Vektor3.Normalize(FeatureNormalVector)
                ' After normalization the I/J/K written into the helpers are unit components
                ' regardless of the stored vectors' lengths.
                FeatureOrientVector = Common.Math.WAI.Structures.Vektor3.Normalize(FeatureOrientVector)
                PlaneOrientVector = Common.Math.WAI.Structures.Vektor3.Normalize(PlaneOrientVector)
                PlaneNormalVector = Common.Math.WAI.Structures.Vektor3.Normalize(PlaneNormalVector)

                'Generische Elemente für die Ausrichtung BAU anlegen
                If curCSVFeature.EnumVWMP = ProcessINSFile.ProcessINSFile.ENUM_VWMP.BOHRUNG Then
                    ' Bore features get a comment with step number 3 through the array overload;
                    ' every other feature gets a plain "$$" comment bound to its arm assignment.
                    Schreibe_KommentarNoReport(cmd, New String() {"Schritt 3: Ausrichtung der Raumachse des aktuellen Koordinatensystems in Soll-Lochrichtung"}, curCSVFeature, 3)
                Else
                    Schreibe_KommentarNoReport(cmd, "$$ EINDREHEN IN SOLLAGE", curCSVFeature.ArmAssignment)
                End If

                ' First helper, carrying the feature normal. Its ID is set through cmd.ID with the
                ' "_FN" suffix, while the other three helpers set theirs through text field 2.
                cmd = Commands.Add(CType(597, PCDLRN.OBTYPE), True)
                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                cmd.ID = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.PLANE) & "_FN"
                cmd.Marked = True
                ' The same center is written into several field groups, and the same vector into
                ' two groups, so all position and vector fields of the helper agree.
                cmd.PutText(FeatureCenter.X.ToString(F), CType(7, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.Y.ToString(F), CType(8, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.Z.ToString(F), CType(9, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.X.ToString(F), CType(393, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.Y.ToString(F), CType(394, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.Z.ToString(F), CType(395, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureNormalVector.I.ToString(F), CType(16, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureNormalVector.J.ToString(F), CType(17, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureNormalVector.K.ToString(F), CType(18, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.X.ToString(F), CType(22, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.Y.ToString(F), CType(23, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.Z.ToString(F), CType(24, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.X.ToString(F), CType(396, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.Y.ToString(F), CType(397, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.Z.ToString(F), CType(398, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureNormalVector.I.ToString(F), CType(25, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureNormalVector.J.ToString(F), CType(26, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureNormalVector.K.ToString(F), CType(27, PCDLRN.ENUM_FIELD_TYPES), 0)
                ' These three toggles are set identically on all four helpers; a change here
                ' usually has to be repeated in the other three blocks.
                cmd.SetToggleString(2, CType(63, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.SetToggleString(1, CType(64, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.SetToggleString(1, CType(39, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.ReDraw()
                ' Kept in the global for code outside this function; nothing further down in this
                ' function reads it.
                Module_GlobalDeclarations.m_GenericFeatureNormalID = cmd.ID
                '-------------------------------------------------
                cmd = Commands.Add(CType(597, PCDLRN.OBTYPE), True)
                ' Second helper, carrying the plane normal at the feature center, named with the
                ' "_PN" suffix.
                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                cmd.Marked = True
                cmd.PutText(GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.PLANE) & "_PN", CType(2, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.X.ToString(F), CType(7, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.Y.ToString(F), CType(8, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.Z.ToString(F), CType(9, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.X.ToString(F), CType(393, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.Y.ToString(F), CType(394, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.Z.ToString(F), CType(395, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(PlaneNormalVector.I.ToString(F), CType(16, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(PlaneNormalVector.J.ToString(F), CType(17, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(PlaneNormalVector.K.ToString(F), CType(18, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.X.ToString(F), CType(22, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.Y.ToString(F), CType(23, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.Z.ToString(F), CType(24, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.X.ToString(F), CType(396, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.Y.ToString(F), CType(397, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.Z.ToString(F), CType(398, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(PlaneNormalVector.I.ToString(F), CType(25, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(PlaneNormalVector.J.ToString(F), CType(26, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(PlaneNormalVector.K.ToString(F), CType(27, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.SetToggleString(2, CType(63, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.SetToggleString(1, CType(64, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.SetToggleString(1, CType(39, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.ReDraw()
                ' Must be stored before the level step below, which reads this ID to reference the
                ' helper.
                Module_GlobalDeclarations.m_GenericPlaneNormalID = cmd.ID
                '--------------------------------------------------
                cmd = Commands.Add(CType(597, PCDLRN.OBTYPE), True)
                ' Third helper, carrying FeatureOrientVector with the "_PO" suffix; its ID is
                ' referenced by the rotate step and returned by the function.
                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                cmd.Marked = True
                cmd.PutText(GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.PLANE) & "_PO", CType(2, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.X.ToString(F), CType(7, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.Y.ToString(F), CType(8, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.Z.ToString(F), CType(9, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.X.ToString(F), CType(393, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.Y.ToString(F), CType(394, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.Z.ToString(F), CType(395, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureOrientVector.I.ToString(F), CType(16, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureOrientVector.J.ToString(F), CType(17, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureOrientVector.K.ToString(F), CType(18, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.X.ToString(F), CType(22, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.Y.ToString(F), CType(23, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.Z.ToString(F), CType(24, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.X.ToString(F), CType(396, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.Y.ToString(F), CType(397, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.Z.ToString(F), CType(398, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureOrientVector.I.ToString(F), CType(25, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureOrientVector.J.ToString(F), CType(26, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureOrientVector.K.ToString(F), CType(27, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.SetToggleString(2, CType(63, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.SetToggleString(1, CType(64, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.SetToggleString(1, CType(39, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.ReDraw()
                Module_GlobalDeclarations.m_GenericFeatureOrientID = cmd.ID
                '--------------------------------------------------
                cmd = Commands.Add(CType(597, PCDLRN.OBTYPE), True)
                ' Fourth helper, carrying PlaneOrientVector under the unsuffixed PLANE ID.
                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                cmd.Marked = True
                cmd.PutText(GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.PLANE), CType(2, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.X.ToString(F), CType(7, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.Y.ToString(F), CType(8, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.Z.ToString(F), CType(9, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.X.ToString(F), CType(393, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.Y.ToString(F), CType(394, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.Z.ToString(F), CType(395, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(PlaneOrientVector.I.ToString(F), CType(16, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(PlaneOrientVector.J.ToString(F), CType(17, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(PlaneOrientVector.K.ToString(F), CType(18, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.X.ToString(F), CType(22, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.Y.ToString(F), CType(23, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.Z.ToString(F), CType(24, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.X.ToString(F), CType(396, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.Y.ToString(F), CType(397, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(FeatureCenter.Z.ToString(F), CType(398, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(PlaneOrientVector.I.ToString(F), CType(25, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(PlaneOrientVector.J.ToString(F), CType(26, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(PlaneOrientVector.K.ToString(F), CType(27, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.SetToggleString(2, CType(63, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.SetToggleString(1, CType(64, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.SetToggleString(1, CType(39, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.ReDraw()
                Module_GlobalDeclarations.m_GenericPlaneOrientID = cmd.ID

                ' Derived from the transformed, normalized feature orient vector with Nothing as
                ' second argument, and used by the rotate step below. Computing it any later would
                ' leave that step with the previous feature's axis.
                Module_GlobalDeclarations.m_FeaturePCDRotateAxis = Common.Math.WAI.Structures.Vektor3.GetPCDRotateAxisForVW(FeatureOrientVector, Nothing)


                '-------------- 1. Alignemtcommand
                cmd = Commands.Add(CType(1, PCDLRN.OBTYPE), True)
                ' Alignment start command. Its unique ID goes into m_LastAlignmentUID so it can be
                ' found again after the level, rotate and type-19 commands have been added.
                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                cmd.Marked = True
                cmd.PutText(GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG), CType(2, PCDLRN.ENUM_FIELD_TYPES), 0)
                Dim varBF As PCDLRN.Variable
                ' The expression is solved by the command itself, and the resulting variable's
                ' string is put into field 3 at index 1.
                varBF = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
                cmd.PutText(varBF.StringValue, CType(3, PCDLRN.ENUM_FIELD_TYPES), 1)
                cmd.SetToggleString(2, CType(153, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.GetUniqueID(Module_GlobalDeclarations.m_LastAlignmentUID.Hi, Module_GlobalDeclarations.m_LastAlignmentUID.Lo)


                '-------------- 2 Alignmentcommand für Plane
                cmd = Commands.Add(CType(2, PCDLRN.OBTYPE), True)
                ' Level step. The toggle index is the stored axis plus one: m_PlanePCDLevelAxis =
                ' 2 selects toggle 3. It references the plane-normal helper by its stored ID.
                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                cmd.Marked = True
                cmd.SetToggleString(1 + Module_GlobalDeclarations.m_PlanePCDLevelAxis, CType(132, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(Module_GlobalDeclarations.m_GenericPlaneNormalID, CType(3, PCDLRN.ENUM_FIELD_TYPES), 0)


                '-------------- 3 Alignmentcommand für Feature
                cmd = Commands.Add(CType(3, PCDLRN.OBTYPE), True)
                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                cmd.Marked = True
                ' Rotate step. Index 1 gets the rotate axis and index 2 the plane level axis, both
                ' offset by one; a rotate axis of 0 selects toggle 1.
                cmd.SetToggleString(1 + Module_GlobalDeclarations.m_FeaturePCDRotateAxis, CType(132, PCDLRN.ENUM_FIELD_TYPES), 1)
                cmd.SetToggleString(1 + Module_GlobalDeclarations.m_PlanePCDLevelAxis, CType(132, PCDLRN.ENUM_FIELD_TYPES), 2)
                ' The rotation references the helper stored in m_GenericFeatureOrientID, which holds
                ' FeatureOrientVector.
                cmd.PutText(Module_GlobalDeclarations.m_GenericFeatureOrientID, CType(3, PCDLRN.ENUM_FIELD_TYPES), 0)

                ' Type-19 command, added after the rotate step. Its unique ID is kept in the local
                ' AlignUID so it can be looked up again after cmd is reassigned.
                cmd = Commands.Add(CType(19, PCDLRN.OBTYPE), True)
                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                cmd.Marked = True
                Dim AlignUID As New ProcessThePPCommands.ProcessThePPCommands.oCmdUid
                cmd.GetUniqueID(AlignUID.Hi, AlignUID.Lo)

                ' The alignment start is looked up again by its UID, and its CadToPartMatrix
                ' replaces the global. This has to follow the level and rotate steps, and later
                ' calls then transform their vectors through the alignment built here.
                cmd = Commands.FindByUniqueID(Module_GlobalDeclarations.m_LastAlignmentUID.Hi, Module_GlobalDeclarations.m_LastAlignmentUID.Lo)
                Module_GlobalDeclarations.m_CadToPartDMISMatrix = cmd.AlignmentCommand.CadToPartMatrix
                cmd.ReDraw()

                ' Leaves the ByRef cmd on the type-19 command, so the caller continues from the
                ' end of the new alignment block.
                cmd = Commands.FindByUniqueID(AlignUID.Hi, AlignUID.Lo)
                ' The returned ID is the "_PO" helper's, the same one the rotate step references.
                ParentCommand = Module_GlobalDeclarations.m_GenericFeatureOrientID

            Catch ex As Exception
                ' Commands already added and globals already updated before the failure stay in
                ' place; only the return value signals the error, by being empty.
                GenericExeptionMessage(ex, "Schreibe_Ausrichtung_EindrehenÜberGenericFeaturesAufPlane_DMISLike")
            End Try

            Return ParentCommand
        End Function
    End Module
End Namespace
