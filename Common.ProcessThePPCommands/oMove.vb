''' <summary>
''' Implements PCDLRN.IMoveCmd as a standalone holder for a move command's values. The Command
''' constructor reads the command's MoveCommand and takes its XYZ, Direction and Angle from it. IJK
''' is not read from the command, so it stays the PointDataClass created with the object. The
''' parameterless constructor leaves XYZ and IJK as fresh PointDataClass instances, Direction at its
''' default and Angle at 0. A command whose MoveCommand is Nothing fails on the first access to
''' move.XYZ.
''' </summary>
Public Class oMove
    Implements PCDLRN.IMoveCmd
 
    PUBLIC PROPERTY Angle As Double Implements PCDLRN.IMoveCmd.Angle

    Public Property Direction As PCDLRN.MOVEDIRECTION Implements PCDLRN.IMoveCmd.Direction
    Protected _IJK As PCDLRN.PointData = New PCDLRN.PointDataClass()
    Public Property IJK As PCDLRN.PointData Implements PCDLRN.IMoveCmd.IJK
        Get
            Return _IJK
        End Get
        Set(value As PCDLRN.PointData)
            _IJK = value
        End Set
    End Property

    Public Property NewTip As String Implements PCDLRN.IMoveCmd.NewTip
        Get
            Throw New Exception("Not yet implemented")
        End Get
        Set(value As String)

        End Set
    End Property

    Public Property OldTip As String Implements PCDLRN.IMoveCmd.OldTip
        Get
            Throw New Exception("Not yet implemented")
        End Get
        Set(value As String)

        End Set
    End Property

    Public Property Parent As PCDLRN.Command Implements PCDLRN.IMoveCmd.Parent
        Get
            Throw New Exception("Not yet implemented")
        End Get
        Set(value As PCDLRN.Command)

        End Set
    End Property
    Protected _XYZ As PCDLRN.PointData = New PCDLRN.PointDataClass()

    Public Property XYZ As PCDLRN.PointData Implements PCDLRN.IMoveCmd.XYZ
        Get
            Return _XYZ
        End Get
        Set(value As PCDLRN.PointData)
            _XYZ = value
        End Set
    End Property

    Public Property XYZEnd As PCDLRN.PointData Implements PCDLRN.IMoveCmd.XYZEnd
        Get
            Throw New Exception("Not yet implemented")
        End Get
        Set(value As PCDLRN.PointData)

        End Set
    End Property

    Public Property XYZStart As PCDLRN.PointData Implements PCDLRN.IMoveCmd.XYZStart
        Get
            Throw New Exception("Not yet implemented")
        End Get
        Set(value As PCDLRN.PointData)

        End Set
    End Property

    Public Sub New()

    End Sub

    Public Sub New(Cmd As PCDLRN.Command)
        Dim move As PCDLRN.MoveCmd = Cmd.MoveCommand
        XYZ = move.XYZ
        Direction = move.Direction
        Angle = move.Angle
    End Sub

End Class
