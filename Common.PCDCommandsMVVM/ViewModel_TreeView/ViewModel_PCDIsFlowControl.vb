' Presents flow-control commands in the tree and adds small property classes for some kinds of
' flow command, marked with DisplayName and Category attributes for a property grid. The WPG
' getter checks the command type on each read and builds a matching class around the command's
' flow-control part. Each class only forwards reads to that part, so the values shown are always
' read fresh from the command.
Imports PCDLRN

Namespace ViewModel_TreeView
Public Class ViewModel_PCDIsFlowControl
    Inherits ViewModel_PCDCommand_Base

    Private ReadOnly _PCDFlowControlCmd As FlowControlCmd
    Private ReadOnly _PCDCmd As PCDLRN.Command
    Private _WPG As Object

    Sub New(PCDCmd As PCDLRN.Command, ByVal parent As ViewModel_TreeView_Base)
        MyBase.New(PCDCmd, Nothing)
        _PCDCmd = PCDCmd
        ' The flow-control part is fetched once and handed to whichever property class WPG builds.
        _PCDFlowControlCmd = _PCDCmd.FlowControlCommand

    End Sub

    Public Property WPG As Object

        Get
            ' A new object is built on every read, so two reads give separate instances.
            Select Case _PCDCmd.Type
                Case OBTYPE.cLoop_START_FLOW
                    Return New ViewModel_LOOP_START(_PCDFlowControlCmd)
                ' A loop end gets no property object, so nothing is shown for it.
                Case OBTYPE.cLoop_END_FLOW
                    Return Nothing
                Case OBTYPE.cLABEL_CMD_FLOW
                    Return New ViewModel_LABEL_CMD(_PCDFlowControlCmd)
                Case OBTYPE.cIF_GOTO_CMD
                    Return New ViewModel_IF_GOTO_COMMAND(_PCDFlowControlCmd)
                Case OBTYPE.cGOTO_CMD
                    Return New ViewModel_GOTO_COMMAND(_PCDFlowControlCmd)
                Case OBTYPE.cASSIGN
                    Return New ViewModel_ASSIGNMENT(_PCDFlowControlCmd)
                Case OBTYPE.cONERROR
                    Return New ViewModel_ONERROR(_PCDFlowControlCmd)
                Case OBTYPE.cBeginSub_FLOW
                    Return New ViewModel_START_SUBROUTINE(_PCDFlowControlCmd)
                Case OBTYPE.cCallSub_FLOW
                    Return New ViewModel_CALL_SUBROUTINE(_PCDFlowControlCmd)
                ' Flow types not listed above fall back to the general flow-control properties
                ' class.
                Case Else
                    Return New ViewModel_IsFlowControl_Properties(_PCDFlowControlCmd)
            End Select
        End Get

        Set(value As Object)
            _WPG = value
        End Set
    End Property
End Class

''' <summary>
''' DisplayName gives the heading, and each Category groups its properties under that name.
''' </summary>
<ComponentModel.DisplayName("LOOP_START")>
Public Class ViewModel_LOOP_START

    Private ReadOnly _PCDFlowControlCmd As FlowControlCmd

    Sub New(PCDFlowControlCmd As FlowControlCmd)
        MyBase.New()
        _PCDFlowControlCmd = PCDFlowControlCmd

    End Sub


    <ComponentModel.Category("Loop")>
    Public ReadOnly Property XAxisOffset() As Double
        Get
            Return _PCDFlowControlCmd.XAxisOffset
        End Get
    End Property

    <ComponentModel.Category("Loop")>
    Public ReadOnly Property YAxisOffset() As Double
        Get
            Return _PCDFlowControlCmd.YAxisOffset
        End Get
    End Property

    <ComponentModel.Category("Loop")>
    Public ReadOnly Property ZAxisOffset() As Double
        Get
            Return _PCDFlowControlCmd.ZAxisOffset
        End Get
    End Property

    <ComponentModel.Category("Loop")>
    Public ReadOnly Property AngleOffset() As Double
        Get
            Return _PCDFlowControlCmd.AngleOffset
        End Get
    End Property

    ''' <summary>
    ''' StartNum is returned as text, while EndNum below stays a Double.
    ''' </summary>
    <ComponentModel.Category("Loop")>
    Public ReadOnly Property StartNum() As String
        Get
            Return _PCDFlowControlCmd.StartNum.ToString
        End Get
    End Property

    <ComponentModel.Category("Loop")>
    Public ReadOnly Property EndNum() As Double
        Get
            Return _PCDFlowControlCmd.EndNum
        End Get
    End Property

    <ComponentModel.Category("Loop")>
    Public ReadOnly Property GetSkipNum() As String
        Get
            ' Skip entries are read from index 0 to SkipCount - 1, and an entry that evaluates as
            ' False, such as a zero number, is left out. Each kept value is followed by a comma,
            ' and the last comma is trimmed. For example, 2 and 5 give "2,5," and then "2,5",
            ' while a SkipCount of 0 gives an empty string.
            Dim mSkipnum As String = String.Empty
            For i = 0 To _PCDFlowControlCmd.SkipCount - 1
                If _PCDFlowControlCmd.GetSkipNum(i) Then
                    mSkipnum = mSkipnum & _PCDFlowControlCmd.GetSkipNum(i).ToString & ","
                End If
            Next
            mSkipnum = mSkipnum.TrimEnd(",")

            Return mSkipnum
        End Get
    End Property

    <ComponentModel.Category("Loop")>
    Public ReadOnly Property SkipCount() As String
        Get
            ' This returns the count as text, so the grid shows it like StartNum.
            Return _PCDFlowControlCmd.SkipCount.ToString
        End Get
    End Property

End Class

<ComponentModel.DisplayName("LABEL_CMD")>
Public Class ViewModel_LABEL_CMD
    Private ReadOnly _PCDFlowControlCmd As FlowControlCmd

    Sub New(PCDFlowControlCmd As FlowControlCmd)
        MyBase.New()
        _PCDFlowControlCmd = PCDFlowControlCmd

    End Sub

    <ComponentModel.Category("ID")>
    Public ReadOnly Property ID() As String
        Get
            ' For a label command, the ID shown is the command's Label.
            Return _PCDFlowControlCmd.Label
        End Get
    End Property
End Class

<ComponentModel.DisplayName("GOTO_COMMAND")>
Public Class ViewModel_GOTO_COMMAND
    Private ReadOnly _PCDFlowControlCmd As FlowControlCmd

    Sub New(PCDFlowControlCmd As FlowControlCmd)
        MyBase.New()
        _PCDFlowControlCmd = PCDFlowControlCmd

    End Sub

    <ComponentModel.Category("Label")>
    Public ReadOnly Property Label() As String
        Get
            ' The goto command shows the Label stored on its own flow-control command.
            Return _PCDFlowControlCmd.Label
        End Get
    End Property

End Class

End Namespace
