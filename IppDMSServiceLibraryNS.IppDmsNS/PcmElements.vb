''' <summary>
''' Maps one abstract axis-angle type, its three concrete subtypes Tol_AxisAngle_X, Tol_AxisAngle_Y
''' and Tol_AxisAngle_Z, and a ReferenceSystem type to XML, and gives each class the same helpers
''' for turning an instance into XML text, reading text back, and saving to or loading from a file.
''' Each class keeps its own serializer in a shared field and builds it on first use. Which
''' serializer runs therefore depends on which class's method is called, not on the runtime type of
''' the object. Text leaves through Serialize, which SaveToFile writes out. It comes back through
''' LoadFromFile, which reads a whole file and passes the string to Deserialize. Each throwing
''' method has Boolean wrappers that catch every exception, report it through a ByRef argument and
''' leave the output object Nothing on failure.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_AxisAngle_X)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_AxisAngle_Z)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_AxisAngle_Y)),  _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.inspection-plusplus.org", IsNullable:=false),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.inspection-plusplus.org")>  _
Public MustInherit Class Tol_AxisAngle
    Inherits Tol_AxisWithReference
    
    ''' <summary>
    ''' Shared by all instances of this class only. Each subclass declares its own field with this
    ''' name, so the four axis-angle types hold four separate serializers. It stays Nothing until
    ''' the Serializer property first runs.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    ''' <summary>
    ''' Protected because the class is MustInherit. Instances only come from the three subclasses,
    ''' or from the serializer choosing one of them while reading.
    ''' </summary>
    Protected Sub New()
        MyBase.New
    End Sub
    
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            ' The serializer is built on first use and then reused, because building an
            ' XmlSerializer for a type is costly. There is no lock here, so two threads arriving
            ' together can each build one, and the later assignment replaces the earlier one.
            If (sSerializer Is Nothing) Then
                ' Built for the abstract base type. The XmlInclude attributes on the class let it
                ' write and read the three subclasses, which it marks with an xsi:type attribute
                ' on the root element.
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Tol_AxisAngle))
            End If
            Return sSerializer
        End Get
    End Property
    
    '''<summary>
    '''  Serializes current Tol_AxisAngle object into an XML string
    '''</summary>
    '''<returns>string XML value</returns>
    Public Overridable Overloads Function Serialize(ByVal encoding As System.Text.Encoding) As String
        ' Both are declared before the Try so that the Finally block can dispose whichever of them
        ' was created before a failure.
        Dim sr As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Try 
            ' The XML goes to memory first because the writer produces bytes in the chosen
            ' encoding, while the method must return a String.
            ms = New System.IO.MemoryStream
            Dim xws As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings
            ' The encoding sets the bytes written and also the encoding name in the XML
            ' declaration. The returned string therefore names this encoding even though it is now
            ' .NET text.
            xws.Encoding = encoding
            Dim xw As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, xws)
            ' Me is written through the base-type serializer, so the root element carries this
            ' class's name plus an xsi:type naming the actual subclass.
            Serializer.Serialize(xw, Me)
            ' The writer leaves the stream position at the end of the data, and without rewinding
            ' ReadToEnd would return an empty string. For example, after 300 bytes are written the
            ' position is 300; Seek(0) moves it back so all 300 bytes are read.
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            ' Built with the same encoding the writer used, unless a byte order mark names another
            ' encoding. The mark itself is not part of the returned string.
            sr = New System.IO.StreamReader(ms, encoding)
            ' Assigning to the function name sets the return value. The Finally block still runs
            ' before the value reaches the caller.
            Serialize = sr.ReadToEnd
        Finally 
            ' The reader is disposed before the memory stream. Disposing a StreamReader also
            ' closes the stream under it, so the later Dispose on ms has no further effect.
            If (Not (sr) Is Nothing) Then
                CType(sr,System.IDisposable).Dispose
            End If
            If (Not (ms) Is Nothing) Then
                CType(ms,System.IDisposable).Dispose
            End If
        End Try
    End Function
    
    '''<summary>
    '''  Serializes current Tol_AxisAngle object into an XML string
    '''</summary>
    '''<returns>string XML value</returns>
    Public Overridable Overloads Function Serialize() As String
        ' UTF-8 is the default for every overload in this class that takes no encoding, including
        ' SaveToFile and LoadFromFile. Files written and read without naming an encoding therefore
        ' match.
        Return Me.Serialize(System.Text.Encoding.UTF8)
    End Function
    
    '''<summary>
    '''  Deserializes workflow markup into an Tol_AxisAngle object
    '''</summary>
    '''<param name="xml">string workflow markup to deserialize</param>
    '''<param name="obj">Output Tol_AxisAngle object</param>
    '''<param name="exception">output Exception value if deserialize failed</param>
    '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Tol_AxisAngle, ByRef exception As System.Exception) As Boolean
        ' Both outputs are cleared first. A caller that gets False always finds obj Nothing and
        ' exception set, and a caller that gets True finds exception Nothing.
        exception = Nothing
        obj = Nothing
        Try 
            ' Malformed XML, an unexpected root element and a null string all throw inside this
            ' call. They are caught below instead of reaching the caller.
            obj = Tol_AxisAngle.Deserialize(xml)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function
    
    ''' <summary>
    ''' Works like the three-argument form but discards the exception, so only the Boolean tells
    ''' whether obj was filled.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Tol_AxisAngle) As Boolean
        Dim exception As System.Exception = Nothing
        Return Tol_AxisAngle.Deserialize(xml, obj, exception)
    End Function
    
    ''' <summary>
    ''' Every other Deserialize overload of this class ends here. Because the type is abstract, the
    ''' root element must carry an xsi:type naming one of the three included subtypes; otherwise the
    ''' serializer cannot create an object and throws.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As Tol_AxisAngle
        Dim sr As System.IO.StringReader = Nothing
        Try 
            ' A null xml makes the StringReader constructor throw ArgumentNullException. That
            ' exception reaches the caller from this overload but is caught by the Boolean ones.
            sr = New System.IO.StringReader(xml)
            ' The object returned is the subtype named by xsi:type, cast to the base. Callers can
            ' test it with TypeOf to learn which of the three classes it is.
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)),Tol_AxisAngle)
        Finally 
            If (Not (sr) Is Nothing) Then
                CType(sr,System.IDisposable).Dispose
            End If
        End Try
    End Function
    
    '''<summary>
    '''  Serializes current Tol_AxisAngle object into file
    '''</summary>
    '''<param name="fileName">full path of outupt xml file</param>
    '''<param name="exception">output Exception value if failed</param>
    '''<returns>true if can serialize and save into file; otherwise, false</returns>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        ' Cleared first so that a True result always comes with Nothing.
        exception = Nothing
        Try 
            ' Calls the throwing Sub overload. Any failure, in serializing or in opening or
            ' writing the file, lands in the Catch.
            SaveToFile(fileName, encoding)
            Return true
        Catch e As System.Exception
            exception = e
            Return false
        End Try
    End Function
    
    ''' <summary>
    ''' Boolean form with UTF-8. It reaches the three-argument function rather than the Sub, so
    ''' failures are reported instead of thrown.
    ''' </summary>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return Me.SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function
    
    ''' <summary>
    ''' Throwing form with UTF-8. Exceptions from serialization or file access reach the caller.
    ''' </summary>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As System.IO.StreamWriter = Nothing
        Try 
            ' The XML is built in full before the file is opened. If serialization throws, an
            ' existing file at fileName is left untouched instead of being truncated.
            Dim xml As String = Serialize(encoding)
            ' False means overwrite: an existing file is truncated and a missing one is created.
            ' The writer puts the encoding's preamble at the start of the file, for example the
            ' UTF-8 byte order mark when Encoding.UTF8 is passed.
            sw = New System.IO.StreamWriter(fileName, false, encoding)
            ' WriteLine adds a line terminator, so the file ends with a newline that the string
            ' from Serialize does not have.
            sw.WriteLine(xml)
            ' Closing flushes the text to the file. The Dispose in the Finally block covers the
            ' paths where an exception skipped this line.
            sw.Close
        Finally 
            If (Not (sw) Is Nothing) Then
                CType(sw,System.IDisposable).Dispose
            End If
        End Try
    End Sub
    
    '''<summary>
    '''  Deserializes xml markup from file into an Tol_AxisAngle object
    '''</summary>
    '''<param name="fileName">string xml file to load and deserialize</param>
    '''<param name="obj">Output Tol_AxisAngle object</param>
    '''<param name="exception">output Exception value if deserialize failed</param>
    '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Tol_AxisAngle, ByRef exception As System.Exception) As Boolean
        ' Same contract as the Boolean Deserialize: whenever False comes back, obj is Nothing and
        ' exception is set.
        exception = Nothing
        obj = Nothing
        Try 
            ' Catches a missing file, a refused read, bad text and malformed XML alike.
            obj = Tol_AxisAngle.LoadFromFile(fileName, encoding)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function
    
    ''' <summary>
    ''' UTF-8 form of the Boolean load that still reports the exception.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Tol_AxisAngle, ByRef exception As System.Exception) As Boolean
        Return Tol_AxisAngle.LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    
    ''' <summary>
    ''' Discards the exception, leaving only the Boolean and obj to inspect.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Tol_AxisAngle) As Boolean
        Dim exception As System.Exception = Nothing
        Return Tol_AxisAngle.LoadFromFile(fileName, obj, exception)
    End Function
    
    ''' <summary>
    ''' Throwing form with UTF-8, the same default that SaveToFile uses when writing.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As Tol_AxisAngle
        Return Tol_AxisAngle.LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' This is the one overload that opens the file; all the other LoadFromFile overloads delegate
    ''' to it. It reads the whole file as text, closes it, then parses.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Tol_AxisAngle
        Dim fs As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try 
            ' FileMode.Open requires the file to exist and throws FileNotFoundException otherwise.
            ' FileAccess.Read lets read-only files be opened.
            fs = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            ' Decoding happens here, not in the XML parser. A byte order mark at the start of the
            ' file overrides the encoding argument; without one, the argument must match how the
            ' file was written.
            sr = New System.IO.StreamReader(fs, encoding)
            Dim xml As String = sr.ReadToEnd
            ' Both streams are closed before parsing, so the file is not held open while
            ' Deserialize works through the text.
            sr.Close
            fs.Close
            ' Goes through this class's Deserialize, so the same xsi:type rule applies to the
            ' file's content.
            Return Tol_AxisAngle.Deserialize(xml)
        Finally 
            ' Disposing again after the explicit Close calls has no further effect. These calls
            ' matter only when an exception was thrown before those lines ran.
            If (Not (fs) Is Nothing) Then
                CType(fs,System.IDisposable).Dispose
            End If
            If (Not (sr) Is Nothing) Then
                CType(sr,System.IDisposable).Dispose
            End If
        End Try
    End Function
End Class

''' <summary>
''' A concrete subtype of Tol_AxisAngle. Unlike the base, it has a public parameterless constructor,
''' which the serializer needs to create instances while reading. Its own helpers use a serializer
''' built for this exact type, so the root element is named after this class and carries no
''' xsi:type.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.inspection-plusplus.org", IsNullable:=false),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.inspection-plusplus.org")>  _
Public Class Tol_AxisAngle_Z
    Inherits Tol_AxisAngle
    
    ''' <summary>
    ''' A separate field from the base class's sSerializer. Its name hides the base field inside
    ''' this class.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    ''' <summary>
    ''' Public and parameterless so that both callers and the XML serializer can create instances.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            ' Built lazily on first use, with the same unlocked check as in the base class.
            If (sSerializer Is Nothing) Then
                ' Built for this exact type. Deserialize here therefore expects a root element
                ' named Tol_AxisAngle_Z and rejects a document whose root uses the base class's
                ' element name.
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Tol_AxisAngle_Z))
            End If
            Return sSerializer
        End Get
    End Property
    
    '''<summary>
    '''  Serializes current Tol_AxisAngle_Z object into an XML string
    '''</summary>
    '''<returns>string XML value</returns>
    Public Overridable Overloads Function Serialize(ByVal encoding As System.Text.Encoding) As String
        ' These methods have the same signatures as the base class's methods, so they hide them
        ' rather than override them. A Tol_AxisAngle_Z held in a variable typed as the base still
        ' runs the base Serialize and the base serializer, and produces different XML.
        Dim sr As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Try 
            ms = New System.IO.MemoryStream
            Dim xws As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings
            xws.Encoding = encoding
            Dim xw As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, xws)
            ' Writes Me with this class's serializer, so the root element is this class's own,
            ' without an xsi:type.
            Serializer.Serialize(xw, Me)
            ' Rewinds to the first byte; otherwise the reader would start at the end and return
            ' nothing.
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            sr = New System.IO.StreamReader(ms, encoding)
            ' The encoding given to the reader matches the writer's, and the byte order mark, if
            ' written, is left out of the result.
            Serialize = sr.ReadToEnd
        Finally 
            ' The reader goes first; its disposal closes the memory stream as well.
            If (Not (sr) Is Nothing) Then
                CType(sr,System.IDisposable).Dispose
            End If
            If (Not (ms) Is Nothing) Then
                CType(ms,System.IDisposable).Dispose
            End If
        End Try
    End Function
    
    '''<summary>
    '''  Serializes current Tol_AxisAngle_Z object into an XML string
    '''</summary>
    '''<returns>string XML value</returns>
    Public Overridable Overloads Function Serialize() As String
        ' UTF-8 default, matching the encoding-less SaveToFile and LoadFromFile of this class.
        Return Me.Serialize(System.Text.Encoding.UTF8)
    End Function
    
    '''<summary>
    '''  Deserializes workflow markup into an Tol_AxisAngle_Z object
    '''</summary>
    '''<param name="xml">string workflow markup to deserialize</param>
    '''<param name="obj">Output Tol_AxisAngle_Z object</param>
    '''<param name="exception">output Exception value if deserialize failed</param>
    '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As Tol_AxisAngle_Z, ByRef exception As System.Exception) As Boolean
        ' Outputs are reset so that a False result leaves obj Nothing with the exception filled
        ' in.
        exception = Nothing
        obj = Nothing
        Try 
            ' Calls this class's own throwing overload, which uses this class's serializer rather
            ' than the base one.
            obj = Tol_AxisAngle_Z.Deserialize(xml)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function
    
    ''' <summary>
    ''' Drops the exception detail; use the three-argument form to learn why a parse failed.
    ''' </summary>
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As Tol_AxisAngle_Z) As Boolean
        Dim exception As System.Exception = Nothing
        Return Tol_AxisAngle_Z.Deserialize(xml, obj, exception)
    End Function
    
    ''' <summary>
    ''' Throwing form. Text produced for a Z object by the base class's Serialize does not parse
    ''' here, because its root element has the base name.
    ''' </summary>
    Public Shared Overloads Function Deserialize(ByVal xml As String) As Tol_AxisAngle_Z
        Dim sr As System.IO.StringReader = Nothing
        Try 
            ' A null xml throws ArgumentNullException from this constructor.
            sr = New System.IO.StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)),Tol_AxisAngle_Z)
        Finally 
            If (Not (sr) Is Nothing) Then
                CType(sr,System.IDisposable).Dispose
            End If
        End Try
    End Function
    
    '''<summary>
    '''  Serializes current Tol_AxisAngle_Z object into file
    '''</summary>
    '''<param name="fileName">full path of outupt xml file</param>
    '''<param name="exception">output Exception value if failed</param>
    '''<returns>true if can serialize and save into file; otherwise, false</returns>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        ' Reset so that True is always paired with a Nothing exception.
        exception = Nothing
        Try 
            ' Resolves to this class's own Sub overload.
            SaveToFile(fileName, encoding)
            Return true
        Catch e As System.Exception
            exception = e
            Return false
        End Try
    End Function
    
    ''' <summary>
    ''' UTF-8 Boolean form that still reports the failure through exception.
    ''' </summary>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return Me.SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function
    
    ''' <summary>
    ''' UTF-8 throwing form.
    ''' </summary>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As System.IO.StreamWriter = Nothing
        Try 
            ' Serialize here resolves to this class's version, so the file gets this class's root
            ' element. The string is complete before the file is touched.
            Dim xml As String = Serialize(encoding)
            ' Overwrites any existing file and writes the encoding's preamble first.
            sw = New System.IO.StreamWriter(fileName, false, encoding)
            ' Ends the file with a line terminator after the XML.
            sw.WriteLine(xml)
            sw.Close
        Finally 
            If (Not (sw) Is Nothing) Then
                CType(sw,System.IDisposable).Dispose
            End If
        End Try
    End Sub
    
    '''<summary>
    '''  Deserializes xml markup from file into an Tol_AxisAngle_Z object
    '''</summary>
    '''<param name="fileName">string xml file to load and deserialize</param>
    '''<param name="obj">Output Tol_AxisAngle_Z object</param>
    '''<param name="exception">output Exception value if deserialize failed</param>
    '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Tol_AxisAngle_Z, ByRef exception As System.Exception) As Boolean
        ' Cleared first, so failure always yields obj Nothing and a set exception.
        exception = Nothing
        obj = Nothing
        Try 
            ' Every file-related exception from the throwing overload is caught here.
            obj = Tol_AxisAngle_Z.LoadFromFile(fileName, encoding)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function
    
    ''' <summary>
    ''' UTF-8 form keeping the exception output.
    ''' </summary>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As Tol_AxisAngle_Z, ByRef exception As System.Exception) As Boolean
        Return Tol_AxisAngle_Z.LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    
    ''' <summary>
    ''' UTF-8 form without the exception output.
    ''' </summary>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As Tol_AxisAngle_Z) As Boolean
        Dim exception As System.Exception = Nothing
        Return Tol_AxisAngle_Z.LoadFromFile(fileName, obj, exception)
    End Function
    
    ''' <summary>
    ''' UTF-8 throwing form.
    ''' </summary>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String) As Tol_AxisAngle_Z
        Return Tol_AxisAngle_Z.LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' The single overload of this class that opens the file; it reads all of the text before
    ''' parsing.
    ''' </summary>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Tol_AxisAngle_Z
        Dim fs As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try 
            ' The file must already exist, and it is opened for reading only.
            fs = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            ' A byte order mark in the file takes precedence over the encoding argument.
            sr = New System.IO.StreamReader(fs, encoding)
            Dim xml As String = sr.ReadToEnd
            ' Closing here releases the file before parsing begins.
            sr.Close
            fs.Close
            ' Parses through this class's own Deserialize, so the file's root must be this class's
            ' element.
            Return Tol_AxisAngle_Z.Deserialize(xml)
        Finally 
            If (Not (fs) Is Nothing) Then
                CType(fs,System.IDisposable).Dispose
            End If
            If (Not (sr) Is Nothing) Then
                CType(sr,System.IDisposable).Dispose
            End If
        End Try
    End Function
End Class

''' <summary>
''' Another concrete subtype of Tol_AxisAngle. It has its own serializer and the same helpers, which
''' hide the base ones of the same signature rather than override them.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.inspection-plusplus.org", IsNullable:=false),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.inspection-plusplus.org")>  _
Public Class Tol_AxisAngle_Y
    Inherits Tol_AxisAngle
    
    ''' <summary>
    ''' Holds this class's serializer only, apart from the base class's field and the other
    ''' subtypes' fields.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    ''' <summary>
    ''' The public parameterless constructor the serializer uses while reading.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                ' Built for this exact type, so the root element is named after this class and
                ' Deserialize rejects other roots.
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Tol_AxisAngle_Y))
            End If
            Return sSerializer
        End Get
    End Property
    
    '''<summary>
    '''  Serializes current Tol_AxisAngle_Y object into an XML string
    '''</summary>
    '''<returns>string XML value</returns>
    Public Overridable Overloads Function Serialize(ByVal encoding As System.Text.Encoding) As String
        ' Declared before the Try so the Finally block can clean up whatever was created.
        Dim sr As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Try 
            ms = New System.IO.MemoryStream
            Dim xws As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings
            ' Sets both the byte encoding and the name in the XML declaration.
            xws.Encoding = encoding
            Dim xw As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, xws)
            ' This class's serializer writes the document with its own root element.
            Serializer.Serialize(xw, Me)
            ' Without this rewind ReadToEnd would return an empty string.
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            sr = New System.IO.StreamReader(ms, encoding)
            Serialize = sr.ReadToEnd
        Finally 
            ' Disposing the reader also closes ms; the second disposal has no further effect.
            If (Not (sr) Is Nothing) Then
                CType(sr,System.IDisposable).Dispose
            End If
            If (Not (ms) Is Nothing) Then
                CType(ms,System.IDisposable).Dispose
            End If
        End Try
    End Function
    
    '''<summary>
    '''  Serializes current Tol_AxisAngle_Y object into an XML string
    '''</summary>
    '''<returns>string XML value</returns>
    Public Overridable Overloads Function Serialize() As String
        ' UTF-8 default, matching the other encoding-less overloads of this class.
        Return Me.Serialize(System.Text.Encoding.UTF8)
    End Function
    
    '''<summary>
    '''  Deserializes workflow markup into an Tol_AxisAngle_Y object
    '''</summary>
    '''<param name="xml">string workflow markup to deserialize</param>
    '''<param name="obj">Output Tol_AxisAngle_Y object</param>
    '''<param name="exception">output Exception value if deserialize failed</param>
    '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As Tol_AxisAngle_Y, ByRef exception As System.Exception) As Boolean
        ' Reset first: False means obj Nothing and exception set.
        exception = Nothing
        obj = Nothing
        Try 
            obj = Tol_AxisAngle_Y.Deserialize(xml)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function
    
    ''' <summary>
    ''' Returns only success or failure; the exception is dropped.
    ''' </summary>
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As Tol_AxisAngle_Y) As Boolean
        Dim exception As System.Exception = Nothing
        Return Tol_AxisAngle_Y.Deserialize(xml, obj, exception)
    End Function
    
    ''' <summary>
    ''' Throwing form. It fails on malformed text, a root element other than this class's, or null
    ''' input.
    ''' </summary>
    Public Shared Overloads Function Deserialize(ByVal xml As String) As Tol_AxisAngle_Y
        Dim sr As System.IO.StringReader = Nothing
        Try 
            ' The parse reads from the string through an XmlReader, so no encoding decoding
            ' happens at this step.
            sr = New System.IO.StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)),Tol_AxisAngle_Y)
        Finally 
            If (Not (sr) Is Nothing) Then
                CType(sr,System.IDisposable).Dispose
            End If
        End Try
    End Function
    
    '''<summary>
    '''  Serializes current Tol_AxisAngle_Y object into file
    '''</summary>
    '''<param name="fileName">full path of outupt xml file</param>
    '''<param name="exception">output Exception value if failed</param>
    '''<returns>true if can serialize and save into file; otherwise, false</returns>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        ' Cleared first so success comes with a Nothing exception.
        exception = Nothing
        Try 
            ' Any failure, in serializing or in file access, is caught below.
            SaveToFile(fileName, encoding)
            Return true
        Catch e As System.Exception
            exception = e
            Return false
        End Try
    End Function
    
    ''' <summary>
    ''' UTF-8 Boolean form.
    ''' </summary>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return Me.SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function
    
    ''' <summary>
    ''' UTF-8 throwing form.
    ''' </summary>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As System.IO.StreamWriter = Nothing
        Try 
            ' Built before the file is opened, so a failure here leaves any existing file intact.
            Dim xml As String = Serialize(encoding)
            ' Truncates or creates the file and writes the encoding's preamble.
            sw = New System.IO.StreamWriter(fileName, false, encoding)
            ' Adds a line terminator after the XML.
            sw.WriteLine(xml)
            sw.Close
        Finally 
            If (Not (sw) Is Nothing) Then
                CType(sw,System.IDisposable).Dispose
            End If
        End Try
    End Sub
    
    '''<summary>
    '''  Deserializes xml markup from file into an Tol_AxisAngle_Y object
    '''</summary>
    '''<param name="fileName">string xml file to load and deserialize</param>
    '''<param name="obj">Output Tol_AxisAngle_Y object</param>
    '''<param name="exception">output Exception value if deserialize failed</param>
    '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Tol_AxisAngle_Y, ByRef exception As System.Exception) As Boolean
        ' Outputs reset so a failed load leaves obj Nothing.
        exception = Nothing
        obj = Nothing
        Try 
            ' Exceptions from opening, reading or parsing all end in the Catch.
            obj = Tol_AxisAngle_Y.LoadFromFile(fileName, encoding)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function
    
    ''' <summary>
    ''' UTF-8 with exception reporting.
    ''' </summary>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As Tol_AxisAngle_Y, ByRef exception As System.Exception) As Boolean
        Return Tol_AxisAngle_Y.LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    
    ''' <summary>
    ''' UTF-8 without exception reporting.
    ''' </summary>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As Tol_AxisAngle_Y) As Boolean
        Dim exception As System.Exception = Nothing
        Return Tol_AxisAngle_Y.LoadFromFile(fileName, obj, exception)
    End Function
    
    ''' <summary>
    ''' UTF-8 throwing form.
    ''' </summary>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String) As Tol_AxisAngle_Y
        Return Tol_AxisAngle_Y.LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Tol_AxisAngle_Y
        Dim fs As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try 
            ' Throws if the file does not exist; read-only access is enough.
            fs = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            ' A byte order mark in the file overrides the encoding passed in.
            sr = New System.IO.StreamReader(fs, encoding)
            Dim xml As String = sr.ReadToEnd
            ' The streams are closed before parsing so the file is not held during it.
            sr.Close
            fs.Close
            ' Parses with this class's serializer.
            Return Tol_AxisAngle_Y.Deserialize(xml)
        Finally 
            ' Repeat disposal after Close; it matters only if an exception skipped the Close
            ' calls.
            If (Not (fs) Is Nothing) Then
                CType(fs,System.IDisposable).Dispose
            End If
            If (Not (sr) Is Nothing) Then
                CType(sr,System.IDisposable).Dispose
            End If
        End Try
    End Function
End Class

''' <summary>
''' The third concrete subtype of Tol_AxisAngle, built the same way as the Y and Z classes: its own
''' serializer, a public constructor, and helpers that hide the base ones with matching signatures.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.inspection-plusplus.org", IsNullable:=false),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.inspection-plusplus.org")>  _
Public Class Tol_AxisAngle_X
    Inherits Tol_AxisAngle
    
    ''' <summary>
    ''' This class's own serializer field, independent of the base and sibling fields with the same
    ''' name.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    ''' <summary>
    ''' Public and parameterless, as the serializer needs when reading.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                ' Built for this exact type. Output has a Tol_AxisAngle_X root, and only that root
                ' is accepted on input.
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Tol_AxisAngle_X))
            End If
            Return sSerializer
        End Get
    End Property
    
    '''<summary>
    '''  Serializes current Tol_AxisAngle_X object into an XML string
    '''</summary>
    '''<returns>string XML value</returns>
    Public Overridable Overloads Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim sr As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Try 
            ' An in-memory buffer holds the encoded bytes before they are decoded back into a
            ' string.
            ms = New System.IO.MemoryStream
            Dim xws As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings
            xws.Encoding = encoding
            Dim xw As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, xws)
            ' Written with this class's serializer, not the base one, even though the object is
            ' also a Tol_AxisAngle.
            Serializer.Serialize(xw, Me)
            ' Rewinds so that ReadToEnd sees the whole document.
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            ' Decodes with the same encoding the writer used.
            sr = New System.IO.StreamReader(ms, encoding)
            Serialize = sr.ReadToEnd
        Finally 
            If (Not (sr) Is Nothing) Then
                CType(sr,System.IDisposable).Dispose
            End If
            If (Not (ms) Is Nothing) Then
                CType(ms,System.IDisposable).Dispose
            End If
        End Try
    End Function
    
    '''<summary>
    '''  Serializes current Tol_AxisAngle_X object into an XML string
    '''</summary>
    '''<returns>string XML value</returns>
    Public Overridable Overloads Function Serialize() As String
        ' UTF-8 default, shared by the encoding-less overloads of this class.
        Return Me.Serialize(System.Text.Encoding.UTF8)
    End Function
    
    '''<summary>
    '''  Deserializes workflow markup into an Tol_AxisAngle_X object
    '''</summary>
    '''<param name="xml">string workflow markup to deserialize</param>
    '''<param name="obj">Output Tol_AxisAngle_X object</param>
    '''<param name="exception">output Exception value if deserialize failed</param>
    '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As Tol_AxisAngle_X, ByRef exception As System.Exception) As Boolean
        ' Reset so that a False result has obj Nothing and exception set.
        exception = Nothing
        obj = Nothing
        Try 
            obj = Tol_AxisAngle_X.Deserialize(xml)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function
    
    ''' <summary>
    ''' Discards the exception detail.
    ''' </summary>
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As Tol_AxisAngle_X) As Boolean
        Dim exception As System.Exception = Nothing
        Return Tol_AxisAngle_X.Deserialize(xml, obj, exception)
    End Function
    
    ''' <summary>
    ''' Throwing form used by all the other Deserialize and LoadFromFile overloads of this class.
    ''' </summary>
    Public Shared Overloads Function Deserialize(ByVal xml As String) As Tol_AxisAngle_X
        Dim sr As System.IO.StringReader = Nothing
        Try 
            sr = New System.IO.StringReader(xml)
            ' Throws on malformed XML or a root element other than this class's.
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)),Tol_AxisAngle_X)
        Finally 
            If (Not (sr) Is Nothing) Then
                CType(sr,System.IDisposable).Dispose
            End If
        End Try
    End Function
    
    '''<summary>
    '''  Serializes current Tol_AxisAngle_X object into file
    '''</summary>
    '''<param name="fileName">full path of outupt xml file</param>
    '''<param name="exception">output Exception value if failed</param>
    '''<returns>true if can serialize and save into file; otherwise, false</returns>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        ' Cleared so True is paired with Nothing.
        exception = Nothing
        Try 
            ' Delegates to the throwing Sub; its exceptions are caught below.
            SaveToFile(fileName, encoding)
            Return true
        Catch e As System.Exception
            exception = e
            Return false
        End Try
    End Function
    
    ''' <summary>
    ''' UTF-8 with exception reporting.
    ''' </summary>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return Me.SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function
    
    ''' <summary>
    ''' UTF-8 throwing form.
    ''' </summary>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As System.IO.StreamWriter = Nothing
        Try 
            ' Serializing first means a failure leaves an existing file unchanged.
            Dim xml As String = Serialize(encoding)
            ' Overwrites the file and writes the encoding's preamble at its start.
            sw = New System.IO.StreamWriter(fileName, false, encoding)
            ' The saved file ends with a newline that is not part of the serialized string.
            sw.WriteLine(xml)
            sw.Close
        Finally 
            If (Not (sw) Is Nothing) Then
                CType(sw,System.IDisposable).Dispose
            End If
        End Try
    End Sub
    
    '''<summary>
    '''  Deserializes xml markup from file into an Tol_AxisAngle_X object
    '''</summary>
    '''<param name="fileName">string xml file to load and deserialize</param>
    '''<param name="obj">Output Tol_AxisAngle_X object</param>
    '''<param name="exception">output Exception value if deserialize failed</param>
    '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Tol_AxisAngle_X, ByRef exception As System.Exception) As Boolean
        ' Cleared first so failure always leaves obj Nothing.
        exception = Nothing
        obj = Nothing
        Try 
            ' All failures of the throwing load are turned into a False result.
            obj = Tol_AxisAngle_X.LoadFromFile(fileName, encoding)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function
    
    ''' <summary>
    ''' UTF-8 with exception reporting.
    ''' </summary>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As Tol_AxisAngle_X, ByRef exception As System.Exception) As Boolean
        Return Tol_AxisAngle_X.LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    
    ''' <summary>
    ''' UTF-8 without exception reporting.
    ''' </summary>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As Tol_AxisAngle_X) As Boolean
        Dim exception As System.Exception = Nothing
        Return Tol_AxisAngle_X.LoadFromFile(fileName, obj, exception)
    End Function
    
    ''' <summary>
    ''' UTF-8 throwing form.
    ''' </summary>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String) As Tol_AxisAngle_X
        Return Tol_AxisAngle_X.LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Tol_AxisAngle_X
        Dim fs As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try 
            ' Needs an existing file and opens it for reading only.
            fs = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            ' A byte order mark in the file wins over the encoding argument.
            sr = New System.IO.StreamReader(fs, encoding)
            Dim xml As String = sr.ReadToEnd
            ' Releases the file before parsing starts.
            sr.Close
            fs.Close
            ' Parses with this class's serializer, requiring this class's root element.
            Return Tol_AxisAngle_X.Deserialize(xml)
        Finally 
            If (Not (fs) Is Nothing) Then
                CType(fs,System.IDisposable).Dispose
            End If
            If (Not (sr) Is Nothing) Then
                CType(sr,System.IDisposable).Dispose
            End If
        End Try
    End Function
