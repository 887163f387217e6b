Imports System.Collections.ObjectModel
Imports PCDLRN
Imports VB = Microsoft.VisualBasic
Imports MW = System.Windows
Imports System.Windows
Imports Common.ProcessThePPCommands.ProcessThePPCommands

Namespace ProcessINSFile


#Region "ChangeManager_DimCmd"

  ''' <summary>
  ''' Only _CM_DimCmds, _CM_Hits and the four PointData fields are serialized. Every field marked
  ''' NonSerialized is Nothing after deserialization, so PCDCmd, DimensionAxis and the owner link
  ''' must be set again before use.
  ''' </summary>
  <Serializable()> _
  Public Class ChangeManager_DimCmd
    Inherits PCDCommandClass
    Implements IEquatable(Of ChangeManager_DimCmd), IChangeManagerCommand

    ''' <summary>
    ''' This link to the owning feature is not serialized and is set by the constructor or the
    ''' CM_VWFeatureInPCD property.
    ''' </summary>
    <NonSerialized()> _
    Protected _CM_VWFeatureInPCD As ChangeManager_VWFeatureInPCD

    ' this is a part of the ChangeManager_PCDCmd_VWFeature object (oTheChangeManagerCommand). 
    Protected _CM_DimCmds As ChangeManager_DimCmds

    ' 1. This is an object containing a PCDCommandClass object which holds all the commands for which the change probability should be determined 
    ' 2. Dimension Axis is a new set of PCDCommandClass objects, consisting of all commands assigned to a PCD Location (dimension axis)
    ' in the data processing mode (side by side or in series) - everything will be handled like alignment commands
    ' they get CSV data for comparison, which points to consider are verified, etc.
    ' ATTENTION: the data saved here are related to the start-stop points only (1...n). pnt. 0 will be handled as a new point.
    <NonSerialized()> _
    Protected _DimensionAxis As PCDCommandClass
    <NonSerialized()> _
    Protected _TraceFields As PCDCommandClass
    <NonSerialized()> _
    Protected _KFieldsFromPP As ClsKFieldsPerFeature
    <NonSerialized()> _
    Protected _KFieldsFromCSV As ClsKFieldsPerFeature = New ClsKFieldsPerFeature

    ' object oCM_Hit() contains the theoretical center and its corresponding Coordinate System Center (= center of the slot)
    Protected _CM_Hits As ChangeManager_Hits

    ''' <summary>
    ''' The command object is not serialized, so Equals cannot identify a deserialized group until
    ''' this is set again.
    ''' </summary>
    <NonSerialized()> _
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Protected _PCDCmd As PCDLRN.Command

    Protected _TheoCenter As PointData
    Protected _TheoVector As PointData
    Protected _AngleVector As PointData
    Protected _SlotVector As PointData

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Holds the given commands as one group. The commands are copied into this object, and the
    ''' dimension-axis commands among them are picked out afterwards.
    ''' </summary>
    Public Sub New(ByVal ListOfPCDCommands As PCDCommandClass _
                   , ByRef _ChangeManager_VWFeatureInPCD As ChangeManager_VWFeatureInPCD _
                   , ByRef _ChangeManager_DimCmds As ChangeManager_DimCmds)
      ' Any failure shows a message box and leaves the object only partly built, for example with
      ' commands added but no DimensionAxis.
      Try
        Me._CM_VWFeatureInPCD = _ChangeManager_VWFeatureInPCD
        Me._CM_DimCmds = _ChangeManager_DimCmds
        ' Marks this group as a dimension command group for code that branches on CommandType.
        Me._CommandType = PCDCommandClass.ENUM_VWCMD_TYPE.clsVWCM_DimCmd

        For Each oPCDCmd As PCDLRN.Command In ListOfPCDCommands
          Me.Add(oPCDCmd)
        Next

        ' The first command in the list becomes PCDCmd, the identity used by Equals and
        ' FindByFeatureID. An empty list leaves PCDCmd as Nothing.
        If ListOfPCDCommands.Count > 0 Then
          Me._PCDCmd = ListOfPCDCommands.Item(0)
        End If

        ' This must run after the Add loop, because GetDimensionAxis walks the commands already
        ' held by this object.
        Me._DimensionAxis = GetDimensionAxis()

      Catch e_new As Exception
        MW.MessageBox.Show(e_new.Message, "ChangeManager_DimCmd  - Sub New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try
    End Sub


#Region "Properties"

    ''' <summary>
    ''' Will hold a reference to the parent object of type ChangeManager_VWFeatureInPCD
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CM_VWFeatureInPCD As ChangeManager_VWFeatureInPCD Implements IChangeManagerCommand.CM_VWFeatureInPCD
      Get
        Return Me._CM_VWFeatureInPCD
      End Get
      Set(value As ChangeManager_VWFeatureInPCD)
        Me._CM_VWFeatureInPCD = value
      End Set
    End Property
    ''' <summary>A dimension command (its nominals are not feature nominals) has no nominals: nothing is read or restored, the result is False.</summary>
    Public Function ReadNominals() As Boolean Implements IChangeManagerCommand.ReadNominals
        Return False
    End Function
    Public Function RestoreNominals() As Boolean Implements IChangeManagerCommand.RestoreNominals
        Return False
    End Function

    ''' <summary>
    ''' Will hold a reference to the parent object of type ChangeManager_DimCmds
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CM_DimCmds As ChangeManager_DimCmds
      Get
        Return Me._CM_DimCmds
      End Get
      Set(value As ChangeManager_DimCmds)
        Me._CM_DimCmds = value
      End Set
    End Property

    ''' <summary>
    ''' Will hold a set of dimension command to represent the shain of one axis (picture a dimension axis having 1, 2, 3 ,4 ... measurement points)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DimensionAxis As PCDCommandClass
      Get
        Return Me._DimensionAxis
      End Get
      Set(value As PCDCommandClass)
        Me._DimensionAxis = value
      End Set
    End Property

    Public Property TraceFields As PCDCommandClass
      Get
        Return Me._TraceFields
      End Get
      Set(value As PCDCommandClass)
        Me._TraceFields = value
      End Set
    End Property


    Public Property KFieldsFromPP As ClsKFieldsPerFeature
      Get
        Return Me._KFieldsFromPP
      End Get
      Set(value As ClsKFieldsPerFeature)
        Me._KFieldsFromPP = value
      End Set
    End Property


    Public Property KFieldsFromCSV As ClsKFieldsPerFeature
      Get
        Return Me._KFieldsFromCSV
      End Get
      Set(value As ClsKFieldsPerFeature)
        Me._KFieldsFromCSV = value
      End Set
    End Property

    Public Property CM_Hits As ChangeManager_Hits
      Get
        Return Me._CM_Hits
      End Get
      Set(value As ChangeManager_Hits)
        Me._CM_Hits = value
      End Set
    End Property

    Public Property PCDCmd As Command
      Get
        Return Me._PCDCmd
      End Get
      Set(value As Command)
        Me._PCDCmd = value
      End Set
    End Property

    ''' <summary>
    ''' Pointdata object holding the theoretical dimension center position
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TheoCenter As PointData
      Get
        Return Me._TheoCenter
      End Get
      Set(value As PointData)
        Me._TheoCenter = value
      End Set
    End Property

    ''' <summary>
    ''' Pointdata object holding the theoretical dimension vector position
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TheoVector As PointData
      Get
        Return Me._TheoVector
      End Get
      Set(value As PointData)
        Me._TheoVector = value
      End Set
    End Property

    ''' <summary>
    ''' Pointdata object holding the theoretical dimension center position
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AngleVector As PointData
      Get
        Return Me._AngleVector
      End Get
      Set(value As PointData)
        Me._AngleVector = value
      End Set
    End Property


    ''' <summary>
    ''' Pointdata object holding the theoretical dimension vector position
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SlotVector As PointData
      Get
        Return Me._SlotVector
      End Get
      Set(value As PointData)
        Me._SlotVector = value
      End Set
    End Property


