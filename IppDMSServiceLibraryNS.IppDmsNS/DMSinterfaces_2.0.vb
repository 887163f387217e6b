Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text

''' <summary>
''' Transformation matrix (4x4)
''' </summary>
<Serializable(),
   System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),
   System.ComponentModel.DesignerCategoryAttribute("code"),
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),
   System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)>
Public Class TransformationMatrix

    ''' <summary>
    ''' Twelve doubles are stored: nine A entries and three Delta values. Doubles start at 0, so
    ''' a new instance is the all-zero matrix, not the identity. An identity needs A11, A22 and
    ''' A33 set to 1.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private a11Field As Double

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private a12Field As Double

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private a13Field As Double

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private a21Field As Double

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private a22Field As Double

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private a23Field As Double

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private a31Field As Double

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private a32Field As Double

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private a33Field As Double

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private deltaXField As Double

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private deltaYField As Double

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private deltaZField As Double

    ''' <summary>
    ''' XmlSerializer reads and writes these public properties, not the private fields, and the
    ''' property names are the element names. Renaming one stops existing XML from loading into
    ''' it. Each value is always written, and an element missing on read leaves that value at 0.
    ''' </summary>
    Public Property A11() As Double
        Get
            Return Me.a11Field
        End Get
        Set(value As Double)
            Me.a11Field = value
        End Set
    End Property

    Public Property A12() As Double
        Get
            Return Me.a12Field
        End Get
        Set(value As Double)
            Me.a12Field = value
        End Set
    End Property

    Public Property A13() As Double
        Get
            Return Me.a13Field
        End Get
        Set(value As Double)
            Me.a13Field = value
        End Set
    End Property

    Public Property A21() As Double
        Get
            Return Me.a21Field
        End Get
        Set(value As Double)
            Me.a21Field = value
        End Set
    End Property

    Public Property A22() As Double
        Get
            Return Me.a22Field
        End Get
        Set(value As Double)
            Me.a22Field = value
        End Set
    End Property

    Public Property A23() As Double
        Get
            Return Me.a23Field
        End Get
        Set(value As Double)
            Me.a23Field = value
        End Set
    End Property

    Public Property A31() As Double
        Get
            Return Me.a31Field
        End Get
        Set(value As Double)
            Me.a31Field = value
        End Set
    End Property

    Public Property A32() As Double
        Get
            Return Me.a32Field
        End Get
        Set(value As Double)
            Me.a32Field = value
        End Set
    End Property

    Public Property A33() As Double
        Get
            Return Me.a33Field
        End Get
        Set(value As Double)
            Me.a33Field = value
        End Set
    End Property

    Public Property DeltaX() As Double
        Get
            Return Me.deltaXField
        End Get
        Set(value As Double)
            Me.deltaXField = value
        End Set
    End Property

    Public Property DeltaY() As Double
        Get
            Return Me.deltaYField
        End Get
        Set(value As Double)
            Me.deltaYField = value
        End Set
    End Property

    Public Property DeltaZ() As Double
        Get
            Return Me.deltaZField
        End Get
        Set(value As Double)
            Me.deltaZField = value
        End Set
    End Property

