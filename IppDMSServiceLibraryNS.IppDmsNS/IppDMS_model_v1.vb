' Defines four classes, Datum, Vector3D, DatumTarget and InspectionPlan, that map to XML through
' System.Xml.Serialization attributes in one shared namespace. Each class carries the same helpers
' to turn an instance into an XML string, parse a string back, and save or load a file. SaveToFile
' calls Serialize, which writes through a per-class XmlSerializer into memory and decodes the
' bytes to a string. LoadFromFile reads a file's text and passes it to Deserialize, which parses
' it with that same serializer. Overloads with ByRef obj and exception arguments catch any
' exception and return a Boolean, while the others let exceptions propagate.
Imports System.Xml.Serialization

''' <summary>
''' The XmlType and XmlRoot namespace puts the Datum root element and each child element written for
''' it in one namespace. A document whose root is Datum in no namespace, or in another namespace,
''' fails to deserialize.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Datum
    Inherits IppDMSentity
    
    ''' <summary>
    ''' Backs Displacement; while it is Nothing no Displacement element is written, and reading a
    ''' document without one leaves it Nothing.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private displacementField As Vector3D
    
    ''' <summary>
    ''' Backs Role, written as a child element with text content. Nothing omits the element, while
    ''' an empty string writes an empty Role element, so the two read back differently.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private roleField As String
    
    ''' <summary>
    ''' Backs IPE_Geometric_ref; array order is kept, since items are written and read in sequence.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private iPE_Geometric_refField() As ID4Referencing
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private datumTargetField() As DatumTarget
    
    ''' <summary>
    ''' Has no XmlElement attribute, so the element takes the property name Displacement, and the
    ''' coordinates of the Vector3D appear as its attributes.
    ''' </summary>
    Public Property Displacement() As Vector3D
        Get
            Return Me.displacementField
        End Get
        Set
            Me.displacementField = value
        End Set
    End Property
    
    Public Property Role() As String
        Get
            Return Me.roleField
        End Get
        Set
            Me.roleField = value
        End Set
    End Property
    
    ''' <summary>
    ''' XmlElement on an array writes one IPE_Geometric_ref element per item directly under Datum,
    ''' with no wrapping element. Nothing and an empty array both write nothing, so after a round
    ''' trip an empty array comes back as Nothing, and readers should check for Nothing.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("IPE_Geometric_ref")>  _
    Public Property IPE_Geometric_ref() As ID4Referencing()
        Get
            Return Me.iPE_Geometric_refField
        End Get
        Set
            Me.iPE_Geometric_refField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Each item is written as a DatumTarget element using DatumTarget's own member mapping, with
    ''' the same no-wrapper and empty-to-Nothing behaviour as IPE_Geometric_ref.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("DatumTarget")>  _
    Public Property DatumTarget() As DatumTarget()
        Get
            Return Me.datumTargetField
        End Get
        Set
            Me.datumTargetField = value
        End Set
    End Property
    
#Region "Serialize/Deserialize"
    
    ''' <summary>
    ''' Shared fields belong to the class that declares them, so each of the four classes keeps its
    ''' own serializer. This one is built for Datum and also covers the types Datum reaches, such as
    ''' Vector3D and DatumTarget.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            ' Building an XmlSerializer inspects the whole type graph, so it is done once on first
            ' use and the instance is reused by every later Serialize and Deserialize call.
            If sSerializer Is Nothing Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Datum))
            End If
            Return sSerializer
        End Get
    End Property
    
    ''' <summary>
    ''' Shadows hides any same-named member inherited from IppDMSentity, so a call made through an
    ''' IppDMSentity-typed reference does not reach this method. The result comes from writing the
    ''' XML into memory and then decoding those bytes back to a string.
    ''' </summary>
    Public Overridable Shadows Function Serialize(ByVal encoding As System.Text.Encoding) As String

        Dim streamReader As System.IO.StreamReader = Nothing
        Dim memoryStream As System.IO.MemoryStream = Nothing

        Try
            memoryStream = New System.IO.MemoryStream
            ' Only Encoding is set, so indentation stays off and elements follow each other
            ' without line breaks. The encoding also decides the encoding name placed in the XML
            ' declaration.
            Dim settings As New System.Xml.XmlWriterSettings()
            settings.Encoding = encoding
            Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(memoryStream, settings)
            ' Me becomes the root Datum element. Members inherited from IppDMSentity are written
            ' before Datum's own, and Datum's own members follow their declaration order.
            Serializer.Serialize(writer, Me)
            ' Rewinds to the first byte after writing; without it the reader would start at the
            ' end of the stream and ReadToEnd would return an empty string.
            memoryStream.Seek(0, System.IO.SeekOrigin.Begin)

            ' The bytes are decoded with the encoding argument unless a byte-order mark names
            ' another encoding.
            streamReader = New System.IO.StreamReader(memoryStream, encoding)
            Return streamReader.ReadToEnd
        Finally
            'clean up
            If Not (streamReader Is Nothing) Then
                streamReader.Dispose()
            End If
            ' Disposing the StreamReader already closes the MemoryStream under it, and disposing a
            ' MemoryStream a second time is harmless, so both checks cover the case where creating
            ' the reader threw.
            If Not (memoryStream Is Nothing) Then
                memoryStream.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Encoding.UTF8 makes the declaration name utf-8, so this is the form produced when no
    ''' encoding is chosen.
    ''' </summary>
    Public Overridable Shadows Function Serialize() As String

        Return Serialize(System.Text.Encoding.UTF8)

    End Function

    ''' <summary>
    ''' Both ByRef outputs are cleared first, so after a failure obj is Nothing and exception holds
    ''' the caught error, and after success exception stays Nothing. A Nothing xml raises
    ''' ArgumentNullException from StringReader. Malformed XML or a wrong root element surfaces as
    ''' InvalidOperationException, and both are caught here.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Datum, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Discards the exception, so callers learn only whether parsing succeeded.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Datum) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Throws on failure instead of returning False. Example: a Datum root in the class namespace
    ''' with a single Role child yields an object whose Role is that text, while Displacement and
    ''' both arrays are Nothing.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As Datum
        Dim stringReader As System.IO.StringReader = Nothing

        Try
            stringReader = New System.IO.StringReader(xml)
            ' The XmlReader reads an already decoded string, so an encoding named in the XML
            ' declaration does not change how the characters are read.
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), Datum)
        Finally
            'clean up
            If Not (stringReader Is Nothing) Then
                stringReader.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' The exception is cleared first. Any error from serializing or from the file system, such as
    ''' UnauthorizedAccessException or DirectoryNotFoundException, is stored and turned into a False
    ''' result.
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
    ''' Chooses UTF-8 and keeps the exception-capturing behaviour.
    ''' </summary>
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    ''' <summary>
    ''' Chooses UTF-8 and lets any exception reach the caller.
    ''' </summary>
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' The file bytes are written in the encoding argument, which also decides the encoding
    ''' named in the XML declaration. WriteLine adds a line break after the XML.
    ''' </summary>
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim streamWriter As System.IO.StreamWriter = Nothing
        Try
            Dim xmlString As String = Serialize(encoding)
            ' Passing False for append truncates an existing file before writing. A missing file
            ' is created, but a missing folder throws.
            streamWriter = New System.IO.StreamWriter(fileName, False, encoding)
            streamWriter.WriteLine(xmlString)
            ' Close flushes the text to disk. The Dispose in Finally then does nothing more on
            ' success, and it only releases the handle when WriteLine throws.
            streamWriter.Close()
        Finally
            If Not (streamWriter Is Nothing) Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Clears both outputs, then stores any failure, such as FileNotFoundException or a parse
    ''' error, and returns False; on success obj holds the loaded Datum.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Datum, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Datum, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    ''' <summary>
    ''' Reads UTF-8 and drops the exception, returning only True or False.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Datum) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    ''' <summary>
    ''' Reads UTF-8 and throws on any failure.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As Datum
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Reads the whole file as text and parses it. The encoding argument applies only when the file
    ''' has no byte-order mark. Example: a file saved with Encoding.Unicode starts with a UTF-16
    ''' mark and still loads when UTF-8 is passed.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Datum
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            ' FileMode.Open throws FileNotFoundException for a missing file instead of creating
            ' one, and read access is all this method needs.
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(file, encoding)
            Dim xmlString As String = sr.ReadToEnd()
            ' Both are closed before parsing, so the file is released while deserialization runs.
            ' The Finally disposals only matter if reading throws.
            sr.Close()
            file.Close()

            Return Deserialize(xmlString)
        Finally
            If Not (file Is Nothing) Then
                file.Dispose()
            End If
            If Not (sr Is Nothing) Then
                sr.Dispose()
            End If
        End Try
    End Function

#End Region
    
End Class

''' <summary>
''' Holds three Double coordinates, each written as an XML attribute and each paired with a flag
''' that decides whether it is written. It has no base class, so its helpers are plain Overridable
''' members without Shadows.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Vector3D
    
    ''' <summary>
    ''' Holds a value even while xFieldSpecified is False, but in that case the value is not
    ''' written.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private xField As Double
    
    ''' <summary>
    ''' False by default, so a new Vector3D writes no coordinate attributes at all until the flags
    ''' are set.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private xFieldSpecified As Boolean
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private yField As Double
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private yFieldSpecified As Boolean
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private zField As Double
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private zFieldSpecified As Boolean
    
    ''' <summary>
    ''' Written as an attribute named x. Setting x does not set xSpecified: with x set to 2.5 and
    ''' xSpecified left False, the element is written with no x attribute.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property x() As Double
        Get
            Return Me.xField
        End Get
        Set
            Me.xField = value
        End Set
    End Property
    
    ''' <summary>
    ''' XmlIgnore keeps this flag out of the XML. XmlSerializer recognises the name pattern and uses
    ''' it to decide whether x is written, and it sets the flag True when it reads an x attribute.
    ''' Example: reading only x="1.5" gives x 1.5 and xSpecified True, with y 0 and ySpecified
    ''' False, so an absent value can be told apart from a real 0.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property xSpecified() As Boolean
        Get
            Return Me.xFieldSpecified
        End Get
        Set
            Me.xFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' Follows the same rule as x: it is written only when ySpecified is True.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property y() As Double
        Get
            Return Me.yField
        End Get
        Set
            Me.yField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property ySpecified() As Boolean
        Get
            Return Me.yFieldSpecified
        End Get
        Set
            Me.yFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' Follows the same rule as x: it is written only when zSpecified is True.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property z() As Double
        Get
            Return Me.zField
        End Get
        Set
            Me.zField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property zSpecified() As Boolean
        Get
            Return Me.zFieldSpecified
        End Get
        Set
            Me.zFieldSpecified = value
        End Set
    End Property
    
#Region "Serialize/Deserialize"
    
    ''' <summary>
    ''' This serializer is separate from the one held by Datum. Datum's serializer handles Vector3D
    ''' when it appears as Displacement, while this one handles Vector3D as a root element.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Vector3D))
            End If
            Return sSerializer
        End Get
    End Property
    
    ''' <summary>
    ''' Run on its own, the root element is named Vector3D. Inside a Datum the same data appears as
    ''' a Displacement element, so the two outputs differ in their outer element name.
    ''' </summary>
    Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String

        Dim streamReader As System.IO.StreamReader = Nothing
        Dim memoryStream As System.IO.MemoryStream = Nothing

        Try
            memoryStream = New System.IO.MemoryStream
            Dim settings As New System.Xml.XmlWriterSettings()
            settings.Encoding = encoding
            Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(memoryStream, settings)
            ' Example: x 1, y 2 and z 3 with all three flags set give a Vector3D element with
            ' attributes x="1" y="2" z="3" and no children. XmlSerializer formats doubles
            ' independently of the current culture.
            Serializer.Serialize(writer, Me)
            ' Rewinds before reading back, for the same reason as in Datum.Serialize.
            memoryStream.Seek(0, System.IO.SeekOrigin.Begin)

            streamReader = New System.IO.StreamReader(memoryStream, encoding)
            Return streamReader.ReadToEnd
        Finally
            'clean up
            If Not (streamReader Is Nothing) Then
                streamReader.Dispose()
            End If
            If Not (memoryStream Is Nothing) Then
                memoryStream.Dispose()
            End If
        End Try
    End Function

    Public Overridable Function Serialize() As String

        Return Serialize(System.Text.Encoding.UTF8)

    End Function

    ''' <summary>
    ''' Uses the same pattern as Datum's version: outputs are cleared, any exception is caught and
    ''' stored, and True means obj was parsed.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Vector3D, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Vector3D) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' The root must be a Vector3D element in the class namespace. A Displacement element cut from
    ''' a Datum document fails here because its name differs.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As Vector3D
        Dim stringReader As System.IO.StringReader = Nothing

        Try
            stringReader = New System.IO.StringReader(xml)
            ' Missing attributes leave the coordinate 0 and its Specified flag False. Attribute
            ' text that is not a number fails with InvalidOperationException.
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), Vector3D)
        Finally
            'clean up
            If Not (stringReader Is Nothing) Then
                stringReader.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Stores any failure from serializing or writing the file and returns False instead of
    ''' throwing.
    ''' </summary>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    Public Overridable Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' The file is in the encoding argument. Serializing before opening the file
    ''' keeps the old file intact if serializing fails.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim streamWriter As System.IO.StreamWriter = Nothing
        Try
            Dim xmlString As String = Serialize(encoding)
            ' Truncates or creates the file in the same way as Datum's version.
            streamWriter = New System.IO.StreamWriter(fileName, False, encoding)
            streamWriter.WriteLine(xmlString)
            streamWriter.Close()
        Finally
            If Not (streamWriter Is Nothing) Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Clears both outputs first, so a failed load leaves obj Nothing.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Vector3D, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Vector3D, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Vector3D) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As Vector3D
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Reads the file as text, honouring a byte-order mark over the encoding argument, and passes
    ''' the text to Deserialize.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Vector3D
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(file, encoding)
            Dim xmlString As String = sr.ReadToEnd()
            sr.Close()
            file.Close()

            Return Deserialize(xmlString)
        Finally
            If Not (file Is Nothing) Then
                file.Dispose()
            End If
            If Not (sr Is Nothing) Then
                sr.Dispose()
            End If
        End Try
    End Function

