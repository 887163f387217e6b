Imports System.Windows.Media
Imports CommunityToolkit.Mvvm.ComponentModel

Namespace ViewModel

    ''' <summary>
    ''' Base of a dockable tool pane: the docking layout finds the pane again by ContentId and shows
    ''' Title and IconSource on its tab.
    ''' </summary>
    Public Class ToolViewModel
        Inherits ObservableObject

        Private _ContentId As String
        Private _Title As String
        Private _IconSource As ImageSource

        Public Property ContentId As String
            Get
                Return _ContentId
            End Get
            Set(value As String)
                SetProperty(_ContentId, value)
            End Set
        End Property

        Public Property Title As String
            Get
                Return _Title
            End Get
            Set(value As String)
                SetProperty(_Title, value)
            End Set
        End Property

        Public Property IconSource As ImageSource
            Get
                Return _IconSource
            End Get
            Set(value As ImageSource)
                SetProperty(_IconSource, value)
            End Set
        End Property

    End Class

End Namespace
