' Maps four record types onto XML in one shared namespace and moves them between objects, strings
' and files. DisplayID carries two XML attributes, while ProductStructureContext, InspectionTask
' and Comment extend IppDMSentity and carry child elements; InspectionTask also holds arrays of
' Comment and ID4Referencing. Every class uses the same chain: SaveToFile calls Serialize, which
' writes through a per-class serializer built on first use, and LoadFromFile reads the whole file
' into a string before handing it to Deserialize. Each throwing method has Boolean overloads that
' catch any exception and return it through a ByRef argument. Overloads that take no encoding use
' UTF-8.
Imports System
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization
Imports Common.PCDWrapper
Imports Common.PCDWrapper.spreadsheet


'''<remarks/>
<Serializable(),   _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class DisplayID
    
    ''' <summary>
    ''' Backs the text attribute. While it is Nothing the serializer writes no text attribute at
    ''' all, and an absent attribute leaves it Nothing on load, so the two cases look the same after
    ''' a round trip.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private textField As String
    
    ''' <summary>
    ''' Backs the language attribute; like text, it is left out of the XML while it is Nothing.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private languageField As String
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property text() As String
        Get
            Return Me.textField
        End Get
        Set
            Me.textField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property language() As String
        Get
            Return Me.languageField
        End Get
        Set
            Me.languageField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Shared by every DisplayID instance and created on the first access through Serializer.
    ''' Building an XmlSerializer reflects over the whole type, so it is done once and reused by
    ''' every later Serialize and Deserialize call.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer  
    Private Shared ReadOnly Property Serializer() As XmlSerializer  
        Get  
            If sSerializer Is Nothing Then  
                sSerializer = New XmlSerializer(GetType(DisplayID))  
            End If  
            Return sSerializer  
        End Get  
    End Property  
    
    ''' <summary>
    ''' Writes this object as XML into a MemoryStream, then decodes those bytes back into a string.
    ''' With text "A1", language "en" and UTF-8, the result is a declaration naming utf-8 followed
    ''' by one DisplayID element with no children, holding text="A1" and language="en" as attributes
    ''' in the class's namespace.
    ''' </summary>
    Public Overridable Function Serialize(encoding As Encoding) As String  
        Dim str As String  
        Dim sread As StreamReader = Nothing  
        Dim ms As MemoryStream = Nothing  
        Try  
            ms = New MemoryStream()  
            Dim xmlSettings As XmlWriterSettings = New XmlWriterSettings()  
            ' The writer uses this encoding both for the bytes and for the name in the XML
            ' declaration. Encoding.UTF8 also makes the writer emit a byte order mark before the
            ' declaration.
            xmlSettings.Encoding = encoding  
            Dim xmlWriter As XmlWriter = XmlWriter.Create(ms, xmlSettings)  
            Serializer.Serialize(xmlWriter, Me)  
            ' The writer leaves the position at the end of what it wrote. Without rewinding,
            ' ReadToEnd would start at the end and return an empty string.
            ms.Seek(0, SeekOrigin.Begin)  
            ' This reader decodes with the given encoding unless a byte order mark says otherwise.
            ' The encoding argument therefore governs the declaration, the bytes, and how they are
            ' read back into the string.
            sread = New StreamReader(ms, encoding)  
            ' With the UTF-8 default, the reader consumes the byte order mark, so the returned
            ' string begins at the XML declaration.
            str = sread.ReadToEnd()  
        Finally  
            ' Disposing the reader also closes the MemoryStream, so the Dispose of ms below acts
            ' on a stream that is already closed, which is allowed.
            If Not sread Is Nothing Then  
                sread.Dispose()  
            End If  
            If Not ms Is Nothing Then  
                ms.Dispose()  
            End If  
        End Try  
        ' str is assigned only on the success path. Any exception in the Try leaves through the
        ' Finally and never reaches this line.
        Return str  
    End Function  
    
    ''' <summary>
    ''' UTF-8 shortcut, so the declaration in the returned string names utf-8.
    ''' </summary>
    Public Overridable Function Serialize() As String  
        Return Serialize(Encoding.UTF8)  
    End Function  
    
    ''' <summary>
    ''' Try-style wrapper. obj and exception are cleared first, so on a False result obj is Nothing
    ''' and exception holds what Deserialize threw. For example, malformed XML surfaces as an
    ''' InvalidOperationException from the serializer, and a Nothing xml surfaces as an
    ''' ArgumentNullException from StringReader.
    ''' </summary>
    Public Shared Function Deserialize(xml As String, ByRef obj As DisplayID, ByRef exception As Exception) As Boolean  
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
    ''' Passing the literal Nothing for the ByRef exception lets the callee write into a temporary.
    ''' The caught exception is discarded and only the Boolean reports failure.
    ''' </summary>
    Public Shared Function Deserialize(xml As String, ByRef obj As DisplayID) As Boolean  
        Return Deserialize(xml, obj, Nothing)  
    End Function  
    
    ''' <summary>
    ''' The input must have a DisplayID root in the class's namespace. A different root name or
    ''' namespace makes the serializer throw rather than return Nothing.
    ''' </summary>
    Public Shared Function Deserialize(xml As String) As DisplayID  
        Dim sr As StringReader = Nothing  
        Try  
            sr = New StringReader(xml)  
            ' The input is already characters, so an encoding named in its XML declaration has no
            ' effect on how it is parsed.
            Return CType(Serializer.Deserialize(XmlReader.Create(sr)), DisplayID)  
        Finally  
            If Not sr Is Nothing Then  
                sr.Dispose()  
            End If  
        End Try  
    End Function  
    
    ''' <summary>
    ''' Catches any exception from the throwing overload, whether from opening the file or from
    ''' serializing, and reports it through exception. On success exception stays Nothing.
    ''' </summary>
    Public Overridable Function SaveToFile(fileName As String, encoding As Encoding, ByRef exception As Exception) As Boolean  
        exception = Nothing  
        Try  
            SaveToFile(fileName, encoding)  
            Return True  
        Catch ex As Exception  
            exception = ex  
            Return False  
        End Try  
    End Function  
    
    ''' <summary>
    ''' UTF-8 shortcut for the Boolean form; the exception is still passed back to the caller.
    ''' </summary>
    Public Overridable Function SaveToFile(fileName As String, ByRef exception As Exception) As Boolean  
        Return SaveToFile(fileName, Encoding.UTF8, exception)  
    End Function  
    
    ''' <summary>
    ''' Throwing UTF-8 form, so any error propagates straight to the caller.
    ''' </summary>
    Public Overridable Sub SaveToFile(fileName As String)  
        SaveToFile(fileName, Encoding.UTF8)  
    End Sub  
    
    ''' <summary>
    ''' Serialize runs before the file is opened. A serialization failure therefore leaves an
    ''' existing file untouched; only a failure during the write itself can leave the file
    ''' truncated.
    ''' </summary>
    Public Overridable Sub SaveToFile(fileName As String, encoding As Encoding)  
        Dim sw As StreamWriter = Nothing  
        Try  
            Dim xml As String = Serialize(encoding)  
            ' The file is written in the encoding passed. That argument also
            ' reaches Serialize, so the XML declaration names the same encoding as the
            ' bytes on disk. False overwrites an existing file instead of appending to it.
            sw = New StreamWriter(fileName, False, encoding)  
            ' WriteLine adds a line terminator after the XML. On load, the parser accepts it as
            ' trailing whitespace after the root element.
            sw.WriteLine(xml)  
            ' Close flushes the buffered text to disk, and the Dispose in Finally then repeats it
            ' harmlessly. If an exception occurs, that Dispose is the only call that releases the
            ' file.
            sw.Close()  
        Finally  
            If Not sw Is Nothing Then  
                sw.Dispose()  
            End If  
        End Try  
    End Sub  
    
    ''' <summary>
    ''' If the file is missing, the FileNotFoundException comes back through exception and obj
    ''' remains Nothing.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String, encoding As Encoding, ByRef obj As DisplayID, ByRef exception As Exception) As Boolean  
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
    
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As DisplayID, ByRef exception As Exception) As Boolean  
        Return LoadFromFile(fileName, Encoding.UTF8, obj, exception)  
    End Function  
    
    ''' <summary>
    ''' The exception detail is discarded here, so only the Boolean tells the caller whether the
    ''' load worked.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As DisplayID) As Boolean  
        Return LoadFromFile(fileName, obj, Nothing)  
    End Function  
    
    ''' <summary>
    ''' Throwing form that assumes UTF-8.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String) As DisplayID  
        Return LoadFromFile(fileName, Encoding.UTF8)  
    End Function  
    
    ''' <summary>
    ''' Reads the entire file into memory with the given encoding, then parses the string. A byte
    ''' order mark at the start of the file overrides the encoding argument, because the
    ''' StreamReader checks for one by default.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String, encoding As Encoding) As DisplayID  
        Dim fs As FileStream = Nothing  
        Dim sr As StreamReader = Nothing  
        Try  
            ' FileMode.Open requires the file to exist, so a missing path throws here.
            ' FileAccess.Read lets a read-only file be opened.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)  
            sr = New StreamReader(fs, encoding)  
            Dim xml As String = sr.ReadToEnd()  
            ' Both streams are closed before parsing, so the file is released while Deserialize
            ' works. On this path the Dispose calls in Finally have nothing left to do.
            sr.Close()  
            fs.Close()  
            Return Deserialize(xml)  
        Finally  
            If Not fs Is Nothing Then  
                fs.Dispose()  
            End If  
            If Not sr Is Nothing Then  
                sr.Dispose()  
            End If  
        End Try  
    End Function  