End Class

''' <summary>
''' Holds two repeating child lists, alignment strategies and datums, along with whatever
''' IppDMSentity contributes. It carries the same string and file helpers as the axis-angle classes,
''' backed by its own serializer.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.inspection-plusplus.org", IsNullable:=false),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.inspection-plusplus.org")>  _
Public Class ReferenceSystem
    Inherits IppDMSentity
    
    ''' <summary>
    ''' Backing array for the AlignmentStrategy property, hidden from editor member lists. It is
    ''' Nothing until it is set or filled by reading.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private alignmentStrategyField() As AlignmentStrategy
    
    ''' <summary>
    ''' Backing array for the Datum property, also hidden from editor member lists.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private datumField() As Datum
    
    ''' <summary>
    ''' XmlElement without XmlArray makes each entry its own AlignmentStrategy child directly under
    ''' the ReferenceSystem element, with no wrapping element. A Nothing array writes none of these
    ''' elements.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("AlignmentStrategy")>  _
    Public Property AlignmentStrategy() As AlignmentStrategy()
        Get
            ' Returns the stored array itself, so changing an entry through the result changes
            ' this object.
            Return alignmentStrategyField
        End Get
        Set
            ' Keeps the caller's array reference, not a copy. Later edits to that array's entries
            ' show up in this object.
            alignmentStrategyField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Mapped the same way: each Datum child element in the document corresponds to one entry of
    ''' this array.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Datum")>  _
    Public Property Datum() As Datum()
        Get
            ' Returns the same array instance that the object holds.
            Return datumField
        End Get
        Set
            datumField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Shared serializer for ReferenceSystem, filled on first use.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    Public Sub New()
        MyBase.New
    End Sub
    
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                ' Built for ReferenceSystem. Its mapping also covers the two element arrays and
                ' the serializable members inherited from IppDMSentity.
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ReferenceSystem))
            End If
            Return sSerializer
        End Get
    End Property
    
    '''<summary>
    '''  Serializes current ReferenceSystem object into an XML string
    '''</summary>
    '''<returns>string XML value</returns>
    Public Overridable Overloads Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim sr As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Try 
            ' Encoded bytes are buffered here before being decoded back to a string.
            ms = New System.IO.MemoryStream
            Dim xws As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings
            xws.Encoding = encoding
            Dim xw As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, xws)
            ' Writes the ReferenceSystem root element with its AlignmentStrategy and Datum
            ' children.
            Serializer.Serialize(xw, Me)
            ' Rewinds so the whole buffer is read back.
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            sr = New System.IO.StreamReader(ms, encoding)
            Serialize = sr.ReadToEnd
        Finally 
            ' The reader's disposal also closes ms.
            If (Not (sr) Is Nothing) Then
                CType(sr,System.IDisposable).Dispose
            End If
            If (Not (ms) Is Nothing) Then
                CType(ms,System.IDisposable).Dispose
            End If
        End Try
    End Function
    
    '''<summary>
    '''  Serializes current ReferenceSystem object into an XML string
    '''</summary>
    '''<returns>string XML value</returns>
    Public Overridable Overloads Function Serialize() As String
        ' UTF-8 default for the string form, matching the file overloads.
        Return Me.Serialize(System.Text.Encoding.UTF8)
    End Function
    
    '''<summary>
    '''  Deserializes workflow markup into an ReferenceSystem object
    '''</summary>
    '''<param name="xml">string workflow markup to deserialize</param>
    '''<param name="obj">Output ReferenceSystem object</param>
    '''<param name="exception">output Exception value if deserialize failed</param>
    '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As ReferenceSystem, ByRef exception As System.Exception) As Boolean
        ' Reset first: a False result always leaves obj Nothing and exception set.
        exception = Nothing
        obj = Nothing
        Try 
            obj = ReferenceSystem.Deserialize(xml)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function
    
    ''' <summary>
    ''' Discards the exception, leaving only the Boolean.
    ''' </summary>
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As ReferenceSystem) As Boolean
        Dim exception As System.Exception = Nothing
        Return ReferenceSystem.Deserialize(xml, obj, exception)
    End Function
    
    ''' <summary>
    ''' The throwing parse used by every other Deserialize and LoadFromFile overload of this class.
    ''' </summary>
    Public Shared Overloads Function Deserialize(ByVal xml As String) As ReferenceSystem
        Dim sr As System.IO.StringReader = Nothing
        Try 
            sr = New System.IO.StringReader(xml)
            ' Throws on malformed XML or a root element other than ReferenceSystem. Absent
            ' AlignmentStrategy or Datum children leave the matching array unset, so callers
            ' should allow for Nothing.
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)),ReferenceSystem)
        Finally 
            If (Not (sr) Is Nothing) Then
                CType(sr,System.IDisposable).Dispose
            End If
        End Try
    End Function
    
    '''<summary>
    '''  Serializes current ReferenceSystem object into file
    '''</summary>
    '''<param name="fileName">full path of outupt xml file</param>
    '''<param name="exception">output Exception value if failed</param>
    '''<returns>true if can serialize and save into file; otherwise, false</returns>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        ' Cleared so success comes with a Nothing exception.
        exception = Nothing
        Try 
            ' Failures from serializing or writing are caught below.
            SaveToFile(fileName, encoding)
            Return true
        Catch e As System.Exception
            exception = e
            Return false
        End Try
    End Function
    
    ''' <summary>
    ''' UTF-8 with exception reporting.
    ''' </summary>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return Me.SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function
    
    ''' <summary>
    ''' UTF-8 throwing form.
    ''' </summary>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As System.IO.StreamWriter = Nothing
        Try 
            ' Completed before the file is opened, so a serialization error leaves an existing
            ' file intact.
            Dim xml As String = Serialize(encoding)
            ' Truncates or creates the file and writes the encoding's preamble first.
            sw = New System.IO.StreamWriter(fileName, false, encoding)
            ' A line terminator follows the XML in the file.
            sw.WriteLine(xml)
            sw.Close
        Finally 
            If (Not (sw) Is Nothing) Then
                CType(sw,System.IDisposable).Dispose
            End If
        End Try
    End Sub
    
    '''<summary>
    '''  Deserializes xml markup from file into an ReferenceSystem object
    '''</summary>
    '''<param name="fileName">string xml file to load and deserialize</param>
    '''<param name="obj">Output ReferenceSystem object</param>
    '''<param name="exception">output Exception value if deserialize failed</param>
    '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As ReferenceSystem, ByRef exception As System.Exception) As Boolean
        ' Cleared first so a failed load always leaves obj Nothing.
        exception = Nothing
        obj = Nothing
        Try 
            ' Every exception from the throwing load becomes a False result here.
            obj = ReferenceSystem.LoadFromFile(fileName, encoding)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function
    
    ''' <summary>
    ''' UTF-8 with exception reporting.
    ''' </summary>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As ReferenceSystem, ByRef exception As System.Exception) As Boolean
        Return ReferenceSystem.LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    
    ''' <summary>
    ''' UTF-8 without exception reporting.
    ''' </summary>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As ReferenceSystem) As Boolean
        Dim exception As System.Exception = Nothing
        Return ReferenceSystem.LoadFromFile(fileName, obj, exception)
    End Function
    
    ''' <summary>
    ''' UTF-8 throwing form.
    ''' </summary>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String) As ReferenceSystem
        Return ReferenceSystem.LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As ReferenceSystem
        Dim fs As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try 
            ' Requires an existing file and opens it read-only.
            fs = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            ' A byte order mark in the file overrides the encoding argument.
            sr = New System.IO.StreamReader(fs, encoding)
            Dim xml As String = sr.ReadToEnd
            ' Both streams are closed before parsing so the file is released early.
            sr.Close
            fs.Close
            ' Parses with the ReferenceSystem serializer.
            Return ReferenceSystem.Deserialize(xml)
        Finally 
            ' Repeat disposal that matters only when an exception skipped the Close calls.
            If (Not (fs) Is Nothing) Then
                CType(fs,System.IDisposable).Dispose
            End If
            If (Not (sr) Is Nothing) Then
                CType(sr,System.IDisposable).Dispose
            End If
        End Try
    End Function
End Class
