' Writes alignment blocks into a PCDLRN part program right after a given command, built from the
' nominal points and vectors of the ClsCSVFeature held in CSVFeature. A typical public method sets
' the insertion point, stores the alignment then in force in CurrentAlignment, converts feature
' data to local coordinates and may add a constructed line feature. It then adds a start command,
' rotation or translation sub-commands and a closing command. RedrawStartAlignment finds the start
' again through its saved unique ID, redraws it and returns its ID. WKSIfNotYetPresent and
' WKSMitNullverschiebung add a zero-offset alignment when the requested ID is absent, and errors
' surface as message boxes.
Imports Common.WriteToPCD.WriteFeaturesToPP

Imports Common.ProcessThePPCommands
Imports PCDLRN
Imports Common.ProcessINSFile
Imports Common.ProcessINSFile.VWLochmessung
Imports Common.Math
Imports Common.Math.WAI
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports Common.PCDWrapper
Imports Common.CommonEnumerations
Imports Module_GlobalDeclarations
Imports Common.ProcessThePPCommands.SharedPattern
Namespace NS_WritePCDCommandsFromOPR

    ''' <summary>
    ''' Most public write methods read CSVFeature and overwrite CurrentAlignment with the alignment
    ''' found at their insertion point, so CurrentAlignment after a call reflects only the latest
    ''' call that sets it. Methods that use CSVFeature need it assigned first, by the second
    ''' constructor or the property.
    ''' </summary>
    Public Class ClsWriteAlignment

#Region "Fields"
        ''' <summary>
        ''' The attribute hides this field in debugger variable windows; the CSVFeature property
        ''' returns the same reference, so inspect it through that.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _CSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature
        ''' <summary>
        ''' Alignment command taken from the program's current alignment at the insertion point. Its
        ''' ID is passed as the coordinate system name to PutData and GetData, so constructed lines
        ''' are written in that alignment and not in the one the same method adds later.
        ''' </summary>
        Private _CurrentAlignment As AlignCmnd
#End Region 'Fields

#Region "Enums"

        ''' <summary>
        ''' Chooses what EindrehenDerNebenachseAufLineCommand offsets along its translation axis.
        ''' IN_CURRENT_ALIGNMENT uses the negated coordinate of the line's own point.
        ''' DISTANCE_TO_FEATURE_CENTER uses the negated coordinate of that point minus the local
        ''' feature centre.
        ''' </summary>
        Public Enum ENUM_LINEOffSETMODE
            IN_CURRENT_ALIGNMENT
            DISTANCE_TO_FEATURE_CENTER
        End Enum

#End Region 'Enums

#Region "Constructors"

        ''' <summary>
        ''' This leaves CSVFeature as Nothing. Set it before calling any method except
        ''' RecallWKSNorralor and WKSIfNotYetPresent.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(ByVal curCSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature)
            Try
                _CSVFeature = curCSVFeature
            Catch ex As Exception
                Dim sClsName As String = String.Format("{0} - Sub New()", "ClsWriteAlignment")
                MessageBox.Show(ex.Message, sClsName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

        End Sub

#End Region 'Constructors

#Region "Properties"

        Public Property CSVFeature() As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature
            Get
                Return _CSVFeature
            End Get
            Set(ByVal value As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature)
                _CSVFeature = value
            End Set
        End Property

        ''' <summary>
        ''' Assigning this before a call has no lasting effect on methods that set it from the
        ''' program at their insertion point. TransAlignAlleAchse,
        ''' EindrehenDerNebenachseAufLineCommand and the recall methods leave it unchanged.
        ''' </summary>
        Public Property CurrentAlignment() As AlignCmnd
            Get
                Return _CurrentAlignment
            End Get
            Set(ByVal value As AlignCmnd)
                _CurrentAlignment = value
            End Set
        End Property

#End Region 'Properties

