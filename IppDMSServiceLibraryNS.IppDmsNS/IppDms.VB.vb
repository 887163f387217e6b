' Lets XML documents and files be read into and written from a set of tolerance classes
' (circularity, discrete, enumeration, boolean and axis-with-reference), using the .NET
' XmlSerializer. Each class keeps its own cached serializer, built on first use for that exact
' type and reused by every later call. Control always ends in one of three paths: Serialize writes
' through an XmlWriter into memory and decodes the bytes back to a string; Deserialize parses a
' string; LoadFromFile reads a whole file and then calls Deserialize. The overloads that take a
' ByRef exception turn any thrown error into a False result. The overloads without an encoding
' fall back to UTF-8.
Option Strict On
Option Explicit On


''' <summary>
''' A serializable tolerance class with no fields or properties of its own, so its XML holds only
''' what the serializer finds on Tol_Form and its bases. The XmlRoot attribute makes it usable as a
''' document root, with the class name as the root element name in the shared namespace.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Tol_Circularity
    Inherits Tol_Form

    ''' <summary>
    ''' Cache for the serializer built for this exact type. Each class in this file declares its own
    ''' field, so a Tol_Discrete call never reuses the Tol_Circularity instance and the root element
    ''' names stay distinct.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    Public Sub New()
        MyBase.New
    End Sub

    ''' <summary>
    ''' Creates the serializer on the first access and returns that same object afterwards, so the
    ''' costly reflection over the type is paid only once per class.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Tol_Circularity))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Shadows hides the base method of the same name: a Tol_Circularity held in a variable typed
    ''' as its base calls the base version and that type's serializer instead. Errors from the
    ''' serializer are not caught here; they pass to the caller once both streams are disposed.
    ''' </summary>
    Public Overridable Shadows Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim sr As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Try
            ms = New System.IO.MemoryStream
            Dim settings As New System.Xml.XmlWriterSettings
            settings.Encoding = encoding
            ' The writer encodes characters into the memory stream with the given encoding, and
            ' the XML declaration it writes names that same encoding.
            Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, settings)
            Serializer.Serialize(writer, Me)
            ' Serialization leaves the stream position at the end; without rewinding, ReadToEnd
            ' would start there and return an empty string.
            ms.Seek((0), System.IO.SeekOrigin.Begin)
            ' The reader decodes with the chosen encoding unless a byte order mark at the start of
            ' the stream names another encoding.
            sr = New System.IO.StreamReader(ms, encoding)
            Serialize = sr.ReadToEnd
        Finally
            ' The reader is disposed before the memory stream it wraps; both checks allow for a
            ' failure before either object was created.
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
            If (Not (ms) Is Nothing) Then
                ms.Dispose
            End If
        End Try
    End Function

    ''' <summary>
    ''' Example: obj.Serialize() gives the same text as obj.Serialize(System.Text.Encoding.UTF8).
    ''' </summary>
    Public Overridable Shadows Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Both ByRef outputs are cleared before any parsing, so on failure obj is Nothing and
    ''' exception holds the error, and on success exception is Nothing. Every exception type is
    ''' caught, so this overload never throws for bad XML.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Tol_Circularity, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Tol_Circularity.Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The caller gets only True or False; the exception value stays local and is discarded.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Tol_Circularity) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Unlike the ByRef overloads, this one lets parse errors propagate. A null xml makes the
    ''' StringReader constructor throw, and XML whose root does not match this type makes the
    ''' serializer throw.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As Tol_Circularity
        Dim sr As System.IO.StringReader = Nothing
        Try
            sr = New System.IO.StringReader(xml)
            ' The cast cannot fail once parsing succeeds, because the serializer for this type
            ' only returns Tol_Circularity instances.
            Deserialize = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)),Tol_Circularity)
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function

    ''' <summary>
    ''' Wraps the throwing SaveToFile overload: any failure, such as a missing folder or denied
    ''' access, comes back as False with the error in exception.
    ''' </summary>
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same as the overload above, with UTF-8 chosen as the encoding.
    ''' </summary>
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    ''' <summary>
    ''' Throws on failure, like the two-argument Sub it calls with UTF-8.
    ''' </summary>
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' The XML is built in full before the file is opened, so a serialization error leaves any file
    ''' already at that path untouched.
    ''' </summary>
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As System.IO.StreamWriter = Nothing
        Try
            Dim xml As String = Serialize(encoding)
            ' The False argument means an existing file is overwritten, not appended to. The
            ' writer encodes with the same encoding the XML declaration names, so the file and its
            ' declaration agree.
            sw = New System.IO.StreamWriter(fileName, False, encoding)
            ' WriteLine adds a line break after the XML text, so the saved file ends with a
            ' newline.
            sw.WriteLine(xml)
            ' Close flushes the text to disk on success; the Dispose in the Finally block then
            ' does nothing more, but still releases the file if writing threw first.
            sw.Close
        Finally
            If (Not (sw) Is Nothing) Then
                sw.Dispose
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Sets obj to Nothing before reading, so a failed load, such as a missing file or malformed
    ''' XML, never leaves a stale object from an earlier call.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Tol_Circularity, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Tol_Circularity.LoadFromFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Chooses UTF-8 and keeps the ByRef result and exception outputs.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Tol_Circularity, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    ''' <summary>
    ''' Reports only success or failure; the error details are dropped.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Tol_Circularity) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    ''' <summary>
    ''' Throws on any read or parse error, reading with UTF-8.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As Tol_Circularity
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Reads the whole file into memory first and parses only after both streams are closed, so the
    ''' file is no longer held open while the XML is parsed.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Tol_Circularity
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            ' FileMode.Open requires the file to exist; a missing path throws here before any
            ' reading.
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            ' A byte order mark at the start of the file takes precedence over the encoding passed
            ' in, so a UTF-16 file with a mark still reads correctly when UTF-8 is requested.
            sr = New System.IO.StreamReader(file, encoding)
            Dim xml As String = sr.ReadToEnd
            sr.Close
            file.Close
            ' Parsing goes through the same Deserialize used for strings, so file and string input
            ' accept exactly the same XML.
            LoadFromFile = Tol_Circularity.Deserialize(xml)
        Finally
            ' On success both streams are already closed and these calls do nothing more; they
            ' matter when reading throws midway.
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
''' Base for discrete tolerances with no members of its own. The XmlInclude attributes tell its
''' serializer about Tol_Enumeration and Tol_Boolean, so those subtypes can be written and read
''' through a Tol_Discrete serializer by means of an xsi:type attribute.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_Enumeration)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_Boolean)),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Tol_Discrete
    Inherits Tolerance

    ''' <summary>
    ''' Holds the serializer for Tol_Discrete alone; because of the included subtypes, it also
    ''' handles instances of those two classes.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    Public Sub New()
        MyBase.New
    End Sub

    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                ' Built for Tol_Discrete, so a document read through this class must have a
                ' Tol_Discrete root element, possibly carrying xsi:type.
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Tol_Discrete))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' When a Tol_Boolean is referenced as Tol_Discrete, this version runs instead of the subclass
    ''' one, because the methods shadow rather than override; the result then has a Tol_Discrete
    ''' root with xsi:type naming the actual class.
    ''' </summary>
    Public Overridable Shadows Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim sr As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Try
            ms = New System.IO.MemoryStream
            Dim settings As New System.Xml.XmlWriterSettings
            settings.Encoding = encoding
            Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, settings)
            ' Me may be a subclass instance; the XmlInclude list is what lets this serializer
            ' accept one.
            Serializer.Serialize(writer, Me)
            ms.Seek((0), System.IO.SeekOrigin.Begin)
            sr = New System.IO.StreamReader(ms, encoding)
            Serialize = sr.ReadToEnd
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
            If (Not (ms) Is Nothing) Then
                ms.Dispose
            End If
        End Try
    End Function

    Public Overridable Shadows Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Any exception from parsing or from the cast becomes a False return with the error stored in
    ''' exception.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Tol_Discrete, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Tol_Discrete.Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Tol_Discrete) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' The result may be a subclass. Example: a Tol_Discrete root element with xsi:type naming
    ''' Tol_Boolean yields a Tol_Boolean object, and the cast to Tol_Discrete still succeeds.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As Tol_Discrete
        Dim sr As System.IO.StringReader = Nothing
        Try
            sr = New System.IO.StringReader(xml)
            Deserialize = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)),Tol_Discrete)
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function

    ''' <summary>
    ''' Fails softly: the error goes into exception and the method returns False.
    ''' </summary>
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Serialize here binds to this class's shadowing version, so the file's root element is
    ''' Tol_Discrete.
    ''' </summary>
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As System.IO.StreamWriter = Nothing
        Try
            ' The whole string exists before the file is created or truncated.
            Dim xml As String = Serialize(encoding)
            sw = New System.IO.StreamWriter(fileName, False, encoding)
            sw.WriteLine(xml)
            sw.Close
        Finally
            If (Not (sw) Is Nothing) Then
                sw.Dispose
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Resets obj and exception first, so the outputs always reflect this call alone.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Tol_Discrete, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Tol_Discrete.LoadFromFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Tol_Discrete, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Tol_Discrete) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As Tol_Discrete
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Reads with the given encoding unless the file starts with a byte order mark, then parses
    ''' with the Tol_Discrete serializer.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Tol_Discrete
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            ' Read-only access, so saving to the same path from another writer is not needed here.
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(file, encoding)
            Dim xml As String = sr.ReadToEnd
            sr.Close
            file.Close
            LoadFromFile = Tol_Discrete.Deserialize(xml)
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
''' Discrete tolerance with one Criterion value. Its own serializer produces a Tol_Enumeration root
''' element; the base Tol_Discrete methods produce a Tol_Discrete root with xsi:type instead.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Tol_Enumeration
    Inherits Tol_Discrete

    ''' <summary>
    ''' Backing store for Criterion. It is hidden from editor completion, and the serializer reads
    ''' and writes the public property, not this field.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private criterionField As DiscreteToleranceCriterion

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    Public Sub New()
        MyBase.New
    End Sub

    ''' <summary>
    ''' A public read/write property, so the XmlSerializer writes it as a Criterion element after
    ''' any members inherited from the base types, and sets it again on load.
    ''' </summary>
    Public Property Criterion() As DiscreteToleranceCriterion
        Get
            Return Me.criterionField
        End Get
        Set
            Me.criterionField = value
        End Set
    End Property

    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                ' A serializer separate from the Tol_Discrete one; its expected root element is
                ' Tol_Enumeration.
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Tol_Enumeration))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Shadows Tol_Discrete.Serialize; the call reached depends on the compile-time type of the
    ''' variable, not on the object.
    ''' </summary>
    Public Overridable Shadows Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim sr As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Try
            ms = New System.IO.MemoryStream
            Dim settings As New System.Xml.XmlWriterSettings
            settings.Encoding = encoding
            Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, settings)
            Serializer.Serialize(writer, Me)
            ms.Seek((0), System.IO.SeekOrigin.Begin)
            sr = New System.IO.StreamReader(ms, encoding)
            Serialize = sr.ReadToEnd
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
            If (Not (ms) Is Nothing) Then
                ms.Dispose
            End If
        End Try
    End Function

    Public Overridable Shadows Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Shadows is needed because Tol_Discrete declares Shared methods with the same name. Calling
    ''' Tol_Discrete.Deserialize instead would expect a different root element.
    ''' </summary>
    Public Shared Shadows Function Deserialize(ByVal xml As String, ByRef obj As Tol_Enumeration, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Tol_Enumeration.Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Shadows Function Deserialize(ByVal xml As String, ByRef obj As Tol_Enumeration) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Throws if the root element is not Tol_Enumeration, for example on text written by
    ''' Tol_Discrete.Serialize for the same object.
    ''' </summary>
    Public Shared Shadows Function Deserialize(ByVal xml As String) As Tol_Enumeration
        Dim sr As System.IO.StringReader = Nothing
        Try
            sr = New System.IO.StringReader(xml)
            ' Parsing and casting happen in one expression, so on failure no partly set result is
            ' returned.
            Deserialize = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)),Tol_Enumeration)
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function

    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Overwrites any existing file, and only after the whole XML string has been built.
    ''' </summary>
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As System.IO.StreamWriter = Nothing
        Try
            Dim xml As String = Serialize(encoding)
            ' The writer's encoding matches the one the XML declaration names, which keeps
            ' LoadFromFile with the same encoding consistent.
            sw = New System.IO.StreamWriter(fileName, False, encoding)
            sw.WriteLine(xml)
            sw.Close
        Finally
            If (Not (sw) Is Nothing) Then
                sw.Dispose
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Wraps the throwing load: any error gives False, obj Nothing and the exception.
    ''' </summary>
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Tol_Enumeration, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Tol_Enumeration.LoadFromFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByRef obj As Tol_Enumeration, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByRef obj As Tol_Enumeration) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Shadows Function LoadFromFile(ByVal fileName As String) As Tol_Enumeration
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' A Shared method, so it creates a new object rather than filling an existing one.
    ''' </summary>
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Tol_Enumeration
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(file, encoding)
            Dim xml As String = sr.ReadToEnd
            sr.Close
            file.Close
            ' The streams are already closed here, so the file is free again before parsing
            ' starts.
            LoadFromFile = Tol_Enumeration.Deserialize(xml)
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
''' Discrete tolerance with one Criterion of a boolean-criterion type. It pairs with its own
''' serializer, so XML must use a Tol_Boolean root to load through these methods.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Tol_Boolean
    Inherits Tol_Discrete

    ''' <summary>
    ''' Backing store for Criterion, hidden from editor completion; the XML comes from the property,
    ''' not from this field.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private criterionField As BooleanToleranceCriterion

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    Public Sub New()
        MyBase.New
    End Sub

    ''' <summary>
    ''' Serialized as a Criterion element; when the element is missing on load, the property keeps
    ''' whatever the constructor left in the field.
    ''' </summary>
    Public Property Criterion() As BooleanToleranceCriterion
        Get
            Return Me.criterionField
        End Get
        Set
            Me.criterionField = value
        End Set
    End Property

    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                ' Example: serializing a Tol_Boolean through this class gives a Tol_Boolean root
                ' element, with no xsi:type attribute.
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Tol_Boolean))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Same writing path as the other classes, but with the Tol_Boolean serializer; text produced
    ''' by Tol_Discrete.Serialize for this object cannot be read back through
    ''' Tol_Boolean.Deserialize.
    ''' </summary>
    Public Overridable Shadows Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim sr As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Try
            ms = New System.IO.MemoryStream
            Dim settings As New System.Xml.XmlWriterSettings
            settings.Encoding = encoding
            Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, settings)
            Serializer.Serialize(writer, Me)
            ms.Seek((0), System.IO.SeekOrigin.Begin)
            sr = New System.IO.StreamReader(ms, encoding)
            Serialize = sr.ReadToEnd
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
            If (Not (ms) Is Nothing) Then
                ms.Dispose
            End If
        End Try
    End Function

    Public Overridable Shadows Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Returns True only when parsing and the cast both succeed; obj and exception are never both
    ''' set.
    ''' </summary>
    Public Shared Shadows Function Deserialize(ByVal xml As String, ByRef obj As Tol_Boolean, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Tol_Boolean.Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Shadows Function Deserialize(ByVal xml As String, ByRef obj As Tol_Boolean) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Parse errors propagate to the caller; only the StringReader is disposed in Finally.
    ''' </summary>
    Public Shared Shadows Function Deserialize(ByVal xml As String) As Tol_Boolean
        Dim sr As System.IO.StringReader = Nothing
        Try
            sr = New System.IO.StringReader(xml)
            Deserialize = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)),Tol_Boolean)
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function

    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' The string is complete before the file is opened with append set to False, so a serializer
    ''' failure leaves any old file as it was.
    ''' </summary>
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As System.IO.StreamWriter = Nothing
        Try
            Dim xml As String = Serialize(encoding)
            ' Opening the file for writing can fail on a bad path or denied access; Finally still
            ' disposes whatever was created.
            sw = New System.IO.StreamWriter(fileName, False, encoding)
            sw.WriteLine(xml)
            sw.Close
        Finally
            If (Not (sw) Is Nothing) Then
                sw.Dispose
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Error details return through exception; obj is set only if the load finishes.
    ''' </summary>
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Tol_Boolean, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Tol_Boolean.LoadFromFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByRef obj As Tol_Boolean, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByRef obj As Tol_Boolean) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Shadows Function LoadFromFile(ByVal fileName As String) As Tol_Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Any file content is parsed only once the whole text has been read.
    ''' </summary>
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Tol_Boolean
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(file, encoding)
            Dim xml As String = sr.ReadToEnd
            sr.Close
            file.Close
            ' A file whose root element is Tol_Discrete, even with xsi:type naming Tol_Boolean,
            ' fails here, because this serializer expects a Tol_Boolean root.
            LoadFromFile = Tol_Boolean.Deserialize(xml)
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
''' Abstract base for axis tolerances carrying an interval criterion and a reference-system link.
''' The XmlInclude list names the types its serializer can write and read via xsi:type. Because the
''' class cannot be instantiated, loading through it needs xsi:type naming one of those types.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_AxisPos)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_AxisPos_Z)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_AxisPos_Y)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_AxisPos_X)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_AxisDistance)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_AxisDist_Z)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_AxisDist_Y)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_AxisDist_X)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_AxisDist_B)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_AxisDist_A)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_AxisAngle)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_AxisAngle_Z)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_AxisAngle_Y)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_AxisAngle_X)),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public MustInherit Class Tol_AxisWithReference
    Inherits Tolerance

    ''' <summary>
    ''' Backing store for Criterion; the serializer uses the public property.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private criterionField As IntervalToleranceCriterion

    ''' <summary>
    ''' Backing store for ReferenceSystem_ref; it holds a referencing value of type ID4Referencing,
    ''' not an embedded reference system.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private referenceSystem_refField As ID4Referencing

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    ''' <summary>
    ''' Protected, because the class is MustInherit; only derived classes call it.
    ''' </summary>
    Protected Sub New()
        MyBase.New
    End Sub

    ''' <summary>
    ''' Written to XML as a Criterion element for every derived axis tolerance.
    ''' </summary>
    Public Property Criterion() As IntervalToleranceCriterion
        Get
            Return Me.criterionField
        End Get
        Set
            Me.criterionField = value
        End Set
    End Property

    ''' <summary>
    ''' Written as a ReferenceSystem_ref element; when it is Nothing, the serializer omits the
    ''' element.
    ''' </summary>
    Public Property ReferenceSystem_ref() As ID4Referencing
        Get
            Return Me.referenceSystem_refField
        End Get
        Set
            Me.referenceSystem_refField = value
        End Set
    End Property

    ''' <summary>
    ''' The serializer is built for the abstract type, so it always writes an xsi:type attribute
    ''' naming the actual subclass.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                ' Building it reflects over every type named in XmlInclude, which makes the first
                ' call the slowest.
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Tol_AxisWithReference))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Me is always an instance of a derived class, since this type cannot be created directly.
    ''' </summary>
    Public Overridable Shadows Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim sr As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Try
            ms = New System.IO.MemoryStream
            Dim settings As New System.Xml.XmlWriterSettings
            settings.Encoding = encoding
            Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, settings)
            Serializer.Serialize(writer, Me)
            ms.Seek((0), System.IO.SeekOrigin.Begin)
            sr = New System.IO.StreamReader(ms, encoding)
            Serialize = sr.ReadToEnd
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
            If (Not (ms) Is Nothing) Then
                ms.Dispose
            End If
        End Try
    End Function

    Public Overridable Shadows Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Catches the error thrown when the XML lacks an xsi:type naming a concrete included type and
    ''' reports it through exception.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Tol_AxisWithReference, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Tol_AxisWithReference.Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Tol_AxisWithReference) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Returns the concrete subclass named by xsi:type in the XML, typed as Tol_AxisWithReference;
    ''' without xsi:type the serializer cannot create the abstract class and throws.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As Tol_AxisWithReference
        Dim sr As System.IO.StringReader = Nothing
        Try
            sr = New System.IO.StringReader(xml)
            ' The cast always holds after a successful parse, since the serializer only produces
            ' included subtypes.
            Deserialize = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)),Tol_AxisWithReference)
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function

    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Root element is Tol_AxisWithReference with xsi:type, so the file can be read back through
    ''' this class's LoadFromFile.
    ''' </summary>
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As System.IO.StreamWriter = Nothing
        Try
            Dim xml As String = Serialize(encoding)
            sw = New System.IO.StreamWriter(fileName, False, encoding)
            sw.WriteLine(xml)
            sw.Close
        Finally
            If (Not (sw) Is Nothing) Then
                sw.Dispose
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Clears obj and exception first; any failure, including a document without a usable xsi:type,
    ''' returns False.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Tol_AxisWithReference, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Tol_AxisWithReference.LoadFromFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Tol_AxisWithReference, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Tol_AxisWithReference) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As Tol_AxisWithReference
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Reads the full file with the given encoding, closes it, then parses it through the abstract
    ''' type's Deserialize.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Tol_AxisWithReference
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(file, encoding)
            Dim xml As String = sr.ReadToEnd
            sr.Close
            file.Close
            ' The returned object is the concrete subclass named in the file, not the abstract
            ' base.
            LoadFromFile = Tol_AxisWithReference.Deserialize(xml)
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
