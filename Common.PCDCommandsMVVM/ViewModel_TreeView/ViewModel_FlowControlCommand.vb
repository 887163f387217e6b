' Wraps a PCDLRN FlowControlCmd in small read-only view models, one for each kind of flow-control
' command (IF/GOTO, assignment, on-error, start subroutine and call subroutine), plus a general
' properties class. The view model classes store the command passed to their constructor and
' forward their getters to it on every read, so the values they show are current rather than
' cached. DisplayName and Category attributes group the members for a property-grid style view,
' and Browsable(False) hides the argument lists from that grid. Subroutine arguments are rebuilt
' from the command by zero-based index each time GetArguments is read.
Imports System.ComponentModel
Imports System.Windows
Imports System.Xml.Serialization
Imports Common.BasisKlassen.ClsBasis
Imports Common.Helper.nRelayCommand
Imports Common.PCDCommandsMVVM.ViewModel_TreeView
Imports Common.PCDWrapper
Imports Common.WriteToPCD
Imports PCDLRN

Namespace ViewModel_TreeView

    ''' <summary>
    ''' Exposes the condition text of an IF/GOTO command and whether the command judges that text
    ''' valid.
    ''' </summary>
    <DisplayName("IF_GOTO_COMMAND")>
    Public Class ViewModel_IF_GOTO_COMMAND
        Private ReadOnly _PCDFlowControlCmd As PCDLRN.FlowControlCmd
        Sub New(PCDFlowControlCmd As PCDLRN.FlowControlCmd)
            _PCDFlowControlCmd = PCDFlowControlCmd
        End Sub

        <Category("Expression")>
        Public ReadOnly Property IsExpressionValid() As Boolean
            Get
                ' Reads Expression again and hands it back to the command for checking, so the
                ' result follows the current expression text.
                Return _PCDFlowControlCmd.IsExpressionValid(Expression)
            End Get
        End Property

        <Category("Expression")>
        Public ReadOnly Property Expression() As String
            Get
                Return _PCDFlowControlCmd.Expression
            End Get
        End Property

    End Class

    <DisplayName("ASSIGNMENT")>
    Public Class ViewModel_ASSIGNMENT
        Private ReadOnly _PCDFlowControlCmd As PCDLRN.FlowControlCmd
        Sub New(PCDFlowControlCmd As PCDLRN.FlowControlCmd)
            _PCDFlowControlCmd = PCDFlowControlCmd
        End Sub

        ''' <summary>
        ''' Both sides come from the command's own getters; no parsing happens here.
        ''' </summary>
        <Category("Assignment")>
        Public ReadOnly Property RightSideOfExpression As String
            Get
                Return _PCDFlowControlCmd.GetRightSideOfExpression
            End Get
        End Property

        <Category("Assignment")>
        Public ReadOnly Property LeftSideOfExpression As String
            Get
                Return _PCDFlowControlCmd.GetLeftSideOfExpression
            End Get
        End Property

    End Class

    <DisplayName("ONERROR")>
    Public Class ViewModel_ONERROR
        Private ReadOnly _PCDFlowControlCmd As PCDLRN.FlowControlCmd
        Sub New(PCDFlowControlCmd As PCDLRN.FlowControlCmd)
            _PCDFlowControlCmd = PCDFlowControlCmd
        End Sub

        ''' <summary>
        ''' ErrorMode and ErrorType are enum values from the command, shown as their member names
        ''' through ToString.
        ''' </summary>
        <Category("OnError")>
        Public ReadOnly Property ErrorMode As String
            Get
                Return _PCDFlowControlCmd.ErrorMode.ToString
            End Get
        End Property

        <Category("OnError")>
        Public ReadOnly Property ErrorType As String
            Get
                Return _PCDFlowControlCmd.ErrorType.ToString
            End Get
        End Property

        <Category("OnError")>
        Public ReadOnly Property Label As String
            Get
                Return _PCDFlowControlCmd.Label
            End Get
        End Property

    End Class


    ''' <summary>
    ''' View model for a subroutine definition; its argument rows keep a reference to the command
    ''' and look up each value by index when it is read.
    ''' </summary>
    <DisplayName("START_SUBROUTINE")>
    Public Class ViewModel_START_SUBROUTINE

        Private ReadOnly PCDFlowControlCmd As PCDLRN.FlowControlCmd
        Private _GetArguments As List(Of ViewModel_START_SUBROUTINE.StartSubroutineArguments)

        ''' <summary>
        ''' This overload only stores the given list and leaves PCDFlowControlCmd unset, so SubName,
        ''' NumArguments and the GetArguments getter need an instance made with the command
        ''' overload.
        ''' </summary>
        Sub New(ByVal Filename As String, ByVal GetArgumentName As List(Of ViewModel_START_SUBROUTINE.StartSubroutineArguments))
            _GetArguments = GetArgumentName
        End Sub

        Sub New(_FlowControlCmd As PCDLRN.FlowControlCmd)
            PCDFlowControlCmd = _FlowControlCmd
        End Sub

        <Category("Subroutine")>
        Public ReadOnly Property SubName As String
            Get
                Return PCDFlowControlCmd.SubName
            End Get
        End Property


        <Category("Subroutine")>
        Public ReadOnly Property NumArguments As Integer
            Get
                Return PCDFlowControlCmd.NumArguments
            End Get
        End Property

        ''' <summary>
        ''' Each read throws away the stored list and rebuilds it from the command, so a list
        ''' assigned through the setter is replaced on the next get. Example: NumArguments = 3 gives
        ''' rows with Index 0, 1 and 2, and NumArguments = 0 gives an empty list.
        ''' </summary>
        <Browsable(False)>
        Public Property GetArguments() As List(Of StartSubroutineArguments)
            Get
                _GetArguments = New List(Of StartSubroutineArguments)
                For index = 0 To NumArguments - 1
                    _GetArguments.Add(New StartSubroutineArguments(index, PCDFlowControlCmd))
                Next
                Return _GetArguments
            End Get
            Set(ByVal value As List(Of StartSubroutineArguments))
                _GetArguments = value
            End Set
        End Property

        ''' <summary>
        ''' Argument row bound to an index; Name, Expression and Description call the command each
        ''' time they are read. Because Index is settable, changing it changes which argument those
        ''' getters return.
        ''' </summary>
        Public Class StartSubroutineArguments
            Private PCDFlowControlCmd As PCDLRN.FlowControlCmd

            Sub New(ByVal _ArgumentIndex As Integer, _FlowControlCmd As PCDLRN.FlowControlCmd)
                Try
                    Me.Index = _ArgumentIndex
                    PCDFlowControlCmd = _FlowControlCmd
                Catch ex As Exception
                    Dim aMessage = $"{NameOf(ViewModel_START_SUBROUTINE)} {NameOf(StartSubroutineArguments)} Sub New()"
                    MessageBox.Show(ex.Message, aMessage, MessageBoxButton.OK,
                                    MessageBoxImage.Exclamation)
                End Try
            End Sub

            ''' <summary>
            ''' Shown under the column heading "#".
            ''' </summary>
            <DisplayName("#")>
            Public Property Index As Integer


            Public ReadOnly Property Name As String
                Get
                    Return PCDFlowControlCmd.GetArgumentName(Index)
                End Get
            End Property

            Public ReadOnly Property Expression As String
                Get
                    Return PCDFlowControlCmd.GetArgumentExpression(Index)
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return PCDFlowControlCmd.GetArgumentDescription(Index)
                End Get
            End Property

        End Class

    End Class

    ''' <summary>
    ''' Unlike START_SUBROUTINE, the call view model copies each argument's name, expression and
    ''' description into SubroutineArgument objects when the list is built.
    ''' </summary>
    <DisplayName("CALL_SUBROUTINE")>
    Public Class ViewModel_CALL_SUBROUTINE

        Private ReadOnly _PCDFlowControlCmd As PCDLRN.FlowControlCmd
        Private _GetArguments As List(Of SubroutineArgument)

        ''' <summary>
        ''' Stores only the list; _PCDFlowControlCmd stays unset, so the command-backed properties
        ''' need the other constructor.
        ''' </summary>
        Sub New(ByVal Filename As String, ByVal GetArgumentName As List(Of SubroutineArgument))
            _GetArguments = GetArgumentName
        End Sub

        Sub New(PCDFlowControlCmd As PCDLRN.FlowControlCmd)
            _PCDFlowControlCmd = PCDFlowControlCmd
        End Sub

        <Category("Subroutine")>
        Public ReadOnly Property FileName As String
            Get
                Return _PCDFlowControlCmd.FileName
            End Get
        End Property

        <Category("Subroutine")>
        Public ReadOnly Property SubName As String
            Get
                Return _PCDFlowControlCmd.SubName
            End Get
        End Property

        <Category("Subroutine")>
        Public ReadOnly Property NumArguments As Integer
            Get
                Return _PCDFlowControlCmd.NumArguments
            End Get
        End Property


        <Browsable(False)>
        Public Property GetArguments() As List(Of SubroutineArgument)
            Get
                ' Rebuilt on every read: for each i from 0 to NumArguments - 1, one
                ' SubroutineArgument is made from GetArgumentName(i), GetArgumentExpression(i) and
                ' GetArgumentDescription(i). These copies do not follow later changes to the
                ' command.
                _GetArguments = New List(Of SubroutineArgument)
                For index = 0 To NumArguments - 1
                    _GetArguments.Add(New SubroutineArgument(_PCDFlowControlCmd.GetArgumentName(index), _PCDFlowControlCmd.GetArgumentExpression(index),
                                                             _PCDFlowControlCmd.GetArgumentDescription(index)))
                Next
                Return _GetArguments
            End Get
            Set(ByVal value As List(Of SubroutineArgument))
                _GetArguments = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Flow-control view that is not tied to one command kind; each getter reads straight from the
    ''' stored command.
    ''' </summary>
    Public Class ViewModel_IsFlowControl_Properties
        Private ReadOnly _PCDFlowControlCmd As PCDLRN.FlowControlCmd
        Sub New(PCDFlowControlCmd As PCDLRN.FlowControlCmd)
            _PCDFlowControlCmd = PCDFlowControlCmd
        End Sub

        ''' <summary>
        ''' Leaves _PCDFlowControlCmd unset, so every getter in this class needs an instance made
        ''' with the command overload.
        ''' </summary>
        Sub New(Filename As String)
            Filename = Filename
        End Sub

        Public ReadOnly Property FlowControlCmdID As String
            Get
                Return _PCDFlowControlCmd.ID
            End Get
        End Property

        <Category("FileName")>
        Public ReadOnly Property FileName As String
            Get
                Return _PCDFlowControlCmd.FileName
            End Get
        End Property

        Public ReadOnly Property NumArguments As Integer
            Get
                Return _PCDFlowControlCmd.NumArguments
            End Get
        End Property

        Public ReadOnly Property ReportAutoPrint As Boolean
            Get
                Return _PCDFlowControlCmd.ReportAutoPrint
            End Get
        End Property


        <Category("Subroutine")>
        Public ReadOnly Property SubName As String
            Get
                Return _PCDFlowControlCmd.SubName
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Mutable holder for one argument's name, expression and description. It keeps no link to the
    ''' command, so setting these properties does not write anything back.
    ''' </summary>
    Public Class SubroutineArgument

        Private _ArgumentName As String
        Private _ArgumentExpression As String
        Private _ArgumentDescription As String

        Sub New(ByVal ArgumentName As String, ByVal ArgumentExpression As String,
                ByVal ArgumentDescription As String)
            _ArgumentName = ArgumentName
            _ArgumentExpression = ArgumentExpression
            _ArgumentDescription = ArgumentDescription
        End Sub

        Public Property Name As String
            Get
                Return _ArgumentName
            End Get
            Set(value As String)
                _ArgumentName = value
            End Set
        End Property

        Public Property Expression As String
            Get
                Return _ArgumentExpression
            End Get
            Set(value As String)
                _ArgumentExpression = value
            End Set
        End Property

        Public Property Description As String
            Get
                Return _ArgumentDescription
            End Get
            Set(value As String)
                _ArgumentDescription = value
            End Set
        End Property
    End Class

End Namespace
