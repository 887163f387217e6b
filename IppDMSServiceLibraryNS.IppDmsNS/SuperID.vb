Option Strict Off
Option Explicit On

Imports System.Xml.Serialization
Imports System.IO
Imports System.Text
Imports System.Xml


'''<summary>
'''Commmon ID attributes
'''</summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.inspection-plusplus.org", IsNullable:=false),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(ID4Referencing)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(ID4Objects))>  _
Public Class SuperID
    
    ''' <summary>
    ''' Base type for the identifier classes. Its XmlInclude entries let this serializer write
    ''' and read ID4Referencing and ID4Objects instances, marked with an xsi:type attribute.
    ''' Each array item becomes its own Extension element directly under the parent, with no
    ''' wrapping element. Nothing writes no Extension elements.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Extension")>  _
    Public Property Extension() As Extension()
        Get
            Return Me.extensionField
        End Get
        Set
            Me.extensionField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Written as an attribute. When it is Nothing, the attribute is omitted.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property uuid() As String
        Get
            Return Me.uuidField
        End Get
        Set
            Me.uuidField = value
        End Set
    End Property
    
    ''' <summary>
    ''' The serializer is created once on first use and shared by all SuperID calls. Its
    ''' expected root element is SuperID.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (SuperID.sSerializer Is Nothing) Then
                SuperID.sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(SuperID))
            End If
            Return SuperID.sSerializer
        End Get
    End Property
    
    '''<summary>
    '''Serializes current SuperID object into an XML document
    '''</summary>
    '''<returns>string XML value</returns>
    Public Overridable Overloads Function Serialize(ByVal encoding As Encoding) As String
        ' The derived classes declare Serialize and SaveToFile with Overloads rather than
        ' Overrides. A call through a SuperID reference therefore runs this method and this
        ' serializer even for a derived instance. The output then has a SuperID root carrying
        ' xsi:type.
        Dim reader As StreamReader = Nothing
        Dim memStream As MemoryStream = Nothing
        Try
            memStream = New MemoryStream
            Dim settings As New XmlWriterSettings
            ' The Encoding property has been set to the following, but you could change this to suit your needs
            settings.Encoding = encoding
            Dim writer As XmlWriter = XmlWriter.Create(memStream, settings)
            ' Serialize this instance into the writer
            Serializer.Serialize(writer, Me)
            ' Return to the start of the buffer so ReadToEnd sees the whole document rather
            ' than nothing.
            memStream.Seek(0, SeekOrigin.Begin)
            reader = New StreamReader(memStream, encoding)
            Serialize = reader.ReadToEnd
        Finally
            ' Disposing the reader also closes the memory stream. Disposing the stream again
            ' below has no further effect.
            If (Not (reader) Is Nothing) Then
                reader.Dispose()
            End If
            If (Not (memStream) Is Nothing) Then
                memStream.Dispose()
            End If
        End Try
    End Function
    
    '''<summary>
    '''Serializes current SuperID object into an XML document
    '''</summary>
    '''<returns>string XML value</returns>
    Public Overridable Overloads Function Serialize() As String
        Return Me.Serialize(Encoding.UTF8)
    End Function
    
    '''<summary>
    '''Deserializes workflow markup into an SuperID object
    '''</summary>
    '''<param name="xml">string workflow markup to deserialize</param>
    '''<param name="obj">Output SuperID object</param>
    '''<param name="exception">output Exception value if deserialize failed</param>
    '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As SuperID, ByRef exception As System.Exception) As Boolean
        ' Clear the outputs first so a failed call leaves obj as Nothing. Every exception is
        ' turned into a False result.
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    ''' <summary>
    ''' The exception is discarded, so the caller learns only whether deserialization succeeded.
    ''' </summary>
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As SuperID) As Boolean
        Dim ex As System.Exception = Nothing
        Return Deserialize(xml, obj, ex)
    End Function
    
    Public Shared Overloads Function Deserialize(ByVal xml As String) As SuperID
        Dim reader As StringReader = Nothing
        Try
            reader = New StringReader(xml)
            ' The root must be SuperID in the expected namespace. An xsi:type naming one of
            ' the included types yields that derived instance, returned as SuperID.
            Return CType(Serializer.Deserialize(XmlReader.Create(reader)), SuperID)
        Finally
            If (Not (reader) Is Nothing) Then
                reader.Dispose()
            End If
        End Try
    End Function
    
    '''<summary>
    '''Serializes current SuperID object into file
    '''</summary>
    '''<param name="fileName">full path of outupt xml file</param>
    '''<param name="exception">output Exception value if failed</param>
    '''<returns>true if can serialize and save into file; otherwise, false</returns>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef exception As System.Exception) As Boolean
        ' Every failure from serializing or writing is returned through exception instead of
        ' being thrown.
        exception = Nothing
        Try
            Me.SaveToFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return Me.SaveToFile(fileName, Encoding.UTF8, exception)
    End Function
    
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        Me.SaveToFile(fileName, Encoding.UTF8)
    End Sub
    
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As Encoding)
        Dim writer As StreamWriter = Nothing
        Try
            Dim xml As String = Me.Serialize(encoding)
            ' The file gets the encoding argument, with its byte order mark if it has one, and
            ' the XML declaration names it too. The file is replaced, not
            ' appended to.
            writer = New StreamWriter(fileName, false, encoding)
            ' WriteLine adds a line break after the document.
            writer.WriteLine(xml)
            writer.Close
        Finally
            If (Not (writer) Is Nothing) Then
                writer.Dispose()
            End If
        End Try
    End Sub
    
    '''<summary>
    '''Deserializes xml markup from file into an SuperID object
    '''</summary>
    '''<param name="fileName">string xml file to load and deserialize</param>
    '''<param name="obj">Output SuperID object</param>
    '''<param name="exception">output Exception value if deserialize failed</param>
    '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef obj As SuperID, ByRef exception As System.Exception) As Boolean
        ' On any failure, including a missing or unreadable file, obj stays Nothing.
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As SuperID, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, Encoding.UTF8, obj, exception)
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As SuperID) As Boolean
        Dim ex As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, ex)
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String) As SuperID
        Return LoadFromFile(fileName, Encoding.UTF8)
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding) As SuperID
        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' Throws when the file does not exist. Read-only access is enough here.
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            ' A byte order mark in the file overrides the encoding argument.
            sr = New StreamReader(file, encoding)
            Dim xmlString As String = sr.ReadToEnd
            ' Close the file before parsing so it is not held open while Deserialize runs. The
            ' Dispose calls in Finally repeat this without effect, and they cover the path
            ' where reading throws.
            sr.Close
            file.Close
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
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private extensionField() As Extension
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private uuidField As String
    
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
End Class

