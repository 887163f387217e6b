' Defines XML-serializable entity classes that share one XML namespace and all derive from
' IppDMSentity: an abstract tolerance base whose concrete kinds are registered through XmlInclude,
' a record of a tolerance's origin, and an inspection program with a sub-program subtype. Each
' class carries the same persistence block. A shared XmlSerializer is built on first use.
' Serialize renders the object into a string in a chosen encoding, and Deserialize parses a string
' back. SaveToFile and LoadFromFile add file writing and reading around those two. The overloads
' chain into one another: the Boolean forms with ByRef results catch and report exceptions raised
' by the throwing forms, and forms without an encoding pass UTF-8. Properties only wrap private
' fields, so the XML shape comes from the attributes and from XmlSerializer's rules for public
' members.
Option Strict On
Option Explicit On

Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text

''' <summary>
''' For Tolerances and ToleranceSources
''' </summary>
<Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_UserDefined)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_Textual)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_Size)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_LinearSize)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_Distance)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_Diameter)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_Angle)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_AngularSize)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_Roughness)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_ProfileOfPoint)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_Position)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_PlaneWithReference)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_PlaneAngle)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_PlaneAngle_YZ)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_PlaneAngle_XZ)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_PlaneAngle_XY)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_Form)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_Straightness)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_ProfileOfSurface)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_ProfileOfLine)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_Pattern)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_Flatness)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_Cylindricity)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_Circularity)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_Discrete)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_Enumeration)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_Boolean)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_AxisWithReference)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_AxisPos)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_AxisPos_Z)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_AxisPos_Y)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_AxisPos_X)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_AxisDistance)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_AxisDist_Z)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_AxisDist_Y)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_AxisDist_X)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_AxisDist_B)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_AxisDist_A)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_AxisAngle)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_AxisAngle_Z)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_AxisAngle_Y)),
Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_AxisAngle_X)),
Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),
Global.System.SerializableAttribute(),
Global.System.ComponentModel.DesignerCategoryAttribute("code"),
Global.System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),
Global.System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)>
Public MustInherit Class Tolerance
    Inherits IppDMSentity

    ''' <summary>
    ''' EditorBrowsable only hides the field from editor member lists. XmlSerializer does not read
    ''' or write private fields; it works through the public property below, which is why each
    ''' backing field has a matching property.
    ''' </summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>
    Private standardConformityField As String

    ''' <summary>
    ''' The whole ToleranceSource object is written inline as a child element, not as a reference.
    ''' XmlSerializer keeps no object identity, so one instance shared by two tolerances is written
    ''' twice and read back as two separate objects.
    ''' </summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>
    Private toleranceSourceField As ToleranceSource

    Public Property StandardConformity() As String
        Get
            ' A Nothing value writes no StandardConformity element, and when reading, a missing
            ' element leaves the property Nothing.
            Return Me.standardConformityField
        End Get
        Set
            Me.standardConformityField = Value
        End Set
    End Property

    ''' <summary>
    ''' reference to a tolerance source object
    ''' </summary>
    Public Property ToleranceSource() As ToleranceSource
        Get
            Return Me.toleranceSourceField
        End Get
        Set
            Me.toleranceSourceField = Value
        End Set
    End Property


