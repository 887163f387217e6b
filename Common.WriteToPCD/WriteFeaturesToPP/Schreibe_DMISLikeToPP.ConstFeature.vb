' Adds constructed-feature commands to a part program through the PCDLRN automation objects. Each
' function first moves the command list's insertion point behind the passed command. It then adds
' a new command of the requested type and fills its ID, its reference IDs, the caller's field
' texts and a fixed set of toggles. Next it evaluates or fills nominals, computes, redraws and
' moves the insertion point past the new command, so consecutive calls append in order. Cmd is
' ByRef, so once o.Add has run the caller's variable holds the new command, even if a later step
' throws and the function returns Nothing.
Imports IppDMSServiceLibrary.IDMSService
Imports Common.BasisKlassen.WAI.Structures
Imports Common.WriteToPCD.WriteFeaturesToPP.ToolProperties
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.Math
Imports Common.Math.WAI
Imports Common.Math.WAI.Utilities
Imports Common.PCDWrapper
Imports Common.ProcessThePPCommands
Imports Common.WriteToPCD.Write_FeatureCommands.Write_FeatureCommands
Imports Common.WriteToPCD.WriteFeaturesToPP.Util
Imports PCDLRN
Imports Common.Math.WAI.Structures.Vektor3
Imports Common.WriteToPCD.WriteFeaturesToPP.GetID
Imports Common.SerializableCommentClasses

