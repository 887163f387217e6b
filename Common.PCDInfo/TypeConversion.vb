''' <summary>
''' Dec2Bin builds a binary digit string by repeated halving; 6 gives "110", zero returns Nothing,
''' and negatives lose their sign.
''' </summary>
Public NotInheritable Class TypeConversion
    Private Sub New()
    End Sub
    Public Shared Function Dec2Bin(ByVal lValue As Long) As String
        Dim sTemp As String = Nothing

        Do Until lValue = 0
            If lValue Mod 2 <> 0 Then
                sTemp = "1" & sTemp
            Else
                sTemp = "0" & sTemp
            End If
            lValue = lValue \ 2
        Loop
        Dec2Bin = sTemp
    End Function

End Class
