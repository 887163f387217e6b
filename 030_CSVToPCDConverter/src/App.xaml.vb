''' <summary>
''' The converter's application: its resources are in App.xaml; MainWindow.xaml is the start window.
''' </summary>
Partial Public Class App
    Inherits Application

End Class