#Region "Serialization"
    ''' <summary>
    ''' Serializes current EntityBase object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Function Serialize(encoding As Encoding) As String

        ' The encoding only decides the bytes the writer produces and the encoding named in
        ' the XML declaration; the result is always a .NET string. Example:
        ' Serialize(Encoding.Unicode) returns text whose declaration says utf-16.
        Dim reader As StreamReader = Nothing
        Dim mem As MemoryStream = Nothing

        Try
            ' Memory stream to store XML string
            mem = New MemoryStream()

            ' XML writer settings
            Dim xws As New XmlWriterSettings()
            xws.Encoding = encoding

            ' Write XML to memory stream
            Dim xw = XmlWriter.Create(mem, xws)
            ' This is this class's own shared serializer, so the root element is
            ' TransformationMatrix. Public properties become child elements in the standard's
            ' namespace.
            Serializer.Serialize(xw, Me)

            ' Save to string
            mem.Seek(0, SeekOrigin.Begin)
            ' The reader decodes with the chosen encoding unless it finds a byte order mark. An
            ' encoding that writes a mark, such as Encoding.Unicode, is detected from it, and the
            ' mark does not appear in the returned string.
            reader = New StreamReader(mem, encoding)
            Return reader.ReadToEnd()
        Finally
            ' Disposing the reader also disposes mem. The second Dispose on mem is harmless
            ' and covers the case where the reader was never created.
            If Not reader Is Nothing Then
                reader.Dispose()
            End If
            If Not mem Is Nothing Then
                mem.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Serializes current EntityBase object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Function Serialize() As String
        ' UTF8Encoding.UTF8 is the shared Encoding.UTF8 instance, which writes a byte order
        ' mark. The reader in the overload above consumes that mark.
        Return Serialize(UTF8Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Deserializes workflow markup into an EntityBase object
    ''' </summary>
    ''' <param name="xml">string workflow markup to deserialize</param>
    ''' <param name="obj">Output EntityBase object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Function Deserialize(xml As String, ByRef obj As TransformationMatrix, ByRef exception As Exception) As Boolean
        ' Both outputs are reset first, so on failure obj is Nothing and never keeps the
        ' caller's earlier value. A True result always comes with a Nothing exception.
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

    Public Shared Function Deserialize(xml As String, ByRef obj As TransformationMatrix) As Boolean
        ' The exception is discarded. Callers of this overload learn only success or failure.
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(xml As String) As TransformationMatrix
        Dim stringReader As StringReader = Nothing
        Try
            ' A Nothing xml makes the StringReader constructor throw ArgumentNullException. An
            ' empty or malformed string fails inside XmlSerializer.Deserialize, which reports
            ' it as InvalidOperationException.
            stringReader = New StringReader(xml)
            ' The root must be TransformationMatrix in the standard's namespace; any other
            ' root throws InvalidOperationException. The text is already decoded characters,
            ' so the encoding named in its declaration does not govern how it is read.
            Return CType(Serializer.Deserialize(XmlReader.Create(stringReader)), TransformationMatrix)
        Finally
            If Not stringReader Is Nothing Then
                stringReader.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Saves the current EntityBase object to file
    ''' </summary>
    ''' <param name="fileName">name of output file to create</param>
    ''' <param name="encoding">Encoding</param>
    ''' <param name="exception">output Exception value if failed</param>
    ''' <returns>true if can save the object; otherwise, false</returns>
    Public Overridable Function SaveToFile(fileName As String, encoding As System.Text.Encoding, ByRef exception As Exception) As Boolean
        ' The exception is cleared first, so a True result always comes with Nothing.
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Overridable Function SaveToFile(fileName As String, ByRef exception As Exception) As Boolean
        Return SaveToFile(fileName, UTF8Encoding.UTF8, exception)
    End Function

    Public Overridable Sub SaveToFile(fileName As String)
        SaveToFile(fileName, UTF8Encoding.UTF8)
    End Sub

    Public Overridable Sub SaveToFile(fileName As String, encoding As System.Text.Encoding)
        Dim streamWriter As StreamWriter = Nothing
        Try
            ' The XML is built before the file is opened. If serialization throws, an existing
            ' file is never opened or truncated.
            Dim xmlString = Serialize(encoding)
            ' False overwrites any existing file. The bytes are in the encoding passed, with its
            ' byte order mark if it has one. LoadFromFile relies on that mark when
            ' reading the file back.
            streamWriter = New StreamWriter(fileName, False, encoding)
            ' WriteLine adds a line break after the closing tag. Whitespace after the root
            ' element is allowed, so loading is unaffected.
            streamWriter.WriteLine(xmlString)
            ' Close flushes the buffered text on the success path. The Dispose in Finally then
            ' does nothing more and only matters when WriteLine threw.
            streamWriter.Close()
        Finally
            If Not streamWriter Is Nothing Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Load current EntityBase object from file
    ''' </summary>
    ''' <param name="fileName">output file to load</param>
    ''' <param name="encoding">Encoding</param>
    ''' <param name="obj">output EntityBase object</param>
    ''' <param name="exception">output Exception value if failed</param>
    ''' <returns>true if can load the object; otherwise, false</returns>
    Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding, ByRef obj As TransformationMatrix, ByRef exception As Exception) As Boolean
        ' As in Deserialize, obj is cleared before the attempt, so a False result always
        ' leaves it Nothing.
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

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As TransformationMatrix, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, UTF8Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As TransformationMatrix) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(fileName As String) As TransformationMatrix
        Return LoadFromFile(fileName, UTF8Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding) As TransformationMatrix
        Dim fileStream As FileStream = Nothing
        Dim streamReader As StreamReader = Nothing
        Try
            ' FileMode.Open never creates the file, so a missing file throws
            ' FileNotFoundException.
            fileStream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            ' The encoding argument applies only when the file has no byte order mark.
            streamReader = New StreamReader(fileStream, encoding)
            Dim xmlString = streamReader.ReadToEnd()
            streamReader.Close()
            ' Both streams are closed before parsing, so the file handle is released even if
            ' the XML then turns out to be invalid.
            fileStream.Close()
            Return Deserialize(xmlString)
        Finally
            ' Dispose after Close does nothing more. If an exception came before the Close
            ' calls, disposing fileStream first is harmless, because the reader's Dispose then
            ' finds the stream already closed.
            If Not fileStream Is Nothing Then
                fileStream.Dispose()
            End If
            If Not streamReader Is Nothing Then
                streamReader.Dispose()
            End If
        End Try
    End Function

