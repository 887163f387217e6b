' Defines four data classes that XmlSerializer maps to and from XML elements in the namespace
' named by their XmlType and XmlRoot attributes: AnalysisTemplate_Part, AnalysisTemplate,
' Alignment_RPS and Alignment_FSS. Each class keeps its own lazily built shared serializer, and
' every conversion funnels through it. Serialize writes the object into a memory stream and
' decodes it back to a string. SaveToFile writes that string to disk. LoadFromFile reads a whole
' file into a string and hands it to Deserialize. The Boolean overloads wrap the throwing ones,
' reporting failure through a return value and a ByRef exception instead of throwing.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text


''' <summary>
''' One part of an analysis template, written either as its own root element or nested inside
''' AnalysisTemplate's AnalysisTemplate_Part elements. Its shared serializer maps every public
''' read/write property, including those inherited from IppDMSentity, so adding a public property
''' here changes the XML for both uses.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class AnalysisTemplate_Part
    Inherits IppDMSentity
    
    ''' <summary>
    ''' The backing fields only store values, and the properties pass them through without checks. A
    ''' Nothing string or array stays Nothing, and the serializer writes no element for it.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private descriptionField As String
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private typeField As String
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private part_refField() As ID4Referencing
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private analysisTemplate_ElementField() As AnalysisTemplate_Element
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private pictureField() As Picture
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private analysisTemplate_Part_refField() As ID4Referencing
    
    Public Property Description() As String
        Get
            Return Me.descriptionField
        End Get
        Set
            Me.descriptionField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Type is a reserved word in Visual Basic, and the brackets let it serve as the property name.
    ''' The XML element is still named plain Type.
    ''' </summary>
    Public Property [Type]() As String
        Get
            Return Me.typeField
        End Get
        Set
            Me.typeField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Because XmlElement sits on an array, each entry is written as a sibling Part_ref element
    ''' with no wrapping element. An array of three entries gives three consecutive Part_ref
    ''' children, and reading collects them back into one array. The attribute string, not the
    ''' property name, fixes the element name, so renaming the property keeps the XML unchanged.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Part_ref")>  _
    Public Property Part_ref() As ID4Referencing()
        Get
            Return Me.part_refField
        End Get
        Set
            Me.part_refField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Uses the same unwrapped repeated-element layout as Part_ref. Each entry is a complete nested
    ''' AnalysisTemplate_Element written with that type's own members.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("AnalysisTemplate_Element")>  _
    Public Property AnalysisTemplate_Element() As AnalysisTemplate_Element()
        Get
            Return Me.analysisTemplate_ElementField
        End Get
        Set
            Me.analysisTemplate_ElementField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Pictures are written inline as repeated Picture elements of this part, so they travel with
    ''' the part when it is nested in an AnalysisTemplate.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Picture")>  _
    Public Property Picture() As Picture()
        Get
            Return Me.pictureField
        End Get
        Set
            Me.pictureField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Has the same ID4Referencing item type as Part_ref, but a distinct element name keeps the two
    ''' lists apart on a round trip. Entries never move from one list to the other.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("AnalysisTemplate_Part_ref")>  _
    Public Property AnalysisTemplate_Part_ref() As ID4Referencing()
        Get
            Return Me.analysisTemplate_Part_refField
        End Get
        Set
            Me.analysisTemplate_Part_refField = value
        End Set
    End Property
    
    '''<summary>
    '''Serializes current AnalysisTemplate_Part object into an XML document
    '''</summary>
    '''<returns>string XML value</returns>
    Public Overridable Overloads Function Serialize(ByVal encoding As System.Text.Encoding) As String
        ' Builds the XML in memory rather than in a string writer, so the chosen encoding decides
        ' both the bytes and the encoding named in the XML declaration. For example,
        ' Serialize(Encoding.Unicode) returns text whose declaration says utf-16, and Serialize()
        ' says utf-8.
        Dim reader As StreamReader = Nothing
        Dim memStream As MemoryStream = Nothing
        Try 
            memStream = New MemoryStream
            ' The Encoding setting has effect here only because the writer targets a Stream. A
            ' writer over a TextWriter would take its encoding from that writer instead.
            Dim writerSettings As XmlWriterSettings = New XmlWriterSettings
            writerSettings.Encoding = encoding
            Dim writer As XmlWriter = XmlWriter.Create(memStream, writerSettings)
            ' The serializer walks Me and every nested array. An exception thrown while writing
            ' leaves the method through the Finally block, which still disposes the reader and the
            ' stream.
            Serializer.Serialize(writer,Me)
            ' Writing leaves the stream position at the end. Without rewinding to the start,
            ' ReadToEnd would return an empty string.
            memStream.Seek(0,SeekOrigin.Begin)
            ' The reader detects a byte order mark, so text written with a UTF-16 or UTF-8
            ' preamble decodes correctly, and the mark is not part of the result. Without a
            ' mark the bytes are read in the chosen encoding.
            reader = New StreamReader(memStream, encoding)
            Return reader.ReadToEnd
        Finally
            ' Disposal runs even when serializing throws before the reader exists, which is why
            ' each variable starts as Nothing and is tested here.
            If (Not (reader) Is Nothing) Then
                reader.Dispose
            End If
            If (Not (memStream) Is Nothing) Then
                memStream.Dispose
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' This is the convenience form, and it fixes the encoding to UTF-8.
    ''' </summary>
    Public Overridable Overloads Function Serialize() As String
        Return Me.Serialize(System.Text.Encoding.UTF8)
    End Function
    
    '''<summary>
    '''Deserializes workflow markup into an AnalysisTemplate_Part object
    '''</summary>
    '''<param name="obj">Output AnalysisTemplate_Part object</param>
    '''<param name="exception">output Exception value if deserialize failed</param>
    '''<param name="xml">string workflow markup to deserialize</param>
    '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As AnalysisTemplate_Part, ByRef exception As System.Exception) As Boolean
        ' Both outputs are reset first. After a failure obj is Nothing and exception holds the
        ' cause; after a success exception is Nothing. Callers should test the Boolean result
        ' rather than obj.
        exception = Nothing
        obj = Nothing
        Try 
            ' Any exception from the throwing overload is caught, including malformed markup, a
            ' wrong root element or a Nothing input, and it becomes a False return.
            obj = AnalysisTemplate_Part.Deserialize(xml)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function
    
    ''' <summary>
    ''' Same as the three-argument form, but the failure's exception is dropped, so the caller
    ''' learns only True or False.
    ''' </summary>
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As AnalysisTemplate_Part) As Boolean
        Dim ex As System.Exception = Nothing
        Return AnalysisTemplate_Part.Deserialize(xml, obj, ex)
    End Function
    
    ''' <summary>
    ''' Parses text through a StringReader and an XmlReader. The serializer built for this class
    ''' accepts only a root AnalysisTemplate_Part element in its namespace. A document whose root is
    ''' AnalysisTemplate makes the serializer throw InvalidOperationException before the cast is
    ''' reached.
    ''' </summary>
    Public Shared Overloads Function Deserialize(ByVal xml As String) As AnalysisTemplate_Part
        Dim reader As StringReader = Nothing
        Try 
            ' A Nothing xml string makes the StringReader constructor throw ArgumentNullException,
            ' which reaches the caller here and becomes False in the Boolean overloads.
            reader = New StringReader(xml)
            Return CType(Serializer.Deserialize(XmlReader.Create(reader)),AnalysisTemplate_Part)
        Finally
            If (Not (reader) Is Nothing) Then
                reader.Dispose
            End If
        End Try
    End Function
    
    '''<summary>
    '''Serializes current AnalysisTemplate_Part object into file
    '''</summary>
    '''<param name="exception">output Exception value if failed</param>
    '''<param name="fileName">name of the file where to save serialized object</param>
    '''<param name="encoding">Encoding language such as UTF6, ASCII, UTF-8, etc.</param>
    '''<returns>true if can serialize and save into file; otherwise, false</returns>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        ' Wraps the throwing Sub and turns any I/O or serialization exception into a False return
        ' with the exception in the ByRef argument.
        exception = Nothing
        Try 
            ' With two arguments, overload resolution picks the SaveToFile Sub that takes a file
            ' name and an encoding, not this Function.
            SaveToFile(fileName, encoding)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function
    
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return Me.SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function
    
    ''' <summary>
    ''' Writes UTF-8 and throws on failure. Use an exception-returning overload to get a Boolean
    ''' instead.
    ''' </summary>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        Me.SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    
    ''' <summary>
    ''' Serializes with the same encoding that the file is written in. The XML declaration then
    ''' names the encoding actually used for the file's bytes, and LoadFromFile with that encoding
    ''' reads it back.
    ''' </summary>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim writer As StreamWriter = Nothing
        Try 
            Dim xmlString As String = Me.Serialize(encoding)
            ' Passing False for append creates the file or replaces any existing content. With
            ' Encoding.UTF8 the writer also puts a byte order mark at the start of the file.
            writer = New StreamWriter(fileName,false,encoding)
            ' WriteLine adds a line terminator after the closing root tag. XmlReader accepts it as
            ' trailing whitespace when the file is loaded again.
            writer.WriteLine(xmlString)
            ' Close flushes the buffered text to disk on the success path. The Dispose in Finally
            ' covers the case where WriteLine throws.
            writer.Close
        Finally
            If (Not (writer) Is Nothing) Then
                writer.Dispose
            End If
        End Try
    End Sub
    
    '''<summary>
    '''Deserializes xml markup from file into an AnalysisTemplate_Part object
    '''</summary>
    '''<param name="fileName">string xml file to load and deserialize</param>
    '''<param name="exception">output Exception value if deserialize failed</param>
    '''<param name="obj">Output AnalysisTemplate_Part object</param>
    '''<returns>true if can load the file; otherwise, false</returns>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As AnalysisTemplate_Part, ByRef exception As System.Exception) As Boolean
        ' The Boolean form of loading resets obj and exception first, the same way the Boolean
        ' Deserialize does.
        exception = Nothing
        obj = Nothing
        Try 
            ' A missing file, a locked file or bad XML all land in the Catch block. For example, a
            ' nonexistent path raises FileNotFoundException, and the method returns False with obj
            ' set to Nothing.
            obj = AnalysisTemplate_Part.LoadFromFile(fileName, encoding)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function
    
    ''' <summary>
    ''' Defaults to UTF-8. Only files without a byte order mark are decoded by this choice.
    ''' </summary>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As AnalysisTemplate_Part, ByRef exception As System.Exception) As Boolean
        Return AnalysisTemplate_Part.LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    
    ''' <summary>
    ''' The exception is discarded here. Use the overload with the exception argument when the cause
    ''' of a failure matters.
    ''' </summary>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As AnalysisTemplate_Part) As Boolean
        Dim ex As System.Exception = Nothing
        Return AnalysisTemplate_Part.LoadFromFile(fileName, obj, ex)
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String) As AnalysisTemplate_Part
        Return AnalysisTemplate_Part.LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' Reads the whole file into memory before parsing. The file handle is therefore released
    ''' before deserialization starts, and the file is never parsed while it is open.
    ''' </summary>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As AnalysisTemplate_Part
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try 
            ' FileMode.Open requires the file to exist. Opening for Read with the default sharing
            ' lets other processes read the file but not write it while it is open.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            ' A byte order mark in the file takes precedence over the encoding argument, so a
            ' UTF-16 file with a mark still loads when UTF-8 is passed.
            sr = New StreamReader(fs, encoding)
            Dim xmlString As String = sr.ReadToEnd
            sr.Close
            fs.Close
            ' The XML declaration's encoding attribute plays no part here, because the text was
            ' already decoded by the StreamReader before it reaches the XmlReader.
            Return AnalysisTemplate_Part.Deserialize(xmlString)
        Finally
            If (Not (fs) Is Nothing) Then
                fs.Dispose
            End If
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' Creates the serializer on first use and keeps it for every later call on this class.
    ''' Building an XmlSerializer maps the type and all its nested types, and caching avoids
    ''' repeating that work.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New XmlSerializer(GetType(AnalysisTemplate_Part))
            End If
            Return sSerializer
        End Get
    End Property
    
    ''' <summary>
    ''' Holds Nothing until the Serializer property is first read. It is Shared, so one instance
    ''' serves all objects of this class.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
