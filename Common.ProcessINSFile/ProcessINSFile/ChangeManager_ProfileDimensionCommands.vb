' Keeps the wrapped profile dimension commands in an observable collection, so bound views see
' additions and removals, and lets callers find one by its first referenced feature ID.
Namespace ProcessINSFile
<Serializable()>
Public Class ChangeManager_ProfileDimensionCommands
    Inherits ObjectModel.ObservableCollection(Of ChangeManager_ProfileDimensionCommand)

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Returns the first item in collection order whose RefId1 equals ID, or Nothing when no item
    ''' matches.
    ''' </summary>
    Public Function FindByFeat1(ByVal ID As String) As ChangeManager_ProfileDimensionCommand
        Dim p As ChangeManager_ProfileDimensionCommand = Nothing

        For Each c As ChangeManager_ProfileDimensionCommand In Me
            If c.RefId1 = ID Then
                p = c
                Exit For
            End If
        Next c

        Return p
    End Function

End Class
End Namespace
