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
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Gen_Vector3D_Type)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Gen_Enumeration_Type)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Gen_Function_Type)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Gen_Boolean_Type)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Gen_Numerical_Type)),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Generic_Attribute_Type
    Inherits IppDMSentity
    
    ''' <summary>
    ''' Backing array for Code; a Nothing array leaves the Code element out, and the array-item
    ''' setting means entries are never written with xsi:nil.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private codeField() As DisplayID
    
    ''' <summary>
    ''' Integer, so it is always written, as 0 when never set; there is no Specified flag to leave
    ''' it out.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private indexField As Integer
    
    ''' <summary>
    ''' Nothing is omitted from the XML and read back as Nothing, while an empty string is written
    ''' as an empty element and read back as an empty string.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private unitField As String
    
    ''' <summary>
    ''' Holds the nested attribute object itself; it is written inside this element under
    ''' Generic_Attribute's rules, including xsi:type for its subclasses.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private generic_AttributeField As Generic_Attribute
    
    ''' <summary>
    ''' Separate from the cache in Generic_Attribute: each class keeps its own serializer built for
    ''' its own root type.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)>  _
    Public Property Code() As DisplayID()
        Get
            Return Me.codeField
        End Get
        Set
            Me.codeField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Index() As Integer
        Get
            Return Me.indexField
        End Get
        Set
            Me.indexField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Unit() As String
        Get
            Return Me.unitField
        End Get
        Set
            Me.unitField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Generic_Attribute() As Generic_Attribute
        Get
            Return Me.generic_AttributeField
        End Get
        Set
            Me.generic_AttributeField = value
        End Set
    End Property
    
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            ' Created on first access and reused afterwards by every Serialize and Deserialize
            ' call of this class.
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Generic_Attribute_Type))
            End If
            Return sSerializer
        End Get
    End Property
    
#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Serializes current Generic_Attribute_Type object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Shadows Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim streamReader As StreamReader = Nothing
        Dim memoryStream As MemoryStream = Nothing
        Try
            ' The XML is built entirely in memory; nothing reaches a file from here.
            memoryStream = New MemoryStream()
            Dim settings = New XmlWriterSettings
            ' With the UTF8 default the writer puts a byte order mark at the start of the stream
            ' and the declaration reads encoding="utf-8".
            settings.Encoding = encoding

            Dim xmlWriter As XmlWriter = XmlWriter.Create(memoryStream, settings)

            ' Writes this object as the root; an instance of a derived type is marked with
            ' xsi:type because of the XmlInclude list.
            Serializer.Serialize(xmlWriter, Me)
            ' After writing, the position is at the end, so without this rewind ReadToEnd would
            ' return an empty string.
            memoryStream.Seek(0, SeekOrigin.Begin)
            ' Decoding follows the byte order mark if present, otherwise the encoding argument.
            ' The declaration inside the text still names the encoding argument.
            streamReader = New StreamReader(memoryStream, encoding)
            Dim xmlString = streamReader.ReadToEnd()
            Return xmlString
        Finally
            ' The reader is disposed first, which also closes the stream, then the stream itself;
            ' each is checked for Nothing because an earlier step may have thrown before it was
            ' assigned.
            If (Not (streamReader) Is Nothing) Then
                streamReader.Dispose()
            End If
            If (Not (memoryStream) Is Nothing) Then
                memoryStream.Dispose()
            End If
        End Try
    End Function
    ''' <summary>
    ''' UTF-8 default for callers that do not pick an encoding.
    ''' </summary>
    Public Overridable Shadows Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function
    ''' <summary>
    ''' Deserializes workflow markup into an Generic_Attribute_Type object
    ''' </summary>
    ''' <param name="xml">string workflow markup to deserialize</param>
    ''' <param name="obj">Output Generic_Attribute_Type object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Generic_Attribute_Type, ByRef exception As Exception) As Boolean
        ' Resetting obj before the attempt means a failed parse leaves obj Nothing rather than a
        ' partly built object.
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
    ''' Discards the captured exception; only the Boolean tells success.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Generic_Attribute_Type) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As Generic_Attribute_Type
        Dim stringReader As StringReader = Nothing
        Try
            ' StringReader throws on a Nothing string; through the Boolean overloads that ends as
            ' a False result.
            stringReader = New StringReader(xml)
            ' The result can be one of the five included derived types when the root carries a
            ' matching xsi:type.
            Return CType(Serializer.Deserialize(XmlReader.Create(stringReader)), Generic_Attribute_Type)
        Finally
            If (Not (stringReader) Is Nothing) Then
                stringReader.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Serializes current Generic_Attribute_Type object into file
    ''' </summary>
    ''' <param name="fileName">full path of outupt xml file</param>
    ''' <param name="exception">output Exception value if failed</param>
    ''' <returns>true if can serialize and save into file; otherwise, false</returns>
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As Exception) As Boolean
        ' Wraps the throwing overload; whatever it throws is stored in exception and False is
        ' returned.
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch e As Exception
            exception = e
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Same as above with UTF-8 as the encoding.
    ''' </summary>
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim streamWriter As StreamWriter = Nothing
        Try
            ' Serializing before creating the StreamWriter keeps an existing file intact when
            ' serialization throws.
            Dim xmlString As String = Serialize(encoding)
            ' Output is encoded with the encoding that was passed to Serialize above.
            streamWriter = New StreamWriter(fileName, False, encoding)
            ' The text is followed by a line break; the False argument above overwrites rather
            ' than appends.
            streamWriter.WriteLine(xmlString)
            streamWriter.Close()
        Finally
            ' Close already released the file on success; this Dispose covers the case where
            ' WriteLine threw.
            If (Not (streamWriter) Is Nothing) Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Deserializes xml markup from file into an Generic_Attribute_Type object
    ''' </summary>
    ''' <param name="fileName">string xml file to load and deserialize</param>
    ''' <param name="obj">Output Generic_Attribute_Type object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Generic_Attribute_Type, ByRef exception As Exception) As Boolean
        ' Both outputs are reset so that a failure leaves obj Nothing and the thrown error in
        ' exception.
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
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Generic_Attribute_Type, ByRef exception As Exception) As Boolean
        ' Uses UTF-8 unless the file starts with a different byte order mark.
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Generic_Attribute_Type) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As Generic_Attribute_Type
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Generic_Attribute_Type
        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' Throws when the file is missing; the file is opened for reading only.
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            ' The given encoding applies only when no byte order mark is found.
            sr = New StreamReader(file, encoding)
            Dim xmlString As String = sr.ReadToEnd()
            ' Closing before parsing releases the file handle early; the Finally disposals then do
            ' no further work on success.
            sr.Close()
            file.Close()

            ' Parsing happens after the streams close, so a parse error does not keep the file
            ' open.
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
