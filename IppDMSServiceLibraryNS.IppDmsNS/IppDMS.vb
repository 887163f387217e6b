'''Part_Single is just like a Part object with certain restrictions, hence it is derived from Part.
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Part_Single
    Inherits Part
    
    ''' <summary>
    ''' Holds one XmlSerializer for Part_Single that every instance shares. The Serializer property
    ''' creates it on first use and returns the same object on each later call.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    ''' <summary>
    ''' XmlSerializer needs a public constructor with no parameters, because it creates the instance
    ''' itself before it fills the properties from XML.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    '''<summary>
    '''Gives the serializer for reading and writing this object.
    '''</summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (Part_Single.sSerializer Is Nothing) Then
                ' Passing GetType(Part_Single) makes the root element Part_Single, in the
                ' namespace from the XmlRoot attribute. The serialized content also includes the
                ' public members inherited from Part.
                Part_Single.sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Part_Single))
            End If
            Return Part_Single.sSerializer
        End Get
    End Property
    
    '''<summary>
    '''Serializes current Part_Single object into an XML document
    '''</summary>
    '''<returns>string XML value</returns>
    Public Overridable Shadows Function Serialize(ByVal encoding As System.Text.Encoding) As String
        ' Writes the object as XML bytes into a memory stream, then decodes those bytes back into
        ' a string using the same encoding. The encoding therefore controls the encoding name in
        ' the XML declaration, while the result is still an ordinary .NET string.
        Dim streamReader As System.IO.StreamReader = Nothing
        Dim memoryStream As System.IO.MemoryStream = Nothing
        Try 
            memoryStream = New System.IO.MemoryStream
            Dim settings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings()
            ' The writer encodes its output with this encoding and names it in the XML
            ' declaration. With UTF8, for example, the declaration reads encoding="utf-8".
            settings.Encoding = encoding
            Dim xmlWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(memoryStream, settings)
            ' Shadows hides any Part member with the same name. A call made through a variable
            ' typed as Part does not reach this method, so the root written here is only
            ' Part_Single when the static type is Part_Single.
            Part_Single.Serializer.Serialize(xmlWriter, Me)
            ' Rewinds to the start, because the writer left the position at the end. Without this,
            ' ReadToEnd would return an empty string.
            memoryStream.Seek(0, System.IO.SeekOrigin.Begin)
            ' This StreamReader constructor detects byte order marks. A mark written by the XML
            ' writer is consumed, so the returned text starts with the XML declaration.
            streamReader = New System.IO.StreamReader(memoryStream, encoding)
            Serialize = streamReader.ReadToEnd
        Finally
            ' The streams are disposed even when serialization throws. The exception still reaches
            ' the caller, because there is no Catch here.
            If (Not (streamReader) Is Nothing) Then
                streamReader.Dispose
            End If
            If (Not (memoryStream) Is Nothing) Then
                memoryStream.Dispose
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' Convenience overload that fixes the encoding to UTF-8.
    ''' </summary>
    Public Overridable Shadows Function Serialize() As String
        Return Me.Serialize(System.Text.Encoding.UTF8)
    End Function
    
    '''<summary>
    '''Deserializes workflow markup into an Part_Single object
    '''</summary>
    '''<param name="exception">output Exception value if deserialize failed</param>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Part_Single, ByRef exception As System.Exception) As Boolean
        ' Clears both outputs before trying. On failure, obj is Nothing and exception holds the
        ' cause. On success, exception stays Nothing.
        exception = Nothing
        obj = Nothing
        Try 
            ' Any exception from parsing is caught, including the one raised when xml is Nothing.
            ' The caller gets False instead of an exception.
            obj = Part_Single.Deserialize(xml)
            Deserialize = true
        Catch ex As System.Exception
            exception = ex
            Deserialize = false
        End Try
    End Function
    
    ''' <summary>
    ''' Same as the three-argument form, but the exception detail is dropped. Callers only see True
    ''' or False and a possibly Nothing obj.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Part_Single) As Boolean
        Dim exception As System.Exception = Nothing
        Return Part_Single.Deserialize(xml, obj, exception)
    End Function
    
    Public Shared Function Deserialize(ByVal xml As String) As Part_Single
        Dim stringReader As System.IO.StringReader = Nothing
        Try 
            ' StringReader rejects a Nothing argument with ArgumentNullException. Only the Boolean
            ' overloads turn that into a False result.
            stringReader = New System.IO.StringReader(xml)
            ' The input is already text, so any encoding named in its XML declaration plays no
            ' part in decoding. The serializer throws InvalidOperationException for malformed XML
            ' or a root element that is not Part_Single in the expected namespace.
            Deserialize = CType(Part_Single.Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)),Part_Single)
        Finally
            If (Not (stringReader) Is Nothing) Then
                stringReader.Dispose
            End If
        End Try
    End Function
    
    '''<summary>
    '''Saves current Part_Single object into a file
    '''</summary>
    '''<param name="exception">output Exception value if failed</param>
    '''<returns>true if can save successfully, or false if not</returns>
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        ' Same pattern as the Boolean Deserialize. The exception is reset first, and any failure
        ' from the two-argument Sub is returned instead of thrown.
        exception = Nothing
        Try 
            ' Overload resolution picks the Sub with the file name and encoding, which does the
            ' actual write.
            SaveToFile(fileName, encoding)
            SaveToFile = true
        Catch ex As System.Exception
            exception = ex
            SaveToFile = false
        End Try
    End Function
    
    ''' <summary>
    ''' Defaults to UTF-8 and keeps the exception-capturing behaviour.
    ''' </summary>
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return Me.SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function
    
    ''' <summary>
    ''' Throws on failure. Use the overloads with an exception argument for a True or False result
    ''' instead.
    ''' </summary>
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String)
        Me.SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim streamWriter As System.IO.StreamWriter = Nothing
        Try 
            ' Serializing happens before the file is opened. If it throws, the Finally block finds
            ' streamWriter still Nothing, and any existing file is left as it was.
            Dim xmlString As String = Serialize(encoding)
            ' Append False replaces any existing file, or creates the file if it does not
            ' exist. The file bytes are in the given encoding, with its byte order mark if it
            ' has one, because encoding is passed here.
            streamWriter = New System.IO.StreamWriter(fileName, false, encoding)
            ' WriteLine puts a line break after the closing root tag. The file therefore ends with
            ' a newline that Serialize's string does not have.
            streamWriter.WriteLine(xmlString)
            streamWriter.Close
        Finally
            ' Close has already run on the normal path. This Dispose matters when WriteLine or
            ' Close throws, so the file handle is still released.
            If (Not (streamWriter) Is Nothing) Then
                streamWriter.Dispose
            End If
        End Try
    End Sub
    
    '''<summary>
    '''Load Part_Single object from an XML file
    '''</summary>
    '''<param name="exception">output Exception value if failed</param>
    '''<returns>true if can load successfully, or false if not</returns>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Part_Single, ByRef exception As System.Exception) As Boolean
        ' Both outputs are reset up front, so a failed load always leaves obj as Nothing.
        exception = Nothing
        obj = Nothing
        Try 
            ' Covers a missing file, an unreadable file and invalid XML alike. All of them land in
            ' the Catch and yield False.
            obj = Part_Single.LoadFromFile(fileName, encoding)
            LoadFromFile = true
        Catch ex As System.Exception
            exception = ex
            LoadFromFile = false
        End Try
    End Function
    
    ''' <summary>
    ''' Assumes UTF-8 unless the file's byte order mark says otherwise.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Part_Single, ByRef exception As System.Exception) As Boolean
        Return Part_Single.LoadFromFile(fileName, System.Text.Encoding.UTF8, obj,  _
                exception)
    End Function
    
    ''' <summary>
    ''' Returns only success or failure; the cause of a failure is discarded.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Part_Single) As Boolean
        Dim exception As System.Exception = Nothing
        Return Part_Single.LoadFromFile(fileName, obj, exception)
    End Function
    
    ''' <summary>
    ''' Throwing variant with the UTF-8 default.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As Part_Single
        Return Part_Single.LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Part_Single
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try 
            ' FileMode.Open requires the file to exist, otherwise FileNotFoundException is thrown.
            ' Read-only access is enough, since nothing is written back.
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            ' The given encoding is a fallback. If the file starts with a byte order mark, the
            ' reader uses the encoding the mark indicates.
            sr = New System.IO.StreamReader(file, encoding)
            Dim xmlString As String = sr.ReadToEnd
            ' The whole text is read, and the reader and file are closed before parsing. The file
            ' is therefore no longer held open while the XML is deserialized.
            sr.Close
            file.Close
            ' Delegates to Deserialize, so a file with a different root element fails here with
            ' InvalidOperationException.
            LoadFromFile = Part_Single.Deserialize(xmlString)
        Finally
            If (Not (file) Is Nothing) Then
                file.Dispose
            End If
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function
End Class

'''Part_Assembly is used for objects that represent both a setup and an assembly at the same time. It is derived from Part.<br/>The attribute AllComponents indicates that if all components of the assembly are exported (AllComponents="True") or , if only a subset is exported (AllComponents="False").<br/>The element PositionedPars contains a number of PositionedPart, where each PositionedPart represents a specifc PartAssy and its constraining FAIs as measured in a setup. Note: if only a subset of the components is exported, all relationships have to be exported.
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Part_Assembly
    Inherits Part
    
    ''' <summary>
    ''' Backing store for AllComponents. A new instance holds False until it is set.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private allComponentsField As Boolean
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private positionedPartField() As PositionedPart
    
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Has no Specified companion, so it is always written as a child element. An object that never
    ''' sets it serializes False.
    ''' </summary>
    Public Property AllComponents() As Boolean
        Get
            Return Me.allComponentsField
        End Get
        Set
            Me.allComponentsField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Each array entry becomes its own PositionedPart element directly inside Part_Assembly, with
    ''' no wrapping list element. Entry order is kept, so three entries give three sibling elements
    ''' in the same order, and Nothing writes none.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("PositionedPart")>  _
    Public Property PositionedPart() As PositionedPart()
        Get
            Return Me.positionedPartField
        End Get
        Set
            Me.positionedPartField = value
        End Set
    End Property
    
    '''<summary>
    '''Gives the serializer for reading and writing this object.
    '''</summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            ' The serializer is created once for Part_Assembly and reused by every Serialize,
            ' Deserialize, SaveToFile and LoadFromFile call of this class.
            If (Part_Assembly.sSerializer Is Nothing) Then
                ' Built for Part_Assembly, so the members inherited from Part and the
                ' PositionedPart array are both covered.
                Part_Assembly.sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Part_Assembly))
            End If
            Return Part_Assembly.sSerializer
        End Get
    End Property
    
    '''<summary>
    '''Serializes current Part_Assembly object into an XML document
    '''</summary>
    '''<returns>string XML value</returns>
    Public Overridable Shadows Function Serialize(ByVal encoding As System.Text.Encoding) As String
        ' Same round trip as in Part_Single. The object is encoded into memory as XML bytes in the
        ' chosen encoding, then decoded back to a string.
        Dim streamReader As System.IO.StreamReader = Nothing
        Dim memoryStream As System.IO.MemoryStream = Nothing
        Try 
            memoryStream = New System.IO.MemoryStream
            Dim settings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings()
            ' The encoding set here is both used for the bytes and named in the XML declaration.
            settings.Encoding = encoding
            Dim xmlWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(memoryStream, settings)
            Part_Assembly.Serializer.Serialize(xmlWriter, Me)
            ' The stream position must go back to zero before reading, otherwise ReadToEnd finds
            ' nothing.
            memoryStream.Seek(0, System.IO.SeekOrigin.Begin)
            streamReader = New System.IO.StreamReader(memoryStream, encoding)
            ' The function's return value is assigned here, and the Finally block then disposes
            ' the reader and the memory stream.
            Serialize = streamReader.ReadToEnd
        Finally
            If (Not (streamReader) Is Nothing) Then
                streamReader.Dispose
            End If
            If (Not (memoryStream) Is Nothing) Then
                memoryStream.Dispose
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' UTF-8 default.
    ''' </summary>
    Public Overridable Shadows Function Serialize() As String
        Return Me.Serialize(System.Text.Encoding.UTF8)
    End Function
    
    '''<summary>
    '''Deserializes workflow markup into an Part_Assembly object
    '''</summary>
    '''<param name="exception">output Exception value if deserialize failed</param>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Part_Assembly, ByRef exception As System.Exception) As Boolean
        ' Resets the outputs so that a failure can be recognised by a False result with obj left
        ' as Nothing.
        exception = Nothing
        obj = Nothing
        Try 
            obj = Part_Assembly.Deserialize(xml)
            Deserialize = true
        Catch ex As System.Exception
            exception = ex
            Deserialize = false
        End Try
    End Function
    
    ''' <summary>
    ''' Discards the exception; only the Boolean result and obj are returned.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Part_Assembly) As Boolean
        Dim exception As System.Exception = Nothing
        Return Part_Assembly.Deserialize(xml, obj, exception)
    End Function
    
    Public Shared Function Deserialize(ByVal xml As String) As Part_Assembly
        Dim stringReader As System.IO.StringReader = Nothing
        Try 
            ' A Nothing xml throws here, before any parsing.
            stringReader = New System.IO.StringReader(xml)
            ' Fails with InvalidOperationException if the root element is not Part_Assembly in the
            ' class's namespace, or if the XML is malformed.
            Deserialize = CType(Part_Assembly.Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)),Part_Assembly)
        Finally
            If (Not (stringReader) Is Nothing) Then
                stringReader.Dispose
            End If
        End Try
    End Function
    
    '''<summary>
    '''Saves current Part_Assembly object into a file
    '''</summary>
    '''<param name="exception">output Exception value if failed</param>
    '''<returns>true if can save successfully, or false if not</returns>
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        ' Turns a throwing save into a Boolean result and passes the cause out through exception.
        exception = Nothing
        Try 
            SaveToFile(fileName, encoding)
            SaveToFile = true
        Catch ex As System.Exception
            exception = ex
            SaveToFile = false
        End Try
    End Function
    
    ''' <summary>
    ''' UTF-8 default with exception capture.
    ''' </summary>
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return Me.SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function
    
    ''' <summary>
    ''' UTF-8 default that throws on failure.
    ''' </summary>
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String)
        Me.SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim streamWriter As System.IO.StreamWriter = Nothing
        Try 
            ' The XML is built before the file is touched. A failing Serialize leaves any existing
            ' file unchanged.
            Dim xmlString As String = Serialize(encoding)
            ' Append False overwrites any existing file. The bytes are in the given encoding,
            ' with its byte order mark if it has one.
            streamWriter = New System.IO.StreamWriter(fileName, false, encoding)
            ' Writes the XML followed by a line break in the chosen encoding, together with that
            ' encoding's byte order mark if it has one.
            streamWriter.WriteLine(xmlString)
            streamWriter.Close
        Finally
            If (Not (streamWriter) Is Nothing) Then
                streamWriter.Dispose
            End If
        End Try
    End Sub
    
    '''<summary>
    '''Load Part_Assembly object from an XML file
    '''</summary>
    '''<param name="exception">output Exception value if failed</param>
    '''<returns>true if can load successfully, or false if not</returns>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Part_Assembly, ByRef exception As System.Exception) As Boolean
        ' Both outputs are cleared first, so obj is Nothing and exception is set whenever False is
        ' returned.
        exception = Nothing
        obj = Nothing
        Try 
            ' Any exception from opening, reading or parsing is caught and reported through the
            ' exception argument.
            obj = Part_Assembly.LoadFromFile(fileName, encoding)
            LoadFromFile = true
        Catch ex As System.Exception
            exception = ex
            LoadFromFile = false
        End Try
    End Function
    
    ''' <summary>
    ''' UTF-8 default; a byte order mark in the file still takes precedence.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Part_Assembly, ByRef exception As System.Exception) As Boolean
        Return Part_Assembly.LoadFromFile(fileName, System.Text.Encoding.UTF8, obj,  _
                exception)
    End Function
    
    ''' <summary>
    ''' Boolean-only form that discards the cause of a failure.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Part_Assembly) As Boolean
        Dim exception As System.Exception = Nothing
        Return Part_Assembly.LoadFromFile(fileName, obj, exception)
    End Function
    
    ''' <summary>
    ''' Throwing form with the UTF-8 default.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As Part_Assembly
        Return Part_Assembly.LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Part_Assembly
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try 
            ' Opens an existing file read-only; a missing path raises FileNotFoundException.
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            ' The reader falls back to this encoding only when the file has no byte order mark.
            sr = New System.IO.StreamReader(file, encoding)
            Dim xmlString As String = sr.ReadToEnd
            sr.Close
            file.Close
            ' The text is parsed only after the file has been closed, so the file is not held open
            ' during deserialization.
            LoadFromFile = Part_Assembly.Deserialize(xmlString)
        Finally
            If (Not (file) Is Nothing) Then
                file.Dispose
            End If
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function
End Class

