' Writes construction and distance-dimension commands into a part program through the PCDLRN
' object model, using data from CSV features, OPR groups and their tolerance items. Each writer
' adds its command through cmd.Parent and takes cmd ByRef, so the caller's cmd always ends up on
' the newest command and the next write builds on it. Schreibe_AlleVierAbstandMerkmale drives the
' dimension path: for each flagged tolerance it may write a workplane, then calls
' Schreibe_KommentarzeilenFürCSVFeature and then Schreibe_Abstand. Schreibe_Abstand gets its
' limits from GetToleranceForAxisByAxisID. Every method catches its own exceptions and reports
' them, so callers see an empty string, Nothing or a partly filled list rather than an exception.
Imports System.Windows.Forms
Imports PCDLRN
Imports Common.Math
Imports Common.Math.WAI
Imports Common.BasisKlassen
Imports Common.Localization
Imports Common.ProcessINSFile
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.CommonEnumerations
Imports Common.PCDWrapper


Namespace WriteFeaturesToPP
Partial Public Module Schreibe_DMISLikeToPP

#Region "Section 0 : LOCATION FEATURE WRITING TO PP--------------------------------------------------------------------------------------"

    ''' <summary>
    ''' Adds a new construction command through cmd's parent, assigns the arm and fills in the ID,
    ''' two points, two vectors and two reference features. It returns the ID only when every write
    ''' succeeded, otherwise it returns the empty string after GenericExeptionMessage has reported
    ''' the error.
    ''' </summary>
    Private Function Schreibe_CONST_BF_LINE(ByRef cmd As PCDLRN.Command, ByVal Mid1 As Point, ByVal Mid2 As Point, ByVal Vector1 As Vektor3,
           ByVal Vector2 As Vektor3, ByVal RefID_1 As String, ByVal RefID_2 As String, ByVal sConstLineID As String,
           ByVal ArmAssignment As ENUM_ARMASSIGNMENT) As String

        ' This default is what callers get if anything throws before the final assignment.
        Schreibe_CONST_BF_LINE = String.Empty

        Try
            With cmd.Parent

                ' Because cmd is ByRef, the caller's variable now refers to this new command even
                ' if a later step fails.
                cmd = .Add(CType(541, OBTYPE), True)

                Call Sub_AssignArm(cmd, ArmAssignment, False)

                cmd.Marked = True
                cmd.PutText(sConstLineID, CType(2, ENUM_FIELD_TYPES), 0)

                ' Point coordinates use the parameterless ToString, while the vectors below are
                ' formatted with F.
                cmd.PutText(Mid1.X.ToString, CType(10, ENUM_FIELD_TYPES), 0)
                cmd.PutText(Mid1.Y.ToString, CType(11, ENUM_FIELD_TYPES), 0)
                cmd.PutText(Mid1.Z.ToString, CType(12, ENUM_FIELD_TYPES), 0)
                cmd.PutText(Mid2.X.ToString, CType(13, ENUM_FIELD_TYPES), 0)
                cmd.PutText(Mid2.Y.ToString, CType(14, ENUM_FIELD_TYPES), 0)
                cmd.PutText(Mid2.Z.ToString, CType(15, ENUM_FIELD_TYPES), 0)
                cmd.PutText(Vector1.I.ToString(F), CType(310, ENUM_FIELD_TYPES), 0)
                cmd.PutText(Vector1.J.ToString(F), CType(311, ENUM_FIELD_TYPES), 0)
                cmd.PutText(Vector1.K.ToString(F), CType(312, ENUM_FIELD_TYPES), 0)
                cmd.PutText(Vector2.I.ToString(F), CType(313, ENUM_FIELD_TYPES), 0)
                cmd.PutText(Vector2.J.ToString(F), CType(314, ENUM_FIELD_TYPES), 0)
                cmd.PutText(Vector2.K.ToString(F), CType(315, ENUM_FIELD_TYPES), 0)
                ' RefID_2 is written to reference slot 1 and RefID_1 to slot 2, so the slot order
                ' is the reverse of the parameter order.
                cmd.PutText(RefID_2, CType(3, ENUM_FIELD_TYPES), 1)
                cmd.PutText(RefID_1, CType(3, ENUM_FIELD_TYPES), 2)

                cmd.SetToggleString(1, CType(39, ENUM_FIELD_TYPES), 0) 'Projection Origin: 1=XY, 2=YZ, 3=XZ, 4=None
                cmd.SetToggleString(2, CType(50, ENUM_FIELD_TYPES), 0) 'Coeffizient1
                cmd.SetToggleString(2, CType(131, ENUM_FIELD_TYPES), 0) 'Coeffizient2
                cmd.SetToggleString(1, CType(794, ENUM_FIELD_TYPES), 0) 'Line Direction
                cmd.SetToggleString(1, CType(145, ENUM_FIELD_TYPES), 0) 'Rotation
                cmd.PutText("3", CType(137, ENUM_FIELD_TYPES), 0) ' Format Distance to Origin: 1=X, 2=Y, 3=Z, 4=XY, 5=XZ, 6=YZ, 7=XYZ
                cmd.SetToggleString(1, CType(431, ENUM_FIELD_TYPES), 0) '1=close to plane 1, 2=close to plane 2
                cmd.PutText("0", CType(83, ENUM_FIELD_TYPES), 0) 'Distance to Origin
                ' The command is redrawn only after all fields and toggles are set, so the display
                ' shows the final state.
                cmd.ReDraw()

                ' The ID is assigned only at this point, so a non-empty result means every PutText
                ' and SetToggleString call above completed.
                Schreibe_CONST_BF_LINE = sConstLineID

            End With

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_CONST_BF_LINE")
        End Try

    End Function

    ''' <summary>
    ''' Adds a plane construction that references every feature of the OPR in execution order, then
    ''' evaluates and computes it. On success it returns the new command. On failure it shows a
    ''' warning box and returns Nothing, while cmd may already point to the partly filled command.
    ''' </summary>
    Public Function Schreibe_CONST_BF_PLANE(ByRef cmd As PCDLRN.Command, ByVal OPR As CSV_OPR,
                                                                    ByVal ArmAssignment As ENUM_ARMASSIGNMENT) As PCDLRN.Command

        Schreibe_CONST_BF_PLANE = Nothing

        Try

            With cmd.Parent
                cmd = .Add(CType(571, OBTYPE), True)

                'Assign Arm
                Call Sub_AssignArm(cmd, ArmAssignment, False)

                cmd.Marked = True
                cmd.PutText(OPR.Name, CType(2, ENUM_FIELD_TYPES), 0)

                ' The feature command is taken before the references are set, and it is used for
                ' Evaluate only after the loop.
                Dim fc As PCDLRN.FeatCmd = cmd.FeatureCommand

                For Each feature In OPR.FeatureInExecutionOrder
                    ' Each name is resolved against the current part program, so the plane
                    ' references the ID the feature has there now.
                    Dim featureNameToUse As String = feature.Get_CurrentIDFromPartProgram(cmd.Parent)

                    ' Slots are 1-based and come from IndexOf, which finds the first match. With
                    ' the list [A, B, A], the writes go to slots 1, 2 and then 1 again.
                    cmd.SetExpression(featureNameToUse,
                                CType(3, ENUM_FIELD_TYPES),
                                OPR.FeatureInExecutionOrder.IndexOf(feature) + 1)
                Next

                ' Evaluation and Compute run only after all references are in place, so the plane
                ' is solved from the complete feature set.
                fc.Evaluate(CType(3, EVALUATION_TYPES))

                cmd.Compute()
                cmd.ReDraw()

                Return cmd

            End With

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Schreibe_DMISLikeToPP - Schreibe_CONST_BF_PLANE()", MessageBoxButtons.OK, MessageBoxIcon.Warning)

        End Try

    End Function

    ''' <summary>
    ''' Returns the ID of the command passed in, or the empty string if reading it throws.
    ''' </summary>
    Private Function Schreibe_MeasuredPointFeature(ByRef cmd As PCDLRN.Command, ByVal X As Double, ByVal Y As Double, ByVal Z As Double,
                                        ByVal I As Double, ByVal J As Double, ByVal K As Double, Optional ByVal RMeasFeature As String = "<Current Alignment>") As String

        Schreibe_MeasuredPointFeature = String.Empty

        Try


            With cmd.Parent

                Schreibe_MeasuredPointFeature = cmd.ID

            End With

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_MeasuredPointFeature")
        End Try

    End Function

