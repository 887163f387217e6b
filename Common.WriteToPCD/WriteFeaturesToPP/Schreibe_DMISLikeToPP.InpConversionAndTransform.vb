' Copies PCDLRN commands into a part program, each one placed directly after an anchor command.
' Feature, move and modal commands are sorted by category and type and handed to per-type writers
' in Write_FeatureCommands, Write_MoveCommands and Write_ModalCommands. Each dispatcher first sets
' the insertion point after the anchor. It moves the caller's ByRef Cmd onto the newly written
' command, so repeated calls add commands one after another. Failures are shown as message boxes
' through GenericExeptionMessage instead of being raised. The Transform helpers push points and
' vectors through a DmisMatrix, forward or back, using a temporary PointData object.
Imports System.Windows.Forms

Namespace WriteFeaturesToPP

Partial Public Module Schreibe_DMISLikeToPP

#Region "INP to PP File Conversion"


#Region "Write_FeatureCommand"

    ''' <summary>
    ''' InnerCmd is the source command and Cmd is the anchor. Because Cmd is ByRef, the caller's
    ''' variable ends up on the written command. An unknown type leaves Cmd unchanged, and the
    ''' anchor itself is returned. Nothing is returned only when an exception is caught.
    ''' </summary>
    Public Function Schreibe_FeatureCommand(ByRef Cmd As PCDLRN.Command, ByVal InnerCmd As PCDLRN.Command, ByVal ArmAssignment As Common.ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT) As PCDLRN.Command
        ' This default survives only on the exception path; every other path returns Cmd
        ' explicitly.
        Schreibe_FeatureCommand = Nothing

        Try
            ' Without this, the writers would add the new command wherever the insertion point was
            ' last left, not right after the anchor.
            Cmd.Parent.InsertionPointAfter(Cmd)

            ' The category flags are tested in this order and the first true one wins, so a
            ' command reporting several flags is written by the earliest matching branch.
            If InnerCmd.IsDCCFeature Then
                Select Case InnerCmd.Type
                    Case PCDLRN.OBTYPE.CONTACT_VECTOR_POINT_FEATURE
                        Cmd = Write_FeatureCommands.Write_FeatureCommands.Schreibe_CONTACT_VECTOR_POINT_FEATURE(Cmd, InnerCmd, ArmAssignment)
                    Case PCDLRN.OBTYPE.CONTACT_CONE_FEATURE
                        Cmd = Write_FeatureCommands.Write_FeatureCommands.Schreibe_CONTACT_CONE_FEATURE(Cmd, InnerCmd, ArmAssignment)
                    Case Else
                        ' The message names the unrecognized type, and execution continues with
                        ' Cmd still pointing at the anchor.
                        MessageBox.Show("Unkown IsDCCFeature Command", InnerCmd.TypeDescription)
                End Select

                ' This early return, like the ones in the measured, constructed and hit branches,
                ' skips the ReDraw below.
                Return Cmd

            ElseIf InnerCmd.IsMeasuredFeature Then
                Select Case InnerCmd.Type
                    ' These five measured shapes share one generic writer, while circle and plane
                    ' have dedicated writers.
                    Case PCDLRN.OBTYPE.MEASURED_LINE, PCDLRN.OBTYPE.MEASURED_CONE, PCDLRN.OBTYPE.MEASURED_CYLINDER, _
                        PCDLRN.OBTYPE.MEASURED_ROUNDSLOT, PCDLRN.OBTYPE.MEASURED_SQUARESLOT
                        Cmd = Write_FeatureCommands.Write_FeatureCommands.Schreibe_MEASURED_FEATURE(Cmd, InnerCmd, ArmAssignment)
                    Case PCDLRN.OBTYPE.MEASURED_CIRCLE
                        Cmd = Write_FeatureCommands.Write_FeatureCommands.Schreibe_MEASURED_CIRCLE(Cmd, InnerCmd, ArmAssignment)
                    Case PCDLRN.OBTYPE.MEASURED_PLANE
                        Cmd = Write_FeatureCommands.Write_FeatureCommands.Schreibe_MEASURED_PLANE(Cmd, InnerCmd, ArmAssignment)
                    Case Else
                        MessageBox.Show("Unkown IsMeasuredFeature Command", InnerCmd.TypeDescription)
                End Select

                Return Cmd

            ElseIf InnerCmd.IsConstructedFeature Then
                Select Case InnerCmd.Type
                    Case PCDLRN.OBTYPE.CONSTRUCT_CAST_CIRCLE_FIT
                        Cmd = Write_FeatureCommands.Write_FeatureCommands.Schreibe_CONST_CAST_CIRCLE(Cmd, InnerCmd, ArmAssignment)
                    Case PCDLRN.OBTYPE.CONSTRUCT_CAST_PLANE_FIT
                        Cmd = Write_FeatureCommands.Write_FeatureCommands.Schreibe_CONST_CAST_PLANE(Cmd, InnerCmd, ArmAssignment)
                    Case PCDLRN.OBTYPE.CONSTRUCT_CAST_POINT_PROJECTION
                        Cmd = Write_FeatureCommands.Write_FeatureCommands.Schreibe_CONST_CAST_POINT(Cmd, InnerCmd, ArmAssignment)
                    Case PCDLRN.OBTYPE.CONSTRUCT_INT_LINE
                        Cmd = Write_FeatureCommands.Write_FeatureCommands.Schreibe_CONST_INT_LINE(Cmd, InnerCmd, ArmAssignment)
                    Case PCDLRN.OBTYPE.CONSTRUCT_MID_POINT
                        Cmd = Write_FeatureCommands.Write_FeatureCommands.Schreibe_CONST_MID_POINT(Cmd, InnerCmd, ArmAssignment)
                    Case PCDLRN.OBTYPE.CONSTRUCT_PIERCE_POINT
                        Cmd = Write_FeatureCommands.Write_FeatureCommands.Schreibe_CONST_PIERCE_POINT(Cmd, InnerCmd, ArmAssignment)
                    ' Every constructed type listed here goes through the same generic
                    ' construction writer.
                    Case PCDLRN.OBTYPE.CONSTRUCT_ANGLE_LINE_LINE, _
                        PCDLRN.OBTYPE.CONSTRUCT_ANGLE_PLUS_PLANE_PLANE, _
                        PCDLRN.OBTYPE.CONSTRUCT_OFFSET_LINE_LINE, _
                        PCDLRN.OBTYPE.CONSTRUCT_OFFSET_POINT_POINT, _
                        PCDLRN.OBTYPE.CONSTRUCT_OFFSET_POINT_IN_LINE_PLANE, _
                        PCDLRN.OBTYPE.CONSTRUCT_INT_PLANE, _
                        PCDLRN.OBTYPE.CONSTRUCT_INT_OFFSET_LINE_PLANE, _
                        PCDLRN.OBTYPE.CONSTRUCT_MAX_MATERIAL_LINE, _
                        PCDLRN.OBTYPE.CONSTRUCT_MIN_MATERIAL_LINE, _
                        PCDLRN.OBTYPE.CONSTRUCT_PROJ_POINT_LINE, _
                        PCDLRN.OBTYPE.CONSTRUCT_THREE_PLANE_INT
                        Cmd = Write_FeatureCommands.Write_FeatureCommands.Schreibe_CONST_FEATURE(Cmd, InnerCmd, ArmAssignment)
                    Case PCDLRN.OBTYPE.CONSTRUCT_PROJ_CIRCLE
                        Cmd = Write_FeatureCommands.Write_FeatureCommands.Schreibe_CONST_PROJ_CIRCLE(Cmd, InnerCmd, ArmAssignment)
                    Case PCDLRN.OBTYPE.CONSTRUCT_GENERIC
                        Cmd = Write_FeatureCommands.Write_FeatureCommands.Schreibe_GENERIC_CONSTRUCTION(Cmd, InnerCmd, ArmAssignment)
                    Case Else
                        MessageBox.Show("Unkown IsConstructedFeature Command", InnerCmd.TypeDescription)
                End Select

                Return Cmd

            ElseIf InnerCmd.IsHit Then
                Select Case InnerCmd.Type
                    Case PCDLRN.OBTYPE.BASIC_HIT
                        ' The hit writer is the only feature writer here called without the arm
                        ' assignment.
                        Cmd = Write_FeatureCommands.Write_FeatureCommands.Schreibe_BASIC_HIT(Cmd, InnerCmd)
                    Case Else
                        MessageBox.Show("Unkown IsHit Command", InnerCmd.TypeDescription)
                End Select

                Return Cmd

            Else
                ' Commands that match no category land here, for example read points and the end
                ' marker of a measured feature.
                Select Case InnerCmd.Type
                    Case PCDLRN.OBTYPE.READ_POINT
                        Cmd = Write_FeatureCommands.Write_FeatureCommands.Schreibe_READ_POINT(Cmd, InnerCmd, ArmAssignment)
                    Case PCDLRN.OBTYPE.END_MEASURED_FEATURE
                        ' Only Cmd is passed, so this writer takes nothing from InnerCmd.
                        Cmd = Write_FeatureCommands.Write_FeatureCommands.Schreibe_END_MEASURED_FEATURE(Cmd)
                    Case Else
                        MessageBox.Show("Unkown Command", InnerCmd.TypeDescription)
                End Select

            End If

            ' ReDraw is reached only from the final Else branch, because all other branches have
            ' already returned.
            Cmd.ReDraw()

            Return Cmd

        Catch ex As Exception
            ' The function then returns Nothing. If the failure happened after a writer returned,
            ' the caller's Cmd has already moved to the new command.
            GenericExeptionMessage(ex, "Schreibe_FeatureCommand")
        Finally
        End Try

    End Function

#End Region

#Region "Write_MoveCommands"

    ''' <summary>
    ''' Handles two move types: a move point whose XYZ is copied from the source, and an end-retract
    ''' that is added directly.
    ''' </summary>
    Public Function Schreibe_MoveCommand(ByRef Cmd As PCDLRN.Command, ByVal InnerCmd As PCDLRN.Command, ByVal ArmAssignment As Common.ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT) As PCDLRN.Command

        Schreibe_MoveCommand = Nothing

        Try
            ' The collection is kept in a variable because the END_RETRACT case adds to it
            ' directly.
            Dim oCmds As PCDLRN.Commands = Cmd.Parent
            oCmds.InsertionPointAfter(Cmd)
            ' Read for every type, although only the MOVE_POINT case uses its coordinates.
            Dim MoveCmd As PCDLRN.MoveCmd = InnerCmd.MoveCommand
            Select Case InnerCmd.Type
                Case PCDLRN.OBTYPE.MOVE_POINT
                    ' The coordinates are copied exactly as stored on the source command, with no
                    ' matrix transform applied.
                    Cmd = Write_MoveCommands.Schreibe_MOVE_POINT(Cmd, MoveCmd.XYZ.X, MoveCmd.XYZ.Y, MoveCmd.XYZ.Z)
                Case PCDLRN.OBTYPE.END_RETRACT
                    ' The end-retract is added at the insertion point set above, so it follows the
                    ' anchor like the writer-produced commands.
                    Cmd = oCmds.Add(PCDLRN.OBTYPE.END_RETRACT, True)
                    Cmd.Marked = True
                Case Else
                    MessageBox.Show("Unkown Command", InnerCmd.TypeDescription)
            End Select

            Return Cmd

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_MoveCommand")
        Finally
        End Try
    End Function

#End Region

#Region "Write_ModalCommands"

    ''' <summary>
    ''' Maps each modal type to its writer, passing either the manual/DCC mode or the distance value
    ''' from the source command's modal data.
    ''' </summary>
    Public Function Schreibe_ModalCommand(ByRef Cmd As PCDLRN.Command, ByVal InnerCmd As PCDLRN.Command, ByVal ArmAssignment As Common.ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT) As PCDLRN.Command

        Schreibe_ModalCommand = Nothing

        Try
            Cmd.Parent.InsertionPointAfter(Cmd)

            Dim ModalCmd As PCDLRN.ModalCmd = InnerCmd.ModalCommand

            Select Case InnerCmd.Type
                Case PCDLRN.OBTYPE.MANUAL_DCC_MODE
                    Cmd = Write_ModalCommands.Schreibe_MAN_DCC_MODE(Cmd, ModalCmd.ManDCCMode)
                Case PCDLRN.OBTYPE.PREHIT_DISTANCE
                    ' The prehit, retract and check cases all read the same DISTANCE property, and
                    ' only the target writer differs.
                    Cmd = Write_ModalCommands.Schreibe_PREHIT_DISTANCE(Cmd, ModalCmd.DISTANCE)
                Case PCDLRN.OBTYPE.RETRACT_DISTANCE
                    Cmd = Write_ModalCommands.Schreibe_RETRACT_DISTANCE(Cmd, ModalCmd.DISTANCE)
                Case PCDLRN.OBTYPE.CHECK_DISTANCE
                    Cmd = Write_ModalCommands.Schreibe_CHECK_DISTANCE(Cmd, ModalCmd.DISTANCE)
                Case Else
                    MessageBox.Show("Unkown Command", InnerCmd.TypeDescription)
            End Select

            Return Cmd

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_ModalCommand")
        Finally
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Shows the exception text, a blank line and then the name of the failing routine, titled with
    ''' the application's product name.
    ''' </summary>
    Public Sub GenericExeptionMessage(ByVal locEx As Exception, ByVal sSubOrFunctionName As String)
        Try
            MessageBox.Show(locEx.Message & vbNewLine & vbNewLine & sSubOrFunctionName, _
                            My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        Catch ex As Exception
            ' Reached if building or showing the first box throws. An exception raised here is not
            ' caught and escapes to the caller.
            MessageBox.Show(ex.Message & vbNewLine & vbNewLine & "GenericExeptionMessage", _
                            My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
        End Try
    End Sub

#End Region

#Region "Transform"

    ''' <summary>
    ''' The result starts as a new Vektor3, so after a caught failure the caller gets that default
    ''' vector, not Nothing.
    ''' </summary>
    Public Function Transform_VectorForward_CADToPart(ByVal curCADToPartDMISMatrix As PCDLRN.DmisMatrix, ByRef curVector As Common.Math.SOLLETIX.Vektor3) As Common.Math.SOLLETIX.Vektor3
        Transform_VectorForward_CADToPart = New Common.Math.SOLLETIX.Vektor3

        Try
            ' Each call late-binds a fresh PointData COM object as scratch storage, and
            ' TransformDataForward overwrites it in place.
            Dim oLocVectorPointData As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
            oLocVectorPointData.IJK(curVector.I, curVector.J, curVector.K)
            ' The IJK is transformed as a vector type, and the result is read back from the same
            ' PointData object.
            curCADToPartDMISMatrix.TransformDataForward(oLocVectorPointData, PCDLRN.ENUM_TRANSFORMATION_TYPES.TV_VECTOR, PCDLRN.ENUM_PLANE_TYPE.ANY_PLANE)
            Transform_VectorForward_CADToPart.IJK(oLocVectorPointData.I, oLocVectorPointData.J, oLocVectorPointData.K)
        Catch ex As Exception
            GenericExeptionMessage(ex, "Transform_VectorForward_CADToPart")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Same steps as the vector version, but it fills XYZ and transforms with the point type.
    ''' </summary>
    Public Function Transform_PointForward_CADToPart(ByVal curCADToPartDMISMatrix As PCDLRN.DmisMatrix, ByRef curPoint As Common.Math.SOLLETIX.Point) As Common.Math.SOLLETIX.Point
        Transform_PointForward_CADToPart = New Common.Math.SOLLETIX.Point

        Try
            Dim oLocPointData As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
            oLocPointData.XYZ(curPoint.X, curPoint.Y, curPoint.Z)
            curCADToPartDMISMatrix.TransformDataForward(oLocPointData, PCDLRN.ENUM_TRANSFORMATION_TYPES.TV_POINT, PCDLRN.ENUM_PLANE_TYPE.ANY_PLANE)
            Transform_PointForward_CADToPart.XYZ(oLocPointData.X, oLocPointData.Y, oLocPointData.Z)
        Catch ex As Exception
            GenericExeptionMessage(ex, "Transform_PointForward_CADToPart")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' The point and the vector are transformed separately through the same matrix. Each inner call
    ''' catches its own errors, so a failed point still leaves its default value and the vector is
    ''' still transformed.
    ''' </summary>
    Public Function Transform_VectorPointForward_CADToPart(ByVal curCADToPartDMISMatrix As PCDLRN.DmisMatrix, ByRef curVectorPoint As Common.Math.SOLLETIX.VectorPoint) As Common.Math.SOLLETIX.VectorPoint
        Transform_VectorPointForward_CADToPart = New Common.Math.SOLLETIX.VectorPoint

        Try
            ' Errors from this call are reported inside it, so the Catch below sees mainly
            ' failures from reading curVectorPoint or assigning the parts.
            Transform_VectorPointForward_CADToPart.Point = Transform_PointForward_CADToPart(curCADToPartDMISMatrix, curVectorPoint.Point)
            Transform_VectorPointForward_CADToPart.Vector = Transform_VectorForward_CADToPart(curCADToPartDMISMatrix, curVectorPoint.Vector)
        Catch ex As Exception
            GenericExeptionMessage(ex, "TransformVectorFromCADToLocalDMISMatrix")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Same as the forward vector transform, but it calls TransformDataBack on the matrix.
    ''' </summary>
    Public Function Transform_VectorBackward_CADToPart(ByVal curCADToPartDMISMatrix As PCDLRN.DmisMatrix, ByRef curVector As Common.Math.SOLLETIX.Vektor3) As Common.Math.SOLLETIX.Vektor3
        Transform_VectorBackward_CADToPart = New Common.Math.SOLLETIX.Vektor3

        Try
            Dim oLocVectorPointData As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
            oLocVectorPointData.IJK(curVector.I, curVector.J, curVector.K)
            curCADToPartDMISMatrix.TransformDataBack(oLocVectorPointData, PCDLRN.ENUM_TRANSFORMATION_TYPES.TV_VECTOR, PCDLRN.ENUM_PLANE_TYPE.ANY_PLANE)
            Transform_VectorBackward_CADToPart.IJK(oLocVectorPointData.I, oLocVectorPointData.J, oLocVectorPointData.K)
        Catch ex As Exception
            GenericExeptionMessage(ex, "Transform_VectorBackward_CADToPart")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Point counterpart of the backward vector transform. It returns a new default Point if the
    ''' transform throws.
    ''' </summary>
    Public Function Transform_PointBackward_CADToPart(ByVal curCADToPartDMISMatrix As PCDLRN.DmisMatrix, ByRef curPoint As Common.Math.SOLLETIX.Point) As Common.Math.SOLLETIX.Point
        Transform_PointBackward_CADToPart = New Common.Math.SOLLETIX.Point

        Try
            Dim oLocPointData As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
            oLocPointData.XYZ(curPoint.X, curPoint.Y, curPoint.Z)
            curCADToPartDMISMatrix.TransformDataBack(oLocPointData, PCDLRN.ENUM_TRANSFORMATION_TYPES.TV_POINT, PCDLRN.ENUM_PLANE_TYPE.ANY_PLANE)
            Transform_PointBackward_CADToPart.XYZ(oLocPointData.X, oLocPointData.Y, oLocPointData.Z)
        Catch ex As Exception
            GenericExeptionMessage(ex, "Transform_PointBackward_CADToPart")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Pairs the backward point and vector transforms. As in the forward version, each half reports
    ''' its own failure and does not stop the other half.
    ''' </summary>
    Public Function Transform_VectorPointBackward_CADToPart(ByVal curCADToPartDMISMatrix As PCDLRN.DmisMatrix, ByRef curVectorPoint As Common.Math.SOLLETIX.VectorPoint) As Common.Math.SOLLETIX.VectorPoint
        Transform_VectorPointBackward_CADToPart = New Common.Math.SOLLETIX.VectorPoint

        Try
            Transform_VectorPointBackward_CADToPart.Point = Transform_PointBackward_CADToPart(curCADToPartDMISMatrix, curVectorPoint.Point)
            Transform_VectorPointBackward_CADToPart.Vector = Transform_VectorBackward_CADToPart(curCADToPartDMISMatrix, curVectorPoint.Vector)
        Catch ex As Exception
            GenericExeptionMessage(ex, "Transform_VectorPointBackward_CADToPart")
        Finally
        End Try
    End Function

#End Region

#Region "Old Code"

    ''' <summary>
    ''' Casting integers to this enum gives Z for 1, X for 2 and Y for 3, not the X, Y, Z order in
    ''' which the members are declared.
    ''' </summary>
    Enum MyAxis
        XAXIS = 2
        YAXIS = 3
        ZAXIS = 1
    End Enum

#End Region

End Module
End Namespace
