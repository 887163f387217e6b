Imports System.Globalization

''' <summary>
''' ConvertToBFC -Company &lt;ENUM_COMPANIES name&gt; -InputFiles a.csv,b.csv -OutputFile out.bfc
''' The application opens MainWindow, whose view model reads the command line.
''' </summary>
Class App

    ''' <summary>
    ''' 006 keeps the features' numbers as en-US text and reads them back in the current culture
    ''' (CDbl): every thread gets the en-US number format; the texts' language stays.
    ''' </summary>
    Public Sub New()
        Dim culture = CType(CultureInfo.CurrentCulture.Clone(), CultureInfo)
        culture.NumberFormat = CultureInfo.GetCultureInfo("en-US").NumberFormat
        CultureInfo.DefaultThreadCurrentCulture = culture
        Threading.Thread.CurrentThread.CurrentCulture = culture
    End Sub

End Class
