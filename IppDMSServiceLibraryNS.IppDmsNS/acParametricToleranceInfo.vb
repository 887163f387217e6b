' Five XML-serializable data classes: three tolerance criteria and two tolerance types. Each class
' pairs plain properties with the same set of persistence helpers. For every class, Serialize runs
' that class's cached XmlSerializer into a memory stream under the chosen encoding and reads the
' bytes back into a string. SaveToFile writes that string to disk, and LoadFromFile reads a file
' into a string that Deserialize turns back into an object. The Boolean-returning overloads wrap
' the throwing ones, clear their ByRef outputs first and report failure through an exception
' argument instead of throwing. Tol_Textual and Tol_Size each hold a criterion object as a
' property, so the outer class's serializer writes that criterion as a nested element.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text

''' <summary>
''' Interval criterion holding a qualifier string and two Decimal bounds. XmlSerializer writes each
''' public property as a child element named after it, inside a root element named
''' IntervalToleranceCriterion in the namespace the attributes declare. Serializable concerns
''' runtime serialization and is separate from the XML path the methods below use.
''' </summary>
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class IntervalToleranceCriterion
    Inherits ToleranceCriterion
    
    ''' <summary>
    ''' Backing field for InOut. XmlSerializer ignores private fields and works only through the
    ''' public properties, and EditorBrowsable Never only hides the field from editor listings.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private inOutField As String
    
    ''' <summary>
    ''' Lower bound storage. A Decimal starts at 0, so an unset bound is serialized as 0 rather than
    ''' left out.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private lowerToleranceValueField As Decimal
    
    ''' <summary>
    ''' Upper bound storage. The two bounds are stored independently, and neither setter compares
    ''' them.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private upperToleranceValueField As Decimal
    
    ''' <summary>
    ''' Qualifier text is stored and returned as given. When it is Nothing, XmlSerializer leaves the
    ''' InOut element out, and a document without that element deserializes back to Nothing.
    ''' </summary>
    Public Property InOut() As String
        Get
            Return Me.inOutField
        End Get
        Set
            Me.inOutField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Decimal values pass through XmlConvert, which uses the invariant culture, so a bound of
    ''' -0.05 is written as -0.05 on any machine rather than with a comma separator.
    ''' </summary>
    Public Property LowerToleranceValue() As Decimal
        Get
            Return Me.lowerToleranceValueField
        End Get
        Set
            Me.lowerToleranceValueField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Example: Lower -0.05 and Upper 0.1 give two sibling elements with those texts, which
    ''' Deserialize reads back into equal Decimal values.
    ''' </summary>
    Public Property UpperToleranceValue() As Decimal
        Get
            Return Me.upperToleranceValueField
        End Get
        Set
            Me.upperToleranceValueField = value
        End Set
    End Property
    
#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Serializes current IntervalToleranceCriterion object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Function Serialize(encoding As System.Text.Encoding) As String

        ' Holds the finished text. It is assigned only when every step in Try succeeds; otherwise
        ' the exception leaves the function before Return.
        Dim xml As String
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing
        Try
            ' The XML is produced as bytes first, so the encoding argument decides both the
            ' declaration and the byte form. The memory stream grows as needed.
            ms = New MemoryStream()
            ' Создание сеттера
            Dim [set] As XmlWriterSettings = New XmlWriterSettings()
            ' Указание кодировки
            [set].Encoding = encoding
            ' Create is the shared XmlWriter factory, reached through XmlTextWriter, which
            ' inherits it. With default settings the output is unindented and starts with an XML
            ' declaration naming the encoding. With an encoding such as UTF8 that has a preamble,
            ' the writer also puts a byte order mark first.
            Dim writer As XmlWriter = xmlTextWriter.Create(ms, [set])

            ' Writes this instance as the root element through the class's cached serializer. By
            ' default XmlSerializer also adds the standard xsi and xsd namespace declarations to
            ' that root.
            Serializer.Serialize(writer, Me)

            ' Writing leaves the position at the end of the stream. Rewinding to zero lets the
            ' reader below see the bytes; without it ReadToEnd would return an empty string.
            ms.Seek(0, SeekOrigin.Begin)
            ' StreamReader follows a byte order mark and otherwise decodes with the encoding
            ' argument, which therefore shapes the bytes, the declaration, and how
            ' they are read back into the string.
            sr = New StreamReader(ms, encoding)

            ' The reader consumes any byte order mark, so the returned string starts at the
            ' declaration and carries no mark of its own.
            xml = sr.ReadToEnd()

        Finally
            ' The reader is disposed first, and disposing a StreamReader also disposes its stream,
            ' so the later Dispose of ms finds it already closed, which MemoryStream tolerates.
            If (Not sr Is Nothing) Then
                sr.Dispose()
            End If

            If Not ms Is Nothing Then
                ms.Dispose()
            End If
        End Try

        Return xml

    End Function

    ''' <summary>
    ''' Default overload using UTF8, so the declaration names utf-8.
    ''' </summary>
    Public Overridable Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Deserializes workflow markup into an IntervalToleranceCriterion object
    ''' </summary>
    ''' <param name="xml">string workflow markup to deserialize</param>
    ''' <param name="obj">Output IntervalToleranceCriterion object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IntervalToleranceCriterion, ByRef exception As System.Exception) As Boolean

        ' Both outputs are cleared before the attempt, so a caller never sees a stale object or
        ' exception from an earlier call. On failure obj stays Nothing.
        exception = Nothing
        obj = Nothing
        Try
            ' Any exception from parsing is caught below rather than propagated, including
            ' ArgumentNullException for a Nothing string.
            obj = IntervalToleranceCriterion.Deserialize(xml)
            Return True
        Catch ex As System.Exception
            ' The caught exception is handed back unchanged, so callers can read its message and
            ' InnerException for the position the serializer reports.
            exception = ex
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Same as the three-argument form, but the exception is discarded and the caller gets only
    ''' True or False.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IntervalToleranceCriterion) As Boolean
        Dim exception As System.Exception = Nothing
        Return IntervalToleranceCriterion.Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Throwing core of the Deserialize family; the other overloads and LoadFromFile all end up
    ''' here.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As IntervalToleranceCriterion
        Dim sri As StringReader = Nothing
        Try
            ' A Nothing argument makes the StringReader constructor throw before sri is assigned,
            ' so the Finally check skips disposal.
            sri = New StringReader(xml)
            ' XmlSerializer reports malformed text, an empty string, or a root element with
            ' another name or namespace as InvalidOperationException, with the underlying cause as
            ' its inner exception.
            Return CType(Serializer.Deserialize(xmlTextReader.Create(sri)), IntervalToleranceCriterion)
        Finally
            If (Not sri Is Nothing) Then
                sri.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Builds the XmlSerializer for this exact type on first use and returns the same instance
    ''' afterwards. Constructing one is costly because it prepares serialization code for the type,
    ''' which is why it is kept.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New XmlSerializer(GetType(IntervalToleranceCriterion))
            End If

            Return sSerializer
        End Get
    End Property
    ''' <summary>
    ''' Shared cache behind Serializer. Each class declares its own, so the five classes never share
    ''' an instance, and it stays Nothing until the first Serialize or Deserialize call.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer
