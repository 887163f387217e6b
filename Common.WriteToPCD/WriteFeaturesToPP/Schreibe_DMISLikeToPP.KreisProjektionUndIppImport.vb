' Builds automation commands for a part program through the PCDLRN objects and works out the
' geometry those commands need. One function adds a constructed feature that projects a circle
' onto a nominal plane. A group of functions finds a movement point and an inner/outer type for
' TELRILIN edge strategies by intersecting two lines built from contour points. Two more functions
' keep an IXVIVAN IPP import header block and a program header in the command list. Each function
' that inserts commands moves the insertion point, so each one either hands back the new command
' through a ByRef argument or puts the cursor back behind the command that was current on entry.
Imports System.ComponentModel
Imports Common.BasisKlassen
Imports Common.CommonEnumerations
Imports Common.Math
Imports Common.Math.WAI
Imports Common.ProcessINSFile
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.ProcessThePPCommands
Imports Common.ProcessThePPCommands.SharedPattern
Imports Common.ReadAndWriteToLRNFile
Imports Common.SerializableCommentClasses.InternalFileInfo
Imports Common.SerializableCommentClasses.IPP_DMS
Imports Common.LookupsAndComments
Imports Common.PCDWrapper
Imports Common.WriteToPCD.WriteFeaturesToPP
Imports Common.WriteToPCD.WriteFeaturesToPP.Structures
Imports CSVConverter.Viewmodel

Namespace WriteFeaturesToPP
Partial Public Module Schreibe_DMISLikeToPP

