' Five XML-serializable attribute classes each pair their data with the same helpers: turn an
' instance into an XML string, parse one back, and write or read it as a file. Three classes add a
' single Value (text, double or boolean) to Generic_Attribute, and two add no members to
' Generic_Attribute_Type. Within each class, every path funnels into one worker per direction.
' SaveToFile(fileName, encoding) calls Serialize(encoding), and LoadFromFile(fileName, encoding)
' reads the whole file and passes it to Deserialize(xml). The Boolean-returning overloads report
' failure through a ByRef exception instead of throwing, the overloads without an encoding use
' UTF-8, and each class lazily builds and keeps its own shared XmlSerializer.
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

''' <summary>
''' The type and root attributes place the root element, named after the class, in a fixed XML
''' namespace. Deserialize therefore accepts only a root with that name and namespace, and any other
''' root makes XmlSerializer throw InvalidOperationException.
''' </summary>
<System.SerializableAttribute()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org")> _
<System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)> _
Public Class Textual_Attribute
    Inherits Global.IppDMSServiceLibraryNS.IppDmsNS.Generic_Attribute

    ''' <summary>
    ''' Backing store for Value. XmlSerializer ignores private fields, so this text reaches the XML
    ''' only through the public Value property, as a Value child element. A Nothing value is left
    ''' out of the output and comes back as Nothing.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private valueField As String

    ''' <summary>
    ''' A Shared field belongs to its declaring class, so each class in this file keeps a serializer
    ''' built for its own type. It stays Nothing until Serializer is first read.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

    Public Property Value() As String
        Get
            Return Me.valueField
        End Get
        Set(ByVal value As String)
            Me.valueField = value
        End Set
    End Property

    ''' <summary>
    ''' Creates the serializer on first access and hands the same instance to every later Serialize
    ''' and Deserialize call in this class, so the cost of building it is paid once.
    ''' </summary>
    Private Shared ReadOnly Property Serializer As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(Textual_Attribute))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Writes the object through an XmlWriter into an in-memory stream using the requested
    ''' encoding, then rewinds and decodes those bytes back into a String. The returned text begins
    ''' with an XML declaration naming that encoding. SaveToFile passes the same encoding both here
    ''' and to its StreamWriter, so the declaration matches the bytes on disk.
    ''' </summary>
    Public Overridable Overloads Function Serialize(ByVal encoding As Encoding) As String
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing

        Try
            ms = New MemoryStream

            ' Only the encoding is changed; the other writer settings keep their defaults, so the
            ' output is not indented and does include the declaration.
            Dim settings As XmlWriterSettings = New XmlWriterSettings()
            settings.Encoding = encoding

            Dim xw As XmlWriter = XmlWriter.Create(ms, settings)

            Serializer.Serialize(xw, Me)
            ' After writing, the stream position sits at the end; without rewinding, ReadToEnd
            ' would read no characters.
            ms.Seek(0, SeekOrigin.Begin)
            ' The reader decodes with the given encoding unless a byte order mark in ms says
            ' otherwise.
            sr = New StreamReader(ms, encoding)
            Serialize = sr.ReadToEnd
        Finally
            ' Disposing the reader also closes ms, so the second Dispose does nothing after a
            ' normal run. It still matters when an exception fires before sr exists.
            If sr IsNot Nothing Then
                sr.Dispose()
            End If
            If ms IsNot Nothing Then
                ms.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Fixes the encoding to UTF-8. Encoding.UTF8 emits a byte order mark, and the StreamReader in
    ''' the worker consumes it instead of returning it as a character.
    ''' </summary>
    Public Overridable Overloads Function Serialize() As String
        Return Serialize(Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Non-throwing form. Both ByRef arguments are cleared first: on failure obj is Nothing and
    ''' exception holds the error, and on success exception stays Nothing. A Nothing xml also ends
    ''' up here, because StringReader rejects it with ArgumentNullException inside the Try.
    ''' </summary>
    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As Textual_Attribute, ByRef exception As Exception) As Boolean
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
    ''' Same as the three-argument form but discards the exception, so the caller learns only
    ''' success or failure.
    ''' </summary>
    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As Textual_Attribute) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Throwing form that parses the whole string with the shared serializer and casts the result
    ''' to this class. Malformed XML surfaces as an InvalidOperationException from XmlSerializer.
    ''' Example: the output of Serialize with Value set to some text gives back a new instance whose
    ''' Value equals that text.
    ''' </summary>
    Public Overloads Shared Function Deserialize(ByVal xml As String) As Textual_Attribute
        Dim sr As StringReader = Nothing

        Try
            sr = New StringReader(xml)
            Deserialize = CType(Serializer.Deserialize(XmlReader.Create(sr)), Textual_Attribute)
        Finally
            If sr IsNot Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Turns any error from the throwing SaveToFile, such as a bad path or denied access, into a
    ''' False return, with the error stored in the ByRef argument.
    ''' </summary>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing

        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        Return SaveToFile(fileName, Encoding.UTF8, exception)
    End Function

    ''' <summary>
    ''' Throwing form with UTF-8; every error reaches the caller.
    ''' </summary>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Builds the whole XML in memory first, so a serialization failure throws before the file is
    ''' opened or truncated. The StreamWriter is created with append set to False, which creates the
    ''' file or replaces its contents, and WriteLine adds a line terminator after the document.
    ''' </summary>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As Encoding)
        Dim sw As StreamWriter = Nothing

        Try
            Dim xml As String = Serialize(encoding)

            sw = New StreamWriter(fileName, False, encoding)
            sw.WriteLine(xml)
            ' Close flushes the text to disk. The Dispose in Finally only matters when WriteLine
            ' throws before Close is reached.
            sw.Close()
        Finally
            If sw IsNot Nothing Then
                sw.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Non-throwing load. obj and exception are reset before the attempt, so a missing file or bad
    ''' XML leaves obj as Nothing and the cause in exception.
    ''' </summary>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef obj As Textual_Attribute, ByRef exception As Exception) As Boolean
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

    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Textual_Attribute, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, Encoding.UTF8, obj, exception)
    End Function

    ''' <summary>
    ''' Drops the error detail and reads with UTF-8.
    ''' </summary>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Textual_Attribute) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    ''' <summary>
    ''' Throwing form with UTF-8.
    ''' </summary>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String) As Textual_Attribute
        Return LoadFromFile(fileName, Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Opens an existing file read-only, reads all of it as text and hands it to Deserialize(xml);
    ''' FileMode.Open throws FileNotFoundException when the file is absent. A byte order mark at the
    ''' start of the file overrides the encoding argument, so a UTF-8 file with a mark is decoded as
    ''' UTF-8 whatever encoding is passed.
    ''' </summary>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding) As Textual_Attribute
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing

        Try
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs, encoding)

            Dim xml As String = sr.ReadToEnd()
            sr.Close()
            fs.Close()

            ' Both streams are already closed at this point, so only the in-memory string is
            ' parsed.
            Return Deserialize(xml)
        Finally
            ' Runs on every exit. Disposing a stream or reader that is already closed has no
            ' effect, so these calls are harmless after a normal return.
            If fs IsNot Nothing Then
                fs.Dispose()
            End If
            If sr IsNot Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function