#End Region

#Region "SaveToFile/LoadFromFile"
    ''' <summary>
    ''' Non-throwing wrapper: any failure in serializing, creating or writing the file comes back
    ''' through exception with a False result.
    ''' </summary>
    Public Overridable Function SaveToFile(ByVal fileName As String, _
        ByVal encoding As System.Text.Encoding, _
        ByRef exception As System.Exception) As Boolean

        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Uses UTF8 as the encoding while keeping the non-throwing contract.
    ''' </summary>
    Public Overridable Function SaveToFile(ByVal fileName As String, _
        ByRef exception As System.Exception) As Boolean

        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)

    End Function

    ''' <summary>
    ''' Throwing form with UTF8; exceptions reach the caller.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Core writer. Serialization happens before the file is opened, so a serialization error
    ''' leaves any existing file untouched.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String, _
        ByVal encoding As System.Text.Encoding)

        Dim streamWriter As StreamWriter = Nothing
        Try

            ' The string already contains a declaration naming this encoding. Writing it with the
            ' same encoding keeps the declaration and the file bytes consistent.
            Dim xml As String = Serialize(encoding)

            ' The file is in the encoding passed to Serialize, with its byte order mark if it
            ' has one. False means an existing file is
            ' overwritten, and a missing one is created.
            streamWriter = New StreamWriter(fileName, False, encoding)
            ' WriteLine adds a line terminator after the root element. XML allows trailing
            ' whitespace after the root, so LoadFromFile still parses the file.
            streamWriter.WriteLine(xml)
            ' Close flushes the bytes to disk. The Dispose in Finally covers the case
            ' where an exception came first, and a second dispose does nothing.
            streamWriter.Close()

        Finally
            If (Not streamWriter Is Nothing) Then
                streamWriter.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Non-throwing loader: it clears both outputs, then returns True with the object or False with
    ''' the exception. This covers a missing file as well as bad XML.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, _
        ByVal encoding As System.Text.Encoding, _
        ByRef obj As IntervalToleranceCriterion, _
        ByRef exception As System.Exception) As Boolean

        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
        End Try

        Return False

    End Function

    ''' <summary>
    ''' UTF8 default, but a file carrying a byte order mark is still decoded by that mark.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, _
        ByRef obj As IntervalToleranceCriterion, _
        ByRef exception As System.Exception) As Boolean

        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    ''' <summary>
    ''' Discards the exception, so a False result gives no reason.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, _
        ByRef obj As IntervalToleranceCriterion) As Boolean

        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)

    End Function

    ''' <summary>
    ''' Throwing form with UTF8 as the fallback decoding.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As IntervalToleranceCriterion

        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)

    End Function

    ''' <summary>
    ''' Core loader: reads the whole file into a string and hands it to Deserialize, so the file
    ''' path and the string path share one parser.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, _
        ByVal encoding As System.Text.Encoding) As IntervalToleranceCriterion

        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' FileMode.Open needs an existing file and throws FileNotFoundException otherwise.
            ' Read access means the file is never modified.
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            ' A byte order mark in the file takes precedence over the encoding argument. The
            ' argument only matters for files without a mark.
            sr = New StreamReader(file, encoding)

            ' The whole file is held in memory as one string before parsing.
            Dim xml As String = sr.ReadToEnd()

            ' Both are closed before parsing, so the file handle is released while Deserialize
            ' runs, whether or not it succeeds.
            sr.Close()
            file.Close()

            Return Deserialize(xml)

        Finally
            ' Covers the case where reading throws before the Close calls. Disposing an already
            ' closed stream or reader does nothing.
            If (Not file Is Nothing) Then
                file.Dispose()
            End If

            If (Not sr Is Nothing) Then
                sr.Dispose()
            End If
        End Try

    End Function
