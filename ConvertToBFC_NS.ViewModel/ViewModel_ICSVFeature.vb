Imports System.ComponentModel
Imports Common.ProcessINSFile.ProcessINSFile

''' <summary>
''' One displayed row wrapping a CSV feature; IsConverted tells whether an SDK feature was made
''' from it.
''' </summary>
Public Class ViewModel_ICSVFeature : Implements INotifyPropertyChanged
    ''' <summary>
    ''' Sets the field directly, so no PropertyChanged is raised while the row is being built, and
    ''' IsConverted starts as False.
    ''' </summary>
    Public Sub New(_ICSVFeature As ICSVFeature)
        Me._ICSVFeature = _ICSVFeature
    End Sub

    Protected _ICSVFeature As ICSVFeature
    Public Property ICSVFeature As ICSVFeature
        Get
            Return Me._ICSVFeature
        End Get
        Set(value As ICSVFeature)
            Me._ICSVFeature = value
            ' Raised on every set, even when the value is unchanged, and the string must match the
            ' property name or bound views will not refresh.
            OnPropertyChanged("ICSVFeature")
        End Set
    End Property

    Protected _IsConverted As Boolean
    Public Property IsConverted As Boolean
        Get
            Return Me._IsConverted
        End Get
        Set(value As Boolean)
            Me._IsConverted = value
            ' Same rule as ICSVFeature: renaming the property means updating this literal.
            OnPropertyChanged("IsConverted")
        End Set
    End Property

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' RaiseEvent does nothing when no view has subscribed.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

End Class