#End Region
    
End Class

''' <summary>
''' Holds a role string and a single reference, unlike Datum, which holds arrays of references. It
''' derives from IppDMSentity, so its helpers use Shadows in the same way as Datum's.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class DatumTarget
    Inherits IppDMSentity
    
    ''' <summary>
    ''' Written as a Role element; Nothing omits the element, and an empty string writes an empty
    ''' one.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private roleField As String
    
    ''' <summary>
    ''' A single reference rather than an array; Nothing omits the element entirely.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private iPE_Geometric_refField As ID4Referencing
    
    Public Property Role() As String
        Get
            Return Me.roleField
        End Get
        Set
            Me.roleField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Has no XmlElement attribute, so the element name comes from the property name
    ''' IPE_Geometric_ref, the same name Datum uses for its array items.
    ''' </summary>
    Public Property IPE_Geometric_ref() As ID4Referencing
        Get
            Return Me.iPE_Geometric_refField
        End Get
        Set
            Me.iPE_Geometric_refField = value
        End Set
    End Property
    
#Region "Serialize/Deserialize"
    
    ''' <summary>
    ''' This serializer is separate from Datum's, which handles DatumTarget only as items nested
    ''' under a Datum.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(DatumTarget))
            End If
            Return sSerializer
        End Get
    End Property
    
    ''' <summary>
    ''' Shadows hides any IppDMSentity member of this name. The result is the in-memory
    ''' write-and-decode used by Datum, with DatumTarget as the root element.
    ''' </summary>
    Public Overridable Shadows Function Serialize(ByVal encoding As System.Text.Encoding) As String

        Dim streamReader As System.IO.StreamReader = Nothing
        Dim memoryStream As System.IO.MemoryStream = Nothing

        Try
            memoryStream = New System.IO.MemoryStream
            Dim settings As New System.Xml.XmlWriterSettings()
            settings.Encoding = encoding
            Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(memoryStream, settings)
            ' Inherited IppDMSentity members are written before Role and IPE_Geometric_ref.
            Serializer.Serialize(writer, Me)
            ' Rewinds before reading back; without it ReadToEnd would return an empty string.
            memoryStream.Seek(0, System.IO.SeekOrigin.Begin)

            streamReader = New System.IO.StreamReader(memoryStream, encoding)
            Return streamReader.ReadToEnd
        Finally
            'clean up
            If Not (streamReader Is Nothing) Then
                streamReader.Dispose()
            End If
            If Not (memoryStream Is Nothing) Then
                memoryStream.Dispose()
            End If
        End Try
    End Function

    Public Overridable Shadows Function Serialize() As String

        Return Serialize(System.Text.Encoding.UTF8)

    End Function

    ''' <summary>
    ''' Clears obj and exception first, then reports any parse failure as False with the error
    ''' stored.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As DatumTarget, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As DatumTarget) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' A DatumTarget element must be the root of the text. A whole Datum document fails here
    ''' because its root name differs.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As DatumTarget
        Dim stringReader As System.IO.StringReader = Nothing

        Try
            stringReader = New System.IO.StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), DatumTarget)
        Finally
            'clean up
            If Not (stringReader Is Nothing) Then
                stringReader.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Any exception from serializing or writing the file is stored and returns False.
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
    ''' File encoding and serialize-before-open ordering, as in Datum.SaveToFile.
    ''' </summary>
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim streamWriter As System.IO.StreamWriter = Nothing
        Try
            Dim xmlString As String = Serialize(encoding)
            ' Passing False for append replaces an existing file's contents.
            streamWriter = New System.IO.StreamWriter(fileName, False, encoding)
            streamWriter.WriteLine(xmlString)
            streamWriter.Close()
        Finally
            If Not (streamWriter Is Nothing) Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Clears both outputs, so a failure leaves obj Nothing and the error in exception.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As DatumTarget, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As DatumTarget, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As DatumTarget) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As DatumTarget
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' The file is read as text before parsing, and a byte-order mark overrides the encoding
    ''' argument.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As DatumTarget
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(file, encoding)
            Dim xmlString As String = sr.ReadToEnd()
            sr.Close()
            file.Close()

            Return Deserialize(xmlString)
        Finally
            If Not (file Is Nothing) Then
                file.Dispose()
            End If
            If Not (sr Is Nothing) Then
                sr.Dispose()
            End If
        End Try
    End Function

