' Tree node for a move command that reads its target point from the MoveCmd and shows X, Y and Z
' as child nodes. The constructor passes True to the base. LoadChildren replaces the dummy child
' with three leaf nodes that hold the coordinates as they were at load time.
Imports System.ComponentModel
Imports System.Windows
Imports Common.PCDWrapper
Imports PCDLRN

Namespace ViewModel_TreeView

    Public Class ViewModel_PCDMoveCommand

        Inherits ViewModel_PCDCommand_Base

        Private ReadOnly _PCDMove As MoveCmd
        Private ReadOnly _PCDCmd As Command

        Public Sub New(PCDCmd As Command, parent As ViewModel_TreeView_Base)
            MyBase.New(PCDCmd, parent, True)
            _PCDCmd = PCDCmd
            _PCDMove = PCDCmd.MoveCommand
        End Sub


        ''' <summary>
        ''' Each read wraps the current XYZ point in a new Wrapper_PCDPointData.
        ''' </summary>
        Public ReadOnly Property XYZ() As Wrapper_PCDPointData
            Get
                Return New Wrapper_PCDPointData(_PCDMove.XYZ)
            End Get
        End Property
        Public ReadOnly Property X() As Double
            Get
                Return _PCDMove.XYZ.X
            End Get
        End Property
        Public ReadOnly Property Y() As Double
            Get
                Return _PCDMove.XYZ.Y
            End Get
        End Property
        Public ReadOnly Property Z() As Double
            Get
                Return _PCDMove.XYZ.Z
            End Get
        End Property

        Protected Overrides Sub LoadChildren()
            Try
                ' Children is cleared only when it holds the dummy placeholder.
                If Me.HasDummyChild Then
                    Children.Clear()

                End If
                ' The coordinates are copied as Double values, so the leaf nodes do not follow
                ' later changes to the move point.
                Me.Children.Add(New ViewModel_Property_X(Me.X, Me))
                Me.Children.Add(New ViewModel_Property_Y(Me.Y, Me))
                Me.Children.Add(New ViewModel_Property_Z(Me.Z, Me))

            Catch ex As Exception
                MessageBox.Show(ex.Message, $"ViewModel_PCDMoveCommand - LoadChildren()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub


    End Class

End Namespace
