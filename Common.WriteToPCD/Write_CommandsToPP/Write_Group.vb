#Region "Interfaces"
Option Explicit On
Option Strict On
Imports System.Globalization.CultureInfo

Imports Common.CommonEnumeration

#End Region

Namespace Write_CommandsToPP
Public Module Write_Group

#Region "Public Methods"

    ''' <summary>Schreibt die Group Start/End-Commands in das Programm.</summary>
    ''' <param name="curCmd">Das aktuellen Kommando.</param>
    ''' <param name="sGroupID">Der Name der erzeugten Gruppe (Wird in den PCD-Command-Kopf geschrieben).</param>
    ''' <param name="Start_GroupCmd">Der erzeugte Start-Group-Command.</param>
    ''' <param name="End_GroupCmd">Der erzeugte End-Group-Command.</param>
    ''' <returns>True wenn erfolgreich, sonst False.</returns>
    Public Function Schreibe_GroupCommandStartEnd(curCmd As PCDLRN.Command, sGroupID As String, ByRef Start_GroupCmd As PCDLRN.Command,
                                                  ByRef End_GroupCmd As PCDLRN.Command) As Boolean
        ' False is returned both for a missing curCmd and on any exception.
        Schreibe_GroupCommandStartEnd = False

        Try
            If curCmd Is Nothing Then
                Schreibe_GroupCommandStartEnd = False
                Exit Function
            End If

            Dim oCmds As PCDLRN.Commands = curCmd.Parent
            oCmds.InsertionPointAfter(curCmd)

            'Start Group
            Start_GroupCmd = oCmds.Add(PCDLRN.OBTYPE.GRP_START, True)
            Start_GroupCmd.ID = sGroupID
            Start_GroupCmd.ReDraw()

            ' The insertion point moves past GRP_START so that GRP_END follows it directly,
            ' leaving the group empty.
            oCmds.InsertionPointAfter(Start_GroupCmd)

            'Ende Group
            End_GroupCmd = oCmds.Add(PCDLRN.OBTYPE.GRP_END, True)
            End_GroupCmd.ReDraw()
            Return True 'D.h. alles ging gut....
        Catch ex As Exception
            Module_GlobalDeclarations.GenericExeptionMessage(ex, "Schreibe_GroupCommandStartEnd")
        End Try

    End Function
#End Region

End Module
End Namespace
