' Models an inspected vertex point, a curve point that carries a third direction vector, and
' converts it to and from XML strings and files. Saves go through Serialize(encoding) and then
' write the text, and loads read the file whole and pass it to Deserialize(xml). The Boolean
' overloads trap exceptions and return them. This class keeps its own serializer, so its XML uses
' an Inspected_IPE_VertexPoint root rather than the curve-point root.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Inspected_IPE_VertexPoint
    Inherits Inspected_IPE_CurvePoint
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private mainAxis3Field As Vector3D
    
    ''' <summary>
    ''' Because this property is public, it is serialized as an element after the inherited members,
    ''' MainAxis2 included.
    ''' </summary>
    Public Property MainAxis3() As Vector3D
        Get
            Return Me.mainAxis3Field
        End Get
        Set
            Me.mainAxis3Field = value
        End Set
    End Property
    
    ''' <summary>
    ''' This hides rather than overrides the inherited Serialize. When it is called through a
    ''' variable typed as Inspected_IPE_CurvePoint, the curve-point version runs instead and writes
    ''' a curve-point root with an xsi:type attribute, and Deserialize here rejects that XML.
    ''' </summary>
    Public Overridable Overloads Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim sr As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Try 
            ms = New System.IO.MemoryStream()
            Dim xws As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings()
            xws.Encoding = encoding
            Dim xw As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, xws)
            Serializer.Serialize(xw, Me)
            ' Rewinding is required, since writing leaves the position at the end and ReadToEnd
            ' would otherwise return nothing.
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            ' Decoding uses the passed encoding, but a byte-order mark at the start takes
            ' precedence and is consumed rather than returned.
            sr = New System.IO.StreamReader(ms, encoding)
            Return sr.ReadToEnd
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
            If (Not (ms) Is Nothing) Then
                ms.Dispose
            End If
        End Try
    End Function
    
    Public Overridable Overloads Function Serialize() As String
        Return Me.Serialize(System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' Resets obj and exception before trying, so a failed parse never leaves a stale object. An
    ''' empty string, for example, returns False with the reader's exception.
    ''' </summary>
    Public Shared Shadows Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_VertexPoint, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try 
            obj = Inspected_IPE_VertexPoint.Deserialize(xml)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function
    
    Public Shared Shadows Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_VertexPoint) As Boolean
        Dim exception As System.Exception = Nothing
        Return Inspected_IPE_VertexPoint.Deserialize(xml, obj, exception)
    End Function
    
    ''' <summary>
    ''' The root must be Inspected_IPE_VertexPoint in the schema namespace; otherwise the serializer
    ''' throws InvalidOperationException.
    ''' </summary>
    Public Shared Shadows Function Deserialize(ByVal xml As String) As Inspected_IPE_VertexPoint
        Dim sr As System.IO.StringReader = Nothing
        Try 
            sr = New System.IO.StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)),Inspected_IPE_VertexPoint)
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' Converts any exception from serializing, creating or writing the file into False plus that
    ''' exception.
    ''' </summary>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try 
            Me.SaveToFile(fileName, encoding)
            Return true
        Catch e As System.Exception
            exception = e
            Return false
        End Try
    End Function
    
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return Me.SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function
    
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        Me.SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    
    ''' <summary>
    ''' The XML is produced before the file is opened, so a serialization failure leaves an existing
    ''' file intact. Append False then overwrites the file, and WriteLine appends a final line
    ''' break.
    ''' </summary>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As System.IO.StreamWriter = Nothing
        Try 
            Dim xml As String = Me.Serialize(encoding)
            sw = New System.IO.StreamWriter(fileName, false, encoding)
            sw.WriteLine(xml)
            sw.Close
        Finally
            If (Not (sw) Is Nothing) Then
                sw.Dispose
            End If
        End Try
    End Sub
    
    ''' <summary>
    ''' Resets both outputs, then calls the throwing load. A missing file or malformed XML comes
    ''' back as False with the exception.
    ''' </summary>
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_VertexPoint, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try 
            obj = Inspected_IPE_VertexPoint.LoadFromFile(fileName, encoding)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function
    
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_VertexPoint, ByRef exception As System.Exception) As Boolean
        Return Inspected_IPE_VertexPoint.LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_VertexPoint) As Boolean
        Dim exception As System.Exception = Nothing
        Return Inspected_IPE_VertexPoint.LoadFromFile(fileName, obj, exception)
    End Function
    
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String) As Inspected_IPE_VertexPoint
        Return Inspected_IPE_VertexPoint.LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' FileMode.Open throws FileNotFoundException when the path does not exist. The file is read
    ''' whole and closed before Deserialize, so parsing does not keep it open, and the Finally
    ''' disposals only act on an earlier failure.
    ''' </summary>
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Inspected_IPE_VertexPoint
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try 
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(file, encoding)
            Dim xml As String = sr.ReadToEnd
            sr.Close
            file.Close
            Return Inspected_IPE_VertexPoint.Deserialize(xml)
        Finally
            If (Not (file) Is Nothing) Then
                file.Dispose
            End If
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' This is a per-class shared cache. A serializer is tied to one root type, so this one differs
    ''' from the curve-point serializer.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            ' Built on first access and reused, because XmlSerializer construction is expensive.
            If (Inspected_IPE_VertexPoint.sSerializer Is Nothing) Then
                Inspected_IPE_VertexPoint.sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_VertexPoint))
            End If
            Return Inspected_IPE_VertexPoint.sSerializer
        End Get
    End Property
End Class
