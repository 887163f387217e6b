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

#Region " Sender "
''' <summary>
''' The root element is Sender in the inspection-plusplus namespace. AppID and Domain are attributes
''' of it, with no child elements.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"), _
 System.Serializable(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)> _
Public Class Sender

    ''' <summary>
    ''' XmlSerializer ignores these private fields and uses the public properties instead.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Private appIDField As String

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Private domainField As String

    ''' <summary>
    ''' Nothing omits the AppID attribute, and an absent attribute reads back as Nothing.
    ''' </summary>
    <XmlAttribute()> _
    Public Property AppID() As String
        Get
            Return appIDField
        End Get
        Set(ByVal value As String)
            appIDField = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing omits the Domain attribute, and an absent attribute reads back as Nothing.
    ''' </summary>
    <XmlAttribute()> _
    Public Property Domain() As String
        Get
            Return domainField
        End Get
        Set(ByVal value As String)
            domainField = value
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
            ' Built on first use and shared by all instances. Only a Sender root in the
            ' inspection-plusplus namespace can be read.
            If sSerializer Is Nothing Then sSerializer = New XmlSerializer(GetType(Sender))
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Serialize this instance of Sender to an XML string.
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
            ' Rewind first, because the writer leaves ms at its end and ReadToEnd would otherwise
            ' return nothing.
            ms.Seek(0, SeekOrigin.Begin)
            ' This reader consumes any byte order mark, so the preamble is not part of the result.
            sr = New StreamReader(ms, encoding)
            Return sr.ReadToEnd()

        Finally
            ' Closing sr closes ms too, and the second Dispose is a permitted repeat.
            If (Not sr Is Nothing) Then sr.Dispose()
            If (Not ms Is Nothing) Then ms.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Serialize this instance of Sender to an XML string.
    ''' </summary>
    ''' <returns>An XML string representation of this instance.</returns>
    Overridable Function Serialize() As String
        Return Serialize(Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Deserialize a Sender instance from an XML string.
    ''' </summary>
    ''' <param name="xml">The XML string used to create the instance.</param>
    ''' <param name="obj">The instance created from the specified XML.</param>
    ''' <param name="exception">The Exception, if one was thrown during the operation.</param>
    ''' <returns>True if successfully deserialized, False otherwise</returns>
    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As Sender, ByRef [exception] As Exception) As Boolean
        ' Both outputs are cleared first. On failure obj is Nothing and exception carries the
        ' cause.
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
    ''' Deserialize a Sender instance from an XML string.
    ''' </summary>
    ''' <param name="xml">The XML string used to create the instance.</param>
    ''' <param name="obj">The instance created from the specified XML.</param>
    ''' <returns>True if successfully deserialized, False otherwise</returns>
    Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As Sender) As Boolean
        Dim exception As Exception = Nothing
        ' The exception is discarded, leaving only the Boolean to signal failure.
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' This overload throws. Nothing as xml fails in StringReader, and empty text or a different
    ''' root fails in the serializer.
    ''' </summary>
    Overloads Shared Function Deserialize(ByVal xml As String) As Sender
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Dim reader As XmlReader = XmlReader.Create(sr)
            Return CType(Serializer.Deserialize(reader), Sender)

        Finally
            If (Not sr Is Nothing) Then sr.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Saves this Sender instance to an XML file.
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
    ''' Saves this Sender instance to an XML file using UTF8 encoding.
    ''' </summary>
    ''' <param name="fileName">The full path of the file to save this configuration.</param>
    ''' <param name="exception">The Exception, if one was thrown during the operation.</param>
    ''' <returns>True if successful, False otherwise.</returns>
    Overloads Overridable Function SaveToFile(ByVal fileName As String, ByRef [exception] As Exception) As Boolean
        Return SaveToFile(fileName, Encoding.UTF8, [exception])
    End Function

    ''' <summary>
    ''' Saves this Sender instance to an XML file using UTF8 encoding.
    ''' </summary>
    ''' <param name="fileName">The full path of the file to save this configuration.</param>
    Overloads Overridable Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Saves this Sender instance to an XML file.
    ''' </summary>
    ''' <param name="fileName">The full path of the file to save this configuration.</param>
    ''' <param name="encoding">The Encoding to use for the file.</param>
    Overloads Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As Encoding)

        Dim sw As StreamWriter = Nothing

        Try
            ' The XML is produced before the file is opened, so a serialization error does not
            ' truncate an existing file.
            Dim xml As String = Serialize(encoding)
            ' Append is False, so an existing file is overwritten. WriteLine appends a line break.
            sw = New StreamWriter(fileName, False, encoding)
            sw.WriteLine(xml)
            ' Close flushes the text, and the Finally Dispose only matters if writing throws.
            sw.Close()
        Finally
            If (Not sw Is Nothing) Then sw.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Load an Sender instance from an XML file using the specified encoding.
    ''' </summary>
    ''' <param name="fileName">The full path of the file to load.</param>
    ''' <param name="encoding">The Encoding to use to read the file.</param>
    ''' <param name="obj">The Sender instance loaded from the file, if successful.</param>
    ''' <param name="exception">The Exception, if one was thrown during the operation.</param>
    ''' <returns>True if successful, False otherwise.</returns>
    Overloads Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef obj As Sender, _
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
    ''' Load an Sender instance from an XML file using UTF8 encoding.
    ''' </summary>
    ''' <param name="fileName">The full path of the file to load.</param>
    ''' <param name="obj">The Sender instance loaded from the file, if successful.</param>
    ''' <param name="exception">The Exception, if one was thrown during the operation.</param>
    ''' <returns>True if successful, False otherwise.</returns>
    Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Sender, ByRef [exception] As Exception) As Boolean
        Return LoadFromFile(fileName, Encoding.UTF8, obj, [exception])
    End Function

    ''' <summary>
    ''' Load an Sender instance from an XML file using UTF8 encoding.
    ''' </summary>
    ''' <param name="fileName">The full path of the file to load.</param>
    ''' <param name="obj">The Sender instance loaded from the file, if successful.</param>
    ''' <returns>True if successful, False otherwise.</returns>
    Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Sender) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Overloads Shared Function LoadFromFile(ByVal fileName As String) As Sender
        Return LoadFromFile(fileName, Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Load an Sender instance from an XML file using the specified encoding.
    ''' </summary>
    ''' <param name="fileName">The full path of the file to load.</param>
    ''' <param name="encoding">The Encoding to use to read the file.</param>
    Overloads Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding) As Sender
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' FileMode.Open requires an existing file and otherwise throws FileNotFoundException.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            ' A byte order mark overrides the encoding argument. Files from SaveToFile carry the
            ' preamble of the encoding they were saved with, if it has one.
            sr = New StreamReader(fs, encoding)
            Dim xml As String = sr.ReadToEnd()
            ' The file is read fully and closed before parsing, so it is not held open during
            ' deserialization.
            sr.Close()

            fs.Close()

            Return Deserialize(xml)

        Finally
            ' These repeat the earlier closes on success and only matter when opening or reading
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