End Class

'''<remarks/>
<Serializable(),   _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.inspection-plusplus.org"),  _
    System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class ProductStructureContext
    Inherits IppDMSentity
    
    ''' <summary>
    ''' Company, Location, Project and ProjectFamily have no XML attribute markers on their
    ''' properties. Each is therefore written as a child element named after its property and
    ''' omitted while Nothing.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private companyField As String
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private locationField As String
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private projectField As String
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private projectFamilyField As String
    
    ''' <summary>
    ''' Each ID4Referencing in this array becomes its own Part_ref element directly under the
    ''' parent, with no wrapping element around the group. A Nothing array writes no Part_ref
    ''' elements.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private part_refField() As ID4Referencing
    
    '''<remarks/>
    Public Property Company() As String
        Get
            Return Me.companyField
        End Get
        Set
            Me.companyField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Location() As String
        Get
            Return Me.locationField
        End Get
        Set
            Me.locationField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Project() As String
        Get
            Return Me.projectField
        End Get
        Set
            Me.projectField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property ProjectFamily() As String
        Get
            Return Me.projectFamilyField
        End Get
        Set
            Me.projectFamilyField = value
        End Set
    End Property
    
    '''<remarks/>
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
    ''' A separate cache for this class. An XmlSerializer is built for one root type, so DisplayID's
    ''' instance cannot serve here.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer  
    Private Shared ReadOnly Property Serializer() As XmlSerializer  
        Get  
            If sSerializer Is Nothing Then  
                sSerializer = New XmlSerializer(GetType(ProductStructureContext))  
            End If  
            Return sSerializer  
        End Get  
    End Property  
    
    ''' <summary>
    ''' Shadows hides any Serialize member inherited from IppDMSentity. A call made through an
    ''' IppDMSentity reference does not reach this method, so hold the object as
    ''' ProductStructureContext to get this XML.
    ''' </summary>
    Public Overridable Shadows Function Serialize(encoding As Encoding) As String  
        Dim str As String  
        Dim sread As StreamReader = Nothing  
        Dim ms As MemoryStream = Nothing  
        Try  
            ms = New MemoryStream()  
            Dim xmlSettings As XmlWriterSettings = New XmlWriterSettings()  
            xmlSettings.Encoding = encoding  
            Dim xmlWriter As XmlWriter = XmlWriter.Create(ms, xmlSettings)  
            ' The serializer was built for exactly this type. An instance of a class derived from
            ' ProductStructureContext would be rejected here unless that type is declared to the
            ' serializer.
            Serializer.Serialize(xmlWriter, Me)  
            ms.Seek(0, SeekOrigin.Begin)  
            sread = New StreamReader(ms, encoding)  
            str = sread.ReadToEnd()  
        Finally  
            If Not sread Is Nothing Then  
                sread.Dispose()  
            End If  
            If Not ms Is Nothing Then  
                ms.Dispose()  
            End If  
        End Try  
        Return str  
    End Function  
    
    Public Overridable Shadows Function Serialize() As String  
        Return Serialize(Encoding.UTF8)  
    End Function  
    
    ''' <summary>
    ''' obj is Nothing whenever this returns False, so callers can test either obj or the Boolean.
    ''' </summary>
    Public Shared Function Deserialize(xml As String, ByRef obj As ProductStructureContext, ByRef exception As Exception) As Boolean  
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
    
    Public Shared Function Deserialize(xml As String, ByRef obj As ProductStructureContext) As Boolean  
        Return Deserialize(xml, obj, Nothing)  
    End Function  
    
    ''' <summary>
    ''' Expects a ProductStructureContext root in the shared namespace. Child elements the class
    ''' does not map are skipped by the serializer instead of raising an error.
    ''' </summary>
    Public Shared Function Deserialize(xml As String) As ProductStructureContext  
        Dim sr As StringReader = Nothing  
        Try  
            sr = New StringReader(xml)  
            Return CType(Serializer.Deserialize(XmlReader.Create(sr)), ProductStructureContext)  
        Finally  
            If Not sr Is Nothing Then  
                sr.Dispose()  
            End If  
        End Try  
    End Function  
    
    ''' <summary>
    ''' Turns any failure from the throwing save, including an unwritable path, into a False result
    ''' plus the exception.
    ''' </summary>
    Public Overridable Shadows Function SaveToFile(fileName As String, encoding As Encoding, ByRef exception As Exception) As Boolean  
        exception = Nothing  
        Try  
            SaveToFile(fileName, encoding)  
            Return True  
        Catch ex As Exception  
            exception = ex  
            Return False  
        End Try  
    End Function  
    
    Public Overridable Shadows Function SaveToFile(fileName As String, ByRef exception As Exception) As Boolean  
        Return SaveToFile(fileName, Encoding.UTF8, exception)  
    End Function  
    
    Public Overridable Shadows Sub SaveToFile(fileName As String)  
        SaveToFile(fileName, Encoding.UTF8)  
    End Sub  
    
    ''' <summary>
    ''' The XML is produced first, and only then is the file opened and truncated, so a failing
    ''' Serialize does not clear an existing file.
    ''' </summary>
    Public Overridable Shadows Sub SaveToFile(fileName As String, encoding As Encoding)  
        Dim sw As StreamWriter = Nothing  
        Try  
            Dim xml As String = Serialize(encoding)  
            ' Written in the same encoding that reaches Serialize.
            sw = New StreamWriter(fileName, False, encoding)  
            sw.WriteLine(xml)  
            sw.Close()  
        Finally  
            If Not sw Is Nothing Then  
                sw.Dispose()  
            End If  
        End Try  
    End Sub  
    
    ''' <summary>
    ''' Clears both outputs first, so a failed load leaves obj Nothing and exception set.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String, encoding As Encoding, ByRef obj As ProductStructureContext, ByRef exception As Exception) As Boolean  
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
    
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As ProductStructureContext, ByRef exception As Exception) As Boolean  
        Return LoadFromFile(fileName, Encoding.UTF8, obj, exception)  
    End Function  
    
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As ProductStructureContext) As Boolean  
        Return LoadFromFile(fileName, obj, Nothing)  
    End Function  
    
    Public Shared Function LoadFromFile(fileName As String) As ProductStructureContext  
        Return LoadFromFile(fileName, Encoding.UTF8)  
    End Function  
    
    ''' <summary>
    ''' A file saved in a different encoding still loads if it starts with a byte order mark.
    ''' Without one, the text is decoded with the encoding passed here before parsing.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String, encoding As Encoding) As ProductStructureContext  
        Dim fs As FileStream = Nothing  
        Dim sr As StreamReader = Nothing  
        Try  
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)  
            sr = New StreamReader(fs, encoding)  
            Dim xml As String = sr.ReadToEnd()  
            ' Closing both streams before Deserialize frees the file during parsing; the Finally
            ' still disposes them if ReadToEnd throws.
            sr.Close()  
            fs.Close()  
            Return Deserialize(xml)  
        Finally  
            If Not fs Is Nothing Then  
                fs.Dispose()  
            End If  
            If Not sr Is Nothing Then  
                sr.Dispose()  
            End If  
        End Try  
    End Function  