#Region "Method 'Schreibe_ProjektionKreisAufSollebene2'"

    ''' <summary>
    ''' Writes a non-report comment, then adds a constructed feature command and fills it from the
    ''' CSV feature. The nominal XYZ and IJK go into both the input/output fields and the RADIUS1
    ''' move fields, and Var1 goes into RADIUS20. Index 1 of the object field takes the plane ID and
    ''' index 2 takes the circle ID. Returns the new command's ID, or an empty string if any step
    ''' throws.
    ''' </summary>
    Public Function Schreibe_ProjektionKreisAufSollebene2(ByRef cmd As PCDLRN.Command, ByVal curCSVFeature As ClsCSVFeature, ByVal IDCircle As String,
                                                       ByVal IDPlane As String) As String
        Dim CmdId As String = String.Empty

        Try
            Dim parent As PCDLRN.Commands = cmd.Parent
            Schreibe_KommentarNoReport(cmd, "$$ PROJEKTION RUNDLOCH CB IN SOLLEBENE2 FUER " & curCSVFeature.CSVFeatureName, curCSVFeature.ArmAssignment)
            ' cmd is ByRef, so after this assignment the caller's variable refers to the new
            ' construct command, not to the command it passed in.
            cmd = parent.Add(PCDLRN.OBTYPE.tpCmdD_FEATURE_CONSTRUCT, True)
            ' The arm is assigned before any field is filled, so each later PutText goes to a
            ' command that already has its arm.
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True
            cmd.PutText(curCSVFeature.X, PCDLRN.ENUM_FIELD_TYPES.ID_INPUT_OR_OUTPUT_X, 0)
            cmd.PutText(curCSVFeature.Y, PCDLRN.ENUM_FIELD_TYPES.ID_INPUT_OR_OUTPUT_Y, 0)
            cmd.PutText(curCSVFeature.Z, PCDLRN.ENUM_FIELD_TYPES.ID_INPUT_OR_OUTPUT_Z, 0)
            cmd.PutText(curCSVFeature.I, PCDLRN.ENUM_FIELD_TYPES.ID_NORM_X, 0)
            cmd.PutText(curCSVFeature.J, PCDLRN.ENUM_FIELD_TYPES.ID_NORM_Y, 0)
            cmd.PutText(curCSVFeature.K, PCDLRN.ENUM_FIELD_TYPES.ID_NORM_Z, 0)

            cmd.PutText(curCSVFeature.Var1, PCDLRN.ENUM_FIELD_TYPES.ID_RADIUS20, 0)

            ' Rückführung auf eine Sollebene in X
            cmd.PutText(curCSVFeature.X, PCDLRN.ENUM_FIELD_TYPES.ID_RADIUS1_IN_OUT_MOVE_X, 0)
            cmd.PutText(curCSVFeature.Y, PCDLRN.ENUM_FIELD_TYPES.ID_RADIUS1_IN_OUT_MOVE_Y, 0)
            cmd.PutText(curCSVFeature.Z, PCDLRN.ENUM_FIELD_TYPES.ID_RADIUS1_IN_OUT_MOVE_Z, 0)
            cmd.PutText(curCSVFeature.I, PCDLRN.ENUM_FIELD_TYPES.ID_RADIUS1_IN_OUT_MOVE_I, 0)
            cmd.PutText(curCSVFeature.J, PCDLRN.ENUM_FIELD_TYPES.ID_RADIUS1_IN_OUT_MOVE_J, 0)
            cmd.PutText(curCSVFeature.K, PCDLRN.ENUM_FIELD_TYPES.ID_RADIUS1_IN_OUT_MOVE_K, 0)

            cmd.PutText(curCSVFeature.K, PCDLRN.ENUM_FIELD_TYPES.ID_NORM_ZL_CB, 0) 'NV11255 - 2019-May-03

            'ID 2 in PP-Cmd 530 eintragen
            cmd.PutText(curCSVFeature.CSVFeatureName, PCDLRN.ENUM_FIELD_TYPES.ID_NAME, 0)
            cmd.PutText(IDPlane, PCDLRN.ENUM_FIELD_TYPES.ID_OBJECT, 1) ' ID_OBJECT Index 1 : "Star ID of the planeof the point (XK1, YK1,ZK1)" - 2021-Jul-15
            cmd.PutText(IDCircle, PCDLRN.ENUM_FIELD_TYPES.ID_OBJECT, 2) ' ID_OBJECT Index 2 : "Star ID of theprojected circle" - 2021-Jul-15

            ' All three toggles are set to 1 so the construction uses nominal values and evaluates
            ' the element.
            cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.ID_USE_MI_NOMINAL, 0) 'Nennwerte verwenden
            cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.ID_USE_PARENT_NOMINAL, 0) 'Nennwerte verwenden
            cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.ID_PARENT_PROCESSING, 0) 'Element Auswerten
            ' CmdId is set only after every field has been written. If an exception happens after
            ' the Add, the command stays in the program but an empty ID is returned.
            CmdId = cmd.ID

        Catch ex As Exception
            GenericExeptionMessage(ex, NameOf(Schreibe_ProjektionKreisAufSollebene2))
        End Try

        Return CmdId
    End Function


    ''' <summary>
    ''' Korrigiert die X-, Y- oder Z-Koordinate auf dem Feature
    ''' </summary>
    ''' <param name="X">X-Koordinate</param>
    ''' <param name="Y">Y-Koordinate</param>
    ''' <param name="PCDLevelPlane">Sollebene</param>
    ''' <returns></returns>
    Private Function GetPointOnFeature(ByVal X As Double, ByVal Y As Double,
                                       ByVal PCDLevelPlane As PCDLRN.ENUM_AXIS_TYPE) As Common.Math.WAI.Point

        ' The coordinate on the axis named by PCDLevelPlane is set to 0, and X and Y fill the
        ' other two coordinates in order. Positive and negative axes give the same result. For
        ' example, Y_AXIS with X=5 and Y=7 gives (5, 0, 7). Any other enum value leaves the point
        ' as newly constructed.
        Dim point As New Common.Math.WAI.Point
        Try

            Select Case PCDLevelPlane
                Case PCDLRN.ENUM_AXIS_TYPE.X_AXIS, PCDLRN.ENUM_AXIS_TYPE.NEG_X_AXIS
                    point.XYZ(0, X, Y)
                Case PCDLRN.ENUM_AXIS_TYPE.Y_AXIS, PCDLRN.ENUM_AXIS_TYPE.NEG_Y_AXIS
                    point.XYZ(X, 0, Y)
                Case PCDLRN.ENUM_AXIS_TYPE.Z_AXIS, PCDLRN.ENUM_AXIS_TYPE.NEG_Z_AXIS
                    point.XYZ(X, Y, 0)
            End Select

        Catch ex As Exception
            GenericExeptionMessage(ex, NameOf(GetPointOnFeature))
        End Try
        Return point
    End Function
#End Region