Namespace WriteFeaturesToPP
    Partial Public Module Schreibe_DMISLikeToPP


        ''' <summary>
        ''' Uses sFeatureID as the ID when it is not empty; otherwise GetNextID draws one from the
        ''' CSV feature by category. Cone, cylinder and sphere share the slot counter. Angles and
        ''' intersections share the plane counter. For an unlisted type without an ID, the warning
        ''' does not stop the method, and the command is still added with the empty ID.
        ''' </summary>
        Public Function Schreibe_CONST_FEATURE(ByRef Cmd As Command,
                                       ByVal CONST_FEATURE_OBTYPE As OBTYPE,
                                       ByVal sArrRefID As List(Of String),
                                       ByVal ArmAssignment As ENUM_ARMASSIGNMENT,
                                       ByVal sFeatureID As String,
                                       ByVal CSVFeature As ClsCSVFeature,
                                       ByVal ListOfPutTextItems As List(Of PutTextItem),
                                       Optional ByVal IsUserDefinedTheos As Boolean = False) As Command
            Dim sValue As String = Nothing
            Dim AxisType As ENUM_AXIS_TYPE = Nothing
            Dim o As Commands = Nothing
            Dim sID As String

            Try
                ' The insertion point must sit after Cmd before o.Add, otherwise the new feature
                ' lands wherever the list's insertion point happened to be.
                o = Cmd.Parent
                o.InsertionPointAfter(Cmd)

                sID = sFeatureID

                If String.IsNullOrEmpty(sFeatureID) Then
                    Select Case CONST_FEATURE_OBTYPE
                        Case OBTYPE.kPoint, OBTYPE.kPoint_Polar, OBTYPE.kPointAlongCircle, OBTYPE.kPointOnCone, OBTYPE.kPointOnSphere
                            sID = GetNextID(CSVFeature, ENUM_GETNEXTID_TYPE.POINT)
                        Case OBTYPE.kAngle, OBTYPE.kAngle_Bisect, OBTYPE.kAngle3Pt, OBTYPE.kIntersect, OBTYPE.kPlane
                            sID = GetNextID(CSVFeature, ENUM_GETNEXTID_TYPE.PLANE)
                        Case OBTYPE.kCircumcircle, OBTYPE.kCircumcircle3Pt
                            sID = GetNextID(CSVFeature, ENUM_GETNEXTID_TYPE.CIRCLE)
                        Case OBTYPE.kSlot, OBTYPE.kCone, OBTYPE.kCylinder, OBTYPE.kSphere
                            sID = GetNextID(CSVFeature, ENUM_GETNEXTID_TYPE.SLOT)
                        Case OBTYPE.kLine
                            'In csv file the ids are without L/R - they are not unique => id will later be proberbly changed (in readcsvfile())
                            sID = GetNextID(CSVFeature, ENUM_GETNEXTID_TYPE.LINE)
                        Case Else
                            MessageBox.Show("Not yet supported: " & CONST_FEATURE_OBTYPE.ToString,
                                            "Schreibe_DMISLikeToPP - Schreibe_CONST_FEATURE()", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End Select
                End If

                ' Replaces the caller's command reference with the newly added one; every
                ' following field write targets this new command.
                Cmd = o.Add(CONST_FEATURE_OBTYPE, True)
                Cmd.Marked = True

                ' dhyphstr01 is the feature's own ID field; the reference IDs go to the similarly
                ' spelled dhypstr01.
                Cmd.PutText(sID, ENUM_FIELD_TYPES.dhyphstr01)

                Cmd.SetToggleString(CInt(ENUM_AUTO_MAN.Manuel), ENUM_FIELD_TYPES.delement16)

                ' With one reference the overload without an index is used; with several, each
                ' gets its 1-based position, e.g. {"P1","P2"} gives SetExpression("P1",…,1) and
                ' SetExpression("P2",…,2). An empty list writes no references.
                For iCount As Integer = 1 To sArrRefID.Count Step 1
                    sValue = sArrRefID.Item(iCount - 1)
                    If sArrRefID.Count = 1 Then
                        'Just one RefID
                        Cmd.SetExpression(sValue, ENUM_FIELD_TYPES.dhypstr01)
                    Else
                        Cmd.SetExpression(sValue, ENUM_FIELD_TYPES.dhypstr01, iCount)
                    End If
                Next

                ' Caller-supplied field texts are applied here, before the fixed toggles below, so
                ' any item aimed at dtoggstring07, delement09, delement39 or delement74 is
                ' overwritten.
                For Each item In ListOfPutTextItems
                    Cmd.PutText(item.Value, item.FIELD_TYPE, item.Index)
                Next

                ' Measured theoreticals use the average-with-tolerance evaluation; the
                ' user-defined branch further down sets the nominal-without-tolerance type
                ' instead.
                If Not IsUserDefinedTheos Then
                    Cmd.SetToggleString(CInt(ENUM_EVALUATIONTYPE_CONST_FEATURE.AvgValueTol), ENUM_FIELD_TYPES.dtoggstring07)
                End If

                ' The axis type comes from the unflipped surface vector; the toggle index is the
                ' enum value plus one, so an axis value of 0 selects toggle 1.
                AxisType = GetPCDLevelAxisForVW(CSVFeature.UnflippedSurfaceVector)
                Cmd.SetToggleString(1 + CInt(AxisType), ENUM_FIELD_TYPES.delement09)

                Cmd.SetToggleString(CInt(ENUM_LEVEL_OR_TO_ROUND.TemporaryLevel), ENUM_FIELD_TYPES.delement39)

                Cmd.SetToggleString(CInt(ENUM_LEVEL_OR_TO_ROUND.UseRawMeasuredPoints), ENUM_FIELD_TYPES.delement74)


                ' Without user-defined theoreticals the feature is taught from its references.
                ' Otherwise the CSV position X/Y/Z and direction I/J/K are copied into both the 00
                ' and the 01 coordinate and vector sets.
                If Not IsUserDefinedTheos Then
                    Cmd.FeatureCommand.Evaluate(FCMD_TEACH)
                Else
                    Cmd.SetToggleString(CInt(ENUM_EVALUATIONTYPE_CONST_FEATURE.NominalWithoutTol), ENUM_FIELD_TYPES.dtoggstring07)
                    Cmd.PutText(CSVFeature.X, ENUM_FIELD_TYPES.dcoordinatex00)
                    Cmd.PutText(CSVFeature.Y, ENUM_FIELD_TYPES.dcoordinatey00)
                    Cmd.PutText(CSVFeature.Z, ENUM_FIELD_TYPES.dcoordinatez00)
                    Cmd.PutText(CSVFeature.I, ENUM_FIELD_TYPES.dvectori00)
                    Cmd.PutText(CSVFeature.J, ENUM_FIELD_TYPES.dvectorj00)
                    Cmd.PutText(CSVFeature.K, ENUM_FIELD_TYPES.dvectork00)
                    Cmd.PutText(CSVFeature.X, ENUM_FIELD_TYPES.dcoordinatex01)
                    Cmd.PutText(CSVFeature.Y, ENUM_FIELD_TYPES.dcoordinatey01)
                    Cmd.PutText(CSVFeature.Z, ENUM_FIELD_TYPES.dcoordinatez01)
                    Cmd.PutText(CSVFeature.I, ENUM_FIELD_TYPES.dvectori01)
                    Cmd.PutText(CSVFeature.J, ENUM_FIELD_TYPES.dvectorj01)
                    Cmd.PutText(CSVFeature.K, ENUM_FIELD_TYPES.dvectork01)
                End If

                ' Runs after the theoretical values, so for a plane the 00 centre is reset to
                ' 0,0,0 even when the CSV coordinates were just written there. Circumcircles and
                ' slots get toggle 2 on dtoggstring10.
                Select Case CONST_FEATURE_OBTYPE
                    Case OBTYPE.kPlane
                        Cmd.PutText("0", ENUM_FIELD_TYPES.dcoordinatex00)
                        Cmd.PutText("0", ENUM_FIELD_TYPES.dcoordinatey00)
                        Cmd.PutText("0", ENUM_FIELD_TYPES.dcoordinatez00)
                    Case OBTYPE.kCircumcircle, OBTYPE.kCircumcircle3Pt, OBTYPE.kSlot
                        Cmd.SetToggleString(2, ENUM_FIELD_TYPES.dtoggstring10)
                    Case Else
                End Select

                ' Compute and ReDraw follow all field writes so the result reflects them. The
                ' insertion point then moves behind the new command for the next write.
                Cmd.Compute()
                Cmd.ReDraw()
                o.InsertionPointAfter(Cmd)
                Return Cmd

            Catch ex As Exception
                ' After the message the function falls through without a Return and yields
                ' Nothing.
                GenericExeptionMessage(ex, NameOf(Schreibe_CONST_FEATURE))
            End Try

        End Function


        ''' <summary>
        ''' Takes an explicit centre and vector in addition to the first variant's inputs. When no
        ''' ID is supplied, Get_NextAvailable_IDInPartProgram builds one from an "L" or "R" prefix,
        ''' a settings ID stem, a settings counter and the command list. An arm value other than
        ''' Left or Rechts leaves the ID empty.
        ''' </summary>
        Public Function Schreibe_CONST_FEATURE_2(ByRef Cmd As Command,
                                       ByVal CONST_FEATURE_OBTYPE As OBTYPE,
                                       ByVal Center As Common.Math.WAI.Point,
                                       ByVal Vector As Common.Math.WAI.Vektor3,
                                       ByVal sArrRefID As List(Of String),
                                       ByVal ArmAssignment As ENUM_ARMASSIGNMENT,
                                       ByVal sFeatureID As String,
                                       ByVal CSVFeature As ClsCSVFeature,
                                       ByVal ListOfPutTextItems As List(Of PutTextItem),
                                       Optional ByVal IsUserDefinedTheos As Boolean = False) As Command
            Dim sValue As String = Nothing
            Dim AxisType As ENUM_AXIS_TYPE = Nothing
            Dim o As Commands = Nothing
            Dim ID As String = Nothing
            Dim FeatureCommand As FeatCmd = Nothing
            ' Title for the error message box in the Catch block.
            Dim SubProgName As String = $"{ConstClassName} - {NameOf(Schreibe_CONST_FEATURE_2)}"

            Try
                o = Cmd.Parent
                o.InsertionPointAfter(Cmd)

                ID = sFeatureID

                If String.IsNullOrEmpty(sFeatureID) Then
                    Select Case CONST_FEATURE_OBTYPE
                        Case OBTYPE.kPoint, OBTYPE.kPoint_Polar, OBTYPE.kPointAlongCircle
                            ' Point IDs take the arm from CSVFeature, while every other kind below
                            ' uses the ArmAssignment parameter; the two can differ.
                            Select Case CSVFeature.ArmAssignment
                                Case ENUM_ARMASSIGNMENT.Left
                                    ID = GetID.Get_NextAvailable_IDInPartProgram("L", My.Settings.ConstPointID, My.Settings.CounterPoint_L, o)
                                Case ENUM_ARMASSIGNMENT.Rechts
                                    ID = GetID.Get_NextAvailable_IDInPartProgram("R", My.Settings.ConstPointID, My.Settings.CounterPoint_R, o)
                            End Select
                        Case OBTYPE.kPlane, OBTYPE.kPlane_Theoretical, OBTYPE.kAngle, OBTYPE.kIntersect, OBTYPE.kPerpendicularAtPoint
                            Select Case ArmAssignment
                                Case ENUM_ARMASSIGNMENT.Left
                                    ID = GetID.Get_NextAvailable_IDInPartProgram("L", My.Settings.ConstPlaneID, My.Settings.CounterPlane_L, o)
                                Case ENUM_ARMASSIGNMENT.Rechts
                                    ID = GetID.Get_NextAvailable_IDInPartProgram("R", My.Settings.ConstPlaneID, My.Settings.CounterPlane_R, o)
                            End Select
                        Case OBTYPE.kCircumcircle, OBTYPE.kCircumcircle3Pt
                            Select Case ArmAssignment
                                Case ENUM_ARMASSIGNMENT.Left
                                    ID = GetID.Get_NextAvailable_IDInPartProgram("L", My.Settings.ConstMeasCircleID, My.Settings.CounterConstCircle_L, o)
                                Case ENUM_ARMASSIGNMENT.Rechts
                                    ID = GetID.Get_NextAvailable_IDInPartProgram("R", My.Settings.ConstMeasCircleID, My.Settings.CounterConstCircle_R, o)
                            End Select
                        ' Slots, cylinders and cones share the slot stem and counters.
                        Case OBTYPE.kSlot, OBTYPE.kCylinder, OBTYPE.kCone
                            Select Case ArmAssignment
                                Case ENUM_ARMASSIGNMENT.Left
                                    ID = GetID.Get_NextAvailable_IDInPartProgram("L", My.Settings.ConstSlotID, My.Settings.CounterSlot_L, o)
                                Case ENUM_ARMASSIGNMENT.Rechts
                                    ID = GetID.Get_NextAvailable_IDInPartProgram("R", My.Settings.ConstSlotID, My.Settings.CounterSlot_R, o)
                            End Select

                        Case OBTYPE.kLine
                            Select Case ArmAssignment
                                Case ENUM_ARMASSIGNMENT.Left
                                    ID = GetID.Get_NextAvailable_IDInPartProgram("L", My.Settings.ConstLineID, My.Settings.CounterLine_L, o)
                                Case ENUM_ARMASSIGNMENT.Rechts
                                    ID = GetID.Get_NextAvailable_IDInPartProgram("R", My.Settings.ConstLineID, My.Settings.CounterLine_R, o)
                            End Select
                        Case Else
                            MessageBox.Show("Not yet supported: " & CONST_FEATURE_OBTYPE.ToString,
                                            "Schreibe_DMISLikeToPP - Schreibe_CONST_FEATURE()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End Select
                End If

                Cmd = o.Add(CONST_FEATURE_OBTYPE, True)
                Cmd.Marked = True

                Cmd.PutText(ID, ENUM_FIELD_TYPES.dhyphstr01)

                ' delement74 is set here and set again to the same value further down.
                Cmd.SetToggleString(CInt(ENUM_LEVEL_OR_TO_ROUND.UseRawMeasuredPoints), ENUM_FIELD_TYPES.delement74)
                Cmd.SetToggleString(CInt(ENUM_AUTO_MAN.Manuel), ENUM_FIELD_TYPES.delement16)

                ' Kept for the vector and centre writes and the Evaluate calls below.
                FeatureCommand = Cmd.FeatureCommand
                ' The index is the 1-based first occurrence of the value, so duplicates reuse it:
                ' {"A","B","A"} writes indices 1, 2, 1.
                For Each item In sArrRefID
                    Cmd.PutText(item, ENUM_FIELD_TYPES.dhypstr01, sArrRefID.IndexOf(item) + 1)
                Next

                Select Case CONST_FEATURE_OBTYPE
                    ' For a plane the supplied vector and centre are written before the caller's
                    ' items, so an item on those fields wins over them.
                    Case OBTYPE.kPlane
                        'Facedirection for point on plane-intersection X => Vector X
                        Schreibe_FeatureVectors(Vector, FeatureCommand)
                        'center of x/y/z on plane-intersection
                        Schreibe_FeatureCenter(Center, FeatureCommand)
                    Case Else
                End Select

                For Each item In ListOfPutTextItems
                    Cmd.PutText(item.Value, item.FIELD_TYPE, item.Index)
                Next

                If Not IsUserDefinedTheos Then
                    Cmd.SetToggleString(CInt(ENUM_EVALUATIONTYPE_CONST_FEATURE.AvgValueTol), ENUM_FIELD_TYPES.dtoggstring07)
                End If

                ' Same axis mapping as in the first variant: toggle index = axis enum value + 1.
                AxisType = GetPCDLevelAxisForVW(CSVFeature.UnflippedSurfaceVector)
                Cmd.SetToggleString(1 + CInt(AxisType), ENUM_FIELD_TYPES.delement09)

                Cmd.SetToggleString(CInt(ENUM_LEVEL_OR_TO_ROUND.TemporaryLevel), ENUM_FIELD_TYPES.delement39)

                Cmd.SetToggleString(CInt(ENUM_LEVEL_OR_TO_ROUND.UseRawMeasuredPoints), ENUM_FIELD_TYPES.delement74)

                ' Decides per type whether vector and centre are written before teaching. kPoint
                ' and kPointAlongCircle are not listed here, so they fall to the warning and are
                ' not taught.
                Select Case CONST_FEATURE_OBTYPE
                    Case OBTYPE.kCone, OBTYPE.kCylinder, OBTYPE.kPlane, OBTYPE.kPlane_Theoretical, OBTYPE.kCircumcircle, OBTYPE.kCircumcircle3Pt,
                         OBTYPE.kIntersect, OBTYPE.kLine, OBTYPE.kAngle, OBTYPE.kPerpendicularAtPoint
                        FeatureCommand.Evaluate(FCMD_TEACH)
                    Case OBTYPE.kSlot
                        'Slot needs focal plane as vector and center of circle
                        Schreibe_FeatureVectors(Vector, FeatureCommand)
                        Schreibe_FeatureCenter(Center, FeatureCommand)
                        FeatureCommand.Evaluate(FCMD_TEACH)
                    Case OBTYPE.kPoint_Polar
                        'Same schould apply for circle, which schould have a vector and a point...
                        Schreibe_FeatureVectors(Vector, FeatureCommand)
                        Schreibe_FeatureCenter(Center, FeatureCommand)
                        FeatureCommand.Evaluate(FCMD_TEACH)
                    Case Else
                        ' The message shows the numeric type value, not its name.
                        MessageBox.Show("Not yet supported: " & CInt(CONST_FEATURE_OBTYPE) & vbNewLine & vbNewLine &
                                        NameOf(Schreibe_CONST_FEATURE_2) & "()", ConstClassName,
                                        MessageBoxButtons.OK,
                                        MessageBoxIcon.Exclamation)
                End Select

                'Generic
                Select Case CONST_FEATURE_OBTYPE
                    ' Same circumcircle and slot toggle setting as in the first variant.
                    Case OBTYPE.kCircumcircle, OBTYPE.kCircumcircle3Pt, OBTYPE.kSlot
                        Cmd.SetToggleString(2, ENUM_FIELD_TYPES.dtoggstring10)
                    Case Else
                End Select

                Cmd.Compute()
                Cmd.ReDraw()
                o.InsertionPointAfter(Cmd)
                Return Cmd

            Catch ex As Exception
                ' Only the exception text is shown, and the function returns Nothing.
                MessageBox.Show(ex.Message, SubProgName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

        End Function
        ''' <summary>
        ''' Always adds a kPoint carrying the given references and an X/Y/Z offset. Its ID comes
        ''' from the arm-prefixed point counters of the part program.
        ''' </summary>
        Public Function Schreibe_CONST_OFFSET_POINT(ByRef Cmd As Command,
                                           ByVal sArrRefID As List(Of String),
                                           ByVal ArmAssignment As ENUM_ARMASSIGNMENT,
                                           ByVal sFeatureID As String,
                                           ByVal CSVFeature As ClsCSVFeature,
                                           ByVal Offset As Common.Math.WAI.Point,
                                           ByVal ListOfPutTextItems As List(Of PutTextItem)) As Command

            Dim o As Commands = Nothing
            Dim ID As String

            Try
                o = Cmd.Parent
                o.InsertionPointAfter(Cmd)

                ID = sFeatureID
                ' A Left or Rechts arm replaces any supplied sFeatureID; the passed ID survives
                ' only for other arm values.
                Select Case CSVFeature.ArmAssignment
                    Case ENUM_ARMASSIGNMENT.Left
                        ID = GetID.Get_NextAvailable_IDInPartProgram("L", My.Settings.ConstPointID, My.Settings.CounterPoint_L, o)
                    Case ENUM_ARMASSIGNMENT.Rechts
                        ID = GetID.Get_NextAvailable_IDInPartProgram("R", My.Settings.ConstPointID, My.Settings.CounterPoint_R, o)
                End Select

                Cmd = o.Add(OBTYPE.kPoint, True)
                Cmd.Marked = True 'Add a new one

                Cmd.PutText(ID, ENUM_FIELD_TYPES.dhyphstr01)

                Dim FeatureCommand As FeatCmd = Cmd.FeatureCommand
                For Each item In sArrRefID
                    Cmd.PutText(item, ENUM_FIELD_TYPES.dhypstr01, sArrRefID.IndexOf(item) + 1)
                Next

                ' The three offset components go to positions 1, 2 and 3 of the same offset field,
                ' formatted with F.
                Cmd.PutText(Offset.X.ToString(F), ENUM_FIELD_TYPES.dpointcomp_sx1, 1)
                Cmd.PutText(Offset.Y.ToString(F), ENUM_FIELD_TYPES.dpointcomp_sx1, 2)
                Cmd.PutText(Offset.Z.ToString(F), ENUM_FIELD_TYPES.dpointcomp_sx1, 3)

                For Each item In ListOfPutTextItems
                    Cmd.PutText(item.Value, item.FIELD_TYPE, item.Index)
                Next

                ' These toggles follow the caller's items, so they override any item for
                ' delement39 or delement74.
                Cmd.SetToggleString(CInt(ENUM_LEVEL_OR_TO_ROUND.TemporaryLevel), ENUM_FIELD_TYPES.delement39)

                Cmd.SetToggleString(CInt(ENUM_LEVEL_OR_TO_ROUND.UseRawMeasuredPoints), ENUM_FIELD_TYPES.delement74)

                ' Teaching runs after references and offsets are in place, so the constructed
                ' point uses them before Compute.
                FeatureCommand.Evaluate(FCMD_TEACH)

                Cmd.Compute()
                Cmd.ReDraw()
                o.InsertionPointAfter(Cmd)
                Return Cmd

            Catch ex As Exception
                ' On failure the function returns Nothing, while the caller's Cmd may already
                ' point to the new command.
                GenericExeptionMessage(ex, NameOf(Schreibe_CONST_OFFSET_POINT))
            End Try
        End Function
    End Module
End Namespace
