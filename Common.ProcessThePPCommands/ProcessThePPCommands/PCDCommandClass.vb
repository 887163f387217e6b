' Holds PCDLRN commands in an observable list and keeps a dictionary of them, keyed by command
' identity, in step with insert, set, remove and clear. Each insert records the newest item as
' cmdPCD; the background worker's DoWork then keys cmdPCD by its clsUid Hi and Lo parts. The class
' also removes its whole span from a part program's Commands, inserts another collection's
' commands after a given position, and searches an index range for a referenced feature. Most
' errors are caught and shown in a warning MessageBox, and the method's result reports the
' failure.
Imports System.Windows
Imports System.Collections.Generic
Imports System.Collections.ObjectModel


Namespace ProcessThePPCommands
Public Class PCDCommandClass
    Inherits ObservableCollection(Of PCDLRN.Command)

    Public Enum ENUM_VWCMD_TYPE
        IS_DCC_FEATURE
        IS_FEATURE
        IS_CONST_FEATURE
        IS_ALIGNMENT
        IS_GENERIC_CONSTRUCTION
        IS_HIT
        IS_MOVE
        READ_POINT
        MS_END_FEAT
        UNKOWN
        ' The names the change-manager classes use; where one means an IS_ member above, it has that value.
        UNKNOWN = UNKOWN
        ALIGN = IS_ALIGNMENT
        ALIGNMENT = IS_ALIGNMENT
        HIT = IS_HIT
        DCC_FEATURE = IS_DCC_FEATURE
        KNOWN_FEATURE = IS_FEATURE
        CONSTRUCTED_FEATURE = IS_CONST_FEATURE
        ''' <summary>
        ''' The explicit 10 puts these names after UNKOWN, which is 9. Without it, COMMENT would
        ''' follow CONSTRUCTED_FEATURE (2) and become 3, the same value as IS_ALIGNMENT. With it,
        ''' DISTANCE is 11 and so on, up to ucmdSymCartesianPlaneCmd at 18.
        ''' </summary>
        COMMENT = 10
        DISTANCE
        VARIABLE
        CONSTRUCTED_DATUM
        clsVWCM_DimCmd
        ucmdFlowCmd
        ucmdHitCmd
        ucmdSymCartesianPointCmd
        ucmdSymCartesianPlaneCmd
    End Enum

    ''' <summary>
    ''' Its keys are "Hi-Lo" strings from clsUid in bwAsync_DoWork and RemoveItem, and command IDs
    ''' in SetItem.
    ''' </summary>
    Private ReadOnly i_DataDictionary_Cmds As Dictionary(Of String, PCDLRN.Command) = New Dictionary(Of String, PCDLRN.Command)
    ''' <summary>
    ''' FindByFeatureID reads this dictionary; the shown methods never add to it.
    ''' </summary>
    Private ReadOnly DataDictionary_FeatureCmdsWithVWID As Dictionary(Of String, PCDLRN.Command) = New Dictionary(Of String, PCDLRN.Command)

    Private i_AsyncWorker As System.ComponentModel.BackgroundWorker

