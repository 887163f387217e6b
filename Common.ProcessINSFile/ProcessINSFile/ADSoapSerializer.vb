Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Xml.Serialization

Namespace ProcessINSFile
    Public Class ADSoapSerializer


        ''' <summary>
        ''' In eine Datei serialisieren
        ''' </summary>
        ''' <param name="FileInfo">Die Datei</param>
        ''' <param name="Object">Das Objekt zum Serialisieren</param>
        ''' <remarks>Objekte, die serialisiert werden sollen, müssen mit <Serializable()> markiert sein!</remarks>
        Public Shared Sub SerializeToFile(ByVal FileInfo As System.IO.FileInfo, ByVal [Object] As Object)
            Using stream As New FileStream(FileInfo.FullName, FileMode.Create)
                Dim formatter As New Runtime.Serialization.Formatters.Soap.SoapFormatter(Nothing, New StreamingContext(StreamingContextStates.File))
                formatter.Serialize(stream, [Object])
                stream.Flush()
                stream.Close()
            End Using
        End Sub


        ''' <summary>
        ''' Eine Datei deserialisieren
        ''' </summary>
        ''' <param name="FileInfo">Die Datei zum Deserialisieren.</param>
        ''' <returns>Ein Objekt</returns>
        ''' <remarks></remarks>
        Public Shared Function DeserializeFromFile(ByVal FileInfo As System.IO.FileInfo) As Object
            Dim result As Object
            Using stream As New FileStream(FileInfo.FullName, FileMode.Open)
                Dim formatter As New Runtime.Serialization.Formatters.Soap.SoapFormatter(Nothing, New StreamingContext(StreamingContextStates.File))
                result = formatter.Deserialize(stream)
                stream.Close()
            End Using
            Return result
        End Function

        ''' <summary>
        ''' Serialisiert dieses Objekt in eine XMLDatei
        ''' </summary>
        ''' <param name="Dateiname">Die Zieldatei</param>
        ''' <remarks></remarks>
        Public Sub XMLSerialize(ByVal Dateiname As String)
            Dim Serializer As New XmlSerializer(GetType(AudiplanProperties))
            Using Writer As New StreamWriter(Dateiname)
                Serializer.Serialize(Writer, Me)
                Writer.Flush()
                Writer.Close()
            End Using
        End Sub

        ''' <summary>
        ''' Deserialisiert ein Objekt aus einer XML-Datei
        ''' </summary>
        ''' <param name="Dateiname">Die Quelldatei</param>
        ''' <returns>Das Objekt</returns>
        ''' <remarks></remarks>
        Public Shared Function XmlDeserialize(ByVal Dateiname As String) As AudiplanProperties
            Dim Serializer As New XmlSerializer(GetType(AudiplanProperties))
            Dim Result As AudiplanProperties
            Using Reader As New StreamReader(Dateiname)
                Result = CType(Serializer.Deserialize(Reader), AudiplanProperties)
                Reader.Close()
            End Using
            Return Result
        End Function
    End Class
End Namespace
