' Provides XML persistence for a form element derived from IPE_Single, which declares no data of
' its own here. One serializer created for IPE_Form turns instances into text in
' Serialize(encoding) and back in Deserialize(xml). SaveToFile writes that text to disk, and
' LoadFromFile reads a file's text and parses it. The Boolean overloads catch any exception and
' return it through a ByRef parameter, while the Sub and object-returning forms let exceptions
' propagate. Omitted encodings default to UTF-8 throughout, which keeps save and load symmetric.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text


''' <summary>
''' The root is declared without an explicit name, so the element is named after the class.
''' Documents must start with an IPE_Form element in the namespace given.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class IPE_Form
    Inherits IPE_Single
    
    ''' <summary>
    ''' Static cache filled by the Serializer property and reused by every IPE_Form instance.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Returns the cached serializer, constructing it only while the cache is still Nothing.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(IPE_Form))
            End If
            Return sSerializer
        End Get
    End Property
    
    '''<summary>
    '''Serializes current IPE_Form object into an XML string
    '''</summary>
    '''<returns>string XML value</returns>
    Public Overridable Shadows Function Serialize(ByVal encoding As System.Text.Encoding) As String
        ' Writing into a byte stream rather than a StringWriter lets the chosen encoding control
        ' both the declaration and the bytes produced. A StringWriter would make the declaration
        ' name UTF-16.
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing
        Try
            ms = New MemoryStream
            Dim settings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings
            settings.Encoding = encoding
            Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, settings)
            Serializer.Serialize(writer, Me)
            
            ms.Seek(0, SeekOrigin.Begin)
            ' Decoding with the same encoding used for writing is what keeps non-ASCII text intact
            ' in the returned string.
            sr = New StreamReader(ms, encoding)
            Return sr.ReadToEnd
        Finally
            If sr IsNot Nothing Then sr.Dispose()
            If ms IsNot Nothing Then ms.Dispose()
        End Try
    End Function
    
    ''' <summary>
    ''' Parameterless form fixed to UTF-8.
    ''' </summary>
    Public Overridable Shadows Function Serialize() As String
        Return Me.Serialize(System.Text.Encoding.UTF8)
    End Function
    
    '''<summary>
    '''Deserializes workflow markup into an IPE_Form object
    '''</summary>
    '''<returns>Output IPE_Form object</returns>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_Form, ByRef exception As Exception) As Boolean
        exception = Nothing
        ' Cleared before the attempt, so the caller never sees an object left over from an earlier
        ' call when parsing fails.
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
    ''' For callers that only need success or failure. The exception is still caught, just not
    ''' returned.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_Form) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function
    
    Public Shared Function Deserialize(ByVal xml As String) As IPE_Form
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            ' The serializer was built for IPE_Form, so whenever parsing succeeds the cast yields
            ' an IPE_Form. A document with another root throws before reaching the cast.
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)),IPE_Form)
        Finally
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function
    
    '''<summary>
    '''Serializes current IPE_Form object into file
    '''</summary>
    '''<param name="fileName">full path of outupt xml file</param>
    '''<param name="exception">output Exception value if failed</param>
    '''<returns>true if can serialize and save into file; otherwise, false</returns>
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            ' Any exception from the Sub overload, whether from serialization or file I/O, is
            ' caught here and reported through the exception output.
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
            ' The file is opened only after Serialize has succeeded. Passing False for append
            ' replaces any previous contents, and the same encoding is used for the file bytes,
            ' matching the declaration inside the XML.
            sw = New StreamWriter(fileName, false, encoding)
            sw.WriteLine(xml)
            sw.Close
        Finally
            If sw IsNot Nothing Then sw.Dispose()
        End Try
    End Sub
    
    '''<summary>
    '''Deserializes xml markup from file into an IPE_Form object
    '''</summary>
    '''<param name="fileName">string xml file to load and deserialize</param>
    '''<param name="obj">Output IPE_Form object</param>
    '''<param name="exception">output Exception value if deserialize failed</param>
    '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As IPE_Form, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            ' A missing file, a read error and an invalid document all end in this Catch, with obj
            ' left as Nothing.
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As Exception
             exception = ex
            return false
        End Try
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_Form, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_Form) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String) As IPE_Form
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As IPE_Form
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' FileMode.Open with read access never creates the file; the path must already exist.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs, encoding)
            Dim xml As String = sr.ReadToEnd
            sr.Close
            fs.Close
            
            ' The text is parsed only after the file has been fully read and closed.
            Return Deserialize(xml)
        Finally
            If fs IsNot Nothing Then fs.Dispose()
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function
End Class