#Region "public Properties"

    ''' <summary>
    ''' Starts as UNKOWN until a caller assigns a type.
    ''' </summary>
    Protected _CommandType As ENUM_VWCMD_TYPE = ENUM_VWCMD_TYPE.UNKOWN
    Public Property CommandType() As ENUM_VWCMD_TYPE
        Get
            Return _CommandType
        End Get
        Set(ByVal value As ENUM_VWCMD_TYPE)
            _CommandType = value
        End Set
    End Property

    Protected _IndexInPP As Integer
    <System.ComponentModel.Browsable(True)>
    Public Property IndexInPP() As Integer
        Get
            Return _IndexInPP
        End Get
        Set(ByVal value As Integer)
            _IndexInPP = value
        End Set
    End Property

#End Region

    Public Sub New()
        ToStringForCommand = Nothing
    End Sub

    Public Sub New(ByVal _Index As Integer)
        ToStringForCommand = Nothing
        _IndexInPP = _Index
    End Sub

#Region "Event Model"
    ''' <summary>
    ''' The base insert runs first, so observers see the change before cmdPCD is updated. cmdPCD
    ''' becomes the most recently inserted item, not the last one by position: inserting at 0 into a
    ''' list of five makes the item at 0 the cmdPCD.
    ''' </summary>
    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As PCDLRN.Command)
        MyBase.InsertItem(index, item)
        Try
            _cmdPCD = item
        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, $"{ NameOf(PCDCommandClass)} - {NameOf(InsertItem)}()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub


    ''' <summary>
    ''' The keyed lookup is emptied along with the list, so no stale commands stay reachable by key.
    ''' </summary>
    Protected Overrides Sub ClearItems()
        MyBase.ClearItems()
        Try
            i_DataDictionary_Cmds.Clear()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "PCDCommandClass  - ClearItems()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' The item is read and its clsUid built before the base removal, because after removal the
    ''' index refers to a different item or to none. Removing a key that is not present is not an
    ''' error.
    ''' </summary>
    Protected Overrides Sub RemoveItem(ByVal index As Integer)
        Dim cmdRemove As PCDLRN.Command = Items(index)
        Dim oUid = New clsUid(cmdRemove)
        MyBase.RemoveItem(index)
        Try
            Dim Key As String = oUid.Hi & "-" & oUid.Lo
            i_DataDictionary_Cmds.Remove(Key)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "PCDCommandClass  - RemoveItem()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' After the base SetItem, Items(index) is already the new item, so the key is the new
    ''' command's ID. The indexer assignment adds that key or overwrites it.
    ''' </summary>
    Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As PCDLRN.Command)
        MyBase.SetItem(index, item)

        Try
            Dim i_Key As String = Items.Item(index).ID
            i_DataDictionary_Cmds.Item(i_Key) = item
        Catch ex As Exception
            MessageBox.Show(ex.Message, "PCDCommandClass  - SetItem()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

    End Sub

    ''' <summary>
    ''' Each call creates a new worker, and a new worker is not busy, so the call reaches
    ''' RunWorkerAsync. DoWork then runs on a thread-pool thread and keys whatever cmdPCD holds at
    ''' that moment.
    ''' </summary>
    Private Sub FillClass_FromBackgroundWorker()
        Try
            i_AsyncWorker = New System.ComponentModel.BackgroundWorker()
            AddHandler i_AsyncWorker.ProgressChanged, AddressOf bwAsync_ProgressChanged
            AddHandler i_AsyncWorker.RunWorkerCompleted, AddressOf bwAsync_RunWorkerCompleted
            AddHandler i_AsyncWorker.DoWork, AddressOf bwAsync_DoWork
            i_AsyncWorker.WorkerReportsProgress = True
            If i_AsyncWorker.IsBusy Then
                i_AsyncWorker.CancelAsync()
            Else
                i_AsyncWorker.RunWorkerAsync()  'make async call using .DoWork channel - see below 
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "PCDCommandClass - FillClass_FromBackgroundWorker()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub
#End Region

#Region "Region Properties"

    Property cmdPCD As PCDLRN.Command

    ''' <summary>
    ''' Holds the last "Hi-Lo" key built in bwAsync_DoWork.
    ''' </summary>
    Property Key As String

    Property ToStringForCommand As String

    ''' <summary>
    ''' Uses ToStringForCommand when it has text. Both constructors leave it Nothing, so by default
    ''' the base ToString result is returned.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim res As String

        If Not String.IsNullOrEmpty(ToStringForCommand) Then
            res = ToStringForCommand
        Else
            res = MyBase.ToString()
        End If
        Return res

    End Function

#End Region


#Region "Public Function & Methods "

    ''' <summary>
    ''' Each command goes one position after the previous one, starting just after insertAt. For
    ''' example, insertAt 2 with three commands puts them at 3, 4 and 5. MyBase.Insert still goes
    ''' through the InsertItem override, so cmdPCD ends as the last command inserted. An index past
    ''' Count throws, and the method returns False.
    ''' </summary>
    Public Function InsertCommandRange(ByVal insertAt As Integer, ByVal Range As PCDCommandClass) As Boolean
        Dim res = False
        Try
            For Each cmd As PCDLRN.Command In Range
                insertAt += 1
                MyBase.Insert(insertAt, cmd)
            Next
            res = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "PCDCommandClass  - InsertCommandRange()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
        Return res
    End Function

    ''' <summary>
    ''' With no items nothing happens. One item is removed by itself. More items remove the whole
    ''' range from the first command through the last. Only the part program changes; this
    ''' collection keeps its items. The method returns True unless a call throws.
    ''' </summary>
    Public Function RemoveFromPartProgram(ByRef cmds As PCDLRN.Commands) As Boolean
        Dim res As Boolean = False
        Try
            Dim i_Count As Integer = Me.Items.Count

            Select Case i_Count

                Case 0

                Case 1
                    cmds(Me.Items.Item(0)).Remove()

                Case Else
                    Dim Vonid As String = Me.Items.Item(0).ID
                    Dim Bisid As String = Me.Items.Item(Me.Items.Count - 1).ID
                    cmds.RemoveCommandRange(Me.Items.Item(0), Me.Items.Item(Me.Items.Count - 1))

            End Select
            res = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "PCDCommandClass  - RemoveFromPartProgram()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
        Return res
    End Function

    ''' <summary>
    ''' Returns Nothing when the ID is not a key.
    ''' </summary>
    Public Function FindByFeatureID(ID As String) As PCDLRN.Command
        Dim Cmd As PCDLRN.Command = Nothing
        Try
            If DataDictionary_FeatureCmdsWithVWID.ContainsKey(ID) Then
                Cmd = DataDictionary_FeatureCmdsWithVWID.Item(ID)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "PCDCommandClass  - FindByFeatureID()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
        Return Cmd
    End Function

    ''' <summary>
    ''' Von and Bis are inclusive indexes and must lie within 0 to Count-1; an index outside that
    ''' range throws, because this method does not catch. The method compares the first text value
    ''' of the given field with each command's ID and returns the first match. It returns Nothing if
    ''' there is no match, or at once if that text is empty.
    ''' </summary>
    Public Function FindRefFeat1(cmd As PCDLRN.Command, Von As Integer, Bis As Integer) As PCDLRN.Command
        Dim Res As PCDLRN.Command = Nothing
        Dim RefFeat1 As String = cmd.GetText(CType(3, PCDLRN.ENUM_FIELD_TYPES), 1)
        If String.IsNullOrEmpty(RefFeat1) Then Return Nothing
        For i = Von To Bis
            Dim current = Me.Item(i)
            If current.ID = RefFeat1 Then
                Res = current
                Exit For
            End If
        Next
        Return Res
    End Function

#End Region

#Region "asynchronous call using the BackgroundWorker class"
    ''' <summary>
    ''' Add throws when the key is already present. The message then adds the command's numeric type
    ''' to help identify the duplicate.
    ''' </summary>
    Private Sub bwAsync_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)

        Try
            Dim oUid = New clsUid(cmdPCD)
            Key = oUid.Hi & "-" & oUid.Lo
            i_DataDictionary_Cmds.Add(Key, cmdPCD)
        Catch ex As Exception
            MessageBox.Show(ex.Message & " " & CInt(cmdPCD.Type), "PCDCommandClass - bwAsync_DoWork()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

    End Sub

    ''' <summary>
    ''' Only an error is reported; a cancelled run does nothing.
    ''' </summary>
    Private Sub bwAsync_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)

        Try
            If e.Error IsNot Nothing Then
                MessageBox.Show(e.Error.Message)
            ElseIf e.Cancelled Then
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "PCDCommandClass - bwAsync_RunWorkerCompleted()", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    Private Sub bwAsync_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)

    End Sub
#End Region

End Class
End Namespace
