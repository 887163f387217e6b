' Builds an observable list of ProbedatItem objects, one per entry of a dictionary that maps item
' names to their text lines. The items follow the dictionary's enumeration order, and the
' dictionary is kept for later reading.
Imports System.Collections.ObjectModel
Imports System.Windows

Public Class ProbedatItemsCollection
    Inherits ObservableCollection(Of ProbedatItem)
#Region "Declarations"
    Private _LinesPerItemDictionary As Dictionary(Of String, List(Of String))
#End Region
    Public Sub New(LinesPerItemDictionary As Dictionary(Of String, List(Of String)))
        Dim sMsg As String
        Try
            _LinesPerItemDictionary = LinesPerItemDictionary
            ' A Nothing dictionary leaves the collection empty. Each Add raises the collection's
            ' change notifications.
            If LinesPerItemDictionary IsNot Nothing Then
                For Each Item As KeyValuePair(Of String, List(Of String)) In LinesPerItemDictionary
                    Me.Add(New ProbedatItem(Item))
                Next
            End If
        Catch ex As Exception
            sMsg = $"{ NameOf(ProbedatItemsCollection)} - Sub New()"
            MessageBox.Show(ex.Message, sMsg, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Throw
        End Try
    End Sub

    Public ReadOnly Property LinesPerItemDictionary As Dictionary(Of String, List(Of String))
        Get
            Return _LinesPerItemDictionary
        End Get
    End Property
End Class
