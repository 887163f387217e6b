Imports System.IO
Imports System.Xml.Serialization
Imports System.Xml
Imports System.Text
Imports System.CodeDom.Compiler
Imports System.ComponentModel
#Region " BaseXmlSerializable "
''' <summary>
''' A base class implementing basic Xml Serialization.
''' </summary>
''' <remarks>
''' This is a Visual Basic .NET file that you can modify.
''' </remarks>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"), _
 System.Serializable(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)> _
Public Class Tol_LinearProfile

#Region " Base XmlSerializable Functionality "

    ' The XmlSerializer is expensive to create. Make it static so it's only created
    ' once per process and not once per instance.
    Private Shared sSerializer As XmlSerializer

    ''' <summary>
    ''' The XmlSerializer used to serialize / deserialize class instances.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            ' The serializer is built on first use and then reused by every instance. It fixes the
            ' expected root element and namespace, so XML with any other root cannot be read back
            ' by this class.
            If sSerializer Is Nothing Then sSerializer = New XmlSerializer(GetType(Tol_LinearProfile))
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Serialize this instance of Tol_LinearProfile to an XML string.
    ''' </summary>
    ''' <param name="encoding">The Encoding to use for the generated XML.</param>
    ''' <returns>An XML string representation of this instance.</returns>
    Public Overridable Function Serialize(ByVal encoding As Encoding) As String
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing
        Try
            ms = New MemoryStream()
            ' The encoding sets both the bytes written to ms and the encoding named in the XML
            ' declaration. The returned value is still an ordinary .NET string.
            Dim writer As XmlWriter = XmlWriter.Create(ms, New XmlWriterSettings With {.Encoding = encoding})
            Serializer.Serialize(writer, Me)
            ' The writer leaves ms positioned at its end. Without rewinding, ReadToEnd would
            ' return an empty string.
            ms.Seek(0, SeekOrigin.Begin)
            ' This reader detects a byte order mark, so any preamble the writer emitted is
            ' consumed and does not appear in the returned text.
            sr = New StreamReader(ms, encoding)
            Return sr.ReadToEnd()

        Finally
            ' Disposing sr also closes ms, so the next Dispose is a repeated call, which streams
            ' permit.
            If (Not sr Is Nothing) Then sr.Dispose()
            If (Not ms Is Nothing) Then ms.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Serialize this instance of Tol_LinearProfile to an XML string.
    ''' </summary>
    ''' <returns>An XML string representation of this instance.</returns>
    Overridable Function Serialize() As String
        ' UTF8 is the default encoding for every overload here that takes none.
        Return Serialize(Encoding.UTF8)
    End Function


    ''' <summary>
    ''' Deserialize a Tol_LinearProfile instance from an XML string.
    ''' </summary>
    ''' <param name="xml">The XML string used to create the instance.</param>
    ''' <param name="obj">The instance created from the specified XML.</param>
    ''' <param name="exception">The Exception, if one was thrown during the operation.</param>
    ''' <returns>True if successfully deserialized, False otherwise</returns>
    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As Tol_LinearProfile, ByRef [exception] As Exception) As Boolean
        ' Both ByRef outputs are reset first, so a failed call never hands back a caller's earlier
        ' values. On failure obj is Nothing and exception holds the cause.
        [exception] = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As Exception
            [exception] = ex
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Deserialize a Tol_LinearProfile instance from an XML string.
    ''' </summary>
    ''' <param name="xml">The XML string used to create the instance.</param>
    ''' <param name="obj">The instance created from the specified XML.</param>
    ''' <returns>True if successfully deserialized, False otherwise</returns>
    Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As Tol_LinearProfile) As Boolean
        Dim exception As Exception = Nothing
        ' The exception is discarded, and only the Boolean reports failure.
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' This overload throws instead of returning False. Nothing as xml fails in StringReader. Empty
    ''' text, or a root other than Tol_LinearProfile in the inspection-plusplus namespace, fails in
    ''' the serializer.
    ''' </summary>
    Overloads Shared Function Deserialize(ByVal xml As String) As Tol_LinearProfile
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Dim reader As XmlReader = XmlReader.Create(sr)
            Return CType(Serializer.Deserialize(reader), Tol_LinearProfile)

        Finally
            If (Not sr Is Nothing) Then sr.Dispose()
        End Try

    End Function

    '' <summary>
    'Saves this Tol_LinearProfile instance to an XML file.
    'This method does not save the instance to the file
    'specified in the property.
    '</summary>
    'The full path of the file to save this configuration.
    'The Encoding to use for the file.
    'The Exception, if one was thrown during the operation.
    '>True if successful, False otherwise.
    Public Overloads Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef [exception] As Exception) As Boolean
        ' Any exception from saving is caught and returned through the ByRef argument rather than
        ' thrown.
        [exception] = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As Exception
            [exception] = ex
            Return False
        End Try

    End Function

    ' <summary>
    ' Saves this Tol_LinearProfile instance to an XML file using UTF8 encoding.
    ' This method does not save the instance to the file
    ' specified in the property.
    ' </summary>
    ' <param name="fileName">The full path of the file to save this configuration.</param>
    ' <param name="exception">The Exception, if one was thrown during the operation.</param>
    ' <returns>True if successful, False otherwise.</returns>
    Overloads Overridable Function SaveToFile(ByVal fileName As String, ByRef [exception] As Exception) As Boolean
        Return SaveToFile(fileName, Encoding.UTF8, [exception])
    End Function

    '<summary>
    'Saves this Tol_LinearProfile instance to an XML file using UTF8 encoding.
    'This method does not save the instance to the file
    'specified in the property.
    '</summary>
    'The full path of the file to save this configuration.
    Overloads Overridable Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Saves this Tol_LinearProfile instance to an XML file.
    ''' This method does not save the instance to the file
    ''' specified in the property.
    ''' </summary>
    ''' <param name="fileName">The full path of the file to save this configuration.</param>
    ''' <param name="encoding">The Encoding to use for the file.</param>
    Overloads Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As Encoding)

        Dim sw As StreamWriter = Nothing

        Try
            ' Serializing before the writer is created means a serialization error leaves any
            ' existing file untouched.
            Dim xml As String = Serialize(encoding)
            ' Append is False, so an existing file is overwritten. WriteLine adds a line break
            ' after the XML.
            sw = New StreamWriter(fileName, False, encoding)
            sw.WriteLine(xml)
            ' Close flushes the buffered text. The Dispose in Finally only matters when WriteLine
            ' throws.
            sw.Close()
        Finally
            If (Not sw Is Nothing) Then sw.Dispose()
        End Try

    End Sub

    ' <summary>
    ' Load an Tol_LinearProfile instance from an XML file using the specified encoding.
    ' </summary>
    ' <param name="fileName">The full path of the file to load.</param>
    ' <param name="encoding">The Encoding to use to read the file.</param>
    ' <param name="obj">The Tol_LinearProfile instance loaded from the file, if successful.</param>
    ' <param name="exception">The Exception, if one was thrown during the operation.</param>
    ' <returns>True if successful, False otherwise.</returns>
    Overloads Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef obj As Tol_LinearProfile, _
            ByRef [exception] As Exception) As Boolean
        [exception] = Nothing
        obj = Nothing
        Try
            ' As with Deserialize, obj stays Nothing when loading fails.
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As Exception
            [exception] = ex
            Return False
        End Try

    End Function

    ' <summary>
    ' Load an Tol_LinearProfile instance from an XML file using UTF8 encoding.
    ' </summary>
    ' <param name="fileName">The full path of the file to load.</param>
    ' <param name="obj">The Tol_LinearProfile instance loaded from the file, if successful.</param>
    ' <param name="exception">The Exception, if one was thrown during the operation.</param>
    ' <returns>True if successful, False otherwise.</returns>
    Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Tol_LinearProfile, ByRef [exception] As Exception) As Boolean
        Return LoadFromFile(fileName, Encoding.UTF8, obj, [exception])
    End Function

    ' <summary>
    ' Load an Tol_LinearProfile instance from an XML file using UTF8 encoding.
    ' </summary>
    ' <param name="fileName">The full path of the file to load.</param>
    ' <param name="obj">The Tol_LinearProfile instance loaded from the file, if successful.</param>
    ' <returns>True if successful, False otherwise.</returns>
    Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Tol_LinearProfile) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    ''' <summary>
    ''' This overload throws on any failure, unlike the Boolean overloads.
    ''' </summary>
    Overloads Shared Function LoadFromFile(ByVal fileName As String) As Tol_LinearProfile
        Return LoadFromFile(fileName, Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Load an Tol_LinearProfile instance from an XML file using the specified encoding.
    ''' </summary>
    ''' <param name="fileName">The full path of the file to load.</param>
    ''' <param name="encoding">The Encoding to use to read the file.</param>
    Overloads Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding) As Tol_LinearProfile
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' FileMode.Open requires the file to exist, and a missing file throws
            ' FileNotFoundException.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            ' This reader still honours a byte order mark, so a BOM in the file takes precedence
            ' over the encoding argument. Files written by SaveToFile start with the BOM of their
            ' encoding, if it has one.
            sr = New StreamReader(fs, encoding)
            Dim xml As String = sr.ReadToEnd()
            ' The whole file is read and both streams are closed before parsing, so the file is
            ' not held open during deserialization.
            sr.Close()

            fs.Close()

            Return Deserialize(xml)

        Finally
            ' On success these repeat the closes above. They matter only when opening or reading
            ' throws.
            If (Not fs Is Nothing) Then fs.Dispose()
            If (Not sr Is Nothing) Then sr.Dispose()
        End Try

    End Function


#End Region

End Class
#End Region
