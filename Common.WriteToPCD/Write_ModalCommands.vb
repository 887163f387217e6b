' Inserts modal setting commands into a PCDLRN command list: check distance, manual or DCC mode,
' prehit distance and retract distance. Each writer moves the insertion point behind the anchor,
' adds one command of its OBTYPE, sets a single ModalCommand property and redraws it. The ByRef
' anchor is reassigned to the new command and also returned, so a caller can chain calls in order.
' On an exception the error is reported and the result is Nothing, but the caller's Cmd may
' already refer to the new command if the failure came after the Add.
Option Explicit On
Option Strict On

Imports System.Globalization.CultureInfo
Imports System.Reflection

Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports Common.CommonEnumeration

Module Write_ModalCommands
    Dim Point As PCDLRN.PointData = CType(CreateObject("PCDLRN.PointData"), PCDLRN.PointData)

    '-------------------------------
    Public Function Schreibe_CHECK_DISTANCE(ByRef Cmd As PCDLRN.Command, Distance As Double) As PCDLRN.Command
        'LINESAFE PG2 Pos. 202
        'Schreibt CheckDistance-Command in das Programm
        '-----
        Schreibe_CHECK_DISTANCE = Nothing
        Try
            Dim CmdColl As PCDLRN.Commands = Cmd.Parent
            CmdColl.InsertionPointAfter(Cmd)
            Cmd = CmdColl.Add(PCDLRN.OBTYPE.CHECK_DIST, True)
            ' Distance is passed through without any range or sign check.
            Cmd.ModalCommand.DISTANCE = Distance
            Cmd.ReDraw()

            Return Cmd
        Catch ex As Exception
            Module_GlobalDeclarations.GenericExeptionMessage(ex, "Schreibe_CHECK_DISTANCE")
        End Try

    End Function

    '-------------------------------
    Public Function Schreibe_MAN_DCC_MODE(ByRef Cmd As PCDLRN.Command, ManDccMode As PCDLRN.DCCMODE) As PCDLRN.Command
        '-----
        Schreibe_MAN_DCC_MODE = Nothing
        Try
            Dim CmdColl As PCDLRN.Commands = Cmd.Parent
            CmdColl.InsertionPointAfter(Cmd)
            Cmd = CmdColl.Add(PCDLRN.OBTYPE.MAN_DCC_MODE, True)
            ' The requested mode is written without any check against the previous mode.
            Cmd.ModalCommand.ManDCCMode = ManDccMode
            Cmd.ReDraw()

            Return Cmd
        Catch ex As Exception
            Module_GlobalDeclarations.GenericExeptionMessage(ex, "Schreibe_MAN_DCC_MODE")
        End Try
    End Function

    '-------------------------------
    Public Function Schreibe_PREHIT_DISTANCE(ByRef Cmd As PCDLRN.Command, Distance As Double) As PCDLRN.Command
        'LINESAFE PG2 Pos. 202
        'Schreibt PrehitDistance-Command in das Programm
        '-----
        Schreibe_PREHIT_DISTANCE = Nothing
        Try
            Dim CmdColl As PCDLRN.Commands = Cmd.Parent
            CmdColl.InsertionPointAfter(Cmd)
            Cmd = CmdColl.Add(PCDLRN.OBTYPE.PREHIT_DIST, True)
            ' Prehit uses the same DISTANCE property as check distance; only the OBTYPE added
            ' differs.
            Cmd.ModalCommand.DISTANCE = Distance
            Cmd.ReDraw()

            Return Cmd
        Catch ex As Exception
            Module_GlobalDeclarations.GenericExeptionMessage(ex, "Schreibe_PREHIT_DISTANCE")
        End Try
    End Function

    '-------------------------------
    Public Function Schreibe_RETRACT_DISTANCE(ByRef Cmd As PCDLRN.Command, Distance As Double) As PCDLRN.Command
        'LINESAFE PG2 Pos. 202
        'Schreibt RetractDistance-Command in das Programm
        '-----
        Schreibe_RETRACT_DISTANCE = Nothing
        Try
            Dim CmdColl As PCDLRN.Commands = Cmd.Parent
            CmdColl.InsertionPointAfter(Cmd)
            Cmd = CmdColl.Add(PCDLRN.OBTYPE.RETRACT_DIST, True)
            ' As with prehit and check distance, only the OBTYPE tells this setting apart; the
            ' value goes into the same DISTANCE property.
            Cmd.ModalCommand.DISTANCE = Distance
            Cmd.ReDraw()

            Return Cmd
        Catch ex As Exception
            Module_GlobalDeclarations.GenericExeptionMessage(ex, "Schreibe_RETRACT_DISTANCE")
        End Try
    End Function

End Module
