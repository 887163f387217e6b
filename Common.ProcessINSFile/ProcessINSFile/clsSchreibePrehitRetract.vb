' Lowers a routine's prehit and retract distances for small holes and restores them afterwards. It
' does this by inserting PCDLRN commands after a given command. ResetPrehitAndRetractToMaxValues
' saves the current settings and records which ones were lowered, and
' SetPrehitAndRetractToPreviousValues reads those flags to write the saved values back. Both must
' be called on the same instance, reset first. Cmd is passed ByRef throughout, so after an
' insertion the caller's reference points at the newly added command.
Imports System.Globalization
Imports Common.SerializableCommentClasses
Imports Common.Math.BasicMath
Imports Common.Math.clsTransformationMatrix


Imports System.Math

Namespace ProcessINSFile

    <Serializable()>
    Public Class clsSchreibePrehitRetract
        Inherits ClsSchreibeBaseClass


        ''' <summary>
        ''' Prehit and retract read just before the reset; they are the values written back on
        ''' restore.
        ''' </summary>
        Private _PreviousPrehitValue As Double
        Private _PreviousRetractValue As Double

        ''' <summary>
        ''' Set by the reset, and False until then, so a restore without an earlier reset inserts
        ''' nothing.
        ''' </summary>
        Private _IsPrehitWasSetToASmalerValue As Boolean
        Private _IsRetractWasSetToASmalerValue As Boolean

        Public Sub New()

        End Sub


        Public Sub New(ByVal _CSVFeature As ClsCSVFeature)
            MyBase.New(_CSVFeature)
        End Sub


        ''' <summary>
        ''' Derives the largest prehit that keeps the tip inside the hole: nominal hole radius minus
        ''' tip radius, with the tip diameter taken from PROBEDATA("TDIAM"). A command is inserted
        ''' only if the current prehit exceeds that limit.
        ''' </summary>
        Public Function ResetPrehitToMaxValue(ByRef Cmd As PCDLRN.Command) As Boolean
            Dim isChanged As Boolean = False

            Try
                Dim Cmds As PCDLRN.Commands = Cmd.Parent
                Dim varTool As PCDLRN.Variable = Cmd.SolveExpression("PROBEDATA(""TDIAM"")")

                Dim CurrentPrehit As Double = CSVFeature.GetCurrentPrehit(Cmd)
                Dim FeatureRadiusTool As Double

                Dim NominalFeatureRadius As Double = GetNominalFeatureRadiusFromCSVFeature()
                FeatureRadiusTool = varTool.DoubleValue / 2

                ' The second test skips holes no wider than the tip, where the limit would be zero
                ' or negative. Example: hole diameter 4 gives radius 2, tip diameter 1 gives 0.5
                ' and prehit is 2; since 2 < 2.5 and 2 > 0.5, a prehit of 1.5 is written.
                If NominalFeatureRadius < CurrentPrehit + FeatureRadiusTool AndAlso NominalFeatureRadius > FeatureRadiusTool Then
                    ' If the tip radius reaches the hole radius, no prehit command is written.
                    Dim prehitValue As Double = NominalFeatureRadius - FeatureRadiusTool
                    ' On return, Cmd refers to the inserted PREHIT command, because it is passed
                    ' ByRef into PrehitDistance.
                    PrehitDistance(Cmd, prehitValue)

                    isChanged = True
                End If

            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsSchreibeNachPCD", NameOf(ResetPrehitToMaxValue)), Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
            End Try

            Return isChanged
        End Function


        ''' <summary>
        ''' Same limit and condition as the prehit reset, applied to the current retract.
        ''' </summary>
        Public Function ResetRetractToMaxValue(ByRef Cmd As PCDLRN.Command) As Boolean
            Dim isChanged As Boolean = False

            Try
                Dim Cmds As PCDLRN.Commands = Cmd.Parent
                Dim varTool As PCDLRN.Variable = Cmd.SolveExpression("PROBEDATA(""TDIAM"")")

                Dim CurrentRetract As Double = CSVFeature.GetCurrentRetract(Cmd)
                Dim FeatureRadiusTool As Double

                Dim NominalFeatureRadius As Double = GetNominalFeatureRadiusFromCSVFeature()
                FeatureRadiusTool = varTool.DoubleValue / 2

                ' Example: hole radius 3, tip radius 1 and retract 2.5 give 3 < 3.5 and 3 > 1, so
                ' a retract of 2 is written.
                If NominalFeatureRadius < CurrentRetract + FeatureRadiusTool AndAlso NominalFeatureRadius > FeatureRadiusTool Then
                    Dim RetractValue As Double = NominalFeatureRadius - FeatureRadiusTool
                    RetractDistance(Cmd, RetractValue)

                    isChanged = True
                End If

            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsSchreibeNachPCD", NameOf(ResetRetractToMaxValue)), Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
            End Try

            Return isChanged
        End Function

        Public Function ResetPrehitAndRetractToMaxValues(ByRef Cmd As PCDLRN.Command) As Boolean
            Dim isChanged As Boolean = False

            Try
                Dim Cmds As PCDLRN.Commands = Cmd.Parent

                '<----- Vorschub (Retract) und Prehit vom aktuellen CSVFeature merken. Für die nächsten Features werden sie wieder benötigt.
                _PreviousPrehitValue = GetCurrentPrehit(Cmd)
                ' Both values are read before any command is inserted, so they hold the settings
                ' in force before the reset.
                _PreviousRetractValue = GetCurrentRetract(Cmd)
                '<----- Vorschub (Retract) und Prehit vom aktuellen CSVFeature merken. Für die nächsten Features werden sie wieder benötigt.

                _IsPrehitWasSetToASmalerValue = CSVFeature.Schreibe.PrehitRetract.ResetPrehitToMaxValue(Cmd)
                ' Prehit is handled first. If it inserted a command, Cmd now points at it, so the
                ' retract is read from there and any new RETRACT lands after the new PREHIT.
                _IsRetractWasSetToASmalerValue = CSVFeature.Schreibe.PrehitRetract.ResetRetractToMaxValue(Cmd)
                ' True if at least one of the two settings was lowered.
                isChanged = _IsPrehitWasSetToASmalerValue OrElse _IsRetractWasSetToASmalerValue


            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsSchreibeNachPCD", NameOf(ResetPrehitAndRetractToMaxValues)), Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
            End Try

            Return isChanged
        End Function


        ''' <summary>
        ''' Writes back only the settings the last reset on this instance lowered, using the values
        ''' saved at that time. The return value repeats the same flags.
        ''' </summary>
        Public Function SetPrehitAndRetractToPreviousValues(ByRef Cmd As PCDLRN.Command) As Boolean
            Dim isChanged As Boolean = False

            Try
                Dim Cmds As PCDLRN.Commands = Cmd.Parent

                If _IsPrehitWasSetToASmalerValue = True Then
                    PrehitDistance(Cmd, _PreviousPrehitValue)
                End If

                If _IsRetractWasSetToASmalerValue = True Then
                    RetractDistance(Cmd, _PreviousRetractValue)
                End If
                isChanged = _IsPrehitWasSetToASmalerValue OrElse _IsRetractWasSetToASmalerValue

            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsSchreibeNachPCD", NameOf(SetPrehitAndRetractToPreviousValues)), Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
            End Try

            Return isChanged
        End Function


        Private Function GetNominalFeatureRadiusFromCSVFeature() As Double
            ' Starts at 2, the radius of the default diameter 4, and is kept if parsing below
            ' fails.
            Dim NominalFeatureRadius As Double = 4 / 2

            Try
                Dim txt As String = CSVFeature.GetTELRILIN_DIAMETER()

                ' Diameter source falls back from GetTELRILIN_DIAMETER to Var1, then to "4".
                If String.IsNullOrEmpty(txt) Then txt = CSVFeature.Var1
                If String.IsNullOrEmpty(txt) Then txt = "4"

                ' CDbl parses with the current culture, so the decimal separator in the text must
                ' match it. For example, "10" yields radius 5.
                NominalFeatureRadius = CDbl(txt) / 2
            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, String.Format(CultureInfo.CurrentCulture, "{0} - {1}", NameOf(clsSchreibePrehitRetract), NameOf(GetNominalFeatureRadiusFromCSVFeature)), Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
            End Try

            Return NominalFeatureRadius
        End Function


        ''' <summary>
        ''' Sets the insertion point right after Cmd, adds a PREHIT command there and writes Value
        ''' into its distance field. Cmd is reassigned to the new command, so repeated calls chain
        ''' their insertions forward.
        ''' </summary>
        Public Sub PrehitDistance(ByRef Cmd As PCDLRN.Command, Value As Double)

            Try
                Dim Cmds As PCDLRN.Commands = Cmd.Parent

                ' Prehit
                Cmds.InsertionPointAfter(Cmd)
                Cmd = Cmds.Add(PCDLRN.OBTYPE.PREHIT_COMMAND, True)
                Cmd.Marked = True
                ' Value is formatted with the current culture.
                Cmd.PutText(Value.ToString(), PCDLRN.ENUM_FIELD_TYPES.DISTANCE, 0)
                '-------------------------------------------------------------------------------------------------------------------

            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, String.Format(CultureInfo.CurrentCulture, "{0} - {1}", NameOf(clsSchreibePrehitRetract), NameOf(PrehitDistance)), Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
            End Try

        End Sub

        ''' <summary>
        ''' Works like PrehitDistance, but for a RETRACT command, which also gets ArmZuweisen with
        ''' NOTDEFINED before its distance is written.
        ''' </summary>
        Public Sub RetractDistance(ByRef Cmd As PCDLRN.Command, ByVal Value As Double)

            Try
                Dim Cmds As PCDLRN.Commands = Cmd.Parent

                ' Retract
                Cmds.InsertionPointAfter(Cmd)
                Cmds.InsertionPointAfter(Cmd)
                Cmd = Cmds.Add(PCDLRN.OBTYPE.RETRACT_COMMAND, True)
                ArmZuweisen(Cmd, ENUM_ARMASSIGNMENT.NOTDEFINED)
                Cmd.Marked = True
                Cmd.PutText(Value.ToString(), PCDLRN.ENUM_FIELD_TYPES.DISTANCE, 0)
            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsSchreibeNachPCD", NameOf(RetractDistance)), Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
            End Try

        End Sub


        ''' <summary>
        ''' Evaluates the GetSetting("Retract") expression in the context of Cmd. Returns 0 when Cmd
        ''' is Nothing or the evaluation throws.
        ''' </summary>
        Public Function GetCurrentRetract(ByRef Cmd As PCDLRN.Command) As Double
            Dim Retract As Double = 0
            Try
                If Cmd IsNot Nothing Then
                    ' Paramenters der aktuellen Messung

                    Retract = Cmd.SolveExpression("GetSetting(""Retract"")").DoubleValue
                End If
            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsSchreibeNachPCD", NameOf(GetCurrentRetract)), Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
            End Try

            Return Retract
        End Function

        ''' <summary>
        ''' Same as GetCurrentRetract for the prehit setting. Cmd is ByVal here, so the caller's
        ''' reference is never replaced.
        ''' </summary>
        Public Function GetCurrentPrehit(ByVal Cmd As PCDLRN.Command) As Double
            Dim Prehit As Double = 0
            Try
                If Cmd IsNot Nothing Then
                    ' Paramenters der aktuellen Messung

                    Prehit = Cmd.SolveExpression("GetSetting(""Prehit"")").DoubleValue
                End If
            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsSchreibeNachPCD", NameOf(GetCurrentPrehit)), Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
            End Try

            Return Prehit
        End Function

    End Class

End Namespace
