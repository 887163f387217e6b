' Holds small data classes and groupings of PC-DMIS alignment commands used by a change manager
' that edits a part program's command list. TBolt and Zylinder are plain serializable dimension
' holders, and TBolt starts from fixed sizes. The alignment classes take one group of PCDLRN
' commands, copy it into their own item list and pick out the offset and end-alignment commands by
' command type. The rotate-offset variant also registers itself in the manager's feature and
' alignment lists, right after the alignment that is active before its start command. The
' collection classes find members by alignment ID or by axis, and live PCDLRN objects are marked
' NonSerialized, so serialization keeps only the fields without that mark.
Imports System.Drawing
Imports System.Windows
Imports System.Windows.Media.Media3D

Imports System.Xml.Serialization


Namespace ProcessINSFile
''' <summary>
''' 
''' </summary>
''' <remarks>
''' </remarks>
<Serializable()> Public Class TBolt
  Implements ICloneable

  Protected _D As Double
  Protected _DA As Double
  Protected _H As Double
  Protected _T As Double

  ''' <summary>
  ''' Starts every bolt at D 15, DA 8.5, H 18 and T 11.5, and these values stay until a property
  ''' setter replaces them.
  ''' </summary>
  Public Sub New()
    Try
      _DA = 8.5
      _D = 15
      _H = 18
      _T = 11.5

    Catch ex As Exception
      MessageBox.Show(ex.Message, "TBolt - Sub New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)

    End Try
  End Sub

  Public Property D As Double
    Get
      Return _D
    End Get
    Set(ByVal value As Double)
      _D = value
    End Set
  End Property

  Public Property DA As Double
    Get
      Return _DA
    End Get
    Set(ByVal value As Double)
      _DA = value
    End Set
  End Property

  Public Property H As Double
    Get
      Return _H
    End Get
    Set(ByVal value As Double)
      _H = value
    End Set
  End Property

  Public Property T As Double
    Get
      Return _T
    End Get
    Set(ByVal value As Double)
      _T = value
    End Set
  End Property

  ''' <summary>
  ''' MemberwiseClone copies the four Double fields by value, so the clone can be changed without
  ''' affecting the source bolt.
  ''' </summary>
  Public Function Clone() As Object Implements System.ICloneable.Clone

    Return MemberwiseClone()
  End Function
End Class
''' <summary>
''' 
''' </summary>
''' <remarks>
''' </remarks>
<Serializable()> Public Class Zylinder

  ''' <summary>
  ''' Zylinder sets no defaults, so a new instance has D and H at 0 and IsMeasureBasePlane False.
  ''' </summary>
  Protected _D As Double
  Protected _H As Double
  Protected _IsMeasureBasePlane As Boolean

  Public Property D As Double
    Get
      Return _D
    End Get
    Set(ByVal value As Double)
      _D = value
    End Set
  End Property

  Public Property H As Double
    Get
      Return _H
    End Get
    Set(ByVal value As Double)
      _H = value
    End Set
  End Property

  Public Property IsMeasureBasePlane As Boolean
    Get
      Return _IsMeasureBasePlane
    End Get
    Set(ByVal value As Boolean)
      _IsMeasureBasePlane = value
    End Set
  End Property
End Class

''' <summary>
''' 
''' </summary>
''' <remarks>
''' </remarks>
<Serializable()> Public Class ChangeManager_AlignmentCommand

  ''' <summary>
  ''' Starts as a new instance rather than Nothing, so ListTransAlignments can be read before
  ''' anything is assigned to it.
  ''' </summary>
  <NonSerialized()> Protected _ListTransAlignments As New Common.ProcessThePPCommands.ProcessThePPCommands.PCDCommandClass
  <NonSerialized()> Private _Uid As Common.PCDWrapper.ClsUID
  'A new field, _Cmds for new PCDCommand class from Offline programing
  <NonSerialized()> Private _Cmds As PCDLRN.Commands
  ''' <summary>
  ''' Unlike the raw PCDLRN commands below, the wrapper fields carry no NonSerialized mark, so they
  ''' are the alignment fields that take part in serialization.
  ''' </summary>
  Private _WSTART_ALIGN As Common.PCDWrapper.ClsAlignCmndWrapper
  Private _WTRANSOFF_ALIGN_X As Common.PCDWrapper.ClsAlignCmndWrapper
  Private _WTRANSOFF_ALIGN_Y As Common.PCDWrapper.ClsAlignCmndWrapper
  Private _WTRANSOFF_ALIGN_Z As Common.PCDWrapper.ClsAlignCmndWrapper
  Private _WEND_ALIGN As Common.PCDWrapper.ClsAlignCmndWrapper


  <NonSerialized()> Protected _START_ALIGN As PCDLRN.AlignCmnd
  <NonSerialized()> Protected _TRANSOFF_ALIGN_X As PCDLRN.AlignCmnd
  <NonSerialized()> Protected _TRANSOFF_ALIGN_Y As PCDLRN.AlignCmnd
  <NonSerialized()> Protected _TRANSOFF_ALIGN_Z As PCDLRN.AlignCmnd
  <NonSerialized()> Protected _END_ALIGN As PCDLRN.AlignCmnd
  <NonSerialized()> Protected _READ_POINT As PCDLRN.Command


  '---------------------------------------------------------

  Public Sub New(ByVal _Cmds As PCDLRN.Commands)

    ' The parameter shadows the field of the same name, so this assigns through the Cmds property.
    ' Cmds must be in place before any alignment setter runs, because each setter builds its
    ' wrapper from it.
    Cmds = _Cmds

  End Sub


  Public Property ListTransAlignments As Common.ProcessThePPCommands.ProcessThePPCommands.PCDCommandClass
    Get
      Return _ListTransAlignments
    End Get
    Set(ByVal value As Common.ProcessThePPCommands.ProcessThePPCommands.PCDCommandClass)
      _ListTransAlignments = value
    End Set
  End Property

  Public Property Uid() As Common.PCDWrapper.ClsUID
    Get
      Return _Uid
    End Get
    Set(ByVal value As Common.PCDWrapper.ClsUID)
      _Uid = value
    End Set
  End Property


  Public Property Cmds() As PCDLRN.Commands
    Get
      Return _Cmds
    End Get
    Set(ByVal value As PCDLRN.Commands)
      _Cmds = value
    End Set
  End Property

  Public Property WSTART_ALIGN As Common.PCDWrapper.ClsAlignCmndWrapper
    Get
      Return _WSTART_ALIGN
    End Get
    Set(ByVal value As Common.PCDWrapper.ClsAlignCmndWrapper)
      _WSTART_ALIGN = value
    End Set
  End Property

  Public Property WTRANSOFF_ALIGN_X As Common.PCDWrapper.ClsAlignCmndWrapper
    Get
      Return _WTRANSOFF_ALIGN_X
    End Get
    Set(ByVal value As Common.PCDWrapper.ClsAlignCmndWrapper)
      _WTRANSOFF_ALIGN_X = value
    End Set
  End Property

  Public Property WTRANSOFF_ALIGN_Y As Common.PCDWrapper.ClsAlignCmndWrapper
    Get
      Return _WTRANSOFF_ALIGN_Y
    End Get
    Set(ByVal value As Common.PCDWrapper.ClsAlignCmndWrapper)
      _WTRANSOFF_ALIGN_Y = value
    End Set
  End Property

  Public Property WTRANSOFF_ALIGN_Z As Common.PCDWrapper.ClsAlignCmndWrapper
    Get
      Return _WTRANSOFF_ALIGN_Z
    End Get
    Set(ByVal value As Common.PCDWrapper.ClsAlignCmndWrapper)
      _WTRANSOFF_ALIGN_Z = value
    End Set
  End Property

  Public Property WEND_ALIGN As Common.PCDWrapper.ClsAlignCmndWrapper
    Get
      Return _WEND_ALIGN
    End Get
    Set(ByVal value As Common.PCDWrapper.ClsAlignCmndWrapper)
      _WEND_ALIGN = value
    End Set
  End Property

  '--------------------------------------------------------

  Public Property START_ALIGN As PCDLRN.AlignCmnd
    Get
      Return _START_ALIGN
    End Get
    Set(ByVal value As PCDLRN.AlignCmnd)
      ' Setting a raw alignment command also builds a new wrapper from the current Cmds, which
      ' keeps START_ALIGN and WSTART_ALIGN paired. The X, Y, Z offset setters and the end setter
      ' follow the same pattern.
      WSTART_ALIGN = New Common.PCDWrapper.ClsAlignCmndWrapper(value, Cmds)
      _START_ALIGN = value
    End Set
  End Property

  Public Property TRANSOFF_ALIGN_X As PCDLRN.AlignCmnd
    Get
      Return _TRANSOFF_ALIGN_X
    End Get
    Set(ByVal value As PCDLRN.AlignCmnd)

      WTRANSOFF_ALIGN_X = New Common.PCDWrapper.ClsAlignCmndWrapper(value, Cmds)
      _TRANSOFF_ALIGN_X = value
    End Set
  End Property

  Public Property TRANSOFF_ALIGN_Y As PCDLRN.AlignCmnd
    Get
      Return _TRANSOFF_ALIGN_Y
    End Get
    Set(ByVal value As PCDLRN.AlignCmnd)

      WTRANSOFF_ALIGN_Y = New Common.PCDWrapper.ClsAlignCmndWrapper(value, Cmds)
      _TRANSOFF_ALIGN_Y = value
    End Set
  End Property

  Public Property TRANSOFF_ALIGN_Z As PCDLRN.AlignCmnd
    Get
      Return _TRANSOFF_ALIGN_Z
    End Get
    Set(ByVal value As PCDLRN.AlignCmnd)

      WTRANSOFF_ALIGN_Z = New Common.PCDWrapper.ClsAlignCmndWrapper(value, Cmds)
      _TRANSOFF_ALIGN_Z = value
    End Set
  End Property

  Public Property END_ALIGN As PCDLRN.AlignCmnd
    Get
      Return _END_ALIGN
    End Get
    Set(ByVal value As PCDLRN.AlignCmnd)

      WEND_ALIGN = New Common.PCDWrapper.ClsAlignCmndWrapper(value, Cmds)
      _END_ALIGN = value
    End Set
  End Property

  Public Property READ_POINT As PCDLRN.Command
    Get
      Return _READ_POINT
    End Get
    Set(ByVal value As PCDLRN.Command)
      ' READ_POINT is stored as given, and no wrapper is built for it.
      _READ_POINT = value
    End Set
  End Property

