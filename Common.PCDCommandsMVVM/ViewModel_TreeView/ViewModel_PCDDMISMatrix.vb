' A tree node that shows a DMIS matrix as display text. It stores only the matrix, reads it again
' on every property access, and turns each axis and the offset into fixed-width strings held in
' small string-only holder classes. No command is stored, so the node has nothing of its own
' beyond the matrix values.
Namespace ViewModel_TreeView
Public Class ViewModel_PCDDMISMatrix
    Inherits ViewModel_TreeView_Base

    Private ReadOnly _PCDDMISMatrix As PCDLRN.DmisMatrix
    Private ReadOnly _PCDCmd As PCDLRN.Command

    ''' <summary>
    ''' Only the matrix is kept; the parent goes to the base constructor with False, and no command
    ''' is passed or stored.
    ''' </summary>
    Sub New(PCDDMISMatrix As PCDLRN.DmisMatrix, ByVal parent As ViewModel_TreeView_Base)
        MyBase.New(parent, False)
        _PCDDMISMatrix = PCDDMISMatrix
    End Sub

    Public ReadOnly Property ID As String
        Get
            ' The node is built from a matrix alone and gets no command, so it has no ID.
            Return _PCDCmd?.ID
        End Get
    End Property

    Public ReadOnly Property PrimaryAxis As IJK
        Get
            ' Each component is formatted with "N6" (six decimals, current culture) and
            ' left-padded to width 10 so the columns line up; e.g. 0.5 becomes "0.500000" and then
            ' gains two leading spaces. The secondary and tertiary axes repeat this pattern.
            Return New IJK With {
                .I = _PCDDMISMatrix.PrimaryAxis.I.ToString("N6").PadLeft(10),
                .J = _PCDDMISMatrix.PrimaryAxis.J.ToString("N6").PadLeft(10),
                .K = _PCDDMISMatrix.PrimaryAxis.K.ToString("N6").PadLeft(10)
            }
        End Get
    End Property

    Public ReadOnly Property SecondaryAxis As IJK
        Get
            Return New IJK With {
                .I = _PCDDMISMatrix.SecondaryAxis.I.ToString("N6").PadLeft(10),
                .J = _PCDDMISMatrix.SecondaryAxis.J.ToString("N6").PadLeft(10),
                .K = _PCDDMISMatrix.SecondaryAxis.K.ToString("N6").PadLeft(10)
            }
        End Get
    End Property

    Public ReadOnly Property TertiaryAxis() As IJK
        Get
            Return New IJK With {
                .I = _PCDDMISMatrix.TertiaryAxis.I.ToString("N6").PadLeft(10),
                .J = _PCDDMISMatrix.TertiaryAxis.J.ToString("N6").PadLeft(10),
                .K = _PCDDMISMatrix.TertiaryAxis.K.ToString("N6").PadLeft(10)
            }
        End Get
    End Property

    Public ReadOnly Property Offset() As XYZ
        Get
            ' The offset uses three decimals and then removes commas, so under a culture that
            ' groups with commas 1234.5 gives "1,234.500", which becomes "1234.500" padded to
            ' width 10.
            Return New XYZ With {
                .X = _PCDDMISMatrix.Offset.X.ToString("N3").PadLeft(10).Replace(",", ""),
                .Y = _PCDDMISMatrix.Offset.Y.ToString("N3").PadLeft(10).Replace(",", ""),
                .Z = _PCDDMISMatrix.Offset.Z.ToString("N3").PadLeft(10).Replace(",", "")
            }
        End Get
    End Property


End Class

''' <summary>
''' XYZ and IJK hold already formatted strings rather than numbers, so bound views show the padded
''' text exactly as built.
''' </summary>
Public Class XYZ
    Public Property X As String
    Public Property Y As String
    Public Property Z As String
End Class

Public Class IJK
    Public Property I As String
    Public Property J As String
    Public Property K As String
End Class

End Namespace
