' Groups the status bar's parts: a main-activity text box, timer and progress text boxes, and a
' progress bar. Each part can be replaced through a property that raises PropertyChanged. The
' status bar keeps a reference to the main window view model, so it can show that window's zoom.
' ViewModel_MainWindow creates it during its own initialization and passes itself in.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Media

Public Class ViewModel_StatusBar : Implements INotifyPropertyChanged

    ''' <summary>
    ''' Owner view model, set once in the constructor and read on every ScaleTransform access.
    ''' </summary>
    Dim i_VM_MainWindow As ViewModel_MainWindow

    ''' <summary>
    ''' Only the main-activity text box is made visible explicitly; the timer and progress texts
    ''' start empty, and the progress bar starts hidden.
    ''' </summary>
    Public Sub New(ByRef _ViewModel_MainWindow As ViewModel_MainWindow)
        Try
            i_VM_MainWindow = _ViewModel_MainWindow
            _Hauptaktivität = New ViewModel_TextBox
            Me._Hauptaktivität.Visibility = Visibility.Visible
            _Timer = New ViewModel_TextBox
            Me._Timer.Text = String.Empty
            _Progress = New ViewModel_TextBox
            Me._Progress.Text = String.Empty
            _ProgressBar = New ViewModel_ProgressBar
            ' Repeats the hidden state already set by the ViewModel_ProgressBar constructor.
            Me._ProgressBar.Visibility = Visibility.Hidden
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ViewModel_StatusBar - Sub New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    Protected _Hauptaktivität As ViewModel_TextBox
    Public Property Hauptaktivität As ViewModel_TextBox
        Get
            Return Me._Hauptaktivität
        End Get
        Set(value As ViewModel_TextBox)
            Me._Hauptaktivität = value
            OnPropertyChanged("Hauptaktivität")
        End Set
    End Property


    Protected _Timer As ViewModel_TextBox
    Public Property Timer As ViewModel_TextBox
        Get
            Return Me._Timer
        End Get
        Set(value As ViewModel_TextBox)
            Me._Timer = value
            OnPropertyChanged("Timer")
        End Set
    End Property

    Protected _Progress As ViewModel_TextBox
    Public Property Progress As ViewModel_TextBox
        Get
            Return Me._Progress
        End Get
        Set(value As ViewModel_TextBox)
            Me._Progress = value
            OnPropertyChanged("Progress")
        End Set
    End Property

    Protected _ProgressBar As ViewModel_ProgressBar
    Public Property ProgressBar As ViewModel_ProgressBar
        Get
            Return Me._ProgressBar
        End Get
        Set(value As ViewModel_ProgressBar)
            Me._ProgressBar = value
            OnPropertyChanged("ProgressBar")
        End Set
    End Property

    ''' <summary>
    ''' Returns the main window's current transform. SliderValue changes the ScaleX and ScaleY of
    ''' that same object, so zoom applies to the status bar too. This class raises no notification
    ''' for this property itself.
    ''' </summary>
    Public ReadOnly Property ScaleTransform As ScaleTransform
        Get
            Return i_VM_MainWindow.ScaleTransform
        End Get
    End Property

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

End Class
