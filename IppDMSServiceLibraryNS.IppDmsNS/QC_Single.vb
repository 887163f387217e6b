' Represents a single quality check that adds GeoObjectDetail strings and one Tolerance_ref
' reference to the QC base, and persists itself with its own serializer built for QC_Single. Its
' Serialize, Deserialize, SaveToFile and LoadFromFile members shadow those of QC, so the set that
' runs depends on the declared type of the variable used. Through a QC_Single variable the root
' element is QC_Single; through a QC variable, QC's serializer writes a QC root marked with
' xsi:type. The two forms are not interchangeable, so a document must be read through the same
' class that wrote it.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text


''' <summary>
''' The root element name comes from the class, so this class's Deserialize expects a document
''' beginning with a QC_Single element in the namespace given.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class QC_Single
    Inherits QC
    
    ''' <summary>
    ''' Backing array for GeoObjectDetail. Nothing and an empty array both write no GeoObjectDetail
    ''' elements.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private geoObjectDetailField() As String
    
    ''' <summary>
    ''' A single reference rather than an array, so at most one Tolerance_ref element is written.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private tolerance_refField As ID4Referencing
    
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Each string becomes one GeoObjectDetail element. These follow the inherited QC members,
    ''' because XmlSerializer writes base-class members first.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("GeoObjectDetail")>  _
    Public Property GeoObjectDetail() As String()
        Get
            Return Me.geoObjectDetailField
        End Get
        Set
            Me.geoObjectDetailField = value
        End Set
    End Property
    
    Public Property Tolerance_ref() As ID4Referencing
        Get
            Return Me.tolerance_refField
        End Get
        Set
            Me.tolerance_refField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Kept apart from QC's cached serializer. This one maps QC_Single directly, so it needs no
    ''' xsi:type to know the type.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(QC_Single))
            End If
            Return sSerializer
        End Get
    End Property
    
    '''<summary>
    '''Serializes current QC_Single object into an XML string
    '''</summary>
    '''<returns>string XML value</returns>
    Public Overridable Shadows Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing
        Try
            ms = New MemoryStream
            Dim settings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings
            settings.Encoding = encoding
            Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, settings)
            ' With this serializer the output root is QC_Single, unlike the QC root that
            ' QC.Serialize produces for the same object.
            Serializer.Serialize(writer, Me)
            
            ms.Seek(0, SeekOrigin.Begin)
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
    '''Deserializes workflow markup into an QC_Single object
    '''</summary>
    '''<returns>Output QC_Single object</returns>
    Public Shared Shadows Function Deserialize(ByVal xml As String, ByRef obj As QC_Single, ByRef exception As Exception) As Boolean
        ' Shadows hides QC's Shared Deserialize overloads by name. That is also what lets
        ' Deserialize(xml) return QC_Single even though QC has one with the same parameters.
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As Exception
             exception = ex
            return false
        End Try
    End Function
    
    ''' <summary>
    ''' Returns only success or failure; the caught exception is discarded.
    ''' </summary>
    Public Shared Shadows Function Deserialize(ByVal xml As String, ByRef obj As QC_Single) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function
    
    Public Shared Shadows Function Deserialize(ByVal xml As String) As QC_Single
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            ' Parses with the QC_Single serializer. A document written through QC.Serialize has a
            ' QC root, so it is rejected here with an exception.
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)),QC_Single)
        Finally
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function
    
    '''<summary>
    '''Serializes current QC_Single object into file
    '''</summary>
    '''<param name="fileName">full path of outupt xml file</param>
    '''<param name="exception">output Exception value if failed</param>
    '''<returns>true if can serialize and save into file; otherwise, false</returns>
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            ' Any exception from serialization or file writing is turned into a False result, with
            ' the cause in the exception output.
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
            ' Serialize here resolves to QC_Single's own version, so the file gets a QC_Single
            ' root element.
            Dim xml As String = Serialize(encoding)
            ' Passing False for append replaces any existing file, and the same encoding is used
            ' for both the bytes and the declaration.
            sw = New StreamWriter(fileName, false, encoding)
            sw.WriteLine(xml)
            sw.Close
        Finally
            If sw IsNot Nothing Then sw.Dispose()
        End Try
    End Sub
    
    '''<summary>
    '''Deserializes xml markup from file into an QC_Single object
    '''</summary>
    '''<param name="fileName">string xml file to load and deserialize</param>
    '''<param name="obj">Output QC_Single object</param>
    '''<param name="exception">output Exception value if deserialize failed</param>
    '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As QC_Single, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            ' On failure obj stays Nothing, having been cleared just above, and exception carries
            ' the cause.
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As Exception
             exception = ex
            return false
        End Try
    End Function
    
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByRef obj As QC_Single, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByRef obj As QC_Single) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function
    
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String) As QC_Single
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' Reads the whole file as text and parses it with this class's Deserialize. A file saved
    ''' through QC.SaveToFile has a QC root and fails here.
    ''' </summary>
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As QC_Single
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' FileMode.Open with read access means the file must already exist; a missing path
            ' throws.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs, encoding)
            Dim xml As String = sr.ReadToEnd
            sr.Close
            fs.Close
            
            ' Deserialize resolves to this class's shadowing version, so the result is typed
            ' QC_Single.
            Return Deserialize(xml)
        Finally
            If fs IsNot Nothing Then fs.Dispose()
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function
End Class
