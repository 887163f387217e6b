' Tracks, for one measured feature, the PCDLRN dimension commands that report its location axes,
' with per-axis tolerances, change flags and sign multipliers for positive reporting. Assigning
' DIMENSION_START_LOCATION looks up the referenced feature in the same command list and sets each
' enabled axis multiplier from the sign of that feature's nominal point. AddMissingDimensionAxis
' inserts an axis dimension into the part program: Get_CommandToInsert picks an anchor command,
' WriteAxis adds the new command after it with nominal and tolerances, and Sub_AssignArm gives it
' the anchor's arm. DIMENSION_START_LOCATION must be set before these calls and before Feat1 is
' read. The collection class holds these objects and finds one by its feature id.
Imports System.Windows
Imports Common.ProcessThePPCommands
Imports Common.PCDWrapper
Imports Common.ProcessIPDFile
Imports IppDMSServiceLibraryNS.IppDMSwh
Imports PCDLRN

Namespace ProcessINSFile
    ''' <summary>
    ''' Serializable, but every PCDLRN command reference is marked NonSerialized, so a deserialized
    ''' instance keeps tolerances, flags, multipliers and arm state while all command properties
    ''' come back as Nothing and must be reassigned.
    ''' </summary>
    <Serializable()>
    Public Class ChangeManager_LocationDimensionCommand
        Inherits ChangeManager_DimensionCommandBase

        ''' <summary>
        ''' Not marked NonSerialized, so serializing this object also serializes the referenced
        ''' oPositiveReporting instance, which therefore has to be serializable itself.
        ''' </summary>
        Private _PositiveReporting As oPositiveReporting

        ''' <summary>
        ''' Sign multipliers for positive reporting, one per axis; the DIMENSION_START_LOCATION
        ''' setter leaves each at 1, -1 or 0.
        ''' </summary>
        Protected _MultiplierPosReporting_X As Double
        Protected _MultiplierPosReporting_Y As Double
        Protected _MultiplierPosReporting_Z As Double

        ''' <summary>
        ''' Live commands from the open part program; these cannot survive serialization and are
        ''' skipped by it.
        ''' </summary>
        <NonSerialized>
        Protected _CommentParentCommand As PCDLRN.Command

        <NonSerialized>
        Protected _POSITIVE_REPORTING As PCDLRN.Command

        <NonSerialized>
        Protected _DIMENSION_X_LOCATION As DimensionCmd

        <NonSerialized>
        Protected _DIMENSION_Y_LOCATION As DimensionCmd

        <NonSerialized>
        Protected _DIMENSION_Z_LOCATION As DimensionCmd

        <NonSerialized>
        Protected _DIMENSION_T_LOCATION As DimensionCmd

        <NonSerialized>
        Protected _DIMENSION_RT_LOCATION As DimensionCmd

        <NonSerialized>
        Protected _DIMENSION_D_LOCATION As DimensionCmd

        <NonSerialized>
        Protected _DIMENSION_ROUNDNESS_LOCATION As DimensionCmd

        <NonSerialized>
        Protected _DIMENSION_L_LOCATION As DimensionCmd

        ''' <summary>
        ''' The anchor dimension of the group: its parent command is the insertion fallback and its
        ''' Feat1 identifies the group in the collection.
        ''' </summary>
        <NonSerialized>
        Protected _DIMENSION_START_LOCATION As DimensionCmd

        ''' <summary>
        ''' Upper and lower tolerance pairs per axis letter; this class only stores them and none of
        ''' its own methods reads them.
        ''' </summary>
        Private _X_UpTol As Double
        Private _X_LoTol As Double
        Private _Y_UpTol As Double
        Private _Y_LoTol As Double
        Private _Z_UpTol As Double
        Private _Z_LoTol As Double
        Private _RT_UpTol As Double
        Private _RT_LoTol As Double
        Private _D_UpTol As Double
        Private _D_LoTol As Double
        Private _L_UpTol As Double
        Private _L_LoTol As Double
        Private _RN_UpTol As Double
        Private _RN_LoTol As Double


        ''' <summary>
        ''' Per-axis flags marking that a dimension has a pending change; ResetChangeStatus clears
        ''' all eight together.
        ''' </summary>
        Private _IsChangeOn_DIMENSION_X_LOCATION As Boolean
        Private _IsChangeOn_DIMENSION_Y_LOCATION As Boolean
        Private _IsChangeOn_DIMENSION_Z_LOCATION As Boolean
        Private _IsChangeOn_DIMENSION_T_LOCATION As Boolean
        Private _IsChangeOn_DIMENSION_RT_LOCATION As Boolean
        Private _IsChangeOn_DIMENSION_D_LOCATION As Boolean
        Private _IsChangeOn_DIMENSION_ROUNDNESS_LOCATION As Boolean
        Private _IsChangeOn_DIMENSION_L_LOCATION As Boolean


        ''' <summary>
        ''' Parameterless constructor leaves PositiveReporting as Nothing, so assigning
        ''' DIMENSION_START_LOCATION later keeps all multipliers at 1.
        ''' </summary>
        Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Any exception here is shown in a message box and not rethrown, so the caller still
        ''' receives a constructed instance.
        ''' </summary>
        Sub New(Uid As ClsUID, _PositivReportingInstance As oPositiveReporting)
            MyBase.New()

            Try
                _Uid = Uid
                PositiveReporting = _PositivReportingInstance
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ChangeManager_LocationDimensionCommand - Sub New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub

        Property PositiveReporting As oPositiveReporting
            Get
                Return _PositiveReporting
            End Get
            Set(value As oPositiveReporting)
                _PositiveReporting = value
            End Set
        End Property

        ''' <summary>
        ''' Normally written by the DIMENSION_START_LOCATION setter, which overwrites any value set
        ''' here beforehand.
        ''' </summary>
        Property MultiplierPosReporting_X As Double

            Get
                Return _MultiplierPosReporting_X
            End Get
            Set(value As Double)
                _MultiplierPosReporting_X = value
            End Set

        End Property

        Property MultiplierPosReporting_Y As Double

            Get
                Return _MultiplierPosReporting_Y
            End Get
            Set(value As Double)
                _MultiplierPosReporting_Y = value
            End Set

        End Property

        Property MultiplierPosReporting_Z As Double

            Get
                Return _MultiplierPosReporting_Z
            End Get
            Set(value As Double)
                _MultiplierPosReporting_Z = value
            End Set

        End Property

        ''' <summary>
        ''' Stored only; no method in this class reads it.
        ''' </summary>
        Property CommentParentCommand As PCDLRN.Command
            Get
                Return _CommentParentCommand
            End Get
            Set(value As PCDLRN.Command)
                _CommentParentCommand = value
            End Set
        End Property


        Property POSITIVE_REPORTING As PCDLRN.Command
            Get
                Return _POSITIVE_REPORTING
            End Get
            Set(value As PCDLRN.Command)
                _POSITIVE_REPORTING = value
            End Set
        End Property

        ''' <summary>
        ''' Also filled by AddMissingDimensionAxis through a ByRef argument when the X axis is
        ''' added.
        ''' </summary>
        Property DIMENSION_X_LOCATION As DimensionCmd
            Get
                Return _DIMENSION_X_LOCATION
            End Get
            Set(value As DimensionCmd)
                _DIMENSION_X_LOCATION = value
            End Set
        End Property

        Property DIMENSION_Y_LOCATION As DimensionCmd
            Get
                Return _DIMENSION_Y_LOCATION
            End Get
            Set(value As DimensionCmd)
                _DIMENSION_Y_LOCATION = value
            End Set
        End Property

        Property DIMENSION_Z_LOCATION As DimensionCmd
            Get
                Return _DIMENSION_Z_LOCATION
            End Get
            Set(value As DimensionCmd)
                _DIMENSION_Z_LOCATION = value
            End Set
        End Property

        Property DIMENSION_T_LOCATION As DimensionCmd
            Get
                Return _DIMENSION_T_LOCATION
            End Get
            Set(value As DimensionCmd)
                _DIMENSION_T_LOCATION = value
            End Set
        End Property

        Property DIMENSION_RT_LOCATION As DimensionCmd
            Get
                Return _DIMENSION_RT_LOCATION
            End Get
            Set(value As DimensionCmd)
                _DIMENSION_RT_LOCATION = value
            End Set
        End Property


        Property DIMENSION_D_LOCATION As DimensionCmd
            Get
                Return _DIMENSION_D_LOCATION
            End Get
            Set(value As DimensionCmd)
                _DIMENSION_D_LOCATION = value
            End Set
        End Property

        Property DIMENSION_ROUNDNESS_LOCATION As DimensionCmd
            Get
                Return _DIMENSION_ROUNDNESS_LOCATION
            End Get
            Set(value As DimensionCmd)
                _DIMENSION_ROUNDNESS_LOCATION = value
            End Set
        End Property

        Property DIMENSION_L_LOCATION As DimensionCmd
            Get
                Return _DIMENSION_L_LOCATION
            End Get
            Set(value As DimensionCmd)
                _DIMENSION_L_LOCATION = value
            End Set
        End Property

        ''' <summary>
        ''' The setter does more than store: it recomputes all three multipliers, so assign
        ''' PositiveReporting first if signs should be derived from the feature nominal.
        ''' </summary>
        Property DIMENSION_START_LOCATION As DimensionCmd
            Get
                Return _DIMENSION_START_LOCATION
            End Get
            Set(value As DimensionCmd)
                _DIMENSION_START_LOCATION = value

                ' Reset to 1 first so that every early Exit Property below leaves neutral
                ' multipliers instead of values from a previous start command.
                MultiplierPosReporting_X = 1
                MultiplierPosReporting_Y = 1
                MultiplierPosReporting_Z = 1
                If Not PositiveReporting Is Nothing Then

                    ' A start dimension without a referenced feature id keeps the neutral
                    ' multipliers.
                    If value.Feat1 Is Nothing Then Exit Property

                    ' value.Parent is the Command wrapping this dimension; its Parent is the
                    ' command list, which is searched for the feature by id.
                    Dim feat1cmd As PCDLRN.Command = value.Parent
                    feat1cmd = feat1cmd.Parent.Item(value.Feat1)

                    ' If the id is not found in the list the multipliers stay at 1.
                    If feat1cmd Is Nothing Then Exit Property

                    Dim oFeatCmd As FeatCmd = feat1cmd.FeatureCommand
                    If oFeatCmd Is Nothing Then Exit Property

                    Dim dNominal_X As Double
                    Dim dNominal_Y As Double
                    Dim dNominal_Z As Double
                    ' Reads a point of the referenced feature into the three nominal variables;
                    ' the point type and dataset are chosen by the two casted constants.
                    oFeatCmd.GetPoint(CType(0, FPOINT_TYPES), CType(2, FDATA_DATASET), dNominal_X, dNominal_Y, dNominal_Z)

                    ' Math.Sign maps the nominal to -1, 0 or 1: a nominal X of -25.4 gives
                    ' multiplier -1, 12.0 gives 1, and exactly 0 gives 0, which makes the
                    ' multiplier zero for that axis.
                    If PositiveReporting.IsPositivReporting_X Then
                        MultiplierPosReporting_X = Math.Sign(dNominal_X)
                    End If

                    If PositiveReporting.IsPositivReporting_Y Then
                        MultiplierPosReporting_Y = Math.Sign(dNominal_Y)
                    End If

                    If PositiveReporting.IsPositivReporting_Z Then
                        MultiplierPosReporting_Z = Math.Sign(dNominal_Z)
                    End If
                End If

            End Set
        End Property

        ''' <summary>
        ''' Throws when DIMENSION_START_LOCATION is Nothing, which also affects FindByFeat1 in the
        ''' collection.
        ''' </summary>
        ReadOnly Property Feat1 As String
            Get
                Return DIMENSION_START_LOCATION.Feat1
            End Get
        End Property

        Property X_UpTol As Double
            Get
                Return _X_UpTol
            End Get
            Set(value As Double)
                _X_UpTol = value
            End Set
        End Property

        Property X_LoTol As Double
            Get
                Return _X_LoTol
            End Get
            Set(value As Double)
                _X_LoTol = value
            End Set
        End Property

        Property Y_UpTol As Double
            Get
                Return _Y_UpTol
            End Get
            Set(value As Double)
                _Y_UpTol = value
            End Set
        End Property

        Property Y_LoTol As Double
            Get
                Return _Y_LoTol
            End Get
            Set(value As Double)
                _Y_LoTol = value
            End Set
        End Property

        Property Z_UpTol As Double
            Get
                Return _Z_UpTol
            End Get
            Set(value As Double)
                _Z_UpTol = value
            End Set
        End Property

        Property Z_LoTol As Double
            Get
                Return _Z_LoTol
            End Get
            Set(value As Double)
                _Z_LoTol = value
            End Set
        End Property

        Property RT_UpTol As Double
            Get
                Return _RT_UpTol
            End Get
            Set(value As Double)
                _RT_UpTol = value
            End Set
        End Property

        Property RT_LoTol As Double
            Get
                Return _RT_LoTol
            End Get
            Set(value As Double)
                _RT_LoTol = value
            End Set
        End Property

        Property D_UpTol As Double
            Get
                Return _D_UpTol
            End Get
            Set(value As Double)
                _D_UpTol = value
            End Set
        End Property

        Property D_LoTol As Double
            Get
                Return _D_LoTol
            End Get
            Set(value As Double)
                _D_LoTol = value
            End Set
        End Property

        Property L_UpTol As Double
            Get
                Return _L_UpTol
            End Get
            Set(value As Double)
                _L_UpTol = value
            End Set
        End Property

        Property L_LoTol As Double
            Get
                Return _L_LoTol
            End Get
            Set(value As Double)
                _L_LoTol = value
            End Set
        End Property


        Property RN_UpTol As Double
            Get
                Return _RN_UpTol
            End Get
            Set(value As Double)
                _RN_UpTol = value
            End Set
        End Property

        Property RN_LoTol As Double
            Get
                Return _RN_LoTol
            End Get
            Set(value As Double)
                _RN_LoTol = value
            End Set
        End Property

        ''' <summary>
        ''' Flags are plain storage; setting one has no effect on the PCDLRN commands.
        ''' </summary>
        Property IsChangeOn_DIMENSION_X_LOCATION As Boolean
            Get
                Return _IsChangeOn_DIMENSION_X_LOCATION
            End Get
            Set(value As Boolean)
                _IsChangeOn_DIMENSION_X_LOCATION = value
            End Set
        End Property

        Property IsChangeOn_DIMENSION_Y_LOCATION As Boolean
            Get
                Return _IsChangeOn_DIMENSION_Y_LOCATION
            End Get
            Set(value As Boolean)
                _IsChangeOn_DIMENSION_Y_LOCATION = value
            End Set
        End Property

        Property IsChangeOn_DIMENSION_Z_LOCATION As Boolean
            Get
                Return _IsChangeOn_DIMENSION_Z_LOCATION
            End Get
            Set(value As Boolean)
                _IsChangeOn_DIMENSION_Z_LOCATION = value
            End Set
        End Property

        Property IsChangeOn_DIMENSION_T_LOCATION As Boolean
            Get
                Return _IsChangeOn_DIMENSION_T_LOCATION
            End Get
            Set(value As Boolean)
                _IsChangeOn_DIMENSION_T_LOCATION = value
            End Set
        End Property

        Property IsChangeOn_DIMENSION_RT_LOCATION As Boolean
            Get
                Return _IsChangeOn_DIMENSION_RT_LOCATION
            End Get
            Set(value As Boolean)
                _IsChangeOn_DIMENSION_RT_LOCATION = value
            End Set
        End Property


        Property IsChangeOn_DIMENSION_D_LOCATION As Boolean
            Get
                Return _IsChangeOn_DIMENSION_D_LOCATION
            End Get
            Set(value As Boolean)
                _IsChangeOn_DIMENSION_D_LOCATION = value
            End Set
        End Property

        Property IsChangeOn_DIMENSION_ROUNDNESS_LOCATION As Boolean
            Get
                Return _IsChangeOn_DIMENSION_ROUNDNESS_LOCATION
            End Get
            Set(value As Boolean)
                _IsChangeOn_DIMENSION_ROUNDNESS_LOCATION = value
            End Set
        End Property

        Property IsChangeOn_DIMENSION_L_LOCATION As Boolean
            Get
                Return _IsChangeOn_DIMENSION_L_LOCATION
            End Get
            Set(value As Boolean)
                _IsChangeOn_DIMENSION_L_LOCATION = value
            End Set
        End Property

        ''' <summary>
        ''' Returns True after clearing all change flags; tolerances, commands and multipliers are
        ''' left as they are, and False is returned only if an exception was shown.
        ''' </summary>
        Function ResetChangeStatus() As Boolean
            ResetChangeStatus = False

            Try
                IsChangeOn_DIMENSION_X_LOCATION = False
                IsChangeOn_DIMENSION_Y_LOCATION = False
                IsChangeOn_DIMENSION_Z_LOCATION = False

                IsChangeOn_DIMENSION_T_LOCATION = False
                IsChangeOn_DIMENSION_RT_LOCATION = False
                IsChangeOn_DIMENSION_D_LOCATION = False
                IsChangeOn_DIMENSION_ROUNDNESS_LOCATION = False

                IsChangeOn_DIMENSION_L_LOCATION = False

                Return True
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ChangeManager_LocationDimensionCommand - ResetChangeStatus()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Function

        ''' <summary>
        ''' Adds the dimension for one axis letter and returns the DimensionCmd of the command left
        ''' in cmd; errors are shown in a message box and the result stays Nothing.
        ''' </summary>
        Public Function AddMissingDimensionAxis(ByVal sAxis As String, ByVal QCSingle As QCSingle, ByVal dNominal As Double) As PCDLRN.DimensionCmd

            AddMissingDimensionAxis = Nothing
            Try

                Dim cmd As PCDLRN.Command = Nothing

                ' The start command only gates the call here; WriteAxis overwrites cmd with the
                ' inserted command through its ByRef parameter.
                If Not DIMENSION_START_LOCATION Is Nothing Then
                    cmd = DIMENSION_START_LOCATION.Parent
                End If

                ' Without a start dimension there is no command list to insert into, so nothing is
                ' added.
                If cmd Is Nothing Then Return Nothing

                ' Only X, Y, Z, D, RT and RN are handled; any other letter, including T and L,
                ' adds nothing and returns the start command's own DimensionCommand.
                Select Case sAxis
                    Case "X"
                        ' Passing the property ByRef makes Visual Basic copy the parameter back
                        ' into the property after the call, which is how the new DimensionCmd
                        ' reaches the matching DIMENSION_*_LOCATION field.
                        WriteAxis(cmd, dNominal, QCSingle, CType(1002, OBTYPE), DIMENSION_X_LOCATION)
                    Case "Y"
                        WriteAxis(cmd, dNominal, QCSingle, CType(1003, OBTYPE), DIMENSION_Y_LOCATION)
                    Case "Z"
                        WriteAxis(cmd, dNominal, QCSingle, CType(1004, OBTYPE), DIMENSION_Z_LOCATION)
                    Case "D"
                        WriteAxis(cmd, dNominal, QCSingle, CType(1005, OBTYPE), DIMENSION_D_LOCATION)
                    Case "RT"
                        WriteAxis(cmd, dNominal, QCSingle, CType(1014, OBTYPE), DIMENSION_RT_LOCATION)
                    Case "RN"
                        WriteAxis(cmd, dNominal, QCSingle, CType(1019, OBTYPE), DIMENSION_ROUNDNESS_LOCATION)

                End Select

                ' After WriteAxis succeeds cmd holds the newly added command, so its dimension is
                ' returned.
                AddMissingDimensionAxis = cmd.DimensionCommand

            Catch ex As Exception
                MessageBox.Show(ex.Message, "ChangeManager_LocationDimensionCommand - AddMissingDimensionAxis()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Function


        ''' <summary>
        ''' Inserts one dimension command after the current last axis of this group, copies the arm
        ''' assignment of that anchor, and writes nominal and tolerances into it.
        ''' </summary>
        Private Function WriteAxis(ByRef cmd As PCDLRN.Command, ByRef dNominal As Double, ByVal QCSingle As QCSingle, ByVal _Obtype As PCDLRN.OBTYPE, ByRef DimensionCmd As PCDLRN.DimensionCmd) As Boolean
            WriteAxis = False
            Try

                Dim sAxisArr() As String

                WriteAxis = True

                ' Ordered axis letters; Get_CommandToInsert scans this list from the end, so
                ' letters nearer the end are preferred as anchor.
                sAxisArr = {"X", "Y", "Z", "PR", "PA", "D", "R", "A", "T", "L", "PD",
                                                    "RT", "S", "RS", "H", "V", "RN"}

                ' cmd is replaced by the anchor command here, whatever was passed in by the
                ' caller.
                cmd = Get_CommandToInsert(sAxisArr, Me)

                If Not cmd Is Nothing Then

                    ' The command list is taken from the anchor so the new command lands in the
                    ' same list.
                    Dim cmdParent As PCDLRN.Commands = cmd.Parent

                    ' Setting the insertion point before Add places the new command directly after
                    ' the anchor instead of at the end of the program.
                    cmdParent.InsertionPointAfter(cmd)
                    ' Read before the next line, because Add reassigns cmd and the anchor's arm
                    ' would no longer be reachable.
                    Dim _ArmAssignment As ENUM_ARMASSIGNMENT = Get_ArmAssignmentFromCommand(cmd)
                    ' From here on cmd refers to the new command, which the caller sees through
                    ' ByRef.
                    cmd = cmdParent.Add(_Obtype, True)
                    Call Sub_AssignArm(cmd, _ArmAssignment)

                    Dim _newDC As PCDLRN.DimensionCmd = cmd.DimensionCommand

                    ' Upper tolerance is used as given, while the lower one is parsed and negated:
                    ' a LowerTolerance of "0.05" becomes Minus = -0.05; an unparsable text leaves
                    ' Minus as the new command set it.
                    _newDC.NOMINAL = dNominal
                    _newDC.Plus = QCSingle.UpperTolerance

                    Dim dMinusValue As Double
                    If Double.TryParse(QCSingle.LowerTolerance, dMinusValue) Then _newDC.Minus = -dMinusValue

                    ' ReDraw runs after the values are written so the edit window shows the final
                    ' nominal and tolerances.
                    cmd.ReDraw()
                    ' Copied back to the caller's property on return, linking the new command to
                    ' this group.
                    DimensionCmd = _newDC

                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, "ChangeManager_LocationDimensionCommand - WriteAxis()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Function

        ''' <summary>
        ''' Chooses the command after which a new axis dimension is inserted: the parent of the
        ''' present dimension met first when scanning backward through the handled letters, else the
        ''' start dimension's parent.
        ''' </summary>
        Private Function Get_CommandToInsert(ByVal sAxisArr() As String, ByVal DimensionCommand As ChangeManager_LocationDimensionCommand) As PCDLRN.Command

            Get_CommandToInsert = Nothing

            Try

                ' Scanning from the end means the effective priority is RT, T, D, Z, Y, X; letters
                ' without a Case, such as RN or L, are passed over.
                For i As Integer = sAxisArr.Length - 1 To 0 Step -1

                    Select Case sAxisArr(i)
                        Case "RT"
                            ' Missing axes are skipped so the scan falls back to the next earlier
                            ' axis; for example with X and Y present and Z being added, the scan
                            ' reaches Y and the new Z follows Y's command.
                            If DimensionCommand.DIMENSION_RT_LOCATION Is Nothing Then Continue For
                            Get_CommandToInsert = DimensionCommand.DIMENSION_RT_LOCATION.Parent
                            Exit For
                        Case "T"
                            If DimensionCommand.DIMENSION_T_LOCATION Is Nothing Then Continue For
                            Get_CommandToInsert = DimensionCommand.DIMENSION_T_LOCATION.Parent
                            Exit For
                        Case "D"
                            If DimensionCommand.DIMENSION_D_LOCATION Is Nothing Then Continue For
                            Get_CommandToInsert = DimensionCommand.DIMENSION_D_LOCATION.Parent
                            Exit For
                        Case "Z"
                            If DimensionCommand.DIMENSION_Z_LOCATION Is Nothing Then Continue For
                            Get_CommandToInsert = DimensionCommand.DIMENSION_Z_LOCATION.Parent
                            Exit For
                        Case "Y"
                            If DimensionCommand.DIMENSION_Y_LOCATION Is Nothing Then Continue For
                            Get_CommandToInsert = DimensionCommand.DIMENSION_Y_LOCATION.Parent
                            Exit For
                        Case "X"
                            If DimensionCommand.DIMENSION_X_LOCATION Is Nothing Then Continue For
                            Get_CommandToInsert = DimensionCommand.DIMENSION_X_LOCATION.Parent
                            Exit For
                    End Select

                Next

                ' No handled axis exists yet, so the start dimension is the anchor; if it is
                ' Nothing as well the resulting exception is shown and Nothing is returned.
                If Get_CommandToInsert Is Nothing Then
                    Get_CommandToInsert = DimensionCommand.DIMENSION_START_LOCATION.Parent
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, "ChangeManager_LocationDimensionCommand - Get_CommandToInsert()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Function

        ''' <summary>
        ''' Applies an arm assignment to a command and switches the program's current arm only when
        ''' the requested arm differs from the one remembered in i_ActArm.
        ''' </summary>
        Public Function Sub_AssignArm(ByRef curCmd As PCDLRN.Command, ByVal ArmAssignment As ENUM_ARMASSIGNMENT,
                             Optional ByVal IsArmAssignmentUnconditioned As Boolean = False) As Boolean

            Sub_AssignArm = False
            Try

                ' Both program variables are read from the same command, the Parent of the Parent
                ' of curCmd, so they point at the same part program.
                Dim prog As PCDLRN.PartProgram = curCmd.Parent.Parent

                Dim activeArm As Integer = prog.CurrentArm
                Dim lastArm As Integer = prog.CurrentArm

                Dim cmdparent_part_prog As PCDLRN.PartProgram = curCmd.Parent.Parent

                Dim ChangeArm As Boolean = False

                ' i_ActArm remembers the last requested assignment per instance and starts at -1,
                ' so the first call always counts as a change; it is updated even for BOTHARMS and
                ' NOTDEFINED.
                If Not (i_ActArm = ArmAssignment) Then
                    i_ActArm = ArmAssignment
                    ChangeArm = True
                End If

                ' NOTDEFINED matches no case, so the command keeps its arm and is only redrawn.
                Select Case ArmAssignment

                    Case ENUM_ARMASSIGNMENT.ARM1
                        If ChangeArm Then cmdparent_part_prog.CurrentArm = 1
                        curCmd.SetMasterArm()
                    Case ENUM_ARMASSIGNMENT.ARM2
                        ' A second-arm command needs the program connected to the slave, so
                        ' master/slave mode is toggled first and the instance is marked as
                        ' multi-arm.
                        If Not prog.ConnectedToSlave Then
                            prog.ToggleMasterSlaveMode()

                            m_IsMultipleArm = True
                        End If
                        ' CurrentArm is changed only on an assignment change, which avoids a
                        ' redundant switch when several commands in a row use the same arm.
                        If ChangeArm Then cmdparent_part_prog.CurrentArm = 2
                        curCmd.SetSlaveArm()
                    Case ENUM_ARMASSIGNMENT.BOTHARMS
                        curCmd.SetBothArms()

                End Select
                ' Redraw after the arm change so the edit window reflects the new assignment.
                curCmd.ReDraw()

                Return True
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ChangeManager_LocationDimensionCommand - Sub_AssignArm", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Function

        ''' <summary>
        ''' Last arm assignment applied by Sub_AssignArm; -1 means none yet.
        ''' </summary>
        Dim i_ActArm As Integer = -1
        ''' <summary>
        ''' Set when Sub_AssignArm switched the program into master/slave mode; it is never reset in
        ''' this class.
        ''' </summary>
        Dim m_IsMultipleArm As Boolean = False
        ''' <summary>
        ''' Maps a command's arm flags to the enum, checking master, then slave, then both arms, so
        ''' the first true flag wins; none set yields NOTDEFINED.
        ''' </summary>
        Private Function Get_ArmAssignmentFromCommand(ByVal cmd As PCDLRN.Command) As ENUM_ARMASSIGNMENT
            Get_ArmAssignmentFromCommand = ENUM_ARMASSIGNMENT.NOTDEFINED
            Try

                If cmd.MasterArm Then
                    Get_ArmAssignmentFromCommand = ENUM_ARMASSIGNMENT.ARM1
                    Exit Function
                End If

                If cmd.SlaveArm Then
                    Get_ArmAssignmentFromCommand = ENUM_ARMASSIGNMENT.ARM2
                    Exit Function
                End If

                If cmd.BothArms Then
                    Get_ArmAssignmentFromCommand = ENUM_ARMASSIGNMENT.BOTHARMS
                    Exit Function
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, "ChangeManager_LocationDimensionCommand - Get_ArmAssignmentFromCommand()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Function

    End Class

    ''' <summary>
    ''' Observable list of location dimension groups; inherited change notifications fire for each
    ''' Add.
    ''' </summary>
    <Serializable()>
    Public Class ChangeManager_LocationDimensionCommands
        Inherits ObjectModel.ObservableCollection(Of ChangeManager_LocationDimensionCommand)

        Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Hides the base Add with the same behaviour, so adding an item still raises
        ''' CollectionChanged.
        ''' </summary>
        Public Overloads Sub Add(ByVal Item As ChangeManager_LocationDimensionCommand)
            MyBase.Add(Item)

        End Sub

        ''' <summary>
        ''' Returns the first group whose Feat1 equals ID, or Nothing when none matches; every item
        ''' must have its start dimension set, since reading Feat1 on one without it throws.
        ''' </summary>
        Public Function FindByFeat1(ByVal ID As String) As ChangeManager_LocationDimensionCommand
            FindByFeat1 = Nothing

            ' Linear scan in insertion order, so with duplicate feature ids the earliest added
            ' group is returned.
            For Each oChangeDimensionCommand As ChangeManager_LocationDimensionCommand In Me
                If oChangeDimensionCommand.Feat1 = ID Then
                    Return oChangeDimensionCommand

                End If
            Next

        End Function

    End Class


End Namespace