#End Region
End Class

''' <summary>
''' Discrete criterion whose allowed values are held as one string, serialized under a root element
''' named DiscreteToleranceCriterion. The code imposes no format on how several values are written
''' inside that string.
''' </summary>
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class DiscreteToleranceCriterion
    Inherits ToleranceCriterion
    
    ''' <summary>
    ''' Backing field for ToleranceValues. XmlSerializer ignores it and reads and writes only the
    ''' public property.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private toleranceValuesField As String
    
    ''' <summary>
    ''' Stored unchanged. A Nothing value is left out of the XML and an empty string is written as
    ''' an empty element, so the two cases stay distinct after a round trip.
    ''' </summary>
    Public Property ToleranceValues() As String
        Get
            Return Me.toleranceValuesField
        End Get
        Set
            Me.toleranceValuesField = value
        End Set
    End Property
    
#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Serializes current DiscreteToleranceCriterion object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Function Serialize(encoding As System.Text.Encoding) As String

        Dim xml As String
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing
        Try
            ms = New MemoryStream()
            ' Создание сеттера
            Dim [set] As XmlWriterSettings = New XmlWriterSettings()
            ' Указание кодировки
            [set].Encoding = encoding
            ' Same writer setup as in the other classes: declaration first, then content, with the
            ' encoding choosing both the declared name and the bytes.
            Dim writer As XmlWriter = xmlTextWriter.Create(ms, [set])

            ' Uses this class's own cached serializer, so the root element is
            ' DiscreteToleranceCriterion even though the type inherits ToleranceCriterion.
            Serializer.Serialize(writer, Me)

            ' Rewind so the reader starts at the first written byte.
            ms.Seek(0, SeekOrigin.Begin)
            ' Decoding follows a byte order mark, otherwise the encoding
            ' argument.
            sr = New StreamReader(ms, encoding)

            ' The result is a .NET string; the encoding affected only the intermediate bytes and
            ' the declaration text.
            xml = sr.ReadToEnd()

        Finally
            If (Not sr Is Nothing) Then
                sr.Dispose()
            End If

            If Not ms Is Nothing Then
                ms.Dispose()
            End If
        End Try

        Return xml

    End Function

    ''' <summary>
    ''' UTF8 default.
    ''' </summary>
    Public Overridable Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Deserializes workflow markup into an DiscreteToleranceCriterion object
    ''' </summary>
    ''' <param name="xml">string workflow markup to deserialize</param>
    ''' <param name="obj">Output DiscreteToleranceCriterion object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As DiscreteToleranceCriterion, ByRef exception As System.Exception) As Boolean

        ' Outputs are reset first, so after any failure obj is Nothing.
        exception = Nothing
        obj = Nothing
        Try
            ' Exceptions from the single-argument overload are trapped here.
            obj = DiscreteToleranceCriterion.Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Boolean-only variant that drops the exception.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As DiscreteToleranceCriterion) As Boolean
        Dim exception As System.Exception = Nothing
        Return DiscreteToleranceCriterion.Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Throwing parser shared by the other overloads and LoadFromFile.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As DiscreteToleranceCriterion
        Dim sri As StringReader = Nothing
        Try
            sri = New StringReader(xml)
            ' The serializer was built for this type, so a successful parse always casts. Errors
            ' surface earlier, from Deserialize, as InvalidOperationException.
            Return CType(Serializer.Deserialize(xmlTextReader.Create(sri)), DiscreteToleranceCriterion)
        Finally
            If (Not sri Is Nothing) Then
                sri.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Created on first access and reused. It is separate from the property with the same name in
    ''' the other classes.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New XmlSerializer(GetType(DiscreteToleranceCriterion))
            End If

            Return sSerializer
        End Get
    End Property
    ''' <summary>
    ''' Per-class cache of the serializer.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer
#End Region

#Region "SaveToFile/LoadFromFile"
    ''' <summary>
    ''' Catches everything the core SaveToFile throws and reports it through exception and a False
    ''' result.
    ''' </summary>
    Public Overridable Function SaveToFile(ByVal fileName As String, _
        ByVal encoding As System.Text.Encoding, _
        ByRef exception As System.Exception) As Boolean

        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
        End Try

        Return False

    End Function

    ''' <summary>
    ''' UTF8 with the non-throwing contract.
    ''' </summary>
    Public Overridable Function SaveToFile(ByVal fileName As String, _
        ByRef exception As System.Exception) As Boolean

        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)

    End Function

    ''' <summary>
    ''' Throwing save with UTF8.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Core save: builds the text first, then creates or truncates the file.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String, _
        ByVal encoding As System.Text.Encoding)

        Dim streamWriter As StreamWriter = Nothing
        Try

            ' Runs before the file is opened, so if serialization throws, no file is touched.
            Dim xml As String = Serialize(encoding)

            ' In the given encoding, overwriting any existing file.
            streamWriter = New StreamWriter(fileName, False, encoding)
            ' Adds a trailing line terminator, which the loader accepts as whitespace after the
            ' root element.
            streamWriter.WriteLine(xml)
            streamWriter.Close()

        Finally
            If (Not streamWriter Is Nothing) Then
                streamWriter.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Non-throwing load: a missing file, unreadable bytes or bad XML all give False with the
    ''' exception set.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, _
        ByVal encoding As System.Text.Encoding, _
        ByRef obj As DiscreteToleranceCriterion, _
        ByRef exception As System.Exception) As Boolean

        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
        End Try

        Return False

    End Function

    ''' <summary>
    ''' UTF8 as the fallback decoding.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, _
        ByRef obj As DiscreteToleranceCriterion, _
        ByRef exception As System.Exception) As Boolean

        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    ''' <summary>
    ''' The reason for failure is discarded.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, _
        ByRef obj As DiscreteToleranceCriterion) As Boolean

        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)

    End Function

    ''' <summary>
    ''' Throwing load with UTF8.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As DiscreteToleranceCriterion

        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)

    End Function

    ''' <summary>
    ''' Core load: file into string, then string into object.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, _
        ByVal encoding As System.Text.Encoding) As DiscreteToleranceCriterion

        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' Opens an existing file for reading; a missing path throws FileNotFoundException.
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(file, encoding)

            Dim xml As String = sr.ReadToEnd()

            sr.Close()
            file.Close()

            ' Parsing runs after both the reader and the file are closed.
            Return Deserialize(xml)

        Finally
            If (Not file Is Nothing) Then
                file.Dispose()
            End If

            If (Not sr Is Nothing) Then
                sr.Dispose()
            End If
        End Try

    End Function
#End Region
End Class

''' <summary>
''' Criterion holding a single Boolean, serialized under a root element named
''' BooleanToleranceCriterion.
''' </summary>
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class BooleanToleranceCriterion
    Inherits ToleranceCriterion
    
    ''' <summary>
    ''' Backing field; a new instance starts with False.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private toleranceValueField As Boolean
    
    ''' <summary>
    ''' XmlSerializer writes the value as true or false, and on reading it also accepts 1 and 0, the
    ''' other lexical forms of xs:boolean. As a value type it always appears in the output.
    ''' </summary>
    Public Property ToleranceValue() As Boolean
        Get
            Return Me.toleranceValueField
        End Get
        Set
            Me.toleranceValueField = value
        End Set
    End Property
    
#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Serializes current BooleanToleranceCriterion object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Function Serialize(encoding As System.Text.Encoding) As String

        Dim xml As String
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing
        Try
            ms = New MemoryStream()
            ' Создание сеттера
            Dim [set] As XmlWriterSettings = New XmlWriterSettings()
            ' Указание кодировки
            [set].Encoding = encoding
            ' Writer bound to the memory stream with the chosen encoding.
            Dim writer As XmlWriter = xmlTextWriter.Create(ms, [set])

            ' Serializes this instance. A default BooleanToleranceCriterion produces a
            ' ToleranceValue element with the text false.
            Serializer.Serialize(writer, Me)

            ' Return to the start so ReadToEnd sees the full output.
            ms.Seek(0, SeekOrigin.Begin)
            ' Decoding follows a byte order mark, otherwise the encoding argument.
            sr = New StreamReader(ms, encoding)

            xml = sr.ReadToEnd()

        Finally
            If (Not sr Is Nothing) Then
                sr.Dispose()
            End If

            If Not ms Is Nothing Then
                ms.Dispose()
            End If
        End Try

        Return xml

    End Function

    Public Overridable Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Deserializes workflow markup into an BooleanToleranceCriterion object
    ''' </summary>
    ''' <param name="xml">string workflow markup to deserialize</param>
    ''' <param name="obj">Output BooleanToleranceCriterion object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As BooleanToleranceCriterion, ByRef exception As System.Exception) As Boolean

        exception = Nothing
        obj = Nothing
        Try
            ' Failures are caught below, and obj was already set to Nothing.
            obj = BooleanToleranceCriterion.Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
        End Try

        Return False

    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As BooleanToleranceCriterion) As Boolean
        Dim exception As System.Exception = Nothing
        Return BooleanToleranceCriterion.Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Core string parser for this class.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As BooleanToleranceCriterion
        Dim sri As StringReader = Nothing
        Try
            sri = New StringReader(xml)
            ' Malformed or mismatched XML throws InvalidOperationException from the serializer. A
            ' ToleranceValue text outside the Boolean forms fails the same way.
            Return CType(Serializer.Deserialize(xmlTextReader.Create(sri)), BooleanToleranceCriterion)
        Finally
            If (Not sri Is Nothing) Then
                sri.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Serializer for BooleanToleranceCriterion, created on first use and reused by all later
    ''' calls.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New XmlSerializer(GetType(BooleanToleranceCriterion))
            End If

            Return sSerializer
        End Get
    End Property
    Private Shared sSerializer As XmlSerializer
#End Region

#Region "SaveToFile/LoadFromFile"
    ''' <summary>
    ''' Returns False instead of throwing, with the cause in exception.
    ''' </summary>
    Public Overridable Function SaveToFile(ByVal fileName As String, _
        ByVal encoding As System.Text.Encoding, _
        ByRef exception As System.Exception) As Boolean

        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
        End Try

        Return False

    End Function

    Public Overridable Function SaveToFile(ByVal fileName As String, _
        ByRef exception As System.Exception) As Boolean

        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)

    End Function

    Public Overridable Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Core save: serialize, then create or overwrite the file in the same encoding.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String, _
        ByVal encoding As System.Text.Encoding)

        Dim streamWriter As StreamWriter = Nothing
        Try

            Dim xml As String = Serialize(encoding)

            ' In the given encoding, overwriting any existing file.
            streamWriter = New StreamWriter(fileName, False, encoding)
            ' Writes the string plus a line terminator.
            streamWriter.WriteLine(xml)
            streamWriter.Close()

        Finally
            If (Not streamWriter Is Nothing) Then
                streamWriter.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Non-throwing load, with both outputs cleared first.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, _
        ByVal encoding As System.Text.Encoding, _
        ByRef obj As BooleanToleranceCriterion, _
        ByRef exception As System.Exception) As Boolean

        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
        End Try

        Return False

    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, _
        ByRef obj As BooleanToleranceCriterion, _
        ByRef exception As System.Exception) As Boolean

        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, _
        ByRef obj As BooleanToleranceCriterion) As Boolean

        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)

    End Function

    ''' <summary>
    ''' Throwing load with UTF8 as the fallback.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As BooleanToleranceCriterion

        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)

    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, _
        ByVal encoding As System.Text.Encoding) As BooleanToleranceCriterion

        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' Needs an existing file and opens it read-only.
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(file, encoding)

            Dim xml As String = sr.ReadToEnd()

            sr.Close()
            file.Close()

            ' Returns the parsed object; Finally still releases the stream and reader on every
            ' path.
            Return Deserialize(xml)

        Finally
            If (Not file Is Nothing) Then
                file.Dispose()
            End If

            If (Not sr Is Nothing) Then
                sr.Dispose()
            End If
        End Try

    End Function
