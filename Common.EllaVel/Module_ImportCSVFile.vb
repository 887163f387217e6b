''' <summary>
''' Holds one function, FromPCDCommentCommand, whose body only sets its result to True.
''' </summary>
Public Module Module_ImportCSVFile

    Function FromPCDCommentCommand() As Boolean

        FromPCDCommentCommand = False

        Try


            FromPCDCommentCommand = True

        Catch ex As Exception

        End Try

    End Function

End Module
