' Inserts move commands into a PCDLRN part program right after a given command and hands the new
' command back through the ByRef CmdToInsertAt, so successive calls chain one move after another.
' Nach writes a move to a fixed point, optionally tied to an arm. AvoidanceMoveIfRequired derives
' an approach point from the shared CSVFeature's centre, vector and automove settings, and inserts
' a move only when the feature's operation and automove type call for one. Both methods report
' failure by message box and return Nothing or False instead of throwing.
Imports BasisKlassen
Imports Common.Math.SOLLETIX
Imports Common.CommonEnumerations
Imports System.Windows

Namespace ProcessINSFile
    <Serializable()>
    Public Class ClsSchreibeMove
        Inherits ClsSchreibeBaseClass

        Sub New()

        End Sub

        Sub New(_CSVFeature As ClsCSVFeature)
            MyBase.New(_CSVFeature)
        End Sub

        ''' <summary>
        ''' Returns a wrapper around the inserted move, or Nothing when CmdToInsertAt is Nothing or
        ''' an exception occurs; in the exception case a move may already have been added.
        ''' </summary>
        Public Function Nach(ByRef CmdToInsertAt As PCDLRN.Command, _XYZ As Common.Math.SOLLETIX.Point, Optional _ArmAssignment As ENUM_ARMASSIGNMENT = ENUM_ARMASSIGNMENT.NOTDEFINED) As Common.PCDWrapper.ClsCommandWrapper
            Dim FncReturnObject As PCDWrapper.ClsCommandWrapper = Nothing
            Try
                If CmdToInsertAt Is Nothing Then
                    FncReturnObject = Nothing
                    Return FncReturnObject

                End If

                With CmdToInsertAt.Parent
                    .InsertionPointAfter(CmdToInsertAt)
                    Dim CurrentInsertedCommand As PCDLRN.Command = .Add(PCDLRN.OBTYPE.PCDLRN_OBTYPE_MOVE, True)
                    ' NOTDEFINED, the default, skips ArmZuweisen and leaves the arm assignment
                    ' untouched.
                    If _ArmAssignment <> ENUM_ARMASSIGNMENT.NOTDEFINED Then
                        Me.ArmZuweisen(CurrentInsertedCommand, _ArmAssignment)
                    End If
                    CurrentInsertedCommand.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.PCDLRN_COMMAND_ALTERACT_TGLSETTER, 0)

                    CurrentInsertedCommand.PutText(CStr(_XYZ.X), PCDLRN.ENUM_FIELD_TYPES.PCDLRN_COMMAND_ARMX, 0)
                    CurrentInsertedCommand.PutText(CStr(_XYZ.Y), PCDLRN.ENUM_FIELD_TYPES.PCDLRN_COMMAND_ARMY, 0)
                    CurrentInsertedCommand.PutText(CStr(_XYZ.Z), PCDLRN.ENUM_FIELD_TYPES.PCDLRN_COMMAND_ARMZ, 0)
                    CurrentInsertedCommand.Marked = True
                    CurrentInsertedCommand.ReDraw()
                    ' Moving the caller's reference to the new move lets the next writer insert
                    ' after it.
                    CmdToInsertAt = CurrentInsertedCommand
                    FncReturnObject = New PCDWrapper.ClsCommandWrapper(CurrentInsertedCommand, Nothing)

                End With

            Catch ex As Exception
                Dim StrMethodeName As String = String.Format(Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "ClsSchreibeMove", "Nach")
                MessageBox.Show(ex.Message, StrMethodeName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return FncReturnObject

        End Function

        ''' <summary>
        ''' Returns True only when a move was inserted, and CmdToInsertAt then points at that move.
        ''' The feature's own AutoMoveType decides whether a move is wanted at all, while the
        ''' AutoMoveType parameter picks which distance is used.
        ''' </summary>
        Public Function AvoidanceMoveIfRequired(ByRef CmdToInsertAt As PCDLRN.Command, AutoMoveType As ENUM_AUTOMOVE) As Boolean
            Dim bReturn As Boolean = False
            Dim StrMethodeName As String = String.Format(Globalization.CultureInfo.CurrentCulture, "{0} - {1}", Me.GetType().Name, "AvoidanceMoveIfRequired")
            Try
                If CmdToInsertAt Is Nothing Then
                    bReturn = False
                    Return bReturn

                End If
                Dim bValidateOperation As Boolean = False
                With CmdToInsertAt.Parent
                    .InsertionPointAfter(CmdToInsertAt)
                    ' Any operation other than these four skips all checks and ends in the False
                    ' at the bottom of the method without inserting anything.
                    Select Case Me.CSVFeature.Operation
                        Case ENUM_OPERATION.MESSEN, ENUM_OPERATION.TEACH_BEWEGEN, ENUM_OPERATION.ABAS_TEACH_MESS, ENUM_OPERATION.TEACH_MESS
                            bValidateOperation = True

                    End Select

                    If bValidateOperation = True Then
                        If Me.CSVFeature.WrappedPOPunkt Is Nothing Then
                            bReturn = False
                            Return bReturn

                        End If

                        Dim FeatureAutomoveAttributes As PCDWrapper.ClsFeatureCommandWrapper = Me.CSVFeature.WrappedPOPunkt.WFeature

                        If FeatureAutomoveAttributes Is Nothing Then
                            bReturn = False
                            Return bReturn

                        End If

                        ' NO_PREMOVE and any unlisted type end here with False. PREMOVE_ANY_OTHER
                        ' and the two vector types fall through to the distance selection below,
                        ' except for the hole shortcut.
                        Select Case FeatureAutomoveAttributes.AutoMoveType

                            Case ENUM_AUTOMOVE.NO_PREMOVE        ' Kein Anfahrmove 
                                bReturn = False
                                Return bReturn

                            Case ENUM_AUTOMOVE.PREMOVE_ANY_OTHER  ' Irgend ein Anfahrmove

                                ' Equal primary and secondary distances mean no avoidance move is
                                ' written.
                                If FeatureAutomoveAttributes.AutoMoveDistance = FeatureAutomoveAttributes.AutoMoveDistance2 Then
                                    bReturn = False
                                    Return bReturn

                                End If
                            Case ENUM_AUTOMOVE.PREMOVE_VECTOR, ENUM_AUTOMOVE.PREMOVE_PLANEE_VECTOR

                                ' leider ist der Höhenmove senkrecht zur Flächen Normalen nicht implemntiert 
                                ' also mache ich das einfach!!!
                                'Solange ich das RetractPoint nicht speicher mache ich den AvoidanceMove auch betrifft Kopfpunkt!

                                'Einfach den Retrack Punkt nehmen, als AnfahrPoint FeaturePoint - RetractMoveVector * Abstand


                                If Me.CSVFeature.IsHole AndAlso AutoMoveType = ENUM_AUTOMOVE.PREMOVE_PLANEE_VECTOR Then
                                    ' For holes with the plane-vector type, the point comes from
                                    ' the feature's RetractMove for this command rather than from
                                    ' centre plus vector, and the method returns at once.
                                    Dim vHoleRetractMove As Common.Math.SOLLETIX.Point = Me.CSVFeature.RetractMove(CmdToInsertAt)
                                    Dim CurrentInsertedCommand As PCDLRN.Command = .Add(PCDLRN.OBTYPE.PCDLRN_OBTYPE_MOVE, True)
                                    CurrentInsertedCommand.MoveCommand.XYZ = vHoleRetractMove.ToPCDPointData()
                                    CurrentInsertedCommand.Marked = True
                                    CurrentInsertedCommand.ReDraw()
                                    CmdToInsertAt = CurrentInsertedCommand
                                    .InsertionPointAfter(CmdToInsertAt)
                                    bReturn = True
                                    Return bReturn
                                End If


                            Case Else
                                bReturn = False
                                Return bReturn
                        End Select

                        Dim vMove As Double = 0.0

                        ' Example: PREMOVE_VECTOR with AutoMoveDistance 10 gives vMove 10, and
                        ' PREMOVE_PLANEE_VECTOR uses AutoMoveDistance2 instead. Any other
                        ' parameter value returns False, even when the feature's type matched
                        ' above.
                        Select Case AutoMoveType

                            Case ENUM_AUTOMOVE.PREMOVE_VECTOR
                                vMove = FeatureAutomoveAttributes.AutoMoveDistance

                            Case ENUM_AUTOMOVE.PREMOVE_PLANEE_VECTOR
                                vMove = FeatureAutomoveAttributes.AutoMoveDistance2

                            Case Else
                                bReturn = False
                                Return bReturn

                        End Select

                        ' A flipped feature adds its thickness: a distance of 10 and a dThick of 2
                        ' give a vMove of 12.
                        If Me.CSVFeature.IsMarkedForFlipVector = True Then
                            vMove = vMove + Me.CSVFeature.dThick
                        End If

                        ' The approach point is centre plus vector times distance; for example,
                        ' centre (100, 50, 0), vector (0, 0, 1) and vMove 12 give (100, 50, 12).
                        Dim vRetractMove As Common.Math.SOLLETIX.Point = Me.CSVFeature.Center + (Me.CSVFeature.Vector * vMove)
                        Dim wCommand As PCDLRN.Command = .Add(PCDLRN.OBTYPE.PCDLRN_OBTYPE_MOVE, True)
                        wCommand.MoveCommand.XYZ = vRetractMove.CreatePointData()
                        wCommand.Marked = True
                        wCommand.ReDraw()
                        CmdToInsertAt = wCommand
                        ' Resetting the insertion point behind the new move keeps later Add calls
                        ' in order.
                        .InsertionPointAfter(CmdToInsertAt)

                        bReturn = True
                        Return bReturn

                    End If
                End With
            Catch ex As Exception
                MessageBox.Show(ex.Message, StrMethodeName, MessageBoxButton.OK, MessageBoxImage.Exclamation)

            End Try
            ' Reached when the operation is not one of the four listed ones, or after an
            ' exception.
            bReturn = False
            Return bReturn

        End Function

    End Class

End Namespace
