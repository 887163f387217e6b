' Lets a curve element, which declares no members of its own beyond IPE_Freeform, be written to
' and read from XML strings and files. The serializer used is built for IPE_Curve. Saving funnels
' into Serialize(encoding) and loading into Deserialize(xml); the file methods only add reading or
' writing of text around those. Overloads with ByRef outputs catch failures and report a False
' result, and overloads without an encoding use UTF-8. Because the serializer targets IPE_Curve,
' the root element is named IPE_Curve and the public members inherited from IPE_Freeform are
' written beneath it.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text


''' <summary>
''' Both attributes bind the type and its root element to the namespace given. Incoming XML whose
''' IPE_Curve root sits in any other namespace is rejected by Deserialize.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class IPE_Curve
    Inherits IPE_Freeform
    
    ''' <summary>
    ''' One cached serializer shared by all IPE_Curve instances. It is filled in by the Serializer
    ''' property.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Built lazily, so no serializer is constructed until XML is first needed. Later calls return
    ''' the same instance.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(IPE_Curve))
            End If
            Return sSerializer
        End Get
    End Property
    
    '''<summary>
    '''Serializes current IPE_Curve object into an XML string
    '''</summary>
    '''<returns>string XML value</returns>
    Public Overridable Shadows Function Serialize(ByVal encoding As System.Text.Encoding) As String
        ' The reader and stream are declared outside Try so that Finally can dispose whichever of
        ' them was created before a failure.
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing
        Try
            ms = New MemoryStream
            Dim settings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings
            settings.Encoding = encoding
            Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, settings)
            ' Serializing Me with the IPE_Curve serializer yields a document whose root element is
            ' IPE_Curve, whatever type the caller's variable has.
            Serializer.Serialize(writer, Me)
            
            ' The position is at the end after writing, and reading from there would return
            ' nothing, so the stream is rewound first.
            ms.Seek(0, SeekOrigin.Begin)
            sr = New StreamReader(ms, encoding)
            Return sr.ReadToEnd
        Finally
            If sr IsNot Nothing Then sr.Dispose()
            If ms IsNot Nothing Then ms.Dispose()
        End Try
    End Function
    
    ''' <summary>
    ''' Shorthand that serializes with UTF-8.
    ''' </summary>
    Public Overridable Shadows Function Serialize() As String
        Return Me.Serialize(System.Text.Encoding.UTF8)
    End Function
    
    '''<summary>
    '''Deserializes workflow markup into an IPE_Curve object
    '''</summary>
    '''<returns>Output IPE_Curve object</returns>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_Curve, ByRef exception As Exception) As Boolean
        exception = Nothing
        ' obj is reset before parsing, so a failed parse never leaves an older object in the
        ' caller's variable.
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As Exception
             ' The exception is handed back rather than rethrown, which leaves it to the caller to
             ' decide whether a bad document is an error.
             exception = ex
            return false
        End Try
    End Function
    
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_Curve) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function
    
    ''' <summary>
    ''' xml must be a complete document whose root is IPE_Curve in the expected namespace. Text
    ''' without such a root makes the reader or serializer throw, and the exception propagates to
    ''' the caller.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As IPE_Curve
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)),IPE_Curve)
        Finally
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function
    
    '''<summary>
    '''Serializes current IPE_Curve object into file
    '''</summary>
    '''<param name="fileName">full path of outupt xml file</param>
    '''<param name="exception">output Exception value if failed</param>
    '''<returns>true if can serialize and save into file; otherwise, false</returns>
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            ' Delegates to the throwing Sub form. Any exception it raises, from serialization or
            ' file access, becomes a False result.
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
            ' The XML is produced fully in memory first, so a serialization error never creates or
            ' truncates the target file.
            Dim xml As String = Serialize(encoding)
            sw = New StreamWriter(fileName, false, encoding)
            ' WriteLine leaves a trailing line break after the document, which XML parsing treats
            ' as whitespace after the root element.
            sw.WriteLine(xml)
            sw.Close
        Finally
            If sw IsNot Nothing Then sw.Dispose()
        End Try
    End Sub
    
    '''<summary>
    '''Deserializes xml markup from file into an IPE_Curve object
    '''</summary>
    '''<param name="fileName">string xml file to load and deserialize</param>
    '''<param name="obj">Output IPE_Curve object</param>
    '''<param name="exception">output Exception value if deserialize failed</param>
    '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As IPE_Curve, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            ' A False result with obj set to Nothing covers both a missing file and an unparsable
            ' one; only the exception output tells them apart.
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As Exception
             exception = ex
            return false
        End Try
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_Curve, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_Curve) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String) As IPE_Curve
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As IPE_Curve
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' The file is opened read-only with FileMode.Open, so it must already exist; a missing
            ' path throws FileNotFoundException.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs, encoding)
            Dim xml As String = sr.ReadToEnd
            sr.Close
            fs.Close
            
            ' Parsing starts only after both streams are closed, so the file is not held open
            ' during deserialization.
            Return Deserialize(xml)
        Finally
            If fs IsNot Nothing Then fs.Dispose()
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function
End Class
