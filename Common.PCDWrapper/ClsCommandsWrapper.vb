Imports System.ComponentModel
Imports System.Threading
Imports PCDLRN

''' <summary>
''' All commands of a part program, each wrapped once, in part-program order.
''' </summary>
Public Class ClsCommandsWrapper
    Inherits List(Of ClsCommandWrapper)

    ''' <summary>The wrapped part program.</summary>
    Public Property Cmds As Commands

    Public Sub New()
    End Sub

    Public Sub New(ByVal _Cmds As Commands)
        Cmds = _Cmds
        If _Cmds Is Nothing Then Return
        For Each cmd As Command In _Cmds
            Add(New ClsCommandWrapper(cmd, _Cmds))
        Next
    End Sub

    ''' <summary>
    ''' What one worker thread gets: its thread, its number (1-based), the read area it handles,
    ''' and the background worker that reports the progress.
    ''' </summary>
    Public Class ClsThreadWorkObject
        Public Property Thread As Thread
        Public Property ThreadNumber As Integer
        Public Property ReadArea As ClsReadArea
        Public Property Worker As BackgroundWorker
        Public Property DoWorkEventArgs As DoWorkEventArgs

        Public Sub New(ByVal _Thread As Thread, ByVal _ThreadNumber As Integer, ByVal _ReadArea As ClsReadArea,
                       ByVal _Worker As BackgroundWorker, ByVal _e As DoWorkEventArgs)
            Thread = _Thread
            ThreadNumber = _ThreadNumber
            ReadArea = _ReadArea
            Worker = _Worker
            DoWorkEventArgs = _e
        End Sub
    End Class
End Class

''' <summary>
''' One consecutive part of a list, given by its 1-based first and last position (inclusive).
''' </summary>
Public Class ClsReadArea
    Public Property StartIndex As Integer
    Public Property EndIndex As Integer

    Public Sub New(ByVal _StartIndex As Integer, ByVal _EndIndex As Integer)
        StartIndex = _StartIndex
        EndIndex = _EndIndex
    End Sub

    ''' <summary>
    ''' Splits 1..count into n consecutive areas whose sizes differ by one at most; the first
    ''' areas take the remainder. With count = 10 and n = 3: 1-4, 5-7, 8-10. An area of an empty
    ''' share has EndIndex = StartIndex - 1 and covers nothing.
    ''' </summary>
    Public Shared Function CreateReadAreas(ByVal count As Integer, ByVal n As Integer) As List(Of ClsReadArea)
        Dim areas As New List(Of ClsReadArea)
        If n < 1 Then n = 1
        Dim size As Integer = count \ n
        Dim rest As Integer = count Mod n
        Dim start As Integer = 1
        For i As Integer = 0 To n - 1
            Dim len As Integer = size + If(i < rest, 1, 0)
            areas.Add(New ClsReadArea(start, start + len - 1))
            start += len
        Next
        Return areas
    End Function
End Class
