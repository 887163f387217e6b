' Writes generated commands into a PCDLRN part program for one imported feature held in a
' ClsCSVFeature. oWriteGenericFeature inserts plane commands right after a given command. It takes
' point and direction from the feature, converts them to local coordinates through that command,
' and ties them to the alignment current there. clsSchreibeBaseClass tags commands for the master
' arm, the slave arm or both, and remembers the last arm it set. clsSchreibePrehitRetract builds
' on it to shrink prehit and retract so they fit inside a hole, then restore them. Methods that
' insert a command move the caller's ByRef variable onto the new command, so calls made in
' sequence chain their output in order, and each method catches its own errors and shows them in a
' message box.
Imports System.Globalization
Imports System.Windows.Forms
Imports Common.Math
Imports Common.WriteToPCD.WriteFeaturesToPP

Namespace NS_WritePCDCommandsFromOPR
    Public Class oWriteGenericFeature
        ''' <summary>
        ''' Hides the backing field in the debugger so only CSVFeature appears there; the class
        ''' reads the feature through both names.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _CSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature
        ''' <summary>
        ''' Supplies point, vectors, arm assignment and ID numbering to both plane methods, so it
        ''' must be set before either is called.
        ''' </summary>
        Public Property CSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature
            Get
                Return _CSVFeature
            End Get
            Set(value As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature)
                _CSVFeature = value
            End Set
        End Property
        ''' <summary>
        ''' Holds the alignment read at the insertion point by the last plane method call; its ID is
        ''' passed to every PutData as the coordinate reference.
        ''' </summary>
        Public Property CurrentAlignment As PCDLRN.AlignCmnd
        ''' <summary>
        ''' Erzeugt ein PlaneCmnd im SollKoordinatensystem und übergibt den ivec senkrecht zur Bohrung in Sollstellung im Sollkoordinatensystem
        ''' </summary>
        Public Function EbeneInSollLochrichtung(ByRef cmd As PCDLRN.Command, Optional ByVal InPoint As WAI.Point = Nothing) As PCDLRN.Command
            ' The return value starts as the command passed in, so after a failure once the plane
            ' is added the caller gets the original command back while its ByRef variable may
            ' already point at the new plane; on success both point at the new plane.
            EbeneInSollLochrichtung = cmd
            Try
                ' A missing command returns Nothing and writes no plane.
                If cmd Is Nothing Then Return Nothing

                Dim c As PCDLRN.Commands = cmd.Parent
                ' The plane goes directly after cmd, and the alignment is read only after this
                ' move.
                c.InsertionPointAfter(cmd)
                CurrentAlignment = c.CurrentAlignment.AlignmentCommand
                ' Point and direction are converted to local coordinates through cmd before being
                ' written with the alignment ID below.
                Dim this_point As WAI.Point = CSVFeature.Point.ToLocalCoordinates(cmd)

                Dim this_ivec As WAI.Vektor3 = CSVFeature.UnflippedVector.ToLocalCoordinates(cmd)

                ' Flipping computation
                If CSVFeature.IsMarkedForFlipVector Then
                    ' The stored vector is unflipped, so the flip mark is applied here by
                    ' negation: (0,0,1) becomes (0,0,-1).
                    this_ivec = this_ivec * (-1)
                End If

                ' InPoint compution
                If InPoint IsNot Nothing Then
                    ' A caller-supplied point replaces the feature point, while the direction
                    ' still comes from the feature.
                    this_point = InPoint.ToLocalCoordinates(cmd)
                End If

                ' cmd is reassigned to the new command, which is what the caller's ByRef variable
                ' holds afterwards.
                cmd = c.Add(CType(597, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                ' The ID is drawn from GetID's plane sequence for this feature.
                cmd.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.PLANE)
                cmd.Marked = True
                With cmd.FeatureCommand()
                    ' The point is written first and the direction second, both against the
                    ' alignment captured above.
                    .PutData(this_point.ToPCDPointData, CType(0, PCDLRN.FDATA_TYPES), CType(100, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), CurrentAlignment.ID)
                    .PutData(this_ivec.ToPCDPointData, CType(1, PCDLRN.FDATA_TYPES), CType(100, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), CurrentAlignment.ID)
                    .Evaluate(CType(3, PCDLRN.EVALUATION_TYPES))
                End With

                cmd.SetToggleString(2, CType(63, PCDLRN.ENUM_FIELD_TYPES))
                cmd.SetToggleString(1, CType(64, PCDLRN.ENUM_FIELD_TYPES))
                cmd.SetToggleString(1, CType(39, PCDLRN.ENUM_FIELD_TYPES))

                ' Compute runs after the data and toggle fields are set, so the plane is
                ' calculated from them; ReDraw then refreshes its display.
                cmd.Compute()
                cmd.ReDraw()
                Return cmd

            Catch ex As Exception
                ' The message box names class and method, and the function returns the value
                ' assigned at its start.
                Dim errmsg As String = String.Format("{0} - {1}", "oWriteGenericFeature", "EbeneInSollLochrichtung")
                MessageBox.Show(ex.Message, errmsg, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Function
        ''' <summary>
        ''' Bildet ein Ebene parallel zur angetasteten Messfläche und gibt die ID zurück
        ''' </summary>
        Public Function EbeneInRichtungEbene(ByRef cmd As PCDLRN.Command) As String
            ' Returns a plane ID, or an empty string on a Nothing command or any error.
            EbeneInRichtungEbene = String.Empty
            Try
                If cmd Is Nothing Then EbeneInRichtungEbene = String.Empty : Exit Function
                Dim c As PCDLRN.Commands = cmd.Parent
                c.InsertionPointAfter(cmd)
                CurrentAlignment = c.CurrentAlignment.AlignmentCommand
                Dim clsUID_IstEbene1 As PCDWrapper.ClsUID = Nothing
                ' An existing plane is reused only when the feature is not flagged for a flipped
                ' vector and its measured-elements dictionary has an "Istebene1" entry; a flagged
                ' feature always gets a new plane.
                If CSVFeature.IsMarkedForFlipVector = False AndAlso CSVFeature.GemesseneElementeDictionary.ContainsKey("Istebene1") Then
                    clsUID_IstEbene1 = _CSVFeature.GemesseneElementeDictionary("Istebene1")
                    ' The stored unique ID is passed as its Hi and Lo parts; if no command
                    ' matches, the thrown exception lands in the catch and the result is an empty
                    ' string.
                    Dim cmdIstebene1 As PCDLRN.Command = c.FindByUniqueID(clsUID_IstEbene1.Hi, clsUID_IstEbene1.Lo)
                    If cmdIstebene1 IsNot Nothing Then
                        ' On this path cmd is not moved, so the caller's variable still points at
                        ' the original command.
                        Return cmdIstebene1.ID
                    Else
                        Throw New Exception("cmdIstebene1 is nothing")
                    End If
                End If
                'wenn nicht in der Dictionary "IstEbene1 -> cUID enthalten ist neue Fläche zeichnen kann auch erneuter Tastung kommen
                Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, {"Istebene 1 im aktuellen Koordinatensytem"}, _CSVFeature.ArmAssignment)
                ' The centre comes from the CAD feature centre in the math attributes, not from
                ' the feature point used by EbeneInSollLochrichtung.
                Dim this_point As WAI.Point = CSVFeature.MathAttibutesMTA.FeatureCenterCAD.ToLocalCoordinates(cmd)
                Dim this_ivec As WAI.Vektor3 = CSVFeature.MathAttibutesMTA.PlaneVektorCAD.ToLocalCoordinates(cmd)
                ' The direction written is the unflipped surface vector, and this method applies
                ' no flip negation.
                this_ivec = CSVFeature.UnflippedSurfaceVector.ToLocalCoordinates(cmd)
                cmd = c.Add(CType(597, PCDLRN.OBTYPE), True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.ID = GetID.GetNextID(CSVFeature, GetID.ENUM_GETNEXTID_TYPE.PLANE)
                cmd.Marked = True
                With cmd.FeatureCommand
                    .PutData(this_point.ToPCDPointData, CType(0, PCDLRN.FDATA_TYPES), CType(100, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), CurrentAlignment.ID)
                    .PutData(this_ivec.ToPCDPointData, CType(1, PCDLRN.FDATA_TYPES), CType(100, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), CurrentAlignment.ID)
                    .Evaluate(CType(3, PCDLRN.EVALUATION_TYPES))
                End With

                cmd.SetToggleString(2, CType(63, PCDLRN.ENUM_FIELD_TYPES))
                cmd.SetToggleString(1, CType(64, PCDLRN.ENUM_FIELD_TYPES))
                cmd.SetToggleString(1, CType(39, PCDLRN.ENUM_FIELD_TYPES))

                cmd.Compute()
                cmd.ReDraw()

                ' The new plane's unique ID overwrites the existing "Istebene1" entry so a later
                ' unflagged call can reuse it; when the key is absent nothing is stored and each
                ' call draws a fresh plane.
                clsUID_IstEbene1 = New PCDWrapper.ClsUID(cmd)
                If _CSVFeature.GemesseneElementeDictionary.ContainsKey("Istebene1") Then
                    _CSVFeature.GemesseneElementeDictionary("Istebene1").Hi = clsUID_IstEbene1.Hi
                    _CSVFeature.GemesseneElementeDictionary("Istebene1").Lo = clsUID_IstEbene1.Lo
                End If
                Return cmd.ID
            Catch ex As Exception
                Dim errmsg As String = String.Format("{0} - {1}", "oWriteGenericFeature", "EbeneInRichtungEbene")
                MessageBox.Show(ex.Message, errmsg, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Function
        ''' <summary>
        ''' Only stores the feature without checking it, so a Nothing feature shows up later as a
        ''' caught error inside the plane methods.
        ''' </summary>
        Public Sub New(ByVal curCSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature)
            Try
                Me._CSVFeature = curCSVFeature
            Catch ex As Exception
                Dim errmsg As String = String.Format("{0} - Sub New()", "oWriteGenericFeature")
                MessageBox.Show(ex.Message, errmsg, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' Holds the feature and tracks the arm last written, for the subclass that inserts commands.
    ''' </summary>
    Public Class clsSchreibeBaseClass
        Public Property CSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature
        Public Sub New(ByVal _CSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature)
            Try
                CSVFeature = _CSVFeature
            Catch ex As Exception
                Dim errmsg As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsSchreibePrehitRetract", "Sub New()")
                MessageBox.Show(ex.Message, errmsg, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub

        ''' <summary>
        ''' Last arm value this instance wrote; it starts at -1 and is compared with each new
        ''' assignment to decide whether the program's current arm must be switched.
        ''' </summary>
        Dim i_ActArm As Integer = -1
        ''' <summary>
        ''' Set when slave mode had to be toggled on.
        ''' </summary>
        Dim IsMultipleArm As Boolean = False

        ''' <summary>
        ''' Returns True only when ArmAssignment is asUnknown, in which case no arm is touched;
        ''' otherwise the result stays False even when an arm was set, and also on error.
        ''' </summary>
        Public Function Sub_AssignArm(ByRef curCmd As PCDLRN.Command, Optional ByVal ArmAssignment As Common.ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT = Common.ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT.asUnknown) As Boolean
            Sub_AssignArm = False
            Try
                Dim pp1 As PCDLRN.PartProgram = curCmd.Parent.Parent
                If ArmAssignment = Common.ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT.asUnknown Then Return True
                ' When the settings do not ask for arm assignment during import, the argument is
                ' replaced by the feature's own assignment; this comes after the asUnknown check,
                ' so an omitted argument still returns early.
                If CSVFeature.CSVSettings.IsAssignArmEnvironmentDuringImport = False Then
                    ArmAssignment = CSVFeature.ArmAssignment
                End If
                Dim pp As PCDLRN.PartProgram = curCmd.Parent.Parent
                Dim IsArmHasChanged As Boolean = False
                ' With i_ActArm holding master and a slave call arriving, IsArmHasChanged is True
                ' and CurrentArm is switched to 2; a second slave call leaves CurrentArm alone and
                ' only tags the command.
                If i_ActArm <> ArmAssignment Then
                    i_ActArm = ArmAssignment
                    IsArmHasChanged = True
                End If

                Select Case ArmAssignment
                    Case Common.ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT.asMaster
                        If IsArmHasChanged Then
                            pp.CurrentArm = 1
                        End If
                        curCmd.SetMasterArm()

                    Case Common.ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT.asSlave
                        ' If the program is not connected to the slave arm, master/slave mode is
                        ' toggled and the switch is remembered in IsMultipleArm.
                        If pp1.ConnectedToSlave = False Then
                            pp1.ToggleMasterSlaveMode()
                            IsMultipleArm = True
                        End If
                        If IsArmHasChanged Then
                            pp.CurrentArm = 2
                        End If
                        curCmd.SetSlaveArm()

                    ' For both arms only the command is tagged and CurrentArm is left unchanged,
                    ' though i_ActArm still records the value; any other value only updates
                    ' i_ActArm.
                    Case Common.ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT.asBoth
                        curCmd.SetBothArms()
                End Select

                curCmd.ReDraw()
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Sub_AssignArm", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Function

    End Class

    ''' <summary>
    ''' Shrinks prehit and retract after a command so they fit the hole, then restores them.
    ''' ResetPrehitAndRetractToMaxValues must run before SetPrehitAndRetractToPreviousValues,
    ''' because it fills the saved values and flags.
    ''' </summary>
    Public Class clsSchreibePrehitRetract
        Inherits clsSchreibeBaseClass
        ''' <summary>
        ''' Values read before shrinking; each is restored only when its matching flag below is set.
        ''' </summary>
        Private _PreviousPrehitValue As Double
        Private _PreviousRetractValue As Double
        Private _IsPrehitWasSetToASmalerValue As Boolean
        Private _IsRetractWasSetToASmalerValue As Boolean

        Public Sub New(ByVal _CSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature)
            MyBase.New(_CSVFeature)
            Try
                CSVFeature = _CSVFeature
            Catch ex As Exception
                Dim errmsg As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsSchreibePrehitRetract", "Sub New()")
                MessageBox.Show(ex.Message, errmsg, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub
        ''' <summary>
        ''' Retourniert TRUE, wenn mit neuem Wert geschrieben wurde.
        ''' </summary>
        Public Function ResetPrehitToMaxValue(ByRef Cmd As PCDLRN.Command) As Boolean
            ' Reads the tip diameter and current prehit and writes a smaller prehit after Cmd when
            ' the test below holds; Cmd then points at the new prehit command.
            ResetPrehitToMaxValue = False
            Try
                Dim cmds As PCDLRN.Commands = Cmd.Parent
                Dim var As PCDLRN.Variable = Cmd.SolveExpression("PROBEDATA(""TDIAM"")")

                Dim ActPrehitValue As Double = CSVFeature.GetCurrentPrehit(Cmd)

                Dim nominalProbeRadius As Double
                Dim nomFeatureDiameter As Double = GetNominalFeatureRadiusFromCSVFeature()
                nominalProbeRadius = var.DoubleValue / 2

                ' Shrinks only when the prehit plus the probe radius exceeds the value from
                ' GetNominalFeatureRadiusFromCSVFeature. Example: hole 4 gives 2, tip diameter 2
                ' gives 1, prehit 3: 2 < 3 + 1, so the new prehit is 2 - 1 = 1. A NaN prehit makes
                ' the test false and nothing is written, and so does a probe radius that reaches
                ' the hole radius.
                If nomFeatureDiameter < ActPrehitValue + nominalProbeRadius AndAlso nomFeatureDiameter > nominalProbeRadius Then
                    Dim newPrehit As Double = nomFeatureDiameter - nominalProbeRadius
                    PrehitDistance(Cmd, newPrehit)
                    Return True
                End If

            Catch ex As Exception
                Dim errmsg As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsSchreibeNachPCD", "ResetPrehitToMaxValue")
                MessageBox.Show(ex.Message, errmsg, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Function
        ''' <summary>
        ''' Retourniert TRUE, wenn mit neuem Wert geschrieben wurde.
        ''' </summary>
        Public Function ResetRetractToMaxValue(ByRef Cmd As PCDLRN.Command) As Boolean
            ' Applies the prehit rule to retract: hole 4 and tip 2 give 2 and 1, and with a
            ' retract of 5 the test 2 < 6 holds, so the retract becomes 1. A NaN retract, or a
            ' probe radius at least the hole radius, writes nothing.
            ResetRetractToMaxValue = False
            Try
                Dim cmds As PCDLRN.Commands = Cmd.Parent
                Dim var As PCDLRN.Variable = Cmd.SolveExpression("PROBEDATA(""TDIAM"")")

                Dim ActRetractValue As Double = CSVFeature.GetCurrentRetract(Cmd)

                Dim nominalProbeRadius As Double
                Dim nomFeatureDiameter As Double = GetNominalFeatureRadiusFromCSVFeature()
                nominalProbeRadius = var.DoubleValue / 2

                If nomFeatureDiameter < ActRetractValue + nominalProbeRadius AndAlso nomFeatureDiameter > nominalProbeRadius Then
                    Dim newRetract As Double = nomFeatureDiameter - nominalProbeRadius
                    RetractDistance(Cmd, newRetract)
                    Return True
                End If

            Catch ex As Exception
                Dim errmsg As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsSchreibeNachPCD", "ResetRetractToMaxValue")
                MessageBox.Show(ex.Message, errmsg, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Function
        ''' <summary>
        ''' Saves the current prehit and retract, then shrinks each one and returns True if either
        ''' was shrunk.
        ''' </summary>
        Public Function ResetPrehitAndRetractToMaxValues(ByRef Cmd As PCDLRN.Command) As Boolean
            ResetPrehitAndRetractToMaxValues = False
            Try
                Dim cmds As PCDLRN.Commands = Cmd.Parent
                Dim var As PCDLRN.Variable = Cmd.SolveExpression("PROBEDATA(""TDIAM"")")
                ' Saved before shrinking, so the restore uses the original values rather than the
                ' reduced ones.
                _PreviousPrehitValue = GetCurrentPrehit(Cmd)
                _PreviousRetractValue = GetCurrentRetract(Cmd)

                ' Both calls go through the instance reached as CSVFeature.Schreibe.PrehitRetract,
                ' while the flags and saved values stay on this instance. Because Cmd is ByRef, a
                ' written prehit moves Cmd onto it, so the retract is then read at the prehit
                ' command and inserted after it.
                _IsPrehitWasSetToASmalerValue = CSVFeature.Schreibe.PrehitRetract.ResetPrehitToMaxValue(Cmd)
                _IsRetractWasSetToASmalerValue = CSVFeature.Schreibe.PrehitRetract.ResetRetractToMaxValue(Cmd)
                ResetPrehitAndRetractToMaxValues = _IsPrehitWasSetToASmalerValue OrElse _IsRetractWasSetToASmalerValue

            Catch ex As Exception
                Dim errmsg As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsSchreibeNachPCD", "ResetPrehitAndRetractToMaxValues")
                MessageBox.Show(ex.Message, errmsg, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Function
        ''' <summary>
        ''' Writes back, after Cmd, only the values that were shrunk and returns True if either was;
        ''' the flags are not cleared, so a second call writes the same restores again.
        ''' </summary>
        Public Function SetPrehitAndRetractToPreviousValues(ByRef Cmd As PCDLRN.Command) As Boolean
            SetPrehitAndRetractToPreviousValues = False
            Try
                Dim cmds As PCDLRN.Commands = Cmd.Parent

                If _IsPrehitWasSetToASmalerValue Then
                    PrehitDistance(Cmd, _PreviousPrehitValue)
                End If

                If _IsRetractWasSetToASmalerValue Then
                    RetractDistance(Cmd, _PreviousRetractValue)
                End If
                SetPrehitAndRetractToPreviousValues = _IsPrehitWasSetToASmalerValue OrElse _IsRetractWasSetToASmalerValue

            Catch ex As Exception
                Dim errmsg As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsSchreibeNachPCD", "SetPrehitAndRetractToPreviousValues")
                MessageBox.Show(ex.Message, errmsg, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Function
        ''' <summary>
        ''' Returns half a diameter, preset to 2 so any failure yields a radius of 2.
        ''' </summary>
        Private Function GetNominalFeatureRadiusFromCSVFeature() As Double
            GetNominalFeatureRadiusFromCSVFeature = 2
            Try
                ' Fallback order: TELRILIN diameter, then Var1, then 4, which gives a radius of 2.
                Dim str_Durchmesser As String = CSVFeature.GetTELRILIN_DIAMETER()
                If String.IsNullOrEmpty(str_Durchmesser) Then
                    str_Durchmesser = CSVFeature.Var1
                End If
                If String.IsNullOrEmpty(str_Durchmesser) Then
                    str_Durchmesser = "4"
                End If
                ' CType parses with the current culture; text that does not convert throws, shows
                ' a message and leaves the preset 2.
                GetNominalFeatureRadiusFromCSVFeature = CType(str_Durchmesser, Double) / 2
            Catch ex As Exception
                Dim errmsg As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsSchreibePrehitRetract", "GetNominalFeatureRadiusFromCSVFeature")
                MessageBox.Show(ex.Message, errmsg, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Function

        ''' <summary>
        ''' Inserts a command holding Value as text after Cmd and moves Cmd onto it, so consecutive
        ''' writes stay in order; unlike RetractDistance it assigns no arm.
        ''' </summary>
        Public Sub PrehitDistance(ByRef Cmd As PCDLRN.Command, ByVal Value As Double)
            Try
                Dim cmds As PCDLRN.Commands = Cmd.Parent
                cmds.InsertionPointAfter(Cmd)
                Cmd = cmds.Add(CType(100, PCDLRN.OBTYPE), True)
                Cmd.Marked = True
                Cmd.PutText(Value.ToString, CType(155, PCDLRN.ENUM_FIELD_TYPES))
            Catch ex As Exception
                Dim errmsg As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "clsSchreibePrehitRetract", "PrehitDistance")
                MessageBox.Show(ex.Message, errmsg, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub
        ''' <summary>
        ''' Works like PrehitDistance with a different command type, and calls Sub_AssignArm without
        ''' an argument, which returns at its asUnknown check without changing arms.
        ''' </summary>
        Public Sub RetractDistance(ByRef Cmd As PCDLRN.Command, ByVal Value As Double)
            Try
                Dim cmds As PCDLRN.Commands = Cmd.Parent
                cmds.InsertionPointAfter(Cmd)
                cmds.InsertionPointAfter(Cmd)
                Cmd = cmds.Add(CType(101, PCDLRN.OBTYPE), True)
                Me.Sub_AssignArm(Cmd)
                Cmd.Marked = True
                Cmd.PutText(Value.ToString, CType(155, PCDLRN.ENUM_FIELD_TYPES))

            Catch ex As Exception
                Dim errmsg As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsSchreibeNachPCD", "RetractDistance")
                MessageBox.Show(ex.Message, errmsg, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub

        ''' <summary>
        ''' Returns NaN for a Nothing command or a failed expression, and a NaN makes the shrink
        ''' test in ResetRetractToMaxValue false.
        ''' </summary>
        Public Function GetCurrentRetract(ByRef Cmd As PCDLRN.Command) As Double
            GetCurrentRetract = Double.NaN
            Try
                If Cmd Is Nothing = False Then
                    Return Cmd.SolveExpression("GetSetting(""Retract"")").DoubleValue
                End If

            Catch ex As Exception
                Dim errmsg As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsSchreibeNachPCD", "GetCurrentRetract")
                MessageBox.Show(ex.Message, errmsg, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Function
        ''' <summary>
        ''' Works like GetCurrentRetract for the prehit; Cmd is taken ByVal since it is never
        ''' replaced.
        ''' </summary>
        Public Function GetCurrentPrehit(ByVal Cmd As PCDLRN.Command) As Double
            GetCurrentPrehit = Double.NaN
            Try
                If Cmd Is Nothing = False Then
                    Return Cmd.SolveExpression("GetSetting(""Prehit"")").DoubleValue
                End If
            Catch ex As Exception
                Dim errmsg As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsSchreibeNachPCD", "GetCurrentPrehit")
                MessageBox.Show(ex.Message, errmsg, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            End Try
        End Function
    End Class
End Namespace