#End Region
End Class

''' <summary>
''' Tolerance type whose criterion is a NaturalLanguageToleranceCriterion, serialized under a root
''' named Tol_Textual with the criterion nested as a child element.
''' </summary>
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Tol_Textual
    Inherits Tolerance
    
    ''' <summary>
    ''' Backing field for Criterion.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private criterionField As NaturalLanguageToleranceCriterion
    
    ''' <summary>
    ''' This class's serializer writes the nested criterion as a child element named Criterion. It
    ''' does not go through the criterion type's own Serialize method, and that type's root
    ''' attribute does not set the name here.
    ''' </summary>
    Public Property Criterion() As NaturalLanguageToleranceCriterion
        Get
            Return Me.criterionField
        End Get
        Set
            Me.criterionField = value
        End Set
    End Property
    
#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Serializes current Tol_Textual object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Function Serialize(encoding As System.Text.Encoding) As String

        Dim xml As String
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing
        Try
            ms = New MemoryStream()
            ' Создание сеттера
            Dim [set] As XmlWriterSettings = New XmlWriterSettings()
            ' Указание кодировки
            [set].Encoding = encoding
            Dim writer As XmlWriter = xmlTextWriter.Create(ms, [set])

            ' The whole object graph, including the nested criterion, goes through the one
            ' Tol_Textual serializer.
            Serializer.Serialize(writer, Me)

            ms.Seek(0, SeekOrigin.Begin)
            ' Decoding follows a byte order mark, otherwise the encoding argument.
            sr = New StreamReader(ms, encoding)

            xml = sr.ReadToEnd()

        Finally
            If (Not sr Is Nothing) Then
                sr.Dispose()
            End If

            If Not ms Is Nothing Then
                ms.Dispose()
            End If
        End Try

        Return xml

    End Function

    Public Overridable Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Deserializes workflow markup into an Tol_Textual object
    ''' </summary>
    ''' <param name="xml">string workflow markup to deserialize</param>
    ''' <param name="obj">Output Tol_Textual object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Tol_Textual, ByRef exception As System.Exception) As Boolean

        exception = Nothing
        obj = Nothing
        Try
            ' Exceptions from parsing land in the Catch below.
            obj = Tol_Textual.Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
        End Try

        Return False

    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Tol_Textual) As Boolean
        Dim exception As System.Exception = Nothing
        Return Tol_Textual.Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Throwing parser; the root must be Tol_Textual in the declared namespace.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As Tol_Textual
        Dim sri As StringReader = Nothing
        Try
            sri = New StringReader(xml)
            Return CType(Serializer.Deserialize(xmlTextReader.Create(sri)), Tol_Textual)
        Finally
            If (Not sri Is Nothing) Then
                sri.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' First use builds a serializer for Tol_Textual that also covers the nested criterion type;
    ''' later calls reuse it.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New XmlSerializer(GetType(Tol_Textual))
            End If

            Return sSerializer
        End Get
    End Property
    Private Shared sSerializer As XmlSerializer
#End Region

#Region "SaveToFile/LoadFromFile"
    ''' <summary>
    ''' Non-throwing save: False with exception set on failure.
    ''' </summary>
    Public Overridable Function SaveToFile(ByVal fileName As String, _
        ByVal encoding As System.Text.Encoding, _
        ByRef exception As System.Exception) As Boolean

        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
        End Try

        Return False

    End Function

    Public Overridable Function SaveToFile(ByVal fileName As String, _
        ByRef exception As System.Exception) As Boolean

        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)

    End Function

    Public Overridable Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Core save for Tol_Textual.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String, _
        ByVal encoding As System.Text.Encoding)

        Dim streamWriter As StreamWriter = Nothing
        Try

            Dim xml As String = Serialize(encoding)

            ' In the given encoding, overwriting any existing file.
            streamWriter = New StreamWriter(fileName, False, encoding)
            streamWriter.WriteLine(xml)
            streamWriter.Close()

        Finally
            If (Not streamWriter Is Nothing) Then
                streamWriter.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Non-throwing load; obj stays Nothing unless parsing succeeds.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, _
        ByVal encoding As System.Text.Encoding, _
        ByRef obj As Tol_Textual, _
        ByRef exception As System.Exception) As Boolean

        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
        End Try

        Return False

    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, _
        ByRef obj As Tol_Textual, _
        ByRef exception As System.Exception) As Boolean

        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, _
        ByRef obj As Tol_Textual) As Boolean

        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)

    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As Tol_Textual

        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)

    End Function

    ''' <summary>
    ''' Core load: full file read, streams closed, then Deserialize.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, _
        ByVal encoding As System.Text.Encoding) As Tol_Textual

        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(file, encoding)

            Dim xml As String = sr.ReadToEnd()

            sr.Close()
            file.Close()

            ' Parsing after the streams are closed leaves the file free during deserialization.
            Return Deserialize(xml)

        Finally
            If (Not file Is Nothing) Then
                file.Dispose()
            End If

            If (Not sr Is Nothing) Then
                sr.Dispose()
            End If
        End Try

    End Function
