' Holds a cut point, which is a curve point with a cut-plane normal and a retraction depth added,
' and converts it to and from XML in the inspection-plusplus namespace. One cached XmlSerializer
' backs every conversion. The file methods only add disk reads and writes around Serialize and
' Deserialize. Each operation has a throwing form and Boolean forms that return False and pass the
' exception out through a ByRef argument. Overloads without an encoding fill in UTF-8 before
' delegating.
Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' XmlType and XmlRoot place both the nested type and the standalone root element IPE_CutPoint in
''' the inspection-plusplus namespace, so Deserialize rejects a document whose root element uses
''' another namespace.
''' </summary>
<Serializable()>
<GeneratedCode("System.Xml", "4.7.3056.0")>
<DesignerCategory("code")>
<XmlType([Namespace]:="http://www.inspection-plusplus.org")>
<XmlRoot([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)>
Public Class IPE_CutPoint
    Inherits IPE_CurvePoint

    ''' <summary>
    ''' XmlSerializer does not read private fields; only the public properties below reach the XML,
    ''' each as an element named after the property.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Private cutPlaneNormalField As Vector3D

    <EditorBrowsable(EditorBrowsableState.Never)>
    Private retractionDepthField As Double

    Public Property CutPlaneNormal As Vector3D
        Get
            Return cutPlaneNormalField
        End Get
        Set(value As Vector3D)
            cutPlaneNormalField = value
        End Set
    End Property

    ''' <summary>
    ''' The value is written in invariant culture, so a depth of 2.5 becomes
    ''' &lt;RetractionDepth&gt;2.5&lt;/RetractionDepth&gt; on every machine. Until it is set it
    ''' stays 0 and is written as 0.
    ''' </summary>
    Public Property RetractionDepth As Double
        Get
            Return retractionDepthField
        End Get
        Set(value As Double)
            retractionDepthField = value
        End Set
    End Property

#Region "XML serialisation"
    ''' <summary>
    ''' Creating an XmlSerializer is costly, so the getter below builds it on first use and keeps it
    ''' here. Each class in this set has its own Shared field.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer
    Private Shared ReadOnly Property Serializer As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(IPE_CutPoint))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Writes the XML into a MemoryStream using the requested encoding, which is also the one named
    ''' in the XML declaration. It then rewinds and decodes the bytes with that same encoding to
    ''' return a string. Shadows hides every base-class member named Serialize, so a call through a
    ''' base-typed variable does not run this version.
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
            ' After writing, the position sits at the end of the stream; without rewinding,
            ' ReadToEnd would return an empty string.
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
    ''' Both ByRef results are cleared first, so after a failure obj is Nothing and exception holds
    ''' the cause.
    ''' </summary>
    Public Shared Function Deserialize(xml As String, ByRef obj As IPE_CutPoint, ByRef exception As Exception) As Boolean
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

    Public Shared Function Deserialize(xml As String, ByRef obj As IPE_CutPoint) As Boolean
        Dim ex As Exception = Nothing
        Return Deserialize(xml, obj, ex)
    End Function

    Public Shared Function Deserialize(xml As String) As IPE_CutPoint
        Dim strReader As StringReader = Nothing
        Try
            strReader = New StringReader(xml)
            ' Malformed XML or an unexpected root element makes the serializer throw
            ' InvalidOperationException. That exception reaches the caller unless one of the
            ' Boolean overloads catches it.
            Return CType(Serializer.Deserialize(XmlReader.Create(strReader)), IPE_CutPoint)
        Finally
            If (Not strReader Is Nothing) Then
                strReader.Dispose()
            End If
        End Try
    End Function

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
            ' The XML is built before the file is opened, so a serialization error leaves an
            ' existing file untouched. Once the file is open, append False overwrites it.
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

    Public Shared Function LoadFromFile(fileName As String, encoding As Encoding, ByRef obj As IPE_CutPoint, ByRef exception As Exception) As Boolean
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

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As IPE_CutPoint, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As IPE_CutPoint) As Boolean
        Dim e As Exception = Nothing
        Return LoadFromFile(fileName, obj, e)
    End Function

    Public Shared Function LoadFromFile(fileName As String) As IPE_CutPoint
        Return LoadFromFile(fileName, Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(fileName As String, encoding As Encoding) As IPE_CutPoint
        Dim fStream As FileStream = Nothing
        Dim reader As StreamReader = Nothing
        Try
            ' FileMode.Open throws when the file is missing rather than creating it.
            fStream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            reader = New StreamReader(fStream, encoding)
            Dim xml As String = reader.ReadToEnd
            ' The streams are closed before parsing, so the file is released while Deserialize
            ' runs. The Finally disposals matter only when opening or reading throws.
            reader.Close()
            fStream.Close()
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
