' Holds the bindable state of a progress bar: visibility, indeterminate mode and the Minimum,
' Maximum and Value range. Each property raises PropertyChanged when set. The bar starts hidden,
' with Minimum, Maximum and Value all 0 until a caller sets them. Nothing here links Value to the
' range or to visibility; callers set each one themselves.
Imports System.ComponentModel
Imports System.Windows

Public Class ViewModel_ProgressBar : Implements INotifyPropertyChanged
    Public Sub New()
        Try
            ' Replaces the default from the field initializer, which is Visible because that enum
            ' member has the value 0.
            Me._Visibility = Visibility.Hidden
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ViewModel_StatusBar - Sub New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    Protected _IsIndeterminate As Boolean
    Public Property IsIndeterminate As Boolean
        Get
            Return Me._IsIndeterminate
        End Get
        Set(value As Boolean)
            Me._IsIndeterminate = value
            OnPropertyChanged("IsIndeterminate")
        End Set
    End Property

    ''' <summary>
    ''' New on an enum yields its zero value; the constructor overwrites it.
    ''' </summary>
    Protected _Visibility As New Visibility
    Public Property Visibility As Visibility
        Get
            Return Me._Visibility
        End Get
        Set(value As Visibility)
            Me._Visibility = value
            OnPropertyChanged("Visibility")
        End Set
    End Property

    Protected _Minimum As Double
    Public Property Minimum As Double
        Get
            Return Me._Minimum
        End Get
        Set(value As Double)
            Me._Minimum = value
            OnPropertyChanged("Minimum")
        End Set
    End Property


    Protected _Maximum As Double
    Public Property Maximum As Double
        Get
            Return Me._Maximum
        End Get
        Set(value As Double)
            Me._Maximum = value
            OnPropertyChanged("Maximum")
        End Set
    End Property


    ''' <summary>
    ''' Value is stored as given; nothing here keeps it between Minimum and Maximum or sets it from
    ''' IsIndeterminate.
    ''' </summary>
    Protected _Value As Double
    Public Property Value As Double
        Get
            Return Me._Value
        End Get
        Set(value As Double)
            Me._Value = value
            OnPropertyChanged("Value")
        End Set
    End Property

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

End Class
