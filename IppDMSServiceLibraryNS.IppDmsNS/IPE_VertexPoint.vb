' Holds a vertex point, which is a curve point with a third main axis added, and converts it to
' and from XML in the inspection-plusplus namespace. A single XmlSerializer, created on first use,
' handles every string conversion. SaveToFile and LoadFromFile wrap those string conversions with
' file writes and reads. Throwing forms carry the work, and Boolean overloads catch any exception
' and return it ByRef. Calls that omit the encoding use UTF-8.
Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' The root element for a standalone vertex point is IPE_VertexPoint in the inspection-plusplus
''' namespace, so Deserialize rejects any other root name or namespace.
''' </summary>
<Serializable()>
<GeneratedCode("System.Xml", "4.7.3056.0")>
<DesignerCategory("code")>
<XmlType([Namespace]:="http://www.inspection-plusplus.org")>
<XmlRoot([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)>
Public Class IPE_VertexPoint
    Inherits IPE_CurvePoint

    <EditorBrowsable(EditorBrowsableState.Never)>
    Private mainAxis3Field As Vector3D

    ''' <summary>
    ''' This property is serialized as a MainAxis3 element placed after the inherited curve-point
    ''' elements. Renaming the property changes that element name.
    ''' </summary>
    Public Property MainAxis3 As Vector3D
        Get
            Return mainAxis3Field
        End Get
        Set(value As Vector3D)
            mainAxis3Field = value
        End Set
    End Property

#Region "XML serialisation"
    ''' <summary>
    ''' Lazily filled by the getter below and reused for every later serialize or deserialize call
    ''' on this class.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer
    Private Shared ReadOnly Property Serializer As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(IPE_VertexPoint))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' The requested encoding controls both the bytes the XmlWriter produces and the encoding named
    ''' in the declaration. Reading them back with the same encoding gives the returned string.
    ''' Shadows hides base-class members named Serialize, so calls through a base-typed variable
    ''' reach the base version.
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
            ' Writing leaves the position at the end, so the stream is rewound before it is read.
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
    ''' Clears obj and exception, then fills exactly one of them depending on whether parsing
    ''' succeeds.
    ''' </summary>
    Public Shared Function Deserialize(xml As String, ByRef obj As IPE_VertexPoint, ByRef exception As Exception) As Boolean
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

    Public Shared Function Deserialize(xml As String, ByRef obj As IPE_VertexPoint) As Boolean
        Dim ex As Exception = Nothing
        Return Deserialize(xml, obj, ex)
    End Function

    Public Shared Function Deserialize(xml As String) As IPE_VertexPoint
        Dim strReader As StringReader = Nothing
        Try
            strReader = New StringReader(xml)
            ' Malformed XML throws from the serializer. The Finally still disposes the
            ' StringReader before the exception leaves this method.
            Return CType(Serializer.Deserialize(XmlReader.Create(strReader)), IPE_VertexPoint)
        Finally
            If (Not strReader Is Nothing) Then
                strReader.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Every exception, from serializing or from file access, becomes False plus the ByRef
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
            ' Serializing before opening the file keeps a failed serialization from truncating an
            ' existing file.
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

    Public Shared Function LoadFromFile(fileName As String, encoding As Encoding, ByRef obj As IPE_VertexPoint, ByRef exception As Exception) As Boolean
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

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As IPE_VertexPoint, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As IPE_VertexPoint) As Boolean
        Dim e As Exception = Nothing
        Return LoadFromFile(fileName, obj, e)
    End Function

    Public Shared Function LoadFromFile(fileName As String) As IPE_VertexPoint
        Return LoadFromFile(fileName, Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(fileName As String, encoding As Encoding) As IPE_VertexPoint
        Dim fStream As FileStream = Nothing
        Dim reader As StreamReader = Nothing
        Try
            ' Opens an existing file read-only; a missing file raises an exception instead of
            ' creating a new one.
            fStream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            reader = New StreamReader(fStream, encoding)
            Dim xml As String = reader.ReadToEnd
            ' Closing both streams before Deserialize frees the file during parsing.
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
