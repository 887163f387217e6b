' Holds a limited plane, which is a plane with a length and a width added, and converts it to and
' from XML in the inspection-plusplus namespace. The XmlInclude of IPE_SectionPlane lets the same
' serializer recognise that type as well. String conversion goes through one cached XmlSerializer,
' and the file methods read or write that string. Each operation has a throwing form and Boolean
' forms that return the exception ByRef, with UTF-8 as the default encoding.
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' XmlInclude lets this class's serializer accept IPE_SectionPlane instances, and XML whose
''' xsi:type attribute names IPE_SectionPlane.
''' </summary>
<System.SerializableAttribute(), _
System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_SectionPlane)), _
System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"), _
System.ComponentModel.DesignerCategoryAttribute("code"), _
System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"), _
System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)> _
Public Class IPE_LimitedPlane
    Inherits IPE_Plane

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private lengthField As Double

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private widthField As Double

    ''' <summary>
    ''' No range check is made, so zero or negative lengths are stored and written as given. Length
    ''' 120 and Width 40 serialize as &lt;Length&gt;120&lt;/Length&gt;&lt;Width&gt;40&lt;/Width&gt;,
    ''' after the inherited plane elements.
    ''' </summary>
    Public Property Length As Double
        Get
            Return lengthField
        End Get
        Set(value As Double)
            lengthField = value
        End Set
    End Property

    Public Property Width As Double
        Get
            Return widthField
        End Get
        Set(value As Double)
            widthField = value
        End Set
    End Property


#Region "XML serialisation"
    ''' <summary>
    ''' The cached serializer is created by the getter on first use and shared by all instances of
    ''' IPE_LimitedPlane.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer
    Private Shared ReadOnly Property Serializer As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(IPE_LimitedPlane))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Only the encoding is set on the writer settings. The output therefore keeps the default
    ''' behaviour: an XML declaration followed by unindented markup. The method then rewinds the
    ''' MemoryStream and decodes it with the same encoding. Because of Shadows, a limited plane held
    ''' in an IPE_Plane variable runs the IPE_Plane version instead.
    ''' </summary>
    Public Overridable Shadows Function Serialize(encoding As Encoding) As String
        Dim reader As StreamReader = Nothing
        Dim memStream As MemoryStream = Nothing
        Try
            memStream = New MemoryStream
            Dim xmlSettings As New XmlWriterSettings()
            xmlSettings.Encoding = encoding
            Dim writer As XmlWriter = XmlWriter.Create(memStream, xmlSettings)
            Serializer.Serialize(writer, Me)
            ' Without this rewind, ReadToEnd would start at the end of the written data and return
            ' an empty string.
            memStream.Seek(0, SeekOrigin.Begin)
            reader = New StreamReader(memStream, encoding)
            Return reader.ReadToEnd()
        Finally
            If (Not reader Is Nothing) Then
                reader.Dispose()
            End If
            If (Not memStream Is Nothing) Then
                memStream.Dispose()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Serialize object to a XML string using a UTF8 encoding
    ''' </summary>
    Public Overridable Shadows Function Serialize() As String
        Return Serialize(Encoding.UTF8)
    End Function

    ''' <summary>
    ''' obj and exception are reset before the attempt, so stale values from the caller never
    ''' survive a failed parse.
    ''' </summary>
    Public Shared Function Deserialize(xml As String, ByRef obj As IPE_LimitedPlane, ByRef exception As Exception) As Boolean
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

    Public Shared Function Deserialize(xml As String, ByRef obj As IPE_LimitedPlane) As Boolean
        Dim ex As Exception = Nothing
        Return Deserialize(xml, obj, ex)
    End Function

    Public Shared Function Deserialize(xml As String) As IPE_LimitedPlane
        Dim strReader As StringReader = Nothing
        Try
            strReader = New StringReader(xml)
            ' Any exception from the parser passes through after the Finally disposes the
            ' StringReader.
            Return CType(Serializer.Deserialize(XmlReader.Create(strReader)), IPE_LimitedPlane)
        Finally
            If (Not strReader Is Nothing) Then
                strReader.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Wraps the throwing overload and converts every exception into a False result plus the ByRef
    ''' exception.
    ''' </summary>
    Public Overridable Shadows Function SaveToFile(fileName As String, encoding As Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch e As Exception
            exception = e
            Return False
        End Try
    End Function

    Public Overridable Shadows Function SaveToFile(fileName As String, ByRef exception As Exception) As Boolean
        Return SaveToFile(fileName, Encoding.UTF8, exception)
    End Function

    Public Overridable Shadows Sub SaveToFile(fileName As String)
        SaveToFile(fileName, Encoding.UTF8)
    End Sub

    Public Overridable Shadows Sub SaveToFile(fileName As String, encoding As Encoding)
        Dim writer As StreamWriter = Nothing
        Try
            ' Serializing first means a failure leaves any existing file as it was. Once the
            ' writer opens the file with append False, earlier content is replaced.
            Dim xml As String = Serialize(encoding)
            writer = New StreamWriter(fileName, False, encoding)
            writer.WriteLine(xml)
            writer.Close()
        Finally
            If Not writer Is Nothing Then
                writer.Dispose()
            End If
        End Try
    End Sub

    Public Shared Function LoadFromFile(fileName As String, encoding As Encoding, ByRef obj As IPE_LimitedPlane, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch e As Exception
            exception = e
            Return False
        End Try
    End Function

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As IPE_LimitedPlane, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As IPE_LimitedPlane) As Boolean
        Dim e As Exception = Nothing
        Return LoadFromFile(fileName, obj, e)
    End Function

    Public Shared Function LoadFromFile(fileName As String) As IPE_LimitedPlane
        Return LoadFromFile(fileName, Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(fileName As String, encoding As Encoding) As IPE_LimitedPlane
        Dim fStream As FileStream = Nothing
        Dim reader As StreamReader = Nothing
        Try
            ' FileMode.Open requires the file to exist, and FileAccess.Read is enough because the
            ' file is only read.
            fStream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            reader = New StreamReader(fStream, encoding)
            Dim xml As String = reader.ReadToEnd
            reader.Close()
            fStream.Close()
            ' Both streams are already closed, so parsing runs with the file released. The Finally
            ' disposals cover failures while opening or reading.
            Return Deserialize(xml)
        Finally
            If Not fStream Is Nothing Then
                fStream.Dispose()
            End If
            If Not reader Is Nothing Then
                reader.Dispose()
            End If
        End Try
    End Function
#End Region

End Class
