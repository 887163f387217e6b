Option Strict Off
Option Explicit On
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text
Imports System.ComponentModel

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Vector3D_Attribute
    Inherits Generic_Attribute
    
    ''' <summary>
    ''' Backing field for Value; Nothing leaves the Value element out of the XML.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private valueField As Vector3D
    
    ''' <summary>
    ''' Kept apart from the base class's sSerializer: that one writes a Generic_Attribute root with
    ''' xsi:type, while this one writes a Vector3D_Attribute root.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    '''<remarks/>
    Public Property Value() As Vector3D
        Get
            Return Me.valueField
        End Get
        Set
            Me.valueField = value
        End Set
    End Property
    
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            ' Created once for this class on first use; it also writes the inherited
            ' Generic_Attribute_Type_ref, since the serializer maps base-class properties too.
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Vector3D_Attribute))
            End If
            Return sSerializer
        End Get
    End Property
    
#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Serializes current Vector3D_Attribute object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Shadows Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim streamReader As StreamReader = Nothing
        Dim memoryStream As MemoryStream = Nothing
        Try
            memoryStream = New MemoryStream()
            Dim settings = New XmlWriterSettings
            ' The writer's encoding sets the bytes produced; with Encoding.UTF8 they start with a
            ' byte order mark.
            settings.Encoding = encoding

            Dim xmlWriter As XmlWriter = XmlWriter.Create(memoryStream, settings)

            ' Uses this class's serializer, so the root element is Vector3D_Attribute and holds
            ' both Value and the inherited reference field.
            Serializer.Serialize(xmlWriter, Me)
            ' Without this rewind ReadToEnd would start at the end of the written data and return
            ' an empty string.
            memoryStream.Seek(0, SeekOrigin.Begin)
            ' The reader decodes by byte order mark, else with the chosen encoding. The
            ' declaration text keeps the chosen encoding name.
            streamReader = New StreamReader(memoryStream, encoding)
            Dim xmlString = streamReader.ReadToEnd()
            Return xmlString
        Finally
            ' Each object is disposed only if it was created; a failure during serialization
            ' leaves streamReader Nothing.
            If (Not (streamReader) Is Nothing) Then
                streamReader.Dispose()
            End If
            If (Not (memoryStream) Is Nothing) Then
                memoryStream.Dispose()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Calling Serialize on a Vector3D_Attribute variable picks this method; through a
    ''' Generic_Attribute variable the base method runs instead.
    ''' </summary>
    Public Overridable Shadows Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Deserializes workflow markup into an Vector3D_Attribute object
    ''' </summary>
    ''' <param name="xml">string workflow markup to deserialize</param>
    ''' <param name="obj">Output Vector3D_Attribute object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Shadows Function Deserialize(ByVal xml As String, ByRef obj As Vector3D_Attribute, ByRef exception As Exception) As Boolean
        ' Output parameters are reset first, so callers can test obj or the False result without
        ' checking exception.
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
    ''' <summary>
    ''' Drops the exception detail and returns only success or failure.
    ''' </summary>
    Public Shared Shadows Function Deserialize(ByVal xml As String, ByRef obj As Vector3D_Attribute) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Expects a Vector3D_Attribute root element; a Generic_Attribute root, as the base Serialize
    ''' writes for this object, makes the serializer throw.
    ''' </summary>
    Public Shared Shadows Function Deserialize(ByVal xml As String) As Vector3D_Attribute
        Dim stringReader As StringReader = Nothing
        Try
            stringReader = New StringReader(xml)
            ' The serializer is built for this exact type, so the cast succeeds whenever
            ' Deserialize returns.
            Return CType(Serializer.Deserialize(XmlReader.Create(stringReader)), Vector3D_Attribute)
        Finally
            If (Not (stringReader) Is Nothing) Then
                stringReader.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Serializes current Vector3D_Attribute object into file
    ''' </summary>
    ''' <param name="fileName">full path of outupt xml file</param>
    ''' <param name="exception">output Exception value if failed</param>
    ''' <returns>true if can serialize and save into file; otherwise, false</returns>
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As Exception) As Boolean
        ' Failures from Serialize, file creation or writing all end here as a False result with
        ' the error in exception.
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch e As Exception
            exception = e
            Return False
        End Try
    End Function
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim streamWriter As StreamWriter = Nothing
        Try
            ' Serializing first keeps an existing file untouched if serialization throws.
            Dim xmlString As String = Serialize(encoding)
            ' Written in the encoding passed in.
            streamWriter = New StreamWriter(fileName, False, encoding)
            ' A line break follows the XML; the file is overwritten, never appended to.
            streamWriter.WriteLine(xmlString)
            streamWriter.Close()
        Finally
            If (Not (streamWriter) Is Nothing) Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Deserializes xml markup from file into an Vector3D_Attribute object
    ''' </summary>
    ''' <param name="fileName">string xml file to load and deserialize</param>
    ''' <param name="obj">Output Vector3D_Attribute object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Vector3D_Attribute, ByRef exception As Exception) As Boolean
        ' Resets obj and exception so a missing file or bad XML leaves obj Nothing and returns
        ' False.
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
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByRef obj As Vector3D_Attribute, ByRef exception As Exception) As Boolean
        ' UTF-8 is only the fallback; a byte order mark in the file overrides it.
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByRef obj As Vector3D_Attribute) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Shadows Function LoadFromFile(ByVal fileName As String) As Vector3D_Attribute
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Vector3D_Attribute
        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' FileMode.Open throws if the file does not exist.
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(file, encoding)
            Dim xmlString As String = sr.ReadToEnd()
            ' The streams are closed before parsing so the file is not held while Deserialize
            ' runs; the later Dispose calls then have nothing left to release on success.
            sr.Close()
            file.Close()

            ' Calls this class's Deserialize, so the file must have a Vector3D_Attribute root.
            Return Deserialize(xmlString)
        Finally
            If (Not (file) Is Nothing) Then
                file.Dispose()
            End If
            If (Not (sr) Is Nothing) Then
                sr.Dispose()
            End If
        End Try
    End Function
#End Region

End Class