#End Region

#Region "XmlSerializer"
    ''' <summary>
    ''' One serializer is kept per class because building an XmlSerializer is costly. Each class
    ''' declares its own sSerializer, so each writes with its own root element and never shares
    ''' another class's instance.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

    ''' <summary>
    ''' XmlSerializer singleton
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            ' The first use creates the instance, and later calls reuse it. The check takes no
            ' lock, so concurrent first calls may each build one, and the last assignment is
            ' kept.
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(TransformationMatrix))
            End If
            Return sSerializer
        End Get
    End Property ' Serializer

#End Region

End Class

''' <summary>
''' Base class for all geometric objects in the product ontology
''' </summary>
''' <remarks></remarks>
<Serializable(),
    System.Xml.Serialization.XmlInclude(GetType(Part)),
    System.Xml.Serialization.XmlInclude(GetType(Part_Single)),
    System.Xml.Serialization.XmlInclude(GetType(Part_Assembly)),
    System.Xml.Serialization.XmlInclude(GetType(Feature)),
    System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),
    System.ComponentModel.DesignerCategoryAttribute("code"),
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),
    System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)>
Public MustInherit Class GeometricObject
    Inherits IppDMSentity

    ''' <summary>
    ''' The class is MustInherit, so only subclass instances are ever written. The XmlInclude
    ''' list (Part, Part_Single, Part_Assembly, Feature) is what lets this class's serializer
    ''' write and read those types. An instance of any other subclass makes Serialize throw
    ''' InvalidOperationException.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private locationField As String

    ''' <summary>
    ''' PartAdaptor is a Boolean, so it is always written and reads back as False when absent.
    ''' Location and Symmetry are omitted while they are Nothing.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private partAdaptorField As Boolean

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private symmetryField As String

    Public Property Location() As String
        Get
            Return Me.locationField
        End Get
        Set(value As String)
            Me.locationField = value
        End Set
    End Property

    Public Property PartAdaptor() As Boolean
        Get
            Return Me.partAdaptorField
        End Get
        Set(value As Boolean)
            Me.partAdaptorField = value
        End Set
    End Property

    Public Property Symmetry() As String
        Get
            Return Me.symmetryField
        End Get
        Set(value As String)
            Me.symmetryField = value
        End Set
    End Property