#End Region
End Class

''' <summary>
''' Abstract base for size tolerances. The XmlInclude list lets its serializer write and read the
''' five listed subclasses, and an xsi:type attribute on the Tol_Size root records which one.
''' </summary>
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_LinearSize)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_Distance)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_Diameter)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_Angle)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_AngularSize))>  _
Public MustInherit Class Tol_Size
    Inherits Tolerance
    
    ''' <summary>
    ''' Backing field for the interval criterion.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private criterionField As IntervalToleranceCriterion
    
    ''' <summary>
    ''' Holds an IntervalToleranceCriterion, which this class's serializer writes as a nested
    ''' Criterion element carrying the InOut text and both bounds.
    ''' </summary>
    Public Property Criterion() As IntervalToleranceCriterion
        Get
            Return Me.criterionField
        End Get
        Set
            Me.criterionField = value
        End Set
    End Property
    
#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Serializes current Tol_Size object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Function Serialize(encoding As System.Text.Encoding) As String

        Dim xml As String
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing
        Try
            ms = New MemoryStream()
            ' Создание сеттера
            Dim [set] As XmlWriterSettings = New XmlWriterSettings()
            ' Указание кодировки
            [set].Encoding = encoding
            ' Same writer setup; the encoding fixes the declaration and the bytes.
            Dim writer As XmlWriter = xmlTextWriter.Create(ms, [set])

            ' Tol_Size cannot be instantiated, so Me is always a subclass. The serializer handles
            ' it when that subclass is one of the XmlInclude types and throws
            ' InvalidOperationException for any other. For example, a Tol_Diameter is written as a
            ' Tol_Size root with xsi:type naming Tol_Diameter.
            Serializer.Serialize(writer, Me)

            ms.Seek(0, SeekOrigin.Begin)
            ' Decoding follows a byte order mark, otherwise the encoding argument.
            sr = New StreamReader(ms, encoding)

            xml = sr.ReadToEnd()

        Finally
            If (Not sr Is Nothing) Then
                sr.Dispose()
            End If

            If Not ms Is Nothing Then
                ms.Dispose()
            End If
        End Try

        Return xml

    End Function

    Public Overridable Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Deserializes workflow markup into an Tol_Size object
    ''' </summary>
    ''' <param name="xml">string workflow markup to deserialize</param>
    ''' <param name="obj">Output Tol_Size object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Tol_Size, ByRef exception As System.Exception) As Boolean

        exception = Nothing
        obj = Nothing
        Try
            ' Catches failures, including input whose xsi:type names no included type.
            obj = Tol_Size.Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
        End Try

        Return False

    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Tol_Size) As Boolean
        Dim exception As System.Exception = Nothing
        Return Tol_Size.Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Returns the concrete subclass named by xsi:type, typed as Tol_Size.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As Tol_Size
        Dim sri As StringReader = Nothing
        Try
            sri = New StringReader(xml)
            ' The cast succeeds for every included subclass. A root without xsi:type asks for the
            ' abstract type itself, which the serializer cannot create and reports as
            ' InvalidOperationException.
            Return CType(Serializer.Deserialize(xmlTextReader.Create(sri)), Tol_Size)
        Finally
            If (Not sri Is Nothing) Then
                sri.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Serializer for Tol_Size, created on first use. Building it also processes the included
    ''' subclasses, and the one instance is reused for all of them.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New XmlSerializer(GetType(Tol_Size))
            End If

            Return sSerializer
        End Get
    End Property
    Private Shared sSerializer As XmlSerializer
