' Empty view model class declared inside the ViewModel namespace.
Namespace ViewModel
Public Class ViewModel_PCDApplication

End Class
End Namespace
