' Models an inspected point on a surface with an optional surface distance, and converts it to and
' from XML strings and files. Saving runs Serialize(encoding) and writes the result, and loading
' reads the file whole and passes the text to Deserialize(xml). The Boolean overloads catch
' exceptions and return them instead of throwing. SurfaceDistance only reaches the XML while
' SurfaceDistanceSpecified is True, and reading XML that contains it sets that flag again.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text

''' <summary>
''' Listing the subclass lets this serializer write a highest-point instance with an xsi:type
''' attribute and read it back as that subclass.
''' </summary>
<System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_HighestPoint)),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Inspected_IPE_SurfacePoint
    Inherits Inspected_IPE_Point
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private surfaceDistanceField As Double
    
    ''' <summary>
    ''' Paired with surfaceDistanceField. A Double cannot be Nothing, so this flag is what marks the
    ''' distance as present.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private surfaceDistanceFieldSpecified As Boolean
    
    ''' <summary>
    ''' Setting this does not set SurfaceDistanceSpecified, and without that flag the value is left
    ''' out of the XML.
    ''' </summary>
    Public Property SurfaceDistance() As Double
        Get
            Return Me.surfaceDistanceField
        End Get
        Set
            Me.surfaceDistanceField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Follows the XmlSerializer naming rule for a property named SurfaceDistance plus Specified,
    ''' and XmlIgnore keeps the flag itself out of the XML. For example, SurfaceDistance = 0.25 with
    ''' the flag False writes no SurfaceDistance element, so a round trip yields 0 and False. With
    ''' the flag True, the element is written, and reading it sets the flag to True.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property SurfaceDistanceSpecified() As Boolean
        Get
            Return Me.surfaceDistanceFieldSpecified
        End Get
        Set
            Me.surfaceDistanceFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' The serializer fills a MemoryStream with bytes in the given encoding, and the stream is
    ''' rewound and decoded back. The returned string therefore carries a declaration naming that
    ''' encoding.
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
            ms.Seek(0, System.IO.SeekOrigin.Begin)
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
    ''' Both outputs are reset first, so after a failure obj is Nothing and exception holds the
    ''' cause. For instance, text that is not well-formed XML returns False.
    ''' </summary>
    Public Shared Shadows Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_SurfacePoint, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try 
            obj = Inspected_IPE_SurfacePoint.Deserialize(xml)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function
    
    Public Shared Shadows Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_SurfacePoint) As Boolean
        Dim exception As System.Exception = Nothing
        Return Inspected_IPE_SurfacePoint.Deserialize(xml, obj, exception)
    End Function
    
    ''' <summary>
    ''' This is the throwing form used by the other overloads. The root must be
    ''' Inspected_IPE_SurfacePoint in the schema namespace; with the XmlInclude above, an xsi:type
    ''' naming the highest-point subclass produces that subclass, which passes the cast.
    ''' </summary>
    Public Shared Shadows Function Deserialize(ByVal xml As String) As Inspected_IPE_SurfacePoint
        Dim sr As System.IO.StringReader = Nothing
        Try 
            sr = New System.IO.StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)),Inspected_IPE_SurfacePoint)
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
    ''' Serialization happens before the file is opened, so a failure there leaves an existing file
    ''' as it was. Once opened with append False, the file is overwritten, and the XML is followed
    ''' by a line break.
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
    ''' Resets obj and exception, then defers to the throwing LoadFromFile. A missing file or
    ''' invalid XML yields False with the exception.
    ''' </summary>
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_SurfacePoint, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try 
            obj = Inspected_IPE_SurfacePoint.LoadFromFile(fileName, encoding)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function
    
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_SurfacePoint, ByRef exception As System.Exception) As Boolean
        Return Inspected_IPE_SurfacePoint.LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_SurfacePoint) As Boolean
        Dim exception As System.Exception = Nothing
        Return Inspected_IPE_SurfacePoint.LoadFromFile(fileName, obj, exception)
    End Function
    
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String) As Inspected_IPE_SurfacePoint
        Return Inspected_IPE_SurfacePoint.LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' FileMode.Open throws FileNotFoundException for a missing path. The text is read whole and
    ''' both streams are closed before parsing, so the file is not held open while Deserialize runs.
    ''' </summary>
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Inspected_IPE_SurfacePoint
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try 
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(file, encoding)
            Dim xml As String = sr.ReadToEnd
            sr.Close
            file.Close
            Return Inspected_IPE_SurfacePoint.Deserialize(xml)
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
    ''' This cache is shared per class, not per instance. Each subclass declares its own, so its
    ''' serializer matches its own root type; it is built lazily because construction is expensive.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (Inspected_IPE_SurfacePoint.sSerializer Is Nothing) Then
                Inspected_IPE_SurfacePoint.sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_SurfacePoint))
            End If
            Return Inspected_IPE_SurfacePoint.sSerializer
        End Get
    End Property
End Class