'''<summary>
'''Extension element for Any
'''</summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Extension
    
    ''' <summary>
    ''' XmlAnyElement collects every child element of Extension as a raw XmlElement, whatever
    ''' its name or namespace, and writes those elements back as they are. This is how
    ''' vendor-specific content passes through without being mapped to properties.
    ''' </summary>
    <System.Xml.Serialization.XmlAnyElementAttribute()>  _
    Public Property Any() As System.Xml.XmlElement()
        Get
            Return Me.anyField
        End Get
        Set
            Me.anyField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Written as an attribute. When it is Nothing, the attribute is omitted.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property vendor() As String
        Get
            Return Me.vendorField
        End Get
        Set
            Me.vendorField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Separate cached serializer whose root element is Extension.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (Extension.sSerializer Is Nothing) Then
                Extension.sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Extension))
            End If
            Return Extension.sSerializer
        End Get
    End Property
    
    '''<summary>
    '''Serializes current Extension object into an XML document
    '''</summary>
    '''<returns>string XML value</returns>
    Public Overridable Overloads Function Serialize(ByVal encoding As Encoding) As String
        Dim reader As StreamReader = Nothing
        Dim memStream As MemoryStream = Nothing
        Try
            memStream = New MemoryStream
            Dim settings As New XmlWriterSettings
            ' The Encoding property has been set to the following, but you could change this to suit your needs
            settings.Encoding = encoding
            Dim writer As XmlWriter = XmlWriter.Create(memStream, settings)
            ' Serialize this instance into the writer
            Serializer.Serialize(writer, Me)
            ' Rewind before reading. Otherwise the result is an empty string.
            memStream.Seek(0, SeekOrigin.Begin)
            reader = New StreamReader(memStream, encoding)
            Serialize = reader.ReadToEnd
        Finally
            If (Not (reader) Is Nothing) Then
                reader.Dispose()
            End If
            If (Not (memStream) Is Nothing) Then
                memStream.Dispose()
            End If
        End Try
    End Function
    
    '''<summary>
    '''Serializes current Extension object into an XML document
    '''</summary>
    '''<returns>string XML value</returns>
    Public Overridable Overloads Function Serialize() As String
        Return Me.Serialize(Encoding.UTF8)
    End Function
    
    '''<summary>
    '''Deserializes workflow markup into an Extension object
    '''</summary>
    '''<param name="xml">string workflow markup to deserialize</param>
    '''<param name="obj">Output Extension object</param>
    '''<param name="exception">output Exception value if deserialize failed</param>
    '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As Extension, ByRef exception As System.Exception) As Boolean
        ' On failure obj stays Nothing and exception carries the cause.
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As Extension) As Boolean
        Dim ex As System.Exception = Nothing
        Return Deserialize(xml, obj, ex)
    End Function
    
    Public Shared Overloads Function Deserialize(ByVal xml As String) As Extension
        Dim reader As StringReader = Nothing
        Try
            reader = New StringReader(xml)
            ' The root element must be Extension in the inspection-plusplus namespace, or this
            ' throws.
            Return CType(Serializer.Deserialize(XmlReader.Create(reader)), Extension)
        Finally
            If (Not (reader) Is Nothing) Then
                reader.Dispose()
            End If
        End Try
    End Function
    
    '''<summary>
    '''Serializes current Extension object into file
    '''</summary>
    '''<param name="fileName">full path of outupt xml file</param>
    '''<param name="exception">output Exception value if failed</param>
    '''<returns>true if can serialize and save into file; otherwise, false</returns>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            Me.SaveToFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return Me.SaveToFile(fileName, Encoding.UTF8, exception)
    End Function
    
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        Me.SaveToFile(fileName, Encoding.UTF8)
    End Sub
    
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As Encoding)
        Dim writer As StreamWriter = Nothing
        Try
            Dim xml As String = Me.Serialize(encoding)
            ' Written in the encoding argument, which also changes the
            ' declaration text.
            writer = New StreamWriter(fileName, false, encoding)
            writer.WriteLine(xml)
            writer.Close
        Finally
            If (Not (writer) Is Nothing) Then
                writer.Dispose()
            End If
        End Try
    End Sub
    
    '''<summary>
    '''Deserializes xml markup from file into an Extension object
    '''</summary>
    '''<param name="fileName">string xml file to load and deserialize</param>
    '''<param name="obj">Output Extension object</param>
    '''<param name="exception">output Exception value if deserialize failed</param>
    '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef obj As Extension, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As Extension, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, Encoding.UTF8, obj, exception)
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As Extension) As Boolean
        Dim ex As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, ex)
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String) As Extension
        Return LoadFromFile(fileName, Encoding.UTF8)
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding) As Extension
        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' Throws if the file is missing. Any byte order mark takes precedence over the
            ' encoding passed in.
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(file, encoding)
            Dim xmlString As String = sr.ReadToEnd
            sr.Close
            file.Close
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
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private anyField() As System.Xml.XmlElement
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private vendorField As String
    
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
End Class