#End Region
    
End Class

''' <summary>
''' Groups six string values and eight repeated-element lists under one root. It derives from
''' IppDMSentity and carries the same Shadows helper set as Datum and DatumTarget.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class InspectionPlan
    Inherits IppDMSentity
    
    ''' <summary>
    ''' The six string fields are each written as a child element, omitted when Nothing, and the
    ''' code applies no parsing or validation to their text.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private inspectionCategoriesField As String
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private iPsymmetryField As String
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private partQAversionField As String
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private pDMmaturityField As String
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private qAmaturityField As String
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private qAversionField As String
    
    ''' <summary>
    ''' The array fields that follow each back a property that writes its items as repeated elements
    ''' without a wrapper and read back as Nothing when no elements are present.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private referenceSystemField() As ReferenceSystem
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private toleranceField() As Tolerance
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private part_refField() As ID4Referencing
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private generic_IPE_TypeField() As Generic_IPE_Type
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private iPEField() As IPE
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private qcField() As QC
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private inspectionTask_refField() As ID4Referencing
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private commentField() As Comment
    
    ''' <summary>
    ''' Held as a single string; this code does not split it into separate categories.
    ''' </summary>
    Public Property InspectionCategories() As String
        Get
            Return Me.inspectionCategoriesField
        End Get
        Set
            Me.inspectionCategoriesField = value
        End Set
    End Property
    
    Public Property IPsymmetry() As String
        Get
            Return Me.iPsymmetryField
        End Get
        Set
            Me.iPsymmetryField = value
        End Set
    End Property
    
    Public Property PartQAversion() As String
        Get
            Return Me.partQAversionField
        End Get
        Set
            Me.partQAversionField = value
        End Set
    End Property
    
    Public Property PDMmaturity() As String
        Get
            Return Me.pDMmaturityField
        End Get
        Set
            Me.pDMmaturityField = value
        End Set
    End Property
    
    Public Property QAmaturity() As String
        Get
            Return Me.qAmaturityField
        End Get
        Set
            Me.qAmaturityField = value
        End Set
    End Property
    
    Public Property QAversion() As String
        Get
            Return Me.qAversionField
        End Get
        Set
            Me.qAversionField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Each ReferenceSystem item becomes its own ReferenceSystem element directly under
    ''' InspectionPlan, in array order.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("ReferenceSystem")>  _
    Public Property ReferenceSystem() As ReferenceSystem()
        Get
            Return Me.referenceSystemField
        End Get
        Set
            Me.referenceSystemField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute("Tolerance")>  _
    Public Property Tolerance() As Tolerance()
        Get
            Return Me.toleranceField
        End Get
        Set
            Me.toleranceField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Part_ref and InspectionTask_ref share the ID4Referencing type, and only their element names
    ''' keep them apart. Renaming either XmlElement would make existing files load those items into
    ''' neither list.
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
    
    <System.Xml.Serialization.XmlElementAttribute("Generic_IPE_Type")>  _
    Public Property Generic_IPE_Type() As Generic_IPE_Type()
        Get
            Return Me.generic_IPE_TypeField
        End Get
        Set
            Me.generic_IPE_TypeField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute("IPE")>  _
    Public Property IPE() As IPE()
        Get
            Return Me.iPEField
        End Get
        Set
            Me.iPEField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute("QC")>  _
    Public Property QC() As QC()
        Get
            Return Me.qcField
        End Get
        Set
            Me.qcField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute("InspectionTask_ref")>  _
    Public Property InspectionTask_ref() As ID4Referencing()
        Get
            Return Me.inspectionTask_refField
        End Get
        Set
            Me.inspectionTask_refField = value
        End Set
    End Property
    
    ''' <summary>
    ''' The property shares its name with its Comment type, which Visual Basic resolves from
    ''' context, and it writes one Comment element per item.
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
    
