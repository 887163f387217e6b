''' <summary>
''' Four XML-serializable data classes each carry the same set of round-trip helpers. Serialize
''' writes the instance to an XML string through one shared XmlSerializer per class, built on first
''' use. Deserialize parses a string back into an object. SaveToFile and LoadFromFile wrap those two
''' with file I/O. In every class the simplest overloads fill in UTF-8 and forward down one chain,
''' and the Boolean-returning overloads catch any exception into a ByRef parameter instead of
''' throwing it.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Gen_Function_Type
    Inherits Generic_Attribute_Type
    
    ''' <summary>
    ''' Backing field of the Function property. EditorBrowsable Never only hides it from
    ''' IntelliSense. XmlSerializer skips it because it is private and works through the public
    ''' property instead.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private functionField As String
    
    ''' <summary>
    ''' Starts as Nothing, so code reading Gen_Numerical_Type_ref must handle Nothing as well as an
    ''' empty array.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private gen_Numerical_Type_refField() As ID4Referencing
    
    ''' <summary>
    ''' Bracketed because Function is a reserved word in Visual Basic. The brackets are not part of
    ''' the name, so the XML element is still called Function.
    ''' </summary>
    Public Property [Function]() As String
        Get
            Return Me.functionField
        End Get
        Set
            ' Stored as given with no checks, so Nothing and empty strings are both accepted. A
            ' Nothing value produces no Function element when serialized.
            Me.functionField = Value
        End Set
    End Property
    
    ''' <summary>
    ''' XmlElementAttribute writes each array item as a repeated Gen_Numerical_Type_ref element
    ''' directly under the root, with no wrapping parent, in array order.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Gen_Numerical_Type_ref")>  _
    Public Property Gen_Numerical_Type_ref() As ID4Referencing()
        Get
            Return Me.gen_Numerical_Type_refField
        End Get
        Set
            ' Keeps the caller's array reference itself, so later edits to that array show up in
            ' this object and in what it serializes.
            Me.gen_Numerical_Type_refField = Value
        End Set
    End Property
    
    ''' <summary>
    ''' Creates the serializer only on first access and caches it in sSerializer. Every instance and
    ''' every call then reuses it, so the reflection cost of building it is paid once per class.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                ' Built for Gen_Function_Type, so the root element takes the class name and the
                ' namespace from the class attributes.
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Gen_Function_Type))
            End If
            Return sSerializer
        End Get
    End Property
    
    ''' <summary>
    ''' Shared across all instances and filled only through the Serializer property. Code in the
    ''' class reads Serializer, not this field, so the lazy creation is never bypassed.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    ''' <summary>
    ''' Serializes into a MemoryStream with the requested encoding, rewinds it, and decodes the
    ''' bytes back into a String with that same encoding. The XML declaration in the result names
    ''' the encoding that was passed.
    ''' </summary>
    Public Overridable Overloads Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim reader As System.IO.StreamReader = Nothing
        Dim stream As System.IO.MemoryStream = Nothing
        Try
            stream = New System.IO.MemoryStream
            Dim settings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings
            ' This one setting governs both the bytes written and the encoding named in the XML
            ' declaration, so the two always agree.
            settings.Encoding = encoding
            Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(stream, settings)
            Serializer.Serialize(writer, Me)
            ' Needed because serializing leaves the position at the end of the stream. Without the
            ' rewind, ReadToEnd would return an empty string.
            stream.Seek(0, System.IO.SeekOrigin.Begin)
            ' Decoding with the same encoding used for writing keeps non-ASCII characters intact.
            ' A mismatch here would garble them.
            reader = New System.IO.StreamReader(stream, encoding)
            ' Assigning to the function name sets the return value. The Finally block still runs
            ' before control leaves.
            Serialize = reader.ReadToEnd
        Finally
            ' Runs on success and on failure alike. A reader or stream that was never created is
            ' still Nothing and is skipped.
            If ((Not (reader) Is Nothing) _
                        AndAlso (Not (reader) Is Nothing)) Then
                reader.Dispose
            End If
            If ((Not (stream) Is Nothing) _
                        AndAlso (Not (stream) Is Nothing)) Then
                stream.Dispose
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' Fixes the encoding to UTF-8. Because Serialize(encoding) is Overridable, a subclass override
    ''' of it also changes what this overload returns.
    ''' </summary>
    Public Overridable Overloads Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' Non-throwing parse. It clears obj and exception first, so after a failure the caller holds
    ''' Nothing plus the caught exception, and after success exception stays Nothing.
    ''' </summary>
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As Gen_Function_Type, ByRef exception As System.Exception) As Boolean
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
    ''' Same as the three-argument form but throws the exception detail away, leaving only True or
    ''' False.
    ''' </summary>
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As Gen_Function_Type) As Boolean
        Dim exception As System.Exception = Nothing
        Return Gen_Function_Type.Deserialize(xml, obj, exception)
    End Function
    
    ''' <summary>
    ''' Throwing parse that the other Deserialize overloads delegate to. The root element must match
    ''' this class's name and namespace, or the serializer throws.
    ''' </summary>
    Public Shared Overloads Function Deserialize(ByVal xml As String) As Gen_Function_Type
        Dim stream As System.IO.StringReader = Nothing
        Try
            stream = New System.IO.StringReader(xml)
            ' CType narrows the Object the serializer returns. The cast holds because the
            ' serializer was built for exactly this type.
            Deserialize = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stream)),Gen_Function_Type)
        Finally
            If ((Not (stream) Is Nothing) _
                        AndAlso (Not (stream) Is Nothing)) Then
                stream.Dispose
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' Any exception from serializing, opening or writing the file comes back in the ByRef
    ''' exception, and the method returns False rather than throwing.
    ''' </summary>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            ' Passes no exception argument, so overload resolution picks the throwing two-argument
            ' Sub and lets its exceptions reach the Catch below.
            SaveToFile(fileName, encoding)
            SaveToFile = True
        Catch ex As System.Exception
            exception = ex
            SaveToFile = False
        End Try
    End Function
    
    ''' <summary>
    ''' Defaults the encoding to UTF-8 and keeps the error-capturing behaviour of the three-argument
    ''' form.
    ''' </summary>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function
    
    ''' <summary>
    ''' Throwing save with UTF-8. Failures such as a missing directory or denied access reach the
    ''' caller as exceptions.
    ''' </summary>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    
    ''' <summary>
    ''' Serializes before opening the file, so a serialization error leaves any existing file
    ''' untouched.
    ''' </summary>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim stream As System.IO.StreamWriter = Nothing
        Try
            Dim xml As String = Serialize(encoding)
            ' The False argument turns off appending, so an existing file is overwritten from the
            ' start instead of added to.
            stream = New System.IO.StreamWriter(fileName, false, encoding)
            ' WriteLine adds a line terminator after the XML, so the file holds the Serialize
            ' string followed by one newline.
            stream.WriteLine(xml)
            ' Close flushes the buffered text to disk. The Dispose in Finally covers the path
            ' where an exception skipped this line.
            stream.Close
        Finally
            If ((Not (stream) Is Nothing) _
                        AndAlso (Not (stream) Is Nothing)) Then
                stream.Dispose
            End If
        End Try
    End Sub
    
    ''' <summary>
    ''' Non-throwing load. obj and exception start as Nothing; on any failure, such as a missing
    ''' file or invalid XML, obj stays Nothing and the result is False.
    ''' </summary>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Gen_Function_Type, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            LoadFromFile = True
        Catch ex As System.Exception
            exception = ex
            LoadFromFile = False
        End Try
    End Function
    
    ''' <summary>
    ''' Fills in UTF-8 for decoding the file and forwards to the four-argument form.
    ''' </summary>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As Gen_Function_Type, ByRef exception As System.Exception) As Boolean
        Return Gen_Function_Type.LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    
    ''' <summary>
    ''' Drops the exception detail, so the caller learns only whether the load succeeded.
    ''' </summary>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As Gen_Function_Type) As Boolean
        Dim exception As System.Exception = Nothing
        Return Gen_Function_Type.LoadFromFile(fileName, obj, exception)
    End Function
    
    ''' <summary>
    ''' Throwing load that assumes UTF-8. Any I/O or parse error from the overload it calls reaches
    ''' the caller.
    ''' </summary>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String) As Gen_Function_Type
        Return Gen_Function_Type.LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' Reads the whole file into memory and closes it before parsing. The file handle is therefore
    ''' released even when deserializing fails afterwards.
    ''' </summary>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Gen_Function_Type
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            ' FileMode.Open throws FileNotFoundException if the file is absent. Read access lets
            ' read-only files be loaded.
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            ' The given encoding decodes the bytes. StreamReader may still switch to another
            ' encoding when the file begins with a byte-order mark.
            sr = New System.IO.StreamReader(file, encoding)
            Dim xml As String = sr.ReadToEnd
            sr.Close
            file.Close
            ' Parsing goes through the string Deserialize, so file input follows the same
            ' root-element rules as string input.
            LoadFromFile = Gen_Function_Type.Deserialize(xml)
        Finally
            ' Covers exceptions thrown while opening or reading. On the success path the streams
            ' were already closed, and disposing them again has no further effect.
            If ((Not (file) Is Nothing) _
                        AndAlso (Not (file) Is Nothing)) Then
                file.Dispose
            End If
            If ((Not (sr) Is Nothing) _
                        AndAlso (Not (sr) Is Nothing)) Then
                sr.Dispose
            End If
        End Try
    End Function
End Class

''' <summary>
''' Adds a list of DisplayID values to the members inherited from Generic_Attribute_Type. It has the
''' same string and file helpers as Gen_Function_Type, bound to this class's own serializer.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Gen_Enumeration_Type
    Inherits Generic_Attribute_Type
    
    ''' <summary>
    ''' Backing array for Enum_Values. It stays Nothing until it is assigned or filled by
    ''' deserialization.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private enum_ValuesField() As DisplayID
    
    ''' <summary>
    ''' XmlArrayItemAttribute nests the values inside a single Enum_Values element, one DisplayID
    ''' child per value. IsNullable False means Nothing entries are left out instead of being
    ''' written as nil elements.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute(GetType(DisplayID), IsNullable:=false)>  _
    Public Property Enum_Values() As DisplayID()
        Get
            Return Me.enum_ValuesField
        End Get
        Set
            Me.enum_ValuesField = Value
        End Set
    End Property
    
    ''' <summary>
    ''' Separate from the other classes' serializers. It is tied to Gen_Enumeration_Type, so it
    ''' rejects XML whose root is a different class's element.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Gen_Enumeration_Type))
            End If
            Return sSerializer
        End Get
    End Property
    
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    ''' <summary>
    ''' Same in-memory round trip as in Gen_Function_Type. SaveToFile calls this overload, so an
    ''' override in a subclass also changes what gets saved.
    ''' </summary>
    Public Overridable Overloads Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim reader As System.IO.StreamReader = Nothing
        Dim stream As System.IO.MemoryStream = Nothing
        Try
            stream = New System.IO.MemoryStream
            Dim settings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings
            settings.Encoding = encoding
            Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(stream, settings)
            Serializer.Serialize(writer, Me)
            ' Without this rewind, the reader would start after the written bytes and return
            ' nothing.
            stream.Seek(0, System.IO.SeekOrigin.Begin)
            reader = New System.IO.StreamReader(stream, encoding)
            Serialize = reader.ReadToEnd
        Finally
            If ((Not (reader) Is Nothing) _
                        AndAlso (Not (reader) Is Nothing)) Then
                reader.Dispose
            End If
            If ((Not (stream) Is Nothing) _
                        AndAlso (Not (stream) Is Nothing)) Then
                stream.Dispose
            End If
        End Try
    End Function
    
    Public Overridable Overloads Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' obj is assigned only after the inner Deserialize returns, so a failure leaves it Nothing
    ''' rather than partly filled.
    ''' </summary>
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As Gen_Enumeration_Type, ByRef exception As System.Exception) As Boolean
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
    
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As Gen_Enumeration_Type) As Boolean
        Dim exception As System.Exception = Nothing
        Return Gen_Enumeration_Type.Deserialize(xml, obj, exception)
    End Function
    
    ''' <summary>
    ''' The StringReader is disposed whether parsing succeeds or throws. A Nothing xml fails before
    ''' any reader exists, so the null check skips disposal.
    ''' </summary>
    Public Shared Overloads Function Deserialize(ByVal xml As String) As Gen_Enumeration_Type
        Dim stream As System.IO.StringReader = Nothing
        Try
            stream = New System.IO.StringReader(xml)
            Deserialize = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stream)),Gen_Enumeration_Type)
        Finally
            If ((Not (stream) Is Nothing) _
                        AndAlso (Not (stream) Is Nothing)) Then
                stream.Dispose
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' Turns every save error into a False result plus the exception, and never throws.
    ''' </summary>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            SaveToFile = True
        Catch ex As System.Exception
            exception = ex
            SaveToFile = False
        End Try
    End Function
    
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function
    
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    
    ''' <summary>
    ''' Serialization runs first, so if it throws, no file is created or truncated.
    ''' </summary>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim stream As System.IO.StreamWriter = Nothing
        Try
            Dim xml As String = Serialize(encoding)
            ' Append is False, so any earlier contents of fileName are replaced.
            stream = New System.IO.StreamWriter(fileName, false, encoding)
            stream.WriteLine(xml)
            stream.Close
        Finally
            If ((Not (stream) Is Nothing) _
                        AndAlso (Not (stream) Is Nothing)) Then
                stream.Dispose
            End If
        End Try
    End Sub
    
    ''' <summary>
    ''' Resets both ByRef outputs before trying, so values left over from an earlier call never leak
    ''' into a failed result.
    ''' </summary>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Gen_Enumeration_Type, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            LoadFromFile = True
        Catch ex As System.Exception
            exception = ex
            LoadFromFile = False
        End Try
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As Gen_Enumeration_Type, ByRef exception As System.Exception) As Boolean
        Return Gen_Enumeration_Type.LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As Gen_Enumeration_Type) As Boolean
        Dim exception As System.Exception = Nothing
        Return Gen_Enumeration_Type.LoadFromFile(fileName, obj, exception)
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String) As Gen_Enumeration_Type
        Return Gen_Enumeration_Type.LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' The file is closed before Deserialize runs, so a parse error does not leave it open or
    ''' locked.
    ''' </summary>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Gen_Enumeration_Type
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(file, encoding)
            Dim xml As String = sr.ReadToEnd
            sr.Close
            file.Close
            ' Goes through the string overload, which requires the root element to match
            ' Gen_Enumeration_Type.
            LoadFromFile = Gen_Enumeration_Type.Deserialize(xml)
        Finally
            If ((Not (file) Is Nothing) _
                        AndAlso (Not (file) Is Nothing)) Then
                file.Dispose
            End If
            If ((Not (sr) Is Nothing) _
                        AndAlso (Not (sr) Is Nothing)) Then
                sr.Dispose
            End If
        End Try
    End Function
