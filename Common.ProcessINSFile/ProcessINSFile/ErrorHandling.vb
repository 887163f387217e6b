' Holds a dictionary of Type values keyed by string, exposed through a read-write property. The
' shown code creates it empty and adds no entries.
Imports IppDMSServiceLibrary
Imports System.Windows

Imports PCDLRN

Imports Common.CommonEnumerations
Imports Common.Math
Imports Common.BasisKlassen
Imports Common.ProcessThePPCommands.ProcessThePPCommands
Imports Common.ProcessIPDFile.ProcessIPDFile
Imports Common.PCDWrapper
Imports Common.Helper
Imports Common.ChangeTextResource
Imports Common.Localization.CTextResource
Imports Common.Resources

Namespace ProcessINSFile

    Public Class ErrorHandling
        Protected _UnsupportedToleranceTypeDictionary As Dictionary(Of String, Type)

        Sub New()
            Try
                ' Created empty in the constructor so callers can add to it without a null check.
                ' Assigning the property replaces the whole instance, Nothing included.
                _UnsupportedToleranceTypeDictionary = New Dictionary(Of String, Type)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ErrorHandling - Sub New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub

        Public Property UnsupportedToleranceTypeDictionary As Dictionary(Of String, Type)
            Get
                Return _UnsupportedToleranceTypeDictionary
            End Get
            Set(ByVal value As Dictionary(Of String, Type))
                _UnsupportedToleranceTypeDictionary = value
            End Set
        End Property
    End Class

End Namespace
