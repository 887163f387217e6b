' Maps hole and free-form geometry elements of the inspection-plusplus XML namespace onto classes
' that XmlSerializer can read and write. Each class holds plain properties plus its own copy of a
' block of conversion helpers. Writing runs SaveToFile, then Serialize, which renders the object
' through a lazily built serializer into a memory stream and reads it back as a string, then a
' StreamWriter that replaces the file. Reading runs LoadFromFile, which reads the whole file into
' a string, then Deserialize, which parses and casts it. Boolean overloads wrap the throwing ones
' and return any exception through a ByRef argument.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Text

''' <summary>
''' Adds a length and a width to the members inherited from IPE_Hole. XmlRootAttribute sets only the
''' namespace, so the root element takes the class name. The XmlInclude attribute lets this class's
''' serializer also handle IPE_RoundedRectangularHole instances and mark them with xsi:type. A
''' rounded hole held in a variable of this type therefore still serializes with its corner radius.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_RoundedRectangularHole))>  _
Public Class IPE_RectangularHole
    Inherits IPE_Hole

    ''' <summary>
    ''' A Double starts at 0, so an unset length is written to the XML as 0 rather than left out.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private lengthField As Double

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private widthField As Double

    ''' <summary>
    ''' No range check is made: negative values, zero and NaN are stored and serialized as given.
    ''' </summary>
    Public Property Length() As Double
        Get
            Return Me.lengthField
        End Get
        Set
            Me.lengthField = value
        End Set
    End Property

    ''' <summary>
    ''' Width is set independently of Length, and nothing here keeps either one the larger.
    ''' </summary>
    Public Property Width() As Double
        Get
            Return Me.widthField
        End Get
        Set
            Me.widthField = value
        End Set
    End Property

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Created on first access and kept in sSerializer, so later calls on this class reuse one
    ''' instance instead of constructing a new one each time.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                ' The serializer is bound to this exact type, so it expects a root element named
                ' IPE_RectangularHole in the inspection-plusplus namespace. XML with another root
                ' name is rejected with an exception.
                sSerializer = New XmlSerializer(GetType(IPE_RectangularHole))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Renders the object as XML text. The given encoding also becomes the encoding named in the
    ''' XML declaration, so the string is meant to be stored with that same encoding, as SaveToFile
    ''' does.
    ''' </summary>
    Public Overridable Shadows Function Serialize(ByVal encoding As Encoding) As String
        Dim streamReader As System.IO.StreamReader = Nothing
        Dim memoryStream As System.IO.MemoryStream = Nothing
        Try
            memoryStream = New System.IO.MemoryStream
            Dim xmlWriterSettings As XmlWriterSettings = New XmlWriterSettings
            xmlWriterSettings.Encoding = encoding
            ' The writer targets a byte stream rather than a string writer, which is what lets the
            ' requested encoding take effect.
            Dim xmlWriter As XmlWriter = XmlWriter.Create(memoryStream, xmlWriterSettings)
            Serializer.Serialize(xmlWriter, Me)
            ' Writing left the position at the end of the stream. Without this rewind, ReadToEnd
            ' would return an empty string.
            memoryStream.Seek(0, System.IO.SeekOrigin.Begin)
            ' The reader uses the given encoding unless it detects a byte order mark. For
            ' example, Encoding.Unicode writes a UTF-16 mark that the reader detects, and a
            ' UTF-8 mark is removed rather than returned as text.
            streamReader = New System.IO.StreamReader(memoryStream, encoding)
            Return streamReader.ReadToEnd
        Finally
            ' Both streams are disposed whether serialization succeeded or threw; a failure still
            ' propagates to the caller.
            If (Not (streamReader) Is Nothing) Then
                streamReader.Dispose
            End If
            If (Not (memoryStream) Is Nothing) Then
                memoryStream.Dispose
            End If
        End Try
    End Function

    ''' <summary>
    ''' Same as Serialize(Encoding.UTF8), so the declaration in the result names utf-8.
    ''' </summary>
    Public Overridable Shadows Function Serialize() As String
        Return Serialize(Encoding.UTF8)
    End Function

    ''' <summary>
    ''' This form never throws. A null string, malformed XML or an unexpected root element all come
    ''' back as False, with the cause in exception and obj set to Nothing.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_RectangularHole, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        ' Cleared before the attempt, so a failed call never leaves the caller holding an object
        ' from an earlier call.
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function

    ''' <summary>
    ''' The exception is discarded here, so callers learn only whether the parse succeeded.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_RectangularHole) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' This is the throwing form that the other overloads build on. A null xml makes the
    ''' StringReader constructor throw ArgumentNullException, and XmlSerializer reports parse errors
    ''' as InvalidOperationException.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As IPE_RectangularHole
        Dim stringReader As System.IO.StringReader = Nothing
        Try
            stringReader = New System.IO.StringReader(xml)
            ' After a successful parse this serializer yields either IPE_RectangularHole or the
            ' included subclass, so the cast holds for both.
            Return CType(Serializer.Deserialize(XmlReader.Create(stringReader)),IPE_RectangularHole)
        Finally
            If (Not (stringReader) Is Nothing) Then
                stringReader.Dispose
            End If
        End Try
    End Function

    ''' <summary>
    ''' Failures in either serialization or file writing come back as False plus the exception
    ''' instead of being thrown.
    ''' </summary>
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return true
        Catch e As System.Exception
            exception = e
            Return false
        End Try
    End Function

    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' The object is serialized before the file is opened, so an exception here leaves any existing
    ''' file untouched. Once the writer opens with append set to False, an existing file is
    ''' truncated and replaced.
    ''' </summary>
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String, ByVal encoding As Encoding)
        Dim streamWriter As System.IO.StreamWriter = nothing
        Try
            Dim xmlString As String = Serialize(encoding)
            ' With Encoding.UTF8 the StreamWriter writes a byte order mark at the start of the
            ' file, which the StreamReader in LoadFromFile detects and skips.
            streamWriter = New System.IO.StreamWriter(fileName,false,encoding)
            ' WriteLine adds a line terminator, so the file ends with a newline that the
            ' serialized string itself lacks.
            streamWriter.WriteLine(xmlString)
            streamWriter.Close
        Finally
            ' Close already releases the file. This disposal covers the path where WriteLine
            ' throws, and disposing an already closed writer does nothing.
            If (Not (streamWriter) Is Nothing) Then
                streamWriter.Dispose
            End If
        End Try
    End Sub

    ''' <summary>
    ''' obj and exception are reset first, so a missing file, a read error or bad XML yields False,
    ''' Nothing and the cause.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef obj As IPE_RectangularHole, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            Return true
        Catch e As System.Exception
            exception = e
            Return false
        End Try
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_RectangularHole, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_RectangularHole) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    ''' <summary>
    ''' Assumes UTF-8, but a byte order mark in the file still overrides this choice, because
    ''' StreamReader detects marks by default.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As IPE_RectangularHole
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Reads the whole file into memory, then parses it through Deserialize, so file input and
    ''' string input share one parsing path.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding) As IPE_RectangularHole
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            ' FileMode.Open requires the file to exist and throws FileNotFoundException otherwise.
            ' FileAccess.Read opens it read-only.
            file = New System.IO.FileStream(fileName,System.IO.FileMode.Open,System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(file,encoding)
            Dim xmlString As String = sr.ReadToEnd
            ' Both streams are closed before parsing, so the file handle is released while the
            ' document is deserialized. The disposals in Finally repeat this without effect on
            ' success and cover failures during reading.
            sr.Close
            file.Close
            Return Deserialize(xmlString)
        Finally
            If (Not (file) Is Nothing) Then
                file.Dispose
            End If
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function

    ''' <summary>
    ''' Shared by all instances of this class only. Each subclass declares its own field, so the
    ''' cached serializers are never mixed between types.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer
