' Represents an inspected highest point, a kind of surface point that adds no members of its own,
' and moves it between objects, XML strings and files. Saving runs Serialize(encoding) and writes
' the text out, and loading reads a file whole and hands it to Deserialize(xml). The Boolean
' overloads catch any exception and hand it back instead of throwing. One serializer for this
' exact type is built lazily and reused by every call.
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
Public Class Inspected_IPE_HighestPoint
    Inherits Inspected_IPE_SurfacePoint
    
    ''' <summary>
    ''' Produces XML whose root element is named after this class. Its content comes entirely from
    ''' the inherited surface-point members, such as SurfaceDistance when it is marked specified.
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
            ' Rewound because the serializer leaves the position at the end, and reading from
            ' there would give an empty string.
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            ' The reader lets a byte-order mark at the start take precedence over the passed
            ' encoding, so with UTF-8 the mark is consumed and not returned as a character.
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
    ''' obj and exception are reset before the attempt, so on failure obj is Nothing and exception
    ''' holds the cause. An empty or malformed string returns False rather than throwing.
    ''' </summary>
    Public Shared Shadows Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_HighestPoint, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try 
            obj = Inspected_IPE_HighestPoint.Deserialize(xml)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function
    
    Public Shared Shadows Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_HighestPoint) As Boolean
        Dim exception As System.Exception = Nothing
        Return Inspected_IPE_HighestPoint.Deserialize(xml, obj, exception)
    End Function
    
    ''' <summary>
    ''' Expects a root element named Inspected_IPE_HighestPoint in the schema namespace. XML whose
    ''' root is Inspected_IPE_SurfacePoint is rejected with InvalidOperationException, even when its
    ''' xsi:type names this class.
    ''' </summary>
    Public Shared Shadows Function Deserialize(ByVal xml As String) As Inspected_IPE_HighestPoint
        Dim sr As System.IO.StringReader = Nothing
        Try 
            sr = New System.IO.StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)),Inspected_IPE_HighestPoint)
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function
    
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
    ''' The XML is built before the file is opened, so a serialization error never truncates an
    ''' existing file. Append is False, so a successful save replaces the old content, and WriteLine
    ''' ends it with a line break.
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
    ''' Follows the same pattern as the Deserialize wrapper: it resets the outputs, calls the
    ''' throwing LoadFromFile and captures any exception.
    ''' </summary>
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_HighestPoint, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try 
            obj = Inspected_IPE_HighestPoint.LoadFromFile(fileName, encoding)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function
    
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_HighestPoint, ByRef exception As System.Exception) As Boolean
        Return Inspected_IPE_HighestPoint.LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_HighestPoint) As Boolean
        Dim exception As System.Exception = Nothing
        Return Inspected_IPE_HighestPoint.LoadFromFile(fileName, obj, exception)
    End Function
    
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String) As Inspected_IPE_HighestPoint
        Return Inspected_IPE_HighestPoint.LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' A missing file makes FileMode.Open throw FileNotFoundException. The whole text is read and
    ''' both streams closed before Deserialize runs, so the file handle is not held during parsing;
    ''' the Finally disposals only act when reading fails.
    ''' </summary>
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Inspected_IPE_HighestPoint
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try 
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(file, encoding)
            Dim xml As String = sr.ReadToEnd
            sr.Close
            file.Close
            Return Inspected_IPE_HighestPoint.Deserialize(xml)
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
    ''' Declared per class because a serializer is bound to one root type, so the one here can only
    ''' read and write Inspected_IPE_HighestPoint roots. It is created on first access and kept.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (Inspected_IPE_HighestPoint.sSerializer Is Nothing) Then
                Inspected_IPE_HighestPoint.sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_HighestPoint))
            End If
            Return Inspected_IPE_HighestPoint.sSerializer
        End Get
    End Property
End Class
