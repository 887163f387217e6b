' Writes generated commands into a part program through the PCDLRN command collection. For an
' operation it writes derived constructions: distances, symmetry midpoints, construction planes,
' projections and cuts. For a measured feature it writes start and end labels around it and places
' point-to-point avoidance moves relative to those labels. The cmd argument is passed ByRef and
' acts as the insertion cursor: each routine moves the insertion point and may reassign cmd, so
' the caller keeps writing in the right place. When labels are enabled, Write_AvoidanceMove finds
' its position by the "_S", "_SK", "_EK" and "_E" labels that Create_TheStructuredStartLabels
' writes. Each routine catches its own exceptions and shows them in a message box instead of
' passing them on.
Imports System.Collections.Generic
Imports Common.Math
Imports System.Runtime.InteropServices
Imports Common.CommonEnumerations
Imports Common.EllaVel
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.ProcessThePPCommands.ProcessThePPCommands
Imports Common.WriteToPCD.WriteFeaturesToPP.ClsCommonFunctions
Imports Common.WriteToPCD.WriteFeaturesToPP.ClsWriteConstFeature
Imports Common.WriteToPCD.WriteFeaturesToPP.ClsWritePCDAutoFeature
Imports Common.WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP


Namespace WriteFeaturesToPP
Partial Public Class ClsWriteFeaturesToPP

    ''' <summary>
    ''' Schreibe je eine Verschneidung V_A und V_B des Blechteiles
    ''' </summary>
    Public Shared Sub Schreibe_VA_VB_VC(ByRef cmd As PCDLRN.Command, ByVal curOPR As CSV_OPR)
        ' Chooses what to write from curOPR.OperationType. An operation type not listed below
        ' writes nothing.
        Try
            Dim curCSVFeature As ClsCSVFeature = curOPR.CSVFeature
            ' A missing CSV feature raises here, is caught below and reported, and nothing is
            ' written for this operation.
            If (curCSVFeature Is Nothing) Then Throw New Exception("Can find CSV feature: '" & curOPR.Name & "'")

            Select Case curOPR.OperationType
                Case "DIST"
                    ' An operation already present in the part program is skipped, so its distance
                    ' features are not written twice.
                    If (curOPR.IsAlreadyPresentInPP = True) Then Exit Select

                    Schreibe_AlleVierAbstandMerkmale(cmd, curOPR, curCSVFeature, False)

                Case "SYM"
                    ' The midpoint construction takes its nominal point and direction from the
                    ' operation's own CSV feature.
                    Dim p As New Math.WAI.Point(curCSVFeature.X, curCSVFeature.Y, curCSVFeature.Z)
                    Dim v As New Math.WAI.Vektor3(CType(curCSVFeature.I, Double), curCSVFeature.J, curCSVFeature.K)
                    Dim ID_FEAT1_Symmetrie As String = curOPR.Features(0)
                    Dim ID_FEAT2_Symmetrie As String = curOPR.Features(1)

                    Dim mF1 As ClsCSVFeature = curOPR.FeatureInExecutionOrder(0)
                    Dim mF2 As ClsCSVFeature = curOPR.FeatureInExecutionOrder(1)
                    ' The two input names are resolved against the part program in execution
                    ' order, so the construction references the IDs actually written there.
                    ID_FEAT1_Symmetrie = GiveMe.TheFeatureNameFormPartProgram(mF1, cmd.Parent)
                    ID_FEAT2_Symmetrie = GiveMe.TheFeatureNameFormPartProgram(mF2, cmd.Parent)


                    ClsSharedSchreibeFeature.CONST_MID_POINT(cmd, p, v, ID_FEAT1_Symmetrie, ID_FEAT2_Symmetrie, curCSVFeature.CSVFeatureName, curCSVFeature.ArmAssignment)
                    ' Each construction is followed by the quality criterion (dimension) of the
                    ' same CSV feature.
                    Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, curCSVFeature, Nothing, CType(2, PCDLRN.ENUM_DIM_OUTPUTTYPE), Nothing)

                Case "PLN"

                    'Ein Konstruktionsebene als Referenzmerkmal
                    '4.1.08 Unterschied zwischen PCD_C_PLN und C_PLN_GD/C_PLN_BF
                    Schreibe_CONST_BF_PLANE(cmd, curOPR, curCSVFeature.ArmAssignment)

                    'Max. ZustandsGrößen
                    Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, curCSVFeature, Nothing, CType(2, PCDLRN.ENUM_DIM_OUTPUTTYPE), Nothing)


                ' Both TELRILIN operation types are fully delegated.
                Case "TELRILIN_DIST_PT_PLN"
                    Schreibe_VB(cmd, curOPR)
                Case "TELRILIN_REF"
                    Schreibe_VE(cmd, curOPR)
                ' Projection and cut need two inputs in execution order: the first is the feature
                ' being processed and the second supplies the plane. Fewer than two raises and is
                ' reported by the handler below.
                Case "PROJ", "CUT"
                    Dim ID_FEAT1_PROJ As String
                    Dim mF1 As ClsCSVFeature = curOPR.FeatureInExecutionOrder(0)
                    Dim mF2 As ClsCSVFeature = curOPR.FeatureInExecutionOrder(1)
                    ' The IDs are read from the part program as they currently stand, not taken
                    ' from the CSV names.
                    ID_FEAT1_PROJ = mF1.Get_CurrentIDFromPartProgram(cmd.Parent)
                    Dim ID_PROJPLANE As String = mF2.Get_CurrentIDFromPartProgram(cmd.Parent)

                    Dim IDList As New List(Of String)
                    Dim vwFEAT As New ClsVWFeature
                    mF1.Clone()
                    ' The result is named on a clone, so the operation's own CSV feature keeps its
                    ' name.
                    Dim CSVFeature_Proj As ClsCSVFeature = TryCast(curOPR.CSVFeature.Clone(), ClsCSVFeature)

                    Select Case curOPR.OperationType
                        Case "CUT"
                            'test TFS nr. 93
                            Dim Help As String = "CLI_" & mF1.CSVFeatureName
                            ' A cut is built in two steps: a helper construction from the first
                            ' feature alone, named "CLI_" plus its name, then a second
                            ' construction from that helper and the plane. For example, a first
                            ' feature "L1" and an operation feature "C5" give the helper "CLI_L1"
                            ' and the result "IP_C5".
                            IDList.Add(ID_FEAT1_PROJ)
                            Schreibe_CONST_FEATURE(cmd, CType(545, PCDLRN.OBTYPE), IDList, curOPR.ArmAssignment, Help, curOPR.CSVFeature, New List(Of PutTextItem), False)

                            ' The list is cleared so the second construction receives only the
                            ' helper and the plane.
                            IDList.Clear()
                            IDList.Add(Help)
                            IDList.Add(ID_PROJPLANE)
                            CSVFeature_Proj.CSVFeatureName = "IP_" & CSVFeature_Proj.CSVFeatureName
                            ' The dimension below is written for the renamed clone, so it refers
                            ' to the "IP_" result and not to the operation's own name.
                            Schreibe_CONST_FEATURE(cmd, CType(516, PCDLRN.OBTYPE), IDList, curOPR.ArmAssignment, CSVFeature_Proj.CSVFeatureName, curOPR.CSVFeature, New List(Of PutTextItem), False)

                            Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, CSVFeature_Proj, vwFEAT, CType(2, PCDLRN.ENUM_DIM_OUTPUTTYPE), curOPR.Name)

                        Case "PROJ"
                            ' A cast plane is first written from the second feature. The "CPL_" ID
                            ' is then given to whatever command cmd refers to after that call, and
                            ' the same ID becomes the second projection input.
                            Schreibe_CONST_CAST_PLANE(cmd, mF2, mF2.ArmAssignment)

                            cmd.ID = "CPL_" & mF2.CSVFeatureName
                            IDList.Add(ID_FEAT1_PROJ)
                            IDList.Add(cmd.ID)
                            ' The projected result is named "PP_" plus the first feature's name,
                            ' for example "PP_L1". The clone gets the same name below so its
                            ' dimension matches the construction.
                            Schreibe_CONST_FEATURE(cmd, CType(512, PCDLRN.OBTYPE), IDList, curOPR.ArmAssignment, "PP_" & mF1.CSVFeatureName, curOPR.CSVFeature, New List(Of PutTextItem), False)

                            CSVFeature_Proj.CSVFeatureName = "PP_" & mF1.CSVFeatureName
                            Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, CSVFeature_Proj, vwFEAT, CType(2, PCDLRN.ENUM_DIM_OUTPUTTYPE), curOPR.Name)
                    End Select

                    ' After either branch, the dimension's start-location ID is set to the
                    ' operation name.
                    vwFEAT.ChangeManagerLocationDimensionCommand.DIMENSION_START_LOCATION.ID = curOPR.Name
            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Schreibe_VA_VB_VC", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Wenn die gesamte Aktion ins PP geschrieben wird, dann werden die
    ''' in der Variablen cp_sLabel stehenden kombinierten Startlabels erzeugt, wie z.B.
    ''' CylinderDistance12_s
    ''' CylinderDistance12_sk
    ''' </summary>
    Public Shared Sub Create_TheStructuredStartLabels(ByRef cmd As PCDLRN.Command, ByVal sLabel As String, ByVal IsWrittenAs As ClsWriteMode, ByRef Label_SK As oCmdUid, ByRef Label_E As oCmdUid, ByVal ArmAssignment As ENUM_ARMASSIGNMENT, ByVal IsMarkedForFlipVector As Boolean)
        ' Only features written as plain measured features get the label frame. Auto features and
        ' constructions return at once, and nothing is written while label writing is switched
        ' off.
        Try
            Select Case IsWrittenAs.IsWrittenAS
                Case ClsWriteMode.ENUM_WRITTEN_AS.PCDAutoFEATURE, ClsWriteMode.ENUM_WRITTEN_AS.PCDConstruction
                    Exit Sub
                Case Else
                    'nur im Fall ENUM_WRITTEN_AS.PCDFEATURE, kombinierte Startlabels erzeugen, dazu gehören auch SplineNurts
            End Select

            If (m_IsWriteLabels = False) Then Exit Sub

            Dim cmds As PCDLRN.Commands = cmd.Parent

            ' Die zusammengesetzte Marke erzeugen. für z.B.
            ' Zylinder_s
            ' Zylinder_sk
            '--------------------------------------------------
            Select Case IsWrittenAs.IsWrittenAS
                ' Labels are written in the order _S, _SK, optional _ISMEASUREDFLIPPED, _EK, _E.
                ' For a label "Cyl12" this gives Cyl12_S, Cyl12_SK, Cyl12_EK and Cyl12_E.
                Case ClsWriteMode.ENUM_WRITTEN_AS.PCDFeature

                    Schreibe_Sprungmarke(cmd, sLabel & "_S", ArmAssignment)
                    Schreibe_Sprungmarke(cmd, sLabel & "_SK", ArmAssignment)

                    If (IsMarkedForFlipVector = True) Then
                        Schreibe_Sprungmarke(cmd, sLabel & "_ISMEASUREDFLIPPED", ArmAssignment)
                    End If

                    ' Label_SK receives the unique ID of cmd as it stands once the start labels
                    ' are written. Label_E below does the same after the end labels. Both are
                    ' returned ByRef to the caller.
                    cmd.GetUniqueID(Label_SK.Hi, Label_SK.Lo)

                    Schreibe_Sprungmarke(cmd, sLabel & "_EK", ArmAssignment)
                    Schreibe_Sprungmarke(cmd, sLabel & "_E", ArmAssignment)

                    cmd.GetUniqueID(Label_E.Hi, Label_E.Lo)

                    'Abschluss
                    cmds.InsertionPointAfter(cmd)
                    ' The cursor is moved back to the Label_SK command, so the feature's own
                    ' commands go between the start and end labels.
                    cmd = cmds.FindByUniqueID(Label_SK.Hi, Label_SK.Lo)
                    cmds.InsertionPointAfter(cmd)
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Create_TheStructuredStartLabels", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Public Shared Sub Write_AvoidanceMove(ByRef cmd As PCDLRN.Command, ByVal curCSVFeature As ClsCSVFeature, ByVal AutoMoveType As ENUM_AUTOMOVE)
        ' Writes one point-to-point move, offset from the feature along its direction. It returns
        ' early, in order, for excluded company settings, auto features, a missing cmd, and an
        ' undefined move type or ESF feature.
        Try
            ' [TFS Nr.: 844] Einige Firmen verzichten auf AvoidanceMoves
            '----------------------------------
            Select Case curCSVFeature.Parent.CSVSettings.Firma
                ' The first group of companies never gets an avoidance move. The second group
                ' skips it only for the TELRILIN_CO measuring strategy.
                Case ENUM_COMPANIES.HondaR1, ENUM_COMPANIES.KIARHAPS, _
                     ENUM_COMPANIES.VWAWT, ENUM_COMPANIES.VWR1

                    'do not write AvoidanceMove
                    Exit Sub

                Case ENUM_COMPANIES.VWR2, ENUM_COMPANIES.VWR3, ENUM_COMPANIES.BMWR1

                    ' For these settings only the TELRILIN_CO measuring strategy suppresses the
                    ' move.
                    Dim MessStrategy As String = curCSVFeature.Get_MessStrategyFromStandardPart()

                    If (MessStrategy = "TELRILIN_CO") Then
                        'do not write AvoidanceMove
                        Exit Sub
                    End If

            End Select

            ' Auto features get no separate avoidance move here.
            If (curCSVFeature.IsFeatureWrittenAsPCDAutoFeature = True) Then
                Exit Sub
            End If
            '----------------------------------

            If cmd Is Nothing Then Exit Sub

            Dim cmds As PCDLRN.Commands = cmd.Parent
            ' The insertion point is set after cmd before the remaining checks. Even when the
            ' method returns on the next condition, the caller's later inserts follow cmd.
            cmds.InsertionPointAfter(cmd)

            If ((curCSVFeature.AutoMoveType = ENUM_AUTOMOVE.AutoMoveNotDefined) OrElse (curCSVFeature.IsWrittenAs.IsESF = True)) Then Exit Sub

            Dim curCSVFeature_AvoidanceMoveCommand As PCDLRN.Command = Nothing
            Dim cmdLabel As String = String.Empty

            ' With labels enabled, a start move goes after the feature's "_S" label and an end
            ' move after its "_EK" label. If that label is not found, the insertion point stays
            ' after cmd.
            If (m_IsWriteLabels = True) Then
                Select Case AutoMoveType
                    Case ENUM_AUTOMOVE.StartHarmlosBis_AT_A
                        cmdLabel = curCSVFeature.CSVFeatureName & "_S"
                    Case ENUM_AUTOMOVE.ENDEHarmlos
                        cmdLabel = curCSVFeature.CSVFeatureName & "_EK"
                End Select
                Dim curAvoidanceMoveLabelCommand As PCDLRN.Command = cmds.Item(cmdLabel)
                If curAvoidanceMoveLabelCommand IsNot Nothing Then
                    cmds.InsertionPointAfter(curAvoidanceMoveLabelCommand)
                End If
            End If

            '*************************************************
            Dim AutoMoveDistance As Double = curCSVFeature.AutoMoveDistance
            ' The move point is the nominal point plus the distance times the direction, so the
            ' offset equals the distance only for a unit vector.
            Dim p As New Math.WAI.Point(curCSVFeature.X, curCSVFeature.Y, curCSVFeature.Z)
            Dim v As New Math.WAI.Vektor3(CType(curCSVFeature.I, Double), curCSVFeature.J, curCSVFeature.K)

            If (curCSVFeature.IsMarkedForFlipVector = True) Then
                ' A flipped feature adds its thickness and a standard part adds its length. For
                ' example, distance 50, thickness 1.5, length 20, point (100,200,300) and vector
                ' (0,0,1) give 71.5 and the point (100,200,371.5).
                AutoMoveDistance = AutoMoveDistance + CDbl(curCSVFeature.Thick)
            End If

            If (VerifyIf.IsVWStandardpart(curCSVFeature.Get_MessStrategyFromStandardPart) = True) Then
                AutoMoveDistance = AutoMoveDistance + curCSVFeature.Get_NormteilLänge()
            End If

            p = p + AutoMoveDistance * v
            '*************************************************
            ' Move PTP erzeugen
            '--------------------------------------------
            Select Case curCSVFeature.AutoMoveType
                ' The move is created from the feature's own AutoMoveType. The label lookups
                ' before and after use the AutoMoveType argument instead.
                Case ENUM_AUTOMOVE.StartHarmlosBis_AM_A, _
                     ENUM_AUTOMOVE.StartHarmlosBis_AT_A, ENUM_AUTOMOVE.ENDEHarmlos
                    ' The new command is assigned to the feature's arm, marked, and given the
                    ' computed position.
                    curCSVFeature_AvoidanceMoveCommand = cmds.Add(CType(150, PCDLRN.OBTYPE), True)

                    Sub_AssignArm(curCSVFeature_AvoidanceMoveCommand, curCSVFeature.ArmAssignment, False)
                    curCSVFeature_AvoidanceMoveCommand.Marked = True
                    curCSVFeature_AvoidanceMoveCommand.MoveCommand.XYZ = p.ToPCDPointData()
            End Select

            ' Afterwards cmd moves to the "_SK" label for a start move or the "_E" label for an
            ' end move, so later writes follow that label. Without labels, cmd becomes the new
            ' move command, which is Nothing when no move was created.
            If (m_IsWriteLabels = True) Then
                Select Case AutoMoveType
                    Case ENUM_AUTOMOVE.StartHarmlosBis_AT_A
                        cmdLabel = curCSVFeature.CSVFeatureName & "_SK"
                    Case ENUM_AUTOMOVE.ENDEHarmlos
                        cmdLabel = curCSVFeature.CSVFeatureName & "_E"
                End Select
                Dim curAvoidanceMoveLabelCommand As PCDLRN.Command = cmds.Item(cmdLabel)
                If curAvoidanceMoveLabelCommand IsNot Nothing Then
                    cmd = curAvoidanceMoveLabelCommand
                End If
            Else
                cmd = curCSVFeature_AvoidanceMoveCommand
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Write_AvoidanceMove()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Public Shared Sub Write_AvoidanceMove(ByRef cmd As PCDLRN.Command, ByVal curOPR As CSV_OPR, ByVal AutoMoveType As ENUM_AUTOMOVE)
        ' Works on a clone of the operation's CSV feature, so changed coordinates never reach the
        ' operation itself.
        Try
            Dim cmds As PCDLRN.Commands = cmd.Parent
            cmds.InsertionPointAfter(cmd)
            Dim curCSVFeature As ClsCSVFeature = DirectCast(curOPR.CSVFeature.Clone(), ClsCSVFeature)

            ' Calculation elements get no avoidance move, although the insertion point has already
            ' been moved after cmd.
            If (curOPR.IsBerechnungsElement = True) Then
                'Kein AvoidanceMove für Berechnungsmerkmale
                Exit Sub
            End If

            Select Case curOPR.OperationType
                ' Hole and reference operations keep the feature's own position and direction.
                Case "TELRILIN_HOLE", "TELRILIN_REF"

                    'AvoidanceMove immer in der Achse des Merkmals
                    'Immer noch eine Ausnahme ist der Kreis/TELRILIN_BOHRUNG.
                    'Der AvoidanceMove findet im halben Kreisdurchmesser statt

                    'Wollen wir, wegen der Ausnahmen, nichts ändern


                Case Else
                    'Der AvoidanceMove soll auf der Laserlinie liegen
                    Dim vp As Math.WAI.VectorPoint = Schreibe_DMISLikeToPP.Berechne_BewegungspunktFürTELRILIN_EDGE(curOPR)

                    ' If no movement point on the laser line can be computed, no move is written.
                    If (vp Is Nothing = True) Then Exit Sub
                    If (vp.Point Is Nothing = True) Then Exit Sub

                    ' The point and vector are stored back as strings into the clone's coordinate
                    ' fields, which the overload below reads as numbers.
                    curCSVFeature.X = CStr(vp.Point.X)
                    curCSVFeature.Y = CStr(vp.Point.Y)
                    curCSVFeature.Z = CStr(vp.Point.Z)
                    curCSVFeature.I = CStr(vp.Vector.I)
                    curCSVFeature.J = CStr(vp.Vector.J)
                    curCSVFeature.K = CStr(vp.Vector.K)
            End Select

            ' The feature overload places the move and may reassign cmd for the caller.
            Write_AvoidanceMove(cmd, curCSVFeature, AutoMoveType)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Write_AvoidanceMove()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Public Shared Function Get_TheTipShankVectorForTheCSVFeature(ByVal curCSVFeature As ClsCSVFeature) As Math.WAI.Vektor3
        ' If an exception occurs, the message is shown and the value reached so far is returned,
        ' possibly Nothing.
        Dim v As Math.WAI.Vektor3 = Nothing
        Try
            'Zuerst einen Richtungsvektor am Elemente setzen
            '----------------------------------------------------
            Dim v1 As New Math.WAI.Vektor3(CType(curCSVFeature.I, Double), curCSVFeature.J, curCSVFeature.K)

            ' The direction is built from the unflipped components and negated when the feature is
            ' marked for flipping.
            If (curCSVFeature.IsMarkedForFlipVector = True) Then
                v1 = New Math.WAI.Vektor3(-CType(curCSVFeature.IUnflipped, Double), -CType(curCSVFeature.JUnflipped, Double), _
                                          (-CType(curCSVFeature.KUnflipped, Double)))
            Else
                v1 = New Math.WAI.Vektor3(CType(curCSVFeature.IUnflipped, Double), CType(curCSVFeature.JUnflipped, Double), _
                                          CType(curCSVFeature.KUnflipped, Double))
            End If
            curCSVFeature.GetMessStrategyName()

            Dim MessStrategy As String = curCSVFeature.Get_MessStrategyFromStandardPart
            Select Case MessStrategy
                ' For these line strategies, the global objects are first initialized from the
                ' current command so that m_FeatureOrientVector refers to this feature.
                Case "TELRILIN_LA", "TELRILIN_LB", "TELRILIN_LD", "TELRILIN_LF", _
                     "TELRILIN_LG", "TELRILIN_HM" 'Die Linie soll von der Mitte in den A-Pkt fahren
                    'Fix 12.02.09
                    'die Hilfsfehler Vektoren auch bereit im VA-Pkt ausgeben
                    '------------------------------------------------------------
                    Dim cmdCurrent As PCDLRN.Command = curCSVFeature.Cmds.CurrentCommand

                    Schreibe_DMISLikeToPP.Initialize_GlobalObjects(curCSVFeature, cmdCurrent)

                    ' The result is the normalized sum of both vectors. For example, (0,0,1) and
                    ' (1,0,0) give (1,0,1)/√2, about (0.707, 0, 0.707).
                    v = (v1 + m_FeatureOrientVector).Normalize() 'Neu fixed die Summe 26.04.2010


                Case Else
                    ' For every other strategy the direction is returned as built, without
                    ' normalizing.
                    v = v1
            End Select

            ' When IsDefinedGegenläufig is set, the vector is reversed. This is checked only when
            ' the attributes object exists.
            If Not curCSVFeature.MathAttibutesMTA Is Nothing Then
                If curCSVFeature.MathAttibutesMTA.IsDefinedGegenläufig Then
                    v = v * (-1.0)
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Get_TheTipShankVectorForTheCSVFeature", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        Return v
    End Function

End Class

End Namespace
