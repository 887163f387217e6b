Imports Common.WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP
Imports PCDLRN

Namespace WriteFeaturesToPP
Partial Public Module GetID
    Public ReadOnly Property GetNextPointID(curCSVFeature As ProcessINSFile.ProcessINSFile.ClsCSVFeature, Cmd As Command) As String
        Get
            GetNextPointID = String.Empty
            Try

                Dim sType As String

                ' The second character of the feature name picks the side; a name shorter than two
                ' characters throws, is reported, and the result stays empty.
                sType = curCSVFeature.CSVFeatureName.Substring(1, 1)

                ' Any side other than L or R returns an empty string and leaves both counters
                ' unchanged.
                Select Case sType
                    Case "L"
                        ' The counter setting is passed ByRef, so VB writes the advanced number
                        ' back to My.Settings when the call returns.
                        GetNextPointID = Get_NextAvailableCmdIDInPartProgram(sType, My.Settings.ConstPointID, My.Settings.CounterPoint_L, Cmd)
                    Case "R"
                        GetNextPointID = Get_NextAvailableCmdIDInPartProgram(sType, My.Settings.ConstPointID, My.Settings.CounterPoint_R, Cmd)

                End Select

            Catch ex As Exception
                GenericExeptionMessage(ex, "GetNextPointID")
            End Try
        End Get
    End Property

    'Ermittelt die Nächste freie Cmd ID im Partprogramm
    '                *******************************************************************
    'Eingabe    sLR              := ID für L oder R Seite z.B. "L"
    '           sConstCmdID      := Konstanter Teil der ID z.B. "PZ"
    '           iCounterID       := Zähler, wird auf die nächste freie Nummer gesetzt
    'Return     Nächste freie ID(sLR+sConstCmdID+iCounterID)-->"LPZ5", etc.
    '           ""               := Sonst (Fehler)
    '                *******************************************************************
    Public Function Get_NextAvailableCmdIDInPartProgram(sLR As String, sConstCmdID As String, ByRef iCounterID As Integer, Cmd As Command) As String

        Get_NextAvailableCmdIDInPartProgram = "" 'Default

        Try
            Dim oParentCommands As Commands

            oParentCommands = Cmd.Parent


            'NICHT ÄNDERN --> nötig wg notexist in der Schleife
            iCounterID = iCounterID + 1
            ' A counter of 4 with "L" and "PZ" gives "LPZ5", so the number handed out last time is
            ' never offered again.
            Get_NextAvailableCmdIDInPartProgram = sLR + sConstCmdID + Convert.ToString(iCounterID)

            'Read the next free ID from the Commands
            If Not (m_Cmds Is Nothing) Then

                ' Counts up until m_Cmds gives Nothing for the candidate ID; the counter ends on
                ' the number that is returned.
                Do 'Prüfen ob es die ID schon im Command gibt!

                    Get_NextAvailableCmdIDInPartProgram = sLR + sConstCmdID + Convert.ToString(iCounterID)

                    Cmd = m_Cmds.Item(Get_NextAvailableCmdIDInPartProgram)

                    If Cmd Is Nothing Then
                        Exit Do
                    End If

                    iCounterID = iCounterID + 1

                Loop

            Else

                ' Without m_Cmds the ID is returned without being checked against the part
                ' program.
                Get_NextAvailableCmdIDInPartProgram = sLR + sConstCmdID + Convert.ToString(iCounterID)
            End If

        Catch ex As Exception
            GenericExeptionMessage(ex, "Get_NextAvailableCmdIDInPartProgramm")
        End Try
    End Function

End Module
End Namespace
