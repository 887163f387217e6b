' Holds an inspected point lying on a curve, with one extra direction vector, and converts it to
' and from XML strings and files through one XmlSerializer built for this class. Every path
' funnels into two cores: saving calls Serialize(encoding) and then writes the text, and loading
' reads the whole file and passes it to Deserialize(xml). The Boolean overloads wrap those cores
' and turn any exception into a False result plus the caught exception. UTF-8 is used whenever no
' encoding is passed.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text

''' <summary>
''' The XmlInclude entries let this class's serializer also handle the three listed subclasses. An
''' instance of one of them written here gets an xsi:type attribute naming its real type, and
''' reading that XML back yields the subclass, which the cast in Deserialize accepts.
''' </summary>
<System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_VertexPoint)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_EdgePoint)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_CutPoint)),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Inspected_IPE_CurvePoint
    Inherits Inspected_IPE_Point
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private mainAxis2Field As Vector3D
    
    ''' <summary>
    ''' Because this property is public, the serializer writes it as a child element, placed after
    ''' the members inherited from Inspected_IPE_Point.
    ''' </summary>
    Public Property MainAxis2() As Vector3D
        Get
            Return Me.mainAxis2Field
        End Get
        Set
            Me.mainAxis2Field = value
        End Set
    End Property
    
    ''' <summary>
    ''' The serializer writes encoded bytes into a MemoryStream, and the stream is rewound and
    ''' decoded back into a string. As a result, the XML declaration in the returned string names
    ''' the encoding that was passed in.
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
            ' Writing leaves the position at the end of the stream, so without the rewind
            ' ReadToEnd would return an empty string.
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            ' The reader decodes by byte-order mark and falls back to the chosen encoding. With
            ' UTF-8 the 3-byte mark is consumed, so the string starts at the declaration.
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
    ''' Clears obj and exception first, so a failed parse leaves obj as Nothing rather than a value
    ''' from an earlier call. For example, an empty string makes the XML reader throw, and this
    ''' returns False with that exception set.
    ''' </summary>
    Public Shared Shadows Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_CurvePoint, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try 
            obj = Inspected_IPE_CurvePoint.Deserialize(xml)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function
    
    Public Shared Shadows Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_CurvePoint) As Boolean
        Dim exception As System.Exception = Nothing
        Return Inspected_IPE_CurvePoint.Deserialize(xml, obj, exception)
    End Function
    
    ''' <summary>
    ''' This is the throwing form that the other Deserialize overloads and LoadFromFile depend on.
    ''' The root element must carry this type's name and namespace, possibly with an xsi:type naming
    ''' an included subclass; any other root makes the serializer throw InvalidOperationException.
    ''' </summary>
    Public Shared Shadows Function Deserialize(ByVal xml As String) As Inspected_IPE_CurvePoint
        Dim sr As System.IO.StringReader = Nothing
        Try 
            sr = New System.IO.StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)),Inspected_IPE_CurvePoint)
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
    ''' Serializes before opening the file, so a serialization failure leaves an existing file
    ''' untouched. Append is False, so a successful save overwrites the file.
    ''' </summary>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As System.IO.StreamWriter = Nothing
        Try 
            Dim xml As String = Me.Serialize(encoding)
            sw = New System.IO.StreamWriter(fileName, false, encoding)
            sw.WriteLine(xml)
            ' Close flushes the text on the normal path, and the Dispose in Finally covers the
            ' case where WriteLine throws.
            sw.Close
        Finally
            If (Not (sw) Is Nothing) Then
                sw.Dispose
            End If
        End Try
    End Sub
    
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_CurvePoint, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try 
            obj = Inspected_IPE_CurvePoint.LoadFromFile(fileName, encoding)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function
    
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_CurvePoint, ByRef exception As System.Exception) As Boolean
        Return Inspected_IPE_CurvePoint.LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_CurvePoint) As Boolean
        Dim exception As System.Exception = Nothing
        Return Inspected_IPE_CurvePoint.LoadFromFile(fileName, obj, exception)
    End Function
    
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String) As Inspected_IPE_CurvePoint
        Return Inspected_IPE_CurvePoint.LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' FileMode.Open requires the file to exist, so a missing path throws FileNotFoundException,
    ''' which the Boolean overload turns into False.
    ''' </summary>
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Inspected_IPE_CurvePoint
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try 
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(file, encoding)
            Dim xml As String = sr.ReadToEnd
            ' Closing here releases the file before parsing starts, so the Finally disposals only
            ' matter when opening or reading throws.
            sr.Close
            file.Close
            Return Inspected_IPE_CurvePoint.Deserialize(xml)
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
    ''' This is a shared cache declared separately in each class, so every subclass keeps a
    ''' serializer for its own type. It is built on first use and then reused, since constructing an
    ''' XmlSerializer is expensive.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (Inspected_IPE_CurvePoint.sSerializer Is Nothing) Then
                Inspected_IPE_CurvePoint.sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_CurvePoint))
            End If
            Return Inspected_IPE_CurvePoint.sSerializer
        End Get
    End Property
End Class