End Class


''' <summary>
''' 
''' </summary>
''' <remarks>
''' </remarks>
<Serializable()> Public Class ChangeManager_RotateOffset_AlignCmd
  Inherits ChangeManager_AlignCmd


  Public Sub New()
  End Sub
  ''' <summary>
  ''' Takes one group of PCDLRN commands that forms a rotate-offset alignment and links it to the
  ''' manager whose shared lists it joins. The manager is passed ByRef but is never reassigned here.
  ''' </summary>
  Public Sub New(ByVal _OnePCDAlignmentCommand As Common.ProcessThePPCommands.ProcessThePPCommands.PCDCommandClass, ByRef _ChangeManager_VWFeatureInPCD As ChangeManager_VWFeatureInPCD)
    Try
      _PCDCommands = _OnePCDAlignmentCommand
      _CM_VWFeatureInPCD = _ChangeManager_VWFeatureInPCD
      ' The alignment, feature and program-command lists are read from the manager, and the
      ' inserts below go into these lists.
      _CM_AlignCmds = CM_VWFeatureInPCD.CM_AlignCmds
      _CM_VWFeatureCommands = CM_VWFeatureInPCD.CM_VWFeatureCommands
      _CM_PPCmds = CM_VWFeatureInPCD.CM_PPCmds

      AlignmentType = ENUM_ALGN_TYPE.IS_ONE_ROTOFFSET

      ' Every command in the group becomes an item. eAlignObj has an empty case, so start commands
      ' are added but not captured here, while rotate-offset and end-align commands are kept in
      ' their own fields. If the group has several commands of one type, the last one is kept.
      For Each pCommand As PCDLRN.Command In _OnePCDAlignmentCommand
        Me.Items.Add(pCommand)

        Select Case pCommand.Type
          Case PCDLRN.OBTYPE.eAlignObj
          Case PCDLRN.OBTYPE.eRotOffsetObj
              _ROTATEOFF_ALIGN = pCommand

          Case PCDLRN.OBTYPE.eEndAlignObj
            _END_ALIGN = pCommand
        End Select
      Next

      Dim pInsertPoint As Integer

      Dim pInsertPointPCDAlignCmnd As PCDLRN.Command
      Dim pCommands As PCDLRN.Commands = START_ALIGN.Parent

      ' The position of START_ALIGN in the program-command list, minus one, gives the command just
      ' before it. For example, with START_ALIGN at index 7, item 6 becomes the anchor and the
      ' insertion point is placed after it.
      pInsertPoint = CM_PPCmds.IndexOf(START_ALIGN)

      pInsertPointPCDAlignCmnd = CM_PPCmds.Item(pInsertPoint - 1)

      pCommands.InsertionPointAfter(pInsertPointPCDAlignCmnd)

      ' The ID is read after the insertion point is moved, so it belongs to the alignment current
      ' at that position. That ID is then looked up in the two manager lists.
      Dim pAlignmentID As String = pCommands.CurrentAlignment.ID

      Dim _tmpPCDCommands As Common.ProcessThePPCommands.ProcessThePPCommands.PCDCommandClass

      _tmpPCDCommands = CM_VWFeatureCommands.FindAlgnCmdByID(pAlignmentID)
      ' When a matching alignment is found, this object goes directly after it: a match at index 3
      ' means an insert at index 4. When no match is found, the feature list is left unchanged.
      If _tmpPCDCommands IsNot Nothing Then

        Dim pIndexOfNewCM_VWFeaturePCDCmd As Integer

        pIndexOfNewCM_VWFeaturePCDCmd = CM_VWFeatureCommands.IndexOf(_tmpPCDCommands)

        CM_VWFeatureCommands.Insert(pIndexOfNewCM_VWFeaturePCDCmd + 1, Me)
      End If

      _tmpPCDCommands = CM_AlignCmds.FindByAlignmentID(pAlignmentID)
      ' The alignment list uses the same placement rule but is checked separately, so this object
      ' can end up in one list, in both or in neither.
      If _tmpPCDCommands IsNot Nothing Then

        Dim pIndexOfNewCM_VWFeaturePCDCmd As Integer

        pIndexOfNewCM_VWFeaturePCDCmd = CM_AlignCmds.IndexOf(_tmpPCDCommands)

        CM_AlignCmds.Insert(pIndexOfNewCM_VWFeaturePCDCmd + 1, Me)
      End If


      ' The first two reference fields of the start alignment become FirstRefID and SecondRefID.
      FirstRefID = START_ALIGN.GetText(PCDLRN.ENUM_FIELD_TYPES.ALGN_FIELD_REF, 1)
      SecondRefID = START_ALIGN.GetText(PCDLRN.ENUM_FIELD_TYPES.ALGN_FIELD_REF, 2)
    Catch ex As Exception
      ' Any failure above is only shown in a message box. The object is still created, possibly
      ' with only some of its fields set and without being inserted into the lists.
      MessageBox.Show(ex.Message, "ChangeManager_RotateOffset_AlignCmd - Sub New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
    End Try

  End Sub

  Public Property PCDCommands As Common.ProcessThePPCommands.ProcessThePPCommands.PCDCommandClass
    Get
      Return _PCDCommands
    End Get
    Set(ByVal value As Common.ProcessThePPCommands.ProcessThePPCommands.PCDCommandClass)

      _PCDCommands = value

    End Set
  End Property


  ''' <summary>
  ''' _PCDCommands holds the source group and is NonSerialized, so it is Nothing after
  ''' deserialization.
  ''' </summary>
  <NonSerialized()> Protected _PCDCommands As Common.ProcessThePPCommands.ProcessThePPCommands.PCDCommandClass

#Region "PowerPack_New_PCDCommand_Classes"


  <NonSerialized()> Private _ROTATEOFF_ALIGN As PCDLRN.Command
  Public Property ROTATEOFF_ALIGN As PCDLRN.Command
      Get
          Return _ROTATEOFF_ALIGN
      End Get
      Set(value As PCDLRN.Command)
          _ROTATEOFF_ALIGN = value
      End Set
  End Property

#End Region

End Class

''' <summary>
''' 
''' </summary>
''' <remarks>
''' </remarks>
<Serializable()> Public Class ChangeManager_RotateOffset_AlignCmds
  Inherits System.Collections.ObjectModel.Collection(Of ChangeManager_RotateOffset_AlignCmd)
  Implements IChangeManagerCommand

  <NonSerialized()> Protected _CM_VWFeatureInPCD As ChangeManager_VWFeatureInPCD


  Public Sub New(ByRef _ChangeManager_VWFeatureInPCD As ChangeManager_VWFeatureInPCD)

    Try

      _CM_VWFeatureInPCD = _ChangeManager_VWFeatureInPCD

    Catch ex As Exception
      MessageBox.Show(ex.Message, "ChangeManager_RotateOffset_AlignCmds  - Sub New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)

    End Try

  End Sub

  Public Property CM_VWFeatureInPCD As ChangeManager_VWFeatureInPCD Implements IChangeManagerCommand.CM_VWFeatureInPCD
    Get
      Return _CM_VWFeatureInPCD
    End Get
    Set(ByVal value As ChangeManager_VWFeatureInPCD)
      _CM_VWFeatureInPCD = value
    End Set
  End Property
  ''' <summary>A rotate-offset alignment group has no nominals: nothing is read or restored, the result is False.</summary>
  Public Function ReadNominals() As Boolean Implements IChangeManagerCommand.ReadNominals
      Return False
  End Function
  ''' <summary>
  ''' Also returns False without touching any command.
  ''' </summary>
  Public Function RestoreNominals() As Boolean Implements IChangeManagerCommand.RestoreNominals
      Return False
  End Function

  Public ReadOnly Property LastItem() As ChangeManager_RotateOffset_AlignCmd
    Get

      ' Count - 1 is the last index. On an empty collection it is -1, and the indexer throws
      ' ArgumentOutOfRangeException.
      Return Items(Count - 1)

    End Get
  End Property

  ''' <summary>
  ''' Only passes the call to the base, so Add and Insert behave as they do in Collection(Of T).
  ''' </summary>
  Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As ChangeManager_RotateOffset_AlignCmd)

    MyBase.InsertItem(index, item)

  End Sub
  ''' <summary>
  ''' This is a separate overload with an extra item argument, not an override. Remove and RemoveAt
  ''' call the inherited RemoveItem(index), and here the item argument is ignored.
  ''' </summary>
  Protected Overloads Sub RemoveItem(ByVal index As Integer, ByVal item As ChangeManager_RotateOffset_AlignCmd)

    MyBase.RemoveItem(index)

  End Sub

  ''' <summary>
  ''' Scans members in order and returns the first one whose START_ALIGN ID matches exactly, using
  ''' an ordinal, case-sensitive comparison. It returns Nothing if no member matches or if the scan
  ''' throws, for example on a member without START_ALIGN.
  ''' </summary>
  Public Function FindByAlignmentID(ByVal sAlignmentID As String) As ChangeManager_RotateOffset_AlignCmd
    Dim _ChangeManager_AlignmentCmd As ChangeManager_RotateOffset_AlignCmd = Nothing

    Try
      For Each _CM_AlignCmd As ChangeManager_AlignCmd In Me
        If String.Equals(sAlignmentID, _CM_AlignCmd.START_ALIGN.ID) = True Then
          _ChangeManager_AlignmentCmd = _CM_AlignCmd
          Exit For
        End If


      Next

    Catch ex As Exception
      MessageBox.Show(ex.Message, "ChangeManager_RotateOffset_AlignCmds - FindByAlignmentID()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
    End Try
    Return _ChangeManager_AlignmentCmd
  End Function

End Class
''' <summary>
''' 
''' </summary>
''' <remarks>
''' </remarks>
<Serializable()> Public Class ChangeManager_ThicknessAlignmentCommand

  ''' <summary>
  ''' Only holds a translation-offset alignment command, and nothing is read from that command here.
  ''' </summary>
  Public Sub New(ByVal TransOff_Align As PCDLRN.AlignCmnd)

    _TRANSOFF_ALIGN = TransOff_Align


  End Sub

  <NonSerialized()> Private _TRANSOFF_ALIGN As PCDLRN.AlignCmnd
  Public Property TRANSOFF_ALIGN As PCDLRN.AlignCmnd
      Get
          Return _TRANSOFF_ALIGN
      End Get
      Set(value As PCDLRN.AlignCmnd)
          _TRANSOFF_ALIGN = value
      End Set
  End Property

End Class

#Region "TransOffset Alignment for OX, OY, OZ"

''' <summary>
''' 
''' </summary>
''' <remarks>
''' </remarks>
<Serializable()> Public Class ChangeManager_TransOffset_AlignCmd
  Inherits ChangeManager_AlignCmd


  Public Sub New()
  End Sub

  ''' <summary>
  ''' Copies the group's commands into Items and keeps the translation-offset and end-align
  ''' commands. Unlike the rotate-offset variant, it does not store the manager argument and joins
  ''' no manager list.
  ''' </summary>
  Public Sub New(ByVal _OnePCDAlignmentCommand As Common.ProcessThePPCommands.ProcessThePPCommands.PCDCommandClass, ByRef _ChangeManager_VWFeatureInPCD As ChangeManager_VWFeatureInPCD)

    Try

      For Each pCommand As PCDLRN.Command In _OnePCDAlignmentCommand
        Me.Items.Add(pCommand)

        Select Case pCommand.Type
          Case PCDLRN.OBTYPE.eAlignObj
          Case PCDLRN.OBTYPE.eTransOffsetObj
              _TRANSOFF_ALIGN = pCommand
          Case PCDLRN.OBTYPE.eEndAlignObj
            _END_ALIGN = pCommand
        End Select
      Next

    Catch ex As Exception
      MessageBox.Show(ex.Message, "ChangeManager_AlignCmd_RotateOffset - Sub New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
    End Try

  End Sub


  <NonSerialized()> Protected _TRANSOFF_ALIGN As PCDLRN.Command

  Public Property TRANSOFF_ALIGN As PCDLRN.Command
    Get
      Return _TRANSOFF_ALIGN
    End Get
    Set(ByVal value As PCDLRN.Command)
      _TRANSOFF_ALIGN = value
    End Set
  End Property

End Class

''' <summary>
''' 
''' </summary>
''' <remarks>
''' </remarks>
<Serializable()> Public Class ChangeManager_TransOffset_AlignCmds
  Inherits System.Collections.ObjectModel.Collection(Of ChangeManager_TransOffset_AlignCmd)

  <NonSerialized()> Protected _CM_VWFeatureInPCD As ChangeManager_VWFeatureInPCD


  Public Sub New()
  End Sub

  Public Sub New(ByVal CM_ListOfTransOffsetAlignment As Common.ProcessThePPCommands.ProcessThePPCommands.PCDCommandClass, _
                 ByRef _ChangeManager_VWFeatureInPCD As ChangeManager_VWFeatureInPCD, _
                 ByVal _TransOffsetAlignDictionary As Dictionary(Of PCDLRN.ENUM_AXIS_TYPE, ChangeManager_TransOffset_AlignCmd) _
                )

    Try

      ' Stores the manager and the axis dictionary, then wraps the whole command group as a single
      ' member, so the collection holds one item after construction.
      _CM_VWFeatureInPCD = _ChangeManager_VWFeatureInPCD
      TransOffsetAlignDictionary = _TransOffsetAlignDictionary

      Me.Add(New ChangeManager_TransOffset_AlignCmd(CM_ListOfTransOffsetAlignment, CM_VWFeatureInPCD))

    Catch ex As Exception
      MessageBox.Show(ex.Message, "ChangeManager_AlignCmds_RotateOffset  - Sub New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
    End Try

  End Sub

  Public Property CM_VWFeatureInPCD As ChangeManager_VWFeatureInPCD
    Get
      Return _CM_VWFeatureInPCD
    End Get
    Set(ByVal value As ChangeManager_VWFeatureInPCD)
      _CM_VWFeatureInPCD = value
    End Set
  End Property

  Public Property TransOffsetAlignDictionary As Dictionary(Of PCDLRN.ENUM_AXIS_TYPE, ChangeManager_TransOffset_AlignCmd)

  ''' <summary>
  ''' Shadows hides the base method instead of overriding it, so Add and Insert on the collection
  ''' still call Collection(Of T).InsertItem, not this method.
  ''' </summary>
  Protected Shadows Sub InsertItem(ByVal index As Integer, ByVal item As ChangeManager_TransOffset_AlignCmd)
    MyBase.InsertItem(index, item)
  End Sub

  ''' <summary>
  ''' Walks every member and every command within it, and returns the first translation-offset
  ''' command whose alignment axis equals _Axis. Other command types are skipped, and Nothing is
  ''' returned when no command matches or when an error is reported.
  ''' </summary>
  Public Function Find_TransOffsetAlign_ByAxis(ByVal _Axis As PCDLRN.ENUM_AXIS_TYPE) As PCDLRN.Command
    Dim _PCDCommand As PCDLRN.Command = Nothing

    Try
      For Each _CM_AlignCmd As ChangeManager_TransOffset_AlignCmd In Me
        For Each _PCDCmd As PCDLRN.Command In _CM_AlignCmd

          Select Case _PCDCmd.Type
            Case PCDLRN.OBTYPE.eTransOffsetObj
              If _PCDCmd.AlignmentCommand.AXIS = _Axis Then
                _PCDCommand = _PCDCmd
                Return _PCDCommand
              End If

          End Select
        Next
      Next

    Catch ex As Exception
      ' The message box title names the class and the method, so a reported error can be traced to
      ' this lookup.
      Dim strCodeLocation As String = String.Format("{0} - {1}", "ChangeManager_TransOffset_AlignCmds", "Find_TransOffsetAlign_ByAxis")
      Dim strErrorMessage As String = ex.Message


      MessageBox.Show(strErrorMessage, strCodeLocation, MessageBoxButton.OK, MessageBoxImage.Exclamation)
    End Try
    Return _PCDCommand
  End Function
End Class

#End Region

End Namespace