#Region "Serializer, Serialize(), Deserialize(), SaveToFile(), LoadFromFile() and CompatibilityMap handling"

    ''' <summary>
    ''' Each class in this file declares its own shared field, so the serializer cached here is used
    ''' only through Tolerance's members. Building an XmlSerializer is expensive, and the cache
    ''' avoids repeating that work on every call.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            ' The serializer is built lazily on the first Serialize or Deserialize call and reused
            ' after that.
            If Tolerance.sSerializer Is Nothing Then
                ' Rooted at the abstract base type. An instance of a registered subtype is written
                ' as a Tolerance element with an xsi:type attribute naming the subtype, and
                ' reading uses that attribute to choose the class to create. A subtype missing
                ' from the XmlInclude list makes serialization throw InvalidOperationException.
                Tolerance.sSerializer = New XmlSerializer(GetType(Tolerance))
            End If
            Return Tolerance.sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Writes the XML into a memory stream in the given encoding, then decodes those bytes back
    ''' into a string with the same encoding. The encoding also sets the name in the XML
    ''' declaration, so text produced with Encoding.Unicode declares utf-16 even though the caller
    ''' receives an ordinary .NET string.
    ''' </summary>
    Public Overridable Overloads Function Serialize(ByVal encoding As Encoding) As String

        Dim xml_stream As StreamReader = Nothing
        Dim mem_stream As MemoryStream = Nothing
        Try

            mem_stream = New MemoryStream()
            Dim settings As XmlWriterSettings = New XmlWriterSettings()
            ' Encoding.UTF8 writes a byte order mark, while a UTF8Encoding created without one
            ' produces a stream, and so a saved file, with no mark.
            settings.Encoding = encoding
            ' Apart from the encoding, the writer keeps its default settings: an XML declaration
            ' is written and no indentation is added. If the encoding has a byte order mark, the
            ' writer puts it at the start of the stream; for UTF-8 that is three bytes.
            Dim writer As XmlWriter = XmlWriter.Create(mem_stream, settings)

            ' The instance's runtime type chooses the xsi:type that is written, so a Tol_Flatness
            ' object comes out as a Tolerance element typed Tol_Flatness.
            Tolerance.Serializer.Serialize(writer, Me)

            '... reset stream position and write XML out 
            mem_stream.Seek(0, SeekOrigin.Begin)
            ' This reader detects and skips the byte order mark written earlier, so the returned
            ' string begins with the XML declaration. Without the rewind above, it would start at
            ' the end of the stream and return an empty string.
            xml_stream = New StreamReader(mem_stream, encoding)
            Return xml_stream.ReadToEnd()

        Finally
            ' Disposing the reader also closes the memory stream beneath it, so the second Dispose
            ' has no further effect on that path. The second Dispose still matters when a failure
            ' happens before the reader exists.
            If (xml_stream IsNot Nothing) Then

                xml_stream.Dispose()

            End If
            If (mem_stream IsNot Nothing) Then

                mem_stream.Dispose()

            End If

        End Try

    End Function

    ''' <summary>
    ''' UTF-8 is the default throughout this file, so the returned text declares encoding utf-8.
    ''' </summary>
    Public Overridable Overloads Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Non-throwing form. obj and exception are cleared first, so after a failure obj is Nothing
    ''' rather than whatever the caller passed in. The caught exception is handed back instead of
    ''' thrown.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Tolerance, ByRef exception As Exception) As Boolean

        exception = Nothing
        obj = Nothing
        Try
            obj = Tolerance.Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Same as the three-argument form, but the exception is dropped, so only the Boolean result
    ''' shows that parsing failed.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Tolerance) As Boolean

        Dim exception As Exception = Nothing
        Return Tolerance.Deserialize(xml, obj, exception)

    End Function

    ''' <summary>
    ''' The throwing form that the other Deserialize overloads and LoadFromFile end in. A Nothing
    ''' string fails in the StringReader constructor with ArgumentNullException. Malformed XML or an
    ''' unexpected root element fails with InvalidOperationException, whose InnerException holds the
    ''' detail.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As Tolerance

        'doc: http://msdn.microsoft.com/en-us/library/d3453k0c(v=vs.110).aspx

        Dim xml_stream As StringReader = Nothing
        Try

            xml_stream = New StringReader(xml)
            ' The root must be a Tolerance element in the class's namespace with an xsi:type
            ' naming a registered subtype. Because Tolerance cannot be instantiated, an element
            ' without xsi:type cannot be read into an object. The encoding named in the
            ' declaration is not applied here, since the text is already decoded characters.
            Return CType(Tolerance.Serializer.Deserialize(XmlReader.Create(xml_stream)), Tolerance)

        Finally

            ' xml_stream stays Nothing when the StringReader constructor throws, which is why it
            ' is checked before Dispose.
            If (xml_stream IsNot Nothing) Then
                xml_stream.Dispose()
            End If

        End Try

    End Function

    ''' <summary>
    ''' Reports failure through the ByRef exception and a False result instead of throwing.
    ''' exception is reset to Nothing first, so a value left from an earlier call is not mistaken
    ''' for a new failure.
    ''' </summary>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            Me.SaveToFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' UTF-8 variant of the reporting form.
    ''' </summary>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        Return Me.SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    ''' <summary>
    ''' Throwing UTF-8 variant. Errors from serializing, creating the file or writing reach the
    ''' caller.
    ''' </summary>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        Me.SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' The file is created or overwritten (append is False) and is written in the encoding
    ''' argument, with its byte order mark if it has one. The encoding argument also affects the
    ''' text Serialize produces, including the encoding named in its XML declaration. WriteLine
    ''' adds a line break after the closing tag.
    ''' </summary>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As Encoding)
        Dim streamWriter As StreamWriter = Nothing
        Try

            ' Serializing happens before the file is opened. If serialization throws, an existing
            ' file at that path is left untouched instead of truncated.
            Dim xml As String = Me.Serialize(encoding)
            ' Missing folders are not created; a path into a missing folder throws
            ' DirectoryNotFoundException.
            streamWriter = New StreamWriter(fileName, False, encoding)
            streamWriter.WriteLine(xml)
            ' Close flushes the buffered text to the file. On success the Dispose in Finally has
            ' nothing left to do; on failure it releases the file handle.
            streamWriter.Close()

        Finally
            If (streamWriter IsNot Nothing) Then
                streamWriter.Dispose()
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Non-throwing loader. obj and exception are cleared first, then any failure from opening,
    ''' decoding or parsing is returned through exception with a False result.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef obj As Tolerance, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Tolerance.LoadFromFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' UTF-8 variant of the reporting loader.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Tolerance, ByRef exception As Exception) As Boolean
        Return Tolerance.LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    ''' <summary>
    ''' Discards the exception, so a False result is the only sign of failure.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Tolerance) As Boolean
        Dim exception As Exception = Nothing
        Return Tolerance.LoadFromFile(fileName, obj, exception)
    End Function

    ''' <summary>
    ''' Throwing UTF-8 loader.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As Tolerance
        Return Tolerance.LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Reads the whole file into a string and passes it to Deserialize. The file is therefore
    ''' parsed exactly as a string given to Deserialize would be, and exceptions from parsing reach
    ''' the caller unchanged.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding) As Tolerance

        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' FileMode.Open requires the file to exist and throws FileNotFoundException otherwise.
            ' Only read access is requested, so a read-only file can still be loaded.
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            ' A byte order mark at the start of the file takes precedence over the encoding
            ' argument. A UTF-16 file with its mark is decoded correctly even when UTF-8 is
            ' passed; only files without a mark depend on the argument.
            sr = New StreamReader(file, encoding)
            Dim xml As String = sr.ReadToEnd()
            ' Both are closed before parsing, so the file is not held open while the XML is
            ' processed. The Dispose calls in Finally matter only when opening or reading throws.
            sr.Close()
            file.Close()

            Return Tolerance.Deserialize(xml)

        Finally
            If (file IsNot Nothing) Then
                file.Dispose()
            End If
            If (sr IsNot Nothing) Then
                sr.Dispose()
            End If

        End Try

    End Function
