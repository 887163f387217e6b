' Sorts a PCDLRN command into feature categories by reading its Type code. The contact, laser and
' measured checks compare the integer code against fixed inclusive ranges. The constructed check
' instead looks at whether the OBTYPE member name starts with CONST_. IsAutoFeature combines the
' contact and laser checks, and IsFeature combines the auto, measured and constructed checks. Each
' function catches its own exceptions, shows them in a message box and then returns False.
Imports PCDLRN

Public Class VerifyType

#Region "IsContactFeature"

    Public Shared Function IsContactFeature(cmd As PCDLRN.Command) As Boolean

        Dim BOOL_IsContactFeature As Boolean = False

        Try

            ' The enum Type is converted to Integer so the cases can be numeric ranges, which are
            ' inclusive: 605 matches 602 To 607, while 620 matches nothing and leaves the result
            ' False.
            Select Case CInt(cmd.Type)

                Case 602 To 607, 612 To 619, 621, 622, 627

                    BOOL_IsContactFeature = True

            End Select

        Catch ex As Exception

            ' Any error, such as reading Type from Nothing, is shown to the user, and the function
            ' still returns the False it started with.
            System.Windows.MessageBox.Show(ex.Message, "VerifyType - IsContactFeature()", Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)

        End Try

        Return BOOL_IsContactFeature

    End Function

#End Region

#Region "LaserFeature"

    Public Shared Function IsLaserFeature(cmd As PCDLRN.Command) As Boolean

        Dim BOOL_IsLaserFeature As Boolean = False

        Try

            Select Case CInt(cmd.Type)

                ' Both ends are included, so 270 and 281 each count as laser codes.
                Case 270 To 281

                    BOOL_IsLaserFeature = True

            End Select

        Catch ex As Exception

            System.Windows.MessageBox.Show(ex.Message, "VerifyType - IsLaserFeature()", Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)

        End Try

        Return BOOL_IsLaserFeature

    End Function

#End Region

#Region "IsMeasuredFeatureType"

    Public Shared Function IsMeasuredFeature(cmd As PCDLRN.Command) As Boolean

        Dim BOOL_IsMeasuredFeature As Boolean = False
        Try

            Select Case CInt(cmd.Type)
                Case 200 To 210, 548
                    BOOL_IsMeasuredFeature = True

            End Select

        Catch ex As Exception

            System.Windows.MessageBox.Show(ex.Message, "VerifyType - IsMeasuredFeature()", Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)

        End Try

        Return BOOL_IsMeasuredFeature

    End Function

#End Region

#Region "IsConstructedFeature"

    Public Shared Function IsConstructedFeature(cmd As PCDLRN.Command) As Boolean

        Dim BOOL_IsConstructedFeature As Boolean = False

        Try

            ' The code is turned into digits and parsed back into OBTYPE so the test can use the
            ' member name. A code with no defined member still parses, but its name is just
            ' digits, so it lacks the CONST_ prefix and gives False.
            If CType([Enum].Parse(GetType(PCDLRN.OBTYPE), CStr(cmd.Type)), PCDLRN.OBTYPE).ToString().StartsWith("CONST_") Then

                BOOL_IsConstructedFeature = True

            End If

        Catch ex As Exception

            System.Windows.MessageBox.Show(ex.Message, "VerifyType - IsConstructedFeature()", Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)

        End Try

        Return BOOL_IsConstructedFeature

    End Function

#End Region

#Region "IsFeature"

    Public Shared Function IsFeature(cmd As PCDLRN.Command) As Boolean

        Dim BOOL_IsFeature As Boolean = False

        Try

            ' The ElseIf chain stops at the first True. If reading Type fails, every check is
            ' reached, and each one shows its own message box before False is returned.
            If IsAutoFeature(cmd) = True Then

                BOOL_IsFeature = True

            ElseIf IsMeasuredFeature(cmd) = True Then

                BOOL_IsFeature = True

            ElseIf IsConstructedFeature(cmd) = True Then

                BOOL_IsFeature = True

            End If

        Catch ex As Exception

            System.Windows.MessageBox.Show(ex.Message, "VerifyType - IsFeature()", Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)

        End Try

        Return BOOL_IsFeature

    End Function

#End Region

#Region "IsAutoFeature"

    Public Shared Function IsAutoFeature(cmd As PCDLRN.Command) As Boolean

        Dim BOOL_IsAutoFeature As Boolean = False

        Try

            ' Laser codes are checked only when the contact check returns False.
            If IsContactFeature(cmd) = True Then

                BOOL_IsAutoFeature = True

            ElseIf IsLaserFeature(cmd) = True Then

                BOOL_IsAutoFeature = True

            End If

        Catch ex As Exception

            System.Windows.MessageBox.Show(ex.Message, "VerifyType - IsAutoFeature()", Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)

        End Try

        Return BOOL_IsAutoFeature

    End Function

#End Region

End Class