End Class

'''<remarks/>
<Serializable(),   _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class InspectionTask
    Inherits IppDMSentity
    
    ''' <summary>
    ''' Company, Motivation and Project are single child elements named after their properties, each
    ''' left out while Nothing.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private companyField As String
    
    ''' <summary>
    ''' Because this is a string array marked with XmlElement, each entry becomes its own
    ''' IPQAversion element. Two versions give two sibling elements in array order, and loading them
    ''' back rebuilds the array in that order.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private iPQAversionField() As String
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private motivationField As String
    
    ''' <summary>
    ''' Same rule as IPQAversion: every array entry becomes a separate PartQAversion element.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private partQAversionField() As String
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private projectField As String
    
    ''' <summary>
    ''' Each Comment is nested as a complete Comment element, carrying its own Author, Receiver,
    ''' Subject and Text children inside this task's XML.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private commentField() As Comment
    
    ''' <summary>
    ''' Links to other tasks repeat as InspectionTask_ref elements, one per array entry, with no
    ''' wrapper element.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private inspectionTask_refField() As ID4Referencing
    
    '''<remarks/>
    Public Property Company() As String
        Get
            Return Me.companyField
        End Get
        Set
            Me.companyField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("IPQAversion")>  _
    Public Property IPQAversion() As String()
        Get
            Return Me.iPQAversionField
        End Get
        Set
            Me.iPQAversionField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Motivation() As String
        Get
            Return Me.motivationField
        End Get
        Set
            Me.motivationField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("PartQAversion")>  _
    Public Property PartQAversion() As String()
        Get
            Return Me.partQAversionField
        End Get
        Set
            Me.partQAversionField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Project() As String
        Get
            Return Me.projectField
        End Get
        Set
            Me.projectField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Comment")>  _
    Public Property Comment() As Comment()
        Get
            Return Me.commentField
        End Get
        Set
            Me.commentField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("InspectionTask_ref")>  _
    Public Property InspectionTask_ref() As ID4Referencing()
        Get
            Return Me.inspectionTask_refField
        End Get
        Set
            Me.inspectionTask_refField = value
        End Set
    End Property
    
    ''' <summary>
    ''' The serializer maps every reachable type, including Comment and ID4Referencing, when it is
    ''' constructed. A mapping problem in any of them therefore surfaces on the first access to
    ''' Serializer, not later during Serialize.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer  
    Private Shared ReadOnly Property Serializer() As XmlSerializer  
        Get  
            If sSerializer Is Nothing Then  
                sSerializer = New XmlSerializer(GetType(InspectionTask))  
            End If  
            Return sSerializer  
        End Get  
    End Property  
    
    ''' <summary>
    ''' For a task with two PartQAversion entries and one Comment, the output holds two
    ''' PartQAversion elements and one Comment element containing its own children, all in the
    ''' shared namespace.
    ''' </summary>
    Public Overridable Shadows Function Serialize(encoding As Encoding) As String  
        Dim str As String  
        Dim sread As StreamReader = Nothing  
        Dim ms As MemoryStream = Nothing  
        Try  
            ms = New MemoryStream()  
            Dim xmlSettings As XmlWriterSettings = New XmlWriterSettings()  
            xmlSettings.Encoding = encoding  
            Dim xmlWriter As XmlWriter = XmlWriter.Create(ms, xmlSettings)  
            Serializer.Serialize(xmlWriter, Me)  
            ms.Seek(0, SeekOrigin.Begin)  
            sread = New StreamReader(ms, encoding)  
            str = sread.ReadToEnd()  
        Finally  
            If Not sread Is Nothing Then  
                sread.Dispose()  
            End If  
            If Not ms Is Nothing Then  
                ms.Dispose()  
            End If  
        End Try  
        Return str  
    End Function  
    
    Public Overridable Shadows Function Serialize() As String  
        Return Serialize(Encoding.UTF8)  
    End Function  
    
    ''' <summary>
    ''' Returns False with obj Nothing on any parse failure, including XML whose root is not
    ''' InspectionTask.
    ''' </summary>
    Public Shared Function Deserialize(xml As String, ByRef obj As InspectionTask, ByRef exception As Exception) As Boolean  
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
    
    Public Shared Function Deserialize(xml As String, ByRef obj As InspectionTask) As Boolean  
        Return Deserialize(xml, obj, Nothing)  
    End Function  
    
    ''' <summary>
    ''' A missing child element leaves the matching property Nothing rather than raising an error.
    ''' </summary>
    Public Shared Function Deserialize(xml As String) As InspectionTask  
        Dim sr As StringReader = Nothing  
        Try  
            sr = New StringReader(xml)  
            Return CType(Serializer.Deserialize(XmlReader.Create(sr)), InspectionTask)  
        Finally  
            If Not sr Is Nothing Then  
                sr.Dispose()  
            End If  
        End Try  
    End Function  
    
    ''' <summary>
    ''' Reports any failure from the throwing save through exception, which is Nothing on success.
    ''' </summary>
    Public Overridable Shadows Function SaveToFile(fileName As String, encoding As Encoding, ByRef exception As Exception) As Boolean  
        exception = Nothing  
        Try  
            SaveToFile(fileName, encoding)  
            Return True  
        Catch ex As Exception  
            exception = ex  
            Return False  
        End Try  
    End Function  
    
    Public Overridable Shadows Function SaveToFile(fileName As String, ByRef exception As Exception) As Boolean  
        Return SaveToFile(fileName, Encoding.UTF8, exception)  
    End Function  
    
    Public Overridable Shadows Sub SaveToFile(fileName As String)  
        SaveToFile(fileName, Encoding.UTF8)  
    End Sub  
    
    Public Overridable Shadows Sub SaveToFile(fileName As String, encoding As Encoding)  
        Dim sw As StreamWriter = Nothing  
        Try  
            ' Serialization happens before StreamWriter opens the path, so a task that fails to
            ' serialize does not wipe an existing file.
            Dim xml As String = Serialize(encoding)  
            ' Written in the same encoding that reaches Serialize.
            sw = New StreamWriter(fileName, False, encoding)  
            sw.WriteLine(xml)  
            sw.Close()  
        Finally  
            If Not sw Is Nothing Then  
                sw.Dispose()  
            End If  
        End Try  
    End Sub  
    
    ''' <summary>
    ''' Wraps the throwing load; obj stays Nothing unless the whole read and parse succeed.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String, encoding As Encoding, ByRef obj As InspectionTask, ByRef exception As Exception) As Boolean  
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
    
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As InspectionTask, ByRef exception As Exception) As Boolean  
        Return LoadFromFile(fileName, Encoding.UTF8, obj, exception)  
    End Function  
    
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As InspectionTask) As Boolean  
        Return LoadFromFile(fileName, obj, Nothing)  
    End Function  
    
    Public Shared Function LoadFromFile(fileName As String) As InspectionTask  
        Return LoadFromFile(fileName, Encoding.UTF8)  
    End Function  
    
    ''' <summary>
    ''' Reads the whole file with the given encoding, then delegates to Deserialize, so every
    ''' parsing rule above applies to file input too.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String, encoding As Encoding) As InspectionTask  
        Dim fs As FileStream = Nothing  
        Dim sr As StreamReader = Nothing  
        Try  
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)  
            sr = New StreamReader(fs, encoding)  
            Dim xml As String = sr.ReadToEnd()  
            sr.Close()  
            fs.Close()  
            ' Parsing runs after both streams are closed, so the file is free while the task is
            ' deserialized.
            Return Deserialize(xml)  
        Finally  
            If Not fs Is Nothing Then  
                fs.Dispose()  
            End If  
            If Not sr Is Nothing Then  
                sr.Dispose()  
            End If  
        End Try  
    End Function  
End Class

'''<remarks/>
<Serializable(),   _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Comment
    Inherits IppDMSentity
    
    ''' <summary>
    ''' Author, Receiver, Subject and Text are plain strings written as child elements. Unlike
    ''' DisplayID's text, Text here is an element, not an attribute.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private authorField As String
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private receiverField As String
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private subjectField As String
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private textField As String
    
    '''<remarks/>
    Public Property Author() As String
        Get
            Return Me.authorField
        End Get
        Set
            Me.authorField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Receiver() As String
        Get
            Return Me.receiverField
        End Get
        Set
            Me.receiverField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Subject() As String
        Get
            Return Me.subjectField
        End Get
        Set
            Me.subjectField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Text() As String
        Get
            Return Me.textField
        End Get
        Set
            Me.textField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Built for Comment alone. InspectionTask's serializer maps Comment separately as a nested
    ''' type, so this cache and that one are independent.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer  
    Private Shared ReadOnly Property Serializer() As XmlSerializer  
        Get  
            If sSerializer Is Nothing Then  
                sSerializer = New XmlSerializer(GetType(Comment))  
            End If  
            Return sSerializer  
        End Get  
    End Property  
    
    ''' <summary>
    ''' Produces a document whose root is a Comment element in the shared namespace, using the same
    ''' element name that InspectionTask gives each nested comment.
    ''' </summary>
    Public Overridable Shadows Function Serialize(encoding As Encoding) As String  
        Dim str As String  
        Dim sread As StreamReader = Nothing  
        Dim ms As MemoryStream = Nothing  
        Try  
            ms = New MemoryStream()  
            Dim xmlSettings As XmlWriterSettings = New XmlWriterSettings()  
            xmlSettings.Encoding = encoding  
            Dim xmlWriter As XmlWriter = XmlWriter.Create(ms, xmlSettings)  
            Serializer.Serialize(xmlWriter, Me)  
            ms.Seek(0, SeekOrigin.Begin)  
            sread = New StreamReader(ms, encoding)  
            str = sread.ReadToEnd()  
        Finally  
            If Not sread Is Nothing Then  
                sread.Dispose()  
            End If  
            If Not ms Is Nothing Then  
                ms.Dispose()  
            End If  
        End Try  
        Return str  
    End Function  
    
    Public Overridable Shadows Function Serialize() As String  
        Return Serialize(Encoding.UTF8)  
    End Function  
    
    ''' <summary>
    ''' Clears obj and exception first, so a failure leaves obj Nothing and exception set.
    ''' </summary>
    Public Shared Function Deserialize(xml As String, ByRef obj As Comment, ByRef exception As Exception) As Boolean  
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
    
    Public Shared Function Deserialize(xml As String, ByRef obj As Comment) As Boolean  
        Return Deserialize(xml, obj, Nothing)  
    End Function  
    
    ''' <summary>
    ''' The root must be Comment in the shared namespace; a comment nested inside an InspectionTask
    ''' document cannot be parsed directly, because its root would be InspectionTask.
    ''' </summary>
    Public Shared Function Deserialize(xml As String) As Comment  
        Dim sr As StringReader = Nothing  
        Try  
            sr = New StringReader(xml)  
            Return CType(Serializer.Deserialize(XmlReader.Create(sr)), Comment)  
        Finally  
            If Not sr Is Nothing Then  
                sr.Dispose()  
            End If  
        End Try  
    End Function  
    
    ''' <summary>
    ''' Any exception from serializing or writing is caught and returned through exception, with
    ''' False as the result.
    ''' </summary>
    Public Overridable Shadows Function SaveToFile(fileName As String, encoding As Encoding, ByRef exception As Exception) As Boolean  
        exception = Nothing  
        Try  
            SaveToFile(fileName, encoding)  
            Return True  
        Catch ex As Exception  
            exception = ex  
            Return False  
        End Try  
    End Function  
    
    Public Overridable Shadows Function SaveToFile(fileName As String, ByRef exception As Exception) As Boolean  
        Return SaveToFile(fileName, Encoding.UTF8, exception)  
    End Function  
    
    Public Overridable Shadows Sub SaveToFile(fileName As String)  
        SaveToFile(fileName, Encoding.UTF8)  
    End Sub  
    
    ''' <summary>
    ''' Serialize runs first, and only afterwards is the file created or truncated.
    ''' </summary>
    Public Overridable Shadows Sub SaveToFile(fileName As String, encoding As Encoding)  
        Dim sw As StreamWriter = Nothing  
        Try  
            Dim xml As String = Serialize(encoding)  
            ' Written in the same encoding that reaches Serialize.
            sw = New StreamWriter(fileName, False, encoding)  
            sw.WriteLine(xml)  
            sw.Close()  
        Finally  
            If Not sw Is Nothing Then  
                sw.Dispose()  
            End If  
        End Try  
    End Sub  
    
    ''' <summary>
    ''' A missing or unreadable file yields False, obj Nothing and the exception that caused it.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String, encoding As Encoding, ByRef obj As Comment, ByRef exception As Exception) As Boolean  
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
    
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As Comment, ByRef exception As Exception) As Boolean  
        Return LoadFromFile(fileName, Encoding.UTF8, obj, exception)  
    End Function  
    
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As Comment) As Boolean  
        Return LoadFromFile(fileName, obj, Nothing)  
    End Function  
    
    Public Shared Function LoadFromFile(fileName As String) As Comment  
        Return LoadFromFile(fileName, Encoding.UTF8)  
    End Function  
    
    ''' <summary>
    ''' Reads the whole file as text with the given encoding, or with the one its byte order mark
    ''' names, then parses that text.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String, encoding As Encoding) As Comment  
        Dim fs As FileStream = Nothing  
        Dim sr As StreamReader = Nothing  
        Try  
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)  
            sr = New StreamReader(fs, encoding)  
            Dim xml As String = sr.ReadToEnd()  
            ' Closing before parsing releases the file handle early; the Finally still disposes
            ' both streams if reading throws.
            sr.Close()  
            fs.Close()  
            Return Deserialize(xml)  
        Finally  
            If Not fs Is Nothing Then  
                fs.Dispose()  
            End If  
            If Not sr Is Nothing Then  
                sr.Dispose()  
            End If  
        End Try  
    End Function  
End Class
