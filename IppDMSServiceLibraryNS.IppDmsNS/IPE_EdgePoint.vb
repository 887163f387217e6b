' Holds an edge point, which is a curve point with an edge radius added, and converts it to and
' from XML in the inspection-plusplus namespace. Serialize and Deserialize do the work through one
' lazily created XmlSerializer. SaveToFile and LoadFromFile only move the resulting text to and
' from disk. Every operation comes as a throwing form and as Boolean wrappers that report failure
' through a ByRef exception. Overloads without an encoding default to UTF-8.
Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' Defintion of edge between normal and sharp or normal and das edge
''' </summary>
<Serializable()>
<GeneratedCode("System.Xml", "4.7.3056.0")>
<DesignerCategory("code")>
<XmlType([Namespace]:="http://www.inspection-plusplus.org")>
<XmlRoot([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)>
Public Class IPE_EdgePoint
    Inherits IPE_CurvePoint

    ''' <summary>
    ''' The element name comes from the public property, not this field. A radius of 0.5 is written
    ''' as &lt;EdgeRadius&gt;0.5&lt;/EdgeRadius&gt;, so renaming the property changes the XML that
    ''' older files must match.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Private edgeRadiusField As Double

    ''' <summary>
    ''' Radius of the edge
    ''' </summary>
    Public Property EdgeRadius As Double
        Get
            Return edgeRadiusField
        End Get
        Set(value As Double)
            edgeRadiusField = value
        End Set
    End Property

#Region "XML serialisation"
    ''' <summary>
    ''' The getter creates one serializer for this class on first access, and every later call
    ''' reuses it.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer
    Private Shared ReadOnly Property Serializer As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(IPE_EdgePoint))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' With Encoding.UTF8 the XML writer puts a byte-order mark before the declaration, which names
    ''' utf-8. StreamReader recognises and drops that mark, so the returned string starts at the
    ''' declaration.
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
            ' Rewinds to the first byte so the reader sees what was just written rather than the
            ' end of the stream.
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
    ''' Catches every exception type, so any failure turns into False with obj left as Nothing.
    ''' </summary>
    Public Shared Function Deserialize(xml As String, ByRef obj As IPE_EdgePoint, ByRef exception As Exception) As Boolean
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
    ''' This overload discards the exception, so callers learn only that parsing failed.
    ''' </summary>
    Public Shared Function Deserialize(xml As String, ByRef obj As IPE_EdgePoint) As Boolean
        Dim ex As Exception = Nothing
        Return Deserialize(xml, obj, ex)
    End Function

    Public Shared Function Deserialize(xml As String) As IPE_EdgePoint
        Dim strReader As StringReader = Nothing
        Try
            strReader = New StringReader(xml)
            ' The serializer returns Object, and CType turns it back into IPE_EdgePoint. The
            ' Finally disposes the StringReader even when parsing throws.
            Return CType(Serializer.Deserialize(XmlReader.Create(strReader)), IPE_EdgePoint)
        Finally
            If (Not strReader Is Nothing) Then
                strReader.Dispose()
            End If
        End Try
    End Function

    Public Overridable Shadows Function SaveToFile(fileName As String, encoding As Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            ' Failures from serializing and from file access, such as a missing directory or
            ' denied access, all end up in the ByRef exception.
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
            Dim xml As String = Serialize(encoding)
            ' The writer uses the same encoding that Serialize put in the XML declaration, so the
            ' bytes on disk match what the declaration claims.
            writer = New StreamWriter(fileName, False, encoding)
            writer.WriteLine(xml)
            writer.Close()
        Finally
            If Not writer Is Nothing Then
                writer.Dispose()
            End If
        End Try
    End Sub

    Public Shared Function LoadFromFile(fileName As String, encoding As Encoding, ByRef obj As IPE_EdgePoint, ByRef exception As Exception) As Boolean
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

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As IPE_EdgePoint, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As IPE_EdgePoint) As Boolean
        Dim e As Exception = Nothing
        Return LoadFromFile(fileName, obj, e)
    End Function

    Public Shared Function LoadFromFile(fileName As String) As IPE_EdgePoint
        Return LoadFromFile(fileName, Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(fileName As String, encoding As Encoding) As IPE_EdgePoint
        Dim fStream As FileStream = Nothing
        Dim reader As StreamReader = Nothing
        Try
            ' The file is opened for reading only. A missing file raises FileNotFoundException,
            ' which the Boolean overloads turn into False.
            fStream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            reader = New StreamReader(fStream, encoding)
            Dim xml As String = reader.ReadToEnd
            ' Closing before Deserialize frees the file early. The later Dispose calls in Finally
            ' are then harmless repeats.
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
