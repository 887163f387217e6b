' Wraps one IMMFeature for display and caches its GetName result as ID; assigning MMFeature or ID
' through their properties raises PropertyChanged.
Imports ZalviRio.Feature
Imports System.ComponentModel
Imports System.Windows

Public Class ViewModel_MMFeature : Implements INotifyPropertyChanged
    Public Sub New(_IMMFeature As IMMFeature)
        Try
            Me._MMFeature = _IMMFeature
            ' ID is copied only here, so assigning MMFeature later does not refresh it. If GetName
            ' throws, the message is shown and construction still completes with ID left Nothing.
            Me._ID = Me.MMFeature.GetName
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ViewModel_StatusBar - Sub New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub


    Protected _MMFeature As IMMFeature
    Public Property MMFeature As IMMFeature
        Get
            Return Me._MMFeature
        End Get
        Set(value As IMMFeature)
            Me._MMFeature = value
            OnPropertyChanged("MMFeature")
        End Set
    End Property

    Protected _ID As String
    Public Property ID As String
        Get
            Return _ID
        End Get
        Set(value As String)
            Me._ID = value
            OnPropertyChanged("ID")
        End Set
    End Property

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub


End Class
