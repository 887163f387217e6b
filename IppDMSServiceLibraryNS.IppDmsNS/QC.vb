' Defines the abstract base for quality-check elements. It carries a description, Function
' strings, a part version, Part_ref and IPE_ref references and actual-element-detection
' calculations, together with XML persistence. The serializer is built for QC itself, and through
' the XmlInclude attributes it also knows QC_Single and QC_Group. One QC reference can therefore
' write either subtype, and Deserialize returns whichever subtype the document names. SaveToFile
' and LoadFromFile wrap Serialize(encoding) and Deserialize(xml), the Boolean overloads turn
' exceptions into a False result, and UTF-8 is the default encoding.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text


''' <summary>
''' XmlInclude registers QC_Single and QC_Group with this serializer. An instance of a QC subclass
''' not listed here cannot be written through QC's Serialize.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(QC_Single)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(QC_Group))>  _
Public MustInherit Class QC
    Inherits IppDMSentity
    
    ''' <summary>
    ''' Backing value for AllAssembliesReferenced. Its default of False cannot be told apart from an
    ''' explicit False without the Specified flag below.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private allAssembliesReferencedField As Boolean
    
    ''' <summary>
    ''' Paired flag in the XmlSerializer Specified pattern. AllAssembliesReferenced is written only
    ''' when this is True, and reading XML that contains that element sets it to True.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private allAssembliesReferencedFieldSpecified As Boolean
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private descriptionField As String
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private functionField() As String
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private partQAversionField As String
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private part_refField() As ID4Referencing
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private iPE_refField() As ID4Referencing
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private calculation_ActualElementDetectionField() As Calculation_ActualElementDetection
    
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    ''' <summary>
    ''' Protected because QC is MustInherit; only subclasses such as QC_Single construct it.
    ''' </summary>
    Protected Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Setting this property alone does not put it into the XML. For example,
    ''' AllAssembliesReferenced = True with AllAssembliesReferencedSpecified still False produces no
    ''' element at all.
    ''' </summary>
    Public Property AllAssembliesReferenced() As Boolean
        Get
            Return Me.allAssembliesReferencedField
        End Get
        Set
            Me.allAssembliesReferencedField = value
        End Set
    End Property
    
    ''' <summary>
    ''' XmlIgnore keeps the flag itself out of the document. The serializer consults it only to
    ''' decide whether to emit the paired value.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property AllAssembliesReferencedSpecified() As Boolean
        Get
            Return Me.allAssembliesReferencedFieldSpecified
        End Get
        Set
            Me.allAssembliesReferencedFieldSpecified = value
        End Set
    End Property
    
    Public Property Description() As String
        Get
            Return Me.descriptionField
        End Get
        Set
            Me.descriptionField = value
        End Set
    End Property
    
    ''' <summary>
    ''' [Function] is bracketed because Function is a Visual Basic keyword. XmlElement keeps the
    ''' element name Function and writes each array entry as a separate repeated element with no
    ''' wrapping list. For example, {"a", "b"} writes two Function elements, and Nothing writes
    ''' none.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Function")>  _
    Public Property [Function]() As String()
        Get
            Return Me.functionField
        End Get
        Set
            Me.functionField = value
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
    
    ''' <summary>
    ''' Part_ref and IPE_ref both hold ID4Referencing entries but are kept apart by element name, so
    ''' an entry written as Part_ref is read back only into Part_ref.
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
    
    <System.Xml.Serialization.XmlElementAttribute("IPE_ref")>  _
    Public Property IPE_ref() As ID4Referencing()
        Get
            Return Me.iPE_refField
        End Get
        Set
            Me.iPE_refField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Each array entry is written as one Calculation_ActualElementDetection element directly under
    ''' the QC element, in array order.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Calculation_ActualElementDetection")>  _
    Public Property Calculation_ActualElementDetection() As Calculation_ActualElementDetection()
        Get
            Return Me.calculation_ActualElementDetectionField
        End Get
        Set
            Me.calculation_ActualElementDetectionField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Built for the abstract QC type. The XmlInclude list on the class is how this serializer
    ''' learns the concrete subtypes it may meet.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(QC))
            End If
            Return sSerializer
        End Get
    End Property
    
    '''<summary>
    '''Serializes current QC object into an XML string
    '''</summary>
    '''<returns>string XML value</returns>
    Public Overridable Shadows Function Serialize(ByVal encoding As System.Text.Encoding) As String
        ' Declared outside Try so that Finally can dispose whichever of the two was created before
        ' a failure.
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing
        Try
            ms = New MemoryStream
            Dim settings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings
            settings.Encoding = encoding
            Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, settings)
            ' For a QC_Single instance this writes a root element named QC carrying an xsi:type
            ' attribute of QC_Single, not a QC_Single root element, because the serializer's root
            ' type is QC.
            Serializer.Serialize(writer, Me)
            
            ms.Seek(0, SeekOrigin.Begin)
            ' The stream was rewound just before this, so the reader decodes the whole document
            ' with the encoding that produced it.
            sr = New StreamReader(ms, encoding)
            Return sr.ReadToEnd
        Finally
            If sr IsNot Nothing Then sr.Dispose()
            If ms IsNot Nothing Then ms.Dispose()
        End Try
    End Function
    
    ''' <summary>
    ''' UTF-8 convenience form.
    ''' </summary>
    Public Overridable Shadows Function Serialize() As String
        Return Me.Serialize(System.Text.Encoding.UTF8)
    End Function
    
    '''<summary>
    '''Deserializes workflow markup into an QC object
    '''</summary>
    '''<returns>Output QC object</returns>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As QC, ByRef exception As Exception) As Boolean
        exception = Nothing
        ' obj is cleared first, so a failed parse leaves the caller with Nothing rather than a
        ' stale object.
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As Exception
             exception = ex
            return false
        End Try
    End Function
    
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As QC) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function
    
    Public Shared Function Deserialize(ByVal xml As String) As QC
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            ' QC cannot be instantiated, so a successful result is an instance of the subtype
            ' named by the document's xsi:type attribute. A QC root without xsi:type cannot
            ' produce an object and throws.
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)),QC)
        Finally
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function
    
    '''<summary>
    '''Serializes current QC object into file
    '''</summary>
    '''<param name="fileName">full path of outupt xml file</param>
    '''<param name="exception">output Exception value if failed</param>
    '''<returns>true if can serialize and save into file; otherwise, false</returns>
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            ' Exceptions from either serialization or file writing are caught here and returned
            ' through the exception output with a False result.
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As Exception
             exception = ex
            return false
        End Try
    End Function
    
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function
    
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As StreamWriter = Nothing
        Try
            Dim xml As String = Serialize(encoding)
            ' Overwrites fileName with the text from Serialize. The file's root is therefore QC
            ' with the subtype in xsi:type, which QC.LoadFromFile can read back.
            sw = New StreamWriter(fileName, false, encoding)
            sw.WriteLine(xml)
            sw.Close
        Finally
            If sw IsNot Nothing Then sw.Dispose()
        End Try
    End Sub
    
    '''<summary>
    '''Deserializes xml markup from file into an QC object
    '''</summary>
    '''<param name="fileName">string xml file to load and deserialize</param>
    '''<param name="obj">Output QC object</param>
    '''<param name="exception">output Exception value if deserialize failed</param>
    '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As QC, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            ' A missing file and an invalid document both end in the Catch below, with obj left as
            ' Nothing.
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As Exception
             exception = ex
            return false
        End Try
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As QC, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As QC) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String) As QC
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' Loads through QC's serializer, so it accepts files written by QC.SaveToFile and returns the
    ''' subtype they name.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As QC
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' FileMode.Open requires an existing file; nothing is created on a missing path.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs, encoding)
            Dim xml As String = sr.ReadToEnd
            sr.Close
            fs.Close
            
            Return Deserialize(xml)
        Finally
            If fs IsNot Nothing Then fs.Dispose()
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function
End Class
