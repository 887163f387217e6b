' Four XML-mapped data classes share one pattern: public properties carry the data, a lazily
' created shared XmlSerializer per class maps them to elements in the inspection-plusplus
' namespace, and a common set of helpers turns an instance into a string or file and back. Each
' overload without an encoding passes UTF8 to the overload that takes one. Each Boolean overload
' wraps the throwing one and reports failure through ByRef outputs. Saving first serializes to a
' string and then writes it. Loading first reads the whole file as text and then deserializes it.
' ProductStructures nests arrays of ProductStructure, so one of its documents holds complete
' ProductStructure elements.
Option Strict Off
Option Explicit On

Imports System
Imports System.CodeDom.Compiler
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' Maps to a root element named MultiLanguageString in the given namespace, whose only content is a
''' list of DisplayID items.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class MultiLanguageString

    ''' <summary>
    ''' Hidden from editor member lists; XmlSerializer reads and writes the public DisplayID
    ''' property, not this private field.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private displayIDField As DisplayID()

    ''' <summary>
    ''' Cache for this class alone, filled by Serializer on first use and then shared by every
    ''' instance and every static helper of the class.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Because the array carries XmlElement rather than XmlArray, each item is written as its own
    ''' DisplayID element directly under the root, with no wrapping element; a Nothing array writes
    ''' no DisplayID elements at all.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("DisplayID")>  _
    Public Property DisplayID() As DisplayID()
        Get
            Return Me.displayIDField
        End Get
        Set(value As DisplayID())
            Me.displayIDField = value
        End Set
    End Property

    ''' <summary>
    ''' Building an XmlSerializer generates the mapping for this type and every type it contains,
    ''' which is costly, so the first call builds it and all later calls return the same instance.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(MultiLanguageString))
            End If
            Return sSerializer
        End Get
    End Property

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Writes the XML into an in-memory buffer using the given encoding, then decodes that buffer
    ''' back into a .NET string with the same encoding. For example, with Encoding.Unicode the
    ''' declaration names utf-16 and the buffer holds UTF-16 bytes, which the reader decodes back
    ''' into characters.
    ''' </summary>
    Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing
        Try
            ms = New MemoryStream()

            Dim writerSettings As XmlWriterSettings = New XmlWriterSettings()
            ' The encoding decides both the bytes written to the buffer and the encoding name
            ' placed in the XML declaration, so the returned text declares the encoding the caller
            ' passed.
            writerSettings.Encoding = encoding

            Dim writer As XmlWriter = XmlWriter.Create(ms, writerSettings)

            ' Serializes Me, the runtime instance; an instance of a subclass the serializer was
            ' not built for makes this call throw InvalidOperationException.
            Serializer.Serialize(writer, Me)

            ' Writing leaves the position at the end of the buffer; without rewinding, ReadToEnd
            ' would start there and return an empty string.
            ms.Seek(0, SeekOrigin.Begin)

            ' The chosen encoding is given here, and a byte order mark, when present, still
            ' takes precedence.
            sr = New StreamReader(ms, encoding)
            ' Assigning to the function name sets the return value; the Finally block still runs
            ' before control leaves.
            Serialize = sr.ReadToEnd()
        Finally
            ' Disposes the reader and then the stream, on success and on failure alike, so no
            ' buffer outlives the call.
            If sr IsNot Nothing Then

                sr.Dispose()
            End If
            If ms IsNot Nothing Then

                ms.Dispose()
            End If
        End Try
    End Function

    Public Overridable Function Serialize() As String
        ' UTF8 is the default encoding for every overload in this class that omits one.
        Serialize = Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Try-style wrapper: both ByRef outputs are cleared first, so a caller's earlier values never
    ''' survive. On failure obj stays Nothing, exception holds the error and the result is False. On
    ''' success exception is Nothing.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As MultiLanguageString, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Deserialize = True
        Catch ex As System.Exception
            exception = ex
            Deserialize = False
        End Try
    End Function

    ''' <summary>
    ''' Same as the three-argument form, but the error detail is discarded; only the Boolean tells
    ''' the caller whether parsing worked.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As MultiLanguageString) As Boolean
        Dim exception As System.Exception = Nothing
        Deserialize = Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Throwing form, which all other Deserialize overloads reach: any parse or mapping error
    ''' propagates to the caller. A root element whose name or namespace differs from
    ''' MultiLanguageString in the inspection-plusplus namespace raises InvalidOperationException.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As MultiLanguageString
        Dim sr As StringReader = Nothing

        Try
            sr = New StringReader(xml)
            ' The XmlReader reads characters from the string, so the encoding named in the XML
            ' declaration plays no part in decoding here.
            Deserialize = CType(MultiLanguageString.Serializer.Deserialize(XmlReader.Create(sr)), MultiLanguageString)
        Finally
            If sr IsNot Nothing Then

                sr.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Try-style save: any exception from serializing or writing the file is caught and returned
    ''' through exception, and the result is False.
    ''' </summary>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            SaveToFile = True
        Catch e As System.Exception
            exception = e
            SaveToFile = False
        End Try
    End Function

    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        ' Defaults to UTF8 and keeps the try-style error reporting.
        SaveToFile = SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    Public Overridable Sub SaveToFile(ByVal fileName As String)
        ' Throwing form with UTF8; errors such as a missing directory or a denied path propagate.
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Main save routine; the other SaveToFile overloads end here.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As StreamWriter = Nothing

        Try
            ' Serializing before the file is opened means a serialization failure leaves any
            ' existing file untouched rather than truncated.
            Dim xml As String = Serialize(encoding)

            ' The False argument overwrites an existing file instead of appending, and the same
            ' encoding is used for the file bytes as for the XML declaration.
            sw = New StreamWriter(fileName, False, encoding)
            ' WriteLine adds a line terminator after the closing root tag.
            sw.WriteLine(xml)
            ' Close flushes the buffered text to disk; the Dispose in Finally is then harmless and
            ' still releases the handle if writing failed.
            sw.Close()
        Finally
            If sw IsNot Nothing Then

                sw.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Try-style load: obj is Nothing and the result is False whenever opening, reading or parsing
    ''' fails, and exception carries the cause.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As MultiLanguageString, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            LoadFromFile = True
        Catch e As System.Exception
            exception = e
            LoadFromFile = False
        End Try
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As MultiLanguageString, ByRef exception As System.Exception) As Boolean
        ' UTF8 default, still reporting the error through exception.
        LoadFromFile = LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As MultiLanguageString) As Boolean
        ' Only the Boolean is reported; the exception is dropped.
        Dim exception As System.Exception = Nothing
        LoadFromFile = LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As MultiLanguageString
        ' Throwing form with UTF8.
        LoadFromFile = LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Main load routine: reads the entire file into a string, then parses that string with
    ''' Deserialize, so the file is decoded by the StreamReader alone.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As MultiLanguageString
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' FileMode.Open requires the file to exist, so a missing file throws
            ' FileNotFoundException. FileAccess.Read means a read-only file can still be loaded.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            ' The encoding is the fallback: by default the StreamReader switches to the encoding
            ' of a byte order mark when the file starts with one.
            sr = New StreamReader(fs, encoding)
            Dim xml As String = sr.ReadToEnd()
            sr.Close()

            ' Both streams are closed before parsing, so the file handle is released while the
            ' string is being deserialized.
            fs.Close()

            LoadFromFile = Deserialize(xml)
        Finally
            ' Runs when reading or parsing throws, disposing the stream and reader; disposing an
            ' already closed stream has no effect.
            If fs IsNot Nothing Then

                fs.Dispose()
            End If
            If sr IsNot Nothing Then

                sr.Dispose()
            End If
        End Try
    End Function
#End Region


End Class


''' <summary>
''' Maps to an ObjectStatus root element holding a reference ID, a free-text message and an integer
''' status code.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class ObjectStatus

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private idField As ID4Referencing

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private messageField As String

    ''' <summary>
    ''' Integer field starting at 0, so a newly built ObjectStatus serializes a Status of 0 unless
    ''' the property is set.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private statusField As Integer

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Written as an ID element whose content follows the ID4Referencing mapping; a Nothing value
    ''' omits the element.
    ''' </summary>
    Public Property ID() As ID4Referencing
        Get
            Return Me.idField
        End Get
        Set(value As ID4Referencing)
            Me.idField = value
        End Set
    End Property

    ''' <summary>
    ''' A Nothing message is left out of the output, and reading a document without a Message
    ''' element leaves the property Nothing.
    ''' </summary>
    Public Property Message() As String
        Get
            Return Me.messageField
        End Get
        Set(value As String)
            Me.messageField = value
        End Set
    End Property

    ''' <summary>
    ''' A value type, so it is always written. For example, Status = 3 with Message Nothing yields a
    ''' Status element containing 3 and no Message element. Text that is not a valid integer makes
    ''' deserialization fail.
    ''' </summary>
    Public Property Status() As Integer
        Get
            Return Me.statusField
        End Get
        Set(value As Integer)
            Me.statusField = value
        End Set
    End Property

    ''' <summary>
    ''' Separate cache from the other classes; it is built from the ObjectStatus type on first
    ''' access.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ObjectStatus))
            End If
            Return sSerializer
        End Get
    End Property

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Same buffer round trip as the other classes: the writer encodes with the given encoding, the
    ''' buffer is rewound, and the reader decodes with that encoding so the text comes back intact.
    ''' </summary>
    Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing
        Try
            ms = New MemoryStream()

            Dim writerSettings As XmlWriterSettings = New XmlWriterSettings()
            writerSettings.Encoding = encoding

            Dim writer As XmlWriter = XmlWriter.Create(ms, writerSettings)

            Serializer.Serialize(writer, Me)

            ms.Seek(0, SeekOrigin.Begin)

            ' Reading with the writer's encoding keeps non-ASCII characters in Message intact in
            ' the returned string.
            sr = New StreamReader(ms, encoding)
            Serialize = sr.ReadToEnd()
        Finally
            If sr IsNot Nothing Then

                sr.Dispose()
            End If
            If ms IsNot Nothing Then

                ms.Dispose()
            End If
        End Try
    End Function

    Public Overridable Function Serialize() As String
        ' UTF8 default for the string form.
        Serialize = Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Clears obj and exception before parsing; the Boolean result is the only value to branch on.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ObjectStatus, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Deserialize = True
        Catch ex As System.Exception
            exception = ex
            Deserialize = False
        End Try
    End Function

    ''' <summary>
    ''' Convenience form for callers that only need success or failure.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ObjectStatus) As Boolean
        Dim exception As System.Exception = Nothing
        Deserialize = Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Throws on malformed XML or on a root other than ObjectStatus in the inspection-plusplus
    ''' namespace.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As ObjectStatus
        Dim sr As StringReader = Nothing

        Try
            sr = New StringReader(xml)
            Deserialize = CType(ObjectStatus.Serializer.Deserialize(XmlReader.Create(sr)), ObjectStatus)
        Finally
            If sr IsNot Nothing Then

                sr.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Wraps the throwing save; False together with a non-Nothing exception means the file may not
    ''' have been written.
    ''' </summary>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            SaveToFile = True
        Catch e As System.Exception
            exception = e
            SaveToFile = False
        End Try
    End Function

    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        SaveToFile = SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    Public Overridable Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Serializes first, then overwrites the target file with that text followed by a line break.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As StreamWriter = Nothing

        Try
            Dim xml As String = Serialize(encoding)

            ' Creates the file when absent and replaces its content when present.
            sw = New StreamWriter(fileName, False, encoding)
            sw.WriteLine(xml)
            sw.Close()
        Finally
            If sw IsNot Nothing Then

                sw.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Wraps the throwing load; obj is assigned only when the whole read and parse succeeds.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As ObjectStatus, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            LoadFromFile = True
        Catch e As System.Exception
            exception = e
            LoadFromFile = False
        End Try
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ObjectStatus, ByRef exception As System.Exception) As Boolean
        LoadFromFile = LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ObjectStatus) As Boolean
        Dim exception As System.Exception = Nothing
        LoadFromFile = LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As ObjectStatus
        LoadFromFile = LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Reads the whole file with the given encoding, or the encoding of its byte order mark if it
    ''' has one, then parses the text.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As ObjectStatus
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' Opens read-only; FileMode.Open fails when the file does not exist.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs, encoding)
            Dim xml As String = sr.ReadToEnd()
            sr.Close()

            fs.Close()

            LoadFromFile = Deserialize(xml)
        Finally
            ' Cleanup for the failure path; on success both objects are already closed.
            If fs IsNot Nothing Then

                fs.Dispose()
            End If
            If sr IsNot Nothing Then

                sr.Dispose()
            End If
        End Try
    End Function
#End Region


End Class


''' <summary>
''' Maps to a ProductStructure root element describing one node: a father node reference, a
''' positioned part reference, any number of context references, a version string, and lists of
''' parts and comments.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class ProductStructure

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private fatherNodeIDField As ID4Referencing

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private positionedPartIDField As ID4Referencing

    ''' <summary>
    ''' One entry per PScontextID element; Nothing when none are set.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private pScontextIDField As ID4Referencing()

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private versionField As String

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private partField As Part()

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private commentField As Comment()

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Single reference element; a Nothing value omits it from the XML.
    ''' </summary>
    Public Property FatherNodeID() As ID4Referencing
        Get
            Return Me.fatherNodeIDField
        End Get
        Set(value As ID4Referencing)
            Me.fatherNodeIDField = value
        End Set
    End Property

    Public Property PositionedPartID() As ID4Referencing
        Get
            Return Me.positionedPartIDField
        End Get
        Set(value As ID4Referencing)
            Me.positionedPartIDField = value
        End Set
    End Property

    ''' <summary>
    ''' The element name must match PScontextID exactly, including case, or the entries are not read
    ''' back.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("PScontextID")> _
    Public Property PScontextID() As ID4Referencing()
        Get
            Return Me.pScontextIDField
        End Get
        Set(value As ID4Referencing())
            Me.pScontextIDField = value
        End Set
    End Property

    ''' <summary>
    ''' Plain text element; Nothing omits it.
    ''' </summary>
    Public Property Version() As String
        Get
            Return Me.versionField
        End Get
        Set(value As String)
            Me.versionField = value
        End Set
    End Property

    ''' <summary>
    ''' Each Part is written as a repeated Part element directly under ProductStructure, with no
    ''' wrapping list element.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Part")> _
    Public Property Part() As Part()
        Get
            Return Me.partField
        End Get
        Set(value As Part())
            Me.partField = value
        End Set
    End Property

    ''' <summary>
    ''' Comments follow the same flat repeated-element layout as Part.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Comment")> _
    Public Property Comment() As Comment()
        Get
            Return Me.commentField
        End Get
        Set(value As Comment())
            Me.commentField = value
        End Set
    End Property

    ''' <summary>
    ''' Built once from the ProductStructure type, including the mappings of Part, Comment and
    ''' ID4Referencing that it contains.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ProductStructure))
            End If
            Return sSerializer
        End Get
    End Property

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' In-memory serialization in the requested encoding, decoded back to a string with the same
    ''' encoding.
    ''' </summary>
    Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing
        Try
            ms = New MemoryStream()

            Dim writerSettings As XmlWriterSettings = New XmlWriterSettings()
            writerSettings.Encoding = encoding

            Dim writer As XmlWriter = XmlWriter.Create(ms, writerSettings)

            Serializer.Serialize(writer, Me)

            ' Rewinding is required before reading, otherwise the result would be empty.
            ms.Seek(0, SeekOrigin.Begin)

            sr = New StreamReader(ms, encoding)
            Serialize = sr.ReadToEnd()
        Finally
            If sr IsNot Nothing Then

                sr.Dispose()
            End If
            If ms IsNot Nothing Then

                ms.Dispose()
            End If
        End Try
    End Function

    Public Overridable Function Serialize() As String
        ' UTF8 default.
        Serialize = Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' On failure obj is Nothing and the caught exception is handed back instead of thrown.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ProductStructure, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Deserialize = True
        Catch ex As System.Exception
            exception = ex
            Deserialize = False
        End Try
    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ProductStructure) As Boolean
        Dim exception As System.Exception = Nothing
        Deserialize = Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Parses a ProductStructure document held in a string; errors propagate.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As ProductStructure
        Dim sr As StringReader = Nothing

        Try
            sr = New StringReader(xml)
            Deserialize = CType(ProductStructure.Serializer.Deserialize(XmlReader.Create(sr)), ProductStructure)
        Finally
            If sr IsNot Nothing Then

                sr.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Try-style save; every failure of the throwing save becomes a False result.
    ''' </summary>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            SaveToFile = True
        Catch e As System.Exception
            exception = e
            SaveToFile = False
        End Try
    End Function

    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        SaveToFile = SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    Public Overridable Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Produces the XML before touching the file, then overwrites the file and ends the text with a
    ''' line break.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As StreamWriter = Nothing

        Try
            Dim xml As String = Serialize(encoding)

            sw = New StreamWriter(fileName, False, encoding)
            sw.WriteLine(xml)
            sw.Close()
        Finally
            If sw IsNot Nothing Then

                sw.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Try-style load returning the parsed object through obj.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As ProductStructure, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            LoadFromFile = True
        Catch e As System.Exception
            exception = e
            LoadFromFile = False
        End Try
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ProductStructure, ByRef exception As System.Exception) As Boolean
        LoadFromFile = LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ProductStructure) As Boolean
        Dim exception As System.Exception = Nothing
        LoadFromFile = LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As ProductStructure
        LoadFromFile = LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Whole-file read, then a parse of the string; the stream handles are closed before parsing.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As ProductStructure
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' Requires an existing file and opens it for reading only.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs, encoding)
            Dim xml As String = sr.ReadToEnd()
            sr.Close()

            fs.Close()

            LoadFromFile = Deserialize(xml)
        Finally
            If fs IsNot Nothing Then

                fs.Dispose()
            End If
            If sr IsNot Nothing Then

                sr.Dispose()
            End If
        End Try
    End Function
