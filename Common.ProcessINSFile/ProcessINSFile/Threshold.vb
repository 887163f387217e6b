Namespace ProcessINSFile
  ''' <summary>
  ''' Thresholds for INS file
  ''' </summary>
  Public Class THRESHOLD

    ''' <summary>
    ''' These are shared and settable, so a change affects every user in the process.
    ''' </summary>
    Public Shared Property COORD As Double = 0.001

    Public Shared Property VECTOR As Double = 0.00001

    Public Shared Property FLIPPED As Double = 0.1

  End Class
End Namespace