#Region "Serialization"
    ''' <summary>
    ''' Serializes current EntityBase object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Overloads Function Serialize(encoding As Encoding) As String

        Dim reader As StreamReader = Nothing
        Dim mem As MemoryStream = Nothing

        Try
            ' Memory stream to store XML string
            mem = New MemoryStream()

            ' XML writer settings
            Dim xws As New XmlWriterSettings()
            xws.Encoding = encoding

            ' Write XML to memory stream
            Dim xw = XmlWriter.Create(mem, xws)
            ' Through a GeometricObject-typed reference the root is always GeometricObject,
            ' whatever the runtime type. The xsi:type attribute records the runtime type.
            ' Example: a Part_Single gives root GeometricObject with xsi:type Part_Single.
            Serializer.Serialize(xw, Me)

            ' Save to string
            mem.Seek(0, SeekOrigin.Begin)
            reader = New StreamReader(mem, encoding)
            Return reader.ReadToEnd()
        Finally
            If Not reader Is Nothing Then
                reader.Dispose()
            End If
            If Not mem Is Nothing Then
                mem.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Serializes current EntityBase object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Overloads Function Serialize() As String
        Return Serialize(UTF8Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Deserializes workflow markup into an EntityBase object
    ''' </summary>
    ''' <param name="xml">string workflow markup to deserialize</param>
    ''' <param name="obj">Output EntityBase object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Function Deserialize(xml As String, ByRef obj As GeometricObject, ByRef exception As Exception) As Boolean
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

    Public Shared Function Deserialize(xml As String, ByRef obj As GeometricObject) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(xml As String) As GeometricObject
        Dim stringReader As StringReader = Nothing
        Try
            stringReader = New StringReader(xml)
            ' Only a document whose root is GeometricObject is accepted. XML written by
            ' Part.Serialize or Feature.Serialize (root Part or Feature) throws
            ' InvalidOperationException here and must be read with that class's Deserialize.
            ' The cast succeeds for every type in the XmlInclude list.
            Return CType(Serializer.Deserialize(XmlReader.Create(stringReader)), GeometricObject)
        Finally
            If Not stringReader Is Nothing Then
                stringReader.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Saves the current EntityBase object to file
    ''' </summary>
    ''' <param name="fileName">name of output file to create</param>
    ''' <param name="encoding">Encoding</param>
    ''' <param name="exception">output Exception value if failed</param>
    ''' <returns>true if can save the object; otherwise, false</returns>
    Public Overridable Overloads Function SaveToFile(fileName As String, encoding As System.Text.Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Overridable Overloads Function SaveToFile(fileName As String, ByRef exception As Exception) As Boolean
        Return SaveToFile(fileName, UTF8Encoding.UTF8, exception)
    End Function

    Public Overridable Overloads Sub SaveToFile(fileName As String)
        SaveToFile(fileName, UTF8Encoding.UTF8)
    End Sub

    Public Overridable Overloads Sub SaveToFile(fileName As String, encoding As System.Text.Encoding)
        Dim streamWriter As StreamWriter = Nothing
        Try
            Dim xmlString = Serialize(encoding)
            streamWriter = New StreamWriter(fileName, False, encoding)
            streamWriter.WriteLine(xmlString)
            streamWriter.Close()
        Finally
            If Not streamWriter Is Nothing Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Load current EntityBase object from file
    ''' </summary>
    ''' <param name="fileName">output file to load</param>
    ''' <param name="encoding">Encoding</param>
    ''' <param name="obj">output EntityBase object</param>
    ''' <param name="exception">output Exception value if failed</param>
    ''' <returns>true if can load the object; otherwise, false</returns>
    Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding, ByRef obj As GeometricObject, ByRef exception As Exception) As Boolean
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

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As GeometricObject, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, UTF8Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As GeometricObject) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(fileName As String) As GeometricObject
        Return LoadFromFile(fileName, UTF8Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding) As GeometricObject
        Dim fileStream As FileStream = Nothing
        Dim streamReader As StreamReader = Nothing
        Try
            fileStream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            streamReader = New StreamReader(fileStream, encoding)
            Dim xmlString = streamReader.ReadToEnd()
            streamReader.Close()
            fileStream.Close()
            Return Deserialize(xmlString)
        Finally
            If Not fileStream Is Nothing Then
                fileStream.Dispose()
            End If
            If Not streamReader Is Nothing Then
                streamReader.Dispose()
            End If
        End Try
    End Function

#End Region