#Region "Serialize/Deserialize"
    
    ''' <summary>
    ''' Built for InspectionPlan, so it covers every type the plan reaches. Its first use therefore
    ''' costs more than later calls, which reuse it.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(InspectionPlan))
            End If
            Return sSerializer
        End Get
    End Property
    
    Public Overridable Shadows Function Serialize(ByVal encoding As System.Text.Encoding) As String

        Dim streamReader As System.IO.StreamReader = Nothing
        Dim memoryStream As System.IO.MemoryStream = Nothing

        Try
            memoryStream = New System.IO.MemoryStream
            Dim settings As New System.Xml.XmlWriterSettings()
            settings.Encoding = encoding
            Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(memoryStream, settings)
            ' Inherited IppDMSentity members come first, then the six strings, then the arrays,
            ' all in declaration order.
            Serializer.Serialize(writer, Me)
            memoryStream.Seek(0, System.IO.SeekOrigin.Begin)

            streamReader = New System.IO.StreamReader(memoryStream, encoding)
            Return streamReader.ReadToEnd
        Finally
            'clean up
            If Not (streamReader Is Nothing) Then
                streamReader.Dispose()
            End If
            If Not (memoryStream Is Nothing) Then
                memoryStream.Dispose()
            End If
        End Try
    End Function

    Public Overridable Shadows Function Serialize() As String

        Return Serialize(System.Text.Encoding.UTF8)

    End Function

    ''' <summary>
    ''' Clears both outputs, catches any parse failure, and returns True only when obj was filled.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As InspectionPlan, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As InspectionPlan) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' The root must be an InspectionPlan element in the class namespace. Missing strings and lists
    ''' stay Nothing in the result.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As InspectionPlan
        Dim stringReader As System.IO.StringReader = Nothing

        Try
            stringReader = New System.IO.StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), InspectionPlan)
        Finally
            'clean up
            If Not (stringReader Is Nothing) Then
                stringReader.Dispose()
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

    ''' <summary>
    ''' Chooses UTF-8 and returns False on any failure instead of throwing.
    ''' </summary>
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' File encoding and serialize-before-open ordering, as in Datum.SaveToFile.
    ''' </summary>
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim streamWriter As System.IO.StreamWriter = Nothing
        Try
            Dim xmlString As String = Serialize(encoding)
            ' Creates the file or truncates an existing one before writing the XML text.
            streamWriter = New System.IO.StreamWriter(fileName, False, encoding)
            streamWriter.WriteLine(xmlString)
            streamWriter.Close()
        Finally
            If Not (streamWriter Is Nothing) Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Clears obj and exception first, then stores any read or parse error and returns False.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As InspectionPlan, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As InspectionPlan, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As InspectionPlan) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As InspectionPlan
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' The file is closed before parsing, and its text is decoded with the given encoding unless a
    ''' byte-order mark names another one.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As InspectionPlan
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(file, encoding)
            Dim xmlString As String = sr.ReadToEnd()
            sr.Close()
            file.Close()

            Return Deserialize(xmlString)
        Finally
            If Not (file Is Nothing) Then
                file.Dispose()
            End If
            If Not (sr Is Nothing) Then
                sr.Dispose()
            End If
        End Try
    End Function

#End Region
    
End Class