'''<summary>
'''Special IDs for Objects
'''</summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class ID4Objects
    Inherits SuperID
    
    ''' <summary>
    ''' Adds no members of its own. It differs from SuperID only by type, so its root element is
    ''' ID4Objects and it has its own cached serializer. Inherited Extension and uuid are
    ''' written as for SuperID.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (ID4Objects.sSerializer Is Nothing) Then
                ID4Objects.sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ID4Objects))
            End If
            Return ID4Objects.sSerializer
        End Get
    End Property
    
    '''<summary>
    '''Serializes current ID4Objects object into an XML document
    '''</summary>
    '''<returns>string XML value</returns>
    Public Overridable Overloads Function Serialize(ByVal encoding As Encoding) As String
        Dim reader As StreamReader = Nothing
        Dim memStream As MemoryStream = Nothing
        Try
            memStream = New MemoryStream
            Dim settings As New XmlWriterSettings
            ' The Encoding property has been set to the following, but you could change this to suit your needs
            settings.Encoding = encoding
            Dim writer As XmlWriter = XmlWriter.Create(memStream, settings)
            ' Serialize this instance into the writer
            Serializer.Serialize(writer, Me)
            ' Rewind so the whole buffer is read back.
            memStream.Seek(0, SeekOrigin.Begin)
            reader = New StreamReader(memStream, encoding)
            Serialize = reader.ReadToEnd
        Finally
            If (Not (reader) Is Nothing) Then
                reader.Dispose()
            End If
            If (Not (memStream) Is Nothing) Then
                memStream.Dispose()
            End If
        End Try
    End Function
    
    '''<summary>
    '''Serializes current ID4Objects object into an XML document
    '''</summary>
    '''<returns>string XML value</returns>
    Public Overridable Overloads Function Serialize() As String
        Return Me.Serialize(Encoding.UTF8)
    End Function
    
    '''<summary>
    '''Deserializes workflow markup into an ID4Objects object
    '''</summary>
    '''<param name="xml">string workflow markup to deserialize</param>
    '''<param name="obj">Output ID4Objects object</param>
    '''<param name="exception">output Exception value if deserialize failed</param>
    '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As ID4Objects, ByRef exception As System.Exception) As Boolean
        ' A failed call yields False, obj as Nothing, and the exception that was raised.
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As ID4Objects) As Boolean
        Dim ex As System.Exception = Nothing
        Return Deserialize(xml, obj, ex)
    End Function
    
    Public Shared Overloads Function Deserialize(ByVal xml As String) As ID4Objects
        Dim reader As StringReader = Nothing
        Try
            reader = New StringReader(xml)
            ' Throws unless the root element is ID4Objects in the expected namespace.
            Return CType(Serializer.Deserialize(XmlReader.Create(reader)), ID4Objects)
        Finally
            If (Not (reader) Is Nothing) Then
                reader.Dispose()
            End If
        End Try
    End Function
    
    '''<summary>
    '''Serializes current ID4Objects object into file
    '''</summary>
    '''<param name="fileName">full path of outupt xml file</param>
    '''<param name="exception">output Exception value if failed</param>
    '''<returns>true if can serialize and save into file; otherwise, false</returns>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            Me.SaveToFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return Me.SaveToFile(fileName, Encoding.UTF8, exception)
    End Function
    
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        Me.SaveToFile(fileName, Encoding.UTF8)
    End Sub
    
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As Encoding)
        Dim writer As StreamWriter = Nothing
        Try
            Dim xml As String = Me.Serialize(encoding)
            ' The file encoding is the encoding argument, which also affects
            ' the XML declaration.
            writer = New StreamWriter(fileName, false, encoding)
            writer.WriteLine(xml)
            writer.Close
        Finally
            If (Not (writer) Is Nothing) Then
                writer.Dispose()
            End If
        End Try
    End Sub
    
    '''<summary>
    '''Deserializes xml markup from file into an ID4Objects object
    '''</summary>
    '''<param name="fileName">string xml file to load and deserialize</param>
    '''<param name="obj">Output ID4Objects object</param>
    '''<param name="exception">output Exception value if deserialize failed</param>
    '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef obj As ID4Objects, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As ID4Objects, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, Encoding.UTF8, obj, exception)
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As ID4Objects) As Boolean
        Dim ex As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, ex)
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String) As ID4Objects
        Return LoadFromFile(fileName, Encoding.UTF8)
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding) As ID4Objects
        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' Throws when the file does not exist. A byte order mark found by the reader
            ' overrides the encoding argument.
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(file, encoding)
            Dim xmlString As String = sr.ReadToEnd
            sr.Close
            file.Close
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
    
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
End Class