#Region "XmlSerializer"
    ''' <summary>
    ''' This is separate from the instances in Part and Feature. It is built for GeometricObject
    ''' and its XmlInclude list only.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

    ''' <summary>
    ''' XmlSerializer singleton
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(GeometricObject))
            End If
            Return sSerializer
        End Get
    End Property ' Serializer

#End Region

End Class

''' <summary>
''' Single part or part assembly within a PDM System
''' </summary>
''' <remarks></remarks>
<Serializable(),
  System.Xml.Serialization.XmlIncludeAttribute(GetType(Part_Single)),
  System.Xml.Serialization.XmlIncludeAttribute(GetType(Part_Assembly)),
  System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),
  System.ComponentModel.DesignerCategoryAttribute("code"),
  System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),
  System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)>
Public MustInherit Class Part
    Inherits GeometricObject

    ''' <summary>
    ''' The class is MustInherit. Its own serializer knows only Part_Single and Part_Assembly,
    ''' so a Part document always names one of them in xsi:type under root Part.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private descriptionField As String

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private pDMmaturityField As String

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private pDMstructureIndicatorField As String

    ''' <summary>
    ''' XmlElement with no wrapper writes each array item as its own PDMvariant element, in
    ''' array order. A Nothing array writes no element.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private pDMvariantField() As String

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private pDMversionField As String

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private qAmaturityField As String

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private qAversionField As String

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private qAversionBaseInstanceField As ID4Referencing

    ''' <summary>
    ''' This uses the same flat layout: one Feature element per item, with no enclosing list
    ''' element.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private featureField() As Feature

    ''' <summary>
    ''' Each reference becomes one InspectionTask_ref element, in array order.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Private inspectionTask_refField() As ID4Referencing

    Public Property Description() As String
        Get
            Return Me.descriptionField
        End Get
        Set(value As String)
            Me.descriptionField = value
        End Set
    End Property

    Public Property PDMmaturity() As String
        Get
            Return Me.pDMmaturityField
        End Get
        Set(value As String)
            Me.pDMmaturityField = value
        End Set
    End Property

    Public Property PDMstructureIndicator() As String
        Get
            Return Me.pDMstructureIndicatorField
        End Get
        Set(value As String)
            Me.pDMstructureIndicatorField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("PDMvariant")>
    Public Property PDMvariant() As String()
        Get
            Return Me.pDMvariantField
        End Get
        Set(value As String())
            Me.pDMvariantField = value
        End Set
    End Property

    Public Property PDMversion() As String
        Get
            Return Me.pDMversionField
        End Get
        Set(value As String)
            Me.pDMversionField = value
        End Set
    End Property

    Public Property QAmaturity() As String
        Get
            Return Me.qAmaturityField
        End Get
        Set(value As String)
            Me.qAmaturityField = value
        End Set
    End Property

    Public Property QAversion() As String
        Get
            Return Me.qAversionField
        End Get
        Set(value As String)
            Me.qAversionField = value
        End Set
    End Property

    Public Property QAversionBaseInstance() As ID4Referencing
        Get
            Return Me.qAversionBaseInstanceField
        End Get
        Set(value As ID4Referencing)
            Me.qAversionBaseInstanceField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("Feature")>
    Public Property Feature() As Feature()
        Get
            Return Me.featureField
        End Get
        Set(value As Feature())
            Me.featureField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("InspectionTask_ref")>
    Public Property InspectionTask_ref() As ID4Referencing()
        Get
            Return Me.inspectionTask_refField
        End Get
        Set(value As ID4Referencing())
            Me.inspectionTask_refField = value
        End Set
    End Property

