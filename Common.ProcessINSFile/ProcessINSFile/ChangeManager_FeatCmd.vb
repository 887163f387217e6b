' Wraps a group of PCDLRN commands that together form one feature, so that its nominal values can
' be read, replaced and written back. The constructor copies the commands and keeps the first one
' as PCDCmd. ReadNominals then classifies each command, saves the current theoretical center and
' vector, builds new nominals from the CSV feature, and collects hit commands into CM_Hits.
' RestoreNominals must run after ReadNominals, because it writes back according to the CommandType
' and values stored there, and then restores every collected hit. Two instances are equal when
' their PCDCmd IDs match.
Imports Common.Math.WAI
Imports PCDLRN
Imports System.Security.Permissions
Imports System.Windows
Imports Common.ProcessThePPCommands.ProcessThePPCommands
Imports Common.PCDWrapper


Namespace ProcessINSFile
''' <summary>
''' command whicht contains a feature! _CM_VWFeatureInPCD
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class ChangeManager_FeatCmd
    Inherits Common.ProcessThePPCommands.ProcessThePPCommands.PCDCommandClass


    Implements IEquatable(Of ChangeManager_FeatCmd)
    Implements IChangeManagerCommand
    ''' <summary>
    ''' Marked NonSerialized, so after deserialization this reference is Nothing until it is set
    ''' again through CM_VWFeatureInPCD; ReadNominals needs it to reach the CSV feature.
    ''' </summary>
    <NonSerialized()> _
    Protected _CM_VWFeatureInPCD As ChangeManager_VWFeatureInPCD
    ''' <summary>
    ''' Set from the collection passed to the full constructor; in this class it is only stored and
    ''' exposed through CM_FeatCmds.
    ''' </summary>
    Protected _CM_FeatCmds As ChangeManager_FeatCmds
    ''' <summary>
    ''' Created lazily by ReadNominals when the first hit command is met; it stays Nothing for
    ''' features without hits, and RestoreNominals checks for that before restoring hits.
    ''' </summary>
    Protected _CM_Hits As ChangeManager_Hits


    ''' <summary>
    ''' Leaves every reference Nothing; PCDCmd and CM_VWFeatureInPCD must be assigned before
    ''' ReadNominals or RestoreNominals, or those methods throw, show a message and return False.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Add a new VWFeature to the current PCD
    ''' </summary>
    ''' <param name="ListOfPCDCommands">Output IPPROOTASCII.ListOfPCDCommands</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal ListOfPCDCommands As PCDCommandClass, ByRef _ChangeManager_VWFeatureInPCD As ChangeManager_VWFeatureInPCD, ByRef _ChangeManager_FeatCmds As ChangeManager_FeatCmds)
        Try

            'init the CM_VWFeatureInPCD
            Me._CM_VWFeatureInPCD = _ChangeManager_VWFeatureInPCD
            Me._CM_FeatCmds = _ChangeManager_FeatCmds

            ' Stays UNKNOWN until ReadNominals classifies the commands; RestoreNominals called
            ' before that only reaches its Case Else message.
            MyBase._CommandType = ENUM_VWCMD_TYPE.UNKNOWN

            'ok, copy the items into the current list:
            For Each cmd As PCDLRN.Command In ListOfPCDCommands
                Me.Add(cmd)
                ' After the loop PCDCmd is the first command of the list, so the insertion point,
                ' the nominal list and the GetData calls all refer to it; an empty list leaves
                ' PCDCmd Nothing.
                Me._PCDCmd = Me.Item(0)
            Next

        Catch ex As Exception
            ' Errors are only shown, not rethrown, so the caller may receive an object that is
            ' only partly filled.
            MessageBox.Show(ex.Message, "ChangeManager_FeatCmd  - Sub New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' pointer to CM_VWFEature
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CM_VWFeatureInPCD() As ChangeManager_VWFeatureInPCD Implements IChangeManagerCommand.CM_VWFeatureInPCD
        Get
            Return _CM_VWFeatureInPCD
        End Get
        Set(ByVal value As ChangeManager_VWFeatureInPCD)
            _CM_VWFeatureInPCD = value
        End Set
    End Property

    Public Property CM_FeatCmds() As ChangeManager_FeatCmds
        Get
            Return _CM_FeatCmds
        End Get
        Set(ByVal value As ChangeManager_FeatCmds)
            _CM_FeatCmds = value
        End Set
    End Property

    Public Property CM_Hits() As ChangeManager_Hits
        Get
            Return _CM_Hits
        End Get
        Set(ByVal value As ChangeManager_Hits)
            _CM_Hits = value
        End Set
    End Property


    ''' <summary>
    ''' The live COM command is not serialized; after deserialization it is Nothing, and Equals,
    ''' ReadNominals and RestoreNominals fail until it is set again.
    ''' </summary>
    <NonSerialized(), DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Protected _PCDCmd As PCDLRN.Command
    ''' <summary>
    ''' the PCD Command, which is improted from previews IVPS/PCD
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PCDCmd() As PCDLRN.Command
        Get
            Return Me._PCDCmd
        End Get
        Set(ByVal value As PCDLRN.Command)
            Me._PCDCmd = value
        End Set
    End Property

    ''' <summary>
    ''' Theo / Ziel - Koordinate
    ''' </summary>
    ''' <remarks></remarks>
    Protected _TheoCenter As PointData
    ''' <summary>
    ''' Filled by ReadNominals from the FNOM data of PCDCmd and written back by RestoreNominals for
    ''' DCC, known and constructed datum features.
    ''' </summary>
    Public Property TheoCenter() As PointData
        Get
            Return _TheoCenter
        End Get
        Set(ByVal value As PointData)
            _TheoCenter = value
        End Set
    End Property

    ''' <summary>
    ''' for known features: TheoVector
    ''' </summary>
    ''' <remarks></remarks>
    Protected _TheoVector As PointData
    ''' <summary>
    ''' Filled by ReadNominals from the HNOM data of PCDCmd; RestoreNominals writes it to HNOM and
    ''' also to the Y and Z nominal direction fields.
    ''' </summary>
    Public Property TheoVector() As PointData
        Get
            Return _TheoVector
        End Get
        Set(ByVal value As PointData)
            _TheoVector = value
        End Set
    End Property

    ''' <summary>
    ''' for known features: AngleVector; normaly the first data dataset and point in a nominal list.
    ''' </summary>
    ''' <remarks></remarks>
    Protected _AngleVector As PointData
    ''' <summary>
    ''' Read only for sphere and circle commands, and written back by RestoreNominals whenever it is
    ''' not Nothing.
    ''' </summary>
    Public Property AngleVector() As PointData
        Get
            Return _AngleVector
        End Get
        Set(ByVal value As PointData)
            _AngleVector = value
        End Set
    End Property

    ''' <summary>
    ''' for known features: SlotVector; normaly the second data dataset and point in a nominal list.
    ''' </summary>
    ''' <remarks></remarks>
    Protected _SlotVector As PointData
    ''' <summary>
    ''' Read by ReadNominals only for slot and box slot commands.
    ''' </summary>
    Public Property SlotVector() As PointData
        Get
            Return _SlotVector
        End Get
        Set(ByVal value As PointData)
            _SlotVector = value
        End Set
    End Property


    'new size / new angle on the x/y-axes (new center coordinate use x/y/z-axes values, new vector use i,j,k-axes values)
    Protected _NewNominalCenter As PointData
    ''' <summary>
    ''' Built in ReadNominals from the CSV feature's X, Y and Z; RestoreNominals writes it to
    ''' distance fields and to constructed features whose name passes VerifyIf.IsFeatureWithVWName.
    ''' </summary>
    Public Property NewNominalCenter() As PointData
        Get
            Return _NewNominalCenter
        End Get
        Set(ByVal value As PointData)
            _NewNominalCenter = value
        End Set
    End Property

    'new size / new angle on the x/y-axes (new center coordinate use x/y/z-axes values, new vector use i,j,k-axes values)
    Protected _NewNominalVector As PointData
    ''' <summary>
    ''' Built in ReadNominals from the CSV feature's I, J and K and applied by RestoreNominals in
    ''' the same cases as NewNominalCenter.
    ''' </summary>
    Public Property NewNominalVector() As PointData
        Get
            Return _NewNominalVector
        End Get
        Set(ByVal value As PointData)
            _NewNominalVector = value
        End Set
    End Property

    ''' <summary>
    ''' Maps a command to the class's own type enum. Distance is tested first, by OB type; otherwise
    ''' the Is flags are checked in a fixed order, so a command that reports several flags, for
    ''' example both IsDCCFeature and IsFeature, gets the first match (DCC_FEATURE). Commands
    ''' without any flag fall back to their OB type.
    ''' </summary>
    Private Function GetFeatureType(ByVal cmd As PCDLRN.Command) As ENUM_VWCMD_TYPE
        Dim ret As ENUM_VWCMD_TYPE = ENUM_VWCMD_TYPE.UNKNOWN
        Try
            Dim retPCD As Common.ProcessThePPCommands.ProcessThePPCommands.PCDCommandClass.ENUM_VWCMD_TYPE = ENUM_VWCMD_TYPE.UNKNOWN
            Select Case cmd.Type
                Case OBTYPE.OB_DISTANCE
                    ret = ENUM_VWCMD_TYPE.DISTANCE
                Case Else
                    If cmd.IsAlignment Then
                        retPCD = ENUM_VWCMD_TYPE.ALIGNMENT
                    ElseIf cmd.IsHit Then
                        retPCD = ENUM_VWCMD_TYPE.HIT
                    ElseIf cmd.IsConstructedFeature Then
                        retPCD = ENUM_VWCMD_TYPE.CONSTRUCTED_FEATURE
                    ElseIf cmd.IsDCCFeature Then
                        retPCD = ENUM_VWCMD_TYPE.DCC_FEATURE
                    ElseIf cmd.IsFeature Then
                        retPCD = ENUM_VWCMD_TYPE.KNOWN_FEATURE
                    Else
                        Select Case cmd.Type
                            Case OBTYPE.OB_CONSTRUCTED_DATUM
                                retPCD = ENUM_VWCMD_TYPE.CONSTRUCTED_DATUM
                            Case OBTYPE.OB_VARIABLE
                                retPCD = ENUM_VWCMD_TYPE.VARIABLE
                            Case Else
                                ' For an unsupported type the user is asked; Cancel returns early
                                ' and OK falls through to ret = retPCD, and both yield UNKNOWN, so
                                ' the answer only decides where the function leaves.
                                Dim strcmd As String = CType([Enum].Parse(GetType(OBTYPE), cmd.Type), OBTYPE).ToString()
                                Dim res As MessageBoxResult = MessageBox.Show("FeatureType not supported: " & strcmd, "ChangeManager_FeatCmd - New()", MessageBoxButton.OKCancel, MessageBoxImage.Exclamation)
                                If res = MessageBoxResult.Cancel Then Return ret
                        End Select
                    End If
                    ret = retPCD
            End Select
        Catch ex As Exception
            ' An exception here leaves ret at UNKNOWN, because ret is only set after the checks
            ' complete.
            MessageBox.Show(ex.Message, "ChangeManager_FeatCmd - GetFeatureType()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Read the Nominal List of the feature.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function ReadNominals() As Boolean Implements IChangeManagerCommand.ReadNominals
        Dim ret As Boolean = False
        Dim strListID As String
        Dim ind As Integer

        Try


            ' Without a command no nominal list can be chosen; the throw lands in the catch below,
            ' and the method returns False.
            If PCDCmd Is Nothing Then Throw New Exception("PCDCmd Is Nothing")

            'select alignment and set insert point
            Dim cmdi As PCDLRN.Commands = PCDCmd.Parent
            ' The insertion point is moved after PCDCmd so that CurrentAlignment reports the
            ' alignment active at that command; its ID names the nominal list used by every
            ' GetData call below.
            cmdi.InsertionPointAfter(PCDCmd)

            'choose the nominal list
            strListID = cmdi.CurrentAlignment.ID

            ' The new nominals come from the CSV feature; here they are only stored, and
            ' RestoreNominals applies them later.
            Dim CSVFeature As ClsCSVFeature = CM_VWFeatureInPCD.VWFeature.CSVFeature

            ' Point and Vektor3 are used only to turn the CSV coordinates into PointData through
            ' ToPCDPointData.
            Dim temptoleranceFscPoint As New Common.Math.WAI.Point(CSVFeature.X, CSVFeature.Y, CSVFeature.Z)
            Dim temptoleranceFscVector As New Common.Math.WAI.Vektor3(CSVFeature.I, CSVFeature.J, CSVFeature.K)


            NewNominalCenter = temptoleranceFscPoint.ToPCDPointData
            NewNominalVector = temptoleranceFscVector.ToPCDPointData

            ' Each command of the group is classified separately; CommandType keeps the type of
            ' the last feature, distance or constructed command met, while hits are added to
            ' CM_Hits.
            For Each pcdCmd As PCDLRN.Command In Me

                ind = Me.IndexOf(pcdCmd)
                Dim verCommandType As Common.ProcessThePPCommands.ProcessThePPCommands.PCDCommandClass.ENUM_VWCMD_TYPE = GetFeatureType(pcdCmd)

                Select Case verCommandType
                    Case ENUM_VWCMD_TYPE.DCC_FEATURE, ENUM_VWCMD_TYPE.KNOWN_FEATURE, ENUM_VWCMD_TYPE.CONSTRUCTED_DATUM
                        Dim PccTheoCenter As New Common.PCDWrapper.ClsPCDPointDataWrapper
                        Dim PccTheoVector As New Common.PCDWrapper.ClsPCDPointDataWrapper

                        ' Center and vector are read from PCDCmd, the first command of the group,
                        ' out of the AUX_1 dataset in design coordinates.
                        PCDCmd.FeatureCommand.GetData(PccTheoCenter, PCDLRN.FDATA_TYPES.FNOM, PCDLRN.FDATA_DATASET.FDATA_AUX_1, PCDLRN.FDATA_COORDSYS.CSYS_DESIGN, strListID)
                        PCDCmd.FeatureCommand.GetData(PccTheoVector, PCDLRN.FDATA_TYPES.HNOM, PCDLRN.FDATA_DATASET.FDATA_AUX_1, PCDLRN.FDATA_COORDSYS.CSYS_DESIGN, strListID)

                        TheoCenter = PccTheoCenter
                        TheoVector = PccTheoVector
                        MyBase.CommandType = verCommandType
                        PccTheoCenter.FinalReleasePointDataComObject()
                        PccTheoVector.FinalReleasePointDataComObject()

                    Case ENUM_VWCMD_TYPE.DISTANCE
                        MyBase.CommandType = verCommandType
                    Case ENUM_VWCMD_TYPE.CONSTRUCTED_FEATURE
                        MyBase.CommandType = verCommandType
                    Case ENUM_VWCMD_TYPE.HIT
                        ' Each hit gets its own ChangeManager_Hit, which reads its nominals at
                        ' once so that RestoreNominals can later restore it through CM_Hits.
                        If CM_Hits Is Nothing Then
                            CM_Hits = New ChangeManager_Hits(CM_VWFeatureInPCD)
                        End If
                        Dim Cmd As ChangeManager_Hit
                        Cmd = New ChangeManager_Hit(CM_Hits, pcdCmd)
                        Cmd.ReadNominals()
                        CM_Hits.Add(Cmd)
                    ' Variables need no nominals and are skipped without a message.
                    Case ENUM_VWCMD_TYPE.VARIABLE
                    Case Else
                        ' Other types, such as alignments or UNKNOWN, only produce an information
                        ' message; the loop continues with the next command.
                        MessageBox.Show("Not supported yet:" & CType([Enum].Parse(GetType(ENUM_VWCMD_TYPE), verCommandType), ENUM_VWCMD_TYPE).ToString(), "ChangeManager_FeatCmd - ReadNominals()", MessageBoxButton.OK, MessageBoxImage.Information)
                End Select

                ' Independent of the classification above, slot and sphere or circle commands read
                ' one extra vector, each into a new PCDLRN.PointData created through COM.
                Select Case pcdCmd.Type
                    Case OBTYPE.OB_SLOT, OBTYPE.OB_BOXSLOT
                        SlotVector = CType(CreateObject("PCDLRN.PointData"), PointData)
                        PCDCmd.FeatureCommand.GetData(SlotVector, PCDLRN.FDATA_TYPES.FUNITVEC, PCDLRN.FDATA_DATASET.FDATA_AUX_1, PCDLRN.FDATA_COORDSYS.CSYS_DESIGN, strListID)
                    Case OBTYPE.OB_SPHERE, OBTYPE.OB_CIRCLE
                        AngleVector = CType(CreateObject("PCDLRN.PointData"), PointData)
                        PCDCmd.FeatureCommand.GetData(AngleVector, PCDLRN.FDATA_TYPES.LAU_ANGLE_NOM_DIR, PCDLRN.FDATA_DATASET.FDATA_AUX_1, PCDLRN.FDATA_COORDSYS.CSYS_DESIGN, strListID)

                End Select
            Next
            ' True only when every command was handled without an exception.
            ret = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ChangeManager_FeatCmd - ReadNominals()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Restore the nominals by the back up
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function RestoreNominals() As Boolean Implements IChangeManagerCommand.RestoreNominals
        Dim ret As Boolean = False
        Try

            If PCDCmd Is Nothing Then Throw New Exception("PCDCmd Is Nothing")


            'select alignment and set insert point
            Dim cmd As PCDLRN.Command = PCDCmd
            Dim cmdi As PCDLRN.Commands = cmd.Parent
            cmdi.InsertionPointAfter(cmd)
            'choose the nominal list
            Dim strListID As String
            ' The nominal list is chosen by the same rule as in ReadNominals: the alignment active
            ' at PCDCmd.
            strListID = cmdi.CurrentAlignment.ID

            'select alignment and set insert point
            cmdi.InsertionPointAfter(PCDCmd)

            ' The branch follows the CommandType stored by ReadNominals, so the values written
            ' depend on which command types were met there.
            Select Case CommandType
                Case ENUM_VWCMD_TYPE.DCC_FEATURE, ENUM_VWCMD_TYPE.KNOWN_FEATURE, ENUM_VWCMD_TYPE.CONSTRUCTED_DATUM
                    ' The saved theoretical values are written into the ACT dataset of the nominal
                    ' list; TheoVector also fills the Y and Z nominal direction fields.
                    cmd.FeatureCommand.PutData(TheoCenter, FDATA_TYPES.FNOM, FDATA_DATASET.FDATA_ACT, PCDLRN.FDATA_COORDSYS.CSYS_DESIGN, strListID)
                    cmd.FeatureCommand.PutData(TheoVector, FDATA_TYPES.HNOM, FDATA_DATASET.FDATA_ACT, PCDLRN.FDATA_COORDSYS.CSYS_DESIGN, strListID)
                    cmd.FeatureCommand.PutData(TheoVector, FDATA_TYPES.LAU_NOM_DIR_Y, FDATA_DATASET.FDATA_ACT, PCDLRN.FDATA_COORDSYS.CSYS_DESIGN, strListID)
                    cmd.FeatureCommand.PutData(TheoVector, FDATA_TYPES.LAU_NOM_DIR_Z, FDATA_DATASET.FDATA_ACT, PCDLRN.FDATA_COORDSYS.CSYS_DESIGN, strListID)
                Case ENUM_VWCMD_TYPE.DISTANCE
                    ' For distances the new nominals are written as text into the plain, nominal,
                    ' and in and out fields at index 0; if NewNominalCenter or NewNominalVector is
                    ' Nothing, the access throws and the method returns False.
                    cmd.PutText(NewNominalCenter.X.ToString, ENUM_FIELD_TYPES.FIELD_X, 0)
                    cmd.PutText(NewNominalCenter.Y.ToString, ENUM_FIELD_TYPES.FIELD_Y, 0)
                    cmd.PutText(NewNominalCenter.Z.ToString, ENUM_FIELD_TYPES.FIELD_Z, 0)
                    cmd.PutText(NewNominalVector.I.ToString, ENUM_FIELD_TYPES.FIELD_I, 0)
                    cmd.PutText(NewNominalVector.J.ToString, ENUM_FIELD_TYPES.FIELD_J, 0)
                    cmd.PutText(NewNominalVector.K.ToString, ENUM_FIELD_TYPES.FIELD_K, 0)

                    cmd.PutText(NewNominalCenter.X.ToString, ENUM_FIELD_TYPES.FIELD_NOMINAL_X_AXIS, 0)
                    cmd.PutText(NewNominalCenter.Y.ToString, ENUM_FIELD_TYPES.FIELD_NOMINAL_Y_AXIS, 0)
                    cmd.PutText(NewNominalCenter.Z.ToString, ENUM_FIELD_TYPES.FIELD_NOMINAL_Z_AXIS, 0)
                    cmd.PutText(NewNominalCenter.X.ToString, ENUM_FIELD_TYPES.FIELD_INXI, 0)
                    cmd.PutText(NewNominalCenter.Y.ToString, ENUM_FIELD_TYPES.FIELD_INYI, 0)
                    cmd.PutText(NewNominalCenter.Z.ToString, ENUM_FIELD_TYPES.FIELD_INZI, 0)
                    cmd.PutText(NewNominalVector.I.ToString, ENUM_FIELD_TYPES.FIELD_NOMINAL_I_AXIS, 0)
                    cmd.PutText(NewNominalVector.J.ToString, ENUM_FIELD_TYPES.FIELD_NOMINAL_J_AXIS, 0)
                    cmd.PutText(NewNominalVector.K.ToString, ENUM_FIELD_TYPES.FIELD_NOMINAL_K_AXIS, 0)

                    cmd.PutText(NewNominalCenter.X.ToString, ENUM_FIELD_TYPES.FIELD_OUTXI, 0)
                    cmd.PutText(NewNominalCenter.Y.ToString, ENUM_FIELD_TYPES.FIELD_OUTYI, 0)
                    cmd.PutText(NewNominalCenter.Z.ToString, ENUM_FIELD_TYPES.FIELD_OUTZI, 0)
                Case ENUM_VWCMD_TYPE.CONSTRUCTED_FEATURE


                    ' Only features carrying a MELLETOR name get the new nominals; the others are
                    ' just evaluated again.
                    If VerifyIf.IsFeatureWithVWName(cmd) Then
                        ' The new center and vector are put into the ACT dataset of the nominal
                        ' list before the evaluation below.
                        cmd.FeatureCommand.PutData(NewNominalCenter, FDATA_TYPES.FNOM, FDATA_DATASET.FDATA_ACT, PCDLRN.FDATA_COORDSYS.CSYS_DESIGN, strListID)
                        cmd.FeatureCommand.PutData(NewNominalVector, FDATA_TYPES.HNOM, FDATA_DATASET.FDATA_ACT, PCDLRN.FDATA_COORDSYS.CSYS_DESIGN, strListID)


                        Select Case cmd.Type
                            Case Else

                                ' The control plane toggle is set to 1 for the evaluation and to 2
                                ' afterwards; the design vector and point in AUX_1 then receive
                                ' the same new nominals.
                                cmd.SetToggleString(1, ENUM_FIELD_TYPES.FIELD_CONTROL_PLANE, 0)
                                PCDCmd.FeatureCommand.Evaluate()
                                cmd.SetToggleString(2, ENUM_FIELD_TYPES.FIELD_CONTROL_PLANE, 0)
                        End Select

                        cmd.FeatureCommand.PutVector(FVECTOR_TYPES.FDESIGN_VECTOR, FDATA_DATASET.FDATA_AUX_1, NewNominalVector.I, NewNominalVector.J, NewNominalVector.K)
                        cmd.FeatureCommand.PutPoint(FPOINT_TYPES.FDESIGN_POINT, FDATA_DATASET.FDATA_AUX_1, NewNominalCenter.X, NewNominalCenter.Y, NewNominalCenter.Z)
                    Else

                    PCDCmd.FeatureCommand.Evaluate()
                    End If

                    ' The redraw runs for both branches, so either the changed feature or the
                    ' re-evaluated one is shown.
                    PCDCmd.ReDraw()
                ' Hits are not written here; they are restored through CM_Hits further down.
                Case ENUM_VWCMD_TYPE.HIT
                Case ENUM_VWCMD_TYPE.VARIABLE
                Case Else
                    ' Unsupported types only show a message; the code after the Select still runs,
                    ' so the angle vector and hits are restored and True is returned when nothing
                    ' throws.
                    MessageBox.Show("Not supported: " & CommandType.ToString, "ChangeManager_FeatCmd - RestoreNominals()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Select

            ' Set only when ReadNominals met a sphere or circle command.
            If AngleVector IsNot Nothing Then
                cmd.FeatureCommand.PutData(AngleVector, FDATA_TYPES.LAU_ANGLE_NOM_DIR, FDATA_DATASET.FDATA_ACT, PCDLRN.FDATA_COORDSYS.CSYS_DESIGN, strListID)
            End If


            If cmd IsNot Nothing Then
                cmd.ReDraw()
            End If

            ' Each hit collected by ReadNominals restores its own nominals; their return values
            ' are not checked.
            If CM_Hits IsNot Nothing Then
                For Each ChangeManagerCommand As ChangeManager_Hit In CM_Hits
                    ChangeManagerCommand.RestoreNominals()
                Next
            End If


            PCDCmd.ReDraw()
            ret = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ChangeManager_FeatCmd - RestoreNominals()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return ret
    End Function


    ''' <summary>
    ''' Nothing and objects of other types are unequal; everything else goes to the typed overload.
    ''' </summary>
    Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim ret As Boolean = False
        Try
            If obj Is Nothing Then
                Return False
            End If
            Dim other As ChangeManager_FeatCmd = TryCast(obj, ChangeManager_FeatCmd)
            If other Is Nothing Then
                Return False
            Else
                ret = Me.Equals(other)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ChangeManager_AlignCmd - Equals()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return ret
    End Function

 
    ''' <summary>
    ''' Two instances are equal when their PCDCmd IDs match; if either PCDCmd is Nothing, the ID
    ''' access throws, a message is shown and False is returned.
    ''' </summary>
    Public Overloads Function Equals(ByVal other As ChangeManager_FeatCmd) As Boolean Implements IEquatable(Of ChangeManager_FeatCmd).Equals
        Dim ret As Boolean = False
        Try
            If other Is Nothing Then
                ret = False
            Else
                ret = Me.PCDCmd.ID.Equals(other.PCDCmd.ID)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ChangeManager_AlignCmd - Equals()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return ret
    End Function


End Class
End Namespace
