Imports Xunit

''' <summary>
''' For a test whose path names WPF types, which Mono cannot load: it runs where WPF loads
''' (Windows) and is skipped elsewhere. 008's test project compiles this file too.
''' </summary>
Public NotInheritable Class WhereWpfLoadsFactAttribute
    Inherits FactAttribute
    Public Sub New()
        If Type.GetType("System.Windows.MessageBox, PresentationFramework, Version=4.0.0.0, Culture=neutral, PublicKeyToken=31bf3856ad364e35") Is Nothing Then
            Skip = "WPF (PresentationFramework) does not load here"
        End If
    End Sub
End Class
