' Builds the MM feature collection in input order, one ViewModel_MMFeature per IMMFeature, and
' reports progress to a BackgroundWorker after each item.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows
Imports ZalviRio.Feature

Public Class ViewModel_MMFeatures
    Inherits ObservableCollection(Of ViewModel_MMFeature)


    Public Sub New(_IMMFeatureList As List(Of IMMFeature), ByRef AsyncWorker As BackgroundWorker)
        Try
            For Each _IMMFeature As IMMFeature In _IMMFeatureList
                Me.Add(New ViewModel_MMFeature(_IMMFeature))
                ' The reported value is the 1-based position, so 10 features report 1 through 10.
                ' IndexOf finds the first equal entry, so a repeated feature repeats that earlier
                ' number.
                AsyncWorker.ReportProgress(_IMMFeatureList.IndexOf(_IMMFeature) + 1)
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ViewModel_StatusBar - Sub New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

End Class
