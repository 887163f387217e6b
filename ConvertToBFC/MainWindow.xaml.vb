Imports ConvertToBFC_NS.ViewModel

''' <summary>
''' The main window; its DataContext is the ViewModel_MainWindow made here, which parses the
''' command line. Once the window is shown, a usable command line starts the conversion.
''' </summary>
Class MainWindow
    Private ReadOnly VM_MainWindow As ViewModel_MainWindow

    Public Sub New()
        InitializeComponent()
        VM_MainWindow = New ViewModel_MainWindow With {.Window = Me}
        Me.DataContext = VM_MainWindow
    End Sub

    Private Sub MainWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If VM_MainWindow.IsCommandLineHasError = False Then VM_MainWindow.ConvertToBFC()
    End Sub
End Class