#Region "Method 'Berechne_SchnittpunktTELRILIN'"
    ''' <summary>
    ''' Methode zur berechnung des SChnittpunktes zweier, mittels Contour Preperation, in der Messszene angelegter Komponentenvektoren
    ''' Anwendung bei TELRILIN-CB's und TELRILIN-BP's
    ''' NV11483-20 Created - 2019-Nov-13
    ''' </summary>
    Public Function Berechne_BewegungspunktFürTELRILIN_EDGE(ByVal curOPR As CSV_OPR) As VectorPoint

        ' The function result starts as an empty VectorPoint. The exception path and the
        ' fall-through after the Select both return this empty point, but an empty strategy name
        ' returns Nothing, so callers can receive either.
        Berechne_BewegungspunktFürTELRILIN_EDGE = New VectorPoint()

        Try

            Dim curTELRILIN_PT1 As New ClsCSVFeature
            Dim curTELRILIN_PT2 As New ClsCSVFeature

            For Each PP As oPair In curOPR.Pairs
                If PP.RoleName = "TELRILIN_FORM_PT1" Then
                    Dim index As Integer = curOPR.Pairs.IndexOf(PP)
                    Exit For
                End If
            Next

            Dim curMessstrategyName As String = String.Empty
            ' The strategy name decides which contour role is paired with TELRILIN_FORM_PT1 in the
            ' Select below.
            curMessstrategyName = curOPR.CSVFeature.GetMessStrategyName

            ' The first point is always TELRILIN_FORM_PT1; the strategy picks the role of the
            ' second point. For an unknown strategy, only a message is shown and the two new,
            ' unfilled features are used.
            Select Case curMessstrategyName

                Case "TELRILIN_BK"

                    curTELRILIN_PT1 = GetContourPointByRoleName(curOPR, "TELRILIN_FORM_PT1")
                    curTELRILIN_PT2 = GetContourPointByRoleName(curOPR, "TELRILIN_CUT_PT")

                Case "TELRILIN_BA", "TELRILIN_BD", "TELRILIN_BN", "TELRILIN_BM"

                    curTELRILIN_PT1 = GetContourPointByRoleName(curOPR, "TELRILIN_FORM_PT1")
                    curTELRILIN_PT2 = GetContourPointByRoleName(curOPR, "TELRILIN_FORM_PT2")

                Case "TELRILIN_BP"

                    curTELRILIN_PT1 = GetContourPointByRoleName(curOPR, "TELRILIN_FORM_PT1")
                    curTELRILIN_PT2 = GetContourPointByRoleName(curOPR, "TELRILIN_FORM_PT2")

                Case "TELRILIN_BH"

                    curTELRILIN_PT1 = GetContourPointByRoleName(curOPR, "TELRILIN_FORM_PT1")
                    curTELRILIN_PT2 = GetContourPointByRoleName(curOPR, "TELRILIN_MID_PT")

                Case "TELRILIN_BF"

                    curTELRILIN_PT1 = GetContourPointByRoleName(curOPR, "TELRILIN_FORM_PT1")
                    curTELRILIN_PT2 = GetContourPointByRoleName(curOPR, "TELRILIN_TNG_PT")

                ' A feature without a strategy name is not a TELRILIN edge, so the function
                ' returns Nothing at once, with no message and no change to curOPR.
                Case String.Empty
                    Return Nothing

                Case Else
                    ' After the message, the code goes on with the two new ClsCSVFeature objects,
                    ' so the calculation below runs on unfilled coordinates.
                    MessageBox.Show("Not yet supported - " & curMessstrategyName, NameOf(Berechne_BewegungspunktFürTELRILIN_EDGE) & "()", MessageBoxButtons.OK, MessageBoxIcon.Information)

            End Select

            'Berechnung InnerOuterTyp für TELRILIN_BA, TELRILIN_BD, TELRILIN_BP, TELRILIN_BM
            If curMessstrategyName = "TELRILIN_BA" OrElse
               curMessstrategyName = "TELRILIN_BD" OrElse
               curMessstrategyName = "TELRILIN_BP" OrElse
               curMessstrategyName = "TELRILIN_BM" Then

                ' TELRILIN_BN shares the point roles of TELRILIN_BA but is not in this list, so
                ' its InnerOuterType is left unchanged. This call changes curOPR.
                curOPR.InnerOuterType = Berechne_InnerOuterTyp(curTELRILIN_PT1, curTELRILIN_PT2)

            End If

            ' Berechne_Schnittpunkt creates its result before its Try block and always returns it,
            ' so this check passes and its point becomes the result.
            Dim lSchnittpunkt As VectorPoint = Berechne_Schnittpunkt(curTELRILIN_PT1, curTELRILIN_PT2)
            If lSchnittpunkt IsNot Nothing Then Return lSchnittpunkt

        Catch ex As Exception
            ' Any exception in the strategy handling is shown with the OPR name, and the empty
            ' VectorPoint from the start is returned.
            MessageBox.Show(ex.Message & vbNewLine & vbNewLine & curOPR.Name, NameOf(Berechne_BewegungspunktFürTELRILIN_EDGE),
                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Function

    ''' <summary>
    ''' Moves each contour point outward along its own vector by prehit plus probe radius. Through
    ''' each moved point it draws a line that lies in the plane of both vectors and is perpendicular
    ''' to that point's vector, then intersects the two lines. The result is the intersection point
    ''' plus the normalized sum of both vectors.
    ''' </summary>
    Private Function Berechne_Schnittpunkt(ByVal curTELRILIN_PT1 As ClsCSVFeature,
                                           ByVal curTELRILIN_PT2 As ClsCSVFeature) As VectorPoint

        Dim curVectorPoint As New VectorPoint
        Try
            ' Both values are module-level settings read when the call is made, so a change to
            ' m_Prehit or m_TheoProbeRad changes every movement point computed afterwards.
            Dim curPrehit As Double = m_Prehit 'r_Sicherheitshub
            Dim curProbeRadius As Double = m_TheoProbeRad 'r_Stiftradius

            'Punkt 1
            Dim curP1 As New Point(CDbl(curTELRILIN_PT1.X), CDbl(curTELRILIN_PT1.Y), CDbl(curTELRILIN_PT1.Z)) 'Schnittpunkt der abzufahrenden Geraden 1
            'Punkt 2
            Dim curP2 As New Point(CDbl(curTELRILIN_PT2.X), CDbl(curTELRILIN_PT2.Y), CDbl(curTELRILIN_PT2.Z)) 'Schnittpunkt der abzufahrenden Geraden 2

            Dim curV1 As New Vektor3(CDbl(curTELRILIN_PT1.I), CDbl(curTELRILIN_PT1.J), CDbl(curTELRILIN_PT1.K)) 'der Komponentenvektor 1
            Dim curV2 As New Vektor3(CDbl(curTELRILIN_PT2.I), CDbl(curTELRILIN_PT2.J), CDbl(curTELRILIN_PT2.K)) 'der Komponentenvektor 2

            Dim NV As New Vektor3
            ' NV is the normal of the plane spanned by the two component vectors, so V1 and V2
            ' must not be parallel for this plane to exist.
            NV = Common.Math.WAI.Structures.Vektor3.Cross(curV1, curV2).Normalize

            Dim vPar1 As New Vektor3
            ' Crossing V1 with the normal gives a direction in the same plane that is
            ' perpendicular to V1. For example, V1=(1,0,0) and V2=(0,1,0) give NV=(0,0,1),
            ' vPar1=(0,-1,0) and vPar2=(1,0,0).
            vPar1 = Common.Math.WAI.Structures.Vektor3.Cross(curV1, NV).Normalize

            Dim Line1 As New Line
            Dim curFlipVal As Double = 0
            If curTELRILIN_PT2.IsMarkedForFlipVector = True Then
                curFlipVal = CDbl(curTELRILIN_PT2.Thick)
            End If
            ' Example: with prehit 2, probe radius 1 and no flip, P1=(0,5,0) and V1=(1,0,0) give a
            ' line through (3,5,0) running along Y.
            Line1.Point = curP1 + ((curPrehit + curProbeRadius + curFlipVal) * curV1) 'Verschiebung des Bewegungsvektors 1
            Line1.Vector = vPar1

            Dim vPar2 As New Vektor3
            vPar2 = Common.Math.WAI.Structures.Vektor3.Cross(curV2, NV).Normalize

            Dim Line2 As New Line
            ' Continuing the example: P2=(5,0,0) and V2=(0,1,0) give a line through (5,3,0)
            ' running along X. The two lines meet at (3,3,0).
            Line2.Point = curP2 + ((curPrehit + curProbeRadius) * curV2) 'Verschiebung des Bewegungsvektors 2
            Line2.Vector = vPar2

            Dim curPointOfIntersect As Common.Math.WAI.Point
            curPointOfIntersect = Common.Math.WAI.Structures.Point3.IntersectLineLine(Line1, Line2) 'Schnittpunkt zwischen den Linien 1 und 2

            curVectorPoint.Point = curPointOfIntersect 'VectorPoint.Point = Schnittpunkt aus Komponentenvektoren
            ' For unit vectors, the normalized sum is the bisecting direction. (1,0,0) and (0,1,0)
            ' give about (0.707, 0.707, 0).
            curVectorPoint.Vector = (curV1 + curV2).Normalize

        Catch ex As Exception
            GenericExeptionMessage(ex, NameOf(Berechne_Schnittpunkt))
        End Try
        Return curVectorPoint

    End Function

    ''' <summary>
    ''' Intersects the two lines through the contour points along their own vectors, with no offset.
    ''' If the direction from point 1 to the intersection matches V1, the edge is INNENKOERPER;
    ''' otherwise it is AUSSENKOERPER.
    ''' </summary>
    Private Function Berechne_InnerOuterTyp(ByVal TELRILIN_FORM_PT1 As ClsCSVFeature,
                                            ByVal TELRILIN_FORM_PT2 As ClsCSVFeature) As CSV_OPR.ENUM_INNEROUTER

        ' AUSSENKOERPER is the default, so a failed intersection or any exception also gives this
        ' value after the warning is shown.
        Dim lInnerOuterEnum As CSV_OPR.ENUM_INNEROUTER = CSV_OPR.ENUM_INNEROUTER.AUSSENKOERPER

        Try
            'Punkt 1
            Dim curP1 As New Point(CDbl(TELRILIN_FORM_PT1.X), CDbl(TELRILIN_FORM_PT1.Y), CDbl(TELRILIN_FORM_PT1.Z)) 'Schnittpunkt der abzufahrenden Geraden 1
            'Punkt 2
            Dim curP2 As New Point(CDbl(TELRILIN_FORM_PT2.X), CDbl(TELRILIN_FORM_PT2.Y), CDbl(TELRILIN_FORM_PT2.Z)) 'Schnittpunkt der abzufahrenden Geraden 2
            'Vektor 1
            Dim curV1 As New Vektor3(CDbl(TELRILIN_FORM_PT1.I), CDbl(TELRILIN_FORM_PT1.J), CDbl(TELRILIN_FORM_PT1.K)) 'der Komponentenvektor
            'Vektor 2
            Dim curV2 As New Vektor3(CDbl(TELRILIN_FORM_PT2.I), CDbl(TELRILIN_FORM_PT2.J), CDbl(TELRILIN_FORM_PT2.K)) 'der Komponentenvektor
            'Line 1
            Dim curLine1 As New Line(curP1, curV1)
            'Line 2
            Dim curLine2 As New Line(curP2, curV2)

            'Schnittpunkt
            Dim curPointOfIntersect As New Point()
            curPointOfIntersect = Common.Math.WAI.Structures.Point3.IntersectLineLine(curLine1, curLine2)

            ' No intersection is turned into an exception, so the Catch block below shows it with
            ' both feature names.
            If curPointOfIntersect Is Nothing Then
                Throw New Exception("Intersection between " + TELRILIN_FORM_PT1.CSVFeatureName + " and " +
                                    TELRILIN_FORM_PT2.CSVFeatureName + " not found")
            End If

            Dim checkV1 As New Vektor3
            ' checkV1 is the unit direction from P1 to the intersection. If the intersection lies
            ' ahead of P1 along V1, this direction equals V1.
            checkV1 = (curPointOfIntersect - curP1).ToVector.Normalize

            If (System.Math.Abs(curV1.I - checkV1.I) <= 0.2) AndAlso
               (System.Math.Abs(curV1.J - checkV1.J) <= 0.2) AndAlso
               (System.Math.Abs(curV1.K - checkV1.K) <= 0.2) Then

                lInnerOuterEnum = CSV_OPR.ENUM_INNEROUTER.INNENKOERPER

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & vbNewLine & "Intersection " & TELRILIN_FORM_PT1.CSVFeatureName & " - " &
                            TELRILIN_FORM_PT2.CSVFeatureName, NameOf(Berechne_InnerOuterTyp), MessageBoxButtons.OK,
                            MessageBoxIcon.Warning)

        End Try

        Return lInnerOuterEnum

    End Function

