Option Strict Off
Option Explicit On

Imports System.Xml.Serialization
Imports System.IO
Imports System.Text
Imports System.Xml


'''<summary>
'''Filter based on versioning of data
'''</summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class InspectionTaskFilter
    
    ''' <summary>
    ''' A Date cannot be Nothing, so the Since element is written only when SinceSpecified is
    ''' True. Setting Since alone leaves it out of the output. On reading, SinceSpecified
    ''' becomes True only if the element is present. Otherwise Since keeps the Date default.
    ''' </summary>
    Public Property Since() As Date
        Get
            Return Me.sinceField
        End Get
        Set
            Me.sinceField = value
        End Set
    End Property
    
    ''' <summary>
    ''' XmlIgnore keeps this flag out of the XML. The serializer uses it only through the
    ''' Specified naming pattern to decide whether Since is written.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property SinceSpecified() As Boolean
        Get
            Return Me.sinceFieldSpecified
        End Get
        Set
            Me.sinceFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' Each array item becomes its own TaskNr element with no wrapping element. Nothing writes
    ''' none.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("TaskNr")>  _
    Public Property TaskNr() As String()
        Get
            Return Me.taskNrField
        End Get
        Set
            Me.taskNrField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Each array item becomes its own Version element. Nothing writes none.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Version")>  _
    Public Property Version() As String()
        Get
            Return Me.versionField
        End Get
        Set
            Me.versionField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Created on first use and reused by every call. Its root element is InspectionTaskFilter.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (InspectionTaskFilter.sSerializer Is Nothing) Then
                InspectionTaskFilter.sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(InspectionTaskFilter))
            End If
            Return InspectionTaskFilter.sSerializer
        End Get
    End Property
    
    '''<summary>
    '''Serializes current InspectionTaskFilter object into an XML document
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
            ' Rewind after serializing. Without it the returned string would be empty.
            memStream.Seek(0, SeekOrigin.Begin)
            ' The reader drops the byte order mark and otherwise decodes with the requested
            ' encoding. The declaration in the text still names the requested encoding.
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
    '''Serializes current InspectionTaskFilter object into an XML document
    '''</summary>
    '''<returns>string XML value</returns>
    Public Overridable Overloads Function Serialize() As String
        Return Me.Serialize(Encoding.UTF8)
    End Function
    
    '''<summary>
    '''Deserializes workflow markup into an InspectionTaskFilter object
    '''</summary>
    '''<param name="xml">string workflow markup to deserialize</param>
    '''<param name="obj">Output InspectionTaskFilter object</param>
    '''<param name="exception">output Exception value if deserialize failed</param>
    '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As InspectionTaskFilter, ByRef exception As System.Exception) As Boolean
        ' Outputs are reset first, so False always comes with obj as Nothing and the exception
        ' set.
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
    
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As InspectionTaskFilter) As Boolean
        Dim ex As System.Exception = Nothing
        Return Deserialize(xml, obj, ex)
    End Function
    
    Public Shared Overloads Function Deserialize(ByVal xml As String) As InspectionTaskFilter
        Dim reader As StringReader = Nothing
        Try
            reader = New StringReader(xml)
            ' Throws for malformed XML or a root element other than InspectionTaskFilter in
            ' the expected namespace.
            Return CType(Serializer.Deserialize(XmlReader.Create(reader)), InspectionTaskFilter)
        Finally
            If (Not (reader) Is Nothing) Then
                reader.Dispose()
            End If
        End Try
    End Function
    
    '''<summary>
    '''Serializes current InspectionTaskFilter object into file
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
            ' The file is written in the given encoding, with its byte order mark if it has one,
            ' and any existing file is overwritten. WriteLine adds a trailing line break.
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
    '''Deserializes xml markup from file into an InspectionTaskFilter object
    '''</summary>
    '''<param name="fileName">string xml file to load and deserialize</param>
    '''<param name="obj">Output InspectionTaskFilter object</param>
    '''<param name="exception">output Exception value if deserialize failed</param>
    '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef obj As InspectionTaskFilter, ByRef exception As System.Exception) As Boolean
        ' Any failure, including a missing file, returns False with obj as Nothing.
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
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As InspectionTaskFilter, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, Encoding.UTF8, obj, exception)
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As InspectionTaskFilter) As Boolean
        Dim ex As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, ex)
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String) As InspectionTaskFilter
        Return LoadFromFile(fileName, Encoding.UTF8)
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding) As InspectionTaskFilter
        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' FileMode.Open throws if the file does not exist.
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            ' A byte order mark, such as the one SaveToFile writes, takes precedence over the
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
    Private sinceField As Date
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private sinceFieldSpecified As Boolean
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private taskNrField() As String
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private versionField() As String
    
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
End Class