End Class

''' <summary>
''' Declares no members of its own. Its XML content comes entirely from what Generic_Attribute_Type
''' exposes; this class supplies its own root element name and the same helpers.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Gen_Boolean_Type
    Inherits Generic_Attribute_Type
    
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                ' Bound to Gen_Boolean_Type, so inherited members are written under a
                ' Gen_Boolean_Type root and read back only from one.
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Gen_Boolean_Type))
            End If
            Return sSerializer
        End Get
    End Property
    
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    ''' <summary>
    ''' Even with no members of its own, the output contains every public field and property the
    ''' base class exposes to XmlSerializer.
    ''' </summary>
    Public Overridable Overloads Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim reader As System.IO.StreamReader = Nothing
        Dim stream As System.IO.MemoryStream = Nothing
        Try
            stream = New System.IO.MemoryStream
            Dim settings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings
            settings.Encoding = encoding
            Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(stream, settings)
            Serializer.Serialize(writer, Me)
            ' Rewinds before reading; otherwise the result would be empty.
            stream.Seek(0, System.IO.SeekOrigin.Begin)
            reader = New System.IO.StreamReader(stream, encoding)
            Serialize = reader.ReadToEnd
        Finally
            If ((Not (reader) Is Nothing) _
                        AndAlso (Not (reader) Is Nothing)) Then
                reader.Dispose
            End If
            If ((Not (stream) Is Nothing) _
                        AndAlso (Not (stream) Is Nothing)) Then
                stream.Dispose
            End If
        End Try
    End Function
    
    Public Overridable Overloads Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' Non-throwing wrapper. It returns True only when the throwing overload completes, and leaves
    ''' obj Nothing otherwise.
    ''' </summary>
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As Gen_Boolean_Type, ByRef exception As System.Exception) As Boolean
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
    
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As Gen_Boolean_Type) As Boolean
        Dim exception As System.Exception = Nothing
        Return Gen_Boolean_Type.Deserialize(xml, obj, exception)
    End Function
    
    ''' <summary>
    ''' Fails with an exception if the root element is another class's name, even though the content
    ''' would fit the base type.
    ''' </summary>
    Public Shared Overloads Function Deserialize(ByVal xml As String) As Gen_Boolean_Type
        Dim stream As System.IO.StringReader = Nothing
        Try
            stream = New System.IO.StringReader(xml)
            Deserialize = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stream)),Gen_Boolean_Type)
        Finally
            If ((Not (stream) Is Nothing) _
                        AndAlso (Not (stream) Is Nothing)) Then
                stream.Dispose
            End If
        End Try
    End Function
    
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            ' Delegates to the throwing Sub and converts anything it raises into a False result.
            SaveToFile(fileName, encoding)
            SaveToFile = True
        Catch ex As System.Exception
            exception = ex
            SaveToFile = False
        End Try
    End Function
    
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function
    
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    
    ''' <summary>
    ''' Serializes before touching the file, then overwrites it with the XML and a trailing newline.
    ''' </summary>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim stream As System.IO.StreamWriter = Nothing
        Try
            Dim xml As String = Serialize(encoding)
            stream = New System.IO.StreamWriter(fileName, false, encoding)
            stream.WriteLine(xml)
            stream.Close
        Finally
            If ((Not (stream) Is Nothing) _
                        AndAlso (Not (stream) Is Nothing)) Then
                stream.Dispose
            End If
        End Try
    End Sub
    
    ''' <summary>
    ''' Reports missing files, access errors and bad XML through the ByRef exception rather than
    ''' throwing them.
    ''' </summary>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Gen_Boolean_Type, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            LoadFromFile = True
        Catch ex As System.Exception
            exception = ex
            LoadFromFile = False
        End Try
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As Gen_Boolean_Type, ByRef exception As System.Exception) As Boolean
        Return Gen_Boolean_Type.LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As Gen_Boolean_Type) As Boolean
        Dim exception As System.Exception = Nothing
        Return Gen_Boolean_Type.LoadFromFile(fileName, obj, exception)
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String) As Gen_Boolean_Type
        Return Gen_Boolean_Type.LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' Loads the file into a string, closes it, then parses. Only the parse step can fail after the
    ''' file is released.
    ''' </summary>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Gen_Boolean_Type
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            ' Opens for reading only, and throws if the file does not exist.
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(file, encoding)
            Dim xml As String = sr.ReadToEnd
            sr.Close
            file.Close
            LoadFromFile = Gen_Boolean_Type.Deserialize(xml)
        Finally
            If ((Not (file) Is Nothing) _
                        AndAlso (Not (file) Is Nothing)) Then
                file.Dispose
            End If
            If ((Not (sr) Is Nothing) _
                        AndAlso (Not (sr) Is Nothing)) Then
                sr.Dispose
            End If
        End Try
    End Function
