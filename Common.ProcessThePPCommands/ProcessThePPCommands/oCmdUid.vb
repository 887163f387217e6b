Namespace ProcessThePPCommands
''' <summary>
''' The unique id of one part-program command as the two numbers Command.GetUniqueID gives
''' (Hi, Lo); Commands.FindByUniqueID(Hi, Lo) finds the command again.
''' </summary>
Public Class oCmdUid
    Public Property Hi As Integer
    Public Property Lo As Integer

    Public Sub New()
    End Sub

    Public Sub New(ByVal _Hi As Integer, ByVal _Lo As Integer)
        Hi = _Hi
        Lo = _Lo
    End Sub
End Class

''' <summary>
''' A dimension of the part program, handed to the writer as a list entry.
''' </summary>
Public Class oOnePPDimension
End Class

''' <summary>
''' A comment of the part program, handed to the writer as a list entry.
''' </summary>
Public Class oOnePPComment
End Class
End Namespace