End Class

''' <summary>
''' Same layout as Textual_Attribute, but Value is a Double. Double is a value type, so
''' XmlSerializer always writes the Value element, and it uses a culture-independent number format:
''' 2.5 is written as 2.5 whatever the thread's decimal separator.
''' </summary>
<System.SerializableAttribute()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org")> _
<System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)> _
Public Class Numerical_Attribute
    Inherits Global.IppDMSServiceLibraryNS.IppDmsNS.Generic_Attribute

    ''' <summary>
    ''' Holds 0 for a new instance and is serialized only through the public Value property.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private valueField As Double

    ''' <summary>
    ''' Separate from the other classes' serializers; one built for Numerical_Attribute rejects a
    ''' document whose root is Textual_Attribute.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

    Public Property Value() As Double
        Get
            Return Me.valueField
        End Get
        Set(ByVal value As Double)
            Me.valueField = value
        End Set
    End Property

    ''' <summary>
    ''' Built once, on the first read, then reused by every later call in this class.
    ''' </summary>
    Private Shared ReadOnly Property Serializer As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(Numerical_Attribute))
            End If
            Return sSerializer
        End Get

    End Property

    ''' <summary>
    ''' Encodes through an XmlWriter into memory and decodes the bytes back. With Value = 2.5 the
    ''' result holds a Numerical_Attribute root whose Value child contains 2.5.
    ''' </summary>
    Public Overridable Overloads Function Serialize(ByVal encoding As Encoding) As String
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing

        Try
            ms = New MemoryStream

            Dim settings As XmlWriterSettings = New XmlWriterSettings()
            settings.Encoding = encoding

            Dim xw As XmlWriter = XmlWriter.Create(ms, settings)

            Serializer.Serialize(xw, Me)
            ' Rewinds to the start; otherwise the reader would start at the end and read no
            ' characters.
            ms.Seek(0, SeekOrigin.Begin)
            sr = New StreamReader(ms, encoding)
            Serialize = sr.ReadToEnd
        Finally
            If sr IsNot Nothing Then
                sr.Dispose()
            End If
            If ms IsNot Nothing Then
                ms.Dispose()
            End If
        End Try
    End Function

    Public Overridable Overloads Function Serialize() As String
        Return Serialize(Encoding.UTF8)
    End Function

    ''' <summary>
    ''' On failure obj is Nothing and exception is set; the Try also catches errors that
    ''' Deserialize(xml) throws after StringReader accepts the input.
    ''' </summary>
    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As Numerical_Attribute, ByRef exception As Exception) As Boolean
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

    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As Numerical_Attribute) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Text inside Value that is not a valid xs:double, such as letters, makes the serializer throw
    ''' InvalidOperationException. An absent Value element leaves the property at 0.
    ''' </summary>
    Public Overloads Shared Function Deserialize(ByVal xml As String) As Numerical_Attribute
        Dim sr As StringReader = Nothing

        Try
            sr = New StringReader(xml)
            Deserialize = CType(Serializer.Deserialize(XmlReader.Create(sr)), Numerical_Attribute)
        Finally
            If sr IsNot Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Reports write failures through the return value instead of throwing.
    ''' </summary>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing

        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        Return SaveToFile(fileName, Encoding.UTF8, exception)
    End Function

    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Serializes before the file is touched, then overwrites or creates the file with the same
    ''' encoding.
    ''' </summary>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As Encoding)
        Dim sw As StreamWriter = Nothing

        Try
            Dim xml As String = Serialize(encoding)

            ' A False second argument replaces any existing content rather than appending.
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
    ''' Clears both ByRef arguments before delegating, so stale values from a caller are never
    ''' returned.
    ''' </summary>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef obj As Numerical_Attribute, ByRef exception As Exception) As Boolean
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

    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Numerical_Attribute, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, Encoding.UTF8, obj, exception)
    End Function

    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Numerical_Attribute) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Overloads Shared Function LoadFromFile(ByVal fileName As String) As Numerical_Attribute
        Return LoadFromFile(fileName, Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Reads the whole file, closes it, then parses. A byte order mark in the file takes precedence
    ''' over the encoding argument.
    ''' </summary>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding) As Numerical_Attribute
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing

        Try
            ' Read-only access; a missing file throws FileNotFoundException here.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs, encoding)

            Dim xml As String = sr.ReadToEnd()
            sr.Close()
            fs.Close()

            Return Deserialize(xml)
        Finally
            If fs IsNot Nothing Then
                fs.Dispose()
            End If
            If sr IsNot Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function

End Class

''' <summary>
''' Holds one Boolean Value. XmlSerializer writes it as lower-case true or false and, on reading,
''' accepts the xs:boolean forms true, false, 1 and 0; False for a new instance is still written.
''' </summary>
<System.SerializableAttribute()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org")> _
<System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)> _
Public Class Boolean_Attribute
    Inherits Global.IppDMSServiceLibraryNS.IppDmsNS.Generic_Attribute

    ''' <summary>
    ''' Backing store for Value; it reaches the XML only through the public property.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private valueField As Boolean

    ''' <summary>
    ''' Its own shared serializer, typed for Boolean_Attribute roots only.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

    Public Property Value() As Boolean
        Get
            Return Me.valueField
        End Get
        Set(ByVal value As Boolean)
            Me.valueField = value
        End Set
    End Property

    ''' <summary>
    ''' Lazily created on first access and kept for the life of the process.
    ''' </summary>
    Private Shared ReadOnly Property Serializer As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(Boolean_Attribute))
            End If
            Return sSerializer
        End Get

    End Property

    ''' <summary>
    ''' For Value = True the returned text holds a Boolean_Attribute root whose Value child contains
    ''' true, preceded by a declaration naming the chosen encoding.
    ''' </summary>
    Public Overridable Overloads Function Serialize(ByVal encoding As Encoding) As String
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing

        Try
            ms = New MemoryStream

            Dim settings As XmlWriterSettings = New XmlWriterSettings()
            settings.Encoding = encoding

            Dim xw As XmlWriter = XmlWriter.Create(ms, settings)

            Serializer.Serialize(xw, Me)
            ' Required rewind; the reader must start at the first byte.
            ms.Seek(0, SeekOrigin.Begin)
            sr = New StreamReader(ms, encoding)
            Serialize = sr.ReadToEnd
        Finally
            If sr IsNot Nothing Then
                sr.Dispose()
            End If
            If ms IsNot Nothing Then
                ms.Dispose()
            End If
        End Try
    End Function

    Public Overridable Overloads Function Serialize() As String
        Return Serialize(Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Non-throwing parse: a False return pairs with obj = Nothing and the stored error.
    ''' </summary>
    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As Boolean_Attribute, ByRef exception As Exception) As Boolean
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

    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As Boolean_Attribute) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Content such as yes inside Value is not an xs:boolean, so parsing throws
    ''' InvalidOperationException.
    ''' </summary>
    Public Overloads Shared Function Deserialize(ByVal xml As String) As Boolean_Attribute
        Dim sr As StringReader = Nothing

        Try
            sr = New StringReader(xml)
            Deserialize = CType(Serializer.Deserialize(XmlReader.Create(sr)), Boolean_Attribute)
        Finally
            If sr IsNot Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Wraps the throwing save and stores any error instead of raising it.
    ''' </summary>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing

        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        Return SaveToFile(fileName, Encoding.UTF8, exception)
    End Function

    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' The XML text is built first; only then is the file created or truncated.
    ''' </summary>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As Encoding)
        Dim sw As StreamWriter = Nothing

        Try
            Dim xml As String = Serialize(encoding)

            ' The same encoding used for the declaration is used for the file bytes.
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
    ''' Resets both ByRef values, then tries the throwing load.
    ''' </summary>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef obj As Boolean_Attribute, ByRef exception As Exception) As Boolean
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

    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Boolean_Attribute, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, Encoding.UTF8, obj, exception)
    End Function

    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Boolean_Attribute) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Overloads Shared Function LoadFromFile(ByVal fileName As String) As Boolean_Attribute
        Return LoadFromFile(fileName, Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Reads the whole file into a string and delegates parsing to Deserialize(xml).
    ''' </summary>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding) As Boolean_Attribute
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing

        Try
            ' FileMode.Open requires the file to exist.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs, encoding)

            Dim xml As String = sr.ReadToEnd()
            sr.Close()
            fs.Close()

            ' Parsing happens after both streams are closed, from the in-memory text.
            Return Deserialize(xml)
        Finally
            If fs IsNot Nothing Then
                fs.Dispose()
            End If
            If sr IsNot Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function

