' Wraps one ProbedatItem as a probe head and indexes its autojoint lines by angle name. The
' constructor scans the item's lines and builds an Autojoint from each line starting with
' "autojoint", keeping only those named A, B or C. AutojointA and AutojointB then read from that
' dictionary and fall back to a fresh default Autojoint. Errors are shown in a message box and
' rethrown to the caller.
Imports System.Windows

Public Class ProbeHead
    Private _ProbedatItem As ProbedatItem
    Private _AutojointDictionary As New Dictionary(Of String, Autojoint)
    Sub New(ProbeHeadProbedatItem As ProbedatItem)
        Dim sMsg As String = $"Class { NameOf(Tip)} - Sub New()"
        Try
            ' Returns early with AutojointDictionary left empty, so AutojointA and AutojointB
            ' give default angles and ToString counts no autojoints.
            If ProbeHeadProbedatItem Is Nothing OrElse
                ProbeHeadProbedatItem.ListOfLinesPerItem Is Nothing Then Exit Sub
            ProbedatItem = ProbeHeadProbedatItem
            _AutojointDictionary = New Dictionary(Of String, Autojoint)
            For Each Item As String In ProbeHeadProbedatItem.ListOfLinesPerItem
                ' The prefix test is case-sensitive under the current culture, so a line starting
                ' with "Autojoint" is ignored.
                If Item.StartsWith("autojoint", StringComparison.CurrentCulture) = True Then
                    Dim MyAutojoint As New Autojoint(Item)
                    Select Case MyAutojoint.AngleName
                        Case "A", "B", "C"
                            ' A second line with the same angle name makes Add throw, which ends
                            ' the constructor through the message box and the rethrow.
                            AutojointDictionary.Add(MyAutojoint.AngleName, MyAutojoint)
                    End Select
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, sMsg, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Throw
        End Try
    End Sub

    Property ProbedatItem As ProbedatItem
        Set(value As ProbedatItem)
            _ProbedatItem = value
        End Set
        Get
            Return _ProbedatItem
        End Get
    End Property
    Public ReadOnly Property AutojointDictionary As Dictionary(Of String, Autojoint)
        Get
            Return _AutojointDictionary
        End Get
    End Property
    Public ReadOnly Property AutojointB As Autojoint
        Get
            If AutojointDictionary.ContainsKey("B") Then
                Return AutojointDictionary("B")
            Else
                ' The default is created anew on each call and is not stored, so changes made to
                ' it are lost.
                Return New Autojoint
            End If
        End Get
    End Property
    Public ReadOnly Property AutojointA As Autojoint
        Get
            If AutojointDictionary.ContainsKey("A") Then
                Return AutojointDictionary("A")
            Else
                Return New Autojoint
            End If
        End Get
    End Property
    Public Overrides Function ToString() As String
        Return $"{ProbedatItem?.ItemName} Autojoints #{AutojointDictionary.Count}"
    End Function


End Class