#End Region

End Class


''' <summary>
''' information about origin of a tolerance
''' </summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")>
<Global.System.SerializableAttribute(), _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"), _
 Global.System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"), _
 Global.System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)> _
Public Class ToleranceSource
    Inherits IppDMSentity

    ''' <summary>
    ''' Typ is a plain string with no restriction in this code; while it is Nothing, its element is
    ''' omitted.
    ''' </summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private typField As String

    ''' <summary>
    ''' Date is a value type and has no Specified companion here, so validFrom and validTo are
    ''' always written, an unset one as the default Date value.
    ''' </summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private validFromField As Date

    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private validToField As Date

    Public Property Typ() As String
        Get
            Return Me.typField
        End Get
        Set
            Me.typField = Value
        End Set
    End Property

    ''' <summary>
    ''' DataType date writes only the calendar date, in yyyy-MM-dd form. Any time of day is dropped,
    ''' so a value read back has a zero time even if the saved object had one.
    ''' </summary>
    <Xml.Serialization.XmlElementAttribute(DataType:="date")> _
    Public Property validFrom() As Date
        Get
            Return Me.validFromField
        End Get
        Set
            Me.validFromField = Value
        End Set
    End Property

    ''' <summary>
    ''' Uses the same date-only format as validFrom. This class does not compare validTo with
    ''' validFrom.
    ''' </summary>
    <Xml.Serialization.XmlElementAttribute(DataType:="date")> _
    Public Property validTo() As Date
        Get
            Return Me.validToField
        End Get
        Set
            Me.validToField = Value
        End Set
    End Property


#Region "Serializer, Serialize(), Deserialize(), SaveToFile(), LoadFromFile() and CompatibilityMap handling"

    ''' <summary>
    ''' This cache is separate from Tolerance's and is rooted at ToleranceSource. Standalone XML
    ''' written and accepted here therefore has a ToleranceSource root element, while inside a
    ''' Tolerance the same data appears as that tolerance's ToleranceSource child.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If ToleranceSource.sSerializer Is Nothing Then
                ToleranceSource.sSerializer = New XmlSerializer(GetType(ToleranceSource))
            End If
            Return ToleranceSource.sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Same pipeline as Tolerance.Serialize. ToleranceSource registers no XmlInclude subtypes, so
    ''' the root is written without an xsi:type attribute.
    ''' </summary>
    Public Overridable Overloads Function Serialize(ByVal encoding As Encoding) As String

        Dim xml_stream As StreamReader = Nothing
        Dim mem_stream As MemoryStream = Nothing
        Try

            mem_stream = New MemoryStream()
            Dim settings As XmlWriterSettings = New XmlWriterSettings()
            settings.Encoding = encoding
            Dim writer As XmlWriter = XmlWriter.Create(mem_stream, settings)

            ToleranceSource.Serializer.Serialize(writer, Me)

            '... reset stream position and write XML out 
            mem_stream.Seek(0, SeekOrigin.Begin)
            xml_stream = New StreamReader(mem_stream, encoding)
            Return xml_stream.ReadToEnd()

        Finally
            If (xml_stream IsNot Nothing) Then

                xml_stream.Dispose()

            End If
            If (mem_stream IsNot Nothing) Then

                mem_stream.Dispose()

            End If

        End Try

    End Function

    Public Overridable Overloads Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Clears obj and exception first, so a failed parse leaves obj Nothing and the cause in
    ''' exception.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ToleranceSource, ByRef exception As Exception) As Boolean

        exception = Nothing
        obj = Nothing
        Try
            obj = ToleranceSource.Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try

    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ToleranceSource) As Boolean

        Dim exception As Exception = Nothing
        Return ToleranceSource.Deserialize(xml, obj, exception)

    End Function

    ''' <summary>
    ''' Expects a ToleranceSource root in the class's namespace. Any other root element, including a
    ''' Tolerance document, makes the serializer throw InvalidOperationException.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As ToleranceSource

        'doc: http://msdn.microsoft.com/en-us/library/d3453k0c(v=vs.110).aspx

        Dim xml_stream As StringReader = Nothing
        Try

            xml_stream = New StringReader(xml)
            Return CType(ToleranceSource.Serializer.Deserialize(XmlReader.Create(xml_stream)), ToleranceSource)

        Finally

            If (xml_stream IsNot Nothing) Then
                xml_stream.Dispose()
            End If

        End Try

    End Function

    ''' <summary>
    ''' Any exception from serializing or writing is captured and returned, with False as the
    ''' result.
    ''' </summary>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            Me.SaveToFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        Return Me.SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        Me.SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' The XML is built before the StreamWriter opens the path, so a serialization error does not
    ''' truncate an existing file. WriteLine adds a line break after the closing tag, which the
    ''' loaders accept as trailing whitespace.
    ''' </summary>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As Encoding)
        Dim streamWriter As StreamWriter = Nothing
        Try

            Dim xml As String = Me.Serialize(encoding)
            ' In the encoding passed, with its byte order mark if it has one; an existing
            ' file is overwritten.
            streamWriter = New StreamWriter(fileName, False, encoding)
            streamWriter.WriteLine(xml)
            streamWriter.Close()

        Finally
            If (streamWriter IsNot Nothing) Then
                streamWriter.Dispose()
            End If

        End Try

    End Sub

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef obj As ToleranceSource, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = ToleranceSource.LoadFromFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ToleranceSource, ByRef exception As Exception) As Boolean
        Return ToleranceSource.LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ToleranceSource) As Boolean
        Dim exception As Exception = Nothing
        Return ToleranceSource.LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As ToleranceSource
        Return ToleranceSource.LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Opens the file read-only and decodes it with the given encoding unless a byte order mark
    ''' says otherwise. It closes the file and then parses the text as a ToleranceSource document.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding) As ToleranceSource

        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(file, encoding)
            Dim xml As String = sr.ReadToEnd()
            sr.Close()
            file.Close()

            Return ToleranceSource.Deserialize(xml)

        Finally
            If (file IsNot Nothing) Then
                file.Dispose()
            End If
            If (sr IsNot Nothing) Then
                sr.Dispose()
            End If

        End Try

    End Function
#End Region


End Class

''' <summary>
''' parts of a inspection plan
''' </summary>
<Global.System.Xml.Serialization.XmlIncludeAttribute(GetType(InspectionSubProgram))> _
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")> _
<Global.System.SerializableAttribute(), _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"), _
 Global.System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"), _
 Global.System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)> _
