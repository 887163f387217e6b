' Picks a property view model for a modal PCDLRN command according to the command's numeric type
' and exposes it through WPG. ViewModel_PCDIsModal is the tree node: its constructor keeps both
' the Command and its ModalCommand, and each WPG read builds a new view model around that
' ModalCmd. The dedicated classes show one or two values, while ALLMODALS shows the broad set of
' modal settings for any type not listed. Every getter reads through to the command, so the values
' are current at each read.
Imports System.ComponentModel
Imports System.Windows
Imports Common.PCDCommandsMVVM.ViewModel_TreeView
Imports Common.PCDWrapper
Imports PCDLRN

Namespace ViewModel_TreeView

    Public Class ViewModel_PCDIsModal

        Inherits ViewModel_PCDCommand_Base

        Private ReadOnly _PCDModalCmd As PCDLRN.ModalCmd
        Private ReadOnly _PCDCmd As Command
        Private _WPG As Object

        ''' <summary>
        ''' Sets neither command field, so an instance made this way must not have WPG read, because
        ''' the getter starts at _PCDCmd.Type.
        ''' </summary>
        Sub New()

        End Sub

        Sub New(PCDCmd As Command, parent As ViewModel_TreeView_Base)
            MyBase.New(PCDCmd, parent)
            _PCDCmd = PCDCmd
            ' ModalCommand is taken once here, and every view model returned by WPG shares this
            ' same ModalCmd reference.
            _PCDModalCmd = _PCDCmd.ModalCommand
        End Sub

        ''' <summary>
        ''' Typed Object so it can hold whichever view model class matches the command type; a grid
        ''' bound to it shows that class's attributed members.
        ''' </summary>
        Public Property WPG As Object

            Get
                ' Type values 100, 101, 103 and 102 map to PREHIT, RETRACT, MAN_DCC_MODE and
                ' CHECK_DISTANCE. Any other value, such as 104, falls through to ALLMODALS. A new
                ' instance is created on every get.
                Select Case _PCDCmd.Type
                    Case 100

                        Return New ViewModel_PREHIT(_PCDModalCmd)

                    Case 101

                        Return New ViewModel_RETRACT(_PCDModalCmd)

                    Case 103

                        Return New ViewModel_MAN_DCC_MODE(_PCDModalCmd)

                    Case 102

                        Return New ViewModel_CHECK_DISTANCE(_PCDModalCmd)
                    Case Else
                        Return New ViewModel_ALLMODALS(_PCDModalCmd)

                End Select
            End Get

            Set(value As Object)
                _WPG = value
            End Set

        End Property

    End Class

    <DisplayName("PREHIT")>
    Public Class ViewModel_PREHIT
        Private ReadOnly _PCDModalCmd As PCDLRN.ModalCmd
        Sub New(PCDModalCmd As PCDLRN.ModalCmd)
            _PCDModalCmd = PCDModalCmd
        End Sub

        <Category("Prehit")>
        Public ReadOnly Property Prehit As Double
            Get
                ' PREHIT and RETRACT both read DISTANCE; only the type check in WPG decides which
                ' label the value gets.
                Return _PCDModalCmd.DISTANCE
            End Get
        End Property

    End Class

    <DisplayName("RETRACT")>
    Public Class ViewModel_RETRACT

        Private ReadOnly _PCDModalCmd As PCDLRN.ModalCmd
        Sub New(PCDModalCmd As PCDLRN.ModalCmd)
            _PCDModalCmd = PCDModalCmd
        End Sub

        <Category("Prehit")>
        Public ReadOnly Property Retract As Double
            Get
                Return _PCDModalCmd.DISTANCE
            End Get
        End Property

    End Class

    <DisplayName("MAN_DCC_MODE")>
    Public Class ViewModel_MAN_DCC_MODE
        Private ReadOnly _PCDModalCmd As PCDLRN.ModalCmd
        Sub New(PCDModalCmd As PCDLRN.ModalCmd)
            _PCDModalCmd = PCDModalCmd
        End Sub

        <Category("ManDCCMode")>
        Public ReadOnly Property ManDCCMode As String
            Get
                Return _PCDModalCmd.ManDCCMode.ToString
            End Get
        End Property

    End Class

    <DisplayName("CHECK_DISTANCE")>
    Public Class ViewModel_CHECK_DISTANCE
        Private ReadOnly _PCDModalCmd As PCDLRN.ModalCmd
        Sub New(PCDModalCmd As PCDLRN.ModalCmd)
            _PCDModalCmd = PCDModalCmd
        End Sub

        <Category("CHECK_DISTANCE")>
        Public ReadOnly Property CheckDistance As String
            Get
                ' ToString on the Double uses the current culture, so the decimal separator
                ' follows the machine's settings.
                Return _PCDModalCmd.DISTANCE.ToString
            End Get
        End Property

        <Category("CHECK_DISTANCE")>
        Public ReadOnly Property FindHolePercent As String
            Get
                ' Read as text from the owning Command rather than from ModalCmd: the constant
                ' field ID is cast to ENUM_FIELD_TYPES and queried with index 0.
                Dim aParent As Command = _PCDModalCmd.Parent
                Const aFieldID As Short = 460
                Return aParent.GetText(CType(aFieldID, PCDLRN.ENUM_FIELD_TYPES), 0)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Fallback for modal types that have no dedicated class; it shows every modal setting this
    ''' file reads.
    ''' </summary>
    <DisplayName("ALLMODALS")>
    Public Class ViewModel_ALLMODALS

        Private ReadOnly _PCDModalCmd As PCDLRN.ModalCmd
        Sub New(PCDModalCmd As PCDLRN.ModalCmd)
            _PCDModalCmd = PCDModalCmd
        End Sub

        <Category("ALLMODALS")>
        Public ReadOnly Property ClearPlane As String
            Get
                Return _PCDModalCmd.ClearPlane.ToString
            End Get
        End Property

        <Category("ALLMODALS")>
        Public ReadOnly Property Digits As Integer
            Get
                Return _PCDModalCmd.Digits
            End Get
        End Property

        <Category("ALLMODALS")>
        Public ReadOnly Property DISTANCE As String
            Get
                Return _PCDModalCmd.DISTANCE.ToString
            End Get
        End Property

        <Category("ALLMODALS")>
        Public ReadOnly Property Distance2 As String
            Get
                Return _PCDModalCmd.Distance2.ToString
            End Get
        End Property

        <Category("ALLMODALS")>
        Public ReadOnly Property ManDCCMode As String
            Get
                Return _PCDModalCmd.ManDCCMode.ToString
            End Get
        End Property

        <Category("ALLMODALS")>
        Public ReadOnly Property Name As String
            Get
                Return _PCDModalCmd.Name.ToString
            End Get
        End Property

        ''' <summary>
        ''' Named _On because On is a Visual Basic keyword; DisplayName restores the label "On" in
        ''' the grid.
        ''' </summary>
        <Category("ALLMODALS"), DisplayName("On")>
        Public ReadOnly Property _On As Boolean
            Get
                Return _PCDModalCmd.On
            End Get
        End Property

        <Category("ALLMODALS")>
        Public ReadOnly Property PassPlane As String
            Get
                Return _PCDModalCmd.PassPlane.ToString
            End Get
        End Property

        <Category("ALLMODALS")>
        Public ReadOnly Property RMeasMode As String
            Get
                Return _PCDModalCmd.RMeasMode.ToString
            End Get
        End Property

        <Category("ALLMODALS")>
        Public ReadOnly Property Speed As Double
            Get
                Return _PCDModalCmd.Speed
            End Get
        End Property

        <Category("ALLMODALS")>
        Public ReadOnly Property Workplane As String
            Get
                Return _PCDModalCmd.Workplane.ToString
            End Get
        End Property

    End Class

End Namespace