#End Region

End Class

''' <summary>
''' Maps to a ProductStructures root element grouping a version string, any number of complete
''' ProductStructure entries and any number of comments.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class ProductStructures

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private versionField As String

    ''' <summary>
    ''' Each entry is a full ProductStructure object with its own references, parts and comments.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private productStructureField As ProductStructure()

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private commentField As Comment()

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    Public Sub New()
    End Sub

    Public Property Version() As String
        Get
            Return Me.versionField
        End Get
        Set(value As String)
            Me.versionField = value
        End Set
    End Property

    ''' <summary>
    ''' Every item is written as a ProductStructure element nested under this root, with the same
    ''' child elements that a standalone ProductStructure document has under its own root.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("ProductStructure")> _
    Public Property ProductStructure() As ProductStructure()
        Get
            Return Me.productStructureField
        End Get
        Set(value As ProductStructure())
            Me.productStructureField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("Comment")> _
    Public Property Comment() As Comment()
        Get
            Return Me.commentField
        End Get
        Set(value As Comment())
            Me.commentField = value
        End Set
    End Property

    ''' <summary>
    ''' This serializer carries its own mapping for the nested ProductStructure, Part and Comment
    ''' types; ProductStructure's cached serializer is not used here.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ProductStructures))
            End If
            Return sSerializer
        End Get
    End Property

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Serializes the whole collection, nested entries included, into a string in the given
    ''' encoding.
    ''' </summary>
    Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing
        Try
            ms = New MemoryStream()

            Dim writerSettings As XmlWriterSettings = New XmlWriterSettings()
            writerSettings.Encoding = encoding

            Dim writer As XmlWriter = XmlWriter.Create(ms, writerSettings)

            Serializer.Serialize(writer, Me)

            ' Moves back to the first byte so the reader sees everything the writer produced.
            ms.Seek(0, SeekOrigin.Begin)

            sr = New StreamReader(ms, encoding)
            Serialize = sr.ReadToEnd()
        Finally
            If sr IsNot Nothing Then

                sr.Dispose()
            End If
            If ms IsNot Nothing Then

                ms.Dispose()
            End If
        End Try
    End Function

    Public Overridable Function Serialize() As String
        ' UTF8 default.
        Serialize = Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Try-style parse of a collection document; obj is Nothing when the text is not a valid
    ''' ProductStructures document.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ProductStructures, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Deserialize = True
        Catch ex As System.Exception
            exception = ex
            Deserialize = False
        End Try
    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ProductStructures) As Boolean
        Dim exception As System.Exception = Nothing
        Deserialize = Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' The root must be ProductStructures; a document whose root is a single ProductStructure fails
    ''' here.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As ProductStructures
        Dim sr As StringReader = Nothing

        Try
            sr = New StringReader(xml)
            Deserialize = CType(ProductStructures.Serializer.Deserialize(XmlReader.Create(sr)), ProductStructures)
        Finally
            If sr IsNot Nothing Then

                sr.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Try-style save of the whole collection.
    ''' </summary>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            SaveToFile = True
        Catch e As System.Exception
            exception = e
            SaveToFile = False
        End Try
    End Function

    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        SaveToFile = SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    Public Overridable Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Serializes the full tree first, then writes it in one call, overwriting any existing file.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As StreamWriter = Nothing

        Try
            Dim xml As String = Serialize(encoding)

            sw = New StreamWriter(fileName, False, encoding)
            sw.WriteLine(xml)
            sw.Close()
        Finally
            If sw IsNot Nothing Then

                sw.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Try-style load of a collection file.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As ProductStructures, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            LoadFromFile = True
        Catch e As System.Exception
            exception = e
            LoadFromFile = False
        End Try
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ProductStructures, ByRef exception As System.Exception) As Boolean
        LoadFromFile = LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ProductStructures) As Boolean
        Dim exception As System.Exception = Nothing
        LoadFromFile = LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As ProductStructures
        LoadFromFile = LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Reads the entire file as text, then parses it; large collections are therefore held in
    ''' memory as a single string before parsing starts.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As ProductStructures
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' The file must already exist and is opened read-only.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs, encoding)
            Dim xml As String = sr.ReadToEnd()
            sr.Close()

            fs.Close()

            LoadFromFile = Deserialize(xml)
        Finally
            ' Releases the stream and reader if reading or parsing threw; on success both are
            ' already closed.
            If fs IsNot Nothing Then

                fs.Dispose()
            End If
            If sr IsNot Nothing Then

                sr.Dispose()
            End If
        End Try
    End Function
#End Region

End Class
