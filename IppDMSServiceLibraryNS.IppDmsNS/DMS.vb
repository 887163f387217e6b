''' <summary>
''' Three XML-mapped data classes, each pairing plain field-backed properties with the same
''' persistence routines. Each class has a shared XmlSerializer built on first use; Serialize turns
''' the object into an XML string through an in-memory stream, Deserialize parses such a string
''' back, and SaveToFile/LoadFromFile move that string to and from disk. The Boolean overloads wrap
''' the throwing ones, clear their ByRef outputs first, and report failure as False plus the caught
''' exception. QC_Group and Inspection serialize as themselves; Inspected_IPE is abstract and lists
''' its derived types so one serializer can write and read any of them.
''' </summary>
<System.Serializable(),
 System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.7.3056.0"),
 System.ComponentModel.DesignerCategory("code"),
 System.Xml.Serialization.XmlType([Namespace]:="http://www.inspection-plusplus.org"),
 System.Xml.Serialization.XmlRoot([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)>
Public Class QC_Group
    Inherits QC

    ''' <summary>
    ''' Free-text group type, written as a GroupType element and omitted from the XML when Nothing.
    ''' </summary>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private groupTypeField As String

    ''' <summary>
    ''' Backing array for QC_ref; each entry becomes its own QC_ref element with no wrapping
    ''' element, and a Nothing array writes none.
    ''' </summary>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private qC_refField() As ID4Referencing

    ''' <summary>
    ''' Holds this class's serializer once Serializer has built it, so later calls skip the costly
    ''' XmlSerializer construction. It is typed to QC_Group and so expects a QC_Group root element.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    ''' <summary>
    ''' XmlSerializer requires a public parameterless constructor and uses it to create instances
    ''' while reading.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Property GroupType() As String
        Get
            Return groupTypeField
        End Get
        Set(ByVal value As String)
            groupTypeField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("QC_ref")>
    Public Property QC_ref() As ID4Referencing()
        Get
            Return qC_refField
        End Get
        Set(ByVal value As ID4Referencing())
            qC_refField = value
        End Set
    End Property

    ''' <summary>
    ''' The first call builds the serializer and later calls return the same instance; every
    ''' Serialize and Deserialize in this class goes through this accessor.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(QC_Group))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Serializes this object as XML into a MemoryStream using the caller's encoding, then decodes
    ''' those bytes back into a String with the same encoding. With the default UTF-8, the XML
    ''' declaration names utf-8, while the returned String is ordinary .NET text.
    ''' </summary>
    Public Overridable Overloads Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim streamReader As System.IO.StreamReader = Nothing
        Dim memoryStream As System.IO.MemoryStream = Nothing
        Dim result As String

        Try
            memoryStream = New System.IO.MemoryStream()
            Dim xmlWriterSettings As New System.Xml.XmlWriterSettings()
            ' This encoding decides both the bytes in the stream and the encoding named in the XML
            ' declaration.
            xmlWriterSettings.Encoding = encoding
            Dim xmlWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(memoryStream, xmlWriterSettings)
            Serializer.Serialize(xmlWriter, Me)
            ' After serializing, the position sits at the end of the stream; without this rewind,
            ' ReadToEnd would return an empty string.
            memoryStream.Seek(0, System.IO.SeekOrigin.Begin)
            ' Decoding with the same encoding matches the bytes just written, and the reader skips
            ' any byte order mark the writer put first, so it does not end up in the result.
            streamReader = New System.IO.StreamReader(memoryStream, encoding)
            result = streamReader.ReadToEnd()
        Finally
            ' Disposing the reader also disposes the MemoryStream under it, so the second Dispose
            ' below is a harmless repeat; the Nothing checks cover a failure before either object
            ' was created.
            If (streamReader IsNot Nothing) Then
                streamReader.Dispose()
            End If
            If (memoryStream IsNot Nothing) Then
                memoryStream.Dispose()
            End If
        End Try

        ' Reached only when serialization succeeded; otherwise the exception leaves the method
        ' after the cleanup above.
        Return result
    End Function

    ''' <summary>
    ''' UTF-8 shortcut for the encoding overload.
    ''' </summary>
    Public Overridable Overloads Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Non-throwing parse: obj and exception are cleared first, so on failure obj is Nothing and
    ''' exception holds whatever Deserialize(xml) threw, such as a parse error or an
    ''' ArgumentNullException for a Nothing string.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As QC_Group, ByRef exception As System.Exception) As Boolean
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
    ''' Same as the three-argument form, but the exception is discarded, so callers learn only
    ''' success or failure.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As QC_Group) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Parses xml with the shared serializer and casts the result. Malformed text or a root element
    ''' other than QC_Group makes the serializer throw InvalidOperationException, which reaches the
    ''' caller after the StringReader is disposed.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As QC_Group

        Dim stream As System.IO.StringReader = Nothing
        Dim reader As System.Xml.XmlReader
        Dim obj As QC_Group

        Try
            ' A Nothing xml fails here with ArgumentNullException before any parsing starts.
            stream = New System.IO.StringReader(xml)
            reader = System.Xml.XmlReader.Create(stream)

            obj = CType(Serializer.Deserialize(reader), QC_Group)
        Finally
            If (stream IsNot Nothing) Then
                stream.Dispose()
            End If
        End Try

        Return obj
    End Function

    ''' <summary>
    ''' Try-style save: returns False with exception set for any failure from serialization or file
    ''' access, for example a missing directory or denied access.
    ''' </summary>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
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
    ''' UTF-8 form of the try-style save that still reports the exception.
    ''' </summary>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    ''' <summary>
    ''' Throwing save in UTF-8.
    ''' </summary>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' The full XML string is built before the file is opened, so a serialization failure leaves
    ''' any existing file untouched; once the file is opened, it is overwritten, not appended to.
    ''' </summary>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim writer As System.IO.StreamWriter = Nothing

        Try
            Dim xml As String = Serialize(encoding)

            ' Append False truncates an existing file. Writing with the same encoding as Serialize
            ' keeps the file's bytes consistent with the encoding named in its XML declaration.
            writer = New System.IO.StreamWriter(fileName, False, encoding)

            ' WriteLine adds a line terminator after the XML, so the file ends with a newline that
            ' the serialized string itself lacks.
            writer.WriteLine(xml)
            ' Close flushes the text to the file; the Dispose in Finally then does nothing more,
            ' and it alone releases the file if WriteLine threw.
            writer.Close()
        Finally
            If (writer IsNot Nothing) Then
                writer.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Try-style load: clears both outputs, then on any failure (missing file, denied access, bad
    ''' XML) returns False with obj left Nothing and exception set.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As QC_Group, ByRef exception As System.Exception) As Boolean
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

    ''' <summary>
    ''' UTF-8 try-style load that keeps the exception.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As QC_Group, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    ''' <summary>
    ''' Try-style load that discards the exception.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As QC_Group) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    ''' <summary>
    ''' Throwing load in UTF-8.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As QC_Group
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Reads the whole file into a string and closes it, then parses; the file is released before
    ''' parsing begins.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As QC_Group
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing

        Try

            ' FileMode.Open requires the file to exist and throws FileNotFoundException otherwise;
            ' read access alone is requested.
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            ' This StreamReader constructor still honours a byte order mark in the file, which
            ' takes precedence over the encoding argument.
            sr = New System.IO.StreamReader(file, encoding)

            Dim xml As String = sr.ReadToEnd()

            sr.Close()
            file.Close()

            Return Deserialize(xml)
        Finally
            ' After a normal run, both objects are already closed and these calls change nothing;
            ' they matter when reading threw before the Close calls.
            If (file IsNot Nothing) Then
                file.Dispose()
            End If
            If (sr IsNot Nothing) Then
                sr.Dispose()
            End If
        End Try
    End Function
End Class

''' <summary>
''' Inspection record made of identification, production-context and timing values, plus child
''' collections and references to a resource and a program. It has its own Inspection-typed
''' serializer and the same string and file routines as QC_Group.
''' </summary>
<System.Serializable(),
 System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.7.3056.0"),
 System.ComponentModel.DesignerCategory("code"),
 System.Xml.Serialization.XmlType([Namespace]:="http://www.inspection-plusplus.org"),
 System.Xml.Serialization.XmlRoot([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)>
Public Class Inspection
    Inherits IppDMSentity

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private developmentStageField As String

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private inspectorField As String

    ''' <summary>
    ''' Boolean with no Specified companion here, so it is always written, including False.
    ''' </summary>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private isAbsoluteMeasuringField As Boolean

    ''' <summary>
    ''' Written only while isLongTermFieldSpecified is True.
    ''' </summary>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private isLongTermField As Boolean

    ''' <summary>
    ''' Presence flag for IsLongTerm; its default of False makes the serializer omit IsLongTerm
    ''' entirely.
    ''' </summary>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private isLongTermFieldSpecified As Boolean

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private locationField As String

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private maturityField As String

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private measuringGroupField As String

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private objectCodeField As String

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private orderNumberField As String

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private partIDField As String

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private productionEquipmentField As String

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private productionLineField As String

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private productionStateField As String

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private receiptNumberField As String

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private serialNumberBodyshellWorkChargeField As String

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private shiftField As String

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private supplierField As String

    ''' <summary>
    ''' Date with no presence flag, so it is always written; a value never set goes out as
    ''' Date.MinValue.
    ''' </summary>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private timeField As Date

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private productIdentificationNumberField As String

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private variantField As String

    ''' <summary>
    ''' Each array from here down maps to repeated sibling elements named by its XmlElement
    ''' attribute, with no wrapper; a Nothing array writes no elements.
    ''' </summary>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private commentField() As Comment

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private generic_IPE_TypeField() As Generic_IPE_Type

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private inspected_IPEField() As Inspected_IPE

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private inspectedPartField() As InspectedPart

    ''' <summary>
    ''' Single child object, omitted from the XML when Nothing.
    ''' </summary>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private inspectionResourceField As InspectionResource

    ''' <summary>
    ''' Single reference object, likewise omitted when Nothing.
    ''' </summary>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private inspectionProgram_refField As ID4Referencing

    ''' <summary>
    ''' Separate from QC_Group's serializer and typed to Inspection, so it accepts only an
    ''' Inspection root element.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    ''' <summary>
    ''' Public parameterless constructor that XmlSerializer needs to create Inspection instances
    ''' while reading.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Property DevelopmentStage() As String
        Get
            Return developmentStageField
        End Get
        Set(ByVal value As String)
            developmentStageField = value
        End Set
    End Property

    Public Property Inspector() As String
        Get
            Return inspectorField
        End Get
        Set(ByVal value As String)
            inspectorField = value
        End Set
    End Property

    Public Property IsAbsoluteMeasuring() As Boolean
        Get
            Return isAbsoluteMeasuringField
        End Get
        Set(ByVal value As Boolean)
            isAbsoluteMeasuringField = value
        End Set
    End Property

    ''' <summary>
    ''' Setting this alone does not put IsLongTerm into the XML; IsLongTermSpecified must also be
    ''' True.
    ''' </summary>
    Public Property IsLongTerm() As Boolean
        Get
            Return isLongTermField
        End Get
        Set(ByVal value As Boolean)
            isLongTermField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer treats a Boolean named after a member plus "Specified" as that member's
    ''' presence flag. When it is False, IsLongTerm is skipped on write, and on read the serializer
    ''' sets it True if the element appears. XmlIgnore keeps the flag itself out of the XML.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()>
    Public Property IsLongTermSpecified() As Boolean
        Get
            Return isLongTermFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            isLongTermFieldSpecified = value
        End Set
    End Property

    Public Property Location() As String
        Get
            Return locationField
        End Get
        Set(ByVal value As String)
            locationField = value
        End Set
    End Property

    Public Property Maturity() As String
        Get
            Return maturityField
        End Get
        Set(ByVal value As String)
            maturityField = value
        End Set
    End Property

    Public Property MeasuringGroup() As String
        Get
            Return measuringGroupField
        End Get
        Set(ByVal value As String)
            measuringGroupField = value
        End Set
    End Property

    Public Property ObjectCode() As String
        Get
            Return objectCodeField
        End Get
        Set(ByVal value As String)
            objectCodeField = value
        End Set
    End Property

    Public Property OrderNumber() As String
        Get
            Return orderNumberField
        End Get
        Set(ByVal value As String)
            orderNumberField = value
        End Set
    End Property

    Public Property PartID() As String
        Get
            Return partIDField
        End Get
        Set(ByVal value As String)
            partIDField = value
        End Set
    End Property

    Public Property ProductionEquipment() As String
        Get
            Return productionEquipmentField
        End Get
        Set(ByVal value As String)
            productionEquipmentField = value
        End Set
    End Property

    Public Property ProductionLine() As String
        Get
            Return productionLineField
        End Get
        Set(ByVal value As String)
            productionLineField = value
        End Set
    End Property

    Public Property ProductionState() As String
        Get
            Return productionStateField
        End Get
        Set(ByVal value As String)
            productionStateField = value
        End Set
    End Property

    Public Property ReceiptNumber() As String
        Get
            Return receiptNumberField
        End Get
        Set(ByVal value As String)
            receiptNumberField = value
        End Set
    End Property

    Public Property SerialNumberBodyshellWorkCharge() As String
        Get
            Return serialNumberBodyshellWorkChargeField
        End Get
        Set(ByVal value As String)
            serialNumberBodyshellWorkChargeField = value
        End Set
    End Property

    Public Property Shift() As String
        Get
            Return shiftField
        End Get
        Set(ByVal value As String)
            shiftField = value
        End Set
    End Property

    Public Property Supplier() As String
        Get
            Return supplierField
        End Get
        Set(ByVal value As String)
            supplierField = value
        End Set
    End Property

    ''' <summary>
    ''' Written in XML dateTime form; the Date's Kind decides the suffix, e.g. Utc adds Z, Local
    ''' adds the machine offset, and Unspecified adds nothing.
    ''' </summary>
    Public Property Time() As Date
        Get
            Return timeField
        End Get
        Set(ByVal value As Date)
            timeField = value
        End Set
    End Property

    Public Property ProductIdentificationNumber() As String
        Get
            Return productIdentificationNumberField
        End Get
        Set(ByVal value As String)
            productIdentificationNumberField = value
        End Set
    End Property

    ''' <summary>
    ''' Brackets escape Variant, a reserved word in Visual Basic; the XML element is still named
    ''' Variant.
    ''' </summary>
    Public Property [Variant]() As String
        Get
            Return variantField
        End Get
        Set(ByVal value As String)
            variantField = value
        End Set
    End Property

    ''' <summary>
    ''' A property named like its element type is allowed; the element name comes from the
    ''' attribute, not the type.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("Comment")>
    Public Property Comment() As Comment()
        Get
            Return commentField
        End Get
        Set(ByVal value As Comment())
            commentField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("Generic_IPE_Type")>
    Public Property Generic_IPE_Type() As Generic_IPE_Type()
        Get
            Return generic_IPE_TypeField
        End Get
        Set(ByVal value As Generic_IPE_Type())
            generic_IPE_TypeField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("Inspected_IPE")>
    Public Property Inspected_IPE() As Inspected_IPE()
        Get
            Return inspected_IPEField
        End Get
        Set(ByVal value As Inspected_IPE())
            inspected_IPEField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("InspectedPart")>
    Public Property InspectedPart() As InspectedPart()
        Get
            Return inspectedPartField
        End Get
        Set(ByVal value As InspectedPart())
            inspectedPartField = value
        End Set
    End Property

    Public Property InspectionResource() As InspectionResource
        Get
            Return inspectionResourceField
        End Get
        Set(ByVal value As InspectionResource)
            inspectionResourceField = value
        End Set
    End Property

    Public Property InspectionProgram_ref() As ID4Referencing
        Get
            Return inspectionProgram_refField
        End Get
        Set(ByVal value As ID4Referencing)
            inspectionProgram_refField = value
        End Set
    End Property

    ''' <summary>
    ''' Built on first access and then reused by every Serialize and Deserialize of Inspection.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspection))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Same in-memory round trip as in QC_Group: serialize to bytes in the chosen encoding, rewind,
    ''' and decode back to a String.
    ''' </summary>
    Public Overridable Overloads Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim streamReader As System.IO.StreamReader = Nothing
        Dim memoryStream As System.IO.MemoryStream = Nothing
        Dim result As String

        Try
            memoryStream = New System.IO.MemoryStream()
            Dim xmlWriterSettings As New System.Xml.XmlWriterSettings()
            xmlWriterSettings.Encoding = encoding
            Dim xmlWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(memoryStream, xmlWriterSettings)
            Serializer.Serialize(xmlWriter, Me)
            ' Without this rewind, ReadToEnd would start at the end and return an empty string.
            memoryStream.Seek(0, System.IO.SeekOrigin.Begin)
            streamReader = New System.IO.StreamReader(memoryStream, encoding)
            result = streamReader.ReadToEnd()
        Finally
            ' The reader owns the MemoryStream, so disposing the reader closes both; the extra
            ' Dispose below is a no-op.
            If (streamReader IsNot Nothing) Then
                streamReader.Dispose()
            End If
            If (memoryStream IsNot Nothing) Then
                memoryStream.Dispose()
            End If
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Defaults to UTF-8.
    ''' </summary>
    Public Overridable Overloads Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Clearing obj first means a failed call never leaves an object from an earlier call in the
    ''' caller's variable.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspection, ByRef exception As System.Exception) As Boolean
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
    ''' Discards the exception and keeps only the Boolean.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspection) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Throws InvalidOperationException for malformed XML or a root that is not an Inspection
    ''' element; a Nothing xml throws ArgumentNullException from the StringReader.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As Inspection

        Dim stream As System.IO.StringReader = Nothing
        Dim reader As System.Xml.XmlReader
        Dim obj As Inspection

        Try
            stream = New System.IO.StringReader(xml)
            reader = System.Xml.XmlReader.Create(stream)

            obj = CType(Serializer.Deserialize(reader), Inspection)
        Finally
            If (stream IsNot Nothing) Then
                stream.Dispose()
            End If
        End Try

        Return obj
    End Function

    ''' <summary>
    ''' Returns False and sets exception instead of throwing; exception is cleared first, so a True
    ''' result always leaves it Nothing.
    ''' </summary>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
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
    ''' Try-style save with UTF-8.
    ''' </summary>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    ''' <summary>
    ''' Throwing save with UTF-8.
    ''' </summary>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Serializing comes first, so a failing object graph never truncates the target file.
    ''' </summary>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim writer As System.IO.StreamWriter = Nothing

        Try
            Dim xml As String = Serialize(encoding)

            ' Append False replaces any existing content.
            writer = New System.IO.StreamWriter(fileName, False, encoding)

            writer.WriteLine(xml)
            ' Flushes and releases the file; the Finally block covers the case where WriteLine
            ' threw first.
            writer.Close()
        Finally
            If (writer IsNot Nothing) Then
                writer.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Any failure from opening, reading or parsing ends here as False, with obj Nothing and
    ''' exception set.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Inspection, ByRef exception As System.Exception) As Boolean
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

    ''' <summary>
    ''' UTF-8 try-style load.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspection, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    ''' <summary>
    ''' Try-style load without the exception.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspection) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    ''' <summary>
    ''' Throwing load in UTF-8.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As Inspection
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Loads the whole file as text and then hands it to Deserialize, so file errors and XML errors
    ''' come from different steps but surface the same way.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Inspection
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing

        Try

            ' Throws FileNotFoundException when the file is absent; nothing is created.
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            ' A byte order mark in the file overrides the encoding argument.
            sr = New System.IO.StreamReader(file, encoding)

            Dim xml As String = sr.ReadToEnd()

            sr.Close()
            file.Close()

            Return Deserialize(xml)
        Finally
            ' Both Dispose calls repeat the earlier Close on success and release the file on
            ' failure.
            If (file IsNot Nothing) Then
                file.Dispose()
            End If
            If (sr IsNot Nothing) Then
                sr.Dispose()
            End If
        End Try
    End Function
