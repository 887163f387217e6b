' Inserts alignment blocks into a PCDLRN measurement program right after a given command, using
' the nominal and measured data of one ClsCSVFeature. Most public methods follow the same path.
' They take the parent Commands list, set the insertion point behind the input command, store the
' active alignment in CurrentAlignment, sometimes add a constructed line, and then add
' START_ALIGN, one or more level, rotate or translate steps, and END_ALIGN. They finish through
' RedrawStartAlignment, which redraws the start command, returns its ID and moves the insertion
' point behind the last saved command. In the methods that build the block themselves, the ByRef
' cmd argument is reassigned as commands are added, so the caller's variable ends on a command of
' the new block. Every public method catches its own exceptions, shows them in a message box and
' returns whatever result was assigned so far; commands inserted before the failure stay in the
' program.
Option Explicit On

Imports Common.Math.WAI
Imports Common.Math.WAI.Structures.Vektor3
Imports Common.ProcessINSFile
Imports Common.WriteToPCD.WriteFeaturesToPP
Imports Common.WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP
Imports PCDLRN


Namespace NS_WritePCDCommandsFromOPR
''' <summary>
''' Holds one feature and writes alignment command sequences for it; each public method is
''' independent and can be called repeatedly on the same instance, as every call re-reads the active
''' alignment from the program.
''' </summary>
Public Class oWriteAlignmentCommandsForVW

    ''' <summary>
    ''' Only stores the feature; nothing is validated here, so a Nothing feature surfaces later as
    ''' an exception inside whichever method first reads CSVFeature.
    ''' </summary>
    Public Sub New(ByVal curCSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature)
        Try
            _CSVFeature = curCSVFeature
        Catch ex As Exception
            Dim strErrorText As String = String.Format("{0} - Sub New()", NameOf(oWriteAlignmentCommandsForVW))
            MessageBox.Show(ex.Message, strErrorText, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Source of all nominal points, vectors, arm assignment, ID generation and previously measured
    ''' element UIDs used by the methods below.
    ''' </summary>
    Property CSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature
    ''' <summary>
    ''' Alignment that was active at the insertion point when the current method started; it is
    ''' overwritten at the start of each method that uses it.
    ''' </summary>
    Private _CurrentAlignment As PCDLRN.AlignCmnd
    Property CurrentAlignment As AlignCmnd
        Get
            Return Me._CurrentAlignment
        End Get
        Set(ByVal value As AlignCmnd)
            Me._CurrentAlignment = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a line through the feature's nominal point along its hole vector, then a new
    ''' alignment that levels the axis chosen from that vector onto the line; returns the ID of the
    ''' new START_ALIGN, or String.Empty on Nothing input or failure.
    ''' </summary>
    Public Function EindrehenAufSollLochrichtung(ByRef cmd As PCDLRN.Command) As String
        EindrehenAufSollLochrichtung = String.Empty

        Try
            ' A Nothing command gives an empty result without touching the program, because the
            ' parent list and insertion point are derived from it.
            If cmd Is Nothing Then Return String.Empty


            Dim cmds As Commands
            ' Every following Add call inserts relative to this insertion point, so the new
            ' commands land directly behind the command the caller passed in.
            cmds = cmd.Parent
            cmds.InsertionPointAfter(cmd)

            ' Captured before anything is inserted, so the PutData calls below express the nominal
            ' values in the alignment that was active at this position, not in the one being
            ' created.
            Me.CurrentAlignment = cmds.CurrentAlignment.AlignmentCommand
            ' The point is converted with the feature's nominal alignment matrix, while the vector
            ' is converted relative to cmd; both must be in the same local system for the line to
            ' be correct.
            Dim m_CenterPoint As Point = CSVFeature.Point.ToLocalCoordinates(CSVFeature.AlignmentMatrix.NominalFeatureKS)
            Dim m_CenterVector As Vektor3 = CSVFeature.Vector.ToLocalCoordinates(cmd)

            'Sollrichtung
            '-----------------
            cmd = cmds.Add(OBTYPE.CONST_ALN_LINE, True)
            ' Arm assignment is applied to each new command before its fields are set, so every
            ' command in the block belongs to the feature's arm.
            Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            ' A fresh line ID from the feature's ID generator; it is read back later so the level
            ' step can reference this line by name.
            cmd.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.LINE)
            cmd.Marked = True

            ' Nominal data is the line's start point and ftypMo1 carries its direction; Evaluate
            ' with the alignment evaluation type processes these values before the toggles are set
            ' and Compute recalculates the line.
            With cmd.FeatureCommand
                .PutData(m_CenterPoint.ToPCDPointData, FDATA_TYPES.ftypNominal, FDATA_DATASET.sensNoSensor, FDATA_COORDSYS.coordsysMeasurement, Me.CurrentAlignment.ID)
                .PutData(m_CenterVector.ToPCDPointData, FDATA_TYPES.ftypMo1, FDATA_DATASET.sensNoSensor, FDATA_COORDSYS.coordsysMeasurement, Me.CurrentAlignment.ID)
                .Evaluate(EVALUATION_TYPES.evtypAlignment)
            End With

            ' Toggle and field values are set before Compute and ReDraw so the stored line
            ' reflects them; the same three settings are used for every constructed line in this
            ' class.
            With cmd
                .SetToggleString(3, ENUM_FIELD_TYPES.fidRot_Custom, 0)
                .SetToggleString(1, ENUM_FIELD_TYPES.fidAngle_Custom, 0)
                .SetToggleString(1, ENUM_FIELD_TYPES.fidMoveAlgorithm, 0)
                .Compute()
                .ReDraw()
            End With
            ' The line ID must be taken here, while cmd still points to the line, because cmd is
            ' reassigned to the alignment commands next.
            Dim strID_Linie_Belrolio As String = cmd.ID


            'Ausrichtung
            '-----------
            Dim strID_Ausrichtung As String = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)

            ' The START_ALIGN gets its own generated ID, reference entry 1 from the GETSETTING
            ' expression evaluated in the program, and plane toggles 1 and 2.
            cmd = cmds.Add(OBTYPE.START_ALIGN, True)
            Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked = True

            cmd.PutText(strID_Ausrichtung, ENUM_FIELD_TYPES.fidID, 0)
            Dim v_strLevCamera As Variable
            ' The expression is evaluated by the measurement program itself, so the string depends
            ' on that program's settings and not on the feature.
            v_strLevCamera = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
            cmd.PutText(v_strLevCamera.StringValue, ENUM_FIELD_TYPES.fidAlignCntrString, 1)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.fidAlignPlaneString, 0)
            cmd.SetToggleString(2, ENUM_FIELD_TYPES.fidAlignPlaneString, 0)

            'Return this Command for ReDraw Identification
            Dim uiDStartAlignment As Common.PCDWrapper.ClsUID
            ' A UID is kept instead of the command object, because further inserts follow and
            ' RedrawStartAlignment has to find the start command again by FindByUniqueID.
            uiDStartAlignment = New Common.PCDWrapper.ClsUID(cmd)


            'Rotate Lochrichtung
            '---------------------
            cmd = cmds.Add(OBTYPE.LEVEL_ALIGN, True)
            Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked = True

            ' The axis comes from the hole vector, and the toggle position written below is the
            ' enum value plus one; an enum value of 2, for example, selects toggle entry 3.
            Dim GithMoveAxis As ENUM_AXIS_TYPE = m_CenterVector.GetPCDRotateAxisForVW

            cmd.SetToggleString(1 + GithMoveAxis, ENUM_FIELD_TYPES.fidRotateAxisString, 0)


            ' Reference field 0 names the constructed line, which ties the level direction of the
            ' new alignment to that line.
            cmd.PutText(strID_Linie_Belrolio, ENUM_FIELD_TYPES.fidAlignCntrString, 0)


            'Ausrichtung beenden
            '------------------
            cmd = cmds.Add(OBTYPE.END_ALIGN, True)
            ' The END_ALIGN is the last command of the block, and RedrawStartAlignment moves the
            ' insertion point behind it, so later inserts by the caller follow the finished block.
            Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked = True

            'Redraw Ausrichtung
            '-------------------
            EindrehenAufSollLochrichtung = Me.RedrawStartAlignment(uiDStartAlignment, cmd)

            ' Returns the start alignment ID obtained from RedrawStartAlignment, or String.Empty
            ' if that helper failed before it assigned its result.
            Return EindrehenAufSollLochrichtung
        Catch ex As Exception
            Dim strErrorText As String = String.Format("{0} - {1}", NameOf(oWriteAlignmentCommandsForVW), "EindrehenAufSollLochrichtung")
            MessageBox.Show(ex.Message, strErrorText, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Function

    ''' <summary>
    ''' Constructs a line along the feature's orient vector and adds an alignment that rotates about
    ''' two axes derived from the orient and hole vectors, referencing the line; this requires a
    ''' LEVEL_ALIGN inside the currently active alignment.
    ''' </summary>
    Public Function EindrehenAufSollLochrichtungNebenachse(ByRef cmd As PCDLRN.Command) As String
        EindrehenAufSollLochrichtungNebenachse = String.Empty

        Try
            If cmd Is Nothing Then Return String.Empty


            Dim cmds As Commands
            cmds = cmd.Parent
            cmds.InsertionPointAfter(cmd)

            Me.CurrentAlignment = cmds.CurrentAlignment.AlignmentCommand


            Dim m_CenterPoint As Point = CSVFeature.Point.ToLocalCoordinates(CSVFeature.AlignmentMatrix.NominalFeatureKS)
            ' Both vectors are converted relative to cmd before it is reassigned; the two axis
            ' enums derived from them on the next lines feed rotate toggle entries 1 and 2.
            Dim m_Lochvektor As Vektor3 = CSVFeature.Vector.ToLocalCoordinates(cmd)
            Dim m_Orientierungsvektor As Vektor3 = CSVFeature.OrientVector.ToLocalCoordinates(cmd)
            Dim eMoveAxisLoch As ENUM_AXIS_TYPE = m_Lochvektor.GetPCDRotateAxisForVW
            Dim eMoveAxisOrient As ENUM_AXIS_TYPE = m_Orientierungsvektor.GetPCDRotateAxisForVW


            'Sollrichtung
            '-----------------
            cmd = cmds.Add(OBTYPE.CONST_ALN_LINE, True)
            ' Unlike the plain variant, the line direction here is the orient vector, not the hole
            ' vector.
            Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.LINE)
            cmd.Marked = True

            With cmd.FeatureCommand
                .PutData(m_CenterPoint.ToPCDPointData, FDATA_TYPES.ftypNominal, FDATA_DATASET.sensNoSensor, FDATA_COORDSYS.coordsysMeasurement, Me.CurrentAlignment.ID)
                .PutData(m_Orientierungsvektor.ToPCDPointData, FDATA_TYPES.ftypMo1, FDATA_DATASET.sensNoSensor, FDATA_COORDSYS.coordsysMeasurement, Me.CurrentAlignment.ID)
                .Evaluate(EVALUATION_TYPES.evtypAlignment)
            End With

            With cmd
                .SetToggleString(3, ENUM_FIELD_TYPES.fidRot_Custom, 0)
                .SetToggleString(1, ENUM_FIELD_TYPES.fidAngle_Custom, 0)
                .SetToggleString(1, ENUM_FIELD_TYPES.fidMoveAlgorithm, 0)
                .Compute()
                .ReDraw()
            End With
            Dim strID_Linie_Belrolio As String = cmd.ID

            'LevelAlignCmd suchen
            '--------------------
            Dim cmdCursor As PCDLRN.Command = cmds.CurrentAlignment
            ' LevelAlignCmd only serves as a check that the active alignment contains a level
            ' step; its value is not used after the check.
            Dim LevelAlignCmd As PCDLRN.AlignCmnd
            ' The active alignment's ID is saved first, because cmdCursor is moved forward by the
            ' loop and no longer names the alignment afterwards.
            Dim strLevelAlignmentID As String = cmdCursor.ID

            ' Walks forward from the active alignment command until Next fails or the first
            ' END_ALIGN is reached; if several LEVEL_ALIGN commands appear before it, the last one
            ' is kept.
            Do
                If Not cmdCursor.Next() Then Exit Do
                Select Case cmdCursor.Type
                    Case OBTYPE.LEVEL_ALIGN
                        LevelAlignCmd = cmdCursor.AlignmentCommand
                    Case OBTYPE.END_ALIGN
                        Exit Do
                End Select
            Loop

            ' Without a level step the method fails here; the constructed line has already been
            ' inserted and stays in the program, and the result is String.Empty.
            If LevelAlignCmd Is Nothing Then Throw New Exception("LevelAlignCmd is nothing")


            'Ausrichtung
            '-----------
            Dim strID_Ausrichtung As String = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)

            cmd = cmds.Add(OBTYPE.START_ALIGN, True)
            Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked = True

            cmd.PutText(strID_Ausrichtung, ENUM_FIELD_TYPES.fidID, 0)
            Dim v_strLevCamera As Variable
            v_strLevCamera = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
            cmd.PutText(v_strLevCamera.StringValue, ENUM_FIELD_TYPES.fidAlignCntrString, 1)
            ' Reference entry 2 is the ID of the alignment that was active before this block,
            ' taken before the line was inserted.
            cmd.PutText(strLevelAlignmentID, ENUM_FIELD_TYPES.fidAlignCntrString, 2)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.fidAlignPlaneString, 0)
            cmd.SetToggleString(2, ENUM_FIELD_TYPES.fidAlignPlaneString, 0)


            'Return this Command for ReDraw Identification
            Dim uiDStartAlignment As Common.PCDWrapper.ClsUID
            uiDStartAlignment = New Common.PCDWrapper.ClsUID(cmd)


            'Rotate Lochrichtung
            '-------------------
            cmd = cmds.Add(OBTYPE.ROTATE_ALIGN, True)
            ' ROTATE_ALIGN replaces the LEVEL_ALIGN of the plain variant; entry 1 takes the orient
            ' vector axis and entry 2 the hole vector axis, each as enum value plus one.
            Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked = True

            cmd.SetToggleString(1 + eMoveAxisOrient, ENUM_FIELD_TYPES.fidRotateAxisString, 1)
            cmd.SetToggleString(1 + eMoveAxisLoch, ENUM_FIELD_TYPES.fidRotateAxisString, 2)


            ' Reference field 0 is the constructed line, so the rotation is measured against the
            ' orient direction that line carries.
            cmd.PutText(strID_Linie_Belrolio, ENUM_FIELD_TYPES.fidAlignCntrString, 0)

            'Ausrichtung beenden
            '------------------
            cmd = cmds.Add(OBTYPE.END_ALIGN, True)
            Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked = True

            'Redraw Ausrichtung
            '-------------------
            EindrehenAufSollLochrichtungNebenachse = Me.RedrawStartAlignment(uiDStartAlignment, cmd)

            ' The result is the new START_ALIGN ID from RedrawStartAlignment.
            Return EindrehenAufSollLochrichtungNebenachse

        Catch ex As Exception
            Dim strErrorText As String = String.Format("{0} - {1}", NameOf(oWriteAlignmentCommandsForVW), "EindrehenAufSollLochrichtungNebenachse")
            MessageBox.Show(ex.Message, strErrorText, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Function

    ''' <summary>
    ''' Same sequence as EindrehenAufSollLochrichtung, but the data comes from the MathAttibutesMTA
    ''' CAD values: the line runs along the plane vector and the level axis is taken from the
    ''' feature vector.
    ''' </summary>
    Public Function EindrehenAufSollrichtungDerFläche(ByRef cmd As PCDLRN.Command) As String
        EindrehenAufSollrichtungDerFläche = String.Empty

        Try
            If cmd Is Nothing Then Return String.Empty


            Dim cmds As Commands
            cmds = cmd.Parent
            cmds.InsertionPointAfter(cmd)

            Me.CurrentAlignment = cmds.CurrentAlignment.AlignmentCommand
            Dim m_CenterPoint As Point = CSVFeature.Point.ToLocalCoordinates(CSVFeature.AlignmentMatrix.NominalFeatureKS)
            ' The feature vector only selects the level axis; the plane vector on the next line is
            ' the one written into the constructed line.
            Dim m_CenterVector As Vektor3 = CSVFeature.MathAttibutesMTA.FeatureVektorCAD.ToLocalCoordinates(cmd)
            Dim m_PlaneVector As Vektor3 = CSVFeature.MathAttibutesMTA.PlaneVektorCAD.ToLocalCoordinates(cmd)


            'Sollrichtung
            '-----------------
            cmd = cmds.Add(OBTYPE.CONST_ALN_LINE, True)
            Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.LINE)
            cmd.Marked = True

            With cmd.FeatureCommand
                .PutData(m_CenterPoint.ToPCDPointData, FDATA_TYPES.ftypNominal, FDATA_DATASET.sensNoSensor, FDATA_COORDSYS.coordsysMeasurement, Me.CurrentAlignment.ID)
                ' The plane vector becomes the line direction, so the new level step aligns to the
                ' plane direction instead of the hole direction.
                .PutData(m_PlaneVector.ToPCDPointData, FDATA_TYPES.ftypMo1, FDATA_DATASET.sensNoSensor, FDATA_COORDSYS.coordsysMeasurement, Me.CurrentAlignment.ID)
                .Evaluate(EVALUATION_TYPES.evtypAlignment)
            End With

            With cmd
                .SetToggleString(3, ENUM_FIELD_TYPES.fidRot_Custom, 0)
                .SetToggleString(1, ENUM_FIELD_TYPES.fidAngle_Custom, 0)
                .SetToggleString(1, ENUM_FIELD_TYPES.fidMoveAlgorithm, 0)
                .Compute()
                .ReDraw()
            End With
            Dim strID_Linie_Belrolio As String = cmd.ID


            'Ausrichtung
            '-----------
            Dim strID_Ausrichtung As String = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)

            cmd = cmds.Add(OBTYPE.START_ALIGN, True)
            Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked = True

            cmd.PutText(strID_Ausrichtung, ENUM_FIELD_TYPES.fidID, 0)
            Dim v_strLevCamera As Variable
            v_strLevCamera = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
            cmd.PutText(v_strLevCamera.StringValue, ENUM_FIELD_TYPES.fidAlignCntrString, 1)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.fidAlignPlaneString, 0)
            cmd.SetToggleString(2, ENUM_FIELD_TYPES.fidAlignPlaneString, 0)

            'Return this Command for ReDraw Identification
            Dim uiDStartAlignment As Common.PCDWrapper.ClsUID
            uiDStartAlignment = New Common.PCDWrapper.ClsUID(cmd)


            'Rotate Lochrichtung
            '---------------------
            cmd = cmds.Add(OBTYPE.LEVEL_ALIGN, True)
            Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked = True

            ' The axis choice uses the CAD feature vector, so the level axis and the line
            ' direction come from different vectors.
            Dim GithMoveAxis As ENUM_AXIS_TYPE = m_CenterVector.GetPCDRotateAxisForVW

            cmd.SetToggleString(1 + GithMoveAxis, ENUM_FIELD_TYPES.fidRotateAxisString, 0)


            cmd.PutText(strID_Linie_Belrolio, ENUM_FIELD_TYPES.fidAlignCntrString, 0)

            'Ausrichtung beenden
            '---------------------
            cmd = cmds.Add(OBTYPE.END_ALIGN, True)
            Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked = True

            'Redraw Ausrichtung
            '-------------------
            EindrehenAufSollrichtungDerFläche = Me.RedrawStartAlignment(uiDStartAlignment, cmd)

            ' Exit Function returns the value already assigned from RedrawStartAlignment, so this
            ' behaves the same as the Return statements in the other methods.
            Exit Function

        Catch ex As Exception
            Dim strErrorText As String = String.Format("{0} - {1}", NameOf(oWriteAlignmentCommandsForVW), "EindrehenAufSollrichtungDerFläche")
            MessageBox.Show(ex.Message, strErrorText, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Function

    ''' <summary>
    ''' Projects the plane vector into the plane whose normal is the CAD orient vector, builds a
    ''' line along that projection, and adds a two-axis ROTATE_ALIGN that references the line.
    ''' </summary>
    Public Function EindrehenAufFlächeUmOrientAchse(ByRef cmd As PCDLRN.Command) As String
        EindrehenAufFlächeUmOrientAchse = String.Empty

        Try

            If cmd Is Nothing Then Return String.Empty

            Dim cmds As Commands
            cmds = cmd.Parent
            cmds.InsertionPointAfter(cmd)


            ' The active alignment is read once here; its ID is written as the coordinate system
            ' for the line's PutData calls.
            Me.CurrentAlignment = cmds.CurrentAlignment.AlignmentCommand
            Dim pUNominalDMIS As Point = CSVFeature.Point.ToLocalCoordinates(CSVFeature.AlignmentMatrix.NominalFeatureKS)
            Dim m_vUNormLochrichtung As Vektor3 = CSVFeature.Vector.ToLocalCoordinates(cmd)
            Dim m_vPlaneVektor As Vektor3 = CSVFeature.PlaneVector.ToLocalCoordinates(cmd)
            Dim m_vOrientVector As Vektor3 = m_PlaneOrientVector.ToLocalCoordinates(cmd)
            Dim m_vOrientVectorCAD As Vektor3 = CSVFeature.OrientVector.ToLocalCoordinates(cmd)

            ' The plane passes through the nominal point and has the CAD orient vector as normal,
            ' so the projected direction below lies perpendicular to the orient axis.
            Dim m_PlaneCAD As New Plane(pUNominalDMIS, m_vOrientVectorCAD)
            Dim m_vUNormLochrichtungInPlaneCAD As Vektor3 = m_vPlaneVektor.ProjectIntoPlane(m_PlaneCAD)

            'Winkel zwischen dem Nominalen Orientvektor und dem Loch in der Fläche
            Dim GWinkelToNomFeatureVector As Double = Common.Math.Winkel.GetWinkelToVector(m_vOrientVectorCAD, m_vUNormLochrichtung, m_vUNormLochrichtungInPlaneCAD)

            ' Entry 1 of the rotation uses the axis from the hole vector, and entry 2, from the
            ' next line, uses the axis from the CAD orient vector.
            Dim GithMoveAxis As ENUM_AXIS_TYPE = m_vUNormLochrichtung.GetPCDRotateAxisForVW
            Dim GithMoveAxisRotaxis As ENUM_AXIS_TYPE = m_vOrientVectorCAD.GetPCDRotateAxisForVW


            'Sollrichtung
            '-----------------
            cmd = cmds.Add(OBTYPE.CONST_ALN_LINE, True)
            Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.LINE)
            cmd.Marked = True

            With cmd.FeatureCommand
                .PutData(pUNominalDMIS.ToPCDPointData, FDATA_TYPES.ftypNominal, FDATA_DATASET.sensNoSensor, FDATA_COORDSYS.coordsysMeasurement, Me.CurrentAlignment.ID)
                ' The line direction is the projected plane vector, not the raw hole vector, so
                ' the rotation follows the hole direction as seen within the orient plane.
                .PutData(m_vUNormLochrichtungInPlaneCAD.ToPCDPointData, FDATA_TYPES.ftypMo1, FDATA_DATASET.sensNoSensor, FDATA_COORDSYS.coordsysMeasurement, Me.CurrentAlignment.ID)
                .Evaluate(EVALUATION_TYPES.evtypAlignment)
            End With

            With cmd
                .SetToggleString(3, ENUM_FIELD_TYPES.fidRot_Custom, 0)
                .SetToggleString(1, ENUM_FIELD_TYPES.fidAngle_Custom, 0)
                .SetToggleString(1, ENUM_FIELD_TYPES.fidMoveAlgorithm, 0)
                .Compute()
                .ReDraw()
            End With


            ' The current alignment ID is read after the line was added; it becomes reference
            ' entry 2 of the new START_ALIGN.
            Dim strIDCurrentAlignment As String = cmds.CurrentAlignment.ID
            Dim strID_Linie_Belrolio As String = cmd.ID

            'Ausrichtung Sollrichtung Belrolio
            '-----------------------------------
            Dim strID_Ausrichtung As String = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)

            cmd = cmds.Add(OBTYPE.START_ALIGN, True)
            Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked = True

            cmd.PutText(strID_Ausrichtung, ENUM_FIELD_TYPES.fidID, 0)
            Dim v_strLevCamera As Variable
            v_strLevCamera = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
            cmd.PutText(v_strLevCamera.StringValue, ENUM_FIELD_TYPES.fidAlignCntrString, 1)
            ' Besides the GETSETTING string in entry 1, entry 2 names the alignment in effect
            ' before this block.
            cmd.PutText(strIDCurrentAlignment, ENUM_FIELD_TYPES.fidAlignCntrString, 2)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.fidAlignPlaneString, 0)
            cmd.SetToggleString(2, ENUM_FIELD_TYPES.fidAlignPlaneString, 0)

            'Return this Command for ReDraw Identification
            Dim uiDStartAlignment As Common.PCDWrapper.ClsUID
            uiDStartAlignment = New Common.PCDWrapper.ClsUID(cmd)


            'Rotate Lochrichtung
            '---------------------
            cmd = cmds.Add(OBTYPE.ROTATE_ALIGN, True)
            Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked = True

            ' Entry 1 gets the hole vector axis and entry 2 the orient axis; as elsewhere, the
            ' toggle position is the enum value plus one.
            cmd.SetToggleString(1 + GithMoveAxis, ENUM_FIELD_TYPES.fidRotateAxisString, 1)
            cmd.SetToggleString(1 + GithMoveAxisRotaxis, ENUM_FIELD_TYPES.fidRotateAxisString, 2)


            ' Reference field 0 is the projected line built above.
            cmd.PutText(strID_Linie_Belrolio, ENUM_FIELD_TYPES.fidAlignCntrString, 0)

            'Ausrichtung beenden
            '------------------
            cmd = cmds.Add(OBTYPE.END_ALIGN, True)
            Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked = True

            'Redraw Ausrichtung
            '-----------
            EindrehenAufFlächeUmOrientAchse = Me.RedrawStartAlignment(uiDStartAlignment, cmd)

            ' Returns the new START_ALIGN ID from RedrawStartAlignment.
            Return EindrehenAufFlächeUmOrientAchse

        Catch ex As Exception
            Dim strErrorText As String = String.Format("{0} - {1}", NameOf(oWriteAlignmentCommandsForVW), "EindrehenAufFlächeUmOrientAchse")
            MessageBox.Show(ex.Message, strErrorText, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Function
    ''' <summary>
    ''' Adds an alignment that turns about the CAD orient axis by a computed angle, using
    ''' ROTATE_OFFSET_ALIGN instead of a constructed line; returns the start alignment ID.
    ''' </summary>
    Public Function EindrehenAufFlächeUmOrientAchseMitWinkel(ByRef cmd As PCDLRN.Command) As String
        EindrehenAufFlächeUmOrientAchseMitWinkel = String.Empty

        Try

            If cmd Is Nothing Then Return String.Empty

            Dim cmds As Commands
            cmds = cmd.Parent
            cmds.InsertionPointAfter(cmd)


            Me.CurrentAlignment = cmds.CurrentAlignment.AlignmentCommand
            Dim pUNominalDMIS As Point = CSVFeature.Point.ToLocalCoordinates(CSVFeature.AlignmentMatrix.NominalFeatureKS)
            Dim m_vUNormLochrichtung As Vektor3 = CSVFeature.Vector.ToLocalCoordinates(cmd)
            Dim m_vPlaneVektor As Vektor3 = CSVFeature.PlaneVector.ToLocalCoordinates(cmd)
            ' Only the hole, plane and CAD orient vectors are used here; they feed the projection
            ' and the angle computed below.
            Dim m_vOrientVectorCAD As Vektor3 = CSVFeature.OrientVector.ToLocalCoordinates(cmd)

            Dim m_PlaneCAD As New Plane(pUNominalDMIS, m_vOrientVectorCAD)
            ' The projected plane vector is the third argument of the angle computation that
            ' follows, with the hole vector as second argument.
            Dim m_vUNormLochrichtungInPlaneCAD As Vektor3 = m_vPlaneVektor.ProjectIntoPlane(m_PlaneCAD)

            'Winkel zwischen dem Nominalen Orientvektor und dem Loch in der Fläche
            Dim GWinkelToNomFeatureVector As Double = Common.Math.Winkel.GetWinkelToVector(m_vOrientVectorCAD, m_vUNormLochrichtung, m_vUNormLochrichtungInPlaneCAD)

            Dim GithMoveAxis As ENUM_AXIS_TYPE = m_vUNormLochrichtung.GetPCDRotateAxisForVW
            ' The orient axis picks the single rotate toggle of the offset step; its toggle
            ' position is the enum value plus one.
            Dim GithMoveAxisRotaxis As ENUM_AXIS_TYPE = m_vOrientVectorCAD.GetPCDRotateAxisForVW

            ' Read before any insert, so entry 2 of START_ALIGN names the alignment active at the
            ' insertion point.
            Dim strIDCurrentAlignment As String = cmds.CurrentAlignment.ID


            Dim strID_Linie_Belrolio As String = cmd.ID

            'Ausrichtung 
            '------------
            Dim strID_Ausrichtung As String = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)

            ' The block has no constructed line: START_ALIGN, ROTATE_OFFSET_ALIGN and END_ALIGN
            ' are inserted in that order.
            cmd = cmds.Add(OBTYPE.START_ALIGN, True)
            Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked = True

            cmd.PutText(strID_Ausrichtung, ENUM_FIELD_TYPES.fidID, 0)
            Dim v_strLevCamera As Variable
            v_strLevCamera = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
            cmd.PutText(v_strLevCamera.StringValue, ENUM_FIELD_TYPES.fidAlignCntrString, 1)
            cmd.PutText(strIDCurrentAlignment, ENUM_FIELD_TYPES.fidAlignCntrString, 2)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.fidAlignPlaneString, 0)
            cmd.SetToggleString(2, ENUM_FIELD_TYPES.fidAlignPlaneString, 0)

            'Return this Command for ReDraw Identification
            Dim uiDStartAlignment As Common.PCDWrapper.ClsUID
            uiDStartAlignment = New Common.PCDWrapper.ClsUID(cmd)


            'Rotate Lochrichtung un Winkel
            '-----------------------------
            cmd = cmds.Add(OBTYPE.ROTATE_OFFSET_ALIGN, True)
            Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)

            ' Both variables hold the AlignmentCommand of the same new offset command; the Offset
            ' below is set through the second one.
            Dim cmdRotateOffset As AlignCmnd = cmd.AlignmentCommand
            Dim cmdCurrentAlignment As AlignCmnd = cmd.AlignmentCommand

            ' The rotate offset uses toggle list 0, unlike the two-entry ROTATE_ALIGN steps, and
            ' the axis is the CAD orient axis.
            cmd.SetToggleString(1 + GithMoveAxisRotaxis, ENUM_FIELD_TYPES.fidRotateAxisString, 0)
            ' The value from GetWinkelToVector is written unchanged as the offset, so its unit and
            ' sign are whatever that function returns.
            cmdCurrentAlignment.Offset = GWinkelToNomFeatureVector


            'Ausrichtung beenden
            '------------------
            cmd = cmds.Add(OBTYPE.END_ALIGN, True)
            ' Closing the block here puts the END_ALIGN behind the offset step; the final redraw
            ' then moves the insertion point behind it.
            Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked = True

            'Redraw Ausrichtung
            '------------------
            EindrehenAufFlächeUmOrientAchseMitWinkel = Me.RedrawStartAlignment(uiDStartAlignment, cmd)

            ' Returns the new START_ALIGN ID, or String.Empty if any step above threw.
            Return EindrehenAufFlächeUmOrientAchseMitWinkel

        Catch ex As Exception
            Dim strErrorText As String = String.Format("{0} - {1}", NameOf(oWriteAlignmentCommandsForVW), "EindrehenAufFlächeUmOrientAchseMitWinkel")
            MessageBox.Show(ex.Message, strErrorText, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Function

    ''' <summary>
    ''' Same as EindrehenAufFlächeUmOrientAchseMitWinkel except for the argument order of the angle
    ''' computation; the inserted commands and their fields are identical.
    ''' </summary>
    Public Function EindrehenAufLochSollrichtungUmOrientAchseMitWinkel(ByRef cmd As PCDLRN.Command) As String
        EindrehenAufLochSollrichtungUmOrientAchseMitWinkel = String.Empty

        Try

            If cmd Is Nothing Then Return String.Empty
            Dim cmds As Commands
            cmds = cmd.Parent
            cmds.InsertionPointAfter(cmd)

            Me.CurrentAlignment = cmds.CurrentAlignment.AlignmentCommand
            Dim pUNominalDMIS As Point = CSVFeature.Point.ToLocalCoordinates(CSVFeature.AlignmentMatrix.NominalFeatureKS)
            Dim m_vUNormLochrichtung As Vektor3 = CSVFeature.Vector.ToLocalCoordinates(cmd)
            Dim m_vPlaneVektor As Vektor3 = CSVFeature.PlaneVector.ToLocalCoordinates(cmd)
            Dim m_vOrientVectorCAD As Vektor3 = CSVFeature.OrientVector.ToLocalCoordinates(cmd)

            Dim m_PlaneCAD As New Plane(pUNominalDMIS, m_vOrientVectorCAD)
            ' In the angle computation that follows, the projected vector is the second argument
            ' and the hole vector the third, the reverse of the preceding method, so the offset
            ' written below can differ.
            Dim m_vUNormLochrichtungInPlaneCAD As Vektor3 = m_vPlaneVektor.ProjectIntoPlane(m_PlaneCAD)

            'Winkel zwischen dem Nominalen Orientvektor und dem Loch in der Fläche
            Dim GWinkelToNomFeatureVector As Double = Common.Math.Winkel.GetWinkelToVector(m_vOrientVectorCAD, m_vUNormLochrichtungInPlaneCAD, m_vUNormLochrichtung)

            Dim GithMoveAxis As ENUM_AXIS_TYPE = m_vUNormLochrichtung.GetPCDRotateAxisForVW
            Dim GithMoveAxisRotaxis As ENUM_AXIS_TYPE = m_vOrientVectorCAD.GetPCDRotateAxisForVW

            Dim strIDCurrentAlignment As String = cmds.CurrentAlignment.ID


            Dim strID_Linie_Belrolio As String = cmd.ID

            'Ausrichtung 
            '------------
            Dim strID_Ausrichtung As String = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)

            cmd = cmds.Add(OBTYPE.START_ALIGN, True)
            Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked = True

            cmd.PutText(strID_Ausrichtung, ENUM_FIELD_TYPES.fidID, 0)
            Dim v_strLevCamera As Variable
            v_strLevCamera = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
            cmd.PutText(v_strLevCamera.StringValue, ENUM_FIELD_TYPES.fidAlignCntrString, 1)
            cmd.PutText(strIDCurrentAlignment, ENUM_FIELD_TYPES.fidAlignCntrString, 2)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.fidAlignPlaneString, 0)
            cmd.SetToggleString(2, ENUM_FIELD_TYPES.fidAlignPlaneString, 0)

            'Return this Command for ReDraw Identification
            Dim uiDStartAlignment As Common.PCDWrapper.ClsUID
            uiDStartAlignment = New Common.PCDWrapper.ClsUID(cmd)


            'Rotate Lochrichtung un Winkel
            '-----------------------------
            cmd = cmds.Add(OBTYPE.ROTATE_OFFSET_ALIGN, True)
            Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)

            Dim cmdRotateOffset As AlignCmnd = cmd.AlignmentCommand
            Dim cmdCurrentAlignment As AlignCmnd = cmd.AlignmentCommand


            ' The rotation is about the CAD orient axis alone, the same single toggle as in the
            ' preceding method.
            cmd.SetToggleString(1 + GithMoveAxisRotaxis, ENUM_FIELD_TYPES.fidRotateAxisString, 0)
            ' The angle computed above becomes the rotation offset of the new step without further
            ' conversion.
            cmdCurrentAlignment.Offset = GWinkelToNomFeatureVector


            'Ausrichtung beenden
            '------------------
            cmd = cmds.Add(OBTYPE.END_ALIGN, True)
            Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked = True

            'Redraw Ausrichtung
            '------------------
            EindrehenAufLochSollrichtungUmOrientAchseMitWinkel = Me.RedrawStartAlignment(uiDStartAlignment, cmd)

            ' Returns the start alignment ID from RedrawStartAlignment.
            Return EindrehenAufLochSollrichtungUmOrientAchseMitWinkel

        Catch ex As Exception
            Dim strErrorText As String = String.Format("{0} - {1}", NameOf(oWriteAlignmentCommandsForVW), "EindrehenAufLochSollrichtungUmOrientAchseMitWinkel")
            MessageBox.Show(ex.Message, strErrorText, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Function

    ''' <summary>
    ''' Builds a line from the MathAttibutesMTA CAD center along the plane orient vector, checks
    ''' that the active alignment has a level step, and adds a two-axis ROTATE_ALIGN that references
    ''' the line.
    ''' </summary>
    Public Function EindrehenAufSollrichtungDerFlächeNebenachse(ByRef cmd As PCDLRN.Command) As String
        EindrehenAufSollrichtungDerFlächeNebenachse = String.Empty

        Try
            If cmd Is Nothing Then Return String.Empty

            Dim cmds As Commands
            cmds = cmd.Parent
            cmds.InsertionPointAfter(cmd)

            Me.CurrentAlignment = cmds.CurrentAlignment.AlignmentCommand
            ' Unlike the other line builders, the center point is the CAD feature center converted
            ' relative to cmd, not the feature point converted with the nominal alignment matrix.
            Dim m_CenterPoint As Point = CSVFeature.MathAttibutesMTA.FeatureCenterCAD.ToLocalCoordinates(cmd)
            Dim m_CenterVector As Vektor3 = CSVFeature.MathAttibutesMTA.FeatureVektorCAD.ToLocalCoordinates(cmd)
            Dim m_OrientVector As Vektor3 = CSVFeature.MathAttibutesMTA.FeatureOrientVektorCAD.ToLocalCoordinates(cmd)
            ' The plane orient vector is used only as the line direction; the feature and orient
            ' vectors only select the rotate axes.
            Dim m_PlaneVector As Vektor3 = CSVFeature.MathAttibutesMTA.PlaneOrientVektorCAD.ToLocalCoordinates(cmd)
            ' The axis to rotate about is taken from the converted CAD feature vector. The axis to
            ' rotate, on the next line, uses the converted orient vector.
            Dim GithMoveAxisRotaxis As ENUM_AXIS_TYPE = m_CenterVector.GetPCDRotateAxisForVW
            Dim GithMoveAxis As ENUM_AXIS_TYPE = m_OrientVector.GetPCDRotateAxisForVW

            'Sollrichtung
            '-----------------
            cmd = cmds.Add(OBTYPE.CONST_ALN_LINE, True)
            Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.LINE)
            cmd.Marked = True

            With cmd.FeatureCommand
                .PutData(m_CenterPoint.ToPCDPointData, FDATA_TYPES.ftypNominal, FDATA_DATASET.sensNoSensor, FDATA_COORDSYS.coordsysMeasurement, Me.CurrentAlignment.ID)
                ' The plane orient vector becomes the line direction.
                .PutData(m_PlaneVector.ToPCDPointData, FDATA_TYPES.ftypMo1, FDATA_DATASET.sensNoSensor, FDATA_COORDSYS.coordsysMeasurement, Me.CurrentAlignment.ID)
                .Evaluate(EVALUATION_TYPES.evtypAlignment)
            End With

            With cmd
                .SetToggleString(3, ENUM_FIELD_TYPES.fidRot_Custom, 0)
                .SetToggleString(1, ENUM_FIELD_TYPES.fidAngle_Custom, 0)
                .SetToggleString(1, ENUM_FIELD_TYPES.fidMoveAlgorithm, 0)
                .Compute()
                .ReDraw()
            End With
            Dim strID_Linie_Belrolio As String = cmd.ID


            'LevelAlignCmd suchen
            '--------------------
            Dim cmdCursor As PCDLRN.Command = cmds.CurrentAlignment
            ' As in the Nebenachse hole variant, the found level command only guards the method; a
            ' missing LEVEL_ALIGN aborts after the line has been inserted.
            Dim LevelAlignCmd As PCDLRN.AlignCmnd
            Dim strLevelAlignmentID As String = cmdCursor.ID

            ' Scans from the active alignment to the first END_ALIGN or to the end of the list,
            ' keeping the last LEVEL_ALIGN seen.
            Do
                If Not cmdCursor.Next() Then Exit Do
                Select Case cmdCursor.Type
                    Case OBTYPE.LEVEL_ALIGN
                        LevelAlignCmd = cmdCursor.AlignmentCommand
                    Case OBTYPE.END_ALIGN
                        Exit Do
                End Select
            Loop

            If LevelAlignCmd Is Nothing Then Throw New Exception("LevelAlignCmd is nothing")


            'Ausrichtung
            '-----------
            Dim strID_Ausrichtung As String = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)

            cmd = cmds.Add(OBTYPE.START_ALIGN, True)
            Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked = True

            cmd.PutText(strID_Ausrichtung, ENUM_FIELD_TYPES.fidID, 0)
            Dim v_strLevCamera As Variable
            v_strLevCamera = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
            cmd.PutText(v_strLevCamera.StringValue, ENUM_FIELD_TYPES.fidAlignCntrString, 1)
            ' Entry 2 is the active alignment ID saved before the scan moved the cursor.
            cmd.PutText(strLevelAlignmentID, ENUM_FIELD_TYPES.fidAlignCntrString, 2)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.fidAlignPlaneString, 0)
            cmd.SetToggleString(2, ENUM_FIELD_TYPES.fidAlignPlaneString, 0)

            'Return this Command for ReDraw Identification
            Dim uiDStartAlignment As Common.PCDWrapper.ClsUID
            uiDStartAlignment = New Common.PCDWrapper.ClsUID(cmd)


            'Rotate Lochrichtung
            '-------------------
            cmd = cmds.Add(OBTYPE.ROTATE_ALIGN, True)
            Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked = True

            ' Entry 1 gets the orient vector axis and entry 2 the feature vector axis, the reverse
            ' of the pairing in EindrehenAufSollLochrichtungNebenachse.
            cmd.SetToggleString(1 + GithMoveAxis, ENUM_FIELD_TYPES.fidRotateAxisString, 1)
            cmd.SetToggleString(1 + GithMoveAxisRotaxis, ENUM_FIELD_TYPES.fidRotateAxisString, 2)


            cmd.PutText(strID_Linie_Belrolio, ENUM_FIELD_TYPES.fidAlignCntrString, 0)

            'Ausrichtung beenden
            '------------------
            cmd = cmds.Add(OBTYPE.END_ALIGN, True)
            Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked = True

            'Redraw Ausrichtung
            '-------------------
            EindrehenAufSollrichtungDerFlächeNebenachse = Me.RedrawStartAlignment(uiDStartAlignment, cmd)

            Return EindrehenAufSollrichtungDerFlächeNebenachse

        Catch ex As Exception
            Dim strErrorText As String = String.Format("{0} - {1}", NameOf(oWriteAlignmentCommandsForVW), "EindrehenAufSollrichtungDerFlächeNebenachse")
            MessageBox.Show(ex.Message, strErrorText, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Function

    ''' <summary>
    ''' Builds an alignment that levels onto a measured plane stored under "Istebene1", translates
    ''' along the chosen axis onto that plane, and adds a nominal offset if one is needed; returns
    ''' the start alignment ID.
    ''' </summary>
    Public Function EindrehenAufIstebene1(ByRef cmd As PCDLRN.Command) As String
        EindrehenAufIstebene1 = String.Empty
        Try

            ' The setting expression below is evaluated on cmd, so the input command must exist
            ' before any other work.
            If cmd Is Nothing Then Return String.Empty

            Dim cmds As Commands
            cmds = cmd.Parent
            cmds.InsertionPointAfter(cmd)

            ' The active alignment supplies both the coordinate system for reading the plane
            ' vector and reference entry 2 of the new START_ALIGN.
            Me.CurrentAlignment = cmds.CurrentAlignment.AlignmentCommand
            ' An empty PointData object is created to receive the plane's ftypMo1 vector from
            ' GetData below.
            Dim m_PointData As PointData = TryCast(CreateObject("PCDLRN.PointData"), PointData)
            Dim m_vOrientVector As New Vektor3

            Dim strLevelAlignID As String

            'Istebene Datum A erzeugen
            If CSVFeature.GemesseneElementeDictionary.ContainsKey("Istebene1") = True Then

                ' The measured plane is located through its stored UID, so it can sit anywhere in
                ' the program.
                Dim uiDPLevel As Common.PCDWrapper.ClsUID = CSVFeature.GemesseneElementeDictionary.Item("Istebene1")
                Dim cmdPLevel As PCDLRN.Command = cmds.FindByUniqueID(uiDPLevel.Hi, uiDPLevel.Lo)
                ' The plane's ftypMo1 vector is read in the current alignment and becomes the
                ' vector that decides the level axis.
                cmdPLevel.FeatureCommand.GetData(m_PointData, FDATA_TYPES.ftypMo1, FDATA_DATASET.sensNoSensor, FDATA_COORDSYS.coordsysMeasurement, Me.CurrentAlignment.ID)
                m_vOrientVector = New Vektor3(m_PointData)
                strLevelAlignID = cmdPLevel.ID
            Else
                ' Without a measured "Istebene1" entry nothing is inserted; the exception is shown
                ' and the result stays empty.
                Throw New Exception("Istebene1 not found")
            End If


            ' The level axis is derived from the measured plane vector, not from nominal data.
            Dim ENUM_LEVEL_ACHSE As ENUM_AXIS_TYPE = m_vOrientVector.GetPCDLevelAxisForVW(False)

            'Nebenachse bestimmen
            '------------
            Dim vStrLevCamera As Variable = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
            ' Both reference strings are fixed now, before any insert, so entry 2 names the
            ' alignment active at the insertion point.
            Dim strArrayAlignmentID() As String = {vStrLevCamera.StringValue, Me.CurrentAlignment.ID}


            'Neue Ausrichtung einfügen
            '-------------------------
            Dim strID_Ausrichtung As String = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)

            ' START_ALIGN and END_ALIGN are added back to back first; the level and translate
            ' steps are filled in behind the start command afterwards.
            cmd = cmds.Add(OBTYPE.START_ALIGN, True)
            Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked = True
            ' This UID is used twice: to return to the start command for filling its fields, and
            ' for both redraw calls.
            Dim uiDStartAlignment As New Common.PCDWrapper.ClsUID(cmd)

            'Redraw Alignment
            '----------------
            cmd = cmds.Add(OBTYPE.END_ALIGN, True)
            ' The END_ALIGN is added without an arm assignment; its UID is kept so cmd can be
            ' pointed at it once the method finishes.
            cmd.Marked = True
            Dim uiDRedraw As New Common.PCDWrapper.ClsUID(cmd)

            'Zurück zum Anfang der Ausrichtung
            '------------------------------
            cmd = uiDStartAlignment.FindCommandAndPositionCursorBehindIt

            'nominaler Lochmittelpunkt für das ID-Feld
            cmd.PutText(strID_Ausrichtung, ENUM_FIELD_TYPES.fidID, 0)
            ' The start command, fetched again by UID, now receives its ID, the two reference
            ' strings and plane toggles 1 and 2.
            cmd.PutText(strArrayAlignmentID(0), ENUM_FIELD_TYPES.fidAlignCntrString, 1)
            cmd.PutText(strArrayAlignmentID(1), ENUM_FIELD_TYPES.fidAlignCntrString, 2)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.fidAlignPlaneString, 0)
            cmd.SetToggleString(2, ENUM_FIELD_TYPES.fidAlignPlaneString, 0)

            ' The level step is inserted behind the start command and uses the axis from the
            ' measured plane vector; its toggle position is the enum value plus one.
            cmd = cmds.Add(OBTYPE.LEVEL_ALIGN, True)
            Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked = True

            'Das Element "RotateAcuisList" wird zugewiesen
            cmd.SetToggleString(1 + ENUM_LEVEL_ACHSE, ENUM_FIELD_TYPES.fidRotateAxisString, 0)
            ' Reference field 0 of the level step is the measured plane.
            cmd.PutText(strLevelAlignID, ENUM_FIELD_TYPES.fidAlignCntrString, 0)

            'Unconstrained Translation aus Mathwerten
            '---------------------
            cmd = cmds.Add(OBTYPE.TRANS_ALIGN, True)
            ' The translate step references the same measured plane, so the origin along the
            ' chosen axis is placed on it.
            Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked = True

            ' Translate toggles by axis group: X maps to toggle 2, Y to 3 and Z to 1; the offset
            ' step further down uses the same mapping.
            Select Case m_FeaturePCDLevelAxis
                Case ENUM_AXIS_TYPE.axXp1, ENUM_AXIS_TYPE.axXp2
                    cmd.SetToggleString(2, ENUM_FIELD_TYPES.fidRotateAxisString, 0)
                Case ENUM_AXIS_TYPE.axYp1, ENUM_AXIS_TYPE.axYp2
                    cmd.SetToggleString(3, ENUM_FIELD_TYPES.fidRotateAxisString, 0)
                Case ENUM_AXIS_TYPE.axZp1, ENUM_AXIS_TYPE.axZp2
                    cmd.SetToggleString(1, ENUM_FIELD_TYPES.fidRotateAxisString, 0)
            End Select
            ' The plane again serves as reference field 0, this time for the translation.
            cmd.PutText(strLevelAlignID, ENUM_FIELD_TYPES.fidAlignCntrString, 0)

            'Redraw Ausrichtung
            '------------
            Me.RedrawStartAlignment(uiDStartAlignment, cmd)

            ' The first RedrawStartAlignment has already moved the insertion point behind the
            ' TRANS_ALIGN, so any offset step below follows it directly.
            Dim pUNominalDMIS As Point = CSVFeature.MathAttibutesMTA.FeatureCenterCAD.ToLocalCoordinates(cmd)
            ' Only the coordinate on the selected axis is checked; the other two coordinates of
            ' the CAD center do not matter here.
            Select Case m_FeaturePCDLevelAxis
                Case ENUM_AXIS_TYPE.axXp1, ENUM_AXIS_TYPE.axXp2
                    ' An offset is only added above 0.001 in magnitude: X = 0.0008 adds nothing,
                    ' while X = 150.25 adds an offset with the text "150.2500000000", unnegated in
                    ' this method.
                    If System.Math.Abs(pUNominalDMIS.X) > 0.001 Then


                        cmd = cmds.Add(OBTYPE.TRANS_OFFSET_ALIGN, True)
                        Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                        cmd.Marked = True
                        cmd.SetToggleString(2, ENUM_FIELD_TYPES.fidRotateAxisString, 0)
                        cmd.ReDraw()
                        ' The distance is written as text with ten decimals after the axis toggle
                        ' has been redrawn.
                        cmd.PutText(pUNominalDMIS.X.ToString("F10"), ENUM_FIELD_TYPES.fidDistance_Custom, 0)
                    End If
                Case ENUM_AXIS_TYPE.axYp1, ENUM_AXIS_TYPE.axYp2
                    If System.Math.Abs(pUNominalDMIS.Y) > 0.001 Then


                        cmd = cmds.Add(OBTYPE.TRANS_OFFSET_ALIGN, True)
                        Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                        cmd.Marked = True
                        cmd.SetToggleString(3, ENUM_FIELD_TYPES.fidRotateAxisString, 0)
                        cmd.ReDraw()
                        cmd.PutText(pUNominalDMIS.Y.ToString("F10"), ENUM_FIELD_TYPES.fidDistance_Custom, 0)
                    End If
                Case ENUM_AXIS_TYPE.axZp1, ENUM_AXIS_TYPE.axZp2
                    If System.Math.Abs(pUNominalDMIS.Z) > 0.001 Then


                        cmd = cmds.Add(OBTYPE.TRANS_OFFSET_ALIGN, True)
                        Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                        cmd.Marked = True
                        cmd.SetToggleString(1, ENUM_FIELD_TYPES.fidRotateAxisString, 0)
                        cmd.ReDraw()
                        cmd.PutText(pUNominalDMIS.Z.ToString("F10"), ENUM_FIELD_TYPES.fidDistance_Custom, 0)
                    End If
            End Select

            'Redraw Ausrichtung
            '------------
            EindrehenAufIstebene1 = Me.RedrawStartAlignment(uiDStartAlignment, cmd)

            'Redraw this Command 
            '--------------
            'Not necessary. This was done in RedrawStartAlignment

            'Reposition Cursor to StartAlignment for DriveAlignments
            '--------------------------------------------------------
            cmd = uiDRedraw.FindCommandAndPositionCursorBehindIt

            ' The result was assigned by the second RedrawStartAlignment call, which ran after all
            ' offset steps had been added.
            Exit Function

        Catch ex As Exception
            Dim strErrorText As String = String.Format("{0} - {1}", NameOf(oWriteAlignmentCommandsForVW), "EindrehenAufIstebene1")
            MessageBox.Show(ex.Message, strErrorText, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Function

    ''' <summary>
    ''' Builds an alignment that translates X, Y and Z onto a stored read point and then shifts back
    ''' by the feature center per axis; returns the start alignment ID.
    ''' </summary>
    Public Function AusrichtungÜberDenManuellenReadPoint(ByRef cmd As PCDLRN.Command) As String
        AusrichtungÜberDenManuellenReadPoint = String.Empty
        Try

            ' The read point check comes before the insertion point is set, so a missing
            ' "Lesepunkt" entry leaves the program unchanged.
            If cmd Is Nothing Then Return String.Empty

            'Wenn kein Lesepunkt vorhanden ist, muss die Schleife verlassen werden.
            If Not CSVFeature.GemesseneElementeDictionary.ContainsKey("Lesepunkt") Then Throw New Exception("Lesepunkt not found")

            ' Commands in this method are added without arm assignment.
            Dim cmds As Commands
            cmds = cmd.Parent
            cmds.InsertionPointAfter(cmd)

            Me.CurrentAlignment = cmds.CurrentAlignment.AlignmentCommand

            'Lesepunkt anfahren
            '------------------
            Dim uiDReadPoint As Common.PCDWrapper.ClsUID = CSVFeature.GemesseneElementeDictionary.Item("Lesepunkt")
            ' The read point is located by its stored UID; the explicit check afterwards gives a
            ' clear message when it is no longer in the program.
            Dim cmdReadPoint As PCDLRN.Command = cmds.FindByUniqueID(uiDReadPoint.Hi, uiDReadPoint.Lo)
            If cmdReadPoint Is Nothing Then Throw New Exception("cmdReadPoint Is Nothing")

            ' The flip-dependent feature center provides the offsets; each coordinate is applied
            ' negated on its own axis.
            Dim pUPointOffsetDMIS As Point = CSVFeature.GetFeatureCenterFlipDependent.ToLocalCoordinates(cmd)


            'Neue Ausrichtung einfügen
            '-------------------------
            Dim strID_Ausrichtung As String = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)

            ' START_ALIGN gets its ID, the GETSETTING string, the current alignment ID and plane
            ' toggles 1 and 2.
            cmd = cmds.Add(OBTYPE.START_ALIGN, True)
            cmd.Marked = True

            cmd.PutText(strID_Ausrichtung, ENUM_FIELD_TYPES.fidID, 0)
            Dim v_strLevCamera As Variable
            v_strLevCamera = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
            cmd.PutText(v_strLevCamera.StringValue, ENUM_FIELD_TYPES.fidAlignCntrString, 1)
            ' cmds.CurrentAlignment is read here, after the START_ALIGN was added, unlike the
            ' other methods, which read it before inserting.
            cmd.PutText(cmds.CurrentAlignment.ID, ENUM_FIELD_TYPES.fidAlignCntrString, 2)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.fidAlignPlaneString, 0)
            cmd.SetToggleString(2, ENUM_FIELD_TYPES.fidAlignPlaneString, 0)

            ' Kept for RedrawStartAlignment, which finds the start command again after the
            ' translation steps are added.
            Dim uiStartAlignment As New Common.PCDWrapper.ClsUID(cmd)

            'X
            cmd = cmds.Add(OBTYPE.TRANS_ALIGN, True)
            ' Each axis gets a TRANS_ALIGN onto the read point, optionally followed by its offset
            ' step; the toggles 2, 3 and 1 select X, Y and Z.
            cmd.Marked = True
            cmd.SetToggleString(2, ENUM_FIELD_TYPES.fidRotateAxisString, 0)
            cmd.PutText(cmdReadPoint.ID, ENUM_FIELD_TYPES.fidAlignCntrString, 0)

            ' Example: a center of (25.0, 0.0004, -3.2) adds an X offset of "-25.0000000000", no Y
            ' offset, and a Z offset of "3.2000000000".
            If System.Math.Abs(pUPointOffsetDMIS.X) > 0.001 Then
                cmd = cmds.Add(OBTYPE.TRANS_OFFSET_ALIGN, True)
                cmd.Marked = True
                cmd.SetToggleString(2, ENUM_FIELD_TYPES.fidRotateAxisString, 0)
                cmd.ReDraw()
                ' The coordinate is negated before formatting with ten decimals, so the origin
                ' moves from the read point back to the feature center.
                cmd.PutText((-pUPointOffsetDMIS.X).ToString("F10"), ENUM_FIELD_TYPES.fidDistance_Custom, 0)
            End If

            'Y
            cmd = cmds.Add(OBTYPE.TRANS_ALIGN, True)
            cmd.Marked = True
            cmd.SetToggleString(3, ENUM_FIELD_TYPES.fidRotateAxisString, 0)
            cmd.PutText(cmdReadPoint.ID, ENUM_FIELD_TYPES.fidAlignCntrString, 0)


            ' Same 0.001 threshold as X; values at or below it produce no offset command.
            If System.Math.Abs(pUPointOffsetDMIS.Y) > 0.001 Then

                cmd = cmds.Add(OBTYPE.TRANS_OFFSET_ALIGN, True)
                cmd.Marked = True
                cmd.SetToggleString(3, ENUM_FIELD_TYPES.fidRotateAxisString, 0)
                cmd.ReDraw()
                cmd.PutText((-pUPointOffsetDMIS.Y).ToString("F10"), ENUM_FIELD_TYPES.fidDistance_Custom, 0)
            End If

            'Z
            cmd = cmds.Add(OBTYPE.TRANS_ALIGN, True)
            cmd.Marked = True
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.fidRotateAxisString, 0)
            cmd.PutText(cmdReadPoint.ID, ENUM_FIELD_TYPES.fidAlignCntrString, 0)

            ' Z uses toggle 1, matching the Z case in EindrehenAufIstebene1.
            If System.Math.Abs(pUPointOffsetDMIS.Z) > 0.001 Then

                cmd = cmds.Add(OBTYPE.TRANS_OFFSET_ALIGN, True)
                cmd.Marked = True
                cmd.SetToggleString(1, ENUM_FIELD_TYPES.fidRotateAxisString, 0)
                cmd.ReDraw()
                cmd.PutText((-pUPointOffsetDMIS.Z).ToString("F10"), ENUM_FIELD_TYPES.fidDistance_Custom, 0)
            End If

            'Ausrichtung beenden
            '-----------------
            cmd = cmds.Add(OBTYPE.END_ALIGN, True)
            cmd.Marked = True


            ' The END_ALIGN just added is saved inside RedrawStartAlignment, so the insertion
            ' point ends behind the finished block.
            AusrichtungÜberDenManuellenReadPoint = RedrawStartAlignment(uiStartAlignment, cmd)

            Return AusrichtungÜberDenManuellenReadPoint

        Catch ex As Exception
            Dim strErrorText As String = String.Format("{0} - {1}", NameOf(oWriteAlignmentCommandsForVW), "AusrichtungÜberDenManuellenReadPoint")
            MessageBox.Show(ex.Message, strErrorText, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Function

    ''' <summary>
    ''' Reads the nominal center of the measured search circle "KreisSuchlauf1" and passes it, with
    ''' the unflipped feature vector, to the shared VW_HIT translation writer in circle mode; always
    ''' returns String.Empty.
    ''' </summary>
    Public Function AusrichtungMeasCircleSuchlauf1(ByRef cmd As PCDLRN.Command) As String
        AusrichtungMeasCircleSuchlauf1 = String.Empty

        Try
            If cmd Is Nothing Then Return String.Empty


            Dim cmds As Commands
            cmds = cmd.Parent
            cmds.InsertionPointAfter(cmd)

            ' CurrentAlignment is refreshed here like in the other methods, although the data read
            ' below uses cmds.CurrentAlignment directly.
            CurrentAlignment = cmds.CurrentAlignment.AlignmentCommand

            Dim ID_MeasCircle As Common.PCDWrapper.ClsUID = Me.CSVFeature.GemesseneElementeDictionary.Item("KreisSuchlauf1")
            ' The circle command is found by its stored UID; if it is missing, the method stops
            ' with a message before anything is inserted.
            Dim cmdMeasCircleSuchlauf1 As PCDLRN.Command = cmds.FindByUniqueID(ID_MeasCircle.Hi, ID_MeasCircle.Lo)
            If cmdMeasCircleSuchlauf1 Is Nothing Then Throw New Exception("cmdKreisSuchlauf1 Is Nothing")

            Dim featCenterWithCircleDOF As PCDLRN.FeatCmd = cmdMeasCircleSuchlauf1.FeatureCommand
            ' The PointData is seeded from the circle command's own point, then overwritten by
            ' GetData with the nominal probe data set in the current alignment.
            Dim pDataPoint As PCDLRN.PointData = New Point(cmdMeasCircleSuchlauf1).ToPCDPointData
            featCenterWithCircleDOF.GetData(pDataPoint, PCDLRN.FDATA_TYPES.ftypNominal, PCDLRN.FDATA_DATASET.sensProbe, PCDLRN.FDATA_COORDSYS.coordsysMeasurement, cmds.CurrentAlignment.ID)
            Dim ptActualCenterCircleSuchlauf1 As New Point(pDataPoint)

            ' The unflipped feature vector goes into the hit object as its direction.
            Dim vUOrientCAD As Vektor3 = CSVFeature.UnflippedVector.ToLocalCoordinates(cmd)
            Dim eLochorientationsachse As ENUM_AXIS_TYPE = vUOrientCAD.GetPCDLevelAxisForVW(False)

            ' The hit bundles the circle center, the direction and the circle ID, which is
            ' everything the shared writer receives besides the feature.
            Dim VWHit As New ProcessINSFile.VWLochmessung.clsVWHit(ptActualCenterCircleSuchlauf1, vUOrientCAD, cmdMeasCircleSuchlauf1.ID)
            ' cmd is passed ByRef, so the writer can change which command cmd refers to before the
            ' insertion point is set below.
            Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, CSVFeature, VWHit, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.CIRCLE_MODE)
            ' The insertion point is placed after cmd as it stands after the writer returned, so
            ' later inserts follow what it wrote.
            cmds.InsertionPointAfter(cmd)

            ' No result is assigned, so the return value is String.Empty on success as well as on
            ' failure.
            Exit Function

        Catch ex As Exception
            Dim strErrorText As String = String.Format("{0} - {1}", NameOf(oWriteAlignmentCommandsForVW), "AusrichtungMeasCircleSuchlauf1")
            MessageBox.Show(ex.Message, strErrorText, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Function

    ''' <summary>
    ''' Passes a caller-supplied hit to the shared VW_HIT translation writer in point mode,
    ''' inserting behind cmd; always returns String.Empty.
    ''' </summary>
    Public Function AusrichtungTransOffsetAufVWHIT(ByRef cmd As PCDLRN.Command, ByVal VWHit As Common.ProcessINSFile.VWLochmessung.clsVWHit) As String
        AusrichtungTransOffsetAufVWHIT = String.Empty
        ' The error title is built before the Try, so it is available in the Catch without further
        ' work.
        Dim strErrorText As String = String.Format("{0} - {1}", NameOf(oWriteAlignmentCommandsForVW), "AusrichtungTransOffsetAufVWHIT")
        Try
            If cmd Is Nothing Then Return String.Empty
            Dim cmds As Commands
            cmds = cmd.Parent
            cmds.InsertionPointAfter(cmd)

            ' The insertion point is set only before this call; where it ends afterwards depends
            ' on the writer.
            Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, CSVFeature, VWHit, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.POINT_MODE)

        Catch ex As Exception
            MessageBox.Show(ex.Message, strErrorText, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Function

    ''' <summary>
    ''' Redraws the START_ALIGN named by the UID, re-applies its plane toggles, returns its ID, and
    ''' moves the insertion point behind the command passed in as cmd; cmd comes back pointing at
    ''' that command.
    ''' </summary>
    Private Function RedrawStartAlignment(ByRef uiDStartAlignment As Common.PCDWrapper.ClsUID, ByRef cmd As PCDLRN.Command) As String
        RedrawStartAlignment = String.Empty

        Try

            Dim cmds As Commands

            ' The parent list must be taken before cmd is reassigned, since both lookups below go
            ' through it.
            cmds = cmd.Parent

            'ReDraw

            Dim uiDNachDemRedraw As New Common.PCDWrapper.ClsUID(cmd)

            ' The start command is found by UID, because the command objects captured earlier may
            ' not reflect the commands inserted since.
            cmd = cmds.FindByUniqueID(uiDStartAlignment.Hi, uiDStartAlignment.Lo)
            cmd.ReDraw()
            ' The ID is assigned before the toggles are set, so it is returned even if a later
            ' step in this helper throws.
            RedrawStartAlignment = cmd.ID

            ' Plane toggles 1 and 2 are written again after the redraw, the same values each
            ' caller set on the start command.
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.fidAlignPlaneString, 0)
            cmd.SetToggleString(2, ENUM_FIELD_TYPES.fidAlignPlaneString, 0)

            ' cmd is pointed back at the command it held on entry, which callers see through
            ' ByRef.
            cmd = cmds.FindByUniqueID(uiDNachDemRedraw.Hi, uiDNachDemRedraw.Lo)
            ' Moves the insertion point behind that command, so the caller's next Add continues
            ' after it, for example after the END_ALIGN.
            cmds.InsertionPointAfter(cmd)
        Catch ex As Exception
            Dim strErrorText As String = String.Format("{0} - {1}", NameOf(oWriteAlignmentCommandsForVW), "RedrawStartAlignment")
            MessageBox.Show(ex.Message, strErrorText, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Function


End Class
End Namespace
