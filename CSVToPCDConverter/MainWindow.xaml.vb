Imports System.Xml
Imports AvalonDock.Presentation.Messages
Imports AvalonDock.Presentation.ViewModel
Imports CommunityToolkit.Mvvm.Messaging

''' <summary>
''' The converter's main window. It answers 001's layout messages: GetXmlLayoutStringMessage with the
''' layout of its panes as XML, LayoutLoadMessage by applying such XML. The default layout file is
''' loaded when the window opens and saved when it closes.
''' </summary>
Partial Public Class MainWindow

    Private ReadOnly ViewModel As MainViewModel

    Public Sub New()
        InitializeComponent()

        ViewModel = New MainViewModel()
        DataContext = ViewModel

        WeakReferenceMessenger.Default.Register(Of MainWindow, GetXmlLayoutStringMessage)(Me, Sub(r, m) m.LayoutXmlString = r.GetLayoutXml())
        WeakReferenceMessenger.Default.Register(Of MainWindow, LayoutLoadMessage)(Me, Sub(r, m) r.ApplyLayoutXml(m.LayoutXmlString))
    End Sub

    Private Sub MainWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ViewModel.AvalonDockLayout?.LoadLayoutCommand.Execute(dockManager)
    End Sub

    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ViewModel.AvalonDockLayout?.SaveLayoutCommand.Execute(GetLayoutXml())
        ViewModel.Shutdown()
    End Sub

    ''' <summary>
    ''' The layout of the panes: the width of the tool column and the tool pane shown (by ContentId).
    ''' </summary>
    Private Function GetLayoutXml() As String
        Dim selected = TryCast(ToolsTab.SelectedItem, ToolViewModel)
        Return New XElement("Layout",
                            New XAttribute("ToolsWidth", ToolsColumn.ActualWidth),
                            New XAttribute("SelectedTool", If(selected?.ContentId, String.Empty))).ToString()
    End Function

    Private Sub ApplyLayoutXml(xmlLayout As String)
        If String.IsNullOrEmpty(xmlLayout) Then Return

        Dim layout = XElement.Parse(xmlLayout)

        Dim width = layout.Attribute("ToolsWidth")
        If width IsNot Nothing Then ToolsColumn.Width = New GridLength(XmlConvert.ToDouble(width.Value))

        Dim selected = layout.Attribute("SelectedTool")
        If selected IsNot Nothing Then ToolsTab.SelectedItem = ViewModel.Tools.FirstOrDefault(Function(t) t.ContentId = selected.Value)
    End Sub

End Class
