' Supplies design-time view models for the PCD user controls, plus an attached property that binds
' a TreeView's selected item both ways. The shared functions of ViewModel_DataProvider build one
' view model each, from a live PCDMIS part program when a connection exists or from stored data
' otherwise. Any exception is shown in a message box and Nothing is returned. TreeViewHelper keeps
' one selection behaviour per TreeView: user clicks are written into the attached property, and
' bound values select the matching item.
Imports System.Windows
Imports System.Windows.Controls
Imports Common.PCDWrapper

Namespace ViewModel_TreeView
Public Class ViewModel_DataProvider

#Region "used by UserControl DesignMode"

    ''' <summary>
    ''' No view model is built here, so this always returns Nothing.
    ''' </summary>
    Public Shared Function Get_ViewModel_PCDCommands() As ViewModel_PCDCommands

        Dim pcWorker As ViewModel_PCDCommands = Nothing

        Return pcWorker
    End Function

    ''' <summary>
    ''' Returns PCDCommand as DataModel. If Not. PCDMIS could be Found or instance created a default PCDCommand from XDoc is returned.
    ''' </summary>
    Public Shared Function Get_ViewModel_PCDCommand() As ViewModel_PCDCommand_Base

        ' Stays Nothing when PCDMIS is connected but not visible, or when any step below throws.
        Dim PCDCommand As ViewModel_PCDCommand_Base = Nothing
        Try

#Region "IsPCDMIS Instance Available / Create ConnectableInstance"
            Dim Connected As Boolean
            Dim Visible As Boolean
            Dim ErrMsg As String = ""
            ' The Connected and Visible flags are read after this call to choose the data source.
            m_PCD = Common.PCDConnect.PCDConnect.Get_PCDMISInstanceIfPossibleAndMangeAllErrors(Connected, Visible, ErrMsg)
            If Connected Then
                If Visible Then
                    Dim PartProg = m_PCD.ActivePartProgram
                    Dim Commands As PCDLRN.Commands
                    Commands = PartProg.Commands
                    ' Item(1) takes the first command of the active part program; any exception
                    ' from an absent program or command is caught below.
                    Dim firstCommand = Commands.Item(1)
                    Dim commandWrapper = New Common.PCDWrapper.ClsCommandWrapper(firstCommand, Nothing)
                    PCDCommand = New ViewModel_PCDCommand_Base(commandWrapper, Nothing)
                End If
            Else
                '' PCDCommand from XML
                Dim xmlCommandWrapper As PCDWrapper.ClsCommandWrapper = DataProvider.DataProvider.Get_PPCommand
                ' Without a connection the command comes from the XML data provider, so design
                ' mode still gets data.
                PCDCommand = New ViewModel_PCDCommand_Base(xmlCommandWrapper, Nothing)
            End If


#End Region

        Catch ex As Exception
            ' Errors are shown rather than rethrown, so callers must handle a Nothing result.
            MessageBox.Show(ex.Message, "Get_ViewModel_PCDCommand", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try


        Return PCDCommand
    End Function

    Public Shared Function Get_ViewModel_DMISMatrix() As ViewModel_PCDDMISMatrix

        Dim ViewModel_DMIS As ViewModel_PCDDMISMatrix = Nothing
        Try

            ' Builds the matrix view model from stored data only; PCDMIS is never queried here.
            ViewModel_DMIS = New ViewModel_PCDDMISMatrix(Common.PCDCommandsMVVM.DataProvider.DataProvider.Get_DMISMatrix, Nothing)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Get_ViewModel_DMISMatrix", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return ViewModel_DMIS
    End Function

    Public Shared Function Get_ViewModel_VWFeature() As ViewModel_VWPoint

        Dim VW_Feature As Common.ProcessINSFile.ProcessINSFile.ClsVWFeature = Nothing
        Dim ViewModel_VWFeature As ViewModel_VWPoint = Nothing

        Try

            ' Takes the PPP1 feature from the data provider's Get_BA result, and passes no PCD
            ' command to the view model.
            VW_Feature = Common.ProcessINSFile.ProcessINSFile.DataProvider.DataProvider_VWMP.Get_BA.PPP1
            ViewModel_VWFeature = New ViewModel_VWPoint(Nothing, VW_Feature)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Get_ViewModel_VWFeature", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return ViewModel_VWFeature
    End Function


    Public Shared Function Get_ViewModel_SUBROUTINE() As ViewModel_START_SUBROUTINE

        Dim ViewModel_SUBROUTINE As ViewModel_START_SUBROUTINE = Nothing


        ' Nothing is assigned above, so this always returns Nothing.
        Return ViewModel_SUBROUTINE
    End Function

#End Region


End Class

''' <summary>
''' Backs a two-way bindable SelectedItem for TreeView, which WPF does not offer directly.
''' </summary>
Public Class TreeViewHelper

    Private Class TreeViewSelectedItemBehavior

        Private view As TreeView

        Public Sub New(view_ As TreeView)

            view = view_

            ' Lets user clicks flow back into the attached property and so to the binding.
            AddHandler view.SelectedItemChanged, AddressOf View_SelectedItemChanged
        End Sub

        Private Sub View_SelectedItemChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Object))

            ' Setting the property re-enters SelectedItemChanged, which reselects the same item;
            ' that item is already selected, so the loop stops.
            SetSelectedItem(view, e.NewValue)

        End Sub

        Friend Sub ChangeSelectedItem(p As Object)

            ' ContainerFromItem finds only top-level containers that already exist; for nested or
            ' unrealised items it gives Nothing and the selection is left unchanged.
            Dim item As TreeViewItem = DirectCast(view.ItemContainerGenerator.ContainerFromItem(p), TreeViewItem)
            If item IsNot Nothing Then
                item.IsSelected = True
            End If
        End Sub

    End Class

    ''' <summary>
    ''' Keyed by TreeView, so each view gets exactly one behaviour; entries are never removed.
    ''' </summary>
    Private Shared behaviors As Dictionary(Of DependencyObject, TreeViewSelectedItemBehavior) = New Dictionary(Of DependencyObject, TreeViewSelectedItemBehavior)

    ''' <summary>
    ''' The callback fires only on a change, so the default is an object no binding gives: a
    ''' TreeView then gets its behaviour with the first bound value, Nothing included.
    ''' </summary>
    Public Shared ReadOnly SelectedItemProperty As DependencyProperty =
            DependencyProperty.RegisterAttached("SelectedItem", GetType(Object), GetType(TreeViewHelper), New UIPropertyMetadata(New Object(), AddressOf SelectedItemChanged))

    Public Shared Function GetSelectedItem(obj As DependencyObject) As Object
        Return obj.GetValue(SelectedItemProperty)
    End Function

    Public Shared Sub SetSelectedItem(obj As DependencyObject, value As Object)
        obj.SetValue(SelectedItemProperty, value)
    End Sub

    Private Shared Sub SelectedItemChanged(obj As DependencyObject, e As DependencyPropertyChangedEventArgs)
        If TypeOf obj Is TreeView Then
            ' The behaviour is created on the first change, which the New Object() default
            ' guarantees will happen.
            If Not behaviors.ContainsKey(obj) Then
                behaviors.Add(obj, New TreeViewSelectedItemBehavior(TryCast(obj, TreeView)))
            End If
            behaviors(obj).ChangeSelectedItem(e.NewValue)
        End If
    End Sub

End Class

End Namespace
