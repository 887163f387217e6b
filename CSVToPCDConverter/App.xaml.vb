Imports System.Globalization

''' <summary>
''' The converter's application: its resources are in App.xaml; MainWindow.xaml is the start window.
''' </summary>
Partial Public Class App
    Inherits Application

    ''' <summary>
    ''' The parts keep numbers as en-US text and read them back in the current culture (CDbl): every
    ''' thread gets the en-US number format; the texts' language (CurrentUICulture) stays.
    ''' </summary>
    Public Sub New()
        Dim culture = CType(CultureInfo.CurrentCulture.Clone(), CultureInfo)
        culture.NumberFormat = CultureInfo.GetCultureInfo("en-US").NumberFormat
        CultureInfo.DefaultThreadCurrentCulture = culture
        Threading.Thread.CurrentThread.CurrentCulture = culture
    End Sub

End Class