Public Class InspectionProgram
    Inherits IppDMSentity

    ''' <summary>
    ''' CatalogueID, HardwareCompatibility, Revision and StorageLocation are free strings, and each
    ''' is omitted from the XML while Nothing.
    ''' </summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private catalogueIDField As String

    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private hardwareCompatibilityField As String

    ''' <summary>
    ''' A Boolean cannot be Nothing, so whether IsIPconform appears in the XML depends on the
    ''' companion flag below, not on its value.
    ''' </summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private isIPconformField As Boolean

    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private isIPconformFieldSpecified As Boolean

    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private revisionField As String

    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private storageLocationField As String

    ''' <summary>
    ''' Plain arrays are used, so adding an entry means assigning a new, larger array. The getters
    ''' return the stored array itself, so changes made to its elements are seen by this object.
    ''' </summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private inspectionPlan_refField() As ID4Referencing

    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private calculation_ActualElementDetection_refField() As ID4Referencing

    ''' <summary>
    ''' Unlike the ID4Referencing arrays beside it, these entries are Comment objects written in
    ''' full as nested Comment elements.
    ''' </summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private commentField() As Comment

    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private inspectionSubProgram_refField() As ID4Referencing

    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private qC_refField() As ID4Referencing

    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private inspectionTask_refField() As ID4Referencing

    Public Property CatalogueID() As String
        Get
            Return Me.catalogueIDField
        End Get
        Set
            Me.catalogueIDField = Value
        End Set
    End Property

    Public Property HardwareCompatibility() As String
        Get
            Return Me.hardwareCompatibilityField
        End Get
        Set
            Me.hardwareCompatibilityField = Value
        End Set
    End Property

    Public Property IsIPconform() As Boolean
        Get
            Return Me.isIPconformField
        End Get
        Set
            Me.isIPconformField = Value
        End Set
    End Property

    ''' <summary>
    ''' XmlIgnore keeps the flag itself out of the XML, but XmlSerializer still pairs it with
    ''' IsIPconform through the Specified name suffix. While the flag is False, IsIPconform is not
    ''' written, and after reading it is True only if the element was present. Its default is False,
    ''' so setting IsIPconform to True without setting this flag writes no IsIPconform element.
    ''' </summary>
    <Global.System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property IsIPconformSpecified() As Boolean
        Get
            Return Me.isIPconformFieldSpecified
        End Get
        Set
            Me.isIPconformFieldSpecified = Value
        End Set
    End Property

    Public Property Revision() As String
        Get
            Return Me.revisionField
        End Get
        Set
            Me.revisionField = Value
        End Set
    End Property

    Public Property StorageLocation() As String
        Get
            Return Me.storageLocationField
        End Get
        Set
            Me.storageLocationField = Value
        End Set
    End Property

    ''' <summary>
    ''' XmlElement on an array writes each entry as a repeated InspectionPlan_ref element with no
    ''' wrapping element. An array that is Nothing or empty writes no elements.
    ''' </summary>
    <Global.System.Xml.Serialization.XmlElementAttribute("InspectionPlan_ref")> _
    Public Property InspectionPlan_ref() As ID4Referencing()
        Get
            Return Me.inspectionPlan_refField
        End Get
        Set
            Me.inspectionPlan_refField = Value
        End Set
    End Property

    <Global.System.Xml.Serialization.XmlElementAttribute("Calculation_ActualElementDetection_ref")> _
    Public Property Calculation_ActualElementDetection_ref() As ID4Referencing()
        Get
            Return Me.calculation_ActualElementDetection_refField
        End Get
        Set
            Me.calculation_ActualElementDetection_refField = Value
        End Set
    End Property

    <Global.System.Xml.Serialization.XmlElementAttribute("Comment")> _
    Public Property Comment() As Comment()
        Get
            Return Me.commentField
        End Get
        Set
            Me.commentField = Value
        End Set
    End Property

    ''' <summary>
    ''' InspectionSubProgram inherits this property as well, so a sub-program document can carry its
    ''' own InspectionSubProgram_ref elements.
    ''' </summary>
    <Global.System.Xml.Serialization.XmlElementAttribute("InspectionSubProgram_ref")> _
    Public Property InspectionSubProgram_ref() As ID4Referencing()
        Get
            Return Me.inspectionSubProgram_refField
        End Get
        Set
            Me.inspectionSubProgram_refField = Value
        End Set
    End Property

    <Global.System.Xml.Serialization.XmlElementAttribute("QC_ref")> _
    Public Property QC_ref() As ID4Referencing()
        Get
            Return Me.qC_refField
        End Get
        Set
            Me.qC_refField = Value
        End Set
    End Property

    <Global.System.Xml.Serialization.XmlElementAttribute("InspectionTask_ref")> _
    Public Property InspectionTask_ref() As ID4Referencing()
        Get
            Return Me.inspectionTask_refField
        End Get
        Set
            Me.inspectionTask_refField = Value
        End Set
    End Property


