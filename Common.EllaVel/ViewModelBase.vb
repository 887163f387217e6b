Namespace Global.Common.Presentation

    ''' <summary>
    ''' Base of the view models (IXVIVANIppExport). A view model declares its own PropertyChanged
    ''' event and OnPropertyChanged, so this base adds none.
    ''' </summary>
    Public MustInherit Class ViewModelBase
    End Class

End Namespace