End Class

''' <summary>
''' Extends IPE_Single with a list of Generic_Attribute entries and one Generic_IPE_Type value, plus
''' the same string and file helpers as the attribute classes.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class IPE_Generic
    Inherits IPE_Single
    
    ''' <summary>
    ''' Backing array for Generic_Attribute. It starts as Nothing until assigned or filled by
    ''' deserialization.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private generic_AttributeField() As Generic_Attribute
    
    ''' <summary>
    ''' Starts as Nothing. A Nothing value writes no Generic_IPE_Type element.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private generic_IPE_TypeField As Generic_IPE_Type
    
    ''' <summary>
    ''' Each array item becomes a Generic_Attribute element directly under the root, with no
    ''' wrapper, in array order.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Generic_Attribute")>  _
    Public Property Generic_Attribute() As Generic_Attribute()
        Get
            Return Me.generic_AttributeField
        End Get
        Set
            ' Keeps the caller's array reference, so later changes to that array also change what
            ' is serialized.
            Me.generic_AttributeField = Value
        End Set
    End Property
    
    ''' <summary>
    ''' Serialized as one child element named after the property. Its inner structure comes from the
    ''' Generic_IPE_Type class.
    ''' </summary>
    Public Property Generic_IPE_Type() As Generic_IPE_Type
        Get
            Return Me.generic_IPE_TypeField
        End Get
        Set
            Me.generic_IPE_TypeField = Value
        End Set
    End Property
    
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                ' Bound to IPE_Generic. Building it the first time also reflects over the types
                ' its members use, which makes this first access the slowest.
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(IPE_Generic))
            End If
            Return sSerializer
        End Get
    End Property
    
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    ''' <summary>
    ''' Produces the whole IPE_Generic tree, inherited IPE_Single members included, as one XML
    ''' string in the requested encoding.
    ''' </summary>
    Public Overridable Overloads Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim reader As System.IO.StreamReader = Nothing
        Dim stream As System.IO.MemoryStream = Nothing
        Try
            stream = New System.IO.MemoryStream
            Dim settings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings
            settings.Encoding = encoding
            Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(stream, settings)
            Serializer.Serialize(writer, Me)
            ' The rewind lets ReadToEnd return the written XML instead of an empty string.
            stream.Seek(0, System.IO.SeekOrigin.Begin)
            reader = New System.IO.StreamReader(stream, encoding)
            Serialize = reader.ReadToEnd
        Finally
            If ((Not (reader) Is Nothing) _
                        AndAlso (Not (reader) Is Nothing)) Then
                reader.Dispose
            End If
            If ((Not (stream) Is Nothing) _
                        AndAlso (Not (stream) Is Nothing)) Then
                stream.Dispose
            End If
        End Try
    End Function
    
    Public Overridable Overloads Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' Clears both outputs before parsing, so a failure always leaves obj Nothing alongside the
    ''' caught exception.
    ''' </summary>
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As IPE_Generic, ByRef exception As System.Exception) As Boolean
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
    
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As IPE_Generic) As Boolean
        Dim exception As System.Exception = Nothing
        Return IPE_Generic.Deserialize(xml, obj, exception)
    End Function
    
    ''' <summary>
    ''' Only XML with an IPE_Generic root in this class's namespace parses here. Other roots make
    ''' the serializer throw.
    ''' </summary>
    Public Shared Overloads Function Deserialize(ByVal xml As String) As IPE_Generic
        Dim stream As System.IO.StringReader = Nothing
        Try
            stream = New System.IO.StringReader(xml)
            Deserialize = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stream)),IPE_Generic)
        Finally
            If ((Not (stream) Is Nothing) _
                        AndAlso (Not (stream) Is Nothing)) Then
                stream.Dispose
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' Any exception from serializing or writing becomes a False result plus the exception.
    ''' </summary>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            SaveToFile = True
        Catch ex As System.Exception
            exception = ex
            SaveToFile = False
        End Try
    End Function
    
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function
    
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    
    ''' <summary>
    ''' Builds the full XML string before opening the file, so a serialization failure never
    ''' truncates an existing file.
    ''' </summary>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim stream As System.IO.StreamWriter = Nothing
        Try
            Dim xml As String = Serialize(encoding)
            ' Append is False, so any existing file is overwritten.
            stream = New System.IO.StreamWriter(fileName, false, encoding)
            stream.WriteLine(xml)
            stream.Close
        Finally
            If ((Not (stream) Is Nothing) _
                        AndAlso (Not (stream) Is Nothing)) Then
                stream.Dispose
            End If
        End Try
    End Sub
    
    ''' <summary>
    ''' On any failure, obj stays Nothing and the exception is returned through the ByRef parameter.
    ''' </summary>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As IPE_Generic, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            LoadFromFile = True
        Catch ex As System.Exception
            exception = ex
            LoadFromFile = False
        End Try
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_Generic, ByRef exception As System.Exception) As Boolean
        Return IPE_Generic.LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_Generic) As Boolean
        Dim exception As System.Exception = Nothing
        Return IPE_Generic.LoadFromFile(fileName, obj, exception)
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String) As IPE_Generic
        Return IPE_Generic.LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' Reads the entire file with the given encoding, closes it, and only then parses the text.
    ''' </summary>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As IPE_Generic
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            ' Throws FileNotFoundException when the path does not exist, before any reader is
            ' created.
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(file, encoding)
            Dim xml As String = sr.ReadToEnd
            sr.Close
            file.Close
            ' Delegates to the string parser, so file and string input follow the same
            ' root-element rules.
            LoadFromFile = IPE_Generic.Deserialize(xml)
        Finally
            ' Disposes the streams if an exception skipped the Close calls. On success these
            ' disposals follow a Close and have no further effect.
            If ((Not (file) Is Nothing) _
                        AndAlso (Not (file) Is Nothing)) Then
                file.Dispose
            End If
            If ((Not (sr) Is Nothing) _
                        AndAlso (Not (sr) Is Nothing)) Then
                sr.Dispose
            End If
        End Try
    End Function
End Class