'''Like a View in a PDF Report, a Picture defines a 2D-Section plane in 3D space.<br/>A Picture can be used to visualize a set of Part_ref or Comment objects.<br/>The elements TransformationMatrix, CenterPoint, View, Up, Width, Height and Zoom are related.
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Picture
    Inherits IppDMSentity
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private centerPointField As Vector3D
    
    ''' <summary>
    ''' Together with heightFieldSpecified, this follows the XmlSerializer optional-value pattern.
    ''' The number is only written when its flag is True.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private heightField As Double
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private heightFieldSpecified As Boolean
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private transformationMatrixField As TransformationMatrix
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private upField As Vector3D
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private viewField As Vector3D
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private widthField As Double
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private widthFieldSpecified As Boolean
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private zoomField As Double
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private zoomFieldSpecified As Boolean
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private part_refField() As ID4Referencing
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private commentField() As Comment
    
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' A reference-typed element: when it is Nothing, no CenterPoint element is written.
    ''' </summary>
    Public Property CenterPoint() As Vector3D
        Get
            Return Me.centerPointField
        End Get
        Set
            Me.centerPointField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Setting Height does not set HeightSpecified. For example, Height = 12.5 with HeightSpecified
    ''' still False produces no Height element. When reading, a present Height element sets
    ''' HeightSpecified to True.
    ''' </summary>
    Public Property Height() As Double
        Get
            Return Me.heightField
        End Get
        Set
            Me.heightField = value
        End Set
    End Property
    
    ''' <summary>
    ''' XmlIgnore keeps the flag out of the XML. The serializer still reads it to decide whether
    ''' Height is written, and sets it when Height is read.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property HeightSpecified() As Boolean
        Get
            Return Me.heightFieldSpecified
        End Get
        Set
            Me.heightFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' Stored as given and not checked against CenterPoint, View, Up, Width, Height or Zoom.
    ''' Nothing omits the element.
    ''' </summary>
    Public Property TransformationMatrix() As TransformationMatrix
        Get
            Return Me.transformationMatrixField
        End Get
        Set
            Me.transformationMatrixField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Nothing omits the element; no check ties it to View.
    ''' </summary>
    Public Property Up() As Vector3D
        Get
            Return Me.upField
        End Get
        Set
            Me.upField = value
        End Set
    End Property
    
    Public Property View() As Vector3D
        Get
            Return Me.viewField
        End Get
        Set
            Me.viewField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Written only when WidthSpecified is True. After reading a file with no Width element, this
    ''' is 0 and WidthSpecified is False.
    ''' </summary>
    Public Property Width() As Double
        Get
            Return Me.widthField
        End Get
        Set
            Me.widthField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Controls whether Width is written, and reports after reading whether Width was present.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property WidthSpecified() As Boolean
        Get
            Return Me.widthFieldSpecified
        End Get
        Set
            Me.widthFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' Follows the same rule as Height and Width. When ZoomSpecified is False, the value is neither
    ''' written nor trusted after reading, and it stays 0 if the element was absent.
    ''' </summary>
    Public Property Zoom() As Double
        Get
            Return Me.zoomField
        End Get
        Set
            Me.zoomField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Excluded from the XML itself; it only gates and reports the Zoom element.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property ZoomSpecified() As Boolean
        Get
            Return Me.zoomFieldSpecified
        End Get
        Set
            Me.zoomFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' Each reference is written as a separate Part_ref element with no wrapping list. Order is
    ''' kept, and Nothing or an empty array writes no elements.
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
    ''' The property shares its name with its element type Comment. Each entry becomes its own
    ''' Comment element directly under Picture.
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
    '''Gives the serializer for reading and writing this object.
    '''</summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            ' One serializer for Picture is created on first use and then reused.
            If (Picture.sSerializer Is Nothing) Then
                Picture.sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Picture))
            End If
            Return Picture.sSerializer
        End Get
    End Property
    
    '''<summary>
    '''Serializes current Picture object into an XML document
    '''</summary>
    '''<returns>string XML value</returns>
    Public Overridable Shadows Function Serialize(ByVal encoding As System.Text.Encoding) As String
        ' Writes the XML into memory in the chosen encoding and returns it decoded with that same
        ' encoding.
        Dim streamReader As System.IO.StreamReader = Nothing
        Dim memoryStream As System.IO.MemoryStream = Nothing
        Try 
            memoryStream = New System.IO.MemoryStream
            Dim settings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings()
            settings.Encoding = encoding
            Dim xmlWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(memoryStream, settings)
            ' Shadows hides Part-level and entity-level members with this name. A call through a
            ' base-typed variable does not use this Picture serializer.
            Picture.Serializer.Serialize(xmlWriter, Me)
            ' Rewinds the stream so the reader starts at the first byte.
            memoryStream.Seek(0, System.IO.SeekOrigin.Begin)
            streamReader = New System.IO.StreamReader(memoryStream, encoding)
            Serialize = streamReader.ReadToEnd
        Finally
            If (Not (streamReader) Is Nothing) Then
                streamReader.Dispose
            End If
            If (Not (memoryStream) Is Nothing) Then
                memoryStream.Dispose
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' UTF-8 default.
    ''' </summary>
    Public Overridable Shadows Function Serialize() As String
        Return Me.Serialize(System.Text.Encoding.UTF8)
    End Function
    
    '''<summary>
    '''Deserializes workflow markup into an Picture object
    '''</summary>
    '''<param name="exception">output Exception value if deserialize failed</param>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Picture, ByRef exception As System.Exception) As Boolean
        ' Outputs are reset first, so a failed call leaves obj as Nothing.
        exception = Nothing
        obj = Nothing
        Try 
            obj = Picture.Deserialize(xml)
            Deserialize = true
        Catch ex As System.Exception
            exception = ex
            Deserialize = false
        End Try
    End Function
    
    ''' <summary>
    ''' Drops the exception detail.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Picture) As Boolean
        Dim exception As System.Exception = Nothing
        Return Picture.Deserialize(xml, obj, exception)
    End Function
    
    Public Shared Function Deserialize(ByVal xml As String) As Picture
        Dim stringReader As System.IO.StringReader = Nothing
        Try 
            stringReader = New System.IO.StringReader(xml)
            ' The root must be Picture in the class's namespace, otherwise
            ' InvalidOperationException is thrown. A Specified flag becomes True only for values
            ' present in the XML.
            Deserialize = CType(Picture.Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)),Picture)
        Finally
            If (Not (stringReader) Is Nothing) Then
                stringReader.Dispose
            End If
        End Try
    End Function
    
    '''<summary>
    '''Saves current Picture object into a file
    '''</summary>
    '''<param name="exception">output Exception value if failed</param>
    '''<returns>true if can save successfully, or false if not</returns>
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        ' Converts a throwing save into True or False and passes the failure out through
        ' exception.
        exception = Nothing
        Try 
            SaveToFile(fileName, encoding)
            SaveToFile = true
        Catch ex As System.Exception
            exception = ex
            SaveToFile = false
        End Try
    End Function
    
    ''' <summary>
    ''' UTF-8 default with exception capture.
    ''' </summary>
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return Me.SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function
    
    ''' <summary>
    ''' UTF-8 default that throws on failure.
    ''' </summary>
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String)
        Me.SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim streamWriter As System.IO.StreamWriter = Nothing
        Try 
            ' Serialization finishes before the file is created or truncated, so an error here
            ' does not damage an existing file.
            Dim xmlString As String = Serialize(encoding)
            ' Append False overwrites any existing file. The bytes are in the given encoding,
            ' with its byte order mark if it has one.
            streamWriter = New System.IO.StreamWriter(fileName, false, encoding)
            ' Adds a trailing newline after the XML.
            streamWriter.WriteLine(xmlString)
            streamWriter.Close
        Finally
            If (Not (streamWriter) Is Nothing) Then
                streamWriter.Dispose
            End If
        End Try
    End Sub
    
    '''<summary>
    '''Load Picture object from an XML file
    '''</summary>
    '''<param name="exception">output Exception value if failed</param>
    '''<returns>true if can load successfully, or false if not</returns>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Picture, ByRef exception As System.Exception) As Boolean
        ' Both outputs are cleared before loading.
        exception = Nothing
        obj = Nothing
        Try 
            ' Missing files, read errors and XML that does not describe a Picture all end in the
            ' Catch.
            obj = Picture.LoadFromFile(fileName, encoding)
            LoadFromFile = true
        Catch ex As System.Exception
            exception = ex
            LoadFromFile = false
        End Try
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Picture, ByRef exception As System.Exception) As Boolean
        ' UTF-8 is used unless the file carries a byte order mark.
        Return Picture.LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    
    ''' <summary>
    ''' Boolean-only form.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Picture) As Boolean
        Dim exception As System.Exception = Nothing
        Return Picture.LoadFromFile(fileName, obj, exception)
    End Function
    
    ''' <summary>
    ''' Throwing form with the UTF-8 default.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As Picture
        Return Picture.LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Picture
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try 
            ' Opens an existing file read-only; the file is never created here.
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(file, encoding)
            ' Reads the entire file into one string before parsing.
            Dim xmlString As String = sr.ReadToEnd
            sr.Close
            file.Close
            ' Parsing runs after both the reader and the file are closed.
            LoadFromFile = Picture.Deserialize(xmlString)
        Finally
            If (Not (file) Is Nothing) Then
                file.Dispose
            End If
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function
End Class