End Class

''' <summary>
''' The top-level template. It holds four descriptive strings plus arrays of nested parts, plan
''' references and comments. Serializing it walks into each AnalysisTemplate_Part and everything
''' beneath it, so one call writes the whole tree under a single AnalysisTemplate root.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class AnalysisTemplate
    Inherits IppDMSentity
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private fileNameField As String
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private fileTypeField As String
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private purposeField As String
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private versionField As String
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private analysisTemplate_PartField() As AnalysisTemplate_Part
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private inspectionPlan_refField() As ID4Referencing
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private commentField() As Comment
    
    ''' <summary>
    ''' This is data inside the XML only. SaveToFile and LoadFromFile take their own fileName
    ''' argument and never read or set this property.
    ''' </summary>
    Public Property FileName() As String
        Get
            Return Me.fileNameField
        End Get
        Set
            Me.fileNameField = value
        End Set
    End Property
    
    Public Property FileType() As String
        Get
            Return Me.fileTypeField
        End Get
        Set
            Me.fileTypeField = value
        End Set
    End Property
    
    Public Property Purpose() As String
        Get
            Return Me.purposeField
        End Get
        Set
            Me.purposeField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Version is kept as free text with no format check. Whatever string is assigned is written
    ''' back unchanged.
    ''' </summary>
    Public Property Version() As String
        Get
            Return Me.versionField
        End Get
        Set
            Me.versionField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Each part is written in full as a nested AnalysisTemplate_Part element, not as a reference.
    ''' For example, two parts with three pictures each give two part elements under the root, each
    ''' holding three Picture elements.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("AnalysisTemplate_Part")>  _
    Public Property AnalysisTemplate_Part() As AnalysisTemplate_Part()
        Get
            Return Me.analysisTemplate_PartField
        End Get
        Set
            Me.analysisTemplate_PartField = value
        End Set
    End Property
    
    ''' <summary>
    ''' The references are written as repeated InspectionPlan_ref elements directly under the
    ''' template root, with no wrapper, in array order.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("InspectionPlan_ref")>  _
    Public Property InspectionPlan_ref() As ID4Referencing()
        Get
            Return Me.inspectionPlan_refField
        End Get
        Set
            Me.inspectionPlan_refField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Comments are stored as an array of Comment objects, each written as its own repeated Comment
    ''' element.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Comment")>  _
    Public Property Comment() As Comment()
        Get
            Return Me.commentField
        End Get
        Set
            Me.commentField = value
        End Set
    End Property
    
    '''<summary>
    '''Serializes current AnalysisTemplate object into an XML document
    '''</summary>
    '''<returns>string XML value</returns>
    Public Overridable Overloads Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim reader As StreamReader = Nothing
        Dim memStream As MemoryStream = Nothing
        Try 
            memStream = New MemoryStream
            Dim writerSettings As XmlWriterSettings = New XmlWriterSettings
            writerSettings.Encoding = encoding
            Dim writer As XmlWriter = XmlWriter.Create(memStream, writerSettings)
            Serializer.Serialize(writer,Me)
            ' The rewind is required. Without it the reader starts at the end of the written bytes
            ' and returns an empty string.
            memStream.Seek(0,SeekOrigin.Begin)
            ' Decoding with the encoding that produced the bytes turns multi-byte characters back
            ' into the same text that was written.
            reader = New StreamReader(memStream, encoding)
            Return reader.ReadToEnd
        Finally
            If (Not (reader) Is Nothing) Then
                reader.Dispose
            End If
            If (Not (memStream) Is Nothing) Then
                memStream.Dispose
            End If
        End Try
    End Function
    
    Public Overridable Overloads Function Serialize() As String
        Return Me.Serialize(System.Text.Encoding.UTF8)
    End Function
    
    '''<summary>
    '''Deserializes workflow markup into an AnalysisTemplate object
    '''</summary>
    '''<param name="obj">Output AnalysisTemplate object</param>
    '''<param name="exception">output Exception value if deserialize failed</param>
    '''<param name="xml">string workflow markup to deserialize</param>
    '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As AnalysisTemplate, ByRef exception As System.Exception) As Boolean
        ' Clears both outputs before trying, so a False return always comes with obj set to
        ' Nothing.
        exception = Nothing
        obj = Nothing
        Try 
            obj = AnalysisTemplate.Deserialize(xml)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function
    
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As AnalysisTemplate) As Boolean
        Dim ex As System.Exception = Nothing
        Return AnalysisTemplate.Deserialize(xml, obj, ex)
    End Function
    
    ''' <summary>
    ''' The root must be an AnalysisTemplate element. A standalone AnalysisTemplate_Part document
    ''' fails here, even though that same element is accepted when nested inside a template.
    ''' </summary>
    Public Shared Overloads Function Deserialize(ByVal xml As String) As AnalysisTemplate
        Dim reader As StringReader = Nothing
        Try 
            reader = New StringReader(xml)
            Return CType(Serializer.Deserialize(XmlReader.Create(reader)),AnalysisTemplate)
        Finally
            If (Not (reader) Is Nothing) Then
                reader.Dispose
            End If
        End Try
    End Function
    
    '''<summary>
    '''Serializes current AnalysisTemplate object into file
    '''</summary>
    '''<param name="exception">output Exception value if failed</param>
    '''<param name="fileName">name of the file where to save serialized object</param>
    '''<param name="encoding">Encoding language such as UTF6, ASCII, UTF-8, etc.</param>
    '''<returns>true if can serialize and save into file; otherwise, false</returns>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        ' Reports save failures through the return value. The ByRef exception is set only when
        ' False is returned.
        exception = Nothing
        Try 
            SaveToFile(fileName, encoding)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function
    
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return Me.SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function
    
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        Me.SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    
    ''' <summary>
    ''' Writes the full template tree in one pass. Any existing file at fileName is truncated before
    ''' the new text is written.
    ''' </summary>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim writer As StreamWriter = Nothing
        Try 
            Dim xmlString As String = Me.Serialize(encoding)
            writer = New StreamWriter(fileName,false,encoding)
            ' The trailing line terminator added after the root element is ignored when the file
            ' is loaded again.
            writer.WriteLine(xmlString)
            writer.Close
        Finally
            If (Not (writer) Is Nothing) Then
                writer.Dispose
            End If
        End Try
    End Sub
    
    '''<summary>
    '''Deserializes xml markup from file into an AnalysisTemplate object
    '''</summary>
    '''<param name="fileName">string xml file to load and deserialize</param>
    '''<param name="exception">output Exception value if deserialize failed</param>
    '''<param name="obj">Output AnalysisTemplate object</param>
    '''<returns>true if can load the file; otherwise, false</returns>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As AnalysisTemplate, ByRef exception As System.Exception) As Boolean
        ' Clears obj up front. A failed load therefore never leaves an AnalysisTemplate from an
        ' earlier call in the caller's variable.
        exception = Nothing
        obj = Nothing
        Try 
            obj = AnalysisTemplate.LoadFromFile(fileName, encoding)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As AnalysisTemplate, ByRef exception As System.Exception) As Boolean
        Return AnalysisTemplate.LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As AnalysisTemplate) As Boolean
        Dim ex As System.Exception = Nothing
        Return AnalysisTemplate.LoadFromFile(fileName, obj, ex)
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String) As AnalysisTemplate
        Return AnalysisTemplate.LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' Opens the file, reads it to the end, closes it, and then parses the text. Parse errors
    ''' surface from Deserialize only after the file is closed.
    ''' </summary>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As AnalysisTemplate
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try 
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs, encoding)
            Dim xmlString As String = sr.ReadToEnd
            sr.Close
            fs.Close
            ' The whole nested tree is rebuilt, so the returned object owns fresh part, reference
            ' and comment arrays.
            Return AnalysisTemplate.Deserialize(xmlString)
        Finally
            If (Not (fs) Is Nothing) Then
                fs.Dispose
            End If
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' This serializer's mapping covers the nested part type too, but it is a separate cache from
    ''' AnalysisTemplate_Part's own Serializer. The two share nothing.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New XmlSerializer(GetType(AnalysisTemplate))
            End If
            Return sSerializer
        End Get
    End Property
    
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
End Class

''' <summary>
''' Adds an iteration limit to the members inherited from AlignmentStrategy, and all of them are
''' serialized. The root element is Alignment_RPS, so its documents are not accepted by
''' Alignment_FSS.Deserialize or by the other classes here.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Alignment_RPS
    Inherits AlignmentStrategy
    
    ''' <summary>
    ''' The field is a value type, so it defaults to 0 and is never Nothing.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private maxNrOfIterationsField As Integer
    
    ''' <summary>
    ''' As an Integer it is always written, even when it is 0. For example, 25 becomes a
    ''' MaxNrOfIterations element containing 25. If the element is missing on read, the value stays
    ''' 0. Non-numeric text makes Deserialize throw.
    ''' </summary>
    Public Property MaxNrOfIterations() As Integer
        Get
            Return Me.maxNrOfIterationsField
        End Get
        Set
            Me.maxNrOfIterationsField = value
        End Set
    End Property
    
    '''<summary>
    '''Serializes current Alignment_RPS object into an XML document
    '''</summary>
    '''<returns>string XML value</returns>
    Public Overridable Overloads Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim reader As StreamReader = Nothing
        Dim memStream As MemoryStream = Nothing
        Try 
            memStream = New MemoryStream
            Dim writerSettings As XmlWriterSettings = New XmlWriterSettings
            writerSettings.Encoding = encoding
            Dim writer As XmlWriter = XmlWriter.Create(memStream, writerSettings)
            Serializer.Serialize(writer,Me)
            ' Rewinds so that the reader sees the bytes just written.
            memStream.Seek(0,SeekOrigin.Begin)
            reader = New StreamReader(memStream, encoding)
            Return reader.ReadToEnd
        Finally
            If (Not (reader) Is Nothing) Then
                reader.Dispose
            End If
            If (Not (memStream) Is Nothing) Then
                memStream.Dispose
            End If
        End Try
    End Function
    
    Public Overridable Overloads Function Serialize() As String
        Return Me.Serialize(System.Text.Encoding.UTF8)
    End Function
    
    '''<summary>
    '''Deserializes workflow markup into an Alignment_RPS object
    '''</summary>
    '''<param name="obj">Output Alignment_RPS object</param>
    '''<param name="exception">output Exception value if deserialize failed</param>
    '''<param name="xml">string workflow markup to deserialize</param>
    '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As Alignment_RPS, ByRef exception As System.Exception) As Boolean
        ' Resets outputs and catches every exception, so callers receive False instead of a throw
        ' for bad input.
        exception = Nothing
        obj = Nothing
        Try 
            obj = Alignment_RPS.Deserialize(xml)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function
    
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As Alignment_RPS) As Boolean
        Dim ex As System.Exception = Nothing
        Return Alignment_RPS.Deserialize(xml, obj, ex)
    End Function
    
    ''' <summary>
    ''' The input must have an Alignment_RPS root. Text with an Alignment_FSS root makes the
    ''' serializer throw InvalidOperationException.
    ''' </summary>
    Public Shared Overloads Function Deserialize(ByVal xml As String) As Alignment_RPS
        Dim reader As StringReader = Nothing
        Try 
            reader = New StringReader(xml)
            Return CType(Serializer.Deserialize(XmlReader.Create(reader)),Alignment_RPS)
        Finally
            If (Not (reader) Is Nothing) Then
                reader.Dispose
            End If
        End Try
    End Function
    
    '''<summary>
    '''Serializes current Alignment_RPS object into file
    '''</summary>
    '''<param name="exception">output Exception value if failed</param>
    '''<param name="fileName">name of the file where to save serialized object</param>
    '''<param name="encoding">Encoding language such as UTF6, ASCII, UTF-8, etc.</param>
    '''<returns>true if can serialize and save into file; otherwise, false</returns>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try 
            SaveToFile(fileName, encoding)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function
    
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return Me.SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function
    
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        Me.SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    
    ''' <summary>
    ''' Serializes first and opens the file only afterwards. If serialization throws, the existing
    ''' file is left untouched, because the writer is never created.
    ''' </summary>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim writer As StreamWriter = Nothing
        Try 
            Dim xmlString As String = Me.Serialize(encoding)
            ' Opening with append False replaces any earlier content of the file.
            writer = New StreamWriter(fileName,false,encoding)
            writer.WriteLine(xmlString)
            writer.Close
        Finally
            If (Not (writer) Is Nothing) Then
                writer.Dispose
            End If
        End Try
    End Sub
    
    '''<summary>
    '''Deserializes xml markup from file into an Alignment_RPS object
    '''</summary>
    '''<param name="fileName">string xml file to load and deserialize</param>
    '''<param name="exception">output Exception value if deserialize failed</param>
    '''<param name="obj">Output Alignment_RPS object</param>
    '''<returns>true if can load the file; otherwise, false</returns>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Alignment_RPS, ByRef exception As System.Exception) As Boolean
        ' The Boolean form of loading; any failure yields False and obj set to Nothing.
        exception = Nothing
        obj = Nothing
        Try 
            obj = Alignment_RPS.LoadFromFile(fileName, encoding)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As Alignment_RPS, ByRef exception As System.Exception) As Boolean
        Return Alignment_RPS.LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As Alignment_RPS) As Boolean
        Dim ex As System.Exception = Nothing
        Return Alignment_RPS.LoadFromFile(fileName, obj, ex)
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String) As Alignment_RPS
        Return Alignment_RPS.LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' Reads the file into one string and then parses it, releasing the file before deserializing.
    ''' </summary>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Alignment_RPS
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try 
            ' Throws FileNotFoundException when the path does not exist. The Boolean overloads
            ' turn that into False.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs, encoding)
            Dim xmlString As String = sr.ReadToEnd
            sr.Close
            fs.Close
            Return Alignment_RPS.Deserialize(xmlString)
        Finally
            If (Not (fs) Is Nothing) Then
                fs.Dispose
            End If
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' Lazily builds the serializer for Alignment_RPS and reuses it for every later call on this
    ''' class.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New XmlSerializer(GetType(Alignment_RPS))
            End If
            Return sSerializer
        End Get
    End Property
    
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
End Class

