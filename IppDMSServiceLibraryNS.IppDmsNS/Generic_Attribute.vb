Option Strict Off
Option Explicit On
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text
Imports System.ComponentModel

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Vector3D_Attribute)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Textual_Attribute)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Numerical_Attribute)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Boolean_Attribute)),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Generic_Attribute
    Inherits IppDMSentity
    
    ''' <summary>
    ''' Backing field for Generic_Attribute_Type_ref; it holds an ID4Referencing, not a
    ''' Generic_Attribute_Type, so writing an attribute does not nest its type object. It stays
    ''' Nothing until assigned, and the element is then left out of the XML.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private generic_Attribute_Type_refField As ID4Referencing
    
    ''' <summary>
    ''' Shared by every instance of this class and filled lazily by the Serializer property, since
    ''' constructing an XmlSerializer is costly.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    '''<remarks/>
    Public Property Generic_Attribute_Type_ref() As ID4Referencing
        Get
            Return Me.generic_Attribute_Type_refField
        End Get
        Set
            Me.generic_Attribute_Type_refField = value
        End Set
    End Property
    
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            ' Builds the serializer only while the cached one is still Nothing, so later calls
            ' reuse the same instance.
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Generic_Attribute))
            End If
            Return sSerializer
        End Get
    End Property
    
#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Serializes current Generic_Attribute object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Shadows Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim streamReader As StreamReader = Nothing
        Dim memoryStream As MemoryStream = Nothing
        Try
            memoryStream = New MemoryStream()
            ' The writer settings carry the encoding, which sets both the bytes written and the
            ' name in the XML declaration, for example encoding="utf-8" for the UTF8 default.
            Dim settings = New XmlWriterSettings
            settings.Encoding = encoding

            Dim xmlWriter As XmlWriter = XmlWriter.Create(memoryStream, settings)

            ' Uses the shared serializer built for Generic_Attribute; a subclass instance reached
            ' through a Generic_Attribute reference is written with an xsi:type attribute naming
            ' its type.
            Serializer.Serialize(xmlWriter, Me)
            ' Rewinds so the reader sees everything the serializer wrote; without it ReadToEnd
            ' would start at the end and return an empty string.
            memoryStream.Seek(0, SeekOrigin.Begin)
            ' With the encoding argument, the reader goes by the byte order mark, defaulting to
            ' that encoding.
            streamReader = New StreamReader(memoryStream, encoding)
            Dim xmlString = streamReader.ReadToEnd()
            Return xmlString
        Finally
            ' Disposing the reader also closes the memory stream; the second check then disposes
            ' it again, which IDisposable allows. Each is checked for Nothing because an earlier
            ' step may have thrown before it was assigned.
            If (Not (streamReader) Is Nothing) Then
                streamReader.Dispose()
            End If
            If (Not (memoryStream) Is Nothing) Then
                memoryStream.Dispose()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Shorthand with UTF-8, so the declaration reads encoding="utf-8".
    ''' </summary>
    Public Overridable Shadows Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Deserializes workflow markup into an Generic_Attribute object
    ''' </summary>
    ''' <param name="xml">string workflow markup to deserialize</param>
    ''' <param name="obj">Output Generic_Attribute object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Generic_Attribute, ByRef exception As Exception) As Boolean
        ' Both outputs are cleared first, so on failure obj stays Nothing and exception holds the
        ' thrown error; on success exception stays Nothing.
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Same as the three-argument form but discards the exception, so the caller sees only True or
    ''' False.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Generic_Attribute) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As Generic_Attribute
        Dim stringReader As StringReader = Nothing
        Try
            ' A Nothing xml makes StringReader throw, and empty or malformed text makes the
            ' serializer throw; both reach the caller unless one of the Boolean overloads catches
            ' them.
            stringReader = New StringReader(xml)
            ' The cast yields a subclass instance when the root carries an xsi:type naming one of
            ' the included types; a root element with another name makes the serializer throw.
            Return CType(Serializer.Deserialize(XmlReader.Create(stringReader)), Generic_Attribute)
        Finally
            If (Not (stringReader) Is Nothing) Then
                stringReader.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Serializes current Generic_Attribute object into file
    ''' </summary>
    ''' <param name="fileName">full path of outupt xml file</param>
    ''' <param name="exception">output Exception value if failed</param>
    ''' <returns>true if can serialize and save into file; otherwise, false</returns>
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As Exception) As Boolean
        ' Catches any failure from serializing, opening or writing the file. A Vector3D_Attribute
        ' reached through a Generic_Attribute reference still runs this class's versions, because
        ' the subclass hides these methods rather than overriding them.
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch e As Exception
            exception = e
            Return False
        End Try
    End Function
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function
    ''' <summary>
    ''' Throws on failure, unlike the Function overloads that take an exception argument.
    ''' </summary>
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim streamWriter As StreamWriter = Nothing
        Try
            ' Rendering first means a serialization error is thrown before the file is opened, so
            ' an existing file is not truncated in that case.
            Dim xmlString As String = Serialize(encoding)
            ' The file is in the encoding argument, which also affects the text produced by
            ' Serialize.
            streamWriter = New StreamWriter(fileName, False, encoding)
            ' WriteLine adds a line break after the closing tag; the False argument above replaces
            ' any existing file instead of appending.
            streamWriter.WriteLine(xmlString)
            streamWriter.Close()
        Finally
            If (Not (streamWriter) Is Nothing) Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Deserializes xml markup from file into an Generic_Attribute object
    ''' </summary>
    ''' <param name="fileName">string xml file to load and deserialize</param>
    ''' <param name="obj">Output Generic_Attribute object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Generic_Attribute, ByRef exception As Exception) As Boolean
        ' Clears both outputs first; a missing file, a read error or bad XML all end with obj
        ' Nothing, the error in exception and a False result.
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Defaults to UTF-8 for decoding; a byte order mark in the file still takes precedence.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Generic_Attribute, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Generic_Attribute) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As Generic_Attribute
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Generic_Attribute
        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' FileMode.Open requires the file to exist and throws otherwise; read-only access
            ' means the file need not be writable.
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            ' The encoding is only the fallback; a byte order mark at the start of the file
            ' decides the decoding when present.
            sr = New StreamReader(file, encoding)
            Dim xmlString As String = sr.ReadToEnd()
            ' Both streams are closed before parsing, so the file is released while Deserialize
            ' runs; the Finally block then only disposes them again, or closes them if reading
            ' threw.
            sr.Close()
            file.Close()

            ' Parsing works on the already decoded string, so the encoding name in the XML
            ' declaration does not change how the file was read.
            Return Deserialize(xmlString)
        Finally
            If (Not (file) Is Nothing) Then
                file.Dispose()
            End If
            If (Not (sr) Is Nothing) Then
                sr.Dispose()
            End If
        End Try
    End Function
#End Region

End Class
