' Wraps each item of an ICSVFeatures collection in a ViewModel_ICSVFeature, keeping the source
' order. An item is flagged converted when an IMMFeature in the given list has a GetName equal to
' its ID.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports Common.ProcessINSFile.ProcessINSFile
Imports ZalviRio.Feature

Public Class ViewModel_ICSVFeatures
    Inherits ObservableCollection(Of ViewModel_ICSVFeature)

    Public Sub New()
    End Sub

    Public Sub New(_IMMFeatureList As List(Of IMMFeature), _ICSVFeatures As ICSVFeatures)
        Dim I_ICSVFeature As ViewModel_ICSVFeature
        Try
            For Each _ICSVFeature In _ICSVFeatures
                I_ICSVFeature = New ViewModel_ICSVFeature(_ICSVFeature)
                Me.Add(I_ICSVFeature)
                ' The comparison is case-sensitive, and the first match ends the search. An empty
                ' list leaves every item unconverted.
                For Each _IMMFeature In _IMMFeatureList
                    If String.Equals(_IMMFeature.GetName, _ICSVFeature.ID) Then
                        I_ICSVFeature.IsConverted = True
                        Exit For
                    End If
                Next
            Next
        Catch ex As Exception
            ' The message is shown and then the exception is rethrown, so the caller still
            ' receives it.
            MessageBox.Show(ex.Message, "ViewModel_StatusBar - Sub New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Throw
        End Try
    End Sub

End Class
