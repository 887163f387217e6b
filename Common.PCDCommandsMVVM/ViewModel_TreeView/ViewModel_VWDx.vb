' Wraps one PCDLRN command as a tree node backed by a VW_DG model, exposing its hole values plus
' measured and theoretical width and length. The constructor passes the command to the base class,
' reads the command into the model, and stores the command only once the read has returned.
' Getters forward model values, and Feature wraps the model's feature point anew on each access.
' LoadChildren swaps any dummy child for one node holding the command's toolkit-internal commands.
' Exceptions from construction and child loading end in a message box.
Imports Common.PCDCommandsMVVM.ViewModel_TreeView
Imports Common.ProcessINSFile.ProcessINSFile
Imports PCDLRN
Imports System.ComponentModel
Imports System.Windows

Namespace ViewModel_TreeView
    Public Class ViewModel_VWDx

        Inherits ViewModel_PCDCommand_Base

        Private ReadOnly _VWDx As VW_DG
        Private ReadOnly _PCDCmd As PCDLRN.Command

        Private ReadOnly i_AsyncWorker As BackgroundWorker = Nothing

        ''' <summary>
        ''' Takes no base-class arguments and builds no model, so both fields stay Nothing. Getters
        ''' and LoadChildren need an instance built by the other constructor.
        ''' </summary>
        Public Sub New()
            Exit Sub
        End Sub

        Public Sub New(ByVal PCDCmd As Command,
                       ByVal parent As ViewModel_TreeView_Base)
            MyBase.New(PCDCmd, parent, True)

            Try
                ' A new settings object is given to the model. Should the read throw, the message
                ' box appears and _PCDCmd remains Nothing.
                _VWDx = New VW_DG(New oCSVSettings)

                '...PCDCMD ist die/das Original VWCR_…
                '....IVWFeature.Read_FromCommand_…
                _VWDx.Read_FromCommand_VWHoleFeature(PCDCmd, Nothing)
                _PCDCmd = PCDCmd

            Catch ex As Exception
                Dim caption = String.Format("{0} - {1}", "ViewModel_VWDx", "Sub New()")
                MessageBox.Show(ex.Message, caption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Sub

        Public ReadOnly Property Type As String
            Get
                ' Reads the model's ID, not toolkit data, so Type and ID always return the same
                ' string.
                Return _VWDx.ID
            End Get
        End Property
        Public ReadOnly Property ID As String
            Get
                Return _VWDx.ID
            End Get
        End Property

        Public ReadOnly Property Feature As ViewModel_VWPoint
            Get
                ' Every access creates a separate ViewModel_VWPoint for the model's feature point.
                Return New ViewModel_VWPoint(_PCDCmd, _VWDx.Feature)
            End Get
        End Property
        Public ReadOnly Property HOLE_Search As Integer
            Get
                Return _VWDx.HOLE_Search
            End Get
        End Property
        Public ReadOnly Property SafeDistance As Double
            Get
                Return _VWDx.SafeDistance
            End Get
        End Property
        Public ReadOnly Property ShortDepth As Double
            Get
                Return _VWDx.ShortDepth
            End Get
        End Property
        Public ReadOnly Property LongDepth As Double
            Get
                Return _VWDx.LongDepth
            End Get
        End Property
        Public ReadOnly Property ShortSpacer As Double
            Get
                Return _VWDx.ShortSpacer
            End Get
        End Property
        Public ReadOnly Property LongSpacer As Double
            Get
                Return _VWDx.LongSpacer
            End Get
        End Property
        Public ReadOnly Property SafeMovePnt As oXYZ
            Get
                Return _VWDx.SafeMovePnt
            End Get
        End Property

        ''' <summary>
        ''' Width and length come from VW_DG itself. The hole values are those of its base class
        ''' VW_HOLE.
        ''' </summary>
        Public ReadOnly Property MeasWidth As Double
            Get
                Return _VWDx.MeasWidth
            End Get
        End Property
        Public ReadOnly Property TheoWidth As Double
            Get
                Return _VWDx.TheoWidth
            End Get
        End Property
        Public ReadOnly Property MeasLength As Double
            Get
                Return _VWDx.MeasLength
            End Get
        End Property
        Public ReadOnly Property TheoLength As Double
            Get
                Return _VWDx.TheoLength
            End Get
        End Property


        '
        '
        ' LoadChildren...
        Protected Overrides Sub LoadChildren()
            Try
                ' When the dummy child is present, the whole collection is cleared, not just the
                ' dummy.
                If Me.HasDummyChild Then
                    Me.Children.Clear()
                End If

                '...VMs for Subnodes/Children
                Dim vmToolkit = New ViewModel_PCDToolkitInternalCommands(_PCDCmd.ToolkitInternalCommands, Me)
                ' Only a single child is added: the node for the command's toolkit-internal
                ' commands, after any dummy child has been cleared.
                If vmToolkit IsNot Nothing Then Me.Children.Add(vmToolkit)

            Catch ex As Exception
                Dim caption = String.Format("{0} - {1}", "ViewModel_VWDx", "LoadChildren")
                MessageBox.Show(ex.Message, caption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Sub

    End Class
End Namespace
