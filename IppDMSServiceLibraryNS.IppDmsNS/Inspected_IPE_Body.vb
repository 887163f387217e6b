' Maps hole and freeform objects to and from XML in the inspection-plusplus.org namespace, and
' each class repeats the same save and load code. Each class builds one XmlSerializer for its own
' type the first time it is needed. Serialize writes the object through that serializer into a
' memory stream and decodes the bytes back into a string, and SaveToFile writes that string to
' disk. Deserialize parses a string through the same serializer, and LoadFromFile reads a whole
' file into a string and passes it to Deserialize. The Boolean overloads turn any exception into a
' False result, and the short overloads fill in UTF-8.
Option Strict Off
Option Explicit On

Imports System.Xml.XPath

Imports Common.PCDWrapper
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text

''' <summary>
''' A rectangular hole
''' </summary>
<System.Serializable(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.inspection-plusplus.org"), _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.inspection-plusplus.org", IsNullable:=False),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_RoundedRectangularHole))>
Public Class Inspected_IPE_RectangularHole
    Inherits Inspected_IPE_Hole

    ''' <summary>
    ''' Backing store for Length; the XmlSerializer reaches it only through the public Length
    ''' property, because it works on public members.
    ''' </summary>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private lengthField As Double

    ''' <summary>
    ''' Defaults to False, so a new object leaves Length out of the XML until LengthSpecified is
    ''' set; after a load it is True only if the input carried a Length value.
    ''' </summary>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private lengthFieldSpecified As Boolean

    ''' <summary>
    ''' Backing store for Width, defaulting to 0.0; while WidthSpecified is False, the output looks
    ''' the same whether Width holds a value or was never set, because neither is written.
    ''' </summary>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private widthField As Double

    ''' <summary>
    ''' Works like lengthFieldSpecified but for Width; the two flags are independent, so one object
    ''' can emit Length without Width, or Width without Length.
    ''' </summary>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private widthFieldSpecified As Boolean

    '''<remarks/>
    Public Property Length() As Double
        Get
            ' Returns the stored value whatever LengthSpecified holds, so reading 0.0 here does
            ' not tell a caller whether the input contained a length.
            Return Me.lengthField
        End Get
        Set(ByVal value As Double)
            ' Setting a value does not set LengthSpecified; for example, Length = 12.5 alone still
            ' produces XML with no Length, so callers must also set LengthSpecified = True.
            Me.lengthField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property LengthSpecified() As Boolean
        Get
            ' XmlIgnore keeps this flag out of the XML itself; the serializer still reads it
            ' through the naming pattern XSpecified paired with X to decide whether Length is
            ' emitted.
            Return Me.lengthFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            ' Setting True while Length was never assigned emits the default 0.0.
            Me.lengthFieldSpecified = value
        End Set
    End Property

    '''<remarks/>
    Public Property Width() As Double
        Get
            ' Returned whatever WidthSpecified holds, the same as Length.
            Return Me.widthField
        End Get
        Set(ByVal value As Double)
            Me.widthField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property WidthSpecified() As Boolean
        Get
            Return Me.widthFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            ' Clearing the flag after a load drops Width from the next Serialize or SaveToFile
            ' output, even though widthField keeps its value.
            Me.widthFieldSpecified = value
        End Set
    End Property

    '---------------------------------------------------------------------------
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    '---------------------------------------------------------------------------
    Private Shared ReadOnly Property Serializer As System.Xml.Serialization.XmlSerializer
        Get
            ' The serializer is built only on first use, because constructing an XmlSerializer is
            ' costly; the shared field then serves every later call from this class.
            If (sSerializer Is Nothing) Then
                ' Typed to this class, so the root element it reads and writes is
                ' Inspected_IPE_RectangularHole; the XmlInclude on the class also lets it handle
                ' Inspected_IPE_RoundedRectangularHole instances, marked with xsi:type.
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_RectangularHole))
            End If
            Return sSerializer
        End Get
    End Property

    '---------------------------------------------------------------------------
    Public Overridable Overloads Function Serialize(ByVal encoding As System.Text.Encoding) As String
        ' Assigned only when ReadToEnd succeeds; any earlier failure leaves the method through the
        ' exception, so the Return is reached only with a value.
        Dim xmlString As String
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing

        ' Writing to bytes rather than to a string writer lets the encoding argument control the
        ' encoding name written in the XML declaration.
        Try
            ms = New MemoryStream()
            ' Only Encoding is changed; the other settings keep their defaults, so the output has
            ' an XML declaration and no indentation.
            Dim xwSettings As New XmlWriterSettings()
            '
            xwSettings.Encoding = encoding
            Dim xw As XmlWriter = XmlWriter.Create(ms, xwSettings)
            '
            Serializer.Serialize(xw, Me)
            '
            ms.Seek(0, SeekOrigin.Begin)

            ' The stream was rewound just before this line, because after serialization its
            ' position is at the end and ReadToEnd would otherwise return an empty string;
            ' decoding with the writer's encoding keeps the text intact.
            sr = New StreamReader(ms, encoding)
            ' Example: with Encoding.Unicode the bytes are UTF-16 and the declaration reads
            ' encoding="utf-16"; the returned string keeps that declaration text even though it is
            ' now an ordinary .NET string.
            xmlString = sr.ReadToEnd()

        Finally
            '
            If (sr IsNot Nothing) Then
                ' Disposing the reader also closes ms, so the later ms.Dispose has no further
                ' effect; the Nothing checks cover a constructor that failed before its variable
                ' was assigned.
                sr.Dispose()
            End If
            '
            If (ms IsNot Nothing) Then
                ms.Dispose()
            End If
        End Try

        Return xmlString
    End Function

    '---------------------------------------------------------------------------
    Public Overridable Overloads Function Serialize() As String
        ' UTF-8 is the encoding the short overloads here fall back to, so strings and files made
        ' without an explicit encoding match the default load path.
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    '---------------------------------------------------------------------------
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_RectangularHole, ByRef exception As System.Exception) As Boolean
        ' Both out values are cleared first, so on failure the caller always sees obj = Nothing
        ' next to the captured exception.
        exception = Nothing
        obj = Nothing
        Try
            ' Any exception from parsing, including malformed XML or a Nothing xml argument, is
            ' caught below and reported through exception instead of being thrown.
            obj = Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
        End Try

        Return False
    End Function

    '---------------------------------------------------------------------------
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_RectangularHole) As Boolean
        ' The exception is captured into a local and dropped, so this overload reports only
        ' success or failure.
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    '---------------------------------------------------------------------------
    Public Shared Function Deserialize(ByVal xml As String) As Inspected_IPE_RectangularHole
        Dim sr As StringReader = Nothing
        Try
            ' A Nothing xml makes StringReader throw ArgumentNullException before sr is assigned,
            ' so the Finally has nothing to dispose.
            sr = New StringReader(xml)
            ' The root element must be this type's element, or the serializer throws
            ' InvalidOperationException; because of the XmlInclude, a root carrying xsi:type for
            ' the rounded subclass yields an Inspected_IPE_RoundedRectangularHole, which CType
            ' accepts as a subtype.
            Dim obj As Inspected_IPE_RectangularHole = _
                CType(Serializer.Deserialize(XmlReader.Create(sr)), Inspected_IPE_RectangularHole)
            Return obj
        Finally
            If (sr IsNot Nothing) Then
                sr.Dispose()
            End If
        End Try
    End Function

    '---------------------------------------------------------------------------
    Public Overridable Overloads Function SaveToFile( _
       ByVal fileName As String, _
       ByVal encoding As System.Text.Encoding, _
       ByRef exception As System.Exception) As Boolean

        ' If serialization fails, no file is touched; if the failure comes after the StreamWriter
        ' opens the file, the file may already exist with partial or no content.
        exception = Nothing
        Try
            ' Overload resolution binds this to the Sub that takes exactly a file name and an
            ' encoding.
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
        End Try
        Return False
    End Function

    '---------------------------------------------------------------------------
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    '---------------------------------------------------------------------------
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        ' Writes UTF-8; Encoding.UTF8 makes the StreamWriter put a byte order mark at the start of
        ' the file.
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    '---------------------------------------------------------------------------
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As StreamWriter = Nothing
        Try
            ' The XML is built before the file is opened, so a serialization error leaves any
            ' existing file at fileName unchanged.
            Dim xml As String = Serialize(encoding)
            ' The bytes on disk are in the encoding argument. It also reaches
            ' Serialize, so it sets the encoding named in the XML declaration as well as how the
            ' file is written.
            sw = New StreamWriter(fileName, False, encoding)
            ' WriteLine adds a line terminator after the document, so the file ends with a newline
            ' that the string from Serialize did not have.
            sw.WriteLine(xml)
            ' Close flushes the buffered text to disk; the Dispose in Finally then has no further
            ' effect, and on an error path it is the only close.
            sw.Close()
        Finally
            If (sw IsNot Nothing) Then
                sw.Dispose()
            End If
        End Try
    End Sub

    '---------------------------------------------------------------------------
    Public Shared Function LoadFromFile( _
            ByVal fileName As String, _
            ByVal encoding As System.Text.Encoding, _
            ByRef obj As Inspected_IPE_RectangularHole, _
            ByRef exception As System.Exception) As Boolean

        ' Same contract as the Deserialize wrapper: outputs are cleared first, and obj stays
        ' Nothing on any failure, including a missing file.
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

    '---------------------------------------------------------------------------
    Public Shared Function LoadFromFile( _
            ByVal fileName As String, _
            ByRef obj As Inspected_IPE_RectangularHole, _
            ByRef exception As System.Exception) As Boolean

        ' Fills in UTF-8 and delegates to the four-argument overload.
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    '---------------------------------------------------------------------------
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_RectangularHole) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    '---------------------------------------------------------------------------
    Public Shared Function LoadFromFile(ByVal fileName As String) As Inspected_IPE_RectangularHole
        ' UTF-8 matches what SaveToFile writes by default.
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    '---------------------------------------------------------------------------
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Inspected_IPE_RectangularHole
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' FileMode.Open requires the file to exist and throws FileNotFoundException otherwise;
            ' FileAccess.Read asks only for read access.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            ' The encoding argument is only a fallback: this StreamReader constructor also checks
            ' for a byte order mark, so a file saved with Encoding.Unicode is decoded as UTF-16
            ' even when UTF-8 is passed.
            sr = New StreamReader(fs, encoding)
            ' The whole file is read into memory before parsing starts.
            Dim xml As String = sr.ReadToEnd()
            ' Both are closed before Deserialize runs, so the file handle is released even if
            ' parsing then fails.
            sr.Close()
            '
            fs.Close()
            '
            Return Deserialize(xml)
        Finally
            '
            If (fs IsNot Nothing) Then
                ' On an error before the explicit Close calls, these disposals are what release
                ' the file handle.
                fs.Dispose()
            End If
            '
            If (sr IsNot Nothing) Then
                sr.Dispose()
            End If
        End Try
    End Function

End Class

''' <summary>
''' A rectangular hole with rounded corners
''' </summary>
<System.Serializable(),
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.inspection-plusplus.org"), _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.inspection-plusplus.org", IsNullable:=False)> _
Public Class Inspected_IPE_RoundedRectangularHole
    Inherits Inspected_IPE_RectangularHole

    ''' <summary>
    ''' Backing store for CornerRadius; together with the inherited Length and Width, it makes up
    ''' the dimensions this subclass carries.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private cornerRadiusField As Double

    ''' <summary>
    ''' Defaults to False, so CornerRadius is left out of the output unless set; the inherited
    ''' Length and Width flags work the same way and independently of it.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private cornerRadiusFieldSpecified As Boolean

    '''<remarks/>
    Public Property CornerRadius() As Double
        Get
            ' Returns 0.0 both for an unset radius and for an explicit zero; CornerRadiusSpecified
            ' is the only way to tell them apart.
            Return Me.cornerRadiusField
        End Get
        Set(ByVal value As Double)
            ' No range check is made, so any Double, including a negative value, is stored and
            ' serialized as given.
            Me.cornerRadiusField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property CornerRadiusSpecified() As Boolean
        Get
            Return Me.cornerRadiusFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            ' The serializer sets this to True when the input contains CornerRadius.
            Me.cornerRadiusFieldSpecified = value
        End Set
    End Property

    '---------------------------------------------------------------------------
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    '---------------------------------------------------------------------------
    Private Shared ReadOnly Property Serializer As System.Xml.Serialization.XmlSerializer
        Get
            ' This class keeps its own shared field rather than the base one, which is Private;
            ' the serializer is built for this subclass, so its root element is
            ' Inspected_IPE_RoundedRectangularHole.
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_RoundedRectangularHole))
            End If
            Return sSerializer
        End Get
    End Property

    '---------------------------------------------------------------------------
    Public Overridable Overloads Function Serialize(ByVal encoding As System.Text.Encoding) As String
        ' Declared Overloads rather than Overrides, so this version runs only through a reference
        ' typed as this class; through a base-typed reference, the base Serialize runs and uses
        ' the base serializer, which writes this object with xsi:type.
        Dim xmlString As String
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing

        Try
            ms = New MemoryStream()
            Dim xwSettings As New XmlWriterSettings()
            '
            xwSettings.Encoding = encoding
            Dim xw As XmlWriter = XmlWriter.Create(ms, xwSettings)
            '
            Serializer.Serialize(xw, Me)
            '
            ms.Seek(0, SeekOrigin.Begin)

            ' The rewound bytes are decoded with the writer's encoding, as in the base class.
            sr = New StreamReader(ms, encoding)
            xmlString = sr.ReadToEnd()

        Finally
            '
            If (sr IsNot Nothing) Then
                sr.Dispose()
            End If
            '
            If (ms IsNot Nothing) Then
                ms.Dispose()
            End If
        End Try

        Return xmlString
    End Function

    '---------------------------------------------------------------------------
    Public Overridable Overloads Function Serialize() As String
        ' Falls back to UTF-8, matching this class's other short overloads.
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    '---------------------------------------------------------------------------
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_RoundedRectangularHole, ByRef exception As System.Exception) As Boolean
        ' Outputs are cleared first, so a failure always leaves obj = Nothing.
        exception = Nothing
        obj = Nothing
        Try
            ' Binds to this class's one-argument Deserialize rather than the base one, because the
            ' same-signature Shared member here hides the inherited one.
            obj = Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
        End Try

        Return False
    End Function

    '---------------------------------------------------------------------------
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_RoundedRectangularHole) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    '---------------------------------------------------------------------------
    Public Shared Function Deserialize(ByVal xml As String) As Inspected_IPE_RoundedRectangularHole
        Dim sr As StringReader = Nothing
        Try
            ' Handles Nothing the same way as the base: a Nothing xml throws before sr is set.
            sr = New StringReader(xml)
            ' The root must be Inspected_IPE_RoundedRectangularHole; XML written through the base
            ' serializer has the base root element with xsi:type and is rejected here, while the
            ' base class's Deserialize accepts it and returns an instance of this type.
            Dim obj As Inspected_IPE_RoundedRectangularHole = _
                CType(Serializer.Deserialize(XmlReader.Create(sr)), Inspected_IPE_RoundedRectangularHole)
            Return obj
        Finally
            If (sr IsNot Nothing) Then
                sr.Dispose()
            End If
        End Try
    End Function

    '---------------------------------------------------------------------------
    Public Overridable Overloads Function SaveToFile( _
       ByVal fileName As String, _
       ByVal encoding As System.Text.Encoding, _
       ByRef exception As System.Exception) As Boolean

        ' Wraps the throwing overload so that no exception escapes; the Boolean is the only sign
        ' of failure.
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
        End Try
        Return False
    End Function

    '---------------------------------------------------------------------------
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    '---------------------------------------------------------------------------
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        ' Writes a UTF-8 file that starts with a byte order mark, as in the base class.
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    '---------------------------------------------------------------------------
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As StreamWriter = Nothing
        Try
            ' Serialization runs before the file is opened, so a failure here leaves an existing
            ' file as it was.
            Dim xml As String = Serialize(encoding)
            ' The file is written in the encoding argument, which also changes the declaration
            ' text.
            sw = New StreamWriter(fileName, False, encoding)
            ' The line terminator added here follows the closing tag of the document.
            sw.WriteLine(xml)
            sw.Close()
        Finally
            If (sw IsNot Nothing) Then
                sw.Dispose()
            End If
        End Try
    End Sub

    '---------------------------------------------------------------------------
    Public Shared Function LoadFromFile( _
            ByVal fileName As String, _
            ByVal encoding As System.Text.Encoding, _
            ByRef obj As Inspected_IPE_RoundedRectangularHole, _
            ByRef exception As System.Exception) As Boolean

        ' Clears both outputs before trying, so obj is Nothing whenever False is returned.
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

    '---------------------------------------------------------------------------
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_RoundedRectangularHole, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    '---------------------------------------------------------------------------
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_RoundedRectangularHole) As Boolean
        ' Discards the captured exception; only the Boolean result reaches the caller.
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    '---------------------------------------------------------------------------
    Public Shared Function LoadFromFile(ByVal fileName As String) As Inspected_IPE_RoundedRectangularHole
        ' UTF-8 is only the fallback; a byte order mark in the file still takes precedence.
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    '---------------------------------------------------------------------------
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Inspected_IPE_RoundedRectangularHole
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' Throws FileNotFoundException when fileName does not exist, which the Boolean
            ' overloads turn into False.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs, encoding)
            ' The whole file is read into one string, which is then handed to this class's
            ' Deserialize.
            Dim xml As String = sr.ReadToEnd()
            ' Closing before parsing frees the file while the XML is parsed.
            sr.Close()
            '
            fs.Close()
            '
            Return Deserialize(xml)
        Finally
            '
            If (fs IsNot Nothing) Then
                fs.Dispose()
            End If
            '
            If (sr IsNot Nothing) Then
                sr.Dispose()
            End If
        End Try
    End Function

End Class

''' <summary>
''' An oblong hole
''' </summary>
<System.Serializable(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.inspection-plusplus.org"), _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.inspection-plusplus.org", IsNullable:=False)> _
Public Class Inspected_IPE_OblongHole
    Inherits Inspected_IPE_Hole

    ''' <summary>
    ''' Backing store for Length; this class has its own copy rather than sharing the rectangular
    ''' one, because both derive directly from Inspected_IPE_Hole.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private lengthField As Double

    ''' <summary>
    ''' False by default, so Length is omitted from the output until it is set or a load finds it in
    ''' the input.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private lengthFieldSpecified As Boolean

    ''' <summary>
    ''' Backing store for Width; no relation to Length is enforced, so a Width larger than Length is
    ''' stored as given.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private widthField As Double

    ''' <summary>
    ''' Independent of lengthFieldSpecified; each dimension is emitted according to its own flag.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private widthFieldSpecified As Boolean

    '''<remarks/>
    Public Property Length() As Double
        Get
            Return Me.lengthField
        End Get
        Set(ByVal value As Double)
            ' Assigning a value does not set LengthSpecified.
            Me.lengthField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property LengthSpecified() As Boolean
        Get
            ' XmlIgnore hides the flag itself from the XML; the serializer reads it through the
            ' XSpecified naming pattern to decide whether Length is written.
            Return Me.lengthFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.lengthFieldSpecified = value
        End Set
    End Property

    '''<remarks/>
    Public Property Width() As Double
        Get
            Return Me.widthField
        End Get
        Set(ByVal value As Double)
            ' Example: Width = 4 with WidthSpecified False serializes with no Width, and loading
            ' that XML back gives Width = 0.
            Me.widthField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property WidthSpecified() As Boolean
        Get
            Return Me.widthFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.widthFieldSpecified = value
        End Set
    End Property

    '---------------------------------------------------------------------------
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    '---------------------------------------------------------------------------
    Private Shared ReadOnly Property Serializer As System.Xml.Serialization.XmlSerializer
        Get
            ' Built once for this class; with no XmlInclude on this class, the root element it
            ' reads and writes is Inspected_IPE_OblongHole.
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_OblongHole))
            End If
            Return sSerializer
        End Get
    End Property

    '---------------------------------------------------------------------------
    Public Overridable Overloads Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim xmlString As String
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing

        Try
            ' Buffering in memory lets the encoding argument control both the bytes and the
            ' declaration text.
            ms = New MemoryStream()
            Dim xwSettings As New XmlWriterSettings()
            '
            xwSettings.Encoding = encoding
            Dim xw As XmlWriter = XmlWriter.Create(ms, xwSettings)
            '
            Serializer.Serialize(xw, Me)
            '
            ms.Seek(0, SeekOrigin.Begin)

            ' The position was set back to 0 just above; without that, ReadToEnd would start after
            ' the last written byte and return an empty string.
            sr = New StreamReader(ms, encoding)
            xmlString = sr.ReadToEnd()

        Finally
            '
            If (sr IsNot Nothing) Then
                ' Closing the reader closes ms too, so the ms.Dispose below has no further effect.
                sr.Dispose()
            End If
            '
            If (ms IsNot Nothing) Then
                ms.Dispose()
            End If
        End Try

        Return xmlString
    End Function

    '---------------------------------------------------------------------------
    Public Overridable Overloads Function Serialize() As String
        ' Uses UTF-8, the default encoding for this class.
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    '---------------------------------------------------------------------------
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_OblongHole, ByRef exception As System.Exception) As Boolean
        ' Outputs are reset first, so obj is Nothing on any failure.
        exception = Nothing
        obj = Nothing
        Try
            ' The Catch below takes every exception type, not only XML format errors.
            obj = Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
        End Try

        Return False
    End Function

    '---------------------------------------------------------------------------
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_OblongHole) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    '---------------------------------------------------------------------------
    Public Shared Function Deserialize(ByVal xml As String) As Inspected_IPE_OblongHole
        Dim sr As StringReader = Nothing
        Try
            ' XmlReader.Create over a StringReader ignores the encoding named in the declaration,
            ' because the text is already decoded, so a string from Serialize(Encoding.Unicode)
            ' loads as well.
            sr = New StringReader(xml)
            ' The root must be the Inspected_IPE_OblongHole element in the inspection-plusplus.org
            ' namespace; otherwise the serializer throws InvalidOperationException.
            Dim obj As Inspected_IPE_OblongHole = _
                CType(Serializer.Deserialize(XmlReader.Create(sr)), Inspected_IPE_OblongHole)
            Return obj
        Finally
            If (sr IsNot Nothing) Then
                sr.Dispose()
            End If
        End Try
    End Function

    '---------------------------------------------------------------------------
    Public Overridable Overloads Function SaveToFile( _
       ByVal fileName As String, _
       ByVal encoding As System.Text.Encoding, _
       ByRef exception As System.Exception) As Boolean

        ' Turns an exception from serializing or writing into a False result.
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
        End Try
        Return False
    End Function

    '---------------------------------------------------------------------------
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    '---------------------------------------------------------------------------
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        ' Writes UTF-8 with a byte order mark at the start of the file.
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    '---------------------------------------------------------------------------
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As StreamWriter = Nothing
        Try
            ' The XML is built before the file is opened, so an existing file stays unchanged if
            ' serialization fails.
            Dim xml As String = Serialize(encoding)
            ' The bytes on disk are in the encoding that was passed.
            sw = New StreamWriter(fileName, False, encoding)
            sw.WriteLine(xml)
            ' Flushes and closes the file; the Dispose in Finally covers the error path.
            sw.Close()
        Finally
            If (sw IsNot Nothing) Then
                sw.Dispose()
            End If
        End Try
    End Sub

    '---------------------------------------------------------------------------
    Public Shared Function LoadFromFile( _
            ByVal fileName As String, _
            ByVal encoding As System.Text.Encoding, _
            ByRef obj As Inspected_IPE_OblongHole, _
            ByRef exception As System.Exception) As Boolean

        ' Outputs are cleared first; a missing or unparsable file yields False with obj = Nothing.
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

    '---------------------------------------------------------------------------
    Public Shared Function LoadFromFile( _
            ByVal fileName As String, _
            ByRef obj As Inspected_IPE_OblongHole, _
            ByRef exception As System.Exception) As Boolean

        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    '---------------------------------------------------------------------------
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_OblongHole) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    '---------------------------------------------------------------------------
    Public Shared Function LoadFromFile(ByVal fileName As String) As Inspected_IPE_OblongHole
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    '---------------------------------------------------------------------------
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Inspected_IPE_OblongHole
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' Opens the file for reading only and requires that it already exist.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            ' A byte order mark in the file overrides the encoding argument.
            sr = New StreamReader(fs, encoding)
            Dim xml As String = sr.ReadToEnd()
            ' The reader and stream are closed before parsing, which releases the file early.
            sr.Close()
            '
            fs.Close()
            '
            Return Deserialize(xml)
        Finally
            '
            If (fs IsNot Nothing) Then
                fs.Dispose()
            End If
            '
            If (sr IsNot Nothing) Then
                sr.Dispose()
            End If
        End Try
    End Function

End Class

''' <remarks/>
''' <summary>
''' base class for freeform elements.
''' </summary>
<System.Serializable(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.inspection-plusplus.org"), _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.inspection-plusplus.org", IsNullable:=False),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_Face)), _
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_Curve))>
Public MustInherit Class Inspected_IPE_Freeform
    Inherits Inspected_IPE_Geometric

    '---------------------------------------------------------------------------
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    '---------------------------------------------------------------------------
    Private Shared ReadOnly Property Serializer As System.Xml.Serialization.XmlSerializer
        Get
            ' The class is MustInherit, so Me in Serialize is always a subclass instance; the
            ' XmlInclude entries for Inspected_IPE_Face and Inspected_IPE_Curve let this
            ' serializer write those with xsi:type on the Inspected_IPE_Freeform root.
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_Freeform))
            End If
            Return sSerializer
        End Get
    End Property

    '---------------------------------------------------------------------------
    Public Overridable Overloads Function Serialize(ByVal encoding As System.Text.Encoding) As String
        ' An instance of a subclass not named in XmlInclude would make the serializer throw
        ' InvalidOperationException, so the call never returns for it.
        Dim xmlString As String
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing

        Try
            ms = New MemoryStream()
            Dim xwSettings As New XmlWriterSettings()
            '
            xwSettings.Encoding = encoding
            Dim xw As XmlWriter = XmlWriter.Create(ms, xwSettings)
            '
            Serializer.Serialize(xw, Me)
            '
            ms.Seek(0, SeekOrigin.Begin)

            ' The same round trip as in the other classes: the rewound bytes are decoded with the
            ' writer's encoding.
            sr = New StreamReader(ms, encoding)
            xmlString = sr.ReadToEnd()

        Finally
            '
            If (sr IsNot Nothing) Then
                sr.Dispose()
            End If
            '
            If (ms IsNot Nothing) Then
                ms.Dispose()
            End If
        End Try

        Return xmlString
    End Function

    '---------------------------------------------------------------------------
    Public Overridable Overloads Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    '---------------------------------------------------------------------------
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_Freeform, ByRef exception As System.Exception) As Boolean
        ' Outputs are cleared first, so obj is Nothing whenever False comes back.
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
        End Try

        Return False
    End Function

    '---------------------------------------------------------------------------
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_Freeform) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    '---------------------------------------------------------------------------
    Public Shared Function Deserialize(ByVal xml As String) As Inspected_IPE_Freeform
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            ' The abstract type cannot be created itself, so the root element needs an xsi:type
            ' naming Inspected_IPE_Face or Inspected_IPE_Curve; the returned object has that
            ' runtime type and is only typed here as the base.
            Dim obj As Inspected_IPE_Freeform = _
                CType(Serializer.Deserialize(XmlReader.Create(sr)), Inspected_IPE_Freeform)
            Return obj
        Finally
            If (sr IsNot Nothing) Then
                sr.Dispose()
            End If
        End Try
    End Function

    '---------------------------------------------------------------------------
    Public Overridable Overloads Function SaveToFile( _
       ByVal fileName As String, _
       ByVal encoding As System.Text.Encoding, _
       ByRef exception As System.Exception) As Boolean

        ' Catches any exception and returns False instead of throwing.
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
        End Try
        Return False
    End Function

    '---------------------------------------------------------------------------
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    '---------------------------------------------------------------------------
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        ' Falls back to UTF-8, like the other short overloads.
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    '---------------------------------------------------------------------------
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As StreamWriter = Nothing
        Try
            ' Serialization runs before the file is opened, so a failure leaves an existing file
            ' unchanged.
            Dim xml As String = Serialize(encoding)
            ' The file is written in the encoding argument, which also changes the
            ' declaration.
            sw = New StreamWriter(fileName, False, encoding)
            ' Adds a trailing newline after the document.
            sw.WriteLine(xml)
            sw.Close()
        Finally
            If (sw IsNot Nothing) Then
                sw.Dispose()
            End If
        End Try
    End Sub

    '---------------------------------------------------------------------------
    Public Shared Function LoadFromFile( _
            ByVal fileName As String, _
            ByVal encoding As System.Text.Encoding, _
            ByRef obj As Inspected_IPE_Freeform, _
            ByRef exception As System.Exception) As Boolean

        ' Clears the outputs, then reports failure through the Boolean and exception instead of
        ' throwing.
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

    '---------------------------------------------------------------------------
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_Freeform, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    '---------------------------------------------------------------------------
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_Freeform) As Boolean
        ' Drops the exception detail and keeps only the Boolean.
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    '---------------------------------------------------------------------------
    Public Shared Function LoadFromFile(ByVal fileName As String) As Inspected_IPE_Freeform
        ' UTF-8 is only the fallback; a byte order mark in the file takes precedence.
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    '---------------------------------------------------------------------------
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Inspected_IPE_Freeform
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' Requires an existing file and throws FileNotFoundException otherwise.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs, encoding)
            ' Reads the whole file before parsing starts.
            Dim xml As String = sr.ReadToEnd()
            ' Closing here releases the file before parsing; the disposals in Finally then matter
            ' only on an error path.
            sr.Close()
            '
            fs.Close()
            '
            Return Deserialize(xml)
        Finally
            '
            If (fs IsNot Nothing) Then
                fs.Dispose()
            End If
            '
            If (sr IsNot Nothing) Then
                sr.Dispose()
            End If
        End Try
    End Function

End Class
