' Scans the feature's command list to find its marker labels and its own command, and splits the
' list into groups of measured-feature commands. It also decides whether the feature is flipped,
' using the commands between the BK and EK labels. IsFlipped reads Label_BK, Label_EK and
' MeasuredFeatures, and those are filled by InitializeDMISFeature, so the initializer has to run
' first. Both methods report exceptions in a message box instead of passing them on.
Imports System.Windows
Imports Common.ProcessThePPCommands.PCDCMDBase
Imports Common.ProcessThePPCommands.ProcessThePPCommands

Namespace ProcessINSFile
    Partial Public Class DMISFeature
        ''' <summary>
        ''' Returns True only when every command in Commands has been visited; any exception is
        ''' shown to the user and the method returns False.
        ''' </summary>
        Function InitializeDMISFeature() As Boolean
            Dim _return As Boolean = False

            Dim _Cmd As PCDLRN.Command = Nothing
            Dim _Index As Integer = 0

            Try
                Dim _MeasCmd As PCDCommandClass
                _MeasCmd = Nothing

                ' One pass does both jobs: the first Select assigns label and feature references
                ' by ID, and the second builds the measurement groups by command type.
                For Each _Cmd In Commands

                    Select Case _Cmd.ID
                        ' Labels are recognised by the pattern "L@" + feature ID + suffix, e.g. ID
                        ' "X1" gives "L@X1_B", "L@X1_E", "L@X1_BK", "L@X1_EK"; a later command
                        ' with the same ID overwrites the earlier match.
                        Case "L@" & VWFeature.ID & "_B"
                            Label_B = _Cmd
                        Case "L@" & VWFeature.ID & "_E"
                            Label_E = _Cmd
                        Case "L@" & VWFeature.ID & "_BK"
                            Label_BK = _Cmd
                        Case "L@" & VWFeature.ID & "_EK"
                            Label_EK = _Cmd
                        ' A command carrying the feature's own ID goes to CSVFeatureConstOffPoint
                        ' when it is an offset point and to CSVFeature otherwise.
                        Case VWFeature.ID
                            If _Cmd.Type = PCDLRN.OBTYPE.cmdOffPoint Then
                                CSVFeatureConstOffPoint = _Cmd
                            Else
                                CSVFeature = _Cmd
                            End If
                    End Select

                    ' A PCALL or a measured feature opens a new group, and any command after that
                    ' joins the open group; RMEAS adds itself and stores the group, e.g. PCALL, A,
                    ' RMEAS becomes one group [PCALL, A, RMEAS].
                    Select Case _Cmd.Type
                        Case PCDLRN.OBTYPE.cmdPCALL
                            _MeasCmd = New PCDCommandClass
                        Case PCDLRN.OBTYPE.cmdRMEAS
                            ' An RMEAS with no open group is ignored; a new opener replaces an
                            ' open group that was never closed, and that group is not stored.
                            If Not _MeasCmd Is Nothing Then
                                _MeasCmd.Add(_Cmd)
                                MeasuredFeatures.Add(_MeasCmd)
                            End If
                            _MeasCmd = Nothing
                        Case Else
                            If _Cmd.IsMeasuredFeature Then _MeasCmd = New PCDCommandClass
                    End Select
                    ' This adds the opening command as the first member. It also stops RMEAS from
                    ' being added twice, because _MeasCmd is already Nothing after that case.
                    If Not _MeasCmd Is Nothing Then _MeasCmd.Add(_Cmd)

                    ' Counts the commands visited so the error message can give the position of
                    ' the failing one.
                    _Index += 1
                Next
                _return = True

            Catch ex As Exception
                Dim sException = ex.Message
                If Not _Cmd Is Nothing Then
                    sException &= vbNewLine & vbNewLine & _Cmd.ID
                End If

                sException &= " (" & _Index & ")"

                MessageBox.Show(sException, "Class DMISFeature - InitializeDMISFeature()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return _return

        End Function

        ''' <summary>
        ''' Test, ob das Feature geflippt ist
        ''' </summary>
        ''' <remarks></remarks>
        Public Function IsFlipped() As Boolean
            ' The result is True in two cases: an offset point's PCALL reference has nominal
            ' vectors that cancel, or exactly two feature commands with this ID lie between the
            ' labels.
            Dim _Flipped As Boolean = False

            Try
                ' Rebuilt on every call, so repeated calls do not add the same commands again.
                ListOfVWFeature = New PCDCommandClass

                ' Plus one and minus one keep the BK and EK label commands themselves out of the
                ' scan.
                Dim _Start As Integer = Commands.IndexOf(Label_BK) + 1
                Dim _Ende As Integer = Commands.IndexOf(Label_EK) - 1

                For i As Integer = _Start To _Ende
                    Dim _Cmd = Commands(i)
                    ' Only feature commands whose ID matches exactly, by case-sensitive ordinal
                    ' comparison, are collected.
                    If _Cmd.IsFeature AndAlso String.Equals(VWFeature.ID, _Cmd.ID) Then
                        ListOfVWFeature.Add(_Cmd)

                        Select Case _Cmd.Type
                            Case PCDLRN.OBTYPE.cmdOffPoint
                                ' The reference is looked up only inside the same label range; if
                                ' there is none, the method stops at once with False and skips the
                                ' remaining commands.
                                Dim FeatRef = Commands.FindRefFeat1(_Cmd, _Start, _Ende)
                                If FeatRef Is Nothing Then
                                    _Flipped = False
                                    Exit Function
                                End If
                                Select Case FeatRef.Type
                                    Case PCDLRN.OBTYPE.cmdPCALL
                                        Dim BKPoint As New PCDWrapper.ClsPCDPointDataWrapper
                                        Dim EKPoint As New PCDWrapper.ClsPCDPointDataWrapper
                                        ' EKPoint takes the nominal data of the reference command,
                                        ' and BKPoint takes the nominal data of the measured group
                                        ' with the same ID, both in rotated machine coordinates.
                                        FeatRef.FeatureCommand.GetData(EKPoint.PointData, PCDLRN.FDATA_TYPES.FD_NOMINALVALUE, PCDLRN.FDATA_DATASET.FDD_MCS, PCDLRN.FDATA_COORDSYS.FDC_ROT_MCS, "", CType(0, PCDLRN.ENUM_PLANE_TYPE))
                                        MeasuredFeatures.FindHitCommandByID(FeatRef.ID).FeatureCommand.GetData(BKPoint.PointData, PCDLRN.FDATA_TYPES.FD_NOMINALVALUE, PCDLRN.FDATA_DATASET.FDD_MCS, PCDLRN.FDATA_COORDSYS.FDC_ROT_MCS, "", CType(0, PCDLRN.ENUM_PLANE_TYPE))
                                        ' Opposite vectors nearly cancel: (0,0,1) + (0,0,-1) has
                                        ' length 0, which is below the threshold, while equal
                                        ' vectors give length 2.
                                        If (BKPoint.ToVector + EKPoint.ToVector).Lenght < THRESHOLD.FLIPPED Then
                                            Return True
                                        End If
                                End Select
                        End Select
                    End If
                Next i

                ' Two commands with the feature's ID between the labels also count as flipped.
                If ListOfVWFeature.Count = 2 Then
                    Return True
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, "Class DMISFeature - InitializeDMISFeature()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return _Flipped

        End Function

    End Class
End Namespace
