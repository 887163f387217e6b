Imports System.ComponentModel
Imports System.Windows

''' <summary>
''' State for a bound text field of the status bar: its text and its visibility.
''' </summary>
Public Class ViewModel_TextBox : Implements INotifyPropertyChanged

    ''' <summary>
    ''' Derived classes that assign this field directly skip the setter, so bound views are not told
    ''' of the change.
    ''' </summary>
    Protected _Text As String
    Public Property Text As String
        Get
            Return Me._Text
        End Get
        Set(value As String)
            Me._Text = value
            ' Raised on every assignment, even when the value is unchanged, and the name literal
            ' must match the property for a binding to refresh.
            OnPropertyChanged("Text")
        End Set
    End Property

    Protected _Visibility As Visibility
    Public Property Visibility As Visibility
        Get
            Return Me._Visibility
        End Get
        Set(value As Visibility)
            Me._Visibility = value
            OnPropertyChanged("Visibility")
        End Set
    End Property

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Each setter calls this after storing its value, so a handler that reads the property sees
    ''' the new value.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

End Class