End Class

''' <summary>
''' Abstract base for inspected IPE variants. The XmlInclude list names every derived type its
''' serializer may meet, so an instance of any listed subclass can be written under an Inspected_IPE
''' root carrying xsi:type and read back as that subclass; a subclass missing from the list makes
''' serialization throw InvalidOperationException.
''' </summary>
<System.Serializable(),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_Single)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_Scalar)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_Distance)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_Angle)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_Geometric)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_RoundedEdgeJoint)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_Prismatic)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_Sphere)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_HemiSphere)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_Cone)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_TruncatedCone)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_Bolt)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_ThreadedBolt)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_Point)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_SymmetricPoint)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_SurfacePoint)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_HighestPoint)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_CurvePoint)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_VertexPoint)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_EdgePoint)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_CutPoint)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_Plane)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_LimitedPlane)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_SectionPlane)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_Annulus)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_Line)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_LimitedLine)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_Hole)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_RoundHole)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_ThreadedHole)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_Slot)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_KeyHole)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_FlangedSlot)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_FlangedRoundHole)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_RegularPolygonalHole)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_RectangularHole)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_RoundedRectangularHole)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_OblongHole)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_Freeform)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_Face)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_Curve)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_Circle)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_Generic)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_Form)),
 System.Xml.Serialization.XmlInclude(GetType(Inspected_IPE_Group)),
 System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.7.3056.0"),
 System.ComponentModel.DesignerCategory("code"),
 System.Xml.Serialization.XmlType([Namespace]:="http://www.inspection-plusplus.org"),
 System.Xml.Serialization.XmlRoot([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)>
Public MustInherit Class Inspected_IPE
    Inherits IppDMSentity

    ''' <summary>
    ''' Reference to the IPE this result belongs to, omitted from the XML when Nothing.
    ''' </summary>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private iPE_refField As ID4Referencing

    ''' <summary>
    ''' Typed to the abstract base, so the concrete class travels in the XML's xsi:type attribute
    ''' rather than in the serializer.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    ''' <summary>
    ''' Protected because the class is MustInherit; the serializer creates only the concrete
    ''' subclass that the XML names.
    ''' </summary>
    Protected Sub New()
    End Sub

    Public Property IPE_ref() As ID4Referencing
        Get
            Return iPE_refField
        End Get
        Set(ByVal value As ID4Referencing)
            iPE_refField = value
        End Set
    End Property

    ''' <summary>
    ''' Built on first access and shared by every subclass instance that calls the base Serialize or
    ''' Deserialize.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Uses the base serializer even on a subclass instance, so the root element is Inspected_IPE,
    ''' with xsi:type naming the actual class, e.g. Inspected_IPE_Point.
    ''' </summary>
    Public Overridable Overloads Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim streamReader As System.IO.StreamReader = Nothing
        Dim memoryStream As System.IO.MemoryStream = Nothing
        Dim result As String

        Try
            memoryStream = New System.IO.MemoryStream()
            Dim xmlWriterSettings As New System.Xml.XmlWriterSettings()
            xmlWriterSettings.Encoding = encoding
            Dim xmlWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(memoryStream, xmlWriterSettings)
            Serializer.Serialize(xmlWriter, Me)
            ' Rewinds to the start so ReadToEnd returns the serialized text rather than an empty
            ' string.
            memoryStream.Seek(0, System.IO.SeekOrigin.Begin)
            streamReader = New System.IO.StreamReader(memoryStream, encoding)
            result = streamReader.ReadToEnd()
        Finally
            ' Disposing the reader also closes the MemoryStream; the second Dispose is a harmless
            ' repeat.
            If (streamReader IsNot Nothing) Then
                streamReader.Dispose()
            End If
            If (memoryStream IsNot Nothing) Then
                memoryStream.Dispose()
            End If
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Defaults to UTF-8.
    ''' </summary>
    Public Overridable Overloads Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Clears both outputs first, then returns False with the exception for bad XML, a missing or
    ''' unlisted xsi:type, or a Nothing string.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE, ByRef exception As System.Exception) As Boolean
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
    ''' Discards the exception and keeps only the Boolean.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' The result's runtime type is the subclass named by the root's xsi:type. Without that
    ''' attribute, the serializer cannot create the abstract base and throws
    ''' InvalidOperationException.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As Inspected_IPE

        Dim stream As System.IO.StringReader = Nothing
        Dim reader As System.Xml.XmlReader
        Dim obj As Inspected_IPE

        Try
            stream = New System.IO.StringReader(xml)
            reader = System.Xml.XmlReader.Create(stream)

            ' Casting to the base succeeds for every included subclass; callers test the runtime
            ' type to reach subclass members.
            obj = CType(Serializer.Deserialize(reader), Inspected_IPE)
        Finally
            If (stream IsNot Nothing) Then
                stream.Dispose()
            End If
        End Try

        Return obj
    End Function

    ''' <summary>
    ''' Returns False and sets exception instead of throwing.
    ''' </summary>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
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
    ''' Try-style save with UTF-8.
    ''' </summary>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    ''' <summary>
    ''' Throwing save with UTF-8.
    ''' </summary>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Serializes before opening the file, so a subclass missing from the XmlInclude list fails
    ''' before any existing file is truncated.
    ''' </summary>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim writer As System.IO.StreamWriter = Nothing

        Try
            Dim xml As String = Serialize(encoding)

            ' Append False overwrites any previous content of the file.
            writer = New System.IO.StreamWriter(fileName, False, encoding)

            ' The trailing line terminator from WriteLine is harmless to Deserialize, which
            ' ignores whitespace after the root element.
            writer.WriteLine(xml)
            writer.Close()
        Finally
            If (writer IsNot Nothing) Then
                writer.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Any failure from opening, reading or parsing ends as False, with obj Nothing and exception
    ''' set.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Inspected_IPE, ByRef exception As System.Exception) As Boolean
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

    ''' <summary>
    ''' UTF-8 try-style load.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    ''' <summary>
    ''' Try-style load without the exception.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    ''' <summary>
    ''' Throwing load in UTF-8.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As Inspected_IPE
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Reads the file fully, closes it, and then parses, so the returned object is whichever
    ''' subclass the file's xsi:type names.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Inspected_IPE
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing

        Try

            ' Throws FileNotFoundException when the file is absent; read access alone is
            ' requested.
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(file, encoding)

            ' The whole file is held in memory as one string before parsing.
            Dim xml As String = sr.ReadToEnd()

            sr.Close()
            file.Close()

            ' Parsing errors surface here, after the file has already been closed.
            Return Deserialize(xml)
        Finally
            ' On success, these repeat the earlier Close calls; if reading threw, they release the
            ' file.
            If (file IsNot Nothing) Then
                file.Dispose()
            End If
            If (sr IsNot Nothing) Then
                sr.Dispose()
            End If
        End Try
    End Function
End Class
