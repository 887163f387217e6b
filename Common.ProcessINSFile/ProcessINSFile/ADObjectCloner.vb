' Makes deep copies of objects by serializing them with BinaryFormatter into a byte array and
' reading them back. DeepCopy chains SerializeToByteArray and DeserializeFromByteArray. Each
' method catches its own exceptions, shows them in a message box and returns its input unchanged
' rather than throwing. A real copy therefore only results for objects the formatter can
' serialize.
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Windows


Namespace ProcessINSFile
Public Class ADObjectCloner
    ''' <summary>
    ''' If either step fails, the caller gets back the very reference passed in, not a copy, after a
    ''' message box.
    ''' </summary>
    Public Shared Function DeepCopy(ByVal [Object] As Object) As Object
        Dim r As Object = [Object]
        Try
            r = DeserializeFromByteArray(SerializeToByteArray([Object]))
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ADObjectCloner - DeepCopy()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return r
    End Function

    Public Shared Function SerializeToByteArray(ByVal [Object] As Object) As Object
        Dim r As Object = [Object]
        Try
            Dim ms As MemoryStream = New MemoryStream
            ' Serializes under a Clone streaming context. On failure the original object, not a
            ' Byte array, is returned.
            Dim bf As BinaryFormatter = New BinaryFormatter(Nothing, New StreamingContext(StreamingContextStates.Clone))
            bf.Serialize(ms, [Object])
            ms.Flush()
            ms.Close()
            Dim b() As Byte = ms.ToArray
            ms = Nothing
            r = b
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ADObjectCloner - SerializeToByteArray()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return r
    End Function

    Public Shared Function DeserializeFromByteArray(ByVal by() As Byte) As Object
        Dim r As Object = by
        Try
            Dim ms As MemoryStream = New MemoryStream(by)
            Dim bf As BinaryFormatter = New BinaryFormatter(Nothing, New StreamingContext(StreamingContextStates.File))
            Dim o As Object = bf.Deserialize(ms)
            ms.Close()
            ms = Nothing
            r = o
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ADObjectCloner - DeserializeFromByteArray()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return r
    End Function

End Class
End Namespace
