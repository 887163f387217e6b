' Groups PCDCommandClass collections in an observable list and carries related part-program data
' alongside them: lists of text lines and single comment and label commands. Its property setters
' raise PropertyChanged through the base collection's notification, so bound views refresh when a
' property is replaced. The item overrides pass straight through to the base collection.
Imports System
Imports System.ComponentModel
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports Common.ProcessThePPCommands.ProcessThePPCommands
Imports System.Windows


Namespace ProcessThePPCommands
Public Class PCDCommandsClass
    Inherits ObservableCollection(Of PCDCommandClass)

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _ListOfFidesLines As New List(Of String)
    ''' <summary>
    ''' Only replacing the whole list raises PropertyChanged. Adding to or removing from the
    ''' existing list raises no notification.
    ''' </summary>
    Public Property ListOfFidesLines As List(Of String)
        Get
            Return _ListOfFidesLines
        End Get
        Set(value As List(Of String))
            _ListOfFidesLines = value
            OnPropertyChanged(New PropertyChangedEventArgs("ListOfFidesLines"))
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _ListOfIXVIVANIppFeatureComments As New List(Of String)
    Public Property ListOfIXVIVANIppFeatureComments As List(Of String)
        Get
            Return _ListOfIXVIVANIppFeatureComments
        End Get
        Set(value As List(Of String))
            _ListOfIXVIVANIppFeatureComments = value
            OnPropertyChanged(New PropertyChangedEventArgs("ListOfIXVIVANIppFeatureComments"))
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _FidesComment As PCDLRN.Command
    ''' <summary>
    ''' The notification carries the property name as a literal string, so renaming the property
    ''' requires updating that string to match.
    ''' </summary>
    Public Property FidesComment As PCDLRN.Command
        Get
            Return _FidesComment
        End Get
        Set(value As PCDLRN.Command)
            _FidesComment = value
            OnPropertyChanged(New PropertyChangedEventArgs("FidesComment"))
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _IXVIVANIppFeatureComment As PCDLRN.Command
    Public Property IXVIVANIppFeatureComment As PCDLRN.Command
        Get
            Return _IXVIVANIppFeatureComment
        End Get
        Set(value As PCDLRN.Command)
            _IXVIVANIppFeatureComment = value
            OnPropertyChanged(New PropertyChangedEventArgs("IXVIVANIppFeatureComment"))
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _IXVIVANIppFeatureLabel As PCDLRN.Command
    Public Property IXVIVANIppFeatureLabel As PCDLRN.Command
        Get
            Return _IXVIVANIppFeatureLabel
        End Get
        Set(value As PCDLRN.Command)
            _IXVIVANIppFeatureLabel = value
            OnPropertyChanged(New PropertyChangedEventArgs("IXVIVANIppFeatureLabel"))
        End Set
    End Property

    Public Sub New()

    End Sub

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As PCDCommandClass)
        MyBase.InsertItem(index, item)
    End Sub


    Protected Overrides Sub ClearItems()
        MyBase.ClearItems()
    End Sub

    ''' <summary>
    ''' The base removal sits outside the Try, so it runs even if reading the item fails. An index
    ''' out of range therefore still throws from MyBase.RemoveItem.
    ''' </summary>
    Protected Overrides Sub RemoveItem(ByVal index As Integer)
        Try
            Dim cmdRemove As PCDCommandClass = Items(index)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "PCDCommandsClass  - RemoveItem()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
        MyBase.RemoveItem(index)
    End Sub

    Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As PCDCommandClass)
        MyBase.SetItem(index, item)
    End Sub

End Class
End Namespace