#End Region


#Region "Section 3 : DIMENSION FEATURE WRITING COMMANDS"


    ''' <summary>
    ''' Builds four dimension IDs, optionally inserts a command between the first two OPR features,
    ''' and writes one distance dimension for each tolerance of type "10", "11", "12" or "4" whose
    ''' OutputFlag is "1". The returned list always holds four IDs once the names are built, whether
    ''' or not each dimension was written.
    ''' </summary>
    Public Function Schreibe_AlleVierAbstandMerkmale(ByRef cmd As PCDLRN.Command, ByVal curOPR As CSV_OPR, ByVal curCSVFeature As ClsCSVFeature, Optional ByVal IsWrite_PO_Points As Boolean = False) As List(Of String)

        Schreibe_AlleVierAbstandMerkmale = New List(Of String)
        Dim sUsedMeth As String = String.Format("{0} - {1}", ConstClassName, "Schreibe_AlleVierAbstandMerkmale")

        Try

            With cmd.Parent

                Dim sDimXID, sDimYID, sDimZID, sDim3DID As String
                ' This takes the 12th character of the name. A name shorter than 12 characters
                ' throws here, the Catch shows a warning, and the caller gets an empty list.
                Dim strTypeSubstring As String = curCSVFeature.CSVFeatureName.Substring(11, 1)

                ' The PO-point flag forces the shared-ID branch, but the Substring above still
                ' runs first, so short names fail anyway.
                If IsWrite_PO_Points = True Then
                    strTypeSubstring = "L"
                End If

                ' For example, "FEATURE0001X" gives four identical IDs, "FEATURE0001X", while
                ' "FEATURE0001A" gives "FEATURE0001AX", "FEATURE0001AY", "FEATURE0001AZ" and
                ' "FEATURE0001AD".
                If strTypeSubstring = "X" OrElse strTypeSubstring = "Y" OrElse strTypeSubstring = "Z" OrElse strTypeSubstring = "L" Then

                    sDimXID = curCSVFeature.CSVFeatureName
                    sDimYID = curCSVFeature.CSVFeatureName
                    sDimZID = curCSVFeature.CSVFeatureName
                    sDim3DID = curCSVFeature.CSVFeatureName
                Else

                    sDimXID = curCSVFeature.CSVFeatureName & "X"
                    sDimYID = curCSVFeature.CSVFeatureName & "Y"
                    sDimZID = curCSVFeature.CSVFeatureName & "Z"
                    sDim3DID = curCSVFeature.CSVFeatureName & "D"
                End If

                ' All four IDs are added before any dimension is written, so a later failure still
                ' returns the full list.
                Schreibe_AlleVierAbstandMerkmale.Add(sDimXID)
                Schreibe_AlleVierAbstandMerkmale.Add(sDimYID)
                Schreibe_AlleVierAbstandMerkmale.Add(sDimZID)
                Schreibe_AlleVierAbstandMerkmale.Add(sDim3DID)

                ' Module state not set here decides whether the insertion-point and reference
                ' locks are removed.
                If m_IsXMLFileAskedFor = False Then
                    .DeleteInsertionPointLock()
                    .DeleteReferenceLock()

                End If

                'nach verbinden Befehl einfügen
                Dim bIsConnectCommandNeeded As Boolean = False
                ' Two features are needed. With fewer, Item(1) throws, the Catch reports it, and
                ' no dimensions are written.
                Dim cmdNoMasterSlavePt As PCDLRN.Command = .Item(curOPR.FeatureInExecutionOrder.Item(0).CSVFeatureName)
                Dim cmdNoMasterSlavePt2 As PCDLRN.Command = .Item(curOPR.FeatureInExecutionOrder.Item(1).CSVFeatureName)
                If cmdNoMasterSlavePt IsNot Nothing AndAlso cmdNoMasterSlavePt2 IsNot Nothing Then
                    ' The extra command is inserted only when one feature is on the master arm and
                    ' the other is on the slave arm, in either order. Two features on the same arm
                    ' get nothing.
                    If cmdNoMasterSlavePt.MasterArm = True AndAlso cmdNoMasterSlavePt2.SlaveArm = True Then
                        bIsConnectCommandNeeded = True
                    ElseIf cmdNoMasterSlavePt.SlaveArm = True AndAlso cmdNoMasterSlavePt2.MasterArm = True Then
                        bIsConnectCommandNeeded = True
                    End If
                    If bIsConnectCommandNeeded = True Then
                        ' The new command becomes cmd, so the workplane, comment and dimension
                        ' commands that follow are placed relative to it.
                        cmd = .Add(CType(157, OBTYPE), True)

                    End If
                End If

                ' The tolerances come from the OPR's CSVFeature, but the comments and arm
                ' assignment come from the curCSVFeature parameter. Without that CSVFeature or its
                ' TG, only the ID list and the optional inserted command are produced.
                If curOPR.CSVFeature IsNot Nothing Then

                    If curOPR.CSVFeature.TG IsNot Nothing Then

                        ' OutputFlag must equal "1" exactly, since String.Equals is ordinal and
                        ' case-sensitive. Any other value skips this axis.
                        Dim TolX = curOPR.CSVFeature.TG.TolItems.FindByType("10")

                        If TolX IsNot Nothing Then
                            If String.Equals(TolX.OutputFlag, "1") Then
                                ' The workplane command comes before the comment and the
                                ' dimension. X and Y pass axis type 0, while Z below passes 1.
                                Schreibe_ActiveWorkplane(cmd, CType(0, ENUM_AXIS_TYPE), curCSVFeature.ArmAssignment)
                                Schreibe_KommentarzeilenFürCSVFeature(cmd, curCSVFeature, Nothing)
                                ' A returned ID that differs from the requested one throws and
                                ' stops the remaining axes. This includes the empty string that
                                ' Schreibe_Abstand returns after its own warning box, so the outer
                                ' Catch then shows a second box.
                                If Schreibe_Abstand(cmd, sDimXID, curOPR.FeatureInExecutionOrder(0).IDFullNameInPP(cmd.Parent),
                                                                curOPR.FeatureInExecutionOrder(1).IDFullNameInPP(cmd.Parent), curCSVFeature, "2D", "XAXIS") <> sDimXID Then
                                    Throw New Exception("Couldn't write Dimension Command: " & sDimXID & vbNewLine &
                                                        "Dimension ID already exists in current pp")
                                End If

                            End If
                        End If

                        Dim TolY = curOPR.CSVFeature.TG.TolItems.FindByType("11")

                        If TolY IsNot Nothing Then
                            If String.Equals(TolY.OutputFlag, "1") Then
                                Schreibe_ActiveWorkplane(cmd, CType(0, ENUM_AXIS_TYPE), curCSVFeature.ArmAssignment)
                                Schreibe_KommentarzeilenFürCSVFeature(cmd, curCSVFeature, Nothing)
                                If Schreibe_Abstand(cmd, sDimYID, curOPR.FeatureInExecutionOrder(0).IDFullNameInPP(cmd.Parent),
                                                                    curOPR.FeatureInExecutionOrder(1).IDFullNameInPP(cmd.Parent), curCSVFeature, "2D", "YAXIS") <> sDimYID Then
                                    Throw New Exception("Couldn't write Dimension Command: " & sDimYID & vbNewLine &
                                                        "Dimension ID already exists in current pp")
                                End If
                            End If
                        End If

                        Dim TolZ = curOPR.CSVFeature.TG.TolItems.FindByType("12")

                        If TolZ IsNot Nothing Then
                            If String.Equals(TolZ.OutputFlag, "1") Then
                                Schreibe_ActiveWorkplane(cmd, CType(1, ENUM_AXIS_TYPE), curCSVFeature.ArmAssignment)
                                Schreibe_KommentarzeilenFürCSVFeature(cmd, curCSVFeature, Nothing)
                                If Schreibe_Abstand(cmd, sDimZID, curOPR.FeatureInExecutionOrder(0).IDFullNameInPP(cmd.Parent),
                                                                curOPR.FeatureInExecutionOrder(1).IDFullNameInPP(cmd.Parent), curCSVFeature, "2D", "ZAXIS") <> sDimZID Then
                                    Throw New Exception("Couldn't write Dimension Command: " & sDimZID & vbNewLine &
                                                        "Dimension ID already exists in current pp")
                                End If
                            End If
                        End If

                        ' The 3D distance is not preceded by a workplane command, only by the
                        ' comment lines.
                        Dim Tol3D = curOPR.CSVFeature.TG.TolItems.FindByType("4")

                        If Tol3D IsNot Nothing Then

                            If String.Equals(Tol3D.OutputFlag, "1") Then
                                Schreibe_KommentarzeilenFürCSVFeature(cmd, curCSVFeature, Nothing)
                                If Schreibe_Abstand(cmd, sDim3DID, curOPR.FeatureInExecutionOrder(0).IDFullNameInPP(cmd.Parent),
                                                    curOPR.FeatureInExecutionOrder(1).IDFullNameInPP(cmd.Parent), curCSVFeature, "3D", "NONE") <> sDim3DID Then
                                    Throw New Exception("Couldn't write Dimension Command: " & sDim3DID & vbNewLine &
                                                        "Dimension ID already exists in current pp")
                                End If
                            End If
                        End If

                    End If

                End If

            End With

        Catch ex As Exception
            MessageBox.Show(ex.Message, sUsedMeth, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Function

    ''' <summary>
    ''' Adds a 2D or 3D distance dimension for two reference features and sets its axis, toggles and
    ''' tolerance limits. It returns the ID read back from the new command. An unknown sType2D3D
    ''' throws before any command is added, and any exception yields the empty string after a
    ''' warning box.
    ''' </summary>
    Public Function Schreibe_Abstand(ByRef cmd As PCDLRN.Command, ByVal sDimID As String, ByVal sRefFeat1 As String,
                        ByVal sRefFeat2 As String, ByVal curCSVFeature As ClsCSVFeature, ByVal sType2D3D As String, Optional ByVal sAxis As String = "NONE") As String

        Schreibe_Abstand = String.Empty
        Dim sUsedMeth As String = String.Format("{0} - {1}", ConstClassName, "Schreibe_Abstand")
        Try

            With cmd.Parent

                ' These defaults stay in effect only if sAxis matches none of the four cases.
                ' Otherwise GetToleranceForAxisByAxisID resets them and may overwrite them.
                Dim sLowTol As String = "-5.0"
                Dim sUppTol As String = "5.0"
                Dim DimCMD As PCDLRN.DimensionCmd

                Select Case sType2D3D

                    Case "2D"
                        cmd = .Add(CType(1107, OBTYPE), True)
                        Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                    Case "3D"
                        cmd = .Add(CType(1106, OBTYPE), True)
                        Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                    Case Else
                        Throw New Exception("Unknown sType2D3D: " & sType2D3D)

                End Select

                cmd.Marked = True
                DimCMD = cmd.DimensionCommand

                ' sAxis selects both the dimension axis and the tolerance type: XAXIS uses "10",
                ' YAXIS "11", ZAXIS "12" and NONE "4", the same codes the caller checks. Any other
                ' value leaves the axis as the new command set it.
                Select Case sAxis
                    Case "XAXIS"


                        DimCMD.AXIS = CType(1, ENUM_DIM_AXISTYPE)

                        GetToleranceForAxisByAxisID(curCSVFeature, "10", sUppTol, sLowTol)

                        ' CDbl converts using the current culture. A value it cannot convert
                        ' throws here, after the dimension command already exists, and the
                        ' function then returns the empty string.
                        Dim sDiffCAD_MID As String = System.Math.Abs(CDbl(curCSVFeature.X) - CDbl(curCSVFeature.I)).ToString


                    Case "YAXIS"

                        DimCMD.AXIS = CType(2, ENUM_DIM_AXISTYPE)


                        GetToleranceForAxisByAxisID(curCSVFeature, "11", sUppTol, sLowTol)


                        Dim sDiffCAD_MID As String = System.Math.Abs(CDbl(curCSVFeature.Y) - CDbl(curCSVFeature.J)).ToString

                    Case "ZAXIS"

                        DimCMD.AXIS = CType(3, ENUM_DIM_AXISTYPE)
                        GetToleranceForAxisByAxisID(curCSVFeature, "12", sUppTol, sLowTol)
                        Dim sDiffCAD_MID As String = System.Math.Abs(CDbl(curCSVFeature.Z) - CDbl(curCSVFeature.K)).ToString


                    Case "NONE"


                        DimCMD.AXIS = CType(0, ENUM_DIM_AXISTYPE)
                        GetToleranceForAxisByAxisID(curCSVFeature, "4", sUppTol, sLowTol)
                        Dim sDiffCAD_MID As String = curCSVFeature.Var1


                End Select
                Dim tmpCmd = .Item(sDimID)


                ' The ID is written after the axis is set. The references below are set with
                ' SetExpression, not with PutText as in the construction line.
                cmd.PutText(sDimID, CType(2, ENUM_FIELD_TYPES), 0)

                cmd.SetExpression(sRefFeat1, CType(3, ENUM_FIELD_TYPES), 1)
                cmd.SetExpression(sRefFeat2, CType(3, ENUM_FIELD_TYPES), 2)

                cmd.SetToggleString(2, CType(170, ENUM_FIELD_TYPES), 0) 'plus_minus_sense
                cmd.SetToggleString(1, CType(171, ENUM_FIELD_TYPES), 0) 'standarddeviation
                cmd.SetToggleString(2, CType(172, ENUM_FIELD_TYPES), 0) 'onlychoosedirectionevaluatefor
                cmd.SetToggleString(1, CType(162, ENUM_FIELD_TYPES), 0) 'x
                cmd.SetToggleString(1, CType(163, ENUM_FIELD_TYPES), 0) 'y
                cmd.SetToggleString(3, CType(165, ENUM_FIELD_TYPES), 0) 'reference to z

                cmd.PutText("M", CType(132, ENUM_FIELD_TYPES), 0)
                ' The limits are passed on as the strings read from the tolerance item, with no
                ' numeric conversion or check.
                cmd.PutText(sUppTol, CType(167, ENUM_FIELD_TYPES), 0)
                cmd.PutText(sLowTol, CType(168, ENUM_FIELD_TYPES), 0)


                ' The ID is read back from the command instead of being copied from sDimID, so the
                ' caller can detect when the part program assigned a different ID.
                Schreibe_Abstand = cmd.ID

            End With

        Catch ex As Exception
            MessageBox.Show(ex.Message, sUsedMeth, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Function

    ''' <summary>
    ''' Always overwrites both ByRef limits. They are first reset to "5.0" and "-5.0", then replaced
    ''' by the Upper and Lower of the first tolerance item found with the given type. With no TG or
    ''' no matching item, the caller gets "5.0" and "-5.0".
    ''' </summary>
    Private Sub GetToleranceForAxisByAxisID(ByVal curCSVFeature As ClsCSVFeature, ByVal sAxisID As String, ByRef sUppTol As String, ByRef sLowTol As String)

        Try

            sUppTol = "5.0"
            sLowTol = "-5.0"

            If curCSVFeature.TG IsNot Nothing Then

                Dim Tol As CSV_TOL = curCSVFeature.TG.TolItems.FindByType(sAxisID)
                If Tol IsNot Nothing Then

                    sLowTol = Tol.Lower
                    sUppTol = Tol.Upper

                End If

            End If

        Catch ex As Exception

            Dim sUsedMeth As String = String.Format("{0} - {1}", ConstClassName, "GetToleranceForAxisByAxisID")
            MessageBox.Show(ex.Message, sUsedMeth, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Sub

    ''' <summary>
    ''' When the feature has text items, inserts one comment command directly after cmd and writes
    ''' each item as a line. If a VW feature is given, it also records the comment there. The result
    ''' holds at most one comment. With no text, nothing is added, cmd is unchanged and the list is
    ''' empty.
    ''' </summary>
    Public Function Schreibe_KommentarzeilenFürCSVFeature(ByRef cmd As PCDLRN.Command, ByRef CSVFeature As ClsCSVFeature,
                                                          ByRef VWFeature As ClsVWFeature) As List(Of PCDLRN.Comment)

        Schreibe_KommentarzeilenFürCSVFeature = New List(Of PCDLRN.Comment)

        Try

            With cmd.Parent

                If CSVFeature.TXT IsNot Nothing Then

                    If CSVFeature.TXT.Items.Count <> 0 Then

                        ' Moving the insertion point after cmd makes the comment land immediately
                        ' after the current command. The ByRef cmd then points at the comment, so
                        ' the caller's next command follows it.
                        .InsertionPointAfter(cmd)
                        cmd = .Add(CType(170, OBTYPE), True)
                        Call Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                        ' The comment goes into the result before its lines are written, so a
                        ' later failure still returns it to the caller.
                        Schreibe_KommentarzeilenFürCSVFeature.Add(cmd.CommentCommand)

                        If CSVFeature.IsPOVectorPointInsideAlignmentLoop AndAlso CSVFeature.IsInReplaceByFeatureMode Then
                            'if this point is inside an alignment loop and the current alignment is a rpl by element alignment
                            'then create a special comment and set the z value comment toggle to "MP ID ()"
                            cmd.SetToggleString(4, CType(190, ENUM_FIELD_TYPES), 0)
                        Else

                            cmd.SetToggleString(2, CType(190, ENUM_FIELD_TYPES), 0)

                        End If
                        Dim curCSVFeatureCurrentCommentCommand As PCDLRN.Comment = cmd.CommentCommand

                        If VWFeature IsNot Nothing Then
                            'Write comment also in VWFeature
                            If VWFeature.ChangeManagerLocationDimensionCommand Is Nothing Then
                                VWFeature.ChangeManagerLocationDimensionCommand = New ChangeManager_LocationDimensionCommand()
                            End If
                            VWFeature.ChangeManagerLocationDimensionCommand.Comments.Add(curCSVFeatureCurrentCommentCommand)
                        End If
                        Dim IndexComment As Integer = 0

                        For Each strItem As String In CSVFeature.TXT.Items

                            IndexComment += 1
                            ' Null or empty items become a single space, so every item still fills
                            ' its own numbered line.
                            If String.IsNullOrEmpty(strItem) Then strItem = " "
                            ' This applies only when the current alignment ID is exactly "WKS_".
                            ' Replace removes every occurrence, not just the prefix: with the name
                            ' "P1", the item "MP P1 (x)" becomes " (x)".
                            If String.Equals(.CurrentAlignment.ID, "WKS_") Then
                                If strItem IsNot Nothing Then
                                    If strItem.StartsWith("MP " & CSVFeature.CSVFeatureName) Then
                                        strItem = strItem.Replace("MP " & CSVFeature.CSVFeatureName, "")
                                    End If
                                End If

                            End If
                            curCSVFeatureCurrentCommentCommand.SetLine(IndexComment, strItem)

                        Next

                        ' The comment is marked and redrawn only after all lines are written, so
                        ' the display shows the complete text.
                        cmd.Marked = True
                        cmd.ReDraw()

                    End If

                End If

            End With


        Catch ex As Exception

            Dim sUsedMeth As String = String.Format("{0} - {1}", ConstClassName, "Schreibe_KommentarzeilenFürCSVFeature")
            System.Windows.Forms.MessageBox.Show(ex.Message, sUsedMeth, MessageBoxButtons.OK, MessageBoxIcon.Warning)

        End Try

    End Function

#End Region

End Module
End Namespace