End Class

''' <summary>
''' Inherits from Generic_Attribute_Type and declares no data of its own. Its XML holds whatever
''' public read/write members it inherits, under a root element named Gen_Vector3D_Type.
''' </summary>
<System.SerializableAttribute()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org")> _
<System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)> _
Public Class Gen_Vector3D_Type
    Inherits Global.IppDMSServiceLibraryNS.IppDmsNS.Generic_Attribute_Type

    ''' <summary>
    ''' Separate shared serializer; documents written by the other classes here fail to parse with
    ''' it because their root names differ.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

    ''' <summary>
    ''' Built on first use and reused for every later call in this class.
    ''' </summary>
    Private Shared ReadOnly Property Serializer As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(Gen_Vector3D_Type))
            End If
            Return sSerializer
        End Get

    End Property

    ''' <summary>
    ''' Same in-memory round trip as the other classes: write bytes in the given encoding, rewind,
    ''' decode back to text.
    ''' </summary>
    Public Overridable Overloads Function Serialize(ByVal encoding As Encoding) As String
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing

        Try
            ms = New MemoryStream

            Dim settings As XmlWriterSettings = New XmlWriterSettings()
            settings.Encoding = encoding

            Dim xw As XmlWriter = XmlWriter.Create(ms, settings)

            Serializer.Serialize(xw, Me)
            ' Rewinds before reading back the bytes just written.
            ms.Seek(0, SeekOrigin.Begin)
            sr = New StreamReader(ms, encoding)
            Serialize = sr.ReadToEnd
        Finally
            If sr IsNot Nothing Then
                sr.Dispose()
            End If
            If ms IsNot Nothing Then
                ms.Dispose()
            End If
        End Try
    End Function

    Public Overridable Overloads Function Serialize() As String
        Return Serialize(Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Returns False with obj = Nothing and the error in exception when parsing fails.
    ''' </summary>
    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As Gen_Vector3D_Type, ByRef exception As Exception) As Boolean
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

    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As Gen_Vector3D_Type) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Throwing parse of the whole string; the cast to Gen_Vector3D_Type matches the serializer's
    ''' type, so a parsed root always yields this class.
    ''' </summary>
    Public Overloads Shared Function Deserialize(ByVal xml As String) As Gen_Vector3D_Type
        Dim sr As StringReader = Nothing

        Try
            sr = New StringReader(xml)
            Deserialize = CType(Serializer.Deserialize(XmlReader.Create(sr)), Gen_Vector3D_Type)
        Finally
            If sr IsNot Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Error-reporting wrapper around the throwing save.
    ''' </summary>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing

        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        Return SaveToFile(fileName, Encoding.UTF8, exception)
    End Function

    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Serializes first, so a serialization error leaves any existing file unchanged, then writes
    ''' the text with the same encoding.
    ''' </summary>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As Encoding)
        Dim sw As StreamWriter = Nothing

        Try
            Dim xml As String = Serialize(encoding)

            ' Append is False, so an existing file is overwritten.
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
    ''' Non-throwing load; both ByRef values are cleared before the attempt.
    ''' </summary>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef obj As Gen_Vector3D_Type, ByRef exception As Exception) As Boolean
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

    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Gen_Vector3D_Type, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, Encoding.UTF8, obj, exception)
    End Function

    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Gen_Vector3D_Type) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Overloads Shared Function LoadFromFile(ByVal fileName As String) As Gen_Vector3D_Type
        Return LoadFromFile(fileName, Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Reads the file fully as text, then parses it. A byte order mark in the file wins over the
    ''' encoding argument.
    ''' </summary>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding) As Gen_Vector3D_Type
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing

        Try
            ' Throws FileNotFoundException when the file is absent.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs, encoding)

            Dim xml As String = sr.ReadToEnd()
            sr.Close()
            fs.Close()

            Return Deserialize(xml)
        Finally
            If fs IsNot Nothing Then
                fs.Dispose()
            End If
            If sr IsNot Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function

