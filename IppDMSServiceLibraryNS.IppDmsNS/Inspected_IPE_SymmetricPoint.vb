' Represents an inspected symmetric point that adds no members to Inspected_IPE_Point, and moves
' it between objects, XML strings and files. Save paths call Serialize(encoding) and write the
' text, and load paths read the file whole and call Deserialize(xml). The overloads that return
' Boolean catch any exception and pass it back through a ByRef parameter. The serializer for this
' type is created once and shared by all calls.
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
Public Class Inspected_IPE_SymmetricPoint
    Inherits Inspected_IPE_Point
    
    ''' <summary>
    ''' The output has a root element named after this class, holding only the inherited point
    ''' members. The bytes are written to a MemoryStream in the given encoding and decoded back, so
    ''' the XML declaration names that encoding.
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
            ' The rewind is required: after serializing, the position is at the end, and ReadToEnd
            ' from there returns an empty string.
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            sr = New System.IO.StreamReader(ms, encoding)
            Return sr.ReadToEnd
        Finally
            ' The reader is disposed before the stream it wraps, and the Nothing checks cover
            ' failures that happen before either object existed.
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
    ''' Never throws. The outputs are reset first, and any failure, such as an empty string, comes
    ''' back as False with obj set to Nothing and the exception set.
    ''' </summary>
    Public Shared Shadows Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_SymmetricPoint, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try 
            obj = Inspected_IPE_SymmetricPoint.Deserialize(xml)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function
    
    Public Shared Shadows Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_SymmetricPoint) As Boolean
        Dim exception As System.Exception = Nothing
        Return Inspected_IPE_SymmetricPoint.Deserialize(xml, obj, exception)
    End Function
    
    ''' <summary>
    ''' The root element must be Inspected_IPE_SymmetricPoint in the schema namespace. Any other
    ''' root, including a plain point element, makes the serializer throw InvalidOperationException.
    ''' </summary>
    Public Shared Shadows Function Deserialize(ByVal xml As String) As Inspected_IPE_SymmetricPoint
        Dim sr As System.IO.StringReader = Nothing
        Try 
            sr = New System.IO.StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)),Inspected_IPE_SymmetricPoint)
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' Reports failures in serialization, file creation or writing as False plus the exception.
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
    ''' Building the XML first means a serialization error never touches the file. Opening with
    ''' append False then replaces any existing content, and writing in the same encoding keeps the
    ''' bytes consistent with the declaration.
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
    ''' Follows the same wrapper pattern as Deserialize: it resets the outputs, calls the throwing
    ''' load and captures any exception.
    ''' </summary>
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_SymmetricPoint, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try 
            obj = Inspected_IPE_SymmetricPoint.LoadFromFile(fileName, encoding)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function
    
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_SymmetricPoint, ByRef exception As System.Exception) As Boolean
        Return Inspected_IPE_SymmetricPoint.LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_SymmetricPoint) As Boolean
        Dim exception As System.Exception = Nothing
        Return Inspected_IPE_SymmetricPoint.LoadFromFile(fileName, obj, exception)
    End Function
    
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String) As Inspected_IPE_SymmetricPoint
        Return Inspected_IPE_SymmetricPoint.LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' A missing file throws FileNotFoundException from FileMode.Open. Reading completes and both
    ''' streams are closed before Deserialize, so parsing does not hold the file open; Finally only
    ''' disposes when opening or reading failed.
    ''' </summary>
    Public Shared Shadows Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Inspected_IPE_SymmetricPoint
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try 
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(file, encoding)
            Dim xml As String = sr.ReadToEnd
            sr.Close
            file.Close
            Return Inspected_IPE_SymmetricPoint.Deserialize(xml)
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
    ''' Each class declares its own shared serializer because a serializer is bound to a single root
    ''' type.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            ' Created on first access and kept, since building an XmlSerializer is expensive.
            If (Inspected_IPE_SymmetricPoint.sSerializer Is Nothing) Then
                Inspected_IPE_SymmetricPoint.sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_SymmetricPoint))
            End If
            Return Inspected_IPE_SymmetricPoint.sSerializer
        End Get
    End Property
End Class
