Namespace Common.Constants

    ''' <summary>
    ''' Key names of the docking presentation; 001 imports it as Keys and so far names no key.
    ''' </summary>
    Public NotInheritable Class Keys

        Private Sub New()
        End Sub

    End Class

End Namespace