#Region "Serialization"
    ''' <summary>
    ''' Serializes current EntityBase object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Overloads Function Serialize(encoding As Encoding) As String

        ' Serialize and SaveToFile here are declared Overloads with the same signatures as
        ' GeometricObject's, so they hide those methods rather than override them. The static
        ' type of the variable picks the version. A Part held in a GeometricObject variable is
        ' written with root GeometricObject. Held in a Part variable, the root is Part. A file
        ' can only be read back by the LoadFromFile of the class whose root it carries.
        Dim reader As StreamReader = Nothing
        Dim mem As MemoryStream = Nothing

        Try
            ' Memory stream to store XML string
            mem = New MemoryStream()

            ' XML writer settings
            Dim xws As New XmlWriterSettings()
            xws.Encoding = encoding

            ' Write XML to memory stream
            Dim xw = XmlWriter.Create(mem, xws)
            Serializer.Serialize(xw, Me)

            ' Save to string
            mem.Seek(0, SeekOrigin.Begin)
            reader = New StreamReader(mem, encoding)
            Return reader.ReadToEnd()
        Finally
            If Not reader Is Nothing Then
                reader.Dispose()
            End If
            If Not mem Is Nothing Then
                mem.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Serializes current EntityBase object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Overloads Function Serialize() As String
        Return Serialize(UTF8Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Deserializes workflow markup into an EntityBase object
    ''' </summary>
    ''' <param name="xml">string workflow markup to deserialize</param>
    ''' <param name="obj">Output EntityBase object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Overloads Shared Function Deserialize(xml As String, ByRef obj As Part, ByRef exception As Exception) As Boolean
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

    Public Overloads Shared Function Deserialize(xml As String, ByRef obj As Part) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Overloads Shared Function Deserialize(xml As String) As Part
        Dim stringReader As StringReader = Nothing
        Try
            stringReader = New StringReader(xml)
            ' The root must be Part, in the standard's namespace. The serializer returns a
            ' Part_Single or Part_Assembly according to the xsi:type, and the cast keeps it.
            Return CType(Serializer.Deserialize(XmlReader.Create(stringReader)), Part)
        Finally
            If Not stringReader Is Nothing Then
                stringReader.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Saves the current EntityBase object to file
    ''' </summary>
    ''' <param name="fileName">name of output file to create</param>
    ''' <param name="encoding">Encoding</param>
    ''' <param name="exception">output Exception value if failed</param>
    ''' <returns>true if can save the object; otherwise, false</returns>
    Public Overridable Overloads Function SaveToFile(fileName As String, encoding As System.Text.Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Overridable Overloads Function SaveToFile(fileName As String, ByRef exception As Exception) As Boolean
        Return SaveToFile(fileName, UTF8Encoding.UTF8, exception)
    End Function

    Public Overridable Overloads Sub SaveToFile(fileName As String)
        SaveToFile(fileName, UTF8Encoding.UTF8)
    End Sub

    Public Overridable Overloads Sub SaveToFile(fileName As String, encoding As System.Text.Encoding)
        Dim streamWriter As StreamWriter = Nothing
        Try
            Dim xmlString = Serialize(encoding)
            streamWriter = New StreamWriter(fileName, False, encoding)
            streamWriter.WriteLine(xmlString)
            streamWriter.Close()
        Finally
            If Not streamWriter Is Nothing Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Load current EntityBase object from file
    ''' </summary>
    ''' <param name="fileName">output file to load</param>
    ''' <param name="encoding">Encoding</param>
    ''' <param name="obj">output EntityBase object</param>
    ''' <param name="exception">output Exception value if failed</param>
    ''' <returns>true if can load the object; otherwise, false</returns>
    Public Overloads Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding, ByRef obj As Part, ByRef exception As Exception) As Boolean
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

    Public Overloads Shared Function LoadFromFile(fileName As String, ByRef obj As Part, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, UTF8Encoding.UTF8, obj, exception)
    End Function

    Public Overloads Shared Function LoadFromFile(fileName As String, ByRef obj As Part) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Overloads Shared Function LoadFromFile(fileName As String) As Part
        Return LoadFromFile(fileName, UTF8Encoding.UTF8)
    End Function

    Public Overloads Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding) As Part
        Dim fileStream As FileStream = Nothing
        Dim streamReader As StreamReader = Nothing
        Try
            fileStream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            streamReader = New StreamReader(fileStream, encoding)
            Dim xmlString = streamReader.ReadToEnd()
            streamReader.Close()
            fileStream.Close()
            Return Deserialize(xmlString)
        Finally
            If Not fileStream Is Nothing Then
                fileStream.Dispose()
            End If
            If Not streamReader Is Nothing Then
                streamReader.Dispose()
            End If
        End Try
    End Function

#End Region

