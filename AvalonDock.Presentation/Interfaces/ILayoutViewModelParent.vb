Namespace Interfaces

    ''' <summary>
    ''' The owner of a layout view model: it says where the layout files live and whether a layout
    ''' operation is running.
    ''' </summary>
    Public Interface ILayoutViewModelParent

        ''' <summary>
        ''' True while a layout operation runs; the layout commands refuse to start meanwhile.
        ''' </summary>
        Property IsBusy As Boolean

        ''' <summary>
        ''' The folder that holds the default layout file.
        ''' </summary>
        ReadOnly Property DirAppData As String

    End Interface

End Namespace
