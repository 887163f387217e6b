' Deep-copies an object by binary-serializing it into a byte array and deserializing that array
' into a new object graph, so every type in the graph must be marked serializable. Both helpers
' return their input unchanged when they fail, and DeepCopy uses that to fall back to the original
' object.
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Windows
Imports System.Runtime.Serialization

Namespace Serialization
Public Class ADObjectCloner


    Public Shared Function DeepCopy(ByVal [Object] As Object) As Object
        DeepCopy = [Object]

        Try

            ' When serialization fails, the input object comes back instead of bytes, so this cast
            ' throws and DeepCopy returns the original.
            Dim bytes As Byte() = CType(ADObjectCloner.SerializeToByteArray([Object]), Byte())
            Dim copy As Object = ADObjectCloner.DeserializeFromByteArray(bytes)
            ' A failed deserialize hands back the same array, and this reference check catches
            ' that.
            If Not copy Is bytes Then DeepCopy = copy

        Catch ex As Exception
            Windows.MessageBox.Show(ex.Message, "ADObjectCloner - DeepCopy()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

    End Function

    Public Shared Function SerializeToByteArray(ByVal [Object] As Object) As Object

        SerializeToByteArray = [Object]

        Try

            Dim stream As New MemoryStream()

            Dim bf As New BinaryFormatter(Nothing, New StreamingContext(StreamingContextStates.Clone))
            bf.Serialize(stream, [Object])

            stream.Flush()
            stream.Close()

            ' A MemoryStream still gives its contents through ToArray after Close.
            Dim by As Byte() = stream.ToArray()

            stream = Nothing

            SerializeToByteArray = by

        Catch ex As Exception
            Windows.MessageBox.Show(ex.Message, "ADObjectCloner - SerializeToByteArray()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

    End Function

    Public Shared Function DeserializeFromByteArray(ByVal by As Byte()) As Object

        DeserializeFromByteArray = by

        Try

            Dim stream As New MemoryStream(by)

            Dim bf As New BinaryFormatter(Nothing, New StreamingContext(StreamingContextStates.File))
            Dim o As Object = bf.Deserialize(stream)

            stream.Close()

            stream = Nothing

            DeserializeFromByteArray = o

        Catch ex As Exception
            Windows.MessageBox.Show(ex.Message, "ADObjectCloner - DeserializeFromByteArray()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

    End Function

End Class

<Serializable()>
Public Class oBitmap
End Class
End Namespace
