Option Strict Off
Option Explicit On


Imports System.IO
Imports System.Xml.Serialization
Imports System.Xml


Imports System.Text
Imports System.CodeDom.Compiler
Imports System.ComponentModel

#Region " ReturnStatus "
''' <summary>
''' The root element is ReturnStatus in the inspection-plusplus namespace. Message and each
''' ObjectStatus entry are child elements, and status is an attribute.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"), _
 System.Serializable(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)> _
Public Class ReturnStatus

    ''' <summary>
    ''' XmlSerializer ignores private fields, so only the public properties below reach the XML.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Private messageField As String

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Private objectStatusField As ObjectStatus()

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Private statusField As Integer

    ''' <summary>
    ''' A Nothing message writes no element and reads back as Nothing.
    ''' </summary>
    Public Property Message() As String
        Get
            Return messageField
        End Get
        Set(ByVal value As String)
            messageField = value
        End Set
    End Property

    ''' <summary>
    ''' Each array entry becomes its own ObjectStatus element directly under the root, with no
    ''' wrapper. Nothing writes none, and XML without any such elements leaves the property Nothing
    ''' rather than an empty array.
    ''' </summary>
    <XmlElement("ObjectStatus")> _
    Public Property ObjectStatus() As ObjectStatus()
        Get
            Return objectStatusField
        End Get
        Set(ByVal value As ObjectStatus())
            objectStatusField = value
        End Set
    End Property

    ''' <summary>
    ''' As an Integer attribute, status is always written, even when it is 0, and reads as 0 when
    ''' the attribute is absent.
    ''' </summary>
    <XmlAttribute()> _
    Public Property status() As Integer
        Get
            Return statusField
        End Get
        Set(ByVal value As Integer)
            statusField = value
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
            ' Built once on first use and shared by all instances. Only a ReturnStatus root in the
            ' inspection-plusplus namespace can be read.
            If sSerializer Is Nothing Then sSerializer = New XmlSerializer(GetType(ReturnStatus))
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Serialize this instance of ReturnStatus to an XML string.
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
            ' Rewinding is required because the writer leaves ms at its end. Otherwise the result
            ' would be empty.
            ms.Seek(0, SeekOrigin.Begin)
            ' The reader detects and drops a byte order mark, so the writer's preamble never
            ' reaches the returned string.
            sr = New StreamReader(ms, encoding)
            Return sr.ReadToEnd()

        Finally
            ' Closing sr also closes ms, and the second Dispose is a harmless repeat.
            If (Not sr Is Nothing) Then sr.Dispose()
            If (Not ms Is Nothing) Then ms.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Serialize this instance of ReturnStatus to an XML string.
    ''' </summary>
    ''' <returns>An XML string representation of this instance.</returns>
    Overridable Function Serialize() As String
        Return Serialize(Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Deserialize a ReturnStatus instance from an XML string.
    ''' </summary>
    ''' <param name="xml">The XML string used to create the instance.</param>
    ''' <param name="obj">The instance created from the specified XML.</param>
    ''' <param name="exception">The Exception, if one was thrown during the operation.</param>
    ''' <returns>True if successfully deserialized, False otherwise</returns>
    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As ReturnStatus, ByRef [exception] As Exception) As Boolean
        ' Outputs are cleared first, so on failure obj is Nothing and exception holds the cause,
        ' never a stale value.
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
    ''' Deserialize a ReturnStatus instance from an XML string.
    ''' </summary>
    ''' <param name="xml">The XML string used to create the instance.</param>
    ''' <param name="obj">The instance created from the specified XML.</param>
    ''' <returns>True if successfully deserialized, False otherwise</returns>
    Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As ReturnStatus) As Boolean
        Dim exception As Exception = Nothing
        ' The exception is dropped, and only the Boolean signals failure.
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' This overload throws. Nothing as xml fails in StringReader, and empty text or a different
    ''' root element fails in the serializer.
    ''' </summary>
    Overloads Shared Function Deserialize(ByVal xml As String) As ReturnStatus
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Dim reader As XmlReader = XmlReader.Create(sr)
            Return CType(Serializer.Deserialize(reader), ReturnStatus)

        Finally
            If (Not sr Is Nothing) Then sr.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Saves this ReturnStatus instance to an XML file.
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
    ''' Saves this ReturnStatus instance to an XML file using UTF8 encoding.
    ''' </summary>
    ''' <param name="fileName">The full path of the file to save this configuration.</param>
    ''' <param name="exception">The Exception, if one was thrown during the operation.</param>
    ''' <returns>True if successful, False otherwise.</returns>
    Overloads Overridable Function SaveToFile(ByVal fileName As String, ByRef [exception] As Exception) As Boolean
        Return SaveToFile(fileName, Encoding.UTF8, [exception])
    End Function

    ''' <summary>
    ''' Saves this ReturnStatus instance to an XML file using UTF8 encoding.
    ''' </summary>
    ''' <param name="fileName">The full path of the file to save this configuration.</param>
    Overloads Overridable Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Saves this ReturnStatus instance to an XML file.
    ''' </summary>
    ''' <param name="fileName">The full path of the file to save this configuration.</param>
    ''' <param name="encoding">The Encoding to use for the file.</param>
    Overloads Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As Encoding)

        Dim sw As StreamWriter = Nothing

        Try
            ' The XML is built before the file is opened, so a serialization error leaves an
            ' existing file unchanged.
            Dim xml As String = Serialize(encoding)
            ' Append is False, so an existing file is replaced. A line break follows the XML.
            sw = New StreamWriter(fileName, False, encoding)
            sw.WriteLine(xml)
            ' Close flushes the text, and the Finally Dispose only matters if writing throws.
            sw.Close()
        Finally
            If (Not sw Is Nothing) Then sw.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Load an ReturnStatus instance from an XML file using the specified encoding.
    ''' </summary>
    ''' <param name="fileName">The full path of the file to load.</param>
    ''' <param name="encoding">The Encoding to use to read the file.</param>
    ''' <param name="obj">The ReturnStatus instance loaded from the file, if successful.</param>
    ''' <param name="exception">The Exception, if one was thrown during the operation.</param>
    ''' <returns>True if successful, False otherwise.</returns>
    Overloads Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef obj As ReturnStatus, _
            ByRef [exception] As Exception) As Boolean
        [exception] = Nothing
        obj = Nothing
        Try
            ' obj stays Nothing when loading fails.
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As Exception
            [exception] = ex
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Load an ReturnStatus instance from an XML file using UTF8 encoding.
    ''' </summary>
    ''' <param name="fileName">The full path of the file to load.</param>
    ''' <param name="obj">The ReturnStatus instance loaded from the file, if successful.</param>
    ''' <param name="exception">The Exception, if one was thrown during the operation.</param>
    ''' <returns>True if successful, False otherwise.</returns>
    Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ReturnStatus, ByRef [exception] As Exception) As Boolean
        Return LoadFromFile(fileName, Encoding.UTF8, obj, [exception])
    End Function

    ''' <summary>
    ''' Load an ReturnStatus instance from an XML file using UTF8 encoding.
    ''' </summary>
    ''' <param name="fileName">The full path of the file to load.</param>
    ''' <param name="obj">The ReturnStatus instance loaded from the file, if successful.</param>
    ''' <returns>True if successful, False otherwise.</returns>
    Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ReturnStatus) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Overloads Shared Function LoadFromFile(ByVal fileName As String) As ReturnStatus
        Return LoadFromFile(fileName, Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Load an ReturnStatus instance from an XML file using the specified encoding.
    ''' </summary>
    ''' <param name="fileName">The full path of the file to load.</param>
    ''' <param name="encoding">The Encoding to use to read the file.</param>
    Overloads Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding) As ReturnStatus
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' FileMode.Open throws FileNotFoundException for a missing file.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            ' A byte order mark in the file overrides the encoding argument. SaveToFile writes
            ' the preamble of the encoding it is given, if that encoding has one.
            sr = New StreamReader(fs, encoding)
            Dim xml As String = sr.ReadToEnd()
            ' Reading everything and closing both streams before parsing releases the file before
            ' deserialization starts.
            sr.Close()

            fs.Close()

            Return Deserialize(xml)

        Finally
            ' These repeat the closes above on success and matter only when opening or reading
            ' throws.
            If (Not fs Is Nothing) Then fs.Dispose()
            If (Not sr Is Nothing) Then sr.Dispose()
        End Try

    End Function

#End Region

End Class
#End Region
