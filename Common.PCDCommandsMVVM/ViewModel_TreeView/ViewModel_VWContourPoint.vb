' Wraps one contour-point command as a tree node. The constructor takes the command out of its
' wrapper and reads it into a VWContourPoint model. It then builds a ViewModel_VWPoint for each of
' the seven sub-points the model holds, leaving a property Nothing where the model has no point.
' Type reads toolkit data from the command, ID and SafeMovePnt come from the model, and
' LoadChildren adds one node for the command's toolkit-internal commands. Failures are reported in
' a message box, not thrown.
Imports Common.PCDCommandsMVVM.ViewModel_TreeView
Imports Common.PCDWrapper
Imports Common.ProcessINSFile.ProcessINSFile
Imports PCDLRN
Imports System.ComponentModel
Imports System.Windows

Namespace ViewModel_TreeView
    Public Class ViewModel_VWContourPoint
        Inherits ViewModel_PCDCommand_Base

        ''' <summary>
        ''' Created with the instance, so the model is never Nothing even when the read below fails.
        ''' </summary>
        Private ReadOnly _ContourPoint As VWContourPoint = New VWContourPoint
        Private ReadOnly _PCDCmd As Command

#Region "ctor"
        '
        '
        Public Sub New()
            MyBase.New()
            Exit Sub
        End Sub
        Public Sub New(_wPCDCmd As ClsCommandWrapper,
                       parent As ViewModel_TreeView_Base,
                       _AsyncWorker As BackgroundWorker)

            Call MyBase.New(_wPCDCmd, parent, True)

            Try

                ' The worker and the unwrapped command are stored before the read, so both are set
                ' even if reading or point building throws.
                Me.AsyncWorker = _AsyncWorker
                _PCDCmd = _wPCDCmd.Cmd

                Me._ContourPoint.Read_VWContourPoint_FromCommand(PCDCmd)

                ' IIf evaluates both branches, so a ViewModel_VWPoint is constructed even for a
                ' missing point, but the property still receives Nothing in that case. An
                ' exception here skips the remaining points, which stay Nothing.
                Me.PPP1 = IIf(Me._ContourPoint.PPP1 IsNot Nothing, New ViewModel_VWPoint(_wPCDCmd, Me._ContourPoint.PPP1), Nothing)
                Me.PPP2 = IIf(Me._ContourPoint.PPP2 IsNot Nothing, New ViewModel_VWPoint(_wPCDCmd, Me._ContourPoint.PPP2), Nothing)

                Me.DP1 = IIf(Me._ContourPoint.DP1 IsNot Nothing, New ViewModel_VWPoint(_wPCDCmd, Me._ContourPoint.DP1), Nothing)
                Me.DP2 = IIf(Me._ContourPoint.DP2 IsNot Nothing, New ViewModel_VWPoint(_wPCDCmd, Me._ContourPoint.DP2), Nothing)
                Me.DP3 = IIf(Me._ContourPoint.DP3 IsNot Nothing, New ViewModel_VWPoint(_wPCDCmd, Me._ContourPoint.DP3), Nothing)
                Me.DP4 = IIf(Me._ContourPoint.DP4 IsNot Nothing, New ViewModel_VWPoint(_wPCDCmd, Me._ContourPoint.DP4), Nothing)
                Me.DP5 = IIf(Me._ContourPoint.DP5 IsNot Nothing, New ViewModel_VWPoint(_wPCDCmd, Me._ContourPoint.DP5), Nothing)

            Catch ex As Exception
                Dim caption = String.Format("{0} - {1}", "ViewModel_VWContourPoint", "Sub New()")
                MessageBox.Show(ex.Message, caption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub
#End Region

        Public ReadOnly Property Type As String
            Get
                Dim wTyp As String = CStr(_PCDCmd.GetToolkitData("VWMP"))
                ' Comparing with "" is also true for Nothing in Visual Basic, so a missing VWMP
                ' entry reports "UNKNOWN" as well.
                If wTyp = "" Then wTyp = "UNKNOWN"
                Return wTyp
            End Get
        End Property
        Public ReadOnly Property ID As String
            Get
                Return Me._ContourPoint.ID
            End Get
        End Property
        Public ReadOnly Property SafeMovePnt As oXYZ
            Get
                Return Me._ContourPoint.SafeMovePnt
            End Get
        End Property

        Public Property PPP1 As ViewModel_VWPoint
        Public Property PPP2 As ViewModel_VWPoint
        Public Property DP1 As ViewModel_VWPoint
        Public Property DP2 As ViewModel_VWPoint
        Public Property DP3 As ViewModel_VWPoint
        Public Property DP4 As ViewModel_VWPoint
        Public Property DP5 As ViewModel_VWPoint

        '
        '
        ' LoadChildren...
        Protected Overrides Sub LoadChildren()
            Try
                If Me.HasDummyChild Then
                    Me.Children.Clear()
                End If

                Dim _statusbarInfo = Me.StatusbarInfo

                '...VMs for Subnodes/Children
                Dim vmToolkit = New ViewModel_PCDToolkitInternalCommands(_PCDCmd.ToolkitInternalCommands, Me)
                If vmToolkit IsNot Nothing Then Me.Children.Add(vmToolkit)

            Catch ex As Exception
                MessageBox.Show(ex.Message, "ViewModel_VWContourPoint - LoadChildren()",
                                MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub


    End Class


End Namespace
