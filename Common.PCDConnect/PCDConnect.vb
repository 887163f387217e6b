''' <summary>
''' Connects to PC-DMIS through its automation object PCDLRN.Application.
''' </summary>
Public Class PCDConnect
    Private Const ProgId As String = "PCDLRN.Application"

    ''' <summary>
    ''' Returns the running PC-DMIS (GetObject) or, if none is registered as running, the one the
    ''' automation server starts (CreateObject). connected tells whether an instance was got and
    ''' visibleOrMergeMode whether it is visible. No error leaves the function: on failure it
    ''' returns Nothing, connected is False and msgOrMergeFile holds the text of the error.
    ''' </summary>
    Public Shared Function Get_PCDMISInstanceIfPossibleAndMangeAllErrors(ByRef connected As Boolean, ByRef visibleOrMergeMode As Boolean, ByRef msgOrMergeFile As String) As PCDLRN.Application
        Dim app As PCDLRN.Application = Nothing
        connected = False
        visibleOrMergeMode = False
        Try
            Try
                app = CType(GetObject(, ProgId), PCDLRN.Application)
            Catch
                app = Nothing
            End Try
            If app Is Nothing Then app = CType(CreateObject(ProgId), PCDLRN.Application)
            If app Is Nothing Then
                msgOrMergeFile = i_Res.Read_ResX(i_Culture.TwoLetterISOLanguageName, "msgPCDMISIsNotRunning")
            Else
                connected = True
                visibleOrMergeMode = app.Visible
            End If
        Catch ex As Exception
            app = Nothing
            msgOrMergeFile = i_Res.Read_ResX(i_Culture.TwoLetterISOLanguageName, "msgPCDMISCannotConnect") & vbNewLine & vbNewLine & ex.Message
        End Try
        Return app
    End Function
End Class