#Region "XmlSerializer"
    ''' <summary>
    ''' This is built for Part, so it knows Part_Single and Part_Assembly but not Feature as a
    ''' root.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

    ''' <summary>
    ''' XmlSerializer singleton
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(Part))
            End If
            Return sSerializer
        End Get
    End Property ' Serializer

#End Region

End Class

''' <summary>
''' Meaningful geometric region on a part
''' </summary>
''' <remarks></remarks>
<Serializable(),
  System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),
  System.ComponentModel.DesignerCategoryAttribute("code"),
  System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),
  System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)>
Public Class Feature
    Inherits GeometricObject

#Region "Serialization"
    ''' <summary>
    ''' Serializes current EntityBase object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Overloads Function Serialize(encoding As Encoding) As String

        ' Feature is concrete and lists no XmlInclude, so a plain Feature is written with root
        ' Feature and no xsi:type attribute. Its Serialize also hides GeometricObject's. A
        ' Feature reached through a GeometricObject variable is written by GeometricObject's
        ' serializer instead, with root GeometricObject.
        Dim reader As StreamReader = Nothing
        Dim mem As MemoryStream = Nothing

        Try
            ' Memory stream to store XML string
            mem = New MemoryStream()

            ' XML writer settings
            Dim xws As New XmlWriterSettings()
            xws.Encoding = encoding

            ' Write XML to memory stream
            Dim xw = XmlWriter.Create(mem, xws)
            Serializer.Serialize(xw, Me)

            ' Save to string
            mem.Seek(0, SeekOrigin.Begin)
            reader = New StreamReader(mem, encoding)
            Return reader.ReadToEnd()
        Finally
            If Not reader Is Nothing Then
                reader.Dispose()
            End If
            If Not mem Is Nothing Then
                mem.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Serializes current EntityBase object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Overloads Function Serialize() As String
        Return Serialize(UTF8Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Deserializes workflow markup into an EntityBase object
    ''' </summary>
    ''' <param name="xml">string workflow markup to deserialize</param>
    ''' <param name="obj">Output EntityBase object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Overloads Shared Function Deserialize(xml As String, ByRef obj As Feature, ByRef exception As Exception) As Boolean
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

    Public Overloads Shared Function Deserialize(xml As String, ByRef obj As Feature) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Overloads Shared Function Deserialize(xml As String) As Feature
        Dim stringReader As StringReader = Nothing
        Try
            stringReader = New StringReader(xml)
            ' The root must be Feature. A document written through GeometricObject's
            ' serializer has a different root and throws here.
            Return CType(Serializer.Deserialize(XmlReader.Create(stringReader)), Feature)
        Finally
            If Not stringReader Is Nothing Then
                stringReader.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Saves the current EntityBase object to file
    ''' </summary>
    ''' <param name="fileName">name of output file to create</param>
    ''' <param name="encoding">Encoding</param>
    ''' <param name="exception">output Exception value if failed</param>
    ''' <returns>true if can save the object; otherwise, false</returns>
    Public Overridable Overloads Function SaveToFile(fileName As String, encoding As System.Text.Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Overridable Overloads Function SaveToFile(fileName As String, ByRef exception As Exception) As Boolean
        Return SaveToFile(fileName, UTF8Encoding.UTF8, exception)
    End Function

    Public Overridable Overloads Sub SaveToFile(fileName As String)
        SaveToFile(fileName, UTF8Encoding.UTF8)
    End Sub

    Public Overridable Overloads Sub SaveToFile(fileName As String, encoding As System.Text.Encoding)
        Dim streamWriter As StreamWriter = Nothing
        Try
            Dim xmlString = Serialize(encoding)
            streamWriter = New StreamWriter(fileName, False, encoding)
            streamWriter.WriteLine(xmlString)
            streamWriter.Close()
        Finally
            If Not streamWriter Is Nothing Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Load current EntityBase object from file
    ''' </summary>
    ''' <param name="fileName">output file to load</param>
    ''' <param name="encoding">Encoding</param>
    ''' <param name="obj">output EntityBase object</param>
    ''' <param name="exception">output Exception value if failed</param>
    ''' <returns>true if can load the object; otherwise, false</returns>
    Public Overloads Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding, ByRef obj As Feature, ByRef exception As Exception) As Boolean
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

    Public Overloads Shared Function LoadFromFile(fileName As String, ByRef obj As Feature, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, UTF8Encoding.UTF8, obj, exception)
    End Function

    Public Overloads Shared Function LoadFromFile(fileName As String, ByRef obj As Feature) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Overloads Shared Function LoadFromFile(fileName As String) As Feature
        Return LoadFromFile(fileName, UTF8Encoding.UTF8)
    End Function

    Public Overloads Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding) As Feature
        Dim fileStream As FileStream = Nothing
        Dim streamReader As StreamReader = Nothing
        Try
            fileStream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            streamReader = New StreamReader(fileStream, encoding)
            Dim xmlString = streamReader.ReadToEnd()
            streamReader.Close()
            fileStream.Close()
            Return Deserialize(xmlString)
        Finally
            If Not fileStream Is Nothing Then
                fileStream.Dispose()
            End If
            If Not streamReader Is Nothing Then
                streamReader.Dispose()
            End If
        End Try
    End Function

#End Region

#Region "XmlSerializer"
    ''' <summary>
    ''' This is built for Feature alone. With no XmlInclude on Feature, it writes and reads only
    ''' the Feature type itself.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

    ''' <summary>
    ''' XmlSerializer singleton
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(Feature))
            End If
            Return sSerializer
        End Get
    End Property ' Serializer

#End Region

End Class
