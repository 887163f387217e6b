' Wraps one PCDLRN command as a tree node backed by a ClsVWStandardPart model. The single
' constructor passes the command to the base class, fills the model from it and then keeps the
' command, and each getter forwards one model value. Type is the model's MP value, Feature builds
' a new ViewModel_VWPoint per access, and LoadChildren replaces any dummy child with a node for
' the command's toolkit-internal commands. Errors are shown in a message box rather than thrown.
Imports Common.PCDCommandsMVVM.ViewModel_TreeView
Imports Common.ProcessINSFile.ProcessINSFile
Imports PCDLRN
Imports System.ComponentModel
Imports System.Windows

Namespace ViewModel_TreeView

    Public Class ViewModel_VWLx
        Inherits ViewModel_PCDCommand_Base

        Private ReadOnly _VWLx As ClsVWStandardPart
        Private ReadOnly _PCDCmd As PCDLRN.Command

        Private ReadOnly i_AsyncWorker As BackgroundWorker = Nothing


        Public Sub New(ByVal PCDCmd As Command,
                       ByVal parent As ViewModel_TreeView_Base)
            MyBase.New(PCDCmd, parent, True)

            Try
                ' The model is created with fresh settings before the read. If either throws, the
                ' message box is shown and _PCDCmd stays Nothing.
                _VWLx = New ClsVWStandardPart(New oCSVSettings)

                '...PCDCMD ist die/das Original VWCR_…
                '....IVWFeature.Read_FromCommand_…
                _VWLx.Read_FromCommand_VWHoleFeature(PCDCmd, Nothing)
                _PCDCmd = PCDCmd

            Catch ex As Exception
                Dim caption = String.Format("{0} - {1}", "ViewModel_VWLx", "Sub New()")
                MessageBox.Show(ex.Message, caption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Sub


        Public ReadOnly Property Type As String
            Get
                ' Type comes from the model's MP member rather than from the command's toolkit
                ' data.
                Return _VWLx.MP
            End Get
        End Property
        Public ReadOnly Property ID As String
            Get
                Return _VWLx.ID
            End Get
        End Property


        Public ReadOnly Property Feature As ViewModel_VWPoint
            Get
                ' Each read constructs a new ViewModel_VWPoint around the model's feature point.
                Return New ViewModel_VWPoint(_PCDCmd, _VWLx.Feature)
            End Get
        End Property
        Public ReadOnly Property HOLE_Search As Integer
            Get
                Return _VWLx.HOLE_Search
            End Get
        End Property
        Public ReadOnly Property SafeDistance As Double
            Get
                Return _VWLx.SafeDistance
            End Get
        End Property
        Public ReadOnly Property ShortDepth As Double
            Get
                Return _VWLx.ShortDepth
            End Get
        End Property
        Public ReadOnly Property LongDepth As Double
            Get
                Return _VWLx.LongDepth
            End Get
        End Property
        Public ReadOnly Property ShortSpacer As Double
            Get
                Return _VWLx.ShortSpacer
            End Get
        End Property
        Public ReadOnly Property LongSpacer As Double
            Get
                Return _VWLx.LongSpacer
            End Get
        End Property
        Public ReadOnly Property SafeMovePnt As oXYZ
            Get
                Return _VWLx.SafeMovePnt
            End Get
        End Property


        '
        '
        ' LoadChildren...
        Protected Overrides Sub LoadChildren()
            Try
                ' Any dummy child is cleared first, so the toolkit node is not listed after the
                ' placeholder.
                If Me.HasDummyChild Then
                    Me.Children.Clear()
                End If

                '...VMs for Subnodes/Children
                Dim vmToolkit = New ViewModel_PCDToolkitInternalCommands(_PCDCmd.ToolkitInternalCommands, Me)
                ' Adds exactly one child, the node for the command's toolkit-internal commands.
                If vmToolkit IsNot Nothing Then Me.Children.Add(vmToolkit)

            Catch ex As Exception
                Dim caption = String.Format("{0} - {1}", "ViewModel_VWLx", "LoadChildren")
                MessageBox.Show(ex.Message, caption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Sub
    End Class
End Namespace
