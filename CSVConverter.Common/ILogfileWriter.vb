''' <summary>
''' The converter's trace log file: its name, opening it or its folder in the shell, closing it.
''' </summary>
Public Interface ILogfileWriter

    Function CloseOpenFileStream() As Boolean

    Function OpenLogfile() As Boolean

    Function OpenLogfileFolder() As Boolean

    Function GetFilename() As String

End Interface