#End Region

#Region "SaveToFile/LoadFromFile"
    ''' <summary>
    ''' Non-throwing save.
    ''' </summary>
    Public Overridable Function SaveToFile(ByVal fileName As String, _
        ByVal encoding As System.Text.Encoding, _
        ByRef exception As System.Exception) As Boolean

        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
        End Try

        Return False

    End Function

    Public Overridable Function SaveToFile(ByVal fileName As String, _
        ByRef exception As System.Exception) As Boolean

        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)

    End Function

    Public Overridable Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Core save; the written file has a Tol_Size root whatever subclass is saved.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String, _
        ByVal encoding As System.Text.Encoding)

        Dim streamWriter As StreamWriter = Nothing
        Try

            Dim xml As String = Serialize(encoding)

            ' In the given encoding, overwriting any existing file.
            streamWriter = New StreamWriter(fileName, False, encoding)
            streamWriter.WriteLine(xml)
            streamWriter.Close()

        Finally
            If (Not streamWriter Is Nothing) Then
                streamWriter.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Non-throwing load; on success it returns the subclass instance typed as Tol_Size.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, _
        ByVal encoding As System.Text.Encoding, _
        ByRef obj As Tol_Size, _
        ByRef exception As System.Exception) As Boolean

        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
        End Try

        Return False

    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, _
        ByRef obj As Tol_Size, _
        ByRef exception As System.Exception) As Boolean

        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, _
        ByRef obj As Tol_Size) As Boolean

        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)

    End Function

    ''' <summary>
    ''' Throwing load with UTF8 as the fallback.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As Tol_Size

        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)

    End Function

    ''' <summary>
    ''' Core load for any included subclass.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, _
        ByVal encoding As System.Text.Encoding) As Tol_Size

        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(file, encoding)

            Dim xml As String = sr.ReadToEnd()

            sr.Close()
            file.Close()

            ' Deserialize picks the subclass from the document, so a file saved from a Tol_Angle
            ' loads back as a Tol_Angle.
            Return Deserialize(xml)

        Finally
            If (Not file Is Nothing) Then
                file.Dispose()
            End If

            If (Not sr Is Nothing) Then
                sr.Dispose()
            End If
        End Try

    End Function
#End Region
End Class