#Region "Methods"

        ''' <summary>
        ''' Builds a line feature at the feature point along the local hole vector, then an
        ''' alignment block whose type 2 rotation uses the axis GetPCDRotateAxisForVW picks for that
        ''' same vector and references the line. Returns the new start command's ID. Returns an
        ''' empty string when cmd is Nothing or any step throws. On success cmd ends on the closing
        ''' command.
        ''' </summary>
        Public Function EindrehenAufSollLochrichtung(ByRef cmd As Command) As String
            Dim functionReturnValue As String = String.Empty
            Try
                If cmd Is Nothing Then
                    Return String.Empty
                End If
                Dim _Cmds As Commands = cmd.Parent
                ' The commands added below are inserted starting here, after the caller's command,
                ' in the order they are created.
                _Cmds.InsertionPointAfter(cmd)
                ' Captured before anything is added, so CurrentAlignment.ID names the alignment in
                ' force at the caller's command; the line data below are written in that system.
                Me.CurrentAlignment = _Cmds.CurrentAlignment.AlignmentCommand

                '' Punkt in die lokale PP-Ebene legen
                Dim cadpoint As WAI.Point = CSVFeature.Point.ToLocalCoordinates(CSVFeature.AlignmentMatrix.NominalFeatureKS)
                '' Vektor in die lokale PP-Ebene legen
                Dim nominalVector As Vektor3 = CSVFeature.Vector.ToLocalCoordinates(cmd)

                ' cmd is reassigned from here on. The vector above was converted with
                ' ToLocalCoordinates(cmd) while cmd still referred to the caller's command, so
                ' moving that conversion below this line would pass the new line feature instead.
                cmd = _Cmds.Add(CType(597, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                ' GetNextID with LINE derives the line's ID from CSVFeature. The ID is read back
                ' into sLineID after Compute, so the rotation can name the line.
                cmd.ID = Common.WriteToPCD.WriteFeaturesToPP.GetID.GetNextID(CSVFeature, Common.WriteToPCD.WriteFeaturesToPP.GetID.ENUM_GETNEXTID_TYPE.LINE)

                cmd.Marked = True
                Dim cmdFeature As FeatCmd = cmd.FeatureCommand

                ' Writes the local point as FDATA type 0, and in the next call the direction as
                ' type 1. Both use data set 100 and CurrentAlignment.ID as coordinate system, and
                ' the feature is evaluated only after both are in place.
                cmdFeature.PutData(cadpoint.ToPCDPointData, CType(0, PCDLRN.FDATA_TYPES), CType(100, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), CurrentAlignment.ID, CType(0, PCDLRN.ENUM_PLANE_TYPE))
                cmdFeature.PutData(nominalVector.ToPCDPointData, CType(1, PCDLRN.FDATA_TYPES), CType(100, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), CurrentAlignment.ID, CType(0, PCDLRN.ENUM_PLANE_TYPE))
                cmdFeature.Evaluate(CType(3, PCDLRN.EVALUATION_TYPES))

                ' In this method the three toggle settings come after the data and before Compute
                ' and ReDraw, so the computed line reflects both. Every method here that builds a
                ' line uses the same three values.
                cmd.SetToggleString(3, CType(63, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.SetToggleString(1, CType(64, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.SetToggleString(1, CType(39, PCDLRN.ENUM_FIELD_TYPES), 0)

                cmd.Compute()
                cmd.ReDraw()

                ' Kept as text because cmd moves on next; the rotation command refers to the line
                ' through this ID.
                Dim sLineID As String = cmd.ID

                '** add alignment command
                Dim sAlignmentCmd_ID As String = Common.WriteToPCD.WriteFeaturesToPP.GetID.GetNextID(CSVFeature, Common.WriteToPCD.WriteFeaturesToPP.GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)
                ' Start of the alignment block. Field 2 slot 0 receives the ID from GetNextID with
                ' AUSRICHTUNG. Here, as in EindrehenAufSollrichtungDerFläche, nothing is written
                ' to field 3 slot 2, where most other start commands in this class name a source
                ' alignment.
                cmd = _Cmds.Add(CType(1, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True
                cmd.PutText(sAlignmentCmd_ID, CType(2, PCDLRN.ENUM_FIELD_TYPES), 0)

                ' The part program evaluates the GETSETTING expression through the new command,
                ' and its string result goes into field 3 slot 1. Every start command in this
                ' class fills that slot from the same expression.
                Dim var As Variable = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
                cmd.PutText(var.StringValue, CType(3, PCDLRN.ENUM_FIELD_TYPES), 1)

                'Datum:
                cmd.SetToggleString(2, CType(153, PCDLRN.ENUM_FIELD_TYPES), 0)

                ' Remembers the start command by unique ID. cmd is reassigned twice more, and
                ' RedrawStartAlignment uses this ID to get back to the start once its sub-commands
                ' exist.
                Dim uidMerk As New ClsUID(cmd)

                cmd = _Cmds.Add(CType(2, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True

                Dim lSoll As PCDLRN.ENUM_AXIS_TYPE = nominalVector.GetPCDRotateAxisForVW()

                ' The toggle index is 1 plus the axis value: a value of 2 selects toggle 3, and 0
                ' selects toggle 1. That matches the fixed Select Case mappings further down for
                ' values 0 to 2.
                cmd.SetToggleString(1 + lSoll, CType(132, PCDLRN.ENUM_FIELD_TYPES), 0)  'Zielrich
                cmd.PutText(sLineID, CType(3, PCDLRN.ENUM_FIELD_TYPES), 0)


                ' Closing command of the block; the rotation sits between it and the start.
                cmd = _Cmds.Add(CType(19, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True

                ' Redraws the start, returns its ID, and leaves cmd on this closing command with
                ' the insertion point after it.
                functionReturnValue = RedrawStartAlignment(uidMerk, cmd)
                functionReturnValue = functionReturnValue

            Catch ex As Exception
                ' Any failure ends here, including a Nothing CSVFeature. The message names this
                ' method, and the return value stays empty even when commands were already added.
                Dim sClsName As String = String.Format("{0} - {1}", "ClsWriteAlignment", "EindrehenAufSollLochrichtung")
                MessageBox.Show(ex.Message, sClsName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
            Return functionReturnValue
        End Function

        ''' <summary>
        ''' Variant of EindrehenAufSollLochrichtung that fixes two axes. The line runs along the
        ''' local orient vector, and a type 3 rotation takes the orient vector's axis in slot 1 and
        ''' the hole vector's axis in slot 2. It also requires a type 2 command inside the current
        ''' alignment block, and writes that block's ID as the start's reference.
        ''' </summary>
        Public Function EindrehenAufSollLochrichtungNebenachse(ByRef cmd As Command) As String
            Dim functionReturnValue As String = String.Empty
            Try
                If cmd Is Nothing Then
                    Return String.Empty
                End If
                Dim _Cmds As Commands = cmd.Parent
                _Cmds.InsertionPointAfter(cmd)
                Me.CurrentAlignment = _Cmds.CurrentAlignment.AlignmentCommand

                '' Punkt in die lokale PP-Ebene legen
                Dim cadpoint As WAI.Point = CSVFeature.Point.ToLocalCoordinates(CSVFeature.AlignmentMatrix.NominalFeatureKS)
                '' Vektor in die lokale PP-Ebene legen
                Dim nominalVector As Vektor3 = CSVFeature.Vector.ToLocalCoordinates(cmd)
                ' Converted with the caller's cmd, like the hole vector, before the first Add
                ' reassigns cmd.
                Dim orientNominal As Vektor3 = CSVFeature.OrientVector.ToLocalCoordinates(cmd)

                ' Both axis values are taken now from the local vectors and applied only later, to
                ' the rotation command.
                Dim lnominal As PCDLRN.ENUM_AXIS_TYPE = nominalVector.GetPCDRotateAxisForVW()
                Dim lorientnominal As PCDLRN.ENUM_AXIS_TYPE = orientNominal.GetPCDRotateAxisForVW()

                cmd = _Cmds.Add(CType(597, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.ID = Common.WriteToPCD.WriteFeaturesToPP.GetID.GetNextID(CSVFeature, Common.WriteToPCD.WriteFeaturesToPP.GetID.ENUM_GETNEXTID_TYPE.LINE)

                cmd.Marked = True

                ' Here the toggles are set before the point and direction are written; Compute and
                ' ReDraw still follow both.
                cmd.SetToggleString(3, CType(63, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.SetToggleString(1, CType(64, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.SetToggleString(1, CType(39, PCDLRN.ENUM_FIELD_TYPES), 0)

                Dim cmdFeature As FeatCmd = cmd.FeatureCommand
                cmdFeature.PutData(cadpoint.ToPCDPointData, CType(0, PCDLRN.FDATA_TYPES), CType(100, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), CurrentAlignment.ID, CType(0, PCDLRN.ENUM_PLANE_TYPE))
                cmdFeature.PutData(orientNominal.ToPCDPointData, CType(1, PCDLRN.FDATA_TYPES), CType(100, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), CurrentAlignment.ID, CType(0, PCDLRN.ENUM_PLANE_TYPE))
                cmdFeature.Evaluate(CType(3, PCDLRN.EVALUATION_TYPES))

                cmd.Compute()
                cmd.ReDraw()

                ' Walks forward from the current alignment command with Next, which advances the
                ' same Command object. It keeps the last type 2 command seen until a type 19
                ' command or the end of the program. sLevelAlignmentID is read before the walk, so
                ' it is the current alignment's ID.
                Dim zAlignmentCommand As Command = _Cmds.CurrentAlignment
                Dim lvlAlignCmd As AlignCmnd = Nothing
                Dim sLevelAlignmentID As String = zAlignmentCommand.ID
                While True
                    If Not zAlignmentCommand.Next() Then Exit While
                    Select Case zAlignmentCommand.Type
                        Case CType(2, PCDLRN.OBTYPE)
                            lvlAlignCmd = zAlignmentCommand.AlignmentCommand
                        Case CType(19, PCDLRN.OBTYPE)
                            Exit While
                    End Select
                End While
                ' The walk's result is used only for this check. Without a type 2 command before
                ' the first type 19 after the current alignment, the method stops here, after the
                ' line has already been added.
                If lvlAlignCmd Is Nothing Then
                    Throw New Exception("LevelAlignCmd is nothing")
                End If
                Dim sLineID As String = cmd.ID

                '** add alignment command
                Dim sAlignmentCmd_ID As String = Common.WriteToPCD.WriteFeaturesToPP.GetID.GetNextID(CSVFeature, Common.WriteToPCD.WriteFeaturesToPP.GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)
                cmd = _Cmds.Add(CType(1, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True
                cmd.PutText(sAlignmentCmd_ID, CType(2, PCDLRN.ENUM_FIELD_TYPES), 0)

                Dim var As Variable = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
                cmd.PutText(var.StringValue, CType(3, PCDLRN.ENUM_FIELD_TYPES), 1)
                ' Field 3 slot 2 names the alignment searched above as the one the new block
                ' starts from.
                cmd.PutText(sLevelAlignmentID, CType(3, PCDLRN.ENUM_FIELD_TYPES), 2)

                'Datum:
                cmd.SetToggleString(2, CType(153, PCDLRN.ENUM_FIELD_TYPES), 0)


                Dim uidMerk As New ClsUID(cmd)

                ' Type 3 rotation: slot 1 of field 132 gets 1 plus the orient vector's axis value,
                ' slot 2 gets 1 plus the hole vector's, and field 3 names the line. For orient
                ' axis 1 and hole axis 0 that gives toggles 2 and 1.
                cmd = _Cmds.Add(CType(3, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True

                'Zielrich
                cmd.SetToggleString(1 + lorientnominal, CType(132, PCDLRN.ENUM_FIELD_TYPES), 1)
                cmd.SetToggleString(1 + lnominal, CType(132, PCDLRN.ENUM_FIELD_TYPES), 2)
                cmd.PutText(sLineID, CType(3, PCDLRN.ENUM_FIELD_TYPES), 0)


                cmd = _Cmds.Add(CType(19, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True
                functionReturnValue = RedrawStartAlignment(uidMerk, cmd)
                functionReturnValue = functionReturnValue

            Catch ex As Exception
                Dim sClsName As String = String.Format("{0} - {1}", "ClsWriteAlignment", "EindrehenAufSollLochrichtungNebenachse")
                MessageBox.Show(ex.Message, sClsName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
            Return functionReturnValue
        End Function

        ''' <summary>
        ''' Same sequence as EindrehenAufSollLochrichtung but fed from MathAttibutesMTA: the line
        ''' runs along the local PlaneVektorCAD, while the rotation axis comes from
        ''' FeatureVektorCAD.
        ''' </summary>
        Public Function EindrehenAufSollrichtungDerFläche(ByRef cmd As Command) As String
            Dim functionReturnValue As String = String.Empty
            Try
                If cmd Is Nothing Then
                    Return String.Empty
                End If
                Dim _Cmds As Commands = cmd.Parent
                _Cmds.InsertionPointAfter(cmd)
                Me.CurrentAlignment = _Cmds.CurrentAlignment.AlignmentCommand

                '' Punkt in die lokale PP-Ebene legen
                Dim cadpoint As WAI.Point = CSVFeature.Point.ToLocalCoordinates(CSVFeature.AlignmentMatrix.NominalFeatureKS)
                '' Vektor in die lokale PP-Ebene legen
                Dim nominalVector As Vektor3 = CSVFeature.MathAttibutesMTA.FeatureVektorCAD.ToLocalCoordinates(cmd)

                Dim nominalPlaneVector As Vektor3 = CSVFeature.MathAttibutesMTA.PlaneVektorCAD.ToLocalCoordinates(cmd)

                cmd = _Cmds.Add(CType(597, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.ID = Common.WriteToPCD.WriteFeaturesToPP.GetID.GetNextID(CSVFeature, Common.WriteToPCD.WriteFeaturesToPP.GetID.ENUM_GETNEXTID_TYPE.LINE)

                cmd.Marked = True
                Dim cmdFeature As FeatCmd = cmd.FeatureCommand

                cmdFeature.PutData(cadpoint.ToPCDPointData, CType(0, PCDLRN.FDATA_TYPES), CType(100, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), CurrentAlignment.ID, CType(0, PCDLRN.ENUM_PLANE_TYPE))
                ' The line's direction is the plane vector, not nominalVector. nominalVector only
                ' chooses the toggle for the rotation further down.
                cmdFeature.PutData(nominalPlaneVector.ToPCDPointData, CType(1, PCDLRN.FDATA_TYPES), CType(100, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), CurrentAlignment.ID, CType(0, PCDLRN.ENUM_PLANE_TYPE))
                cmdFeature.Evaluate(CType(3, PCDLRN.EVALUATION_TYPES))

                cmd.SetToggleString(3, CType(63, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.SetToggleString(1, CType(64, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.SetToggleString(1, CType(39, PCDLRN.ENUM_FIELD_TYPES), 0)

                cmd.Compute()
                cmd.ReDraw()

                Dim sLineID As String = cmd.ID

                '** add alignment command
                Dim sAlignmentCmd_ID As String = Common.WriteToPCD.WriteFeaturesToPP.GetID.GetNextID(CSVFeature, Common.WriteToPCD.WriteFeaturesToPP.GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)
                cmd = _Cmds.Add(CType(1, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True
                cmd.PutText(sAlignmentCmd_ID, CType(2, PCDLRN.ENUM_FIELD_TYPES), 0)

                Dim var As Variable = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
                cmd.PutText(var.StringValue, CType(3, PCDLRN.ENUM_FIELD_TYPES), 1)

                'Datum:
                cmd.SetToggleString(2, CType(153, PCDLRN.ENUM_FIELD_TYPES), 0)

                Dim uidMerk As New ClsUID(cmd)

                cmd = _Cmds.Add(CType(2, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True
                Dim l As PCDLRN.ENUM_AXIS_TYPE = nominalVector.GetPCDRotateAxisForVW()

                'Zielrich
                cmd.SetToggleString(1 + l, CType(132, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(sLineID, CType(3, PCDLRN.ENUM_FIELD_TYPES), 0)


                cmd = _Cmds.Add(CType(19, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True

                functionReturnValue = RedrawStartAlignment(uidMerk, cmd)
            Catch ex As Exception
                Dim sClsName As String = String.Format("{0} - {1}", "ClsWriteAlignment", "EindrehenAufSollrichtungDerFläche")
                MessageBox.Show(ex.Message, sClsName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
            Return functionReturnValue
        End Function

        ''' <summary>
        ''' Um Orientvektor eindrehen auf Flaechenrichtung (Plane Vector)
        ''' </summary>
        ''' <param name="cmd"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function EindrehenAufFlächeUmOrientAchse(ByRef cmd As Command) As String
            ' Builds a line at the feature point whose direction is the plane vector after
            ' ProjectIntoPlane with a plane through that point, with orientvector as normal. Then
            ' writes a block whose type 3 rotation uses the hole vector's axis in slot 1 and the
            ' orient vector's axis in slot 2. The start references the alignment current after the
            ' line was added.
            Dim ret As String = String.Empty
            Try

                If cmd Is Nothing Then
                    Return String.Empty
                End If

                Dim _Cmds As Commands = cmd.Parent
                _Cmds.InsertionPointAfter(cmd)
                Me.CurrentAlignment = _Cmds.CurrentAlignment.AlignmentCommand

                '' Punkt in die lokale PP-Ebene legen
                Dim cadpoint As WAI.Point = CSVFeature.Point.ToLocalCoordinates(CSVFeature.AlignmentMatrix.NominalFeatureKS)
                '' Vektor in die lokale PP-Ebene legen
                Dim lochVector As Vektor3 = CSVFeature.Vector.ToLocalCoordinates(cmd)

                Dim planeVector As Vektor3 = CSVFeature.PlaneVector.ToLocalCoordinates(cmd)

                Dim m_PlaneOrientVector2 As WAI.Vektor3 = m_PlaneOrientVector.ToLocalCoordinates(cmd)
                Dim orientvector As Vektor3 = CSVFeature.OrientVector.ToLocalCoordinates(cmd)

                ' vec, not planeVector, becomes the line direction below; the plane is defined by
                ' cadpoint and the local orient vector.
                Dim oPlane As WAI.Plane = New WAI.Plane(cadpoint, orientvector)
                Dim vec As Vektor3 = planeVector.ProjectIntoPlane(oPlane)

                Dim orientWinkel As Double = Winkel.GetWinkelToVector(orientvector, lochVector, vec)


                '' Jetzt muss nach flachem oder senkrechten Messen unterschieden werden!!

                '' Pruefen ob Lochrichtung flach oder senkrecht


                Dim lLoc As PCDLRN.ENUM_AXIS_TYPE = lochVector.GetPCDRotateAxisForVW()

                Dim lSoll As PCDLRN.ENUM_AXIS_TYPE = orientvector.GetPCDRotateAxisForVW()


                cmd = _Cmds.Add(CType(597, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.ID = Common.WriteToPCD.WriteFeaturesToPP.GetID.GetNextID(CSVFeature, Common.WriteToPCD.WriteFeaturesToPP.GetID.ENUM_GETNEXTID_TYPE.LINE)
                cmd.Marked = True


                Dim cmdFeature As FeatCmd = cmd.FeatureCommand

                cmdFeature.PutData(cadpoint.ToPCDPointData, CType(0, PCDLRN.FDATA_TYPES), CType(100, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), CurrentAlignment.ID, CType(0, PCDLRN.ENUM_PLANE_TYPE))
                cmdFeature.PutData(vec.ToPCDPointData, CType(1, PCDLRN.FDATA_TYPES), CType(100, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), CurrentAlignment.ID, CType(0, PCDLRN.ENUM_PLANE_TYPE))

                cmdFeature.Evaluate(CType(3, PCDLRN.EVALUATION_TYPES))

                cmd.SetToggleString(3, CType(63, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.SetToggleString(1, CType(64, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.SetToggleString(1, CType(39, PCDLRN.ENUM_FIELD_TYPES), 0)

                cmd.Compute()
                cmd.ReDraw()

                ' Read after the line was added and before the start command, so it names the
                ' alignment current at that point; it goes into the start's field 3 slot 2.
                Dim sPlaneID As String = _Cmds.CurrentAlignment.ID
                Dim sLineID As String = cmd.ID

                '** add alignment command
                Dim sAlignmentCmd_ID As String = Common.WriteToPCD.WriteFeaturesToPP.GetID.GetNextID(CSVFeature, Common.WriteToPCD.WriteFeaturesToPP.GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)
                cmd = _Cmds.Add(CType(1, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True
                cmd.PutText(sAlignmentCmd_ID, CType(2, PCDLRN.ENUM_FIELD_TYPES), 0)

                Dim var As Variable = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
                cmd.PutText(var.StringValue, CType(3, PCDLRN.ENUM_FIELD_TYPES), 1)
                cmd.PutText(sPlaneID, CType(3, PCDLRN.ENUM_FIELD_TYPES), 2)

                'Datum:
                cmd.SetToggleString(2, CType(153, PCDLRN.ENUM_FIELD_TYPES), 0)


                Dim uidMerk As New ClsUID(cmd)

                ' Type 3 rotation: slot 1 gets 1 plus the hole vector's axis value, slot 2 gets 1
                ' plus the orient vector's, and field 3 names the projected line.
                cmd = _Cmds.Add(CType(3, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True

                'Zielrich
                cmd.SetToggleString(1 + lLoc, CType(132, PCDLRN.ENUM_FIELD_TYPES), 1)
                cmd.SetToggleString(1 + lSoll, CType(132, PCDLRN.ENUM_FIELD_TYPES), 2)

                cmd.PutText(sLineID, CType(3, PCDLRN.ENUM_FIELD_TYPES), 0)


                cmd = _Cmds.Add(CType(19, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True
                ret = RedrawStartAlignment(uidMerk, cmd)
                ret = ret
            Catch ex As Exception
                Dim sClsName As String = String.Format("{0} - {1}", "ClsWriteAlignment", "EindrehenAufFlächeUmOrientAchse")
                MessageBox.Show(ex.Message, sClsName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' Um Orientvektor eindrehen auf Flaechenrichtung (Plane Vector)  
        ''' Danach um Winkel (vecPlane, vecLotLoch im Ausrichtsystem) um Orientvektor drehen
        ''' </summary>
        ''' <param name="cmd"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function EindrehenAufFlächeUmOrientAchseMitWinkel(ByRef cmd As Command) As String
            ' Unlike EindrehenAufFlächeUmOrientAchse, no line is built. After the start command, a
            ' type 6 command takes the orient vector's axis and an Offset equal to what
            ' GetWinkelToVector returns for orientvector, lochVector and vec, in that argument
            ' order.
            Dim functionReturnValue As String = String.Empty
            Try

                If cmd Is Nothing Then
                    Return String.Empty
                End If

                Dim _Cmds As Commands = cmd.Parent
                _Cmds.InsertionPointAfter(cmd)
                Me.CurrentAlignment = _Cmds.CurrentAlignment.AlignmentCommand

                '' Punkt in die lokale PP-Ebene legen
                Dim cadpoint As WAI.Point = CSVFeature.Point.ToLocalCoordinates(CSVFeature.AlignmentMatrix.NominalFeatureKS)
                '' Vektor in die lokale PP-Ebene legen
                Dim lochVector As Vektor3 = CSVFeature.Vector.ToLocalCoordinates(cmd)

                Dim planeVector As Vektor3 = CSVFeature.PlaneVector.ToLocalCoordinates(cmd)

                Dim orientvector As Vektor3 = CSVFeature.OrientVector.ToLocalCoordinates(cmd)

                Dim oPlane As WAI.Plane = New WAI.Plane(cadpoint, orientvector)
                Dim vec As Vektor3 = planeVector.ProjectIntoPlane(oPlane)

                Dim orientWinkel As Double = Winkel.GetWinkelToVector(orientvector, lochVector, vec)

                '' Jetzt muss nach flachem oder senkrechten Messen unterschieden werden!!

                '' Pruefen ob Lochrichtung flach oder senkrecht


                Dim lLoc As PCDLRN.ENUM_AXIS_TYPE = lochVector.GetPCDRotateAxisForVW()

                Dim lSoll As PCDLRN.ENUM_AXIS_TYPE = orientvector.GetPCDRotateAxisForVW()


                ' Read before any Add, so sPlaneID is the alignment in force at the caller's
                ' command.
                Dim sPlaneID As String = _Cmds.CurrentAlignment.ID
                Dim sLineID As String = cmd.ID

                '** add alignment command
                Dim sAlignmentCmd_ID As String = Common.WriteToPCD.WriteFeaturesToPP.GetID.GetNextID(CSVFeature, Common.WriteToPCD.WriteFeaturesToPP.GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)
                cmd = _Cmds.Add(CType(1, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True
                cmd.PutText(sAlignmentCmd_ID, CType(2, PCDLRN.ENUM_FIELD_TYPES), 0)

                Dim var As Variable = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
                cmd.PutText(var.StringValue, CType(3, PCDLRN.ENUM_FIELD_TYPES), 1)
                cmd.PutText(sPlaneID, CType(3, PCDLRN.ENUM_FIELD_TYPES), 2)

                'Datum:
                cmd.SetToggleString(2, CType(153, PCDLRN.ENUM_FIELD_TYPES), 0)


                Dim uidMerk As New ClsUID(cmd)

                '###################################################################### add  ROTATE Command

                cmd = _Cmds.Add(CType(6, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                ' The alignment interface of the new type 6 command; the angle is assigned through
                ' it after the axis toggle is set.
                Dim zCmd As AlignCmnd = cmd.AlignmentCommand
                Dim cAlignCmd As AlignCmnd = cmd.AlignmentCommand
                cmd.SetToggleString(1 + lSoll, CType(132, PCDLRN.ENUM_FIELD_TYPES), 0)
                ' The angle goes in as a number through the Offset property, not as formatted
                ' field text as the translation offsets elsewhere in this class do.
                cAlignCmd.Offset = orientWinkel

                ' The closing command follows the rotation directly, so the block holds only the
                ' start, one type 6 command and the close.
                cmd = _Cmds.Add(CType(19, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True
                functionReturnValue = RedrawStartAlignment(uidMerk, cmd)
                functionReturnValue = functionReturnValue

            Catch ex As Exception
                Dim sClsName As String = String.Format("{0} - {1}", "ClsWriteAlignment", "EindrehenAufFlächeUmOrientAchseMitWinkel")
                MessageBox.Show(ex.Message, sClsName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

            Return functionReturnValue
        End Function
        ''' <summary>
        ''' Same block as EindrehenAufFlächeUmOrientAchseMitWinkel except for the angle.
        ''' GetWinkelToVector receives vec before lochVector here, the reverse of that method's
        ''' order, and its result becomes the Offset of the type 6 command.
        ''' </summary>
        Public Function EindrehenAufLochSollrichtungUmOrientAchseMitWinkel(ByRef cmd As Command) As String
            Dim functionReturnValue As String = String.Empty
            Try

                If cmd Is Nothing Then
                    Return String.Empty
                End If

                Dim _Cmds As Commands = cmd.Parent
                _Cmds.InsertionPointAfter(cmd)
                Me.CurrentAlignment = _Cmds.CurrentAlignment.AlignmentCommand

                '' Punkt in die lokale PP-Ebene legen
                Dim cadpoint As WAI.Point = CSVFeature.Point.ToLocalCoordinates(CSVFeature.AlignmentMatrix.NominalFeatureKS)
                '' Vektor in die lokale PP-Ebene legen
                Dim lochVector As Vektor3 = CSVFeature.Vector.ToLocalCoordinates(cmd)

                Dim planeVector As Vektor3 = CSVFeature.PlaneVector.ToLocalCoordinates(cmd)

                Dim orientvector As Vektor3 = CSVFeature.OrientVector.ToLocalCoordinates(cmd)

                Dim oPlane As WAI.Plane = New WAI.Plane(cadpoint, orientvector)
                Dim vec As Vektor3 = planeVector.ProjectIntoPlane(oPlane)

                Dim orientWinkel As Double = Winkel.GetWinkelToVector(orientvector, vec, lochVector)

                '' Jetzt muss nach flachem oder senkrechten Messen unterschieden werden!!

                '' Pruefen ob Lochrichtung flach oder senkrecht


                Dim lLoc As PCDLRN.ENUM_AXIS_TYPE = lochVector.GetPCDRotateAxisForVW()

                Dim lSoll As PCDLRN.ENUM_AXIS_TYPE = orientvector.GetPCDRotateAxisForVW()


                Dim sPlaneID As String = _Cmds.CurrentAlignment.ID
                Dim sLineID As String = cmd.ID

                '** add alignment command
                Dim sAlignmentCmd_ID As String = Common.WriteToPCD.WriteFeaturesToPP.GetID.GetNextID(CSVFeature, Common.WriteToPCD.WriteFeaturesToPP.GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)
                cmd = _Cmds.Add(CType(1, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True
                cmd.PutText(sAlignmentCmd_ID, CType(2, PCDLRN.ENUM_FIELD_TYPES), 0)

                Dim var As Variable = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
                cmd.PutText(var.StringValue, CType(3, PCDLRN.ENUM_FIELD_TYPES), 1)
                cmd.PutText(sPlaneID, CType(3, PCDLRN.ENUM_FIELD_TYPES), 2)

                'Datum:
                cmd.SetToggleString(2, CType(153, PCDLRN.ENUM_FIELD_TYPES), 0)


                Dim uidMerk As New ClsUID(cmd)

                '###################################################################### add  ROTATE Command

                cmd = _Cmds.Add(CType(6, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                Dim zCmd As AlignCmnd = cmd.AlignmentCommand
                Dim cAlignCmd As AlignCmnd = cmd.AlignmentCommand
                cmd.SetToggleString(1 + lSoll, CType(132, PCDLRN.ENUM_FIELD_TYPES), 0)
                cAlignCmd.Offset = orientWinkel

                cmd = _Cmds.Add(CType(19, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True
                functionReturnValue = RedrawStartAlignment(uidMerk, cmd)
                functionReturnValue = functionReturnValue

            Catch ex As Exception
                Dim sClsName As String = String.Format("{0} - {1}", "ClsWriteAlignment", "EindrehenAufLochSollrichtungUmOrientAchseMitWinkel")
                MessageBox.Show(ex.Message, sClsName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

            Return functionReturnValue
        End Function

        ''' <summary>
        ''' Um Orientvektor eindrehen auf Lochrichtung (Vector)
        ''' </summary>
        ''' <param name="cmd"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function EindrehenAufLochsollrichtungUmOrientAchse(ByRef cmd As Command) As String
            ' Same steps as EindrehenAufFlächeUmOrientAchse. It builds a line along the projected
            ' plane vector, a start that references the alignment current after the line, and a
            ' type 3 rotation with the hole axis in slot 1 and the orient axis in slot 2.
            Dim functionReturnValue As String = String.Empty
            Try
                If cmd Is Nothing Then
                    Return String.Empty
                End If
                Dim _Cmds As Commands = cmd.Parent
                _Cmds.InsertionPointAfter(cmd)
                Me.CurrentAlignment = _Cmds.CurrentAlignment.AlignmentCommand

                '' Punkt in die lokale PP-Ebene legen
                Dim cadpoint As WAI.Point = CSVFeature.Point.ToLocalCoordinates(CSVFeature.AlignmentMatrix.NominalFeatureKS)
                ' Vektor in die lokale PP-Ebene legen
                Dim lochVector As Vektor3 = CSVFeature.Vector.ToLocalCoordinates(cmd)

                Dim planeVector As Vektor3 = CSVFeature.PlaneVector.ToLocalCoordinates(cmd)

                Dim orientvector As Vektor3 = CSVFeature.OrientVector.ToLocalCoordinates(cmd)

                Dim oPlane As WAI.Plane = New WAI.Plane(cadpoint, orientvector)
                Dim vec As Vektor3 = planeVector.ProjectIntoPlane(oPlane)

                Dim orientWinkel As Double = Winkel.GetWinkelToVector(orientvector, lochVector, vec)

                Dim lLoc As PCDLRN.ENUM_AXIS_TYPE = lochVector.GetPCDRotateAxisForVW()
                Dim lSoll As PCDLRN.ENUM_AXIS_TYPE = orientvector.GetPCDRotateAxisForVW()


                cmd = _Cmds.Add(CType(597, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.ID = Common.WriteToPCD.WriteFeaturesToPP.GetID.GetNextID(CSVFeature, Common.WriteToPCD.WriteFeaturesToPP.GetID.ENUM_GETNEXTID_TYPE.LINE)

                cmd.Marked = True
                Dim cmdFeature As FeatCmd = cmd.FeatureCommand
                cmdFeature.PutData(cadpoint.ToPCDPointData, CType(0, PCDLRN.FDATA_TYPES), CType(100, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), CurrentAlignment.ID, CType(0, PCDLRN.ENUM_PLANE_TYPE))
                cmdFeature.PutData(vec.ToPCDPointData, CType(1, PCDLRN.FDATA_TYPES), CType(100, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), CurrentAlignment.ID, CType(0, PCDLRN.ENUM_PLANE_TYPE))
                cmdFeature.Evaluate(CType(3, PCDLRN.EVALUATION_TYPES))


                cmd.SetToggleString(3, CType(63, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.SetToggleString(1, CType(64, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.SetToggleString(1, CType(39, PCDLRN.ENUM_FIELD_TYPES), 0)

                cmd.Compute()
                cmd.ReDraw()

                Dim sPlaneID As String = _Cmds.CurrentAlignment.ID
                Dim sLineID As String = cmd.ID

                '** add alignment command
                Dim sAlignmentCmd_ID As String = Common.WriteToPCD.WriteFeaturesToPP.GetID.GetNextID(CSVFeature, Common.WriteToPCD.WriteFeaturesToPP.GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)
                cmd = _Cmds.Add(CType(1, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True
                cmd.PutText(sAlignmentCmd_ID, CType(2, PCDLRN.ENUM_FIELD_TYPES), 0)

                Dim var As Variable = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
                cmd.PutText(var.StringValue, CType(3, PCDLRN.ENUM_FIELD_TYPES), 1)
                cmd.PutText(sPlaneID, CType(3, PCDLRN.ENUM_FIELD_TYPES), 2)

                'Datum:
                cmd.SetToggleString(2, CType(153, PCDLRN.ENUM_FIELD_TYPES), 0)


                Dim uidMerk As New ClsUID(cmd)

                cmd = _Cmds.Add(CType(3, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True

                'Zielrich
                cmd.SetToggleString(1 + lLoc, CType(132, PCDLRN.ENUM_FIELD_TYPES), 1)
                cmd.SetToggleString(1 + lSoll, CType(132, PCDLRN.ENUM_FIELD_TYPES), 2)

                cmd.PutText(sLineID, CType(3, PCDLRN.ENUM_FIELD_TYPES), 0)


                cmd = _Cmds.Add(CType(19, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True
                functionReturnValue = RedrawStartAlignment(uidMerk, cmd)
                functionReturnValue = functionReturnValue

            Catch ex As Exception
                Dim sClsName As String = String.Format("{0} - {1}", "ClsWriteAlignment", "EindrehenAufLochsollrichtungUmOrientAchse")
                MessageBox.Show(ex.Message, sClsName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

            Return functionReturnValue
        End Function

        ''' <summary>
        ''' Eindrehen wenn nur die Nebenachse eingedreht werden soll: z.B. Lochrichtung soll eingedreht werden, 
        ''' das piPlaneORntVec in Signalrichtung weisen soll.
        ''' </summary>
        ''' <param name="cmd"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function EindrehenAufSollrichtungDerFlächeNebenachse(ByRef cmd As Command) As String
            ' Builds a line at the local feature centre along the local plane orient vector. Like
            ' EindrehenAufSollLochrichtungNebenachse, it requires a type 2 command in the current
            ' alignment block. It writes a type 3 rotation whose slot 1 follows the feature orient
            ' vector and slot 2 the feature vector. The point comes from FeatureCenterCAD
            ' converted with the caller's command, not from AlignmentMatrix.NominalFeatureKS.
            Dim functionReturnValue As String = String.Empty
            Try
                If cmd Is Nothing Then
                    Return String.Empty
                End If
                Dim _Cmds As Commands = cmd.Parent

                _Cmds.InsertionPointAfter(cmd)
                Me.CurrentAlignment = _Cmds.CurrentAlignment.AlignmentCommand

                '' Punkt in die lokale PP-Ebene legen
                Dim vecCenter As WAI.Point = CSVFeature.MathAttibutesMTA.FeatureCenterCAD.ToLocalCoordinates(cmd)
                '' Vektor in die lokale PP-Ebene legen
                Dim nominalVector As Vektor3 = CSVFeature.MathAttibutesMTA.FeatureVektorCAD.ToLocalCoordinates(cmd)

                Dim nominalFeatureOrientVektor As Vektor3 = CSVFeature.MathAttibutesMTA.FeatureOrientVektorCAD.ToLocalCoordinates(cmd)


                ' Only this vector is written as the line direction; the two axis values below
                ' come from the other two vectors.
                Dim nominalPlaneOrientVektor As Vektor3 = CSVFeature.MathAttibutesMTA.PlaneOrientVektorCAD.ToLocalCoordinates(cmd)


                Dim lFeatureVector As PCDLRN.ENUM_AXIS_TYPE = nominalVector.GetPCDRotateAxisForVW()
                Dim lorientfeature As PCDLRN.ENUM_AXIS_TYPE = nominalFeatureOrientVektor.GetPCDRotateAxisForVW()

                cmd = _Cmds.Add(CType(597, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.ID = Common.WriteToPCD.WriteFeaturesToPP.GetID.GetNextID(CSVFeature, Common.WriteToPCD.WriteFeaturesToPP.GetID.ENUM_GETNEXTID_TYPE.LINE)

                cmd.Marked = True
                Dim cmdFeature As FeatCmd = cmd.FeatureCommand

                cmdFeature.PutData(vecCenter.ToPCDPointData, CType(0, PCDLRN.FDATA_TYPES), CType(100, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), CurrentAlignment.ID, CType(0, PCDLRN.ENUM_PLANE_TYPE))
                cmdFeature.PutData(nominalPlaneOrientVektor.ToPCDPointData, CType(1, PCDLRN.FDATA_TYPES), CType(100, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), CurrentAlignment.ID, CType(0, PCDLRN.ENUM_PLANE_TYPE))


                cmdFeature.Evaluate(CType(3, PCDLRN.EVALUATION_TYPES))

                cmd.SetToggleString(3, CType(63, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.SetToggleString(1, CType(64, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.SetToggleString(1, CType(39, PCDLRN.ENUM_FIELD_TYPES), 0)

                cmd.Compute()
                cmd.ReDraw()


                ' Same walk as in EindrehenAufSollLochrichtungNebenachse. Nothing is added between
                ' the line and this check, so an exception here leaves only the line behind.
                Dim zAlignmentCommand As Command = _Cmds.CurrentAlignment
                Dim lvlAlignCmd As AlignCmnd = Nothing
                Dim sLevelAlignmentID As String = zAlignmentCommand.ID
                While True
                    If Not zAlignmentCommand.Next() Then Exit While
                    Select Case zAlignmentCommand.Type
                        Case CType(2, PCDLRN.OBTYPE)
                            lvlAlignCmd = zAlignmentCommand.AlignmentCommand
                        Case CType(19, PCDLRN.OBTYPE)
                            Exit While
                    End Select
                End While
                If lvlAlignCmd Is Nothing Then
                    Throw New Exception("LevelAlignCmd is nothing")
                End If

                Dim sLineID As String = cmd.ID

                '** add alignment command
                Dim sAlignmentCmd_ID As String = Common.WriteToPCD.WriteFeaturesToPP.GetID.GetNextID(CSVFeature, Common.WriteToPCD.WriteFeaturesToPP.GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)
                cmd = _Cmds.Add(CType(1, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True
                cmd.PutText(sAlignmentCmd_ID, CType(2, PCDLRN.ENUM_FIELD_TYPES), 0)

                Dim var As Variable = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
                cmd.PutText(var.StringValue, CType(3, PCDLRN.ENUM_FIELD_TYPES), 1)
                cmd.PutText(sLevelAlignmentID, CType(3, PCDLRN.ENUM_FIELD_TYPES), 2)

                'Datum:
                cmd.SetToggleString(2, CType(153, PCDLRN.ENUM_FIELD_TYPES), 0)

                Dim uidMerk As New ClsUID(cmd)

                cmd = _Cmds.Add(CType(3, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True

                ' Slot 1 comes from the feature orient vector and slot 2 from the feature vector,
                ' each as 1 plus the axis value; field 3 names the line just built.
                cmd.SetToggleString(1 + lorientfeature, CType(132, PCDLRN.ENUM_FIELD_TYPES), 1)
                cmd.SetToggleString(1 + lFeatureVector, CType(132, PCDLRN.ENUM_FIELD_TYPES), 2)

                cmd.PutText(sLineID, CType(3, PCDLRN.ENUM_FIELD_TYPES), 0)

                cmd = _Cmds.Add(CType(19, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True
                functionReturnValue = RedrawStartAlignment(uidMerk, cmd)
                functionReturnValue = functionReturnValue
            Catch ex As Exception
                Dim sClsName As String = String.Format("{0} - {1}", "ClsWriteAlignment", "EindrehenAufSollrichtungDerFlächeNebenachse")
                MessageBox.Show(ex.Message, sClsName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
            Return functionReturnValue
        End Function

        ''' <summary>
        ''' Aligns on an existing line command instead of building one. A type 3 rotation uses the
        ''' line's read-back direction and the feature vector. A type 4 command on the cross-product
        ''' axis references the line, and a type 5 offset follows when its size exceeds 0.001. The
        ''' block goes after cmd, which need not be cmdLine, and CurrentAlignment is not changed.
        ''' </summary>
        Public Function EindrehenDerNebenachseAufLineCommand( _
                                                            ByVal cmdLine As Command, _
                                                            ByRef cmd As Command, _
                                                            ByVal OffsetMode As ENUM_LINEOffSETMODE) As String

            Dim functionReturnValue As String = String.Empty

            Try
                ' A Nothing cmdLine, or a line whose type is not 540, 541 or 545, returns an empty
                ' string without adding anything.
                If cmdLine Is Nothing Then
                    Return String.Empty
                End If

                Select Case cmdLine.Type
                    Case CType(540, PCDLRN.OBTYPE), CType(541, PCDLRN.OBTYPE), CType(545, PCDLRN.OBTYPE)
                    Case Else
                        Return String.Empty
                End Select

                Dim _Cmds As Commands = cmdLine.Parent
                ' The feature centre and vector are converted with cmdLine, not cmd, as the
                ' reference command.
                Dim vecCenter As WAI.Point = CSVFeature.MathAttibutesMTA.FeatureCenterCAD.ToLocalCoordinates(cmdLine)
                Dim nominalVector As Vektor3 = CSVFeature.MathAttibutesMTA.FeatureVektorCAD.ToLocalCoordinates(cmdLine)

                ' Empty PointData objects created through COM, for the two GetData calls below to
                ' fill.
                Dim ActlinPntFromLine As PointData = TryCast(CreateObject("PCDLRN.PointData", ""), PCDLRN.PointData)
                Dim ActlinDirFromLine As PointData = TryCast(CreateObject("PCDLRN.PointData", ""), PCDLRN.PointData)

                ' Reads the line's direction as FDATA type 1 and its point as type 0 from data set
                ' 2, with an empty coordinate system name, unlike the data set 100 writes in the
                ' other methods.
                cmdLine.FeatureCommand.GetData(ActlinDirFromLine, CType(1, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))
                cmdLine.FeatureCommand.GetData(ActlinPntFromLine, CType(0, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))

                ' Wrapped in WAI types so axis selection, the cross product and the subtraction
                ' below can work on them.
                Dim nominalVectorLinie As Vektor3 = New WAI.Vektor3(ActlinDirFromLine)
                Dim ActPntFromLine As WAI.Point = New WAI.Point(ActlinPntFromLine)

                Dim lnominal As PCDLRN.ENUM_AXIS_TYPE = nominalVector.GetPCDRotateAxisForVW()
                ' The line's own direction picks slot 1 of the rotation; the feature vector picks
                ' slot 2.
                Dim lorientnominal As PCDLRN.ENUM_AXIS_TYPE = nominalVectorLinie.GetPCDRotateAxisForVW()

                ' Read before anything is added, so the start references the alignment current at
                ' this point; sLineID is what the rotation and translation name in field 3.
                Dim sPlaneID As String = _Cmds.CurrentAlignment.ID
                Dim sLineID As String = cmdLine.ID

                Dim sAlignmentCmd_ID As String = Common.WriteToPCD.WriteFeaturesToPP.GetID.GetNextID(CSVFeature, Common.WriteToPCD.WriteFeaturesToPP.GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)

                ' The insertion point is set only now, after cmd, so cmd and not cmdLine decides
                ' where the block goes.
                _Cmds.InsertionPointAfter(cmd)
                cmd = _Cmds.Add(CType(1, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True
                cmd.PutText(sAlignmentCmd_ID, CType(2, PCDLRN.ENUM_FIELD_TYPES), 0)

                Dim var As Variable = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
                cmd.PutText(var.StringValue, CType(3, PCDLRN.ENUM_FIELD_TYPES), 1)
                cmd.PutText(sPlaneID, CType(3, PCDLRN.ENUM_FIELD_TYPES), 2)
                'Datum:
                cmd.SetToggleString(2, CType(153, PCDLRN.ENUM_FIELD_TYPES), 0)


                Dim uidMerk As New ClsUID(cmd)

                cmd = _Cmds.Add(CType(3, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True


                cmd.SetToggleString(1 + lorientnominal, CType(132, PCDLRN.ENUM_FIELD_TYPES), 1)
                cmd.SetToggleString(1 + lnominal, CType(132, PCDLRN.ENUM_FIELD_TYPES), 2)

                cmd.PutText(sLineID, CType(3, PCDLRN.ENUM_FIELD_TYPES), 0)

                ' Axis for the translation and offset, from the cross product of line direction
                ' and feature vector. GetPCDOriginAxisForVW maps that vector to an axis value,
                ' which is used as 1 plus value for the toggles and directly in the Select Case
                ' below.
                Dim eZielrich As PCDLRN.ENUM_AXIS_TYPE = ( _
                            WAI.Structures.Vektor3.GetPCDOriginAxisForVW _
                            (WAI.Structures.Vektor3.Cross(nominalVectorLinie, nominalVector)))

                ' Type 4 command on that axis, referencing the line; the optional offset after it
                ' shifts along the same axis.
                cmd = _Cmds.Add(CType(4, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True
                cmd.SetToggleString(1 + eZielrich, CType(132, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(sLineID, CType(3, PCDLRN.ENUM_FIELD_TYPES), 0)

                Dim Differenz As Double = 0

                ' Difference between the line's point and the local feature centre, used only in
                ' DISTANCE_TO_FEATURE_CENTER mode.
                Dim nomScalentranslation As WAI.Point = (ActPntFromLine - vecCenter)

                ' Axis values 1 and 4 use X, 2 and 5 use Y, 0 and 3 use Z. For example, with axis
                ' 1, line point (12.5, 3, 0) and feature centre (10, 3, 0), IN_CURRENT_ALIGNMENT
                ' gives -12.5 and DISTANCE_TO_FEATURE_CENTER gives -2.5. Any other axis value
                ' leaves Differenz at 0.
                Select Case eZielrich
                    Case CType(1, PCDLRN.ENUM_AXIS_TYPE), CType(4, PCDLRN.ENUM_AXIS_TYPE)

                        Select Case OffsetMode
                            Case ENUM_LINEOffSETMODE.IN_CURRENT_ALIGNMENT
                                Differenz = -ActPntFromLine.X

                            Case ENUM_LINEOffSETMODE.DISTANCE_TO_FEATURE_CENTER
                                Differenz = -nomScalentranslation.X

                        End Select
                    Case CType(2, PCDLRN.ENUM_AXIS_TYPE), CType(5, PCDLRN.ENUM_AXIS_TYPE)
                        Select Case OffsetMode
                            Case ENUM_LINEOffSETMODE.IN_CURRENT_ALIGNMENT
                                Differenz = -ActPntFromLine.Y

                            Case ENUM_LINEOffSETMODE.DISTANCE_TO_FEATURE_CENTER
                                Differenz = -nomScalentranslation.Y

                        End Select
                    Case CType(0, PCDLRN.ENUM_AXIS_TYPE), CType(3, PCDLRN.ENUM_AXIS_TYPE)

                        Select Case OffsetMode
                            Case ENUM_LINEOffSETMODE.IN_CURRENT_ALIGNMENT
                                Differenz = -ActPntFromLine.Z

                            Case ENUM_LINEOffSETMODE.DISTANCE_TO_FEATURE_CENTER
                                Differenz = -nomScalentranslation.Z

                        End Select
                End Select

                ' Offsets of size 0.001 or less are skipped, so no type 5 command is written for
                ' them; in the example above, either mode writes one.
                If System.Math.Abs(Differenz) > 0.001 Then
                    cmd = _Cmds.Add(CType(5, PCDLRN.OBTYPE), True)
                    Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                    cmd.Marked = True
                    cmd.SetToggleString(1 + eZielrich, CType(132, PCDLRN.ENUM_FIELD_TYPES), 0)
                    cmd.ReDraw()
                    ' The offset goes in as text with ten decimals, so -2.5 becomes -2.5000000000,
                    ' with the current culture's decimal separator. ReDraw runs before the text is
                    ' written.
                    cmd.PutText(Differenz.ToString("F10"), CType(74, PCDLRN.ENUM_FIELD_TYPES), 0)
                End If


                cmd = _Cmds.Add(CType(19, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True

                ' The insertion point is set after the closing command; RedrawStartAlignment sets
                ' it there again after redrawing the start.
                _Cmds.InsertionPointAfter(cmd)

                functionReturnValue = RedrawStartAlignment(uidMerk, cmd)
                functionReturnValue = functionReturnValue

            Catch ex As Exception
                Dim sClsName As String = String.Format("{0} - {1}", "ClsWriteAlignment", "EindrehenDerNebenachseAufLineCommand")
                MessageBox.Show(ex.Message, sClsName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

            Return functionReturnValue
        End Function


        ''' <summary>
        ''' Eindrehen der Flächennormale (planeVector) auf eine Achse im Lochlagensystem
        ''' </summary>
        ''' <param name="cmd"> aktueller Kommentar cmd </param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function EindrehenAufIstebene1(ByRef cmd As Command) As String
            ' Builds a block that rotates onto the measured plane stored under Istebene1. It
            ' translates onto that plane along the axis held in m_FeaturePCDLevelAxis, then
            ' offsets by the negated feature centre coordinate on that same axis. Unlike the other
            ' builders here, the closing command is added after RedrawStartAlignment has run.
            Dim functionReturnValue As String = String.Empty

            Try

                If cmd Is Nothing Then
                    Return String.Empty
                End If

                Dim _Cmds As Commands = cmd.Parent
                _Cmds.InsertionPointAfter(cmd)
                Me.CurrentAlignment = _Cmds.CurrentAlignment.AlignmentCommand

                ' The flip-dependent feature centre, converted with the caller's command. Only the
                ' one coordinate chosen by m_FeaturePCDLevelAxis is used.
                Dim cadpoint As WAI.Point = CSVFeature.GetFeatureCenterFlipDependent.ToLocalCoordinates(cmd)

                Dim ActPlaneVectorFromWS As PointData = TryCast(CreateObject("PCDLRN.PointData", ""), PCDLRN.PointData)
                Dim ActPlaneLeVec As Vektor3 = New Vektor3
                Dim sIstebene1_ActPlaneVector As String
                Dim lActWS_PlaneVector As PCDLRN.ENUM_AXIS_TYPE
                ' Istebene1 is required: its absence throws. The stored unique ID must also
                ' resolve to a command, or the GetData call fails on Nothing. Both cases end in
                ' the catch before anything is added.
                If CSVFeature.GemesseneElementeDictionary.ContainsKey("Istebene1") Then
                    Dim IstebenUID As ClsUID = CSVFeature.GemesseneElementeDictionary("Istebene1")
                    Dim cmdIstebene As Command = _Cmds.FindByUniqueID(IstebenUID.Hi, IstebenUID.Lo)

                    ' Reads the plane's direction as FDATA type 1 from data set 100 in
                    ' CurrentAlignment.ID, so the axis picked below is relative to the alignment
                    ' at the caller's command.
                    cmdIstebene.FeatureCommand.GetData(ActPlaneVectorFromWS, CType(1, PCDLRN.FDATA_TYPES), CType(100, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), CurrentAlignment.ID, CType(0, PCDLRN.ENUM_PLANE_TYPE))
                    ActPlaneLeVec = New WAI.Vektor3(ActPlaneVectorFromWS)
                    sIstebene1_ActPlaneVector = cmdIstebene.ID
                Else
                    Throw New Exception("Istebene1 not found")
                End If
                ' The plane direction's level axis, with False as the second argument; the
                ' rotation uses it as 1 plus value.
                lActWS_PlaneVector = ( _
                                            WAI.Structures.Vektor3.GetPCDLevelAxisForVW _
                                            (ActPlaneLeVec, False))

                '' Kommentarfeld milauschecken
                Dim var As Variable = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
                ' Both comment texts are gathered from the caller's command before cmd is
                ' replaced: the GETSETTING result and the ID of the alignment in force.
                Dim arrComment() As String = {var.StringValue, CurrentAlignment.ID}


                ''Tatsaechliche Richtung

                '**** Ausgleichen
                Dim sAlignmentCmd_ID As String = Common.WriteToPCD.WriteFeaturesToPP.GetID.GetNextID(CSVFeature, Common.WriteToPCD.WriteFeaturesToPP.GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)
                cmd = _Cmds.Add(CType(1, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True
                cmd.PutText(sAlignmentCmd_ID, CType(2, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(arrComment(0), CType(3, PCDLRN.ENUM_FIELD_TYPES), 1)
                cmd.PutText(arrComment(1), CType(3, PCDLRN.ENUM_FIELD_TYPES), 2)

                Dim uidMerk As New ClsUID(cmd)
                cmd.SetToggleString(2, CType(153, PCDLRN.ENUM_FIELD_TYPES), 0)
                '**** Drehung
                cmd = _Cmds.Add(CType(2, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True
                ' Type 2 rotation on 1 plus the plane's axis value, referencing the measured plane
                ' by its ID.
                cmd.SetToggleString(1 + lActWS_PlaneVector, CType(132, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(sIstebene1_ActPlaneVector, CType(3, PCDLRN.ENUM_FIELD_TYPES), 0)

                cmd = _Cmds.Add(CType(4, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True
                ' Type 4 command referencing the plane, on the axis from m_FeaturePCDLevelAxis.
                ' Values 1 or 4 give toggle 2, 2 or 5 give toggle 3, and 0 or 3 give toggle 1; any
                ' other value leaves the toggle unset.
                Select Case m_FeaturePCDLevelAxis
                    Case CType(1, PCDLRN.ENUM_AXIS_TYPE), CType(4, PCDLRN.ENUM_AXIS_TYPE)
                        cmd.SetToggleString(2, CType(132, PCDLRN.ENUM_FIELD_TYPES), 0)
                    Case CType(2, PCDLRN.ENUM_AXIS_TYPE), CType(5, PCDLRN.ENUM_AXIS_TYPE)
                        cmd.SetToggleString(3, CType(132, PCDLRN.ENUM_FIELD_TYPES), 0)
                    Case CType(0, PCDLRN.ENUM_AXIS_TYPE), CType(3, PCDLRN.ENUM_AXIS_TYPE)
                        cmd.SetToggleString(1, CType(132, PCDLRN.ENUM_FIELD_TYPES), 0)
                End Select
                cmd.PutText(sIstebene1_ActPlaneVector, CType(3, PCDLRN.ENUM_FIELD_TYPES), 0)


                '*** Resultierende Verschiebung auf Punkt in Einschraubrichtung wird die Z-Koordinate gesetzt
                Select Case m_FeaturePCDLevelAxis
                    ' The offset along that axis is minus the centre coordinate, skipped at size
                    ' 0.001 or less. For example, axis value 0 with cadpoint.Z = 7.2 writes a type
                    ' 5 command with toggle 1 and text -7.2000000000; cadpoint.Z = 0.0004 writes
                    ' none.
                    Case CType(1, PCDLRN.ENUM_AXIS_TYPE), CType(4, PCDLRN.ENUM_AXIS_TYPE)
                        If System.Math.Abs(cadpoint.X) > 0.001 Then
                            cmd = _Cmds.Add(CType(5, PCDLRN.OBTYPE), True)
                            Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                            cmd.Marked = True
                            cmd.SetToggleString(2, CType(132, PCDLRN.ENUM_FIELD_TYPES), 0)
                            cmd.ReDraw()
                            cmd.PutText(((-cadpoint.X).ToString("F10")), CType(74, PCDLRN.ENUM_FIELD_TYPES), 0)
                        End If
                    Case CType(2, PCDLRN.ENUM_AXIS_TYPE), CType(5, PCDLRN.ENUM_AXIS_TYPE)
                        If System.Math.Abs(cadpoint.Y) > 0.001 Then
                            cmd = _Cmds.Add(CType(5, PCDLRN.OBTYPE), True)
                            Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                            cmd.Marked = True
                            cmd.SetToggleString(3, CType(132, PCDLRN.ENUM_FIELD_TYPES), 0)
                            cmd.ReDraw()
                            cmd.PutText(((-cadpoint.Y).ToString("F10")), CType(74, PCDLRN.ENUM_FIELD_TYPES), 0)
                        End If
                    Case CType(0, PCDLRN.ENUM_AXIS_TYPE), CType(3, PCDLRN.ENUM_AXIS_TYPE)
                        If System.Math.Abs(cadpoint.Z) > 0.001 Then
                            cmd = _Cmds.Add(CType(5, PCDLRN.OBTYPE), True)
                            Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                            cmd.Marked = True
                            cmd.SetToggleString(1, CType(132, PCDLRN.ENUM_FIELD_TYPES), 0)
                            cmd.ReDraw()
                            cmd.PutText(((-cadpoint.Z).ToString("F10")), CType(74, PCDLRN.ENUM_FIELD_TYPES), 0)
                        End If
                End Select

                'Redraw Alignment 
                functionReturnValue = RedrawStartAlignment(uidMerk, cmd)

                ' Added at the insertion point RedrawStartAlignment left after the last
                ' sub-command, and assigned to cmd, so the caller's cmd ends on this closing
                ' command.
                cmd = _Cmds.Add(CType(19, PCDLRN.OBTYPE), True)

            Catch ex As Exception
                Dim sClsName As String = String.Format("{0} - {1}", "ClsWriteAlignment", "EindrehenAufIstebene1")
                MessageBox.Show(ex.Message, sClsName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

            Return functionReturnValue
        End Function

        ''' <summary>
        ''' Ausrichtung über den manuell gesetzen ReadPoint
        ''' Annahmen: Alle Beziehen sich auf das akrtuelle Alignment.
        ''' Dies zeigt auf den Lesepunkt, welche der Benutzer als Fangrichtung benutzen möchte.
        ''' </summary>
        ''' <param name="cmd"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function AusrichtungÜberDenManuellenReadPoint(ByRef cmd As Command) As String
            ' Translates onto the read point stored under Lesepunkt on all three axes. Each
            ' translation is followed by an offset of minus the flip-dependent feature centre on
            ' that axis. No rotation is written, and the block starts from the alignment in force
            ' at the caller's command.
            Dim functionReturnValue As String = String.Empty

            Try
                If cmd Is Nothing Then
                    Return String.Empty
                End If

                ' Checked before anything is added, so a missing entry leaves the program
                ' unchanged. An unresolvable unique ID below also throws before any Add.
                If Not CSVFeature.GemesseneElementeDictionary.ContainsKey("Lesepunkt") Then
                    Throw New Exception("Lesepunkt not found")
                End If

                Dim _Cmds As Commands = cmd.Parent
                _Cmds.InsertionPointAfter(cmd)
                Me.CurrentAlignment = _Cmds.CurrentAlignment.AlignmentCommand

                Dim cmdReadPoint As Command

                Dim LesepunktUID As ClsUID = CSVFeature.GemesseneElementeDictionary("Lesepunkt")
                cmdReadPoint = _Cmds.FindByUniqueID(LesepunktUID.Hi, LesepunktUID.Lo)
                If cmdReadPoint Is Nothing Then
                    Throw New Exception("cmdReadPoint Is Nothing")
                End If

                '' Punkt in die lokale PP-Ebene legen
                Dim cadpoint As WAI.Point = CSVFeature.GetFeatureCenterFlipDependent.ToLocalCoordinates(cmd)


                '*** Verschiebung auf Punkte auf Nullen: Alle Punkte im Ewisystem im Alignment gleich Null  

                Dim sAlignmentCmd_ID As String = Common.WriteToPCD.WriteFeaturesToPP.GetID.GetNextID(CSVFeature, Common.WriteToPCD.WriteFeaturesToPP.GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)
                cmd = _Cmds.Add(CType(1, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True
                cmd.PutText(sAlignmentCmd_ID, CType(2, PCDLRN.ENUM_FIELD_TYPES), 0)

                Dim var As Variable = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
                cmd.PutText(var.StringValue, CType(3, PCDLRN.ENUM_FIELD_TYPES), 1)

                ''Vorauslaufendes Alignment
                cmd.PutText(_Cmds.CurrentAlignment.ID, CType(3, PCDLRN.ENUM_FIELD_TYPES), 2)

                'Datum:
                cmd.SetToggleString(2, CType(153, PCDLRN.ENUM_FIELD_TYPES), 0)

                Dim uidCmdAlignMerk As ClsUID = New ClsUID(cmd)

                ''Tatsaechliche Richtung
                'Verschieben auf Punkte
                cmd = _Cmds.Add(CType(4, PCDLRN.OBTYPE), True)
                ' Pairs follow X, Y, Z: toggle 2 with cadpoint.X, toggle 3 with Y, and toggle 1
                ' with Z. Each translation references the read point, and each offset is written
                ' only when its size exceeds 0.001.
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True
                cmd.SetToggleString(2, CType(132, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(cmdReadPoint.ID, CType(3, PCDLRN.ENUM_FIELD_TYPES), 0)

                ' For example, cadpoint (0.0005, -20, 3) writes no X offset, a Y offset of
                ' 20.0000000000 and a Z offset of -3.0000000000. The block then holds three
                ' translations and two offsets.
                If System.Math.Abs(cadpoint.X) > 0.001 Then
                    cmd = _Cmds.Add(CType(5, PCDLRN.OBTYPE), True)
                    Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                    cmd.Marked = True
                    cmd.SetToggleString(2, CType(132, PCDLRN.ENUM_FIELD_TYPES), 0)
                    cmd.ReDraw()
                    cmd.PutText(((-cadpoint.X).ToString("F10")), CType(74, PCDLRN.ENUM_FIELD_TYPES), 0)
                End If

                cmd = _Cmds.Add(CType(4, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True
                cmd.SetToggleString(3, CType(132, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(cmdReadPoint.ID, CType(3, PCDLRN.ENUM_FIELD_TYPES), 0)

                If System.Math.Abs(cadpoint.Y) > 0.001 Then
                    cmd = _Cmds.Add(CType(5, PCDLRN.OBTYPE), True)
                    Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                    cmd.Marked = True
                    cmd.SetToggleString(3, CType(132, PCDLRN.ENUM_FIELD_TYPES), 0)
                    cmd.ReDraw()
                    cmd.PutText(((-cadpoint.Y).ToString("F10")), CType(74, PCDLRN.ENUM_FIELD_TYPES), 0)
                End If

                cmd = _Cmds.Add(CType(4, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True
                cmd.SetToggleString(1, CType(132, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(cmdReadPoint.ID, CType(3, PCDLRN.ENUM_FIELD_TYPES), 0)

                If System.Math.Abs(cadpoint.Z) > 0.001 Then

                    cmd = _Cmds.Add(CType(5, PCDLRN.OBTYPE), True)
                    Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                    cmd.Marked = True
                    cmd.SetToggleString(1, CType(132, PCDLRN.ENUM_FIELD_TYPES), 0)
                    cmd.ReDraw()
                    cmd.PutText(((-cadpoint.Z).ToString("F10")), CType(74, PCDLRN.ENUM_FIELD_TYPES), 0)
                End If

                cmd = _Cmds.Add(CType(19, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True


                'Redraw Alignment 
                functionReturnValue = RedrawStartAlignment(uidCmdAlignMerk, cmd)
                functionReturnValue = functionReturnValue

            Catch ex As Exception
                Dim sClsName As String = String.Format("{0} - {1}", "ClsWriteAlignment", "AusrichtungÜberDenManuellenReadPoint")
                MessageBox.Show(ex.Message, sClsName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

            Return functionReturnValue
        End Function

        ''' <summary>
        ''' Ausrichten auf einen bestehendes Alignment:
        ''' Nur Verschieben
        ''' </summary>
        ''' <param name="cmd"></param>
        ''' <param name="SymHit">VWHit, dorgeben wird, auf welches Element ausgerichtet werden soll.</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function TransAlignVWHitRelevanteAchse(ByRef cmd As Command, ByVal SymHit As clsVWHit) As String
            ' Writes a block with one type 4 translation onto the hit passed in, on the axis
            ' GetPCDLevelAxisForVW(False) picks from the hit's vector, and returns the start's ID.
            ' CSVFeature is still read for the ID and the arm assignment.
            Dim sClsName As String = String.Format("{0} - {1}", "ClsWriteAlignment", "TransAlignVWHitRelevanteAchse")
            Dim ret As String = String.Empty

            Try
                If cmd Is Nothing Then
                    Return String.Empty
                End If
                Dim _Cmds As Commands = cmd.Parent


                _Cmds.InsertionPointAfter(cmd)
                Me.CurrentAlignment = _Cmds.CurrentAlignment.AlignmentCommand


                ''nominalVector ist der Einschraubvektor
                Dim lLoc As PCDLRN.ENUM_AXIS_TYPE = SymHit.Vector.GetPCDLevelAxisForVW(False)

                '*** Ausgleichen
                Dim sAlignmentCmd_ID As String = Common.WriteToPCD.WriteFeaturesToPP.GetID.GetNextID(CSVFeature, Common.WriteToPCD.WriteFeaturesToPP.GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)
                ' The start's field 3 slot 2 names the alignment in force at the caller's command.
                cmd = _Cmds.Add(CType(1, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True
                cmd.PutText(sAlignmentCmd_ID, CType(2, PCDLRN.ENUM_FIELD_TYPES), 0)

                Dim var As Variable = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
                cmd.PutText(var.StringValue, CType(3, PCDLRN.ENUM_FIELD_TYPES), 1)
                cmd.PutText(_Cmds.CurrentAlignment.ID, CType(3, PCDLRN.ENUM_FIELD_TYPES), 2)

                'Datum:
                cmd.SetToggleString(2, CType(153, PCDLRN.ENUM_FIELD_TYPES), 0)


                Dim uidMerk As New ClsUID(cmd)

                cmd = _Cmds.Add(CType(4, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True


                ' Axis 1 or 4 selects toggle 2, 2 or 5 selects toggle 3, and 0 or 3 selects toggle
                ' 1. Any other value writes the command with no axis toggle set.
                Select Case lLoc
                    Case CType(1, PCDLRN.ENUM_AXIS_TYPE), CType(4, PCDLRN.ENUM_AXIS_TYPE)
                        cmd.SetToggleString(2, CType(132, PCDLRN.ENUM_FIELD_TYPES), 0)
                    Case CType(2, PCDLRN.ENUM_AXIS_TYPE), CType(5, PCDLRN.ENUM_AXIS_TYPE)
                        cmd.SetToggleString(3, CType(132, PCDLRN.ENUM_FIELD_TYPES), 0)
                    Case CType(0, PCDLRN.ENUM_AXIS_TYPE), CType(3, PCDLRN.ENUM_AXIS_TYPE)
                        cmd.SetToggleString(1, CType(132, PCDLRN.ENUM_FIELD_TYPES), 0)
                End Select
                ' Field 3 receives SymHit.ID, the same field the other translations in this class
                ' use for the element they refer to.
                cmd.PutText(SymHit.ID, CType(3, PCDLRN.ENUM_FIELD_TYPES), 0)


                cmd = _Cmds.Add(CType(19, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True
                ret = RedrawStartAlignment(uidMerk, cmd)
                'Redraw Alignment 
                ret = ret

            Catch ex As Exception
                MessageBox.Show(ex.Message, sClsName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

            Return ret
        End Function
        ''' <summary>
        ''' Ausrichten auf einen bestehendes Alignment:
        ''' Nur Verschieben auf relevanten Achsen
        ''' </summary>
        ''' <param name="cmd"></param>
        ''' <param name="sFeatureID">ID IN NORRALOR auf die verschoben werden soll</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function TransAlignAlleAchse(ByRef cmd As Command, ByVal sFeatureID As String) As String
            ' Builds the empty block first, start and close. It then returns to the start to fill
            ' its fields and inserts translations on all three axes onto sFeatureID between them.
            ' Unlike the other builders, a Nothing cmd throws into the catch instead of returning
            ' directly; the result is the same empty string.
            Dim sClsName As String = String.Format("{0} - {1}", "ClsWriteAlignment", "TransAlignAlleAchse")
            Dim ret As String = String.Empty


            Try
                If cmd Is Nothing Then
                    Throw New Exception("cmd Is Nothing")
                End If
                Dim _Cmds As Commands = cmd.Parent


                _Cmds.InsertionPointAfter(cmd)

                ' Captured before the start is added, so the start's slot 2 refers to the
                ' alignment in force at the caller's command, not to the new one.
                Dim sActlAlignCmd As String = CType(_Cmds.CurrentAlignment.AlignmentCommand, IAlignCommand).ID

                '*** Ausgleichen
                Dim sAlignmentCmd_ID As String = Common.WriteToPCD.WriteFeaturesToPP.GetID.GetNextID(CSVFeature, Common.WriteToPCD.WriteFeaturesToPP.GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)
                cmd = _Cmds.Add(CType(1, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True


                Dim uidCmdAlignMerk As ClsUID = New ClsUID(cmd)
                cmd = _Cmds.Add(CType(19, PCDLRN.OBTYPE), True)
                cmd.Marked = True

                ' Remembers the closing command, so the cursor can be put back after it at the
                ' end.
                Dim uidRefPntFeat As New ClsUID(cmd)

                ' FindCommandAndPositionCursorBehindIt returns the start and places the insertion
                ' point after it, so the translations added next go between start and close.
                cmd = uidCmdAlignMerk.FindCommandAndPositionCursorBehindIt
                cmd.PutText(sAlignmentCmd_ID, CType(2, PCDLRN.ENUM_FIELD_TYPES), 0)

                Dim var As Variable = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
                cmd.PutText(var.StringValue, CType(3, PCDLRN.ENUM_FIELD_TYPES), 1)
                cmd.PutText(sActlAlignCmd, CType(3, PCDLRN.ENUM_FIELD_TYPES), 2)
                'Datum:
                cmd.SetToggleString(2, CType(153, PCDLRN.ENUM_FIELD_TYPES), 0)


                'Verschieben
                cmd = _Cmds.Add(CType(4, PCDLRN.OBTYPE), True)
                ' Three translations on toggles 2, 3 and 1, the X, Y, Z pairing used elsewhere in
                ' this class, each referencing sFeatureID.
                cmd.PutText(sFeatureID, CType(3, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.SetToggleString(2, CType(132, PCDLRN.ENUM_FIELD_TYPES), 0)

                cmd.Marked = True

                cmd = _Cmds.Add(CType(4, PCDLRN.OBTYPE), True)
                cmd.PutText(sFeatureID, CType(3, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.SetToggleString(3, CType(132, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.Marked = True

                cmd = _Cmds.Add(CType(4, PCDLRN.OBTYPE), True)
                cmd.PutText(sFeatureID, CType(3, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.SetToggleString(1, CType(132, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.Marked = True
                ' The redraw runs before the cursor moves past the close, so RedrawStartAlignment
                ' first leaves the insertion point after the last translation.
                ret = RedrawStartAlignment(uidCmdAlignMerk, cmd)

                ' Moves the insertion point after the closing command, so later writes continue
                ' behind the block, and cmd takes the command this call returns.
                cmd = uidRefPntFeat.FindCommandAndPositionCursorBehindIt


                'Redraw Alignment 
                ret = ret
            Catch ex As Exception
                MessageBox.Show(ex.Message, sClsName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

            Return ret
        End Function


        ''' <summary>
        ''' Vercieren des Ausrichters
        ''' Verschieben auf gemessenen Kreis,
        ''' </summary>
        ''' <param name="cmd"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function AusrichtungMeasCircleSuchlauf1(ByRef cmd As Command) As String
            ' Reads the measured centre of the circle stored under KreisSuchlauf1 in the current
            ' alignment. It wraps that point, the unflipped feature vector and the circle's ID
            ' into a clsVWHit, and passes all writing to Schreibe_AusrichtungTransOffset_VW_HIT in
            ' CIRCLE_MODE. The return value stays empty in every case.
            Dim functionReturnValue As String = String.Empty
            Try

                If cmd Is Nothing Then
                    Return String.Empty
                End If

                Dim _Cmds As Commands = cmd.Parent
                _Cmds.InsertionPointAfter(cmd)
                Me.CurrentAlignment = _Cmds.CurrentAlignment.AlignmentCommand

                ' Unlike the Istebene1 and Lesepunkt lookups, no ContainsKey check comes first; a
                ' failed lookup, like a Nothing result from FindByUniqueID, ends in the catch.
                Dim KreisSuchlauf1UID As ClsUID = CSVFeature.GemesseneElementeDictionary("KreisSuchlauf1")
                Dim cmdKreisSuchlauf1 As Command = _Cmds.FindByUniqueID(KreisSuchlauf1UID.Hi, KreisSuchlauf1UID.Lo)
                If cmdKreisSuchlauf1 Is Nothing Then
                    Throw New Exception("cmdKreisSuchlauf1 Is Nothing")
                End If

                Dim cmdCircleMeas As FeatCmd = cmdKreisSuchlauf1.FeatureCommand
                ' tmppt only supplies a PointData object for GetData to fill with the circle's
                ' FDATA type 0 values from data set 2 in the current alignment.
                Dim tmppt As PointData = New WAI.Point(cmdKreisSuchlauf1).ToPCDPointData
                cmdCircleMeas.GetData(tmppt, CType(0, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), _Cmds.CurrentAlignment.ID, CType(0, PCDLRN.ENUM_PLANE_TYPE))
                Dim ActPntFromLine As WAI.Point = New WAI.Point(tmppt)

                ' Kreisebene hinzufügen

                Dim nominalVectorKreisebene As Vektor3 = CSVFeature.UnflippedVector.ToLocalCoordinates(cmd)
                Dim l As PCDLRN.ENUM_AXIS_TYPE = nominalVectorKreisebene.GetPCDLevelAxisForVW(False)
                ' The vector was converted with the caller's cmd, which is still the caller's
                ' command here because this method adds nothing itself.
                Dim cLoch As New clsVWHit(ActPntFromLine, nominalVectorKreisebene, cmdKreisSuchlauf1.ID)

                ' All commands for this alignment are written by this call; this method adds none
                ' on its own.
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, CSVFeature, cLoch, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.CIRCLE_MODE)


            Catch ex As Exception
                Dim sClsName As String = String.Format("{0} - {1}", "ClsWriteAlignment", "AusrichtungMeasCircleSuchlauf1")
                MessageBox.Show(ex.Message, sClsName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

            Return functionReturnValue
        End Function

        ''' <summary>
        ''' Eindrehen des Norralor in die Ebene des gemessenen Elementsitzes (Flächensitz)
        ''' </summary>
        ''' <param name="cmd"> </param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ElementSitzNorralor(ByRef cmd As Command) As String
            ' Writes a start named LKS_ plus the seat name, translations onto CSVFeature.ID on the
            ' axes chosen from the unflipped vector's level axis, and a type 3 rotation onto the
            ' line named LINIE_ plus the first element pin's name. It then closes and redraws the
            ' start, and always returns an empty string.
            Dim functionReturnValue As String = String.Empty

            Try

                If cmd Is Nothing Then
                    Return String.Empty
                End If


                Dim _Cmds As Commands = cmd.Parent
                _Cmds.InsertionPointAfter(cmd)
                Me.CurrentAlignment = _Cmds.CurrentAlignment.AlignmentCommand

                ' Only the first entry of ElementstiftCollection is used; its feature name is the
                ' base for both lookups below.
                Dim sElementstift As String = CSVFeature.NorralorAttributes.ElementstiftCollection(0).GetCSVFeature.CSVFeatureName
                Dim sElementSitz As String = CSVFeature.CSVFeatureName
                ' Commands are looked up by ID string, and each lookup is checked below before any
                ' command is added.
                Dim cmdElementsitz As Command = _Cmds.Item(sElementSitz)
                Dim cmdElementStift As Command = _Cmds.Item(sElementstift)

                Dim cmdLinieElementstift As Command = _Cmds.Item("LINIE_" + sElementstift)

                If cmdElementsitz Is Nothing Then
                    Throw New Exception("cmdElementsitz is Nothing")
                End If

                If cmdElementStift Is Nothing Then
                    Throw New Exception("cmdElementstift is Nothing")
                End If

                If cmdLinieElementstift Is Nothing Then
                    Throw New Exception("cmdLinieElementstift is Nothing")
                End If

                ' The start alignment gets a fixed ID, "LKS_" plus the seat name, instead of one
                ' from GetNextID. RecallLKSElementSitzNorralor recalls "LKS_" plus CSVFeature.ID,
                ' so the two meet only when CSVFeatureName and ID are equal.
                Dim sLKS As String = "LKS_" + sElementSitz

                cmd = _Cmds.Add(CType(1, PCDLRN.OBTYPE), True)
                ' The start's unique ID is taken right after Add, before its fields are filled; it
                ' is used at the end to redraw the start.
                Dim uidMerk As New ClsUID(cmd)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True
                cmd.PutText(sLKS, CType(2, PCDLRN.ENUM_FIELD_TYPES), 0)

                Dim var As Variable = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
                cmd.PutText(var.StringValue, CType(3, PCDLRN.ENUM_FIELD_TYPES), 1)
                cmd.PutText(_Cmds.CurrentAlignment.ID, CType(3, PCDLRN.ENUM_FIELD_TYPES), 2)


                'Datum:
                cmd.SetToggleString(2, CType(153, PCDLRN.ENUM_FIELD_TYPES), 0)

                '' Kreisebene hinzufügen

                Dim nominalVectorKreisebene As Vektor3 = CSVFeature.UnflippedVector.ToLocalCoordinates(cmd)
                ' Level axis from the unflipped vector. The same value chooses the translation
                ' axes below and, as 1 plus value, slot 2 of the rotation.
                Dim l As PCDLRN.ENUM_AXIS_TYPE = nominalVectorKreisebene.GetPCDLevelAxisForVW(False)
                Dim blnIsrelevantZAchse As Boolean = False
                Dim blnIsRelevantyAchse As Boolean = False
                Dim blnIsrelevantxAchse As Boolean = False

                ' Axis 1 or 4 translates on Y and Z, 2 or 5 on X and Z, and 0 or 3 on X and Y. X
                ' uses toggle 2, Y toggle 3 and Z toggle 1, so l = 2 writes translations with
                ' toggles 2 and 1. Any other value writes no translation.
                Select Case l
                    Case CType(1, PCDLRN.ENUM_AXIS_TYPE), CType(4, PCDLRN.ENUM_AXIS_TYPE)
                        ''Spiegelachse y
                        blnIsRelevantyAchse = True
                        blnIsrelevantZAchse = True
                    Case CType(2, PCDLRN.ENUM_AXIS_TYPE), CType(5, PCDLRN.ENUM_AXIS_TYPE)
                        ''Spiegelachse x 
                        blnIsrelevantxAchse = True
                        blnIsrelevantZAchse = True

                    Case CType(0, PCDLRN.ENUM_AXIS_TYPE), CType(3, PCDLRN.ENUM_AXIS_TYPE)
                        ''Spiegelachse x und y
                        blnIsrelevantxAchse = True
                        blnIsRelevantyAchse = True
                End Select

                If blnIsrelevantxAchse Then
                    cmd = _Cmds.Add(CType(4, PCDLRN.OBTYPE), True)
                    Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                    cmd.Marked = True
                    cmd.SetToggleString(2, CType(132, PCDLRN.ENUM_FIELD_TYPES), 0)

                    cmd.PutText(CSVFeature.ID, CType(3, PCDLRN.ENUM_FIELD_TYPES), 0)

                End If
                If blnIsRelevantyAchse Then
                    cmd = _Cmds.Add(CType(4, PCDLRN.OBTYPE), True)
                    Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                    cmd.Marked = True
                    cmd.SetToggleString(3, CType(132, PCDLRN.ENUM_FIELD_TYPES), 0)
                    cmd.PutText(CSVFeature.ID, CType(3, PCDLRN.ENUM_FIELD_TYPES), 0)
                End If

                If blnIsrelevantZAchse Then
                    cmd = _Cmds.Add(CType(4, PCDLRN.OBTYPE), True)
                    Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                    cmd.Marked = True
                    cmd.SetToggleString(1, CType(132, PCDLRN.ENUM_FIELD_TYPES), 0)
                    cmd.PutText(CSVFeature.ID, CType(3, PCDLRN.ENUM_FIELD_TYPES), 0)

                End If

                '' Roation bauen

                cmd = _Cmds.Add(CType(3, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True

                ' Rotation slot 1 is fixed at toggle 2, and slot 2 is 1 plus l; field 3 names the
                ' pin's line.
                cmd.SetToggleString(2, CType(132, PCDLRN.ENUM_FIELD_TYPES), 1)
                cmd.SetToggleString(1 + l, CType(132, PCDLRN.ENUM_FIELD_TYPES), 2)
                cmd.PutText(cmdLinieElementstift.ID, CType(3, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd = _Cmds.Add(CType(19, PCDLRN.OBTYPE), True)
                ' The closing command's unique ID, taken before its arm assignment; the insertion
                ' point returns after it once the start is redrawn.
                Dim uid As New ClsUID(cmd)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True

                ' Redraws the start, then places the insertion point after the closing command.
                ' This matches what RedrawStartAlignment does, without producing an ID.
                cmd = _Cmds.FindByUniqueID(uidMerk.Hi, uidMerk.Lo)
                cmd.ReDraw()

                cmd = _Cmds.FindByUniqueID(uid.Hi, uid.Lo)
                _Cmds.InsertionPointAfter(cmd)

            Catch ex As Exception
                Dim sClsName As String = String.Format("{0} - {1}", "ClsWriteAlignment", "ElementSitzNorralor")
                MessageBox.Show(ex.Message, sClsName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

            Return functionReturnValue
        End Function

        ''' <summary>
        ''' Recall des LKS in Abhängigkeit des Elementsitzes
        ''' </summary>
        ''' <param name="cmd"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function RecallLKSElementSitzNorralor(ByRef cmd As Command) As Command

            ' Adds one type 10 command after the caller's command, naming LKS_ plus CSVFeature.ID
            ' in field 3, and returns that command, which is also assigned to cmd. Returns Nothing
            ' when cmd is Nothing or on error.
            Dim functionReturnValue As Command = Nothing

            Try

                If cmd Is Nothing Then
                    Return Nothing
                End If

                Dim _Cmds As Commands = cmd.Parent
                _Cmds.InsertionPointAfter(cmd)


                cmd = _Cmds.Add(CType(10, PCDLRN.OBTYPE), True)
                cmd.Marked = True

                ' This must match the ID written by ElementSitzNorralor for the recall to find it.
                Dim sLKS As String = "LKS_" + CSVFeature.ID

                ' Toggle 1 on field 150 is set before the ID text is written; RecallWKSNorralor
                ' uses the same pair.
                cmd.SetToggleString(1, CType(150, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(sLKS, CType(3, PCDLRN.ENUM_FIELD_TYPES), 0)

                functionReturnValue = cmd
            Catch ex As Exception
                Dim sClsName As String = String.Format("{0} - {1}", "ClsWriteAlignment", "RecallLKSElementSitzNorralor")
                MessageBox.Show(ex.Message, sClsName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

            Return functionReturnValue
        End Function

        ''' <summary>
        ''' Norralor in das Werkstückkordinatensystem eindrehen 
        ''' </summary>
        ''' <param name="cmd"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function RecallWKSNorralor(ByRef cmd As Command) As Command

            ' Adds a type 10 command naming WKS after the caller's command. If the current
            ' alignment's ID already equals WKS exactly, compared case-sensitively, nothing is
            ' added and cmd itself is returned. CSVFeature is not read.
            Dim functionReturnValue As Command = Nothing

            Try


                If cmd Is Nothing Then
                    Return Nothing
                End If


                Dim _Cmds As Commands = cmd.Parent

                _Cmds.InsertionPointAfter(cmd)

                If String.Equals(_Cmds.CurrentAlignment.ID, "WKS") Then
                    Return cmd
                End If

                cmd = _Cmds.Add(CType(10, PCDLRN.OBTYPE), True)
                cmd.Marked = True

                Dim swks As String = "WKS"

                cmd.SetToggleString(1, CType(150, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(swks, CType(3, PCDLRN.ENUM_FIELD_TYPES), 0)

                functionReturnValue = cmd
            Catch ex As Exception
                Dim sClsName As String = String.Format("{0} - {1}", "ClsWriteAlignment", "RecallWKSNorralor")
                MessageBox.Show(ex.Message, sClsName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

            Return functionReturnValue
        End Function


        ''' <summary>
        ''' Creates the alignment sAlignID with zero offsets when the program has no alignment of
        ''' that ID. It does this only for three listed ENUM_COMPANIES values; any other value
        ''' returns at once. The position comes from a search of the program. cmd is ByVal, so the
        ''' caller's reference is not reassigned.
        ''' </summary>
        Public Sub WKSIfNotYetPresent(ByVal cmd As Command, ByVal sAlignID As String, ByVal Firma As ENUM_COMPANIES)

            Try

                Select Case Firma
                    Case ENUM_COMPANIES.GM, ENUM_COMPANIES.IXVIVAN_Wolfsburg, ENUM_COMPANIES.IXVIVAN_Muenchen
                    Case Else
                        Return
                End Select

                Dim _Cmds As Commands = cmd.Parent
                ' The caller's command's unique ID, kept so it can be found again after cmd is
                ' reused for the search.
                Dim UID1 As Integer, UID2 As Integer
                '' Mark Current Command
                cmd.GetUniqueID(UID1, UID2)


                Dim MKS As Match = Nothing
                Dim cmdMKS As Command = _Cmds.Item(sAlignID)
                Dim bExists As Boolean = False
                Dim bPositioned As Boolean = False

                ' A command with that ID that is not an alignment does not count, so a new
                ' alignment with the same ID is added.
                If Not cmdMKS Is Nothing AndAlso _Cmds.Item(sAlignID).IsAlignment Then
                    bExists = True
                End If

                If Not bExists Then

                    ' Created only when the alignment is missing; its pattern is applied to every
                    ' command ID in the fallback scan.
                    Dim regX As Regex = New Regex(SharedPattern.RegexPattern.PatternVWMP)
                    Dim m As MatchCollection = Nothing

                    cmd = _Cmds.LastCommand
                    ' Search order is WKS_ALIGNMENT_TELRILIN, then WKS_ALIGNMENT_S, then a scan of
                    ' all commands. Prev moves the found command back one, so inserting after it
                    ' puts the new block before the found command.
                    cmd = _Cmds.Item("WKS_ALIGNMENT_TELRILIN")

                    If Not cmd Is Nothing Then
                        cmd.Prev()
                        bPositioned = True
                    End If

                    If cmd Is Nothing Then

                        cmd = _Cmds.Item("WKS_ALIGNMENT_S")

                        If Not cmd Is Nothing Then
                            cmd.Prev()
                            bPositioned = True
                        End If


                        If cmd Is Nothing Then

                            ' Scans from 1 to Count. In each step the type check comes before the
                            ' ID check, so a type 752 command stops the scan even when its ID also
                            ' matches.
                            For i As Integer = 1 To _Cmds.Count
                                cmd = _Cmds.Item(i)
                                m = regX.Matches(cmd.ID)

                                If cmd.Type = CType(752, PCDLRN.OBTYPE) Then
                                    cmd.Prev()
                                    bPositioned = True

                                    Exit For
                                End If

                                ' Only an ID with exactly one match starting at position 0 stops
                                ' the scan; one match elsewhere still sets MKS and the scan
                                ' continues. If the command before a stopping match is of type 60,
                                ' cmd steps back once more, so the block goes in before that
                                ' command too. If no stop occurs, cmd is left on the last command.
                                If m.Count = 1 Then

                                    MKS = m(0)

                                    If MKS.Index = 0 Then

                                        cmd.Prev()


                                        If cmd.Type <> CType(60, PCDLRN.OBTYPE) Then

                                            Exit For
                                        End If

                                        cmd.Prev()
                                        Exit For

                                    End If


                                End If

                            Next

                        End If

                    End If

                    ' MKS stays Nothing unless some command ID in the scan above had exactly one
                    ' pattern match, at any index. When it stays Nothing and no position came from
                    ' WKS_ALIGNMENT_TELRILIN, WKS_ALIGNMENT_S or a type 752 command, cmd falls back
                    ' to the caller's command, found again by its unique ID, and the new alignment
                    ' goes right after it.
                    If MKS Is Nothing AndAlso Not bPositioned Then
                        cmd = _Cmds.FindByUniqueID(UID1, UID2)
                    End If


                    ' Stops an attached debugger when the search left no command to insert after;
                    ' without a debugger, execution continues.
                    If cmd Is Nothing Then
                        If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()

                    End If


                    ' The whole zero-offset block is written after whichever command the search
                    ' above settled on.
                    _Cmds.InsertionPointAfter(cmd)
                    WKSMitNullverschiebung(cmd, _Cmds, sAlignID)
                    If Not MKS Is Nothing OrElse bPositioned Then
                        ' When MKS was found or a position came from the search above, cmd
                        ' returns to the caller's command, so the insertion point set below is
                        ' after it again. Otherwise cmd stays where WKSMitNullverschiebung left it,
                        ' on the closing command of the new block, and later writes continue after
                        ' that block.
                        cmd = _Cmds.FindByUniqueID(UID1, UID2)
                    End If


                    Dim cwrapper As New ClsCommandWrapper(cmd, Nothing)
                    _Cmds.InsertionPointAfter(cmd)
                End If
            Catch ex As Exception
                Dim sClsName As String = String.Format("{0} - {1}", "ClsWriteAlignment", "WKSIfNotYetPresent")
                MessageBox.Show(ex.Message, sClsName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

        End Sub

        ''' <summary>
        ''' Shared finish for the write methods. It remembers the last written command, finds the
        ''' start by uiDStartAlignment, redraws it now that its sub-commands exist and takes its ID
        ''' as the result. It then finds the last command again and puts the insertion point after
        ''' it, and cmd, ByRef, comes back on that command. On error the result is empty.
        ''' </summary>
        Private Function RedrawStartAlignment(ByRef uiDStartAlignment As ClsUID, ByRef cmd As Command) As String
            Dim functionreturnvalue As String = String.Empty

            Try
                Dim _Cmds As Commands = cmd.Parent
                ' Taken before cmd is reused for the start, so the insertion point can return to
                ' the end of the block.
                Dim uid As New ClsUID(cmd)
                cmd = _Cmds.FindByUniqueID(uiDStartAlignment.Hi, uiDStartAlignment.Lo)
                cmd.ReDraw()
                functionreturnvalue = cmd.ID
                cmd = _Cmds.FindByUniqueID(uid.Hi, uid.Lo)
                _Cmds.InsertionPointAfter(cmd)

            Catch ex As Exception
                Dim sClsName As String = String.Format("{0} - {1}", "ClsWriteAlignment", "RedrawStartAlignment")
                MessageBox.Show(ex.Message, sClsName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

            Return functionreturnvalue
        End Function

        ''' <summary>
        ''' Writes a comment, then a start command for sAlignID and its closing command, with three
        ''' type 5 offsets of text 0 on toggles 2, 3 and 1 between them. cmd, ByRef, ends on the
        ''' closing command, and the start's unique ID is also stored in m_LastAlignmentUID.
        ''' </summary>
        Private Sub WKSMitNullverschiebung( _
                                        ByRef cmd As Command, _
                                       ByVal _Cmds As PCDLRN.Commands, _
                                       ByVal sAlignID As String)

            Try

                _Cmds.InsertionPointAfter(cmd)
                ' The part program behind the command list. Its ConnectedToSlave flag decides the
                ' arm assignment for the comment and the start: ARM2 when set, NONE otherwise.
                ' CSVFeature is not read here.
                Dim _Cmds2ndArm As PartProgram = _Cmds.Parent
                Dim actArmAssignment As Common.ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT = _Cmds2ndArm.CurrentArm
                Dim ArmAssignment As Common.ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT = Common.ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT.NONE
                If _Cmds2ndArm.ConnectedToSlave Then
                    ArmAssignment = Common.ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT.ARM2
                End If


                Common.WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, "$$ WKS ERSTELLEN", ArmAssignment)
                _Cmds.InsertionPointAfter(cmd)
                cmd = _Cmds.Add(CType(1, PCDLRN.OBTYPE), True)
                ' True is passed here, where the other arm assignments in this class pass False.
                Common.WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, ArmAssignment, True)
                cmd.Marked = True
                cmd.PutText(sAlignID, CType(2, PCDLRN.ENUM_FIELD_TYPES), 0)

                Dim var As Variable = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
                cmd.PutText(var.StringValue, CType(3, PCDLRN.ENUM_FIELD_TYPES), 1)
                cmd.SetToggleString(2, CType(153, PCDLRN.ENUM_FIELD_TYPES), 0)

                Dim uiDWKSAlignmentCmd As New ClsUID(cmd)
                ' Also records the start's unique ID in m_LastAlignmentUID.
                cmd.GetUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)

                _Cmds.InsertionPointAfter(cmd)
                ' The close is added before the offsets; the cursor then goes back behind the
                ' start, so the offsets land between start and close.
                cmd = _Cmds.Add(CType(19, PCDLRN.OBTYPE), True)
                cmd.Marked = True
                Dim uiDRefPointFeat As ClsUID = New ClsUID(cmd)
                uiDWKSAlignmentCmd.FindCommandAndPositionCursorBehindIt()

                ' Three offsets of 0 on toggles 2, 3 and 1, the X, Y, Z pairing used by the
                ' translations elsewhere in this class. The insertion point is moved after each
                ' one before the next is added.
                cmd = _Cmds.Add(CType(5, PCDLRN.OBTYPE), True)
                cmd.Marked = True
                cmd.SetToggleString(2, CType(132, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText("0", CType(74, PCDLRN.ENUM_FIELD_TYPES), 0)

                _Cmds.InsertionPointAfter(cmd)
                cmd = _Cmds.Add(CType(5, PCDLRN.OBTYPE), True)
                cmd.Marked = True
                cmd.SetToggleString(3, CType(132, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText("0", CType(74, PCDLRN.ENUM_FIELD_TYPES), 0)

                _Cmds.InsertionPointAfter(cmd)
                cmd = _Cmds.Add(CType(5, PCDLRN.OBTYPE), True)
                cmd.Marked = True
                cmd.SetToggleString(1, CType(132, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText("0", CType(74, PCDLRN.ENUM_FIELD_TYPES), 0)

                ' Back on the start to set toggles 1 and 2 on field 153, once its sub-commands
                ' exist.
                cmd = uiDWKSAlignmentCmd.FindCommandAndPositionCursorBehindIt


                cmd.SetToggleString(1, CType(153, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.SetToggleString(2, CType(153, PCDLRN.ENUM_FIELD_TYPES), 0)

                ' The closing command is redrawn, and cmd ends on it.
                cmd = uiDRefPointFeat.FindCommandAndPositionCursorBehindIt

                cmd.ReDraw()

            Catch ex As Exception
                Dim sClsName As String = String.Format("{0} - {1}", "ClsWriteAlignment", "WKSMitNullverschiebung")
                MessageBox.Show(ex.Message, sClsName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Sub

#End Region 'Methods

    End Class

End Namespace
