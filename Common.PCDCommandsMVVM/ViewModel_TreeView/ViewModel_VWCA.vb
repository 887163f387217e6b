' Wraps a single PCDLRN command as a tree node whose values come from a VW_CA model. The
' constructor hands the command to the base class, fills the model from the command, and only then
' keeps the command itself. The getters pass model values through, while Type reads toolkit data
' straight from the command. LoadChildren removes any dummy child and adds one node for the
' command's toolkit-internal commands. Errors in construction or child loading are shown in a
' message box instead of being thrown to the caller.
Imports Common.PCDCommandsMVVM.ViewModel_TreeView
Imports Common.ProcessINSFile.ProcessINSFile
Imports PCDLRN
Imports System.ComponentModel
Imports System.Windows

Namespace ViewModel_TreeView
    Public Class ViewModel_VWCA
        Inherits ViewModel_PCDCommand_Base

        Private ReadOnly _VWCA As VW_CA
        Private ReadOnly _PCDCmd As PCDLRN.Command

        Private ReadOnly i_AsyncWorker As BackgroundWorker = Nothing

        ''' <summary>
        ''' Leaves the model and command fields Nothing, so only members that do not touch them can
        ''' be used on such an instance.
        ''' </summary>
        Public Sub New()
            Exit Sub
        End Sub

        Public Sub New(ByVal PCDCmd As Command,
                       ByVal parent As ViewModel_TreeView_Base)
            MyBase.New(PCDCmd, parent, True)

            Try
                ' The model gets a fresh settings object. If the constructor or the read throws,
                ' the catch shows the message and _PCDCmd is never set, so it stays Nothing.
                _VWCA = New VW_CA(New oCSVSettings)

                '...PCDCMD ist die/das Original VWCR_…
                '....IVWFeature.Read_FromCommand_…
                _VWCA.Read_FromCommand_VWHoleFeature(PCDCmd, Nothing)
                _PCDCmd = PCDCmd

            Catch ex As Exception
                Dim caption = String.Format("{0} - {1}", "ViewModel_VWCA", "Sub New()")
                MessageBox.Show(ex.Message, caption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Sub

        Public ReadOnly Property Type As String
            Get
                ' Toolkit data under the key VWMP gives the type. A missing or empty value becomes
                ' "UNKNOWN", so the getter never returns an empty string.
                Dim wTyp As String = CStr(_PCDCmd.GetToolkitData("VWMP"))
                If String.IsNullOrEmpty(wTyp) Then wTyp = "UNKNOWN"
                Return wTyp
            End Get
        End Property
        Public ReadOnly Property ID As String
            Get
                Return _VWCA.ID
            End Get
        End Property
        Public ReadOnly Property Feature As ViewModel_VWPoint
            Get
                ' Builds a new ViewModel_VWPoint on every read, so two reads never return the same
                ' instance.
                Return New ViewModel_VWPoint(_PCDCmd, _VWCA.Feature)
            End Get
        End Property
        Public ReadOnly Property HOLE_Search As Integer
            Get
                Return _VWCA.HOLE_Search
            End Get
        End Property
        Public ReadOnly Property SafeDistance As Double
            Get
                Return _VWCA.SafeDistance
            End Get
        End Property
        Public ReadOnly Property StartAngle As Double
            Get
                ' StartAngle and the diameters come from VW_CA itself. The other values are those
                ' of its base class VW_HOLE.
                Return _VWCA.StartAngle
            End Get
        End Property
        Public ReadOnly Property ShortDepth As Double
            Get
                Return _VWCA.ShortDepth
            End Get
        End Property
        Public ReadOnly Property LongDepth As Double
            Get
                Return _VWCA.LongDepth
            End Get
        End Property
        Public ReadOnly Property ShortSpacer As Double
            Get
                Return _VWCA.ShortSpacer
            End Get
        End Property
        Public ReadOnly Property LongSpacer As Double
            Get
                Return _VWCA.LongSpacer
            End Get
        End Property
        Public ReadOnly Property SafeMovePnt As oXYZ
            Get
                Return _VWCA.SafeMovePnt
            End Get
        End Property

        Public ReadOnly Property MeasDiameter As Double
            Get
                Return _VWCA.MeasDiameter
            End Get
        End Property
        Public ReadOnly Property TheoDiameter As Double
            Get
                Return _VWCA.TheoDiameter
            End Get
        End Property


        '
        '
        ' LoadChildren...
        Protected Overrides Sub LoadChildren()
            Try
                ' The dummy child is removed before the real node is added, so the placeholder
                ' never sits beside it.
                If Me.HasDummyChild Then
                    Me.Children.Clear()
                End If

                '...VMs for Subnodes/Children
                Dim vmToolkit = New ViewModel_PCDToolkitInternalCommands(_PCDCmd.ToolkitInternalCommands, Me)
                If vmToolkit IsNot Nothing Then Me.Children.Add(vmToolkit)

            Catch ex As Exception
                Dim caption = String.Format("{0} - {1}", "ViewModel_VWCA", "LoadChildren")
                MessageBox.Show(ex.Message, caption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Sub
    End Class
End Namespace
