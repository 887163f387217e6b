Imports System.Windows

Namespace ProcessINSFile


  ''' <summary>
  ''' A list of the current inspectionplan in the executed order.
  ''' </summary>
  <Serializable()> Public Class CollectionOfCSVFeature
    Inherits System.Collections.ObjectModel.Collection(Of ClsCSVFeature)

#Region "CONSTRUCTOR ------------------------------------------------------------------------"

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Each element is passed on as a ClsCSVFeature. A failed conversion stops the loop, is shown
    ''' in a message box and keeps the items added before it.
    ''' </summary>
    Public Sub New(CSVFeaturesInExecutionOrder() As ICSVFeature)
      Dim FunctionName As String = String.Format("{0} - {1}", "CollectionOfCSVFeature", "Sub New(1)")
      Try
        For Each Feat In CSVFeaturesInExecutionOrder.ToList
          Add(Feat)
        Next Feat
      Catch ex As Exception
        MessageBox.Show(ex.Message, FunctionName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try

    End Sub

#End Region ' CONSTRUCTOR ------------------------------------------------------------------------

#Region "Methoden"

    ''' <summary>
    ''' Adds a ClsCSVFeature object to the collection.
    ''' </summary>
    ''' <param name="Item">The object to add to the end of the collection.</param>
    Public Shadows Sub Add(Item As ClsCSVFeature)
      'MAKES NOTHING IF ITEM = NOTHING
      If Not Item Is Nothing Then
        ' Shadows only hides the base Add when called through this type. Insert, or a call through
        ' Collection(Of ClsCSVFeature), still accepts Nothing.
        MyBase.Add(Item)
      End If
    End Sub

#End Region ' Methoden ==============================================================================

  End Class

  ''' <summary>
  ''' A Group of CSVFeatures in CollectionOfCSVFeature that exists alread in PP
  ''' </summary>
  <Serializable()> Public Class CollectionOfCSVFeatureThatExistsAlreadyInPP
    Inherits System.Collections.ObjectModel.Collection(Of ClsCSVFeature)

#Region "Methoden"

    ''' <summary>
    ''' Adds a ClsCSVFeature object to the collection.
    ''' </summary>
    ''' <param name="Item">The object to add to the end of the collection.</param>
    Public Shadows Sub Add(Item As ClsCSVFeature)
      'MAKES NOTHING IF ITEM = NOTHING
      If Not Item Is Nothing Then
        ' Calls through the base type or Insert bypass this Nothing check.
        MyBase.Add(Item)
      End If
    End Sub

#End Region ' Methoden ==============================================================================

  End Class

  ''' <summary>
  ''' Referenz Liste für CSV-Merkmale
  ''' </summary>
  <Serializable()> Public Class CSVFeaturesList
    Inherits System.Collections.ObjectModel.ObservableCollection(Of ICSVFeature)

  End Class

End Namespace
