''' <summary>
''' ConvertToBFC -Company &lt;ENUM_COMPANIES name&gt; -InputFiles a.csv,b.csv -OutputFile out.bfc
''' The application opens MainWindow, whose view model reads the command line.
''' </summary>
Class App
End Class
