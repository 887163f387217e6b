' Wraps live PCDLRN part-program commands (moves, hits, flow comments) so their nominal data can
' be snapshotted and written back, and groups hits, feature commands and per-feature trace fields
' in collections. Each wrapper and collection holds a back-reference to a
' ChangeManager_VWFeatureInPCD, and each command wrapper also holds the live PCDLRN.Command. Both
' are excluded from serialization, so after deserialization they are Nothing until reassigned.
' ReadNominals copies nominals into plain fields and RestoreNominals pushes those fields back, so
' a read must come before a restore. Command wrappers compare equal by command ID, and most
' methods catch errors, show a message box and report False or Nothing instead of throwing.
Option Explicit On
Imports System.Windows
Imports Common.BasisKlassen
Imports Common.ProcessThePPCommands.ProcessThePPCommands
Imports Common.ProcessThePPCommands.SharedPattern
Imports Common.PCDWrapper

Namespace ProcessINSFile
    ''' <summary>
    ''' Move wrapper that is itself a PCDCommandClass holding the move commands, with the first of
    ''' them kept as PCDCmd for reading and restoring the nominal position.
    ''' </summary>
    <Serializable()>
    Public Class ChangeManager_Move
        Inherits PCDCommandClass
        Implements System.IEquatable(Of ChangeManager_Move)
        Implements IChangeManagerCommand

        ''' <summary>
        ''' Back-reference to the owning feature; it is not serialized, so it is Nothing after
        ''' deserialization until the CM_VWFeatureInPCD property sets it again.
        ''' </summary>
        <NonSerialized()>
        Protected _CM_VWFeatureInPCD As ChangeManager_VWFeatureInPCD


        ''' <summary>
        ''' Live command object; it is not serialized and is hidden from the debugger, so a
        ''' deserialized instance needs PCDCmd reassigned before ReadNominals or RestoreNominals,
        ''' which otherwise fail and return False.
        ''' </summary>
        <NonSerialized()>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _PCDCmd As PCDLRN.Command
        ''' <summary>
        ''' Serialized snapshot of the move position, filled by ReadNominals and written back by
        ''' RestoreNominals; it is Nothing until the first successful read.
        ''' </summary>
        Protected _XYZ As PCDLRN.PointData


        Public Sub New()

        End Sub

        ''' <summary>
        ''' Copies every command of the given list into this instance and keeps the first one as
        ''' PCDCmd. With an empty list PCDCmd stays Nothing. A Nothing list raises an exception that
        ''' is only shown in a message box, leaving the instance with whatever was set before the
        ''' failure.
        ''' </summary>
        Public Sub New(ByRef _PCDMovesList As PCDCommandClass, ByRef _ChangeManager_VWFeatureInPCD As ChangeManager_VWFeatureInPCD)
            Try
                Me._CM_VWFeatureInPCD = _ChangeManager_VWFeatureInPCD
                If _PCDMovesList.Count > 0 Then
                    _PCDCmd = _PCDMovesList(0)
                End If
                ' The loop variable is typed, so each element is cast to PCDLRN.Command; an
                ' element of another type throws and stops the copy partway.
                For Each _Command As PCDLRN.Command In _PCDMovesList
                    Me.Add(_Command)
                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ChangeManager_FeatCmd  - Sub New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub

        Public Property CM_VWFeatureInPCD As ChangeManager_VWFeatureInPCD Implements IChangeManagerCommand.CM_VWFeatureInPCD
            Get
                Return _CM_VWFeatureInPCD
            End Get
            Set(value As ChangeManager_VWFeatureInPCD)
                _CM_VWFeatureInPCD = value
            End Set
        End Property

        ''' <summary>
        ''' Setting this after deserialization links the wrapper to a live command again, which the
        ''' nominal methods and Equals depend on.
        ''' </summary>
        Public Property PCDCmd As PCDLRN.Command
            Get
                Return _PCDCmd
            End Get
            Set(value As PCDLRN.Command)
                _PCDCmd = value
            End Set
        End Property

        Public Property XYZ As PCDLRN.PointData
            Get
                Return _XYZ
            End Get
            Set(value As PCDLRN.PointData)
                _XYZ = value
            End Set
        End Property
        ''' <summary>
        ''' Snapshots the move's position. It places the insertion point after the command, creates
        ''' a new PointData through CreateObject and hands it the three coordinates of
        ''' MoveCommand.XYZ, so the stored value is a separate object. Returns True only when every
        ''' step succeeds.
        ''' </summary>
        Public Function ReadNominals() As Boolean Implements IChangeManagerCommand.ReadNominals
            Dim blnRetVal As Boolean = False
            Try
                ' Thrown explicitly so that a missing command ends in the catch with a readable
                ' message and a False result.
                If PCDCmd Is Nothing Then Throw New Exception("PCDCmd Is Nothing")
                Dim objCommands As PCDLRN.Commands = PCDCmd.Parent
                objCommands.InsertionPointAfter(PCDCmd)

                Dim TheoXYZ As PCDLRN.PointData = CType(CreateObject("PCDLRN.PointData"), PCDLRN.PointData)
                TheoXYZ.IJK(PCDCmd.MoveCommand.XYZ.X, PCDCmd.MoveCommand.XYZ.Y, PCDCmd.MoveCommand.XYZ.Z)
                XYZ = TheoXYZ
                blnRetVal = True
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ChangeManager_Move - ReadNominals()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return blnRetVal
        End Function
        ''' <summary>
        ''' Writes the XYZ snapshot back into the move command and redraws it. If ReadNominals never
        ''' succeeded, XYZ is Nothing and is passed on as it is.
        ''' </summary>
        Public Function RestoreNominals() As Boolean Implements IChangeManagerCommand.RestoreNominals
            Dim blnRetVal As Boolean = False
            Try
                If PCDCmd Is Nothing Then Throw New Exception("PCDCmd Is Nothing")
                Dim objCommands As PCDLRN.Commands = PCDCmd.Parent
                objCommands.InsertionPointAfter(PCDCmd)
                PCDCmd.MoveCommand.XYZ = XYZ
                PCDCmd.ReDraw()
                blnRetVal = True
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ChangeManager_Move - RestoreNominals()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return blnRetVal
        End Function

        ''' <summary>
        ''' Equal only to another ChangeManager_Move whose command has the same ID; Nothing or any
        ''' other type gives False without comparing.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            Dim blnRetVal As Boolean = False

            Try
                If obj Is Nothing Then
                    Return False
                End If
                Dim _Cmp As ChangeManager_Move = TryCast(obj, ChangeManager_Move)
                If _Cmp Is Nothing Then
                    Return False
                Else
                    blnRetVal = Equals(_Cmp)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ChangeManager_AlignCmd - Equals()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return blnRetVal
        End Function

        ''' <summary>
        ''' Compares command IDs. If either side has no PCDCmd, the exception is caught, a message
        ''' box appears and False is returned, so two instances without commands never compare
        ''' equal.
        ''' </summary>
        Public Overloads Function Equals(other As ChangeManager_Move) As Boolean Implements IEquatable(Of ChangeManager_Move).Equals
            Dim blnRetVal As Boolean = False
            Try
                If other Is Nothing Then
                    Return False
                End If
                blnRetVal = (PCDCmd.ID.Equals(other.PCDCmd.ID))
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ChangeManager_AlignCmd - Equals()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return blnRetVal
        End Function

    End Class
    ''' <summary>
    ''' Hit wrapper: one probing hit command plus its nominal center and vector, linked to the hit
    ''' collection it belongs to.
    ''' </summary>
    <Serializable()>
    Public Class ChangeManager_Hit
        Inherits PCDCommandClass
        Implements System.IEquatable(Of ChangeManager_Hit)
        Implements IChangeManagerCommand


        <NonSerialized()>
        Protected _CM_VWFeatureInPCD As ChangeManager_VWFeatureInPCD


        ''' <summary>
        ''' Link to the owning hit collection; unlike the feature back-reference, it is serialized.
        ''' </summary>
        Protected _CM_Hits As ChangeManager_Hits

        <NonSerialized()>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _PCDCmd As PCDLRN.Command

        ''' <summary>
        ''' Nominal center snapshot taken by ReadNominals in the alignment that is current at that
        ''' moment; it is Nothing until a successful read.
        ''' </summary>
        Protected _TheoCenter As PCDLRN.PointData
        Protected _TheoVector As PCDLRN.PointData
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Takes the feature back-reference from the given hit collection, so that collection's
        ''' CM_VWFeatureInPCD must already be set. A Nothing collection throws at that point, the
        ''' error is shown, and PCDCmd and CommandType stay unset.
        ''' </summary>
        Public Sub New(ByRef _ChangeManager_Hits As ChangeManager_Hits, ByRef _PCDCommand As PCDLRN.Command)
            Try
                Me._CM_Hits = _ChangeManager_Hits
                Me._CM_VWFeatureInPCD = Me.CM_Hits.CM_VWFeatureInPCD
                Me._PCDCmd = _PCDCommand
                MyBase.CommandType = PCDCommandClass.ENUM_VWCMD_TYPE.ucmdHitCmd
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ChangeManager_FeatCmd  - Sub New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub

        Public Property CM_VWFeatureInPCD As ChangeManager_VWFeatureInPCD Implements IChangeManagerCommand.CM_VWFeatureInPCD
            Get
                Return _CM_VWFeatureInPCD
            End Get
            Set(value As ChangeManager_VWFeatureInPCD)
                _CM_VWFeatureInPCD = value
            End Set
        End Property
        Public Property CM_Hits As ChangeManager_Hits
            Get
                Return _CM_Hits
            End Get
            Set(value As ChangeManager_Hits)
                _CM_Hits = value
            End Set
        End Property

        Public Property PCDCmd As PCDLRN.Command
            Get
                Return _PCDCmd
            End Get
            Set(value As PCDLRN.Command)
                _PCDCmd = value
            End Set
        End Property


        Public Property TheoCenter As PCDLRN.PointData
            Get
                Return _TheoCenter
            End Get
            Set(value As PCDLRN.PointData)
                _TheoCenter = value
            End Set
        End Property
        Public Property TheoVector As PCDLRN.PointData
            Get
                Return _TheoVector
            End Get
            Set(value As PCDLRN.PointData)
                _TheoVector = value
            End Set
        End Property
        ''' <summary>
        ''' Reads the hit's nominal center and vector through FeatureCommand.GetData into fresh
        ''' wrapper objects. Both use the TECS coordinate system of the alignment that is current
        ''' once the insertion point sits after the command. The properties are assigned only after
        ''' both reads succeed, so a failure leaves the previous snapshot untouched.
        ''' </summary>
        Public Function ReadNominals() As Boolean Implements IChangeManagerCommand.ReadNominals
            Dim blnRetVal As Boolean = False
            Try
                If PCDCmd Is Nothing Then Throw New Exception("PCDCmd Is Nothing")
                Dim objTheoCenter As ClsPCDPointDataWrapper = New ClsPCDPointDataWrapper
                Dim objTheoVector As ClsPCDPointDataWrapper = New ClsPCDPointDataWrapper

                Dim objCommands As PCDLRN.Commands = PCDCmd.Parent
                objCommands.InsertionPointAfter(PCDCmd)
                Dim idAlignment As String = objCommands.CurrentAlignment.ID
                PCDCmd.FeatureCommand.GetData(objTheoCenter, PCDLRN.FDATA_TYPES.fdtCenter, PCDLRN.FDATA_DATASET.fdsNominal, PCDLRN.FDATA_COORDSYS.TECS, idAlignment, 0)
                PCDCmd.FeatureCommand.GetData(objTheoVector, PCDLRN.FDATA_TYPES.fdtVector, PCDLRN.FDATA_DATASET.fdsNominal, PCDLRN.FDATA_COORDSYS.TECS, idAlignment, 0)

                TheoCenter = objTheoCenter
                TheoVector = objTheoVector

                blnRetVal = True
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ChangeManager_Hit - ReadNominals()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return blnRetVal
        End Function
        ''' <summary>
        ''' Pushes TheoCenter and TheoVector back through PutData, using the alignment that is
        ''' current at restore time. If that alignment differs from the one in effect at read time,
        ''' the same numbers are written against a different alignment. A failure in the second
        ''' PutData leaves the center already written.
        ''' </summary>
        Public Function RestoreNominals() As Boolean Implements IChangeManagerCommand.RestoreNominals
            Dim blnRetVal As Boolean = False
            Try
                If PCDCmd Is Nothing Then Throw New Exception("PCDCmd Is Nothing")
                Dim _Cmd As PCDLRN.Command = PCDCmd
                Dim objCommands As PCDLRN.Commands = _Cmd.Parent
                objCommands.InsertionPointAfter(_Cmd)

                Dim idAlignment As String = objCommands.CurrentAlignment.ID

                _Cmd.FeatureCommand.PutData(TheoCenter, PCDLRN.FDATA_TYPES.fdtCenter, PCDLRN.FDATA_DATASET.fdsNominal, PCDLRN.FDATA_COORDSYS.TECS, idAlignment, 0)
                _Cmd.FeatureCommand.PutData(TheoVector, PCDLRN.FDATA_TYPES.fdtVector, PCDLRN.FDATA_DATASET.fdsNominal, PCDLRN.FDATA_COORDSYS.TECS, idAlignment, 0)

                blnRetVal = True
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ChangeManager_Hit - RestoreNominals()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return blnRetVal
        End Function

        ''' <summary>
        ''' Only another ChangeManager_Hit can be equal; the comparison is done by the typed
        ''' overload below.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            Dim blnRetVal As Boolean = False

            Try
                If obj Is Nothing Then
                    Return False
                End If
                Dim _Cmp As ChangeManager_Hit = TryCast(obj, ChangeManager_Hit)
                If _Cmp Is Nothing Then
                    Return False
                Else
                    blnRetVal = Equals(_Cmp)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ChangeManager_AlignCmd - Equals()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return blnRetVal
        End Function

        ''' <summary>
        ''' Equality by command ID; a missing PCDCmd on either side ends in the catch and yields
        ''' False.
        ''' </summary>
        Public Overloads Function Equals(other As ChangeManager_Hit) As Boolean Implements IEquatable(Of ChangeManager_Hit).Equals
            Dim blnRetVal As Boolean = False
            Try
                If other Is Nothing Then
                    Return False
                End If
                blnRetVal = (PCDCmd.ID.Equals(other.PCDCmd.ID))
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ChangeManager_AlignCmd - Equals()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return blnRetVal
        End Function

    End Class
    ''' <summary>
    ''' Ordered list of hit wrappers sharing one feature back-reference; each hit copies that
    ''' reference from here when it is constructed.
    ''' </summary>
    <Serializable()>
    Public Class ChangeManager_Hits
        Inherits Collections.ObjectModel.Collection(Of ChangeManager_Hit)

        <NonSerialized()>
        Protected _CM_VWFeatureInPCD As ChangeManager_VWFeatureInPCD

        Public Sub New()

        End Sub

        Public Sub New(ByRef _ChangeManager_VWFeatureInPCD As ChangeManager_VWFeatureInPCD)
            Try
                Me._CM_VWFeatureInPCD = _ChangeManager_VWFeatureInPCD
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ChangeManager_Hits  - Sub New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub

        ''' <summary>
        ''' Pass-through override; every Add and Insert of Collection(Of T) goes through here,
        ''' making it the single place for checks on inserted items.
        ''' </summary>
        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As ChangeManager_Hit)

            MyBase.InsertItem(index, item)
        End Sub
        Public Property CM_VWFeatureInPCD As ChangeManager_VWFeatureInPCD
            Get
                Return _CM_VWFeatureInPCD
            End Get
            Set(value As ChangeManager_VWFeatureInPCD)
                _CM_VWFeatureInPCD = value
            End Set
        End Property
        ''' <summary>
        ''' Returns Nothing instead of throwing on an empty list; with three hits it returns the
        ''' element at index 2.
        ''' </summary>
        Public ReadOnly Property LastItem As ChangeManager_Hit
            Get
                Dim _LastItem As ChangeManager_Hit = Nothing
                If Me.Count > 0 Then _LastItem = Me(Me.Count - 1)
                Return _LastItem
            End Get
        End Property
        ''' <summary>
        ''' Nothing on an empty list, otherwise the element at index 0.
        ''' </summary>
        Public ReadOnly Property FirstItem As ChangeManager_Hit
            Get
                Dim _FirstItem As ChangeManager_Hit = Nothing
                If Me.Count > 0 Then _FirstItem = Me(0)
                Return _FirstItem
            End Get
        End Property

    End Class
    ''' <summary>
    ''' Ordered feature-command wrappers of one feature, with lookup by command ID and the update
    ''' pass in UpdateVar1.
    ''' </summary>
    <Serializable()>
    Public Class ChangeManager_FeatCmds
        Inherits Collections.ObjectModel.Collection(Of ChangeManager_FeatCmd)

        <NonSerialized()>
        Protected _CM_VWFeatureInPCD As ChangeManager_VWFeatureInPCD

        Public Sub New(ByRef _ChangeManager_VWFeatureInPCD As ChangeManager_VWFeatureInPCD)
            Try
                Me._CM_VWFeatureInPCD = _ChangeManager_VWFeatureInPCD

            Catch ex As Exception
                MessageBox.Show(ex.Message, "ChangeManager_FeatCmds - New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As ChangeManager_FeatCmd)

            MyBase.InsertItem(index, item)
        End Sub

        ''' <summary>
        ''' Linear search returning the first item whose PCDCmd.ID matches exactly (ordinal,
        ''' case-sensitive); no match gives Nothing. Despite the parameter name, the value is
        ''' compared with command IDs. An item without PCDCmd throws, which ends the search and
        ''' returns Nothing even if a later item would match.
        ''' </summary>
        Public Function FindByFeatureID(ByVal sAlignmentID As String) As ChangeManager_FeatCmd
            Dim _RetVal As ChangeManager_FeatCmd = Nothing
            Try
                For Each _ChangeManager_FeatCmd As ChangeManager_FeatCmd In Me
                    If String.Equals(sAlignmentID, _ChangeManager_FeatCmd.PCDCmd.ID) Then
                        _RetVal = _ChangeManager_FeatCmd
                        Exit For
                    End If
                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ChangeManager_FeatCmds - FindByFeatureID()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return _RetVal
        End Function
        Public Property CM_VWFeatureInPCD As ChangeManager_VWFeatureInPCD
            Get
                Return _CM_VWFeatureInPCD
            End Get
            Set(value As ChangeManager_VWFeatureInPCD)
                _CM_VWFeatureInPCD = value
            End Set
        End Property
        ''' <summary>
        ''' Reaches through the feature back-reference. If that reference is Nothing, as after
        ''' deserialization, reading this throws a NullReferenceException, and there is no local
        ''' catch.
        ''' </summary>
        Public ReadOnly Property CM_AlignCmds As ChangeManager_AlignCmds
            Get
                Return CM_VWFeatureInPCD.CM_AlignCmds
            End Get
        End Property
        Public ReadOnly Property LastItem As ChangeManager_FeatCmd
            Get
                Dim _LastItem As ChangeManager_FeatCmd = Nothing
                If Me.Count > 0 Then _LastItem = Me(Me.Count - 1)
                Return _LastItem
            End Get
        End Property
        Public ReadOnly Property FirstItem As ChangeManager_FeatCmd
            Get
                Dim _FirstItem As ChangeManager_FeatCmd = Nothing
                If Me.Count > 0 Then _FirstItem = Me(0)
                Return _FirstItem
            End Get
        End Property
        ''' <summary>
        ''' Führt die Variable 1 nach, NSoll
        ''' </summary>
        Public Function UpdateVar1(ByVal THEO_FDATA_DIAMETER As PCDLRN.PointData) As Boolean
            Dim blnRetVal As Boolean = False
            Try
                ' Needs the feature back-reference; without it the exception is caught, nothing is
                ' updated and False is returned. The update case is read once, before the loop.
                Dim _UpdateCase As ENUM_UPDATE_CASE = Me.CM_VWFeatureInPCD.VWFeature.UpdateCase
                For Each _ChangeManager_FeatCmd As ChangeManager_FeatCmd In Me
                    Dim index As Integer = Me.IndexOf(_ChangeManager_FeatCmd)
                    ' Only the IsCA case changes commands. Symmetric Cartesian point commands get
                    ' the passed value written as the actual diameter, and symmetric Cartesian
                    ' plane commands are re-evaluated as planes. All other command types are left
                    ' as they are.
                    If _UpdateCase = ENUM_UPDATE_CASE.IsCA Then
                        Select Case _ChangeManager_FeatCmd.CommandType
                            Case PCDCommandClass.ENUM_VWCMD_TYPE.ucmdSymCartesianPointCmd
                                _ChangeManager_FeatCmd.PCDCmd.FeatureCommand.PutData(THEO_FDATA_DIAMETER, PCDLRN.FDATA_TYPES.fdtDiameter, PCDLRN.FDATA_DATASET.fdsActual, PCDLRN.FDATA_COORDSYS.TECS, "", 0)
                            Case PCDCommandClass.ENUM_VWCMD_TYPE.ucmdSymCartesianPlaneCmd
                                _ChangeManager_FeatCmd.PCDCmd.FeatureCommand.Evaluate(PCDLRN.EVALUATION_TYPES.etPlane)
                        End Select
                    End If

                    ' Redraw runs for every command, including unchanged ones. A failure here or
                    ' earlier stops the loop; commands already processed keep their changes while
                    ' the function returns False.
                    _ChangeManager_FeatCmd.PCDCmd.ReDraw()
                Next
                blnRetVal = True
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ChangeManager_FeatCmds  - UpdateVar1()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return blnRetVal
        End Function

    End Class
    ''' <summary>
    ''' Flow command wrapper around a comment command whose lines carry CSV input rows tagged with
    ''' SharedStrings.CSVFidesLineIndicator; it adds the command to itself and keeps it as PCDCmd.
    ''' </summary>
    <Serializable()>
    Public Class ChangeManager_FlowCmdClass
        Inherits PCDCommandClass
        Implements System.IEquatable(Of ChangeManager_FlowCmdClass)
        Implements IChangeManagerCommand

        <NonSerialized()>
        Protected _CM_VWFeatureInPCD As ChangeManager_VWFeatureInPCD

        <NonSerialized()>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _PCDCmd As PCDLRN.Command

        Public Sub New()

        End Sub
        ''' <summary>
        ''' Sets the command type to flow and stores the command both as a collection element and as
        ''' PCDCmd.
        ''' </summary>
        Public Sub New(ByVal cmdFlowCommand As PCDLRN.Command, ByRef _ChangeManager_VWFeatureInPCD As ChangeManager_VWFeatureInPCD)
            Try
                Me._CM_VWFeatureInPCD = _ChangeManager_VWFeatureInPCD
                Me._CommandType = ENUM_VWCMD_TYPE.ucmdFlowCmd
                Me.Add(cmdFlowCommand)
                Me._PCDCmd = cmdFlowCommand
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ChangeManager_CommentCmdClass  - Sub New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub
        Public Property CM_VWFeatureInPCD As ChangeManager_VWFeatureInPCD Implements IChangeManagerCommand.CM_VWFeatureInPCD
            Get
                Return _CM_VWFeatureInPCD
            End Get
            Set(value As ChangeManager_VWFeatureInPCD)
                _CM_VWFeatureInPCD = value
            End Set
        End Property
        ''' <summary>A flow command has no nominals: nothing is read or restored, the result is False.</summary>
        Public Function ReadNominals() As Boolean Implements IChangeManagerCommand.ReadNominals
            Return False
        End Function
        Public Function RestoreNominals() As Boolean Implements IChangeManagerCommand.RestoreNominals
            Return False
        End Function

        Public Property PCDCmd As PCDLRN.Command
            Get
                Return _PCDCmd
            End Get
            Set(value As PCDLRN.Command)
                _PCDCmd = value
            End Set
        End Property

        Public ReadOnly Property CSVInputLine() As String
            Get
                Dim resultValue As String = String.Empty

                Dim CmtCmd As PCDLRN.Comment = _PCDCmd.CommentCommand
                Dim m_line As Integer = 1

                Do
                    ' A Nothing line would throw at Contains; CSVInputLines checks for that case,
                    ' this property does not.
                    Dim sLine As String = CmtCmd.GetLine(m_line)
                    If sLine.Contains(SharedStrings.CSVFidesLineIndicator) Then
                        resultValue = sLine.Substring(6, sLine.Length - 6).Trim
                        If Not resultValue.Contains("OPR") Then
                            Return resultValue
                        End If
                    Else
                        Return String.Empty
                    End If
                    m_line = m_line + 1
                Loop While (True AndAlso m_line <= 10)
                resultValue = String.Empty
                Return resultValue
            End Get
        End Property
        Public ReadOnly Property CSVInputLines() As System.Collections.Generic.List(Of String)
            Get
                Dim resultValue As System.Collections.Generic.List(Of String) = New System.Collections.Generic.List(Of String)
                Dim CmtCmd As PCDLRN.Comment = _PCDCmd.CommentCommand
                Dim m_line As Integer = 1

                Do
                    Dim sLine As String = CmtCmd.GetLine(m_line)
                    If String.IsNullOrEmpty(sLine) Then
                        Exit Do
                    Else
                        If sLine.Contains(SharedStrings.CSVFidesLineIndicator) Then
                            resultValue.Add(sLine.Substring(6, sLine.Length - 6).Trim)
                        End If
                    End If
                    m_line = m_line + 1
                Loop While (True AndAlso m_line <= 10)
                Return resultValue
            End Get
        End Property
        Public ReadOnly Property OPRInputLine() As String
            Get
                Dim resultValue As String = String.Empty

                Dim CmtCmd As PCDLRN.Comment = _PCDCmd.CommentCommand
                Dim m_line As Integer = 1
                Dim sLine As String = CmtCmd.GetLine(m_line)
                If sLine.Contains(SharedStrings.CSVFidesLineIndicator) AndAlso sLine.Contains("OPR") Then
                    resultValue = sLine.Substring(6, sLine.Length - 6).Trim
                End If
                Return resultValue
            End Get
        End Property

        Public Function UpdateFidesComment(ByVal _CSVInputLines As System.Collections.Generic.List(Of String)) As Boolean
            Dim blnRetval As Boolean = True
            Dim CmtCmd As PCDLRN.Comment
            Try
                CmtCmd = _PCDCmd.CommentCommand
                Dim index As Integer = 0
                For Each _CSVInputLine As String In _CSVInputLines
                    index += 1
                    CmtCmd.SetLine(index, SharedStrings.CSVFidesLineIndicator + " " + _CSVInputLine)
                Next

            Catch ex As Exception
                blnRetval = False
                MessageBox.Show(ex.Message, "ChangeManager_CommentCmdClass  - UpdateFidesComment()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return blnRetval
        End Function

        ''' <summary>
        ''' Only another ChangeManager_FlowCmdClass can be equal; Nothing or any other type gives
        ''' False.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            Dim blnRetVal As Boolean = False

            Try
                If obj Is Nothing Then
                    Return False
                End If

                Dim objAsChangeManager_FlowCmdClass As ChangeManager_FlowCmdClass = TryCast(obj, ChangeManager_FlowCmdClass)
                If objAsChangeManager_FlowCmdClass Is Nothing Then
                    Return False
                Else
                    blnRetVal = Equals(objAsChangeManager_FlowCmdClass)
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, "ChangeManager_FlowCmdClass - Equals()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return blnRetVal
        End Function
        ''' <summary>
        ''' Compares command IDs; an instance without PCDCmd makes the comparison throw, which is
        ''' caught and yields False.
        ''' </summary>
        Public Overloads Function Equals(other As ChangeManager_FlowCmdClass) As Boolean Implements IEquatable(Of ChangeManager_FlowCmdClass).Equals
            Dim blnRetVal As Boolean = False
            Try
                If other Is Nothing Then
                    Return False
                End If
                blnRetVal = (Me.PCDCmd.ID.Equals(other.PCDCmd.ID))

            Catch ex As Exception
                MessageBox.Show(ex.Message, "ChangeManager_FlowCmdClass - Equals()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return blnRetVal
        End Function
    End Class

    ''' <summary>
    ''' Ordered per-feature trace-field entries of one feature, with the same non-serialized
    ''' back-reference and first/last helpers as the other collections.
    ''' </summary>
    <Serializable()>
    Public Class ChangeManager_TraceFieldCmds
        Inherits Collections.ObjectModel.Collection(Of ClsKFieldsPerFeature)

        <NonSerialized()>
        Protected _CM_VWFeatureInPCD As ChangeManager_VWFeatureInPCD
        Public Sub New(ByRef _ChangeManager_VWFeatureInPCD As ChangeManager_VWFeatureInPCD)
            Try
                Me._CM_VWFeatureInPCD = _ChangeManager_VWFeatureInPCD

            Catch ex As Exception
                MessageBox.Show(ex.Message, "ChangeManager_TraceFieldCmds - New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub
        ''' <summary>
        ''' Pass-through override; every Add and Insert of the base collection lands here.
        ''' </summary>
        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As ClsKFieldsPerFeature)

            MyBase.InsertItem(index, item)
        End Sub
        Public Property CM_VWFeatureInPCD As ChangeManager_VWFeatureInPCD
            Get
                Return _CM_VWFeatureInPCD
            End Get
            Set(value As ChangeManager_VWFeatureInPCD)
                _CM_VWFeatureInPCD = value
            End Set
        End Property
        ''' <summary>
        ''' Nothing when the collection is empty, otherwise the element at Count - 1.
        ''' </summary>
        Public ReadOnly Property LastItem As ClsKFieldsPerFeature
            Get
                Dim _LastItem As ClsKFieldsPerFeature = Nothing
                If Me.Count > 0 Then _LastItem = Me(Me.Count - 1)
                Return _LastItem
            End Get
        End Property
        ''' <summary>
        ''' Nothing when the collection is empty, otherwise the element at index 0.
        ''' </summary>
        Public ReadOnly Property FirstItem As ClsKFieldsPerFeature
            Get
                Dim _FirstItem As ClsKFieldsPerFeature = Nothing
                If Me.Count > 0 Then _FirstItem = Me(0)
                Return _FirstItem
            End Get
        End Property
    End Class

End Namespace
