' Inserts an absolute move-to-point command behind an anchor in a PCDLRN command list. The ByRef
' anchor is reassigned to the new command and also returned; on an exception the error is reported
' and the result is Nothing.
Option Explicit On
Option Strict On

Imports System.Globalization.CultureInfo
Imports System.Reflection

Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports Common.CommonEnumeration

Module Write_MoveCommands
    Dim Point As PCDLRN.PointData = CType(CreateObject("PCDLRN.PointData"), PCDLRN.PointData)

    '-------------------------------
    Public Function Schreibe_MOVE_POINT(ByRef Cmd As PCDLRN.Command, dX As Double, dY As Double, dZ As Double) As PCDLRN.Command
        'Schreibt MovePoint-Command in das Programm
        '-----
        Schreibe_MOVE_POINT = Nothing
        Try
            Dim CmdColl As PCDLRN.Commands = Cmd.Parent
            CmdColl.InsertionPointAfter(Cmd)
            Cmd = CmdColl.Add(PCDLRN.OBTYPE.MOV_ABS_POINT, True)
            With Cmd.MoveCommand
                ' The module-level PointData object is reused on every call; it is filled with the
                ' coordinates and then assigned to the move command.
                Point.XYZ(dX, dY, dZ)
                .XYZ = Point
            End With
            Cmd.ReDraw()

            Return Cmd
        Catch ex As Exception
            Module_GlobalDeclarations.GenericExeptionMessage(ex, "Schreibe_MOVE_POINT")
        End Try
    End Function


End Module