#End Region

#Region "Methods"

    ''' <summary>
    ''' Will build a GlobalCoordinateSystemCollection object, holding
    ''' all commands, which will define the sequence, to
    ''' measure a PCD location
    ''' NOTE: the command 'StartHop' will be used for the measurement procedure
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetDimensionAxis() As PCDCommandClass
      Dim ListOfCommands As PCDCommandClass = Nothing

      ' An error during the loop shows a message box and returns the commands collected up to that
      ' point.
      Try
        ListOfCommands = New PCDCommandClass

        ' Research all commands switching the active coordinate system
        For Each oPCDCmd As PCDLRN.Command In Me
          ' ToStringForCommand is overwritten on every match, so it ends up holding the type of
          ' the last matching command. If no command matches, the returned list is empty and
          ' ToStringForCommand is left untouched.
          If VerifyIf.IsPCDLocationDimensionAxis(oPCDCmd.Type) Then
            ListOfCommands.ToStringForCommand = oPCDCmd.Type.ToString
            ListOfCommands.Add(oPCDCmd)
          End If
        Next

      Catch e_GetDimensionAxis As Exception
        MW.MessageBox.Show(e_GetDimensionAxis.Message, "ChangeManager_DimCmd - GetDimensionAxis()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try

      Return ListOfCommands
    End Function

    ''' <summary>
    ''' Will check, if the given object is of the same object type
    ''' and compares then the PCD object, which is a representative
    ''' of the object content
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
      Dim iret As Boolean = False
      Dim _cmp As ChangeManager_DimCmd = Nothing

      Try
        If obj Is Nothing Then
          iret = False
          Exit Function
        End If

        ' If the passed object is the 
        ' correct type, check for content equality.
        _cmp = TryCast(obj, ChangeManager_DimCmd)
        If _cmp Is Nothing Then
          iret = False
          Exit Function
        End If
        ' The argument is typed ChangeManager_DimCmd here, so this call goes to the IEquatable
        ' overload below rather than back into this method.
        iret = Equals(_cmp)
      Catch e_Equals As Exception
        MW.MessageBox.Show(e_Equals.Message, "ChangeManager_AlignCmd - Equals()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try

      Return iret
    End Function

    ''' <summary>
    ''' Will compare the given object content
    ''' 
    ''' NOTE: The LambdaExpression will not allow to call overridden classes
    ''' so that this equal function will not be used.
    ''' </summary>
    ''' <param name="other"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Overloads Function Equals(ByVal other As ChangeManager_DimCmd) As Boolean Implements IEquatable(Of ChangeManager_DimCmd).Equals
      Dim iret As Boolean = False

      ' Two groups count as equal when the IDs of their first commands match. The remaining
      ' commands are not compared. A group with no PCDCmd cannot be matched, because its ID is
      ' read here.
      Try
        If other Is Nothing Then
          iret = False
          Exit Function
        End If

        ' Verify, if the given command is related to the same command-id 
        iret = Me.PCDCmd.ID.Equals(other.PCDCmd.ID)

      Catch e_equals As Exception
        MW.MessageBox.Show(e_equals.Message, "ChangeManager_AlignCmd - Equals()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try

      Return iret

    End Function

#End Region

  End Class

#End Region

#Region "ChangeManager_DimCmds"

  ''' <summary>
  ''' Stores ChangeManager_DimCmd groups in insertion order. Add, Insert and Remove all pass through
  ''' the overrides below.
  ''' </summary>
  <Serializable()> _
  Public Class ChangeManager_DimCmds
    Inherits Collection(Of ChangeManager_DimCmd)

    <NonSerialized()> _
    Protected _CM_VWFeatureInPCD As ChangeManager_VWFeatureInPCD

    ''' <summary>
    ''' The owner is only stored here. Properties that read through it need it to be set.
    ''' </summary>
    Public Sub New(ByRef _ChangeManager_VWFeatureInPCD As ChangeManager_VWFeatureInPCD)
      Try
        Me._CM_VWFeatureInPCD = _ChangeManager_VWFeatureInPCD
      Catch e_new As Exception
        MW.MessageBox.Show(e_new.Message, "ChangeManager_DimCmds - New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try
    End Sub

    ''' <summary>
    ''' Only calls the base class. Any check or bookkeeping for added groups belongs here.
    ''' </summary>
    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As ChangeManager_DimCmd)
      MyBase.InsertItem(index, item)
    End Sub

    Protected Overrides Sub RemoveItem(ByVal index As Integer)
      MyBase.RemoveItem(index)
    End Sub

    ''' <summary>
    ''' Will find a specific command, given by the alignment-ID and the command ID
    ''' </summary>
    ''' <param name="sAlignmentID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FindByFeatureID(ByVal sAlignmentID As String) As ChangeManager_DimCmd
      Dim thePPCommandClass As ChangeManager_DimCmd = Nothing

      Try
        For Each oCMDimCmd As ChangeManager_DimCmd In Me
          ' Returns the first group whose first command has this ID, and Nothing when none
          ' matches. Later groups with the same ID are never returned.
          If String.Equals(sAlignmentID, oCMDimCmd.PCDCmd.ID) Then
            thePPCommandClass = oCMDimCmd
            Exit For
          End If
        Next

      Catch e_FindByFeatureID As Exception
        MW.MessageBox.Show(e_FindByFeatureID.Message, "ChangeManager_DimCmds - FindByFeatureID()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try

      Return thePPCommandClass
    End Function

#Region "Properties"

    ''' <summary>
    ''' Will hold a reference to the parent object of type ChangeManager_VWFeatureInPCD
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CM_VWFeatureInPCD As ChangeManager_VWFeatureInPCD
      Get
        Return Me._CM_VWFeatureInPCD
      End Get
      Set(value As ChangeManager_VWFeatureInPCD)
        Me._CM_VWFeatureInPCD = value
      End Set
    End Property

    ''' <summary>
    ''' Will hold all alignment commands for one product feature within
    ''' one PCD (PCD File) document
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property CM_AlignCmds As ChangeManager_AlignCmds
      Get
        ' This reads through the owner reference. Because that reference is NonSerialized, it must
        ' be set again after deserialization before this property is used.
        Return Me.CM_VWFeatureInPCD.CM_AlignCmds
      End Get
    End Property

    ''' <summary>
    ''' Returns Nothing for an empty collection instead of throwing.
    ''' </summary>
    Public ReadOnly Property LastItem As ChangeManager_DimCmd
      Get
        Dim iLastItem As ChangeManager_DimCmd = Nothing

        If Me.Count > 0 Then
          iLastItem = Me.Item(Me.Count - 1)
        End If

        Return iLastItem
      End Get
    End Property

    ''' <summary>
    ''' Returns Nothing for an empty collection instead of throwing.
    ''' </summary>
    Public ReadOnly Property FirstItem As ChangeManager_DimCmd
      Get
        Dim iFirstItem As ChangeManager_DimCmd = Nothing

        If Me.Count > 0 Then
          iFirstItem = Me.Item(0)
        End If

        Return iFirstItem
      End Get
    End Property

#End Region

  End Class

#End Region

End Namespace
