Option Strict Off
Option Explicit On

Imports IppDMSServiceLibraryNS.IppDmsNS
Imports System.IO
Imports System.Xml.Serialization
Imports System.Xml


Imports System.Text
Imports System.CodeDom.Compiler
Imports System.ComponentModel
Namespace Global.IppDMSServiceLibraryNS
Namespace IppDmsNS

#Region " SearchFilter "
''' <summary>
''' The root element is SearchFilter in the inspection-plusplus namespace, with a single
''' KeyValueOperatorList child.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"), _
 System.Serializable(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)> _
Public Class SearchFilter

    ''' <summary>
    ''' Private fields are skipped by XmlSerializer, so only the public property reaches the XML.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Private keyValueOperatorListField As KeyValueOperator()

    ''' <summary>
    ''' This is written as a KeyValueOperatorList wrapper holding one KeyValueOperator element per
    ''' entry. Nothing omits the wrapper, while an empty array writes an empty wrapper.
    ''' </summary>
    <XmlArrayItem(GetType(KeyValueOperator), IsNullable:=False)> _
    Public Property KeyValueOperatorList() As KeyValueOperator()
        Get
            Return keyValueOperatorListField
        End Get
        Set(ByVal value As KeyValueOperator())
            keyValueOperatorListField = value
        End Set
    End Property

#Region " Base XmlSerializable Functionality "

    ' The XmlSerializer is expensive to create. Make it static so it's only created
    ' once per process and not once per instance.
    Private Shared sSerializer As XmlSerializer

    ''' <summary>
    ''' The XmlSerializer used to serialize / deserialize class instances.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            ' Created on first use and reused for every instance. Only a SearchFilter root in the
            ' inspection-plusplus namespace can be read.
            If sSerializer Is Nothing Then sSerializer = New XmlSerializer(GetType(SearchFilter))
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Serialize this instance of SearchFilter to an XML string.
    ''' </summary>
    ''' <param name="encoding">The Encoding to use for the generated XML.</param>
    ''' <returns>An XML string representation of this instance.</returns>
    Public Overridable Function Serialize(ByVal encoding As Encoding) As String
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing
        Try
            ms = New MemoryStream()
            ' The encoding sets the bytes in ms and the encoding named in the XML declaration.
            Dim writer As XmlWriter = XmlWriter.Create(ms, New XmlWriterSettings With {.Encoding = encoding})
            Serializer.Serialize(writer, Me)
            ' The writer leaves ms at its end. Without this seek, ReadToEnd returns an empty
            ' string.
            ms.Seek(0, SeekOrigin.Begin)
            ' Byte order mark detection strips the writer's preamble from the returned text.
            sr = New StreamReader(ms, encoding)
            Return sr.ReadToEnd()

        Finally
            ' Disposing sr already closes ms, and the repeated Dispose is allowed.
            If (Not sr Is Nothing) Then sr.Dispose()
            If (Not ms Is Nothing) Then ms.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Serialize this instance of SearchFilter to an XML string.
    ''' </summary>
    ''' <returns>An XML string representation of this instance.</returns>
    Overridable Function Serialize() As String
        Return Serialize(Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Deserialize a SearchFilter instance from an XML string.
    ''' </summary>
    ''' <param name="xml">The XML string used to create the instance.</param>
    ''' <param name="obj">The instance created from the specified XML.</param>
    ''' <param name="exception">The Exception, if one was thrown during the operation.</param>
    ''' <returns>True if successfully deserialized, False otherwise</returns>
    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As SearchFilter, ByRef [exception] As Exception) As Boolean
        ' Outputs are reset first, so a failure yields obj Nothing and the exception that caused
        ' it.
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
    ''' Deserialize a SearchFilter instance from an XML string.
    ''' </summary>
    ''' <param name="xml">The XML string used to create the instance.</param>
    ''' <param name="obj">The instance created from the specified XML.</param>
    ''' <returns>True if successfully deserialized, False otherwise</returns>
    Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As SearchFilter) As Boolean
        Dim exception As Exception = Nothing
        ' Only the Boolean reports failure, and the exception is thrown away.
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' This overload throws. Nothing as xml fails in StringReader, and empty text or another root
    ''' element fails in the serializer.
    ''' </summary>
    Overloads Shared Function Deserialize(ByVal xml As String) As SearchFilter
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Dim reader As XmlReader = XmlReader.Create(sr)
            Return CType(Serializer.Deserialize(reader), SearchFilter)

        Finally
            If (Not sr Is Nothing) Then sr.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Saves this SearchFilter instance to an XML file.
    ''' </summary>
    ''' <param name="fileName">The full path of the file to save this configuration.</param>
    ''' <param name="encoding">The Encoding to use for the file.</param>
    ''' <param name="exception">The Exception, if one was thrown during the operation.</param>
    ''' <returns>True if successful, False otherwise.</returns>
    Public Overloads Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef [exception] As Exception) As Boolean
        [exception] = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As Exception
            [exception] = ex
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Saves this SearchFilter instance to an XML file using UTF8 encoding.
    ''' </summary>
    ''' <param name="fileName">The full path of the file to save this configuration.</param>
    ''' <param name="exception">The Exception, if one was thrown during the operation.</param>
    ''' <returns>True if successful, False otherwise.</returns>
    Overloads Overridable Function SaveToFile(ByVal fileName As String, ByRef [exception] As Exception) As Boolean
        Return SaveToFile(fileName, Encoding.UTF8, [exception])
    End Function

    ''' <summary>
    ''' Saves this SearchFilter instance to an XML file using UTF8 encoding.
    ''' </summary>
    ''' <param name="fileName">The full path of the file to save this configuration.</param>
    Overloads Overridable Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Saves this SearchFilter instance to an XML file.
    ''' </summary>
    ''' <param name="fileName">The full path of the file to save this configuration.</param>
    ''' <param name="encoding">The Encoding to use for the file.</param>
    Overloads Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As Encoding)

        Dim sw As StreamWriter = Nothing

        Try
            ' Serializing before opening the file keeps an existing file intact if serialization
            ' fails.
            Dim xml As String = Serialize(encoding)
            ' Append is False, so the file is overwritten. WriteLine ends the XML with a line
            ' break.
            sw = New StreamWriter(fileName, False, encoding)
            sw.WriteLine(xml)
            ' Close flushes the text, and the Finally Dispose only matters when writing throws.
            sw.Close()
        Finally
            If (Not sw Is Nothing) Then sw.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Load an SearchFilter instance from an XML file using the specified encoding.
    ''' </summary>
    ''' <param name="fileName">The full path of the file to load.</param>
    ''' <param name="encoding">The Encoding to use to read the file.</param>
    ''' <param name="obj">The SearchFilter instance loaded from the file, if successful.</param>
    ''' <param name="exception">The Exception, if one was thrown during the operation.</param>
    ''' <returns>True if successful, False otherwise.</returns>
    Overloads Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef obj As SearchFilter, _
            ByRef [exception] As Exception) As Boolean
        [exception] = Nothing
        obj = Nothing
        Try
            ' obj remains Nothing if loading fails.
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As Exception
            [exception] = ex
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Load an SearchFilter instance from an XML file using UTF8 encoding.
    ''' </summary>
    ''' <param name="fileName">The full path of the file to load.</param>
    ''' <param name="obj">The SearchFilter instance loaded from the file, if successful.</param>
    ''' <param name="exception">The Exception, if one was thrown during the operation.</param>
    ''' <returns>True if successful, False otherwise.</returns>
    Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As SearchFilter, ByRef [exception] As Exception) As Boolean
        Return LoadFromFile(fileName, Encoding.UTF8, obj, [exception])
    End Function

    ''' <summary>
    ''' Load an SearchFilter instance from an XML file using UTF8 encoding.
    ''' </summary>
    ''' <param name="fileName">The full path of the file to load.</param>
    ''' <param name="obj">The SearchFilter instance loaded from the file, if successful.</param>
    ''' <returns>True if successful, False otherwise.</returns>
    Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As SearchFilter) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Overloads Shared Function LoadFromFile(ByVal fileName As String) As SearchFilter
        Return LoadFromFile(fileName, Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Load an SearchFilter instance from an XML file using the specified encoding.
    ''' </summary>
    ''' <param name="fileName">The full path of the file to load.</param>
    ''' <param name="encoding">The Encoding to use to read the file.</param>
    Overloads Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding) As SearchFilter
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' A missing file throws FileNotFoundException because of FileMode.Open.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            ' A byte order mark in the file takes precedence over the encoding argument.
            ' SaveToFile writes the byte order mark of its encoding, if that encoding has one.
            sr = New StreamReader(fs, encoding)
            Dim xml As String = sr.ReadToEnd()
            ' The file is read fully and released before parsing begins.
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
End Namespace
End Namespace
