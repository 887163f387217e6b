' Defines a circle element that adds a diameter and a main axis to IPE_Geometric, and converts it
' to and from XML text or files. A single XmlSerializer, kept per class, does the conversion.
' Every save path ends in Serialize(encoding), which writes the object into memory and reads the
' bytes back as a string. Every load path ends in Deserialize(xml), which parses a string. The
' overloads that take a ByRef exception wrap the throwing versions and return False instead of
' throwing. Overloads without an encoding pass UTF-8.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text


''' <summary>
''' The XmlType and XmlRoot attributes bind the type and its root element to the namespace given
''' there. The root element takes the class name, so Deserialize expects an IPE_Circle root in that
''' same namespace.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class IPE_Circle
    Inherits IPE_Geometric
    
    ''' <summary>
    ''' Backing value for Diameter. The setter stores any Double unchanged, so zero, negative or NaN
    ''' values pass into the XML as they are.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private diameterField As Double
    
    ''' <summary>
    ''' Backing value for MainAxis, which the property returns and replaces as a whole. Nothing in
    ''' this class fills it in, so it holds its type's default until it is set or read from XML.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private mainAxisField As Vector3D
    
    ''' <summary>
    ''' Shared by every IPE_Circle instance. It stays Nothing until the Serializer property first
    ''' builds it.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    Public Sub New()
        MyBase.New
    End Sub
    
    Public Property Diameter() As Double
        Get
            Return Me.diameterField
        End Get
        Set
            Me.diameterField = value
        End Set
    End Property
    
    Public Property MainAxis() As Vector3D
        Get
            Return Me.mainAxisField
        End Get
        Set
            Me.mainAxisField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Creates the serializer on first access and hands back the cached one afterwards. Later
    ''' Serialize and Deserialize calls therefore reuse the same type mapping instead of rebuilding
    ''' it.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(IPE_Circle))
            End If
            Return sSerializer
        End Get
    End Property
    
    '''<summary>
    '''Serializes current IPE_Circle object into an XML string
    '''</summary>
    '''<returns>string XML value</returns>
    Public Overridable Shadows Function Serialize(ByVal encoding As System.Text.Encoding) As String
        ' Writes this object as XML into a MemoryStream through a writer whose settings declare
        ' the given encoding, then decodes those bytes with a StreamReader using that same
        ' encoding. For example, with Encoding.UTF8 the XML declaration names utf-8 and the result
        ' is the decoded text of that document.
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing
        Try
            ms = New MemoryStream
            Dim settings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings
            settings.Encoding = encoding
            Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, settings)
            Serializer.Serialize(writer, Me)
            
            ' After writing, the stream position sits past the last byte. Rewinding to zero is
            ' what lets ReadToEnd return the whole document instead of an empty string.
            ms.Seek(0, SeekOrigin.Begin)
            sr = New StreamReader(ms, encoding)
            Return sr.ReadToEnd
        Finally
            ' The reader wraps the same MemoryStream. Disposing both in Finally releases it even
            ' when serialization throws partway.
            If sr IsNot Nothing Then sr.Dispose()
            If ms IsNot Nothing Then ms.Dispose()
        End Try
    End Function
    
    ''' <summary>
    ''' UTF-8 is the default when no encoding is given. SaveToFile and LoadFromFile use the same
    ''' default, so a file saved and loaded without an encoding round-trips.
    ''' </summary>
    Public Overridable Shadows Function Serialize() As String
        Return Me.Serialize(System.Text.Encoding.UTF8)
    End Function
    
    '''<summary>
    '''Deserializes workflow markup into an IPE_Circle object
    '''</summary>
    '''<returns>Output IPE_Circle object</returns>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_Circle, ByRef exception As Exception) As Boolean
        ' Both outputs are cleared first. On failure the caller sees obj as Nothing and exception
        ' holding the cause; on success exception stays Nothing.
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
    ''' Same as the three-argument form, but it drops the caught exception and keeps only the True
    ''' or False result.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_Circle) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function
    
    ''' <summary>
    ''' Parses the text through the shared serializer and casts the root object to IPE_Circle.
    ''' Malformed XML, a different root element or a Nothing argument make this throw rather than
    ''' return Nothing.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As IPE_Circle
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)),IPE_Circle)
        Finally
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function
    
    '''<summary>
    '''Serializes current IPE_Circle object into file
    '''</summary>
    '''<param name="fileName">full path of outupt xml file</param>
    '''<param name="exception">output Exception value if failed</param>
    '''<returns>true if can serialize and save into file; otherwise, false</returns>
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As Exception) As Boolean
        ' Turns any exception from serializing or writing the file into a False result, with the
        ' cause placed in the exception output.
        exception = Nothing
        Try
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
            ' Serialization runs before the file is opened, so if it throws, an existing file at
            ' fileName is left untouched.
            Dim xml As String = Serialize(encoding)
            ' Append is False, so an existing file is overwritten. WriteLine also adds a line
            ' break after the XML.
            sw = New StreamWriter(fileName, false, encoding)
            sw.WriteLine(xml)
            sw.Close
        Finally
            If sw IsNot Nothing Then sw.Dispose()
        End Try
    End Sub
    
    '''<summary>
    '''Deserializes xml markup from file into an IPE_Circle object
    '''</summary>
    '''<param name="fileName">string xml file to load and deserialize</param>
    '''<param name="obj">Output IPE_Circle object</param>
    '''<param name="exception">output Exception value if deserialize failed</param>
    '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As IPE_Circle, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As Exception
             exception = ex
            return false
        End Try
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_Circle, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_Circle) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String) As IPE_Circle
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' Reads the whole file as text and hands it to Deserialize(xml). FileMode.Open makes a missing
    ''' file throw instead of creating an empty one.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As IPE_Circle
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            ' A byte order mark at the start of the file takes precedence over the encoding passed
            ' in, because StreamReader detects such marks by default.
            sr = New StreamReader(fs, encoding)
            Dim xml As String = sr.ReadToEnd
            sr.Close
            fs.Close
            
            Return Deserialize(xml)
        Finally
            ' The explicit Close calls release the file before parsing. These Dispose calls cover
            ' the case where opening or reading throws first, and disposing an already closed
            ' stream has no further effect.
            If fs IsNot Nothing Then fs.Dispose()
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function
End Class