#End Region

    ''' <summary>
    ''' Write the special IXVIVAN IPP header comments
    ''' </summary>
    ''' <param name="cmds">Command list</param>
    ''' <param name="_CSVFeatures">CSV feature object</param>
    ''' <param name="ArmAssignment">Arm assignment</param>
    ''' <param name="_bwAsync">Background worker</param>
    ''' <param name="_InspectionFiles">Inspectio files</param>
    ''' <returns>True if successful, otherwise False</returns>
    Public Function Schreibe_IXVIVANIppImportComments(ByRef cmds As PCDLRN.Commands,
                                                  ByVal _CSVFeatures As ClsCSVFeatures,
                                                  ByVal ArmAssignment As Common.ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT,
                                                  ByVal _bwAsync As BackgroundWorker,
                                                  ByVal _InspectionFiles As Common.SerializableCommentClasses.IPP_DMS.ClsInspectionFiles) As Boolean

        ' The same key is used to write the file ticks into the header and to read them back out,
        ' so both sides must use this constant.
        Const cTicks As String = "Ticks"

        ' Maintains an import block at the top of the program: a group, an IMPORT label, comment
        ' commands with header keys and values, and an IMPORT_E label. If the block exists, the
        ' header is rewritten only when the CSV file's write time has changed. If it does not
        ' exist, the whole block is created. The cursor ends behind the command that was current
        ' on entry.
        Dim lClassAndMethodName As String = String.Format("{0} - {1}", ConstClassName, NameOf(Schreibe_IXVIVANIppImportComments))
        Dim lRC As Boolean = False
        Dim lCurInsertionPoint As PCDLRN.Command
        Dim lImportMarkerUID As ClsUID = Nothing
        Dim lImportSprungUID As ClsUID = Nothing
        Dim lImportSprungE_Command As PCDLRN.Command = Nothing

        Try
            ' The method runs only for IXVIVAN_5AXIS settings and only when no inspection files
            ' object is passed. In every other case it returns False without touching the program.
            If _CSVFeatures Is Nothing Then
                lRC = False
                Return lRC
            End If

            If Not _CSVFeatures.CSVSettings.Firma = ENUM_COMPANIES.IXVIVAN_5AXIS Then
                lRC = False
                Return lRC
            End If

            If _InspectionFiles IsNot Nothing Then
                lRC = False
                Return lRC
            End If

            Dim lCurCmd As PCDLRN.Command = cmds.CurrentCommand
            ' The UID of the command current on entry is kept so the cursor can be put back behind
            ' it at the end, after all the insertions.
            Dim lCurCmdUid As New ClsUID(lCurCmd)
            Dim lCurPart As IEnumerable(Of String) = _CSVFeatures.ImportLinesFromCSVFileList

            ' The insertion point is aimed at the top of the program by stepping back from the
            ' first command and inserting after that position.
            lCurInsertionPoint = cmds.Item(1)
            lCurInsertionPoint.Prev()
            cmds.InsertionPointAfter(lCurInsertionPoint)

            Dim liDic As New Dictionary(Of String, String)
            Trace.WriteLine(lClassAndMethodName)
            ' The UTC write time in ticks is the change marker. Any new write of the CSV file
            ' gives different ticks, and so the header is rewritten.
            Dim t As Date = _CSVFeatures.ImportFileInfo.LastWriteTimeUtc
            Dim tl As Int64 = t.Ticks
            liDic.Add("Name", _CSVFeatures.ImportFileInfo.Name)
            liDic.Add("FullName", _CSVFeatures.ImportFileInfo.FullName)
            liDic.Add(cTicks, tl.ToString)
            liDic.Add("LineCount", _CSVFeatures.ImportLinesFromCSVFileList.Count.ToString)
            liDic.Add("FeatureCount", _CSVFeatures.AllCSVFeaturesAndOperationsInExecutionOrder.Count.ToString)

            Dim iEnumerable As IEnumerable(Of ICSVFeature) = _CSVFeatures.AllCSVFeaturesAndOperationsInExecutionOrder

            Dim lImportGroupLabel As String = SharedStrings.IXVIVANIppFeatureLabelIndicator & "IMPORT_GROUP"
            Dim lImportMarkerLabel As String = SharedStrings.IXVIVANIppFeatureLabelIndicator & "IMPORT"
            ' Both lookups are by label, and Nothing means the label is not in the program.
            Dim lImportGroupCommand As PCDLRN.Command = cmds.Item(lImportGroupLabel)
            Dim lImportMarkerCommand As PCDLRN.Command = cmds.Item(lImportMarkerLabel)
            Dim bMarkerIsPresent As Boolean = False

            If lImportMarkerCommand IsNot Nothing Then

                ' lCurCmd is the same object as lImportMarkerCommand, and Next moves it in place.
                ' So the comment after the marker and the marker itself are both fetched again by
                ' unique ID, giving fixed references.
                lCurCmd = lImportMarkerCommand
                lImportMarkerUID = New ClsUID(lImportMarkerCommand)
                lCurCmd.Next()
                ' An existing block is recognized only when a comment command directly follows the
                ' IMPORT label.
                If lCurCmd.IsComment Then
                    lImportSprungUID = New ClsUID(lCurCmd)
                    lImportSprungE_Command = cmds.FindByUniqueID(lImportSprungUID.Hi, lImportSprungUID.Lo)
                    bMarkerIsPresent = True
                End If
                lImportMarkerCommand = cmds.FindByUniqueID(lImportMarkerUID.Hi, lImportMarkerUID.Lo)

            End If

            Dim KeyList As New List(Of String)
            Dim ValList As New List(Of String)
            ' Keys and values are added in the same loop, so position n in lCurKeys matches
            ' position n in lCurValues after the ';' join.
            For Each KVP As KeyValuePair(Of String, String) In liDic
                KeyList.Add(KVP.Key)
                ValList.Add(KVP.Value)
                Trace.WriteLine(KVP.Key.ToString.PadRight(15, " "c) & ": " & KVP.Value)
            Next
            Dim lCurKeys As String = String.Join(";", KeyList)
            Dim lCurValues As String = String.Join(";", ValList)
            Dim bNewImportWasExecuted As Boolean = False
            ' Despite the name, this flag means that an earlier import block exists: marker,
            ' following comment and group were all found.
            If bMarkerIsPresent Then

                If lImportGroupCommand IsNot Nothing AndAlso
                    lImportMarkerCommand IsNot Nothing Then
                    bNewImportWasExecuted = True
                End If
            End If

            '--------------------------------------------------------------------

            Dim liImportHeaderLines As New Dictionary(Of String, String)

            Dim lTicks As Int64 = 0
            If bNewImportWasExecuted Then

                Dim lCurInt As Integer
                If lImportGroupCommand IsNot Nothing Then
                    ' The group's toggle value is saved and the toggle is set to 2 while the
                    ' header is edited. It is set back to 1 below only if it was 1 before.
                    lCurInt = lImportGroupCommand.GetToggleValue(PCDLRN.ENUM_FIELD_TYPES.ID_OPERATOR_LABEL_ID, 1)
                    lImportGroupCommand.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.ID_OPERATOR_LABEL_ID, 0) '!!!!!!ID_OPERATOR_LABEL_ID 0 oder 1 !!!
                End If

                Dim headerC As PCDLRN.Comment = lImportSprungE_Command.CommentCommand
                Dim HeaderKeyLine As String = headerC.GetLine(1)
                Dim HeaderValueLine As String = headerC.GetLine(2)
                Dim headerKeys As String() = HeaderKeyLine.Split(CChar(";"))
                Dim headerValues As String() = HeaderValueLine.Split(CChar(";"))
                ' If the split gives different counts, for example because a file name contains
                ' ';', lTicks stays 0. The stored header then counts as outdated and is rewritten.
                ' A duplicate key makes Add throw, and a missing Ticks key makes Item throw; both
                ' end in the warning and False.
                If headerValues.Length = headerKeys.Length Then
                    For i As Integer = 0 To headerKeys.Length - 1
                        liImportHeaderLines.Add(headerKeys(i).Trim, headerValues(i).Trim)
                    Next
                    lTicks = CLng(liImportHeaderLines.Item(cTicks))
                End If

                'Prüfen ob neuer Import

                If lTicks <> tl Then
                    ' Every consecutive comment after the marker is collected up to the first
                    ' non-comment command. They are all removed after the walk, so the removals
                    ' cannot disturb the stepping.
                    Dim lCmdList As New List(Of PCDLRN.Command)

                    Dim LCurEndCmd As PCDLRN.Command = cmds.Item(lImportMarkerCommand.ID)
                    Do
                        LCurEndCmd.Next()
                        If LCurEndCmd.IsComment Then
                            Dim uidComment As New ClsUID(LCurEndCmd)
                            lCmdList.Add(cmds.FindByUniqueID(uidComment.Hi, uidComment.Lo))
                        Else
                            Exit Do
                        End If
                    Loop

                    For Each lCmd As PCDLRN.Command In lCmdList
                        lCmd.Remove()
                    Next

                    ' Inserting after the marker puts the new header where the old comments were,
                    ' before the IMPORT_E label.
                    cmds.InsertionPointAfter(lImportMarkerCommand)
                    lCurCmd = cmds.CurrentCommand

                    Schreibe_IXVIVANIppHeaderKommentare(lCurCmd, lCurKeys, lCurValues, _CSVFeatures, _bwAsync)

                End If

                If lImportGroupCommand IsNot Nothing Then

                    If lCurInt = 1 Then
                        lImportGroupCommand.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.ID_OPERATOR_LABEL_ID, 0) 'VISIBLE
                    End If

                End If
            End If 'End If von bNewImportWasExecuted

            If Not bNewImportWasExecuted Then

                ' A new block always goes to the top of the program, in this order: group, IMPORT
                ' label, header comments, IMPORT_E label. Because the header comes right after
                ' IMPORT, a later run finds it with the comment check above.
                lCurInsertionPoint = cmds.Item(1)
                lCurInsertionPoint.Prev()
                cmds.InsertionPointAfter(lCurInsertionPoint)
                lCurCmd = cmds.CurrentCommand

                Dim lImportGroup As New ClsUID
                Dim lEndOfGroup As New ClsUID
                Schreibe_Gruppe(lCurCmd, lImportGroupLabel, ArmAssignment, lImportGroup, lEndOfGroup)

                Schreibe_Sprungmarke(lCurCmd, lImportMarkerLabel, ArmAssignment)

                'Schreibe den Header

                Schreibe_IXVIVANIppHeaderKommentare(lCurCmd, lCurKeys, lCurValues, _CSVFeatures, _bwAsync)

                Schreibe_Sprungmarke(lCurCmd, String.Concat(lImportMarkerLabel, "_E"), ArmAssignment)

                ' The group is fetched again by the UID that Schreibe_Gruppe filled in, and its
                ' toggle is set to 1.
                cmds.FindByUniqueID(lImportGroup.Hi, lImportGroup.Lo). _
                    SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.ID_OPERATOR_LABEL_ID, 0)

            End If

            ' The caller continues inserting behind the command that was current on entry, not
            ' inside the import block.
            lCurCmdUid.FindCommandAndPositionCursorBehindIt()

            lRC = True
        Catch ex As Exception
            ' The warning replaces the exception and the method returns False. Commands already
            ' removed or inserted stay as they are.
            MessageBox.Show(ex.Message, lClassAndMethodName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        Return lRC
    End Function

    ''' <summary>
    ''' Cmd is used only to reach its command list. The method writes the program header through
    ''' IXVIVANIppExport only when no command with that header label exists, so repeated calls add
    ''' it only once.
    ''' </summary>
    Public Function Schreibe_IXVIVANIppHeaderAssignments(ByVal Cmd As PCDLRN.Command,
                                                ByVal ICSVFeature As ICSVFeature,
                                                ByVal _InspectionFiles As Common.SerializableCommentClasses.IPP_DMS.ClsInspectionFiles) As Boolean

        'Return true if ok, false otherwise
        Dim lClassAndMethodName As String = String.Format("{0} - {1}", ConstClassName, NameOf(Schreibe_IXVIVANIppHeaderAssignments))
        Dim lRC As Boolean = False

        Try
            Dim parent As PCDLRN.Commands = Cmd.Parent
            ' The current command is wrapped before the header is written, so its UID can put the
            ' cursor back behind it afterwards.
            Dim lClsCommandWrapperCurrentCommand As New ClsCommandWrapper(parent.CurrentCommand, Nothing)

            If ICSVFeature Is Nothing Then
                lRC = False
                Return lRC
            End If

            Dim lCurCSVFeature As ClsCSVFeature = ICSVFeature.GetCSVFeature
            If lCurCSVFeature Is Nothing Then
                lRC = False
                Return lRC
            End If
            If lCurCSVFeature.CSVSettings.Firma <> ENUM_COMPANIES.IXVIVAN_5AXIS Then
                lRC = False
                Return lRC
            End If
            ' A null inspection files object is allowed. Only the FEATURE_FILES type stops the
            ' method.
            If _InspectionFiles IsNot Nothing AndAlso _InspectionFiles.InspectionFilesType = ClsInspectionFiles.ENUM_INPECTIONFILES_TYPE.FEATURE_FILES Then
                lRC = False
                Return lRC
            End If

            ' The header is detected only by its label, so a header command that has been renamed
            ' is not found and a second header is written.
            If parent.Item("BMWIPP_HEADER") Is Nothing Then
                'Kein Header vorhanden
                Dim lIxvivanIppExport As New Common.EllaVel.IXVIVANIppExport
                'Header schreiben
                lIxvivanIppExport.WriteIXVIVANIppHeader(parent, New List(Of Common.EllaVel.IXVIVANIppExport.ENUM_ERROR))
            End If
            ' Writing the header at the top moves the insertion point, and this line puts it back
            ' where the caller was working.
            lClsCommandWrapperCurrentCommand.Uid.FindCommandAndPositionCursorBehindIt()

            lRC = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, lClassAndMethodName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        Return lRC
    End Function
End Module
End Namespace
