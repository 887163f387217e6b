Option Strict Off
Option Explicit On

Imports System.Xml.Serialization
Imports System.IO
Imports System.Text
Imports System.Xml

''' <summary>
''' Instances are written and read with the root element Comment_ref, not ID4Referencing, so XML
''' passed to Deserialize must use that root name in the inspection-plusplus namespace.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute("Comment_ref", Namespace:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class ID4Referencing
    Inherits SuperID
    
    ''' <summary>
    ''' Written as an attribute of the root element. When it is Nothing, the attribute is left
    ''' out of the output.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property classID() As String
        Get
            Return Me.classIDField
        End Get
        Set
            Me.classIDField = value
        End Set
    End Property
    
    ''' <summary>
    ''' The serializer is built on first use and kept in a shared field, so later calls reuse it
    ''' instead of constructing a new one for this type.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (ID4Referencing.sSerializer Is Nothing) Then
                ID4Referencing.sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ID4Referencing))
            End If
            Return ID4Referencing.sSerializer
        End Get
    End Property
    
    '''<summary>
    '''Serializes current ID4Referencing object into an XML document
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
            ' Rewind the stream after serializing. Without this, ReadToEnd would start at the
            ' end and return an empty string.
            memStream.Seek(0, SeekOrigin.Begin)
            ' The reader skips a byte order mark and otherwise decodes with the given encoding.
            ' The returned text therefore has no BOM, but its XML declaration still names the
            ' encoding that was passed in.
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
    '''Serializes current ID4Referencing object into an XML document
    '''</summary>
    '''<returns>string XML value</returns>
    Public Overridable Overloads Function Serialize() As String
        Return Me.Serialize(Encoding.UTF8)
    End Function
    
    '''<summary>
    '''Deserializes workflow markup into an ID4Referencing object
    '''</summary>
    '''<param name="xml">string workflow markup to deserialize</param>
    '''<param name="obj">Output ID4Referencing object</param>
    '''<param name="exception">output Exception value if deserialize failed</param>
    '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As ID4Referencing, ByRef exception As System.Exception) As Boolean
        ' Both outputs are cleared first, so on failure obj is Nothing and exception holds the
        ' cause. Any exception is caught here, including the one raised for a null xml.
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
    
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As ID4Referencing) As Boolean
        Dim ex As System.Exception = Nothing
        Return Deserialize(xml, obj, ex)
    End Function
    
    Public Shared Overloads Function Deserialize(ByVal xml As String) As ID4Referencing
        Dim reader As StringReader = Nothing
        Try
            reader = New StringReader(xml)
            ' Throws when the text is not well-formed XML or its root is not Comment_ref in
            ' the expected namespace.
            Return CType(Serializer.Deserialize(XmlReader.Create(reader)), ID4Referencing)
        Finally
            If (Not (reader) Is Nothing) Then
                reader.Dispose()
            End If
        End Try
    End Function
    
    '''<summary>
    '''Serializes current ID4Referencing object into file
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
            ' The file is written in the encoding passed, with its byte order mark if it has one.
            ' That encoding also sets the declaration inside the text. An existing
            ' file is overwritten.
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
    '''Deserializes xml markup from file into an ID4Referencing object
    '''</summary>
    '''<param name="fileName">string xml file to load and deserialize</param>
    '''<param name="obj">Output ID4Referencing object</param>
    '''<param name="exception">output Exception value if deserialize failed</param>
    '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef obj As ID4Referencing, ByRef exception As System.Exception) As Boolean
        ' obj is Nothing whenever False is returned, including when the file is missing.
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
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As ID4Referencing, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, Encoding.UTF8, obj, exception)
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As ID4Referencing) As Boolean
        Dim ex As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, ex)
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String) As ID4Referencing
        Return LoadFromFile(fileName, Encoding.UTF8)
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding) As ID4Referencing
        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' FileMode.Open throws if the file does not exist. The file is opened read-only.
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            ' This constructor also honours a byte order mark, which takes precedence over the
            ' encoding argument.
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
    Private classIDField As String
    
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
End Class