#End Region
End Class

''' <summary>
''' Adds a corner radius to the rectangular hole. Its members are declared Shadows, not Overrides,
''' so the declared type of the reference decides which version runs. Through this type the root
''' element is IPE_RoundedRectangularHole; through IPE_RectangularHole it is the base element with
''' an xsi:type marker.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class IPE_RoundedRectangularHole
    Inherits IPE_RectangularHole

    ''' <summary>
    ''' Defaults to 0 and is written to the XML as 0 when never set. Nothing relates it to Length or
    ''' Width, so any radius, including one larger than half the width, is stored as given.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private cornerRadiusField As Double

    Public Property CornerRadius() As Double
        Get
            Return Me.cornerRadiusField
        End Get
        Set
            Me.cornerRadiusField = value
        End Set
    End Property

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' This separate cached serializer is bound to IPE_RoundedRectangularHole. It also writes the
    ''' inherited public properties, such as Length and Width.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(IPE_RoundedRectangularHole))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Follows the same steps as the base Serialize. Because it shadows rather than overrides, a
    ''' call through an IPE_RectangularHole reference runs the base version instead.
    ''' </summary>
    Public Overridable Shadows Function Serialize(ByVal encoding As Encoding) As String
        Dim streamReader As System.IO.StreamReader = Nothing
        Dim memoryStream As System.IO.MemoryStream = Nothing
        Try
            memoryStream = New System.IO.MemoryStream
            Dim xmlWriterSettings As XmlWriterSettings = New XmlWriterSettings
            xmlWriterSettings.Encoding = encoding
            Dim xmlWriter As XmlWriter = XmlWriter.Create(memoryStream, xmlWriterSettings)
            Serializer.Serialize(xmlWriter, Me)
            ' Rewinding is needed here too; without it the reader starts at the end of the written
            ' bytes and returns nothing.
            memoryStream.Seek(0, System.IO.SeekOrigin.Begin)
            streamReader = New System.IO.StreamReader(memoryStream, encoding)
            Return streamReader.ReadToEnd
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
        Return Serialize(Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Shadows hides every inherited Deserialize overload by name. A call to
    ''' IPE_RoundedRectangularHole.Deserialize therefore always parses with this class's serializer
    ''' and returns this type.
    ''' </summary>
    Public Shared Shadows Function Deserialize(ByVal xml As String, ByRef obj As IPE_RoundedRectangularHole, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function

    Public Shared Shadows Function Deserialize(ByVal xml As String, ByRef obj As IPE_RoundedRectangularHole) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Shadows Function Deserialize(ByVal xml As String) As IPE_RoundedRectangularHole
        Dim stringReader As System.IO.StringReader = Nothing
        Try
            stringReader = New System.IO.StringReader(xml)
            ' A document rooted at IPE_RectangularHole is rejected here, even when its xsi:type
            ' names this class, because this serializer expects the IPE_RoundedRectangularHole
            ' root element.
            Return CType(Serializer.Deserialize(XmlReader.Create(stringReader)),IPE_RoundedRectangularHole)
        Finally
            If (Not (stringReader) Is Nothing) Then
                stringReader.Dispose
            End If
        End Try
    End Function

    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return true
        Catch e As System.Exception
            exception = e
            Return false
        End Try
    End Function

    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Serialize here binds to this class's version, so the saved file gets the
    ''' IPE_RoundedRectangularHole root element.
    ''' </summary>
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String, ByVal encoding As Encoding)
        Dim streamWriter As System.IO.StreamWriter = nothing
        Try
            Dim xmlString As String = Serialize(encoding)
            streamWriter = New System.IO.StreamWriter(fileName,false,encoding)
            streamWriter.WriteLine(xmlString)
            streamWriter.Close
        Finally
            If (Not (streamWriter) Is Nothing) Then
                streamWriter.Dispose
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same reset-then-try pattern as the base class: any failure yields False, obj
    ''' Nothing and the captured exception.
    ''' </summary>
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef obj As IPE_RoundedRectangularHole, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            Return true
        Catch e As System.Exception
            exception = e
            Return false
        End Try
    End Function

    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_RoundedRectangularHole, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_RoundedRectangularHole) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Shadows Function LoadFromFile(ByVal fileName As String) As IPE_RoundedRectangularHole
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' The file is read the same way as in the base LoadFromFile, but the parse goes through this
    ''' class's Deserialize because the call binds to the shadowing member.
    ''' </summary>
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding) As IPE_RoundedRectangularHole
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            file = New System.IO.FileStream(fileName,System.IO.FileMode.Open,System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(file,encoding)
            Dim xmlString As String = sr.ReadToEnd
            sr.Close
            file.Close
            Return Deserialize(xmlString)
        Finally
            If (Not (file) Is Nothing) Then
                file.Dispose
            End If
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function

    ''' <summary>
    ''' Kept apart from the base class's sSerializer, so each type builds and keeps its own
    ''' serializer.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer
#End Region
End Class

''' <summary>
''' An oblong hole with its own Length and Width, derived directly from IPE_Hole rather than from
''' IPE_RectangularHole. The two classes share property names but no fields, and neither serializer
''' registers the other type.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class IPE_OblongHole
    Inherits IPE_Hole

    ''' <summary>
    ''' An unvalidated Double that defaults to 0 and is written as an element even when never set.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private lengthField As Double

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private widthField As Double

    Public Property Length() As Double
        Get
            Return Me.lengthField
        End Get
        Set
            Me.lengthField = value
        End Set
    End Property

    ''' <summary>
    ''' Independent of Length; nothing here keeps the two in any order.
    ''' </summary>
    Public Property Width() As Double
        Get
            Return Me.widthField
        End Get
        Set
            Me.widthField = value
        End Set
    End Property

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' No XmlInclude attribute is on this class, so this serializer is not told of any subclass.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(IPE_OblongHole))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Produces a document rooted at IPE_OblongHole in the inspection-plusplus namespace, encoded
    ''' as requested.
    ''' </summary>
    Public Overridable Shadows Function Serialize(ByVal encoding As Encoding) As String
        Dim streamReader As System.IO.StreamReader = Nothing
        Dim memoryStream As System.IO.MemoryStream = Nothing
        Try
            memoryStream = New System.IO.MemoryStream
            Dim xmlWriterSettings As XmlWriterSettings = New XmlWriterSettings
            xmlWriterSettings.Encoding = encoding
            Dim xmlWriter As XmlWriter = XmlWriter.Create(memoryStream, xmlWriterSettings)
            Serializer.Serialize(xmlWriter, Me)
            ' Returns to the start of the written bytes so the reader below sees the whole
            ' document.
            memoryStream.Seek(0, System.IO.SeekOrigin.Begin)
            streamReader = New System.IO.StreamReader(memoryStream, encoding)
            Return streamReader.ReadToEnd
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
        Return Serialize(Encoding.UTF8)
    End Function

    ''' <summary>
    ''' On any failure obj stays Nothing and the exception is returned instead of thrown.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_OblongHole, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_OblongHole) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As IPE_OblongHole
        Dim stringReader As System.IO.StringReader = Nothing
        Try
            stringReader = New System.IO.StringReader(xml)
            ' Only a document whose root element is IPE_OblongHole in that namespace parses; any
            ' other root makes XmlSerializer throw InvalidOperationException.
            Return CType(Serializer.Deserialize(XmlReader.Create(stringReader)),IPE_OblongHole)
        Finally
            If (Not (stringReader) Is Nothing) Then
                stringReader.Dispose
            End If
        End Try
    End Function

    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return true
        Catch e As System.Exception
            exception = e
            Return false
        End Try
    End Function

    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' The object is serialized first, so a serialization error never truncates the target file.
    ''' </summary>
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String, ByVal encoding As Encoding)
        Dim streamWriter As System.IO.StreamWriter = nothing
        Try
            Dim xmlString As String = Serialize(encoding)
            streamWriter = New System.IO.StreamWriter(fileName,false,encoding)
            streamWriter.WriteLine(xmlString)
            ' Close flushes the buffered text to the file. The disposal in Finally covers failures
            ' that happen earlier.
            streamWriter.Close
        Finally
            If (Not (streamWriter) Is Nothing) Then
                streamWriter.Dispose
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Wraps the throwing LoadFromFile: False, Nothing and the exception on failure; True and the
    ''' parsed object on success.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef obj As IPE_OblongHole, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            Return true
        Catch e As System.Exception
            exception = e
            Return false
        End Try
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_OblongHole, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_OblongHole) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As IPE_OblongHole
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding) As IPE_OblongHole
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            ' Throws FileNotFoundException when the file does not exist; that exception reaches
            ' the caller unless a Boolean overload catches it.
            file = New System.IO.FileStream(fileName,System.IO.FileMode.Open,System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(file,encoding)
            Dim xmlString As String = sr.ReadToEnd
            sr.Close
            file.Close
            ' Parsing happens after both streams are closed, so only the in-memory string is
            ' needed from this point on.
            Return Deserialize(xmlString)
        Finally
            If (Not (file) Is Nothing) Then
                file.Dispose
            End If
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function

    ''' <summary>
    ''' Cache for IPE_OblongHole only, filled on the first use of Serializer.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer
#End Region
End Class

''' <summary>
''' An abstract base for free-form geometry that can refer to another object through
''' GeoObjectReference. Because the class is MustInherit, its serializer can only write or read
''' concrete instances. The XmlInclude attributes register IPE_Face and IPE_Curve for that purpose,
''' marking them with xsi:type.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Face)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Curve))>  _
Public MustInherit Class IPE_Freeform
    Inherits IPE_Geometric

    ''' <summary>
    ''' Nothing until set. XmlSerializer leaves out the element for a Nothing reference, so an unset
    ''' reference does not appear in the XML.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private geoObjectReferenceField As ID4Referencing

    Public Property GeoObjectReference() As ID4Referencing
        Get
            Return Me.geoObjectReferenceField
        End Get
        Set
            Me.geoObjectReferenceField = value
        End Set
    End Property

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Bound to the abstract type. It serializes IPE_Face and IPE_Curve instances by tagging the
    ''' element with xsi:type naming the actual class.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(IPE_Freeform))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Because the class cannot be instantiated, Me is always a subclass instance. Called through
    ''' an IPE_Freeform reference, the output is an IPE_Freeform root element whose xsi:type names
    ''' the actual class.
    ''' </summary>
    Public Overridable Shadows Function Serialize(ByVal encoding As Encoding) As String
        Dim streamReader As System.IO.StreamReader = Nothing
        Dim memoryStream As System.IO.MemoryStream = Nothing
        Try
            memoryStream = New System.IO.MemoryStream
            Dim xmlWriterSettings As XmlWriterSettings = New XmlWriterSettings
            xmlWriterSettings.Encoding = encoding
            Dim xmlWriter As XmlWriter = XmlWriter.Create(memoryStream, xmlWriterSettings)
            Serializer.Serialize(xmlWriter, Me)
            memoryStream.Seek(0, System.IO.SeekOrigin.Begin)
            streamReader = New System.IO.StreamReader(memoryStream, encoding)
            Return streamReader.ReadToEnd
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
        Return Serialize(Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Returns False with the exception when the XML cannot be turned into a concrete free-form
    ''' object.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_Freeform, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_Freeform) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' The root element needs an xsi:type attribute naming a concrete included class. Without it
    ''' XmlSerializer cannot create the abstract type and throws InvalidOperationException.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As IPE_Freeform
        Dim stringReader As System.IO.StringReader = Nothing
        Try
            stringReader = New System.IO.StringReader(xml)
            Return CType(Serializer.Deserialize(XmlReader.Create(stringReader)),IPE_Freeform)
        Finally
            If (Not (stringReader) Is Nothing) Then
                stringReader.Dispose
            End If
        End Try
    End Function

    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return true
        Catch e As System.Exception
            exception = e
            Return false
        End Try
    End Function

    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' IPE_Face shadows this method. A face saved through an IPE_Freeform reference is written in
    ''' the base form with xsi:type, while one saved through an IPE_Face reference is rooted at
    ''' IPE_Face.
    ''' </summary>
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String, ByVal encoding As Encoding)
        Dim streamWriter As System.IO.StreamWriter = nothing
        Try
            Dim xmlString As String = Serialize(encoding)
            streamWriter = New System.IO.StreamWriter(fileName,false,encoding)
            streamWriter.WriteLine(xmlString)
            streamWriter.Close
        Finally
            If (Not (streamWriter) Is Nothing) Then
                streamWriter.Dispose
            End If
        End Try
    End Sub

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef obj As IPE_Freeform, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            Return true
        Catch e As System.Exception
            exception = e
            Return false
        End Try
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_Freeform, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_Freeform) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As IPE_Freeform
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Reads the file as text and hands it to the IPE_Freeform Deserialize. The file must hold the
    ''' base root element with an xsi:type, not an IPE_Face root.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding) As IPE_Freeform
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            file = New System.IO.FileStream(fileName,System.IO.FileMode.Open,System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(file,encoding)
            Dim xmlString As String = sr.ReadToEnd
            sr.Close
            file.Close
            Return Deserialize(xmlString)
        Finally
            If (Not (file) Is Nothing) Then
                file.Dispose
            End If
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function

    ''' <summary>
    ''' Separate cache for the abstract type's serializer; IPE_Face keeps its own.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer
#End Region
End Class

''' <summary>
''' A concrete free-form face that adds no members of its own. It carries only GeoObjectReference
''' and other inherited data, and its helpers read and write documents rooted at IPE_Face.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class IPE_Face
    Inherits IPE_Freeform

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' This serializer is bound to IPE_Face itself, so unlike the IPE_Freeform one, it writes no
    ''' xsi:type for a plain face.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(IPE_Face))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Shadows the IPE_Freeform version, so this runs only when the reference is declared as
    ''' IPE_Face.
    ''' </summary>
    Public Overridable Shadows Function Serialize(ByVal encoding As Encoding) As String
        Dim streamReader As System.IO.StreamReader = Nothing
        Dim memoryStream As System.IO.MemoryStream = Nothing
        Try
            memoryStream = New System.IO.MemoryStream
            Dim xmlWriterSettings As XmlWriterSettings = New XmlWriterSettings
            xmlWriterSettings.Encoding = encoding
            Dim xmlWriter As XmlWriter = XmlWriter.Create(memoryStream, xmlWriterSettings)
            Serializer.Serialize(xmlWriter, Me)
            memoryStream.Seek(0, System.IO.SeekOrigin.Begin)
            streamReader = New System.IO.StreamReader(memoryStream, encoding)
            Return streamReader.ReadToEnd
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
        Return Serialize(Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Shadows hides the overloads of IPE_Freeform, so IPE_Face.Deserialize expects an IPE_Face
    ''' root element rather than the base element with xsi:type.
    ''' </summary>
    Public Shared Shadows Function Deserialize(ByVal xml As String, ByRef obj As IPE_Face, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function

    Public Shared Shadows Function Deserialize(ByVal xml As String, ByRef obj As IPE_Face) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Shadows Function Deserialize(ByVal xml As String) As IPE_Face
        Dim stringReader As System.IO.StringReader = Nothing
        Try
            stringReader = New System.IO.StringReader(xml)
            ' A parse failure throws from here; the Boolean overloads above turn it into False and
            ' a captured exception.
            Return CType(Serializer.Deserialize(XmlReader.Create(stringReader)),IPE_Face)
        Finally
            If (Not (stringReader) Is Nothing) Then
                stringReader.Dispose
            End If
        End Try
    End Function

    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return true
        Catch e As System.Exception
            exception = e
            Return false
        End Try
    End Function

    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Serializes before opening the file, then overwrites it with the IPE_Face document plus a
    ''' trailing newline.
    ''' </summary>
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String, ByVal encoding As Encoding)
        Dim streamWriter As System.IO.StreamWriter = nothing
        Try
            Dim xmlString As String = Serialize(encoding)
            streamWriter = New System.IO.StreamWriter(fileName,false,encoding)
            streamWriter.WriteLine(xmlString)
            streamWriter.Close
        Finally
            If (Not (streamWriter) Is Nothing) Then
                streamWriter.Dispose
            End If
        End Try
    End Sub

    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef obj As IPE_Face, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            Return true
        Catch e As System.Exception
            exception = e
            Return false
        End Try
    End Function

    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_Face, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_Face) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Shadows Function LoadFromFile(ByVal fileName As String) As IPE_Face
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Opens the file read-only, reads it fully in the given encoding, closes it and parses the
    ''' text with the IPE_Face serializer.
    ''' </summary>
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding) As IPE_Face
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            file = New System.IO.FileStream(fileName,System.IO.FileMode.Open,System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(file,encoding)
            Dim xmlString As String = sr.ReadToEnd
            sr.Close
            file.Close
            Return Deserialize(xmlString)
        Finally
            If (Not (file) Is Nothing) Then
                file.Dispose
            End If
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function

    ''' <summary>
    ''' Cache for the IPE_Face serializer, filled on first use and reused after that.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer
#End Region
End Class