''' <summary>
''' Adds a floating-point terminating condition to the members inherited from AlignmentStrategy. Its
''' root element Alignment_FSS sets it apart from Alignment_RPS documents, although both share the
''' same base-class members.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Alignment_FSS
    Inherits AlignmentStrategy
    
    ''' <summary>
    ''' Defaults to 0.0 until set or read from XML.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private terminatingConditionField As Double
    
    ''' <summary>
    ''' The Double is written in culture-invariant form. For example, 0.001 becomes 0.001 even on
    ''' systems that use a decimal comma, and reading 0,001 back makes Deserialize throw.
    ''' </summary>
    Public Property TerminatingCondition() As Double
        Get
            Return Me.terminatingConditionField
        End Get
        Set
            Me.terminatingConditionField = value
        End Set
    End Property
    
    '''<summary>
    '''Serializes current Alignment_FSS object into an XML document
    '''</summary>
    '''<returns>string XML value</returns>
    Public Overridable Overloads Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim reader As StreamReader = Nothing
        Dim memStream As MemoryStream = Nothing
        Try 
            memStream = New MemoryStream
            Dim writerSettings As XmlWriterSettings = New XmlWriterSettings
            writerSettings.Encoding = encoding
            Dim writer As XmlWriter = XmlWriter.Create(memStream, writerSettings)
            Serializer.Serialize(writer,Me)
            ' Without resetting the position to 0, ReadToEnd would return an empty string.
            memStream.Seek(0,SeekOrigin.Begin)
            reader = New StreamReader(memStream, encoding)
            Return reader.ReadToEnd
        Finally
            If (Not (reader) Is Nothing) Then
                reader.Dispose
            End If
            If (Not (memStream) Is Nothing) Then
                memStream.Dispose
            End If
        End Try
    End Function
    
    Public Overridable Overloads Function Serialize() As String
        Return Me.Serialize(System.Text.Encoding.UTF8)
    End Function
    
    '''<summary>
    '''Deserializes workflow markup into an Alignment_FSS object
    '''</summary>
    '''<param name="obj">Output Alignment_FSS object</param>
    '''<param name="exception">output Exception value if deserialize failed</param>
    '''<param name="xml">string workflow markup to deserialize</param>
    '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As Alignment_FSS, ByRef exception As System.Exception) As Boolean
        ' Both outputs are reset before the attempt. An exception during deserialization is stored
        ' and reported as False.
        exception = Nothing
        obj = Nothing
        Try 
            obj = Alignment_FSS.Deserialize(xml)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function
    
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As Alignment_FSS) As Boolean
        Dim ex As System.Exception = Nothing
        Return Alignment_FSS.Deserialize(xml, obj, ex)
    End Function
    
    ''' <summary>
    ''' Accepts only an Alignment_FSS root. The TerminatingCondition element must hold a valid
    ''' double, or Deserialize throws.
    ''' </summary>
    Public Shared Overloads Function Deserialize(ByVal xml As String) As Alignment_FSS
        Dim reader As StringReader = Nothing
        Try 
            reader = New StringReader(xml)
            Return CType(Serializer.Deserialize(XmlReader.Create(reader)),Alignment_FSS)
        Finally
            If (Not (reader) Is Nothing) Then
                reader.Dispose
            End If
        End Try
    End Function
    
    '''<summary>
    '''Serializes current Alignment_FSS object into file
    '''</summary>
    '''<param name="exception">output Exception value if failed</param>
    '''<param name="fileName">name of the file where to save serialized object</param>
    '''<param name="encoding">Encoding language such as UTF6, ASCII, UTF-8, etc.</param>
    '''<returns>true if can serialize and save into file; otherwise, false</returns>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        ' Turns a save failure such as a missing directory or denied access into False, with the
        ' cause in the exception argument.
        exception = Nothing
        Try 
            SaveToFile(fileName, encoding)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function
    
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return Me.SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function
    
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        Me.SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    
    ''' <summary>
    ''' Serializes with the given encoding and writes the text with that same encoding, so the
    ''' declaration matches the file's bytes.
    ''' </summary>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim writer As StreamWriter = Nothing
        Try 
            Dim xmlString As String = Me.Serialize(encoding)
            writer = New StreamWriter(fileName,false,encoding)
            writer.WriteLine(xmlString)
            writer.Close
        Finally
            If (Not (writer) Is Nothing) Then
                writer.Dispose
            End If
        End Try
    End Sub
    
    '''<summary>
    '''Deserializes xml markup from file into an Alignment_FSS object
    '''</summary>
    '''<param name="fileName">string xml file to load and deserialize</param>
    '''<param name="exception">output Exception value if deserialize failed</param>
    '''<param name="obj">Output Alignment_FSS object</param>
    '''<returns>true if can load the file; otherwise, false</returns>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Alignment_FSS, ByRef exception As System.Exception) As Boolean
        ' The Boolean form of loading; a False return always comes with obj set to Nothing.
        exception = Nothing
        obj = Nothing
        Try 
            obj = Alignment_FSS.LoadFromFile(fileName, encoding)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As Alignment_FSS, ByRef exception As System.Exception) As Boolean
        Return Alignment_FSS.LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As Alignment_FSS) As Boolean
        Dim ex As System.Exception = Nothing
        Return Alignment_FSS.LoadFromFile(fileName, obj, ex)
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String) As Alignment_FSS
        Return Alignment_FSS.LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' Reads the whole file, closes it, and deserializes the text. A byte order mark in the file
    ''' overrides the encoding argument.
    ''' </summary>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Alignment_FSS
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try 
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs, encoding)
            Dim xmlString As String = sr.ReadToEnd
            sr.Close
            fs.Close
            Return Alignment_FSS.Deserialize(xmlString)
        Finally
            If (Not (fs) Is Nothing) Then
                fs.Dispose
            End If
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' Builds the Alignment_FSS serializer once, on first use, and returns the same instance
    ''' afterwards.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New XmlSerializer(GetType(Alignment_FSS))
            End If
            Return sSerializer
        End Get
    End Property
    
    ''' <summary>
    ''' Separate from the sSerializer field of each other class. The four classes never share a
    ''' serializer.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
End Class
