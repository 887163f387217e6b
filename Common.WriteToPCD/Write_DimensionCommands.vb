' Writes dimension location blocks into a PCDLRN part program by copying them from source
' commands. A block is a DIMENSION_START_LOCATION, then one line per axis (X, Y, Z, D, L, T or
' RT), then DIMENSION_END_LOCATION. Each function inserts its command after Cmd and hands it back
' through the return value and ByRef Cmd, so calling them in that order with the same variable
' rebuilds the block in sequence. The axis functions differ only in command type and share
' Write_DimensionAxis for copying values, and errors go to GenericExeptionMessage with Nothing
' returned.
Option Explicit On
Option Infer On

Imports PCDLRN
Module Write_DimensionCommands

    ''' <summary>
    ''' Opens the block with the source's ID and Feat1; Feat1 is copied as is, without the alias
    ''' lookup the alignment commands use.
    ''' </summary>
    Public Function Schreibe_DIMENSION_START_LOCATION(ByRef Cmd As PCDLRN.Command, ByVal InnerCmd As PCDLRN.Command) As PCDLRN.Command

        Schreibe_DIMENSION_START_LOCATION = Nothing
        Try

            Dim Cmds As PCDLRN.Commands = Cmd.Parent
            Cmds.InsertionPointAfter(Cmd)

            Dim DimensionCmd_Read As PCDLRN.DimensionCmd = InnerCmd.DimensionCommand
            Cmd = Cmds.Add(PCDLRN.OBTYPE.DIMENSION_START_LOCATION, True)
            Dim DimensionCmd_Write As PCDLRN.DimensionCmd = Cmd.DimensionCommand
            DimensionCmd_Write.ID = DimensionCmd_Read.ID
            DimensionCmd_Write.Feat1 = DimensionCmd_Read.Feat1
            Cmd.ReDraw()

            Return Cmd


        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_DIMENSION_START_LOCATION")
        End Try

    End Function

    ''' <summary>
    ''' Example of chaining: with Cmd at command A, the start call yields B after A, this call
    ''' yields C after B and the end call yields D after C. Passing A again instead of the returned
    ''' command would place C directly after A, ahead of B.
    ''' </summary>
    Public Function Schreibe_DIMENSION_X_LOCATION(ByRef Cmd As PCDLRN.Command, ByVal InnerCmd As PCDLRN.Command) As PCDLRN.Command

        Schreibe_DIMENSION_X_LOCATION = Nothing
        Try

            Dim Cmds As PCDLRN.Commands = Cmd.Parent
            Cmds.InsertionPointAfter(Cmd)

            Dim DimensionCmd_Read As PCDLRN.DimensionCmd = InnerCmd.DimensionCommand
            Cmd = Cmds.Add(PCDLRN.OBTYPE.DIMENSION_X_LOCATION, True)
            Dim DimensionCmd_Write As PCDLRN.DimensionCmd = Cmd.DimensionCommand
            Call Write_DimensionAxis(DimensionCmd_Write, DimensionCmd_Read)
            Cmd.ReDraw()

            Return Cmd

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_DIMENSION_X_LOCATION")
        End Try

    End Function

    ''' <summary>
    ''' Y line; identical to the X version apart from the command type.
    ''' </summary>
    Public Function Schreibe_DIMENSION_Y_LOCATION(ByRef Cmd As PCDLRN.Command, ByVal InnerCmd As PCDLRN.Command) As PCDLRN.Command

        Schreibe_DIMENSION_Y_LOCATION = Nothing
        Try

            Dim Cmds As PCDLRN.Commands = Cmd.Parent
            Cmds.InsertionPointAfter(Cmd)

            Dim DimensionCmd_Read As PCDLRN.DimensionCmd = InnerCmd.DimensionCommand
            Cmd = Cmds.Add(PCDLRN.OBTYPE.DIMENSION_Y_LOCATION, True)
            Dim DimensionCmd_Write As PCDLRN.DimensionCmd = Cmd.DimensionCommand
            Call Write_DimensionAxis(DimensionCmd_Write, DimensionCmd_Read)
            Cmd.ReDraw()


            Return Cmd


        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_DIMENSION_Y_LOCATION")
        End Try

    End Function

    ''' <summary>
    ''' Z line; all value copying is left to Write_DimensionAxis.
    ''' </summary>
    Public Function Schreibe_DIMENSION_Z_LOCATION(ByRef Cmd As PCDLRN.Command, ByVal InnerCmd As PCDLRN.Command) As PCDLRN.Command

        Schreibe_DIMENSION_Z_LOCATION = Nothing
        Try

            Dim Cmds As PCDLRN.Commands = Cmd.Parent
            Cmds.InsertionPointAfter(Cmd)

            Dim DimensionCmd_Read As PCDLRN.DimensionCmd = InnerCmd.DimensionCommand
            Cmd = Cmds.Add(PCDLRN.OBTYPE.DIMENSION_Z_LOCATION, True)
            Dim DimensionCmd_Write As PCDLRN.DimensionCmd = Cmd.DimensionCommand
            Call Write_DimensionAxis(DimensionCmd_Write, DimensionCmd_Read)
            Cmd.ReDraw()

            Return Cmd
        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_DIMENSION_Z_LOCATION")
        End Try

    End Function

    ''' <summary>
    ''' D line, built the same way as the X, Y and Z lines.
    ''' </summary>
    Public Function Schreibe_DIMENSION_D_LOCATION(ByRef Cmd As PCDLRN.Command, ByVal InnerCmd As PCDLRN.Command) As PCDLRN.Command

        Schreibe_DIMENSION_D_LOCATION = Nothing
        Try

            Dim Cmds As PCDLRN.Commands = Cmd.Parent
            Cmds.InsertionPointAfter(Cmd)

            Dim DimensionCmd_Read As PCDLRN.DimensionCmd = InnerCmd.DimensionCommand
            Cmd = Cmds.Add(PCDLRN.OBTYPE.DIMENSION_D_LOCATION, True)
            Dim DimensionCmd_Write As PCDLRN.DimensionCmd = Cmd.DimensionCommand
            Call Write_DimensionAxis(DimensionCmd_Write, DimensionCmd_Read)
            Cmd.ReDraw()

            Return Cmd

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_DIMENSION_D_LOCATION")
        End Try

    End Function


    ''' <summary>
    ''' L line, built the same way as the other axis lines.
    ''' </summary>
    Public Function Schreibe_DIMENSION_L_LOCATION(ByRef Cmd As PCDLRN.Command, ByVal InnerCmd As PCDLRN.Command) As PCDLRN.Command

        Schreibe_DIMENSION_L_LOCATION = Nothing
        Try

            Dim Cmds As PCDLRN.Commands = Cmd.Parent
            Cmds.InsertionPointAfter(Cmd)

            Dim DimensionCmd_Read As PCDLRN.DimensionCmd = InnerCmd.DimensionCommand
            Cmd = Cmds.Add(PCDLRN.OBTYPE.DIMENSION_L_LOCATION, True)
            Dim DimensionCmd_Write As PCDLRN.DimensionCmd = Cmd.DimensionCommand
            Call Write_DimensionAxis(DimensionCmd_Write, DimensionCmd_Read)
            Cmd.ReDraw()

            Return Cmd

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_DIMENSION_L_LOCATION")
        End Try

    End Function


    ''' <summary>
    ''' T line, built the same way as the other axis lines.
    ''' </summary>
    Public Function Schreibe_DIMENSION_T_LOCATION(ByRef Cmd As PCDLRN.Command, ByVal InnerCmd As PCDLRN.Command) As PCDLRN.Command

        Schreibe_DIMENSION_T_LOCATION = Nothing
        Try

            Dim Cmds As PCDLRN.Commands = Cmd.Parent
            Cmds.InsertionPointAfter(Cmd)

            Dim DimensionCmd_Read As PCDLRN.DimensionCmd = InnerCmd.DimensionCommand
            Cmd = Cmds.Add(PCDLRN.OBTYPE.DIMENSION_T_LOCATION, True)
            Dim DimensionCmd_Write As PCDLRN.DimensionCmd = Cmd.DimensionCommand
            Call Write_DimensionAxis(DimensionCmd_Write, DimensionCmd_Read)
            Cmd.ReDraw()

            Return Cmd

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_DIMENSION_T_LOCATION")
        End Try

    End Function

    ''' <summary>
    ''' RT line, built the same way as the other axis lines.
    ''' </summary>
    Public Function Schreibe_DIMENSION_RT_LOCATION(ByRef Cmd As PCDLRN.Command, ByVal InnerCmd As PCDLRN.Command) As PCDLRN.Command

        Schreibe_DIMENSION_RT_LOCATION = Nothing
        Try

            Dim Cmds As PCDLRN.Commands = Cmd.Parent
            Cmds.InsertionPointAfter(Cmd)

            Dim DimensionCmd_Read As PCDLRN.DimensionCmd = InnerCmd.DimensionCommand
            Cmd = Cmds.Add(PCDLRN.OBTYPE.DIMENSION_RT_LOCATION, True)
            Dim DimensionCmd_Write As PCDLRN.DimensionCmd = Cmd.DimensionCommand
            Call Write_DimensionAxis(DimensionCmd_Write, DimensionCmd_Read)
            Cmd.ReDraw()

            Return Cmd

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_DIMENSION_RT_LOCATION")
        End Try

    End Function

    ''' <summary>
    ''' Closes the block; it takes no source command because nothing is copied into it, and unlike
    ''' the other functions it does not call ReDraw.
    ''' </summary>
    Public Function Schreibe_DIMENSION_END_LOCATION(ByRef Cmd As PCDLRN.Command) As PCDLRN.Command

        Schreibe_DIMENSION_END_LOCATION = Nothing
        Try

            Dim Cmds As PCDLRN.Commands = Cmd.Parent
            Cmds.InsertionPointAfter(Cmd)

            Cmd = Cmds.Add(PCDLRN.OBTYPE.DIMENSION_END_LOCATION, True)

            Return Cmd

        Catch ex As Exception
            GenericExeptionMessage(ex, "DIMENSION_END_LOCATION")
        End Try

    End Function

#Region "   Write_DimensionAxis  "

    ''' <summary>
    ''' Copies ID, NOMINAL, Plus and Minus from the read dimension onto the written one. It catches
    ''' its own errors, so a failed copy shows a message, but the calling function still redraws and
    ''' returns the new command. Neither ByRef argument is reassigned; only their properties change.
    ''' </summary>
    Private Sub Write_DimensionAxis(ByRef DimensionCmd_Writ As PCDLRN.DimensionCmd, ByRef DimensionCmd_Read As PCDLRN.DimensionCmd)

        Try
            ' Properties are set in this order, so if a later assignment fails, the earlier ones
            ' stay set on the new command.
            DimensionCmd_Writ.ID = DimensionCmd_Read.ID
            DimensionCmd_Writ.NOMINAL = DimensionCmd_Read.NOMINAL
            DimensionCmd_Writ.Plus = DimensionCmd_Read.Plus
            DimensionCmd_Writ.Minus = DimensionCmd_Read.Minus
        Catch ex As Exception
            GenericExeptionMessage(ex, "Write_DimensionAxis")
        End Try

    End Sub

#End Region

End Module