#Region "Serializer, Serialize(), Deserialize(), SaveToFile(), LoadFromFile() and CompatibilityMap handling"

    ''' <summary>
    ''' Rooted at InspectionProgram. Because the class declares XmlInclude for InspectionSubProgram,
    ''' this serializer can also write a sub-program instance as an InspectionProgram element with
    ''' xsi:type InspectionSubProgram, and read such an element back as an InspectionSubProgram.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If InspectionProgram.sSerializer Is Nothing Then
                InspectionProgram.sSerializer = New XmlSerializer(GetType(InspectionProgram))
            End If
            Return InspectionProgram.sSerializer
        End Get
    End Property

    Public Overridable Overloads Function Serialize(ByVal encoding As Encoding) As String

        Dim xml_stream As StreamReader = Nothing
        Dim mem_stream As MemoryStream = Nothing
        Try

            mem_stream = New MemoryStream()
            Dim settings As XmlWriterSettings = New XmlWriterSettings()
            settings.Encoding = encoding
            Dim writer As XmlWriter = XmlWriter.Create(mem_stream, settings)

            ' When an InspectionSubProgram is serialized through an InspectionProgram reference,
            ' this base method runs, so the output uses the base serializer and the
            ' InspectionProgram root name.
            InspectionProgram.Serializer.Serialize(writer, Me)

            '... reset stream position and write XML out 
            mem_stream.Seek(0, SeekOrigin.Begin)
            xml_stream = New StreamReader(mem_stream, encoding)
            Return xml_stream.ReadToEnd()

        Finally
            If (xml_stream IsNot Nothing) Then

                xml_stream.Dispose()

            End If
            If (mem_stream IsNot Nothing) Then

                mem_stream.Dispose()

            End If

        End Try

    End Function

    Public Overridable Overloads Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As InspectionProgram, ByRef exception As Exception) As Boolean

        exception = Nothing
        obj = Nothing
        Try
            obj = InspectionProgram.Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try

    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As InspectionProgram) As Boolean

        Dim exception As Exception = Nothing
        Return InspectionProgram.Deserialize(xml, obj, exception)

    End Function

    ''' <summary>
    ''' The result may be an InspectionSubProgram when the root carries that xsi:type, even though
    ''' the declared return type stays InspectionProgram.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As InspectionProgram

        'doc: http://msdn.microsoft.com/en-us/library/d3453k0c(v=vs.110).aspx

        Dim xml_stream As StringReader = Nothing
        Try

            xml_stream = New StringReader(xml)
            Return CType(InspectionProgram.Serializer.Deserialize(XmlReader.Create(xml_stream)), InspectionProgram)

        Finally

            If (xml_stream IsNot Nothing) Then
                xml_stream.Dispose()
            End If

        End Try

    End Function

    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            Me.SaveToFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        Return Me.SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        Me.SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As Encoding)
        Dim streamWriter As StreamWriter = Nothing
        Try

            ' Inside the base class this call binds to InspectionProgram.Serialize, because the
            ' subclass's method with the same signature hides it rather than overriding it. A
            ' sub-program saved through this method therefore gets an InspectionProgram root with
            ' xsi:type.
            Dim xml As String = Me.Serialize(encoding)
            ' In the encoding passed, with its byte order mark if it has one; an existing
            ' file is overwritten.
            streamWriter = New StreamWriter(fileName, False, encoding)
            streamWriter.WriteLine(xml)
            streamWriter.Close()

        Finally
            If (streamWriter IsNot Nothing) Then
                streamWriter.Dispose()
            End If

        End Try

    End Sub

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef obj As InspectionProgram, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = InspectionProgram.LoadFromFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As InspectionProgram, ByRef exception As Exception) As Boolean
        Return InspectionProgram.LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As InspectionProgram) As Boolean
        Dim exception As Exception = Nothing
        Return InspectionProgram.LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As InspectionProgram
        Return InspectionProgram.LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Loads with the InspectionProgram serializer, so the file may hold an InspectionProgram root,
    ''' plain or with xsi:type InspectionSubProgram. It cannot load a file whose root element is
    ''' InspectionSubProgram, as written by the subclass's own SaveToFile.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding) As InspectionProgram

        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(file, encoding)
            Dim xml As String = sr.ReadToEnd()
            sr.Close()
            file.Close()

            Return InspectionProgram.Deserialize(xml)

        Finally
            If (file IsNot Nothing) Then
                file.Dispose()
            End If
            If (sr IsNot Nothing) Then
                sr.Dispose()
            End If

        End Try

    End Function
#End Region

End Class

''' <summary>
''' Adds no data members: every field and property comes from InspectionProgram. This class only
''' supplies its own persistence block, whose root element is InspectionSubProgram.
''' </summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")> _
<Global.System.SerializableAttribute(), _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"), _
 Global.System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"), _
 Global.System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)> _
Public Class InspectionSubProgram
    Inherits InspectionProgram


#Region "Serializer, Serialize(), Deserialize(), SaveToFile(), LoadFromFile() and CompatibilityMap handling"

    ''' <summary>
    ''' This shared field hides the base class's field, so this class's own members use a serializer
    ''' rooted at InspectionSubProgram.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If InspectionSubProgram.sSerializer Is Nothing Then
                InspectionSubProgram.sSerializer = New XmlSerializer(GetType(InspectionSubProgram))
            End If
            Return InspectionSubProgram.sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Declared with Overloads but not Overrides, so it hides InspectionProgram.Serialize instead
    ''' of overriding it, and which version runs depends on the declared type of the reference used
    ''' for the call. Called through an InspectionSubProgram reference, it produces XML with an
    ''' InspectionSubProgram root and no xsi:type.
    ''' </summary>
    Public Overridable Overloads Function Serialize(ByVal encoding As Encoding) As String

        Dim xml_stream As StreamReader = Nothing
        Dim mem_stream As MemoryStream = Nothing
        Try

            mem_stream = New MemoryStream()
            Dim settings As XmlWriterSettings = New XmlWriterSettings()
            settings.Encoding = encoding
            Dim writer As XmlWriter = XmlWriter.Create(mem_stream, settings)

            InspectionSubProgram.Serializer.Serialize(writer, Me)

            '... reset stream position and write XML out 
            mem_stream.Seek(0, SeekOrigin.Begin)
            xml_stream = New StreamReader(mem_stream, encoding)
            Return xml_stream.ReadToEnd()

        Finally
            If (xml_stream IsNot Nothing) Then

                xml_stream.Dispose()

            End If
            If (mem_stream IsNot Nothing) Then

                mem_stream.Dispose()

            End If

        End Try

    End Function

    Public Overridable Overloads Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' The ByRef parameter has the subclass type, so this form is an extra overload beside the base
    ''' forms. A call made with an InspectionProgram variable resolves to the base version.
    ''' </summary>
    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As InspectionSubProgram, ByRef exception As Exception) As Boolean

        exception = Nothing
        obj = Nothing
        Try
            obj = InspectionSubProgram.Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try

    End Function

    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As InspectionSubProgram) As Boolean

        Dim exception As Exception = Nothing
        Return InspectionSubProgram.Deserialize(xml, obj, exception)

    End Function

    ''' <summary>
    ''' This method has the same parameter list as the base Deserialize(String), so calls through
    ''' InspectionSubProgram reach it. It expects an InspectionSubProgram root and rejects XML
    ''' written by the base serializer, which has an InspectionProgram root and xsi:type, with
    ''' InvalidOperationException.
    ''' </summary>
    Public Overloads Shared Function Deserialize(ByVal xml As String) As InspectionSubProgram

        'doc: http://msdn.microsoft.com/en-us/library/d3453k0c(v=vs.110).aspx

        Dim xml_stream As StringReader = Nothing
        Try

            xml_stream = New StringReader(xml)
            Return CType(InspectionSubProgram.Serializer.Deserialize(XmlReader.Create(xml_stream)), InspectionSubProgram)

        Finally

            If (xml_stream IsNot Nothing) Then
                xml_stream.Dispose()
            End If

        End Try

    End Function

    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            Me.SaveToFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        Return Me.SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        Me.SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Writes the subclass form with an InspectionSubProgram root. As in the other classes, the
    ''' text is built before the file is opened.
    ''' </summary>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As Encoding)
        Dim streamWriter As StreamWriter = Nothing
        Try

            Dim xml As String = Me.Serialize(encoding)
            ' In the encoding passed, with its byte order mark if it has one; an existing
            ' file is overwritten.
            streamWriter = New StreamWriter(fileName, False, encoding)
            streamWriter.WriteLine(xml)
            streamWriter.Close()

        Finally
            If (streamWriter IsNot Nothing) Then
                streamWriter.Dispose()
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Reporting form. obj is cleared first, so a failed load hands back Nothing.
    ''' </summary>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef obj As InspectionSubProgram, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = InspectionSubProgram.LoadFromFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As InspectionSubProgram, ByRef exception As Exception) As Boolean
        Return InspectionSubProgram.LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As InspectionSubProgram) As Boolean
        Dim exception As Exception = Nothing
        Return InspectionSubProgram.LoadFromFile(fileName, obj, exception)
    End Function

    Public Overloads Shared Function LoadFromFile(ByVal fileName As String) As InspectionSubProgram
        Return InspectionSubProgram.LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Decodes the file the same way as the base loader, then parses it with the subclass
    ''' serializer, so only files with an InspectionSubProgram root load here.
    ''' </summary>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding) As InspectionSubProgram

        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(file, encoding)
            Dim xml As String = sr.ReadToEnd()
            sr.Close()
            file.Close()

            Return InspectionSubProgram.Deserialize(xml)

        Finally
            If (file IsNot Nothing) Then
                file.Dispose()
            End If
            If (sr IsNot Nothing) Then
                sr.Dispose()
            End If

        End Try

    End Function
#End Region

End Class