End Class

''' <summary>
''' Like Gen_Vector3D_Type, it declares no members of its own and serializes only what it inherits
''' from Generic_Attribute_Type, under a root named Gen_Numerical_Type.
''' </summary>
<System.SerializableAttribute()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org")> _
<System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)> _
Public Class Gen_Numerical_Type
    Inherits Global.IppDMSServiceLibraryNS.IppDmsNS.Generic_Attribute_Type

    ''' <summary>
    ''' Shared only within Gen_Numerical_Type; every other class here has its own.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

    ''' <summary>
    ''' Creates the serializer on the first access only.
    ''' </summary>
    Private Shared ReadOnly Property Serializer As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(Gen_Numerical_Type))
            End If
            Return sSerializer
        End Get

    End Property

    ''' <summary>
    ''' Encodes into a memory stream with the requested encoding and decodes it back to a String
    ''' that starts with an XML declaration.
    ''' </summary>
    Public Overridable Overloads Function Serialize(ByVal encoding As Encoding) As String
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing

        Try
            ms = New MemoryStream

            Dim settings As XmlWriterSettings = New XmlWriterSettings()
            settings.Encoding = encoding

            Dim xw As XmlWriter = XmlWriter.Create(ms, settings)

            Serializer.Serialize(xw, Me)
            ' Without this rewind ReadToEnd would read nothing from the end of the stream.
            ms.Seek(0, SeekOrigin.Begin)
            sr = New StreamReader(ms, encoding)
            Serialize = sr.ReadToEnd
        Finally
            If sr IsNot Nothing Then
                sr.Dispose()
            End If
            If ms IsNot Nothing Then
                ms.Dispose()
            End If
        End Try
    End Function

    Public Overridable Overloads Function Serialize() As String
        Return Serialize(Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Clears obj and exception up front, so a failure never leaves a previous object in obj.
    ''' </summary>
    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As Gen_Numerical_Type, ByRef exception As Exception) As Boolean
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

    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As Gen_Numerical_Type) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' A root element other than Gen_Numerical_Type in this namespace makes the serializer throw
    ''' InvalidOperationException.
    ''' </summary>
    Public Overloads Shared Function Deserialize(ByVal xml As String) As Gen_Numerical_Type
        Dim sr As StringReader = Nothing

        Try
            sr = New StringReader(xml)
            Deserialize = CType(Serializer.Deserialize(XmlReader.Create(sr)), Gen_Numerical_Type)
        Finally
            If sr IsNot Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Converts any write error into a False return with the error stored.
    ''' </summary>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing

        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        Return SaveToFile(fileName, Encoding.UTF8, exception)
    End Function

    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' XML is produced in memory before the file is opened, so the file is only touched once
    ''' serialization has succeeded.
    ''' </summary>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As Encoding)
        Dim sw As StreamWriter = Nothing

        Try
            Dim xml As String = Serialize(encoding)

            sw = New StreamWriter(fileName, False, encoding)
            ' WriteLine writes the document followed by a line terminator.
            sw.WriteLine(xml)
            sw.Close()
        Finally
            If sw IsNot Nothing Then
                sw.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Non-throwing load over the throwing worker below.
    ''' </summary>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef obj As Gen_Numerical_Type, ByRef exception As Exception) As Boolean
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

    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Gen_Numerical_Type, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, Encoding.UTF8, obj, exception)
    End Function

    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Gen_Numerical_Type) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Overloads Shared Function LoadFromFile(ByVal fileName As String) As Gen_Numerical_Type
        Return LoadFromFile(fileName, Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Opens the file read-only, reads all text, closes both streams, then parses the string.
    ''' </summary>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding) As Gen_Numerical_Type
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing

        Try
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs, encoding)

            Dim xml As String = sr.ReadToEnd()
            sr.Close()
            fs.Close()

            ' Parsing uses the in-memory text, after the file handle has been released.
            Return Deserialize(xml)
        Finally
            ' Disposing again after Close has no effect; this matters only when reading throws
            ' before Close.
            If fs IsNot Nothing Then
                fs.Dispose()
            End If
            If sr IsNot Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function

End Class
