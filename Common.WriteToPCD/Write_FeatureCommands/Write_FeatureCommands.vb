' Copies feature commands from a source command (InnerCmd) into a part program. Each copy is
' inserted directly after an anchor command and receives a new ID, the source's vectors, centre,
' selected toggle and text fields, diameters, lengths and reference IDs. The public Schreibe_
' functions mostly follow one sequence: set the insertion point after Cmd, add a command of the
' target type, assign an ID through Get_ConvertedID, copy properties through
' Schreibe_FeatureGenericProperties, then rewrite references through Schreibe_Feature_RefIDs. The
' new command is both returned and written back into the ByRef Cmd, so a caller can chain calls.
' Get_ConvertedID records each renamed "Temp" ID in the shared _ListAliasesForTempIDs list, which
' Schreibe_Feature_RefIDs consults, so a referenced feature must be written before the features
' that refer to it. Failures are reported through GenericExeptionMessage; public functions then
' return Nothing, while helpers return and leave the command partly filled.
Imports System.Windows.Forms

Imports PCDLRN
Imports Common.WriteToPCD.WriteFeaturesToPP
Imports Common.Math.SOLLETIX

Namespace Write_FeatureCommands
Public Module Write_FeatureCommands


    ''' <summary>
    ''' Shared PointData buffer for the private Schreibe_FeatureCenter and Schreibe_FeatureVectors.
    ''' Each GetData fills it and the following PutData writes it straight out, so each read/write
    ''' pair must stay adjacent. Any call between them that also uses this buffer would overwrite
    ''' the value in flight. It is created once when the module is first used, through COM late
    ''' binding on the PCDLRN.PointData class.
    ''' </summary>
    Private Point As PCDLRN.PointData = CType(CreateObject("PCDLRN.PointData"), PCDLRN.PointData)


#Region "MACHE_STATION"


#Region "BASIC DIMENSIONING"

    ''' <summary>
    ''' Inserts a basic hit after Cmd and copies only the source's vectors and centre points into
    ''' it. Unlike the construction writers, it assigns no ID, copies no reference IDs, toggles,
    ''' descriptions or diameters, and does not redraw. The new command therefore keeps whatever ID
    ''' the Add call gives it.
    ''' </summary>
    Public Function Schreibe_BASIC_HIT(ByRef Cmd As Command, ByVal InnerCmd As PCDLRN.Command) As Command

        Try

            ' The new command is added to the same command list that owns the anchor Cmd, not to
            ' the list that owns InnerCmd.
            Dim pCmds As Commands = Cmd.Parent

            ' Moving the insertion point before Add places the new command immediately after Cmd.
            ' Without it, the command would land wherever the list's insertion point was left by
            ' an earlier operation.
            pCmds.InsertionPointAfter(Cmd)


            ' Lese InnerCmd.FeatureCommand aus
            '-----------------------------------------------------------------------------
            Dim FeatCmd_Read As PCDLRN.FeatCmd = InnerCmd.FeatureCommand

            ' Schreibe Kostrukionspunkt. . . (Project Point from Line on Plane)
            '-----------------------------------------------------------------------------
            Cmd = pCmds.Add(OBTYPE.BASIC_HIT_FEAT, True)


            ' Lese FeatureCommand aus
            '-----------------------------------------------------------------------------
            Dim FeatCmd_Writ As PCDLRN.FeatCmd = Cmd.FeatureCommand

            ' Vektoren
            '-----------------------------------------------------------------------------
            Schreibe_FeatureVectors(FeatCmd_Writ, FeatCmd_Read)

            ' Featurekosntruktion
            '-----------------------------------------------------------------------------
            Schreibe_FeatureCenter(FeatCmd_Writ, FeatCmd_Read)

            ' Cmd now refers to the new command as well, because it was reassigned ByRef. The
            ' caller's next call will therefore insert after this one.
            Return Cmd

        Catch ex As Exception
            ' If Add has already succeeded, the caller's Cmd points to the new command even though
            ' Nothing is returned. Callers must test the return value rather than Cmd.
            GenericExeptionMessage(ex, "Schreibe_BASIC_HIT")
            Return Nothing
        End Try


    End Function

#End Region


#Region "CONST_FEATURE"

    ''' <summary>
    ''' Writes a cast-circle construction after Cmd. Its ID is drawn from the measured-circle
    ''' default ID and its left/right counters when the source ID is temporary. The order ID →
    ''' generic properties → references matters: the ID must exist before references are rewritten.
    ''' References to earlier "Temp" features only resolve if those features were converted first.
    ''' </summary>
    Public Function Schreibe_CONST_CAST_CIRCLE(ByRef Cmd As Command, ByVal InnerCmd As PCDLRN.Command, ByVal ArmAssignment As ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT) As Command

        Try

            Dim pCmds As Commands = Cmd.Parent

            pCmds.InsertionPointAfter(Cmd)

            ' Lese InnerCmd.FeatureCommand aus
            '-----------------------------------------------------------------------------
            Dim FeatCmd_Read As PCDLRN.FeatCmd = InnerCmd.FeatureCommand

            ' Schreibe Kostrukionspunkt. . . (Project Point from Line on Plane)
            '-----------------------------------------------------------------------------
            Cmd = pCmds.Add(OBTYPE.CAST_CIRCLE_CONST_FEAT, True)

            ' Lese FeatureCommand aus
            '-----------------------------------------------------------------------------
            Dim FeatCmd_Writ As PCDLRN.FeatCmd = Cmd.FeatureCommand

            'ID
            '-----------------------------------------------------------------------------
            FeatCmd_Writ.ID = Get_ConvertedID(InnerCmd, My.Settings.ConstMeasCircleID, My.Settings.CounterMeasCircle_L, My.Settings.CounterMeasCircle_R, ArmAssignment)

            ' Benennung
            '-----------------------------------------------------------------------------
            Schreibe_FeatureGenericProperties(FeatCmd_Writ, FeatCmd_Read, ArmAssignment)

            'RefIDs
            '-----------------------------------------------------------------------------
            Schreibe_Feature_RefIDs(Cmd, InnerCmd)

            ' Redrawn after the references are written. The redraw inside
            ' Schreibe_FeatureGenericProperties happens before the references exist.
            Cmd.ReDraw()

            Return Cmd

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_CONST_CAST_CIRCLE")
            Return Nothing
        End Try


    End Function 'Schreibe_CONST_CAST_CIRCLE


    ''' <summary>
    ''' Same sequence as the cast circle, but it adds a cast-plane construction and draws new IDs
    ''' from the plane default ID and plane counters.
    ''' </summary>
    Public Function Schreibe_CONST_CAST_PLANE(ByRef Cmd As Command, ByVal InnerCmd As PCDLRN.Command, ByVal ArmAssignment As ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT) As Command

        Try

            Dim pCmds As Commands = Cmd.Parent

            pCmds.InsertionPointAfter(Cmd)

            ' Lese InnerCmd.FeatureCommand aus
            '-----------------------------------------------------------------------------
            Dim FeatCmd_Read As PCDLRN.FeatCmd = InnerCmd.FeatureCommand

            ' Schreibe Kostrukionspunkt. . . (Project Point from Line on Plane)
            '-----------------------------------------------------------------------------
            Cmd = pCmds.Add(OBTYPE.CAST_PLANE_CONST_FEAT, True)

            ' Lese FeatureCommand aus
            '-----------------------------------------------------------------------------
            Dim FeatCmd_Writ As PCDLRN.FeatCmd = Cmd.FeatureCommand

            'ID
            '-----------------------------------------------------------------------------
            FeatCmd_Writ.ID = Get_ConvertedID(InnerCmd, My.Settings.ConstPlaneID, My.Settings.CounterPlane_L, My.Settings.CounterPlane_R, ArmAssignment)

            ' Benennung
            '-----------------------------------------------------------------------------
            Schreibe_FeatureGenericProperties(FeatCmd_Writ, FeatCmd_Read, ArmAssignment)

            'RefIDs
            '-----------------------------------------------------------------------------
            Schreibe_Feature_RefIDs(Cmd, InnerCmd)


            ' A second redraw so the display includes the reference IDs written just above.
            Cmd.ReDraw()

            Return Cmd

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_CONST_CAST_PLANE")
            Return Nothing
        End Try


    End Function 'Schreibe_CONST_CAST_PLANE

    ''' <summary>
    ''' Adds a cast-point construction and copies into it. New IDs come from the point default ID
    ''' and point counters, which several other point-producing writers in this module share.
    ''' </summary>
    Public Function Schreibe_CONST_CAST_POINT(ByRef Cmd As Command, ByVal InnerCmd As PCDLRN.Command, ByVal ArmAssignment As ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT) As Command

        Try

            Dim pCmds As Commands = Cmd.Parent

            pCmds.InsertionPointAfter(Cmd)

            ' Lese InnerCmd.FeatureCommand aus
            '-----------------------------------------------------------------------------
            Dim FeatCmd_Read As PCDLRN.FeatCmd = InnerCmd.FeatureCommand

            ' Schreibe Kostrukionspunkt. . . (Project Point from Line on Plane)
            '-----------------------------------------------------------------------------
            Cmd = pCmds.Add(OBTYPE.CAST_POINT_CONST_FEAT, True)

            ' Lese FeatureCommand aus
            '-----------------------------------------------------------------------------
            Dim FeatCmd_Writ As PCDLRN.FeatCmd = Cmd.FeatureCommand

            ' Featurekosntruktion
            '-----------------------------------------------------------------------------

            'ID
            '-----------------------------------------------------------------------------
            FeatCmd_Writ.ID = Get_ConvertedID(InnerCmd, My.Settings.ConstPointID, My.Settings.CounterPoint_L, My.Settings.CounterPoint_R, ArmAssignment)
            'Generic
            '-----------------------------------------------------------------------------
            Schreibe_FeatureGenericProperties(FeatCmd_Writ, FeatCmd_Read, ArmAssignment)

            'RefIDs
            '-----------------------------------------------------------------------------
            Schreibe_Feature_RefIDs(Cmd, InnerCmd)

            ' Refreshes the command after its references have been filled in.
            Cmd.ReDraw()

            Return Cmd

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_CONST_CAST_POINT")
            Return Nothing
        End Try


    End Function 'Schreibe_CONST_CAST_POINT

    ''' <summary>
    ''' Adds an intersection-line construction. A temporary source ID is replaced from the line
    ''' default ID and line counters, the same ones used for measured lines in
    ''' Schreibe_MEASURED_FEATURE.
    ''' </summary>
    Public Function Schreibe_CONST_INT_LINE(ByRef Cmd As Command, ByVal InnerCmd As PCDLRN.Command, ByVal ArmAssignment As ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT) As Command

        Try

            Dim pCmds As Commands = Cmd.Parent

            pCmds.InsertionPointAfter(Cmd)

            ' Lese InnerCmd.FeatureCommand aus
            '-----------------------------------------------------------------------------
            Dim FeatCmd_Read As PCDLRN.FeatCmd = InnerCmd.FeatureCommand

            ' Schreibe Kostrukionspunkt. . . (Project Point from Line on Plane)
            '-----------------------------------------------------------------------------
            Cmd = pCmds.Add(OBTYPE.INTERSEC_LINE_CONST_FEAT, True)

            ' Lese FeatureCommand aus
            '-----------------------------------------------------------------------------
            Dim FeatCmd_Writ As PCDLRN.FeatCmd = Cmd.FeatureCommand

            ' Featurekosntruktion
            '-----------------------------------------------------------------------------

            'ID
            '-----------------------------------------------------------------------------
            FeatCmd_Writ.ID = Get_ConvertedID(InnerCmd, My.Settings.ConstLineID, My.Settings.CounterLine_L, My.Settings.CounterLine_R, ArmAssignment)
            'Featureproperties
            '-----------------------------------------------------------------------------
            Schreibe_FeatureGenericProperties(FeatCmd_Writ, FeatCmd_Read, ArmAssignment)


            'RefIDs
            '-----------------------------------------------------------------------------
            Schreibe_Feature_RefIDs(Cmd, InnerCmd)

            ' Redraw after the references, as in the other construction writers.
            Cmd.ReDraw()

            Return Cmd

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_CONST_INT_LINE")
            Return Nothing
        End Try


    End Function 'Schreibe_CONST_INT_LINE

    ''' <summary>
    ''' Adds a midpoint-between-two-points construction. Its ID shares the point counters, so IDs
    ''' stay unique across all point-type features written here.
    ''' </summary>
    Public Function Schreibe_CONST_MID_POINT(ByRef Cmd As Command, ByVal InnerCmd As PCDLRN.Command, ByVal ArmAssignment As ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT) As Command

        Try


            Dim pCmds As Commands = Cmd.Parent

            pCmds.InsertionPointAfter(Cmd)

            ' Lese InnerCmd.FeatureCommand aus
            '-----------------------------------------------------------------------------
            Dim FeatCmd_Read As PCDLRN.FeatCmd = InnerCmd.FeatureCommand

            ' Schreibe Kostrukionspunkt. . . (Project Point from Line on Plane)
            '-----------------------------------------------------------------------------
            Cmd = pCmds.Add(OBTYPE.MID_PNT_2_POINTS_CONST_FEAT, True)

            ' Lese FeatureCommand aus
            '-----------------------------------------------------------------------------
            Dim FeatCmd_Writ As PCDLRN.FeatCmd = Cmd.FeatureCommand

            ' Featurekosntruktion
            '-----------------------------------------------------------------------------

            'ID
            '-----------------------------------------------------------------------------
            FeatCmd_Writ.ID = Get_ConvertedID(InnerCmd, My.Settings.ConstPointID, My.Settings.CounterPoint_L, My.Settings.CounterPoint_R, ArmAssignment)
            'Featureproperties
            '-----------------------------------------------------------------------------
            Schreibe_FeatureGenericProperties(FeatCmd_Writ, FeatCmd_Read, ArmAssignment)

            'RefIDs
            '-----------------------------------------------------------------------------
            Schreibe_Feature_RefIDs(Cmd, InnerCmd)

            ' Refreshes the midpoint after both reference IDs have been written.
            Cmd.ReDraw()

            Return Cmd

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_CONST_MID_POINT")
            Return Nothing
        End Try


    End Function

    ''' <summary>
    ''' Adds a pierce-point construction, drawing its ID from the point counters. Its references are
    ''' copied from the source field by field, index by index.
    ''' </summary>
    Public Function Schreibe_CONST_PIERCE_POINT(ByRef Cmd As Command, ByVal InnerCmd As PCDLRN.Command, ByVal ArmAssignment As ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT) As Command

        Try

            Dim pCmds As Commands = Cmd.Parent

            pCmds.InsertionPointAfter(Cmd)

            ' Lese InnerCmd.FeatureCommand aus
            '-----------------------------------------------------------------------------
            Dim FeatCmd_Read As PCDLRN.FeatCmd = InnerCmd.FeatureCommand

            ' Schreibe Kostrukionspunkt. . . (Project Point from Line on Plane)
            '-----------------------------------------------------------------------------
            Cmd = pCmds.Add(OBTYPE.PIERCE_RP_ON_PLNE_CONST_FEAT, True)

            ' Lese FeatureCommand aus
            '-----------------------------------------------------------------------------
            Dim FeatCmd_Writ As PCDLRN.FeatCmd = Cmd.FeatureCommand

            ' Featurekosntruktion
            '-----------------------------------------------------------------------------
            'ID
            '-----------------------------------------------------------------------------
            FeatCmd_Writ.ID = Get_ConvertedID(InnerCmd, My.Settings.ConstPointID, My.Settings.CounterPoint_L, My.Settings.CounterPoint_R, ArmAssignment)

            'Featureproperties
            '-----------------------------------------------------------------------------
            Schreibe_FeatureGenericProperties(FeatCmd_Writ, FeatCmd_Read, ArmAssignment)

            'RefIDs
            '-----------------------------------------------------------------------------
            Schreibe_Feature_RefIDs(Cmd, InnerCmd)

            ' Refreshes the pierce point after reference writing.
            Cmd.ReDraw()

            Return Cmd

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_CONST_PIERCE_POINT")
            Return Nothing
        End Try


    End Function 'Schreibe_CONST_PIERCE_POINT


    ''' <summary>
    ''' Copies an existing project-point construction from InnerCmd. This overload takes its
    ''' references from the source command and converts "Temp" references through the alias list.
    ''' </summary>
    Public Function Schreibe_CONST_PROJ_POINT(ByRef Cmd As Command, ByVal InnerCmd As PCDLRN.Command, ByVal ArmAssignment As ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT) As Command

        Try

            Dim pCmds As Commands = Cmd.Parent

            pCmds.InsertionPointAfter(Cmd)

            ' Lese InnerCmd.FeatureCommand aus
            '-----------------------------------------------------------------------------
            Dim FeatCmd_Read As PCDLRN.FeatCmd = InnerCmd.FeatureCommand

            ' Schreibe Kostrukionspunkt. . . (Project Point from Line on Plane)
            '-----------------------------------------------------------------------------
            Cmd = pCmds.Add(OBTYPE.PROJECT_RP_ON_LINE_CONST_FEAT, True)

            ' Lese FeatureCommand aus
            '-----------------------------------------------------------------------------
            Dim FeatCmd_Writ As PCDLRN.FeatCmd = Cmd.FeatureCommand

            ' Featurekosntruktion
            '-----------------------------------------------------------------------------


            'ID
            '-----------------------------------------------------------------------------
            FeatCmd_Writ.ID = Get_ConvertedID(InnerCmd, My.Settings.ConstPointID, My.Settings.CounterPoint_L, My.Settings.CounterPoint_R, ArmAssignment)

            'Featureproperties
            '-----------------------------------------------------------------------------
            Schreibe_FeatureGenericProperties(FeatCmd_Writ, FeatCmd_Read, ArmAssignment)

            'RefIDs
            '-----------------------------------------------------------------------------
            Schreibe_Feature_RefIDs(Cmd, InnerCmd)

            ' No final redraw here. The last redraw is the one inside
            ' Schreibe_FeatureGenericProperties, which runs before the references are written.
            Return Cmd

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_CONST_PROJ_POINT")
            Return Nothing
        End Try


    End Function 'Schreibe_CONST_PROJ_POINT

    ''' <summary>
    ''' Builds a project-point construction from scratch, using a given ID string and an array of
    ''' reference IDs. References are written verbatim, without alias translation, and the given ID
    ''' is not recorded in the alias list. ArmAssignment does not affect the result.
    ''' </summary>
    Public Function Schreibe_CONST_PROJ_POINT(ByRef Cmd As Command, ByVal sProjPointID As String, ByVal sRefArr() As String, ByVal ArmAssignment As ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT) As Command

        Try

            Dim pCmds As Commands = Cmd.Parent

            ' Schreibe Kostrukionspunkt. . . (Project Point from Line on Plane)
            '-----------------------------------------------------------------------------
            pCmds.InsertionPointAfter(Cmd)
            Cmd = pCmds.Add(OBTYPE.PROJECT_RP_ON_LINE_CONST_FEAT, True)


            ' The ID goes into text field 2 at index 0. This sets the ID as given, without the
            ' Temp renaming in Get_ConvertedID.
            Cmd.PutText(sProjPointID, 2, 0)
            Cmd.Marked = True                                           ' "Project RP on Line" ist per Defaul nicht  markiert -> Füralle Adjust-Kommandos notwendig

            'Adds all reference IDs of the given array
            For iCnt As Integer = 1 To sRefArr.Length
                ' Array positions are zero-based, while reference indices on the command start at
                ' 1. For example, sRefArr = {"A","B"} writes "A" at index 1 and "B" at index 2. An
                ' empty array writes no references.
                Dim sRefID As String = sRefArr(iCnt - 1)
                Cmd.PutText(sRefID, 3, iCnt)
            Next iCnt

            'Setting up default values for given new pointy. Coordinate system to IPP/Comp. eval. to Manual
            'Comp. to IPP
            Cmd.SetToggleString(1, 39, 0)
            'comp. eval. Manual
            Cmd.SetToggleString(1, 794, 0)

            ' Evaluates the construction after the references and toggles are set, so the result
            ' is computed from the final inputs.
            Cmd.FeatureCommand.Evaluate(3)

            ' Moving the insertion point after the new command lets further commands added to this
            ' list follow it, not precede it.
            pCmds.InsertionPointAfter(Cmd)
            Cmd.ReDraw()
            Return Cmd

        Catch ex As Exception
            ' This also handles a Nothing sRefArr, whose Length access throws. In that case the
            ' caller's Cmd already points to the new command.
            GenericExeptionMessage(ex, "Schreibe_CONST_PROJ_POINT")
            Return Nothing
        End Try


    End Function 'Schreibe_CONST_PROJ_POINT


    ''' <summary>
    ''' Copies a construction whose command type is taken directly from InnerCmd. The new command is
    ''' the same kind as the source, and the ID counter family is chosen by type. Unlike the
    ''' fixed-type writers, it also copies the numeric values of field 74 before the generic
    ''' properties.
    ''' </summary>
    Public Function Schreibe_CONST_FEATURE(ByRef Cmd As Command, ByVal InnerCmd As PCDLRN.Command, ByVal ArmAssignment As ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT) As Command

        Try

            Dim pCmds As Commands = Cmd.Parent

            pCmds.InsertionPointAfter(Cmd)

            ' Lese InnerCmd.FeatureCommand aus
            '-----------------------------------------------------------------------------
            Dim FeatCmd_Read As PCDLRN.FeatCmd = InnerCmd.FeatureCommand

            ' Schreibe Kostrukionspunkt. . . (Project Point from Line on Plane)
            '-----------------------------------------------------------------------------
            Cmd = pCmds.Add(InnerCmd.Type, True)

            ' Lese FeatureCommand aus
            '-----------------------------------------------------------------------------
            Dim FeatCmd_Writ As PCDLRN.FeatCmd = Cmd.FeatureCommand

            ' Featurekosntruktion
            '-----------------------------------------------------------------------------

            Select Case InnerCmd.Type
                ' Plane-producing construction types share the plane ID and counters.
                Case OBTYPE.CONST_2_PL_PROJECTED_PLANE_FEAT, OBTYPE.CONST_GENERIC_PL_FEAT, OBTYPE.CONST_MIRROR_PL_FEAT
                    FeatCmd_Writ.ID = Get_ConvertedID(InnerCmd, My.Settings.ConstPlaneID, My.Settings.CounterPlane_L, My.Settings.CounterPlane_R, ArmAssignment)
                ' The bend-line construction draws from the line ID pool.
                Case OBTYPE.BEND_LINE_CONST_LINE_FEAT
                    FeatCmd_Writ.ID = Get_ConvertedID(InnerCmd, My.Settings.ConstLineID, My.Settings.CounterLine_L, My.Settings.CounterLine_R, ArmAssignment)
                ' All three slot construction types share one slot ID pool.
                Case OBTYPE.RECT_SLOT_CONST_SLOT_FEAT, OBTYPE.ROUND_SLOT_CONST_SLOT_FEAT, OBTYPE.ESCAPED_SLOT_CONST_FEAT
                    FeatCmd_Writ.ID = Get_ConvertedID(InnerCmd, My.Settings.ConstSlotID, My.Settings.CounterSlot_L, My.Settings.CounterSlot_R, ArmAssignment)
                ' This type is matched by its raw numeric code and uses the measured-circle ID
                ' pool.
                Case CType(521, OBTYPE)
                    FeatCmd_Writ.ID = Get_ConvertedID(InnerCmd, My.Settings.ConstMeasCircleID, My.Settings.CounterMeasCircle_L, My.Settings.CounterMeasCircle_R, ArmAssignment)
                ' Two raw numeric codes and the project-point type share the point ID pool.
                Case CType(511, OBTYPE), OBTYPE.PROJECT_RP_ON_LINE_CONST_FEAT, CType(516, OBTYPE)
                    FeatCmd_Writ.ID = Get_ConvertedID(InnerCmd, My.Settings.ConstPointID, My.Settings.CounterPoint_L, My.Settings.CounterPoint_R, ArmAssignment)
                Case Else
                    ' For any other type the warning is only informational: the command stays
                    ' inserted with the ID given by Add. Processing continues with references and
                    ' properties instead of returning Nothing.
                    MessageBox.Show("Schreibe_CONST_FEATURE - Unsupported: " & InnerCmd.Type, "Write_FeatureCommands", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Select

            ' References are rewritten before the field 74 loop and before the generic properties.
            Schreibe_Feature_RefIDs(Cmd, InnerCmd)

            ' Walks up to 100 entries of field 74 (72 + 2 * 1). The number of values copied is
            ' bounded by this loop or by a Boolean False entry, whichever comes first.
            For Index As Integer = 1 To 100
                ' GetFieldValue returns a typed Object. Its runtime type name decides whether the
                ' entry is copied, ends the loop, or is skipped.
                Dim PutValue As Object = InnerCmd.GetFieldValue(72 + 2 * 1, Index)
                ' Only Double values are copied, converted to text with CStr and written at the
                ' same index. A Boolean True and any other type are passed over and the loop moves
                ' to the next index.
                Select Case PutValue.GetType.Name
                    Case "Double"
                        Dim sPutValue As String = CStr(PutValue)
                        Cmd.PutText(sPutValue, 72 + 2 * 1, Index)
                    Case "Boolean"
                        ' A Boolean False entry ends the copy. For example, if indices 1 and 2
                        ' hold Doubles and index 3 returns False, exactly two values are written.
                        If Not CBool(PutValue) Then
                            Exit For
                        End If
                End Select
            Next

            ' Generic properties run last here, so their centre, vector and diameter writes follow
            ' the field 74 values already put in.
            Schreibe_FeatureGenericProperties(FeatCmd_Writ, FeatCmd_Read, ArmAssignment)

            Return Cmd


        Catch ex As Exception
            ' The message includes the source type to identify which construction failed.
            GenericExeptionMessage(ex, "Schreibe_CONST_FEATURE: " & InnerCmd.Type.ToString)
            Return Nothing
        End Try


    End Function 'Schreibe_CONST_FEATURE

#End Region

#Region "FEATURECONSTRUCTION"

    ''' <summary>
    ''' Adds a projected circle and copies ID, generic properties and references from the source.
    ''' New IDs come from the measured-circle pool, the same as cast and measured circles.
    ''' </summary>
    Public Function Schreibe_CONST_PROJ_CIRCLE(ByRef Cmd As Command, ByVal InnerCmd As PCDLRN.Command, ByVal ArmAssignment As ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT) As Command

        Try

            Dim pCmds As Commands = Cmd.Parent

            pCmds.InsertionPointAfter(Cmd)

            ' Lese InnerCmd.FeatureCommand aus
            '-----------------------------------------------------------------------------
            Dim FeatCmd_Read As PCDLRN.FeatCmd = InnerCmd.FeatureCommand

            ' Schreibe Kostrukionspunkt. . . (Project Point from Line on Plane)
            '-----------------------------------------------------------------------------
            Cmd = pCmds.Add(OBTYPE.PROJECTED_CIRC_FEAT, True)

            ' Lese FeatureCommand aus
            '-----------------------------------------------------------------------------
            Dim FeatCmd_Writ As PCDLRN.FeatCmd = Cmd.FeatureCommand

            ' Featurekosntruktion
            '-----------------------------------------------------------------------------

            ' ID
            '-----------------------------------------------------------------------------
            FeatCmd_Writ.ID = Get_ConvertedID(InnerCmd, My.Settings.ConstMeasCircleID, My.Settings.CounterMeasCircle_L, My.Settings.CounterMeasCircle_R, ArmAssignment)

            ' Benennung
            '-----------------------------------------------------------------------------
            Schreibe_FeatureGenericProperties(FeatCmd_Writ, FeatCmd_Read, ArmAssignment)

            'RefIDs
            '-----------------------------------------------------------------------------
            Schreibe_Feature_RefIDs(Cmd, InnerCmd)

            ' No redraw after the references. The last refresh is the one inside
            ' Schreibe_FeatureGenericProperties.
            Return Cmd

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_CONST_PROJ_CIRCLE")
            Return Nothing
        End Try


    End Function 'Schreibe_CONST_PROJ_CIRCLE


    ''' <summary>
    ''' Adds a generic construction and copies into it. It uses its own generic-feature default ID
    ''' and counters, separate from the point, line and plane pools.
    ''' </summary>
    Public Function Schreibe_GENERIC_CONSTRUCTION(ByRef Cmd As Command, ByVal InnerCmd As PCDLRN.Command, ByVal ArmAssignment As ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT) As Command

        Try

            Dim pCmds As Commands = Cmd.Parent

            pCmds.InsertionPointAfter(Cmd)

            ' Lese InnerCmd.FeatureCommand aus
            '-----------------------------------------------------------------------------
            Dim FeatCmd_Read As PCDLRN.FeatCmd = InnerCmd.FeatureCommand

            ' Schreibe Kostrukionspunkt. . . (Project Point from Line on Plane)
            '-----------------------------------------------------------------------------
            Cmd = pCmds.Add(OBTYPE.GENERIC_CONST_FEAT, True)

            ' Lese FeatureCommand aus
            '-----------------------------------------------------------------------------
            Dim FeatCmd_Writ As PCDLRN.FeatCmd = Cmd.FeatureCommand

            ' Featurekosntruktion
            '-----------------------------------------------------------------------------

            'ID
            '-----------------------------------------------------------------------------
            FeatCmd_Writ.ID = Get_ConvertedID(InnerCmd, My.Settings.ConstGenericFeatID, My.Settings.CounterGenericFeat_L, My.Settings.CounterGenericFeat_R, ArmAssignment)

            'Benennung
            '-----------------------------------------------------------------------------
            Schreibe_FeatureGenericProperties(FeatCmd_Writ, FeatCmd_Read, ArmAssignment)

            'RefIDs
            '-----------------------------------------------------------------------------
            Schreibe_Feature_RefIDs(Cmd, InnerCmd)


            ' Returned without a redraw after the references are written.
            Return Cmd

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_GENERIC_CONSTRUCTION")
            Return Nothing
        End Try


    End Function 'Schreibe_GENERIC_CONSTRUCTION

#Region "CONTACT FEATURE"

    ''' <summary>
    ''' Adds a contact vector point, taking its ID from the point pool. Unlike constructions, it
    ''' copies no reference IDs, and it ends by forcing toggle field 45 to option 1.
    ''' </summary>
    Public Function Schreibe_CONTACT_VECTOR_POINT_FEATURE(ByRef Cmd As Command, ByVal InnerCmd As PCDLRN.Command, ByVal ArmAssignment As ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT) As Command

        Try

            Dim pCmds As Commands = Cmd.Parent

            pCmds.InsertionPointAfter(Cmd)

            ' Lese InnerCmd.FeatureCommand aus
            '-----------------------------------------------------------------------------
            Dim FeatCmd_Read As PCDLRN.FeatCmd = InnerCmd.FeatureCommand

            ' Schreibe Kostrukionspunkt. . . (Project Point from Line on Plane)
            '-----------------------------------------------------------------------------
            Cmd = pCmds.Add(OBTYPE.CONTACT_VECTOR_POINT_FEAT, True)

            ' Lese FeatureCommand aus
            '-----------------------------------------------------------------------------
            Dim FeatCmd_Writ As PCDLRN.FeatCmd = Cmd.FeatureCommand

            ' Featurekosntruktion
            '-----------------------------------------------------------------------------

            'ID
            '-----------------------------------------------------------------------------
            FeatCmd_Writ.ID = Get_ConvertedID(InnerCmd, My.Settings.ConstPointID, My.Settings.CounterPoint_L, My.Settings.CounterPoint_R, ArmAssignment)

            'Benennung
            '-----------------------------------------------------------------------------
            Schreibe_FeatureGenericProperties(FeatCmd_Writ, FeatCmd_Read, ArmAssignment)

            ' Set after the generic properties, so this fixed value overrides anything those steps
            ' might leave in field 45.
            Cmd.SetToggleString(1, 45, 0)

            Return Cmd

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_CONTACT_VECTOR_POINT_FEATURE")
            Return Nothing
        End Try


    End Function 'Schreibe_CONTACT_VECTOR_POINT_FEATURE

    ''' <summary>
    ''' Adds a contact cone. The code takes its ID from the point pool, not the cone pool that
    ''' Schreibe_MEASURED_FEATURE uses for measured cones.
    ''' </summary>
    Public Function Schreibe_CONTACT_CONE_FEATURE(ByRef Cmd As Command, ByVal InnerCmd As PCDLRN.Command, ByVal ArmAssignment As ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT) As Command

        Try

            Dim pCmds As Commands = Cmd.Parent

            pCmds.InsertionPointAfter(Cmd)

            ' Lese InnerCmd.FeatureCommand aus
            '-----------------------------------------------------------------------------
            Dim FeatCmd_Read As PCDLRN.FeatCmd = InnerCmd.FeatureCommand

            ' Schreibe Kostrukionspunkt. . . (Project Point from Line on Plane)
            '-----------------------------------------------------------------------------
            Cmd = pCmds.Add(OBTYPE.CONTACT_CONE_FEAT, True)

            ' Lese FeatureCommand aus
            '-----------------------------------------------------------------------------
            Dim FeatCmd_Writ As PCDLRN.FeatCmd = Cmd.FeatureCommand

            ' Featurekosntruktion
            '-----------------------------------------------------------------------------

            'ID
            '-----------------------------------------------------------------------------
            FeatCmd_Writ.ID = Get_ConvertedID(InnerCmd, My.Settings.ConstPointID, My.Settings.CounterPoint_L, My.Settings.CounterPoint_R, ArmAssignment)

            'Benennung
            '-----------------------------------------------------------------------------
            Schreibe_FeatureGenericProperties(FeatCmd_Writ, FeatCmd_Read, ArmAssignment)

            ' Same fixed toggle as the contact vector point, applied after the generic properties.
            Cmd.SetToggleString(1, 45, 0)


            Return Cmd

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_CONTACT_CONE_FEATURE")
            Return Nothing
        End Try


    End Function 'Schreibe_CONTACT_CONE_FEATURE

#End Region
#End Region

#End Region

#Region "MESSE_STATION"

#Region "END_MEASURED_FEATURE"
    ''' <summary>
    ''' Inserts a bare end-of-measured-feature command after Cmd, with nothing copied into it.
    ''' Returning it lets the next insertion continue after this marker.
    ''' </summary>
    Public Function Schreibe_END_MEASURED_FEATURE(ByRef Cmd As Command) As Command

        Try

            Dim pCmds As Commands = Cmd.Parent

            ' Schreibe Kostrukionspunkt. . . (Project Point from Line on Plane)
            '-----------------------------------------------------------------------------
            pCmds.InsertionPointAfter(Cmd)
            ' Cmd is reassigned ByRef, so the caller's anchor moves past the end marker.
            Cmd = pCmds.Add(OBTYPE.END_OF_MEAS_F_CODA, True)


            Return Cmd

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_END_MEASURED_FEATURE")
            Return Nothing
        End Try

    End Function
#End Region

#Region "MEASURED_FEATURE"

    ''' <summary>
    ''' Adds a measured plane, with its ID from the plane pool. Only ID and generic properties are
    ''' copied; inner/outer, hit counts and references are not.
    ''' </summary>
    Public Function Schreibe_MEASURED_PLANE(ByRef Cmd As Command, ByVal InnerCmd As PCDLRN.Command, ByVal ArmAssignment As ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT) As Command

        Try

            Dim pCmds As Commands = Cmd.Parent

            pCmds.InsertionPointAfter(Cmd)

            ' Lese InnerCmd.FeatureCommand aus
            '-----------------------------------------------------------------------------
            Dim FeatCmd_Read As PCDLRN.FeatCmd = InnerCmd.FeatureCommand

            ' Schreibe Kostrukionspunkt. . . (Project Point from Line on Plane)
            '-----------------------------------------------------------------------------
            Cmd = pCmds.Add(OBTYPE.PLANE_MEAS_FEAT, True)

            ' Lese FeatureCommand aus
            '-----------------------------------------------------------------------------
            Dim FeatCmd_Writ As PCDLRN.FeatCmd = Cmd.FeatureCommand

            ' Featurekosntruktion
            '-----------------------------------------------------------------------------

            ' ID
            '-----------------------------------------------------------------------------
            FeatCmd_Writ.ID = Get_ConvertedID(InnerCmd, My.Settings.ConstPlaneID, My.Settings.CounterPlane_L, My.Settings.CounterPlane_R, ArmAssignment)

            ' Featureproperties
            '-----------------------------------------------------------------------------
            Schreibe_FeatureGenericProperties(FeatCmd_Writ, FeatCmd_Read, ArmAssignment)


            Return Cmd

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_MEASURED_PLANE")
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Adds a measured circle and, besides ID and generic properties, copies the inner/outer
    ''' setting and the value of toggle field 66 from the source.
    ''' </summary>
    Public Function Schreibe_MEASURED_CIRCLE(ByRef Cmd As Command, ByVal InnerCmd As PCDLRN.Command, ByVal ArmAssignment As ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT) As Command

        Try

            Dim pCmds As Commands = Cmd.Parent

            pCmds.InsertionPointAfter(Cmd)

            ' Lese InnerCmd.FeatureCommand aus
            '-----------------------------------------------------------------------------
            Dim FeatCmd_Read As PCDLRN.FeatCmd = InnerCmd.FeatureCommand

            ' Schreibe Kostrukionspunkt. . . (Project Point from Line on Plane)
            '-----------------------------------------------------------------------------
            Cmd = pCmds.Add(OBTYPE.CIRCLE_MEAS_FEAT, True)

            ' Lese FeatureCommand aus
            '-----------------------------------------------------------------------------
            Dim FeatCmd_Writ As PCDLRN.FeatCmd = Cmd.FeatureCommand

            ' Featurekosntruktion
            '-----------------------------------------------------------------------------

            ' ID
            '-----------------------------------------------------------------------------
            FeatCmd_Writ.ID = Get_ConvertedID(InnerCmd, My.Settings.ConstMeasCircleID, My.Settings.CounterMeasCircle_L, My.Settings.CounterMeasCircle_R, ArmAssignment)

            ' Featureproperties
            '-----------------------------------------------------------------------------
            Schreibe_FeatureGenericProperties(FeatCmd_Writ, FeatCmd_Read, ArmAssignment)

            ' Set: Inner/Outer
            '-----------------------------------------------------------------------------
            FeatCmd_Writ.Inner = FeatCmd_Read.Inner


            'Set number of hits
            '-----------------------------------------------------------------------------
            Dim nFieldID As Short = 66

            ' The source's current option index in field 66 is read and written back as the same
            ' index on the new command, so both show the same option.
            Dim nValue As Integer = InnerCmd.GetToggleValue(66, 0)
            Cmd.SetToggleString(nValue, nFieldID, 0)

            ' Redraw after the inner/outer flag and toggle are set, so both are reflected.
            Cmd.ReDraw()

            Return Cmd

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_MEASURED_CIRCLE")
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Copies a measured feature of the source's own type. The ID pool is chosen by type: cylinder,
    ''' cone, line, circle, and both slot types share the slot pool. Types outside these cases get
    ''' no ID assignment and silently keep the ID from Add. Inner/outer, NumHits and toggle 66 are
    ''' copied for every type.
    ''' </summary>
    Public Function Schreibe_MEASURED_FEATURE(ByRef Cmd As Command, ByVal InnerCmd As PCDLRN.Command, ByVal ArmAssignment As ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT) As Command

        Try

            Dim pCmds As Commands = Cmd.Parent

            pCmds.InsertionPointAfter(Cmd)

            ' Lese InnerCmd.FeatureCommand aus
            '-----------------------------------------------------------------------------
            Dim FeatCmd_Read As PCDLRN.FeatCmd = InnerCmd.FeatureCommand

            ' Schreibe Kostrukionspunkt. . . (Project Point from Line on Plane)
            '-----------------------------------------------------------------------------
            Cmd = pCmds.Add(InnerCmd.Type, True)

            ' Lese FeatureCommand aus
            '-----------------------------------------------------------------------------
            Dim FeatCmd_Writ As PCDLRN.FeatCmd = Cmd.FeatureCommand

            ' Featurekosntruktion
            '-----------------------------------------------------------------------------

            Select Case InnerCmd.Type
                ' The Select has no Case Else, so an unlisted measured type raises no warning,
                ' unlike Schreibe_CONST_FEATURE.
                Case OBTYPE.CYLINDER_MEAS_FEAT
                    FeatCmd_Writ.ID = Get_ConvertedID(InnerCmd, My.Settings.ConstCylinderID, My.Settings.CounterCylinder_L, My.Settings.CounterCylinder_R, ArmAssignment)
                Case OBTYPE.CONE_MEAS_FEAT
                    FeatCmd_Writ.ID = Get_ConvertedID(InnerCmd, My.Settings.ConstConeID, My.Settings.CounterCone_L, My.Settings.CounterCone_R, ArmAssignment)
                Case OBTYPE.LINE_MEAS_FEAT
                    FeatCmd_Writ.ID = Get_ConvertedID(InnerCmd, My.Settings.ConstLineID, My.Settings.CounterLine_L, My.Settings.CounterLine_R, ArmAssignment)
                Case OBTYPE.CIRCLE_MEAS_FEAT
                    FeatCmd_Writ.ID = Get_ConvertedID(InnerCmd, My.Settings.ConstMeasCircleID, My.Settings.CounterMeasCircle_L, My.Settings.CounterMeasCircle_R, ArmAssignment)
                Case OBTYPE.SLOT_LONG_FEAT
                    FeatCmd_Writ.ID = Get_ConvertedID(InnerCmd, My.Settings.ConstSlotID, My.Settings.CounterSlot_L, My.Settings.CounterSlot_R, ArmAssignment)
                Case OBTYPE.SLOT_CROSS_FEAT
                    FeatCmd_Writ.ID = Get_ConvertedID(InnerCmd, My.Settings.ConstSlotID, My.Settings.CounterSlot_L, My.Settings.CounterSlot_R, ArmAssignment)
            End Select

            ' Generic properties come before Inner and NumHits, so those two values are set on top
            ' of what the generic copy wrote.
            Schreibe_FeatureGenericProperties(FeatCmd_Writ, FeatCmd_Read, ArmAssignment)

            ' Set: Inner/Outer
            '-----------------------------------------------------------------------------
            FeatCmd_Writ.Inner = FeatCmd_Read.Inner

            ' The hit count is set through the property before toggle 66 is written. Field 66 is
            ' then copied from the source toggle as well.
            FeatCmd_Writ.NumHits = FeatCmd_Read.NumHits


            'Set number of hits
            '-----------------------------------------------------------------------------
            Dim nFieldID As Short = 66

            ' Reads the source's option index for field 66, as in Schreibe_MEASURED_CIRCLE.
            Dim nValue As Integer = InnerCmd.GetToggleValue(66, 0)
            ' The same index is applied through the feature command's parent and then directly on
            ' Cmd.
            FeatCmd_Writ.Parent.SetToggleString(nValue, nFieldID, 0)
            Cmd.SetToggleString(nValue, nFieldID, 0)

            ' Refreshes after all measured settings have been applied.
            Cmd.ReDraw()

            Return Cmd

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_MEASURED_FEATURE: " & InnerCmd.Type.ToString)
            Return Nothing
        End Try

    End Function
#End Region

#Region "READ_POINT"

    ''' <summary>
    ''' Adds a read-point command. Its ID comes from the point pool when the source ID is temporary,
    ''' and generic properties are copied; no references or toggles are copied.
    ''' </summary>
    Public Function Schreibe_READ_POINT(ByRef Cmd As Command, ByVal InnerCmd As PCDLRN.Command, ByVal ArmAssignment As ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT) As Command

        Try

            Dim pCmds As Commands = Cmd.Parent

            pCmds.InsertionPointAfter(Cmd)

            ' Lese InnerCmd.FeatureCommand aus
            '-----------------------------------------------------------------------------
            Dim FeatCmd_Read As PCDLRN.FeatCmd = InnerCmd.FeatureCommand

            ' Schreibe Kostrukionspunkt. . . (Project Point from Line on Plane)
            '-----------------------------------------------------------------------------
            Cmd = pCmds.Add(OBTYPE.READ_POINT_F_CODA, True)

            ' Lese FeatureCommand aus
            '-----------------------------------------------------------------------------
            Dim FeatCmd_Writ As PCDLRN.FeatCmd = Cmd.FeatureCommand

            ' Featurekosntruktion
            '-----------------------------------------------------------------------------

            ' ID
            '-----------------------------------------------------------------------------
            FeatCmd_Writ.ID = Get_ConvertedID(InnerCmd, My.Settings.ConstPointID, My.Settings.CounterPoint_L, My.Settings.CounterPoint_R, ArmAssignment)

            ' Featureproperties
            '-----------------------------------------------------------------------------
            Schreibe_FeatureGenericProperties(FeatCmd_Writ, FeatCmd_Read, ArmAssignment)

            Return Cmd

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_READ_POINT")
            Return Nothing
        End Try


    End Function 'Schreibe_READ_POINT

#End Region

#End Region


#Region "GENERIC MEMBERS"


    ''' <summary>
    ''' Returns the ID the new feature should carry. A source ID not starting with "Temp" is kept
    ''' unchanged. Otherwise a fresh ID is requested from GetID, with the arm prefix "L" or "R", the
    ''' type's default ID and that arm's counter, searched within the source command's list. The old
    ''' → new pair is then recorded for later reference rewriting.
    ''' </summary>
    Public Function Get_ConvertedID(ByVal InnerCmd As PCDLRN.Command, ByVal FeatureTypeDependentDefaultID As String, ByVal FeatureTypeDependentCounter_L As Integer, ByVal FeatureTypeDependentCounter_R As Integer, ByVal ArmAssignment As ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT) As String


        ' Stays empty on any failure before the final assignment, so callers then receive an empty
        ' ID.
        Dim strFeatureName As String = String.Empty

        Try

            ' The test is case-sensitive and checks only the prefix. "Temp5" is renamed, while
            ' "temp5" and "PlaneTemp" are kept.
            If Not InnerCmd.ID.StartsWith("Temp") Then
                strFeatureName = InnerCmd.ID
            Else

                'Neue ID 
                Dim strNewAvailableID As String = String.Empty

                Dim pCmds As PCDLRN.Commands = InnerCmd.Parent

                ' Only LeftArm and RightArm are handled. Any other assignment leaves
                ' strNewAvailableID empty, which is then stored as the alias and returned.
                Select Case ArmAssignment

                    Case ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT.LeftArm
                        ' The counter is this function's ByVal copy of the My.Settings value. Any
                        ' change GetID makes to it does not reach the setting.
                        strNewAvailableID = GetID.Get_NextAvailable_IDInPartProgram("L", FeatureTypeDependentDefaultID, FeatureTypeDependentCounter_L, pCmds)
                    Case ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT.RightArm
                        strNewAvailableID = GetID.Get_NextAvailable_IDInPartProgram("R", FeatureTypeDependentDefaultID, FeatureTypeDependentCounter_R, pCmds)

                End Select

                'Liste: Key: Alter Name  Value: neuer Name
                Module_PublicProperties._ListAliasesForTempIDs.Add(InnerCmd.ID, strNewAvailableID)

                ' Assigned only after the alias is stored. If the list rejects the key, for
                ' example a Temp ID converted twice, the catch leaves the result empty.
                strFeatureName = strNewAvailableID

            End If


        Catch ex As Exception
            ' Errors are reported but not rethrown, so the calling writer continues with whatever
            ' ID is returned.
            GenericExeptionMessage(ex, "Get_ConvertedID")
        End Try

        ' Either the unchanged source ID, the new arm-specific ID, or an empty string after a
        ' failure.
        Return strFeatureName

    End Function

    ''' <summary>
    ''' Copies the reference IDs in text field 3, index by index starting at 1, from the source into
    ''' the new command. Any ID found in the Temp alias list is replaced by its converted name.
    ''' References to features not yet converted are written under their old Temp name.
    ''' </summary>
    Public Sub Schreibe_Feature_RefIDs(ByRef Cmd_Writ As PCDLRN.Command, ByRef Cmd_Read As PCDLRN.Command)

        Try

            Dim strRefID As String

            ' Plane - IST
            ' Datentyp: REscID               Feldnummer: 3
            '-----------------------------------------------------------------------------
            Dim counter As Integer = 1
            ' The loop has no fixed bound. It ends only on an empty entry or on an entry equal to
            ' the one before it.
            Do
                ' Reads the reference at the current index. Reading and writing use the same
                ' index, so positions are preserved.
                strRefID = Cmd_Read.GetText(3, counter)

                ' An empty or whitespace entry marks the end of the list, and nothing is written
                ' for it.
                If (String.IsNullOrWhiteSpace(strRefID)) Then
                    Exit Do
                End If


                ' Translates references to features renamed by Get_ConvertedID. For example,
                ' "Temp3" mapped to a new ID is written under that new ID at the same index.
                If Module_PublicProperties._ListAliasesForTempIDs.ContainsKey(strRefID) Then
                    Dim strNewID As String = Module_PublicProperties._ListAliasesForTempIDs.Item(strRefID)
                    Cmd_Writ.PutText(strNewID, 3, counter)
                Else
                    Cmd_Writ.PutText(strRefID, 3, counter)
                End If

                ' Each entry is written before it is compared with its predecessor. With
                ' references "A","B","B", all three are written and the loop stops at index 3
                ' because "B" repeats.
                If (counter > 1) Then
                    If String.Equals(strRefID, Cmd_Read.GetText(3, counter - 1)) Then
                        Exit Do
                    End If
                End If
                counter += 1
            Loop


            Dim nRefCount = Cmd_Read.GetDataTypeCount(3)

        Catch ex As Exception
            ' On failure, references written so far stay on the command and the rest are missing.
            GenericExeptionMessage(ex, "Schreibe_Feature_RefIDs")
        End Try

    End Sub

    ''' <summary>
    ''' Copies properties common to all feature kinds, in this order: vectors, centre points,
    ''' toggles 63 and 131, text field 79 index 1, AutoMove, then theoretical and measured diameter
    ''' and length. It ends with a redraw. Every step runs inside one Try, so a failure skips all
    ''' later steps without notifying the calling writer.
    ''' </summary>
    Private Sub Schreibe_FeatureGenericProperties(ByRef FeatCmd_Writ As PCDLRN.FeatCmd, ByRef FeatCmd_Read As PCDLRN.FeatCmd, ByVal ArmAssignment As ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT)

        Try


            ' Feature-Vektoren setzen
            '-----------------------------------------------------------------------------
            Schreibe_FeatureVectors(FeatCmd_Writ, FeatCmd_Read)

            ' Featurekosntruktion
            ' Datentyp: Coordinates          Feldnummer: 0
            '-----------------------------------------------------------------------------
            Schreibe_FeatureCenter(FeatCmd_Writ, FeatCmd_Read)

            ' A separate PointData from the module buffer, used only for the scalar diameter and
            ' length writes below.
            Dim PointData As PCDLRN.PointData = TryCast(CreateObject("PCDLRN.PointData"), PCDLRN.PointData)

            ' The feature command's parent is the command just added by the calling writer.
            Dim newcmd As PCDLRN.Command = FeatCmd_Writ.Parent

            Dim pCmds As PCDLRN.Commands = newcmd.Parent
            ' Keeps the list's insertion point right after the new command while its fields are
            ' being filled.
            pCmds.InsertionPointAfter(newcmd)

            ' Toggle and String Field für Partner Feature
            ' laden
            ' InnerCmd.FeatureCommand.ID
            '-----------------------------------------------------------------------------
            Dim nOptsIndex As Integer = FeatCmd_Read.Parent.GetToggleValue(63, 0)
            ' The option index is copied as a number, so source and target show the same option in
            ' field 63.
            FeatCmd_Writ.Parent.SetToggleString(nOptsIndex, 63, 0)

            ' Auto
            ' Bezugsmessbasis
            '-----------------------------------------------------------------------------
            nOptsIndex = FeatCmd_Read.Parent.GetToggleValue(131, 0)
            ' Same index copy for toggle field 131.
            FeatCmd_Writ.Parent.SetToggleString(nOptsIndex, 131, 0)

            ' Beschreibung
            Dim strDescription As String = FeatCmd_Read.Parent.GetText(79, 1)
            ' Copies the text of field 79 at index 1 unchanged.
            FeatCmd_Writ.Parent.PutText(strDescription, 79, 1)


            ' Automatisch verschieben
            '-----------------------------------------------------------------------------
            FeatCmd_Writ.AutoMove = FeatCmd_Read.AutoMove

            'Schreib Dimension Soll
            '-----------------------------------------------------------------------------
            'DM in dimension
            PointData.X = FeatCmd_Read.TheoDiam
            ' Only X is set on the PointData. Field 6 receives the theoretical diameter at index 2
            ' and, below, the measured diameter at index 3.
            FeatCmd_Writ.PutData(PointData, 6, 2)

            ' The same PointData is reused, so X is overwritten before each PutData.
            PointData.X = FeatCmd_Read.MeasDiam
            FeatCmd_Writ.PutData(PointData, 6, 3)

            'Maxmin
            PointData.X = FeatCmd_Read.TheoLength
            ' Field 14 carries the length at the same index pair: 2 for theoretical, 3 for
            ' measured.
            FeatCmd_Writ.PutData(PointData, 14, 2)

            PointData.X = FeatCmd_Read.MeasLength
            FeatCmd_Writ.PutData(PointData, 14, 3)

            'Generic op
            '-----------------------------------------------------------------------------
            FeatCmd_Writ.Parent.ReDraw()


        Catch ex As Exception
            ' Reported only; the calling writer still assigns references and returns the command.
            GenericExeptionMessage(ex, "Schreibe_FeatureGenericProperties")
        End Try

    End Sub


    ''' <summary>
    ''' Copies field 0 coordinates at indices 2, 3 and 27 from source to target through the shared
    ''' Point buffer. The three read/write pairs run in sequence, so each value is written before
    ''' the buffer is refilled.
    ''' </summary>
    Private Sub Schreibe_FeatureCenter(ByRef FeatCmd_Writ As PCDLRN.FeatCmd, ByVal FeatCmd_Read As PCDLRN.FeatCmd)

        '1)Set Theo Point/Radius
        '2)Set Meas Point/Radius
        '3)Set Evaluated Theo/Meas Point

        Const Coordinates As Integer = 0

        Try

            ' Index 2 is read first and written at once, before the buffer is refilled for index
            ' 3.
            FeatCmd_Read.GetData(Point, Coordinates, 2)  ' IPP?
            FeatCmd_Writ.PutData(Point, Coordinates, 2)


            FeatCmd_Read.GetData(Point, Coordinates, 3)  ' Actual?
            FeatCmd_Writ.PutData(Point, Coordinates, 3)


            FeatCmd_Read.GetData(Point, Coordinates, 27)  ' Eval Point
            FeatCmd_Writ.PutData(Point, Coordinates, 27)


        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_FeatureCenter")
        End Try

    End Sub

    ''' <summary>
    ''' Writes one given centre into the target: field 0 at indices 2, 3 and 27, plus fields 7 and 9
    ''' at index 27. Theoretical, actual and evaluated positions all end up equal to Center, with no
    ''' source command involved.
    ''' </summary>
    Public Sub Schreibe_FeatureCenter(ByRef Center As Common.Math.SOLLETIX.Point, ByRef FeatCmd_Writ As PCDLRN.FeatCmd)

        '1)Set Theo Point/Radius
        '2)Set Meas Point/Radius
        '3)Set Eval Point/Radius
        '4)Set Comp Point/Radius
        '5)Set Dev Point/Radius

        Const Coordinates As Integer = 0

        Dim PointData As PCDLRN.PointData

        Try

            ' Center is converted again before each write, so each PutData gets its own conversion
            ' result.
            PointData = Center.ToPCDPointData

            ' Standard
            FeatCmd_Writ.PutData(PointData, Coordinates, 2)


            PointData = Center.ToPCDPointData

            ' Actual?
            FeatCmd_Writ.PutData(PointData, Coordinates, 3)

            PointData = Center.ToPCDPointData
            ' Eval Point / Radius
            FeatCmd_Writ.PutData(PointData, Coordinates, 27)

            ' Fields 7 and 9 are written at index 27 only, unlike field 0, which also receives
            ' indices 2 and 3.
            PointData = Center.ToPCDPointData
            ' Comp. Point / Radius
            FeatCmd_Writ.PutData(PointData, 7, 27)

            PointData = Center.ToPCDPointData
            ' Dev Point / Radius
            FeatCmd_Writ.PutData(PointData, 9, 27)


        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_FeatureCenter")
        End Try

    End Sub

    ''' <summary>
    ''' Copies four vector fields, 1, 43, 36 and 2002, each at index 100, from source to target
    ''' through the shared Point buffer. Each read is written before the next read.
    ''' </summary>
    Private Sub Schreibe_FeatureVectors(ByRef FeatCmd_Writ As PCDLRN.FeatCmd, ByVal FeatCmd_Read As PCDLRN.FeatCmd)

        ' Vektoren können mittels INCADMobil importiert werden: ct9dvector
        ' Format:SOL  x y z 1 0 0 2 - 0 0 3 0 0 4
        ' Format:ACT  x
        ' Maximale Anzahl K-Vektoren in PCDMIS: 15

        Try


            'Feldnummer : 1 - SOL Vector
            '-----------------------------------------------------------------------------
            FeatCmd_Read.GetData(Point, 1, 100)   ' SOLL Vector
            ' 0 + 1 evaluates to field 1, the same field that was read.
            FeatCmd_Writ.PutData(Point, 0 + 1, 100)

            'Feldnummer : 43 - IST Vector
            '-----------------------------------------------------------------------------
            FeatCmd_Read.GetData(Point, 0 + 43, 100)   ' IST Vector
            FeatCmd_Writ.PutData(Point, 0 + 43, 100)

            'Feldnummer : 36 - ACT Vector
            '-----------------------------------------------------------------------------
            FeatCmd_Read.GetData(Point, 0 + 36, 100)   ' MES Vector
            FeatCmd_Writ.PutData(Point, 0 + 36, 100)

            'Feldnummer : 2002 -Delta Vector?!
            '-----------------------------------------------------------------------------
            FeatCmd_Read.GetData(Point, 0 + 2002, 100)   ' DIF Vector?
            FeatCmd_Writ.PutData(Point, 0 + 2002, 100)

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_FeatureVectors")
        End Try

    End Sub

    ''' <summary>
    ''' Writes one given vector into all four vector fields at index 100. Every vector field of the
    ''' target then holds the same direction.
    ''' </summary>
    Public Sub Schreibe_FeatureVectors(ByRef Vector As Vektor3, ByRef FeatCmd_Writ As PCDLRN.FeatCmd)

        Try

            Dim PointData As PCDLRN.PointData

            'Feldnummer : 1 - SOL Vector
            '-----------------------------------------------------------------------------
            PointData = Vector.ToPCDPointData
            FeatCmd_Writ.PutData(PointData, 0 + 1, 100)

            'Feldnummer : 43 - IST Vector
            '-----------------------------------------------------------------------------
            PointData = Vector.ToPCDPointData
            FeatCmd_Writ.PutData(PointData, 0 + 43, 100)

            'Feldnummer : 36 - ACT Vector
            '-----------------------------------------------------------------------------
            PointData = Vector.ToPCDPointData
            FeatCmd_Writ.PutData(PointData, 0 + 36, 100)

            'Feldnummer : 2002 -Delta Vector?!
            '-----------------------------------------------------------------------------
            PointData = Vector.ToPCDPointData
            ' The unary plus leaves the field number at 2002, the same field the private copy
            ' uses.
            FeatCmd_Writ.PutData(PointData, +2002, 100)

        Catch ex As Exception
            ' On failure, vector fields written before the error keep their new values and the
            ' rest keep their old ones.
            GenericExeptionMessage(ex, "Schreibe_FeatureVectors")
        End Try

    End Sub

#End Region


End Module
End Namespace