''' <summary>
''' Holds key-value pairs, a list of positions, a type string, references to other elements, and
''' arrays of IPE and QC objects, all as XML content under an AnalysisTemplate_Element root. The
''' same shared serializer supports round trips through strings and files: Serialize and SaveToFile
''' write, while Deserialize and LoadFromFile read. Each Boolean overload wraps a throwing one,
''' returns False on failure and leaves obj as Nothing.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class AnalysisTemplate_Element
    Inherits IppDMSentity
    
    ''' <summary>
    ''' Serialized inside a single KeyValuePairs wrapper element, unlike the other arrays of this
    ''' class, which are written as bare repeated elements.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private keyValuePairsField() As KeyValuePair
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private positionField() As Vector3D
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private typeField As String
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private analysisTemplate_Element_refField() As ID4Referencing
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private iPEField() As IPE
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private qcField() As QC
    
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' IsNullable False means Nothing entries inside the array are left out, rather than written as
    ''' nil elements.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)>  _
    Public Property KeyValuePairs() As KeyValuePair()
        Get
            Return Me.keyValuePairsField
        End Get
        Set
            Me.keyValuePairsField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Each vector becomes its own Position element directly under the root, in array order. Two
    ''' points give two sibling Position elements.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Position")>  _
    Public Property Position() As Vector3D()
        Get
            Return Me.positionField
        End Get
        Set
            Me.positionField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Type is a reserved word in Visual Basic, so the property name is escaped with brackets. The
    ''' XML element is still named Type, and a Nothing value omits it.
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
    ''' References are written as repeated AnalysisTemplate_Element_ref elements without a wrapper.
    ''' Nothing writes none.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("AnalysisTemplate_Element_ref")>  _
    Public Property AnalysisTemplate_Element_ref() As ID4Referencing()
        Get
            Return Me.analysisTemplate_Element_refField
        End Get
        Set
            Me.analysisTemplate_Element_refField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Each entry becomes an IPE element directly under the root.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("IPE")>  _
    Public Property IPE() As IPE()
        Get
            Return Me.iPEField
        End Get
        Set
            Me.iPEField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Each entry becomes a QC element directly under the root.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("QC")>  _
    Public Property QC() As QC()
        Get
            Return Me.qcField
        End Get
        Set
            Me.qcField = value
        End Set
    End Property
    
    '''<summary>
    '''Gives the serializer for reading and writing this object.
    '''</summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            ' The serializer is created for this type once and then shared by every instance and
            ' every call.
            If (AnalysisTemplate_Element.sSerializer Is Nothing) Then
                AnalysisTemplate_Element.sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(AnalysisTemplate_Element))
            End If
            Return AnalysisTemplate_Element.sSerializer
        End Get
    End Property
    
    '''<summary>
    '''Serializes current AnalysisTemplate_Element object into an XML document
    '''</summary>
    '''<returns>string XML value</returns>
    Public Overridable Shadows Function Serialize(ByVal encoding As System.Text.Encoding) As String
        ' Writes XML into memory in the chosen encoding, then decodes it back to a string with
        ' that encoding. The reader skips the byte order mark.
        Dim streamReader As System.IO.StreamReader = Nothing
        Dim memoryStream As System.IO.MemoryStream = Nothing
        Try 
            memoryStream = New System.IO.MemoryStream
            Dim settings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings()
            settings.Encoding = encoding
            Dim xmlWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(memoryStream, settings)
            ' Serializes the whole graph, including the nested KeyValuePairs wrapper and the
            ' repeated Position, reference, IPE and QC elements.
            AnalysisTemplate_Element.Serializer.Serialize(xmlWriter, Me)
            memoryStream.Seek(0, System.IO.SeekOrigin.Begin)
            streamReader = New System.IO.StreamReader(memoryStream, encoding)
            ' The stream was rewound just before, so the reader returns the complete document.
            Serialize = streamReader.ReadToEnd
        Finally
            If (Not (streamReader) Is Nothing) Then
                streamReader.Dispose
            End If
            If (Not (memoryStream) Is Nothing) Then
                memoryStream.Dispose
            End If
        End Try
    End Function
    
    Public Overridable Shadows Function Serialize() As String
        Return Me.Serialize(System.Text.Encoding.UTF8)
    End Function
    
    '''<summary>
    '''Deserializes workflow markup into an AnalysisTemplate_Element object
    '''</summary>
    '''<param name="exception">output Exception value if deserialize failed</param>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As AnalysisTemplate_Element, ByRef exception As System.Exception) As Boolean
        ' Reset first so that False always comes with obj set to Nothing.
        exception = Nothing
        obj = Nothing
        Try 
            obj = AnalysisTemplate_Element.Deserialize(xml)
            Deserialize = true
        Catch ex As System.Exception
            exception = ex
            Deserialize = false
        End Try
    End Function
    
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As AnalysisTemplate_Element) As Boolean
        Dim exception As System.Exception = Nothing
        Return AnalysisTemplate_Element.Deserialize(xml, obj, exception)
    End Function
    
    ''' <summary>
    ''' A Nothing xml throws when the StringReader is created.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As AnalysisTemplate_Element
        Dim stringReader As System.IO.StringReader = Nothing
        Try 
            stringReader = New System.IO.StringReader(xml)
            ' The root element must match this class and its namespace, otherwise the serializer
            ' throws InvalidOperationException.
            Deserialize = CType(AnalysisTemplate_Element.Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)),AnalysisTemplate_Element)
        Finally
            If (Not (stringReader) Is Nothing) Then
                stringReader.Dispose
            End If
        End Try
    End Function
    
    '''<summary>
    '''Saves current AnalysisTemplate_Element object into a file
    '''</summary>
    '''<param name="exception">output Exception value if failed</param>
    '''<returns>true if can save successfully, or false if not</returns>
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try 
            ' Delegates the write to the two-argument Sub and catches whatever it throws.
            SaveToFile(fileName, encoding)
            SaveToFile = true
        Catch ex As System.Exception
            exception = ex
            SaveToFile = false
        End Try
    End Function
    
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return Me.SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function
    
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String)
        Me.SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim streamWriter As System.IO.StreamWriter = Nothing
        Try 
            ' Building the XML string first means a serialization error leaves any existing file
            ' unchanged.
            Dim xmlString As String = Serialize(encoding)
            ' Append False overwrites any existing file. The bytes are in the given encoding,
            ' with its byte order mark if it has one.
            streamWriter = New System.IO.StreamWriter(fileName, false, encoding)
            ' Adds a newline after the XML and writes in the given encoding.
            streamWriter.WriteLine(xmlString)
            streamWriter.Close
        Finally
            If (Not (streamWriter) Is Nothing) Then
                streamWriter.Dispose
            End If
        End Try
    End Sub
    
    '''<summary>
    '''Load AnalysisTemplate_Element object from an XML file
    '''</summary>
    '''<param name="exception">output Exception value if failed</param>
    '''<returns>true if can load successfully, or false if not</returns>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As AnalysisTemplate_Element, ByRef exception As System.Exception) As Boolean
        ' Both outputs are cleared, so failure is signalled by False, obj as Nothing and a set
        ' exception.
        exception = Nothing
        obj = Nothing
        Try 
            obj = AnalysisTemplate_Element.LoadFromFile(fileName, encoding)
            LoadFromFile = true
        Catch ex As System.Exception
            exception = ex
            LoadFromFile = false
        End Try
    End Function
    
    ''' <summary>
    ''' UTF-8 default; a byte order mark in the file overrides it.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As AnalysisTemplate_Element, ByRef exception As System.Exception) As Boolean
        Return AnalysisTemplate_Element.LoadFromFile(fileName, System.Text.Encoding.UTF8,  _
                obj, exception)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As AnalysisTemplate_Element) As Boolean
        Dim exception As System.Exception = Nothing
        Return AnalysisTemplate_Element.LoadFromFile(fileName, obj, exception)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String) As AnalysisTemplate_Element
        Return AnalysisTemplate_Element.LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As AnalysisTemplate_Element
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try 
            ' The file must exist and is opened read-only.
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(file, encoding)
            Dim xmlString As String = sr.ReadToEnd
            sr.Close
            file.Close
            ' The file is already closed when parsing runs, so deserialization errors do not leave
            ' it open.
            LoadFromFile = AnalysisTemplate_Element.Deserialize(xmlString)
        Finally
            If (Not (file) Is Nothing) Then
                file.Dispose
            End If
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function
End Class
