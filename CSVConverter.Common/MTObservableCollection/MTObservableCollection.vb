Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.ComponentModel

Namespace Global.Common.MTObservableCollection

    ''' <summary>
    ''' An ObservableCollection that may be changed from worker threads: its change notifications
    ''' are raised on the application's dispatcher thread, where the bound views live.
    ''' </summary>
    Public Class MTObservableCollection(Of T)
        Inherits ObservableCollection(Of T)

        Public Sub New()
            MyBase.New()
        End Sub

        Protected Overrides Sub OnCollectionChanged(e As NotifyCollectionChangedEventArgs)
            Dim dispatcher = System.Windows.Application.Current?.Dispatcher
            If dispatcher IsNot Nothing AndAlso Not dispatcher.CheckAccess() Then
                dispatcher.Invoke(Sub() MyBase.OnCollectionChanged(e))
            Else
                MyBase.OnCollectionChanged(e)
            End If
        End Sub

        Protected Overrides Sub OnPropertyChanged(e As PropertyChangedEventArgs)
            Dim dispatcher = System.Windows.Application.Current?.Dispatcher
            If dispatcher IsNot Nothing AndAlso Not dispatcher.CheckAccess() Then
                dispatcher.Invoke(Sub() MyBase.OnPropertyChanged(e))
            Else
                MyBase.OnPropertyChanged(e)
            End If
        End Sub

    End Class

End Namespace
