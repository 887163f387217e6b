' Serves as the abstract base of IPE_Angle and IPE_Distance, the classes listed in its XmlInclude
' attributes, and converts whichever of them an IPE_Scalar variable holds. Its serializer is built
' for IPE_Scalar and knows both subclasses. Writing an instance produces an IPE_Scalar root with
' an xsi:type attribute naming the concrete class, and reading such XML returns that subclass. It
' declares no data of its own, and its string, file and Boolean wrapper methods all route through
' one cached serializer.
Option Strict Off
Option Explicit On

Imports System.Xml.Serialization
Imports System.IO
Imports System.Text



''' <summary>
''' The XmlInclude attributes tell the IPE_Scalar serializer about both subclasses. Without them,
''' serializing an IPE_Angle or IPE_Distance here fails with InvalidOperationException for an
''' unexpected type.
''' </summary>
<System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Distance)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Angle)),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public MustInherit Class IPE_Scalar
    Inherits IPE_Single
    
    ''' <summary>
    ''' This cache is separate from the subclasses' caches, because each class has its own Private
    ''' Shared field.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(IPE_Scalar))
            End If
            Return sSerializer
        End Get
    End Property
    
    ''' <summary>
    ''' Because the class is MustInherit, Me is always a subclass instance, so the output root is
    ''' IPE_Scalar with xsi:type naming that subclass. For example, an IPE_Distance saved this way
    ''' cannot be read by IPE_Distance.Deserialize, which expects an IPE_Distance root. Shadows
    ''' hides any same-named member inherited from IPE_Single.
    ''' </summary>
    Public Overridable Shadows Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim oStreamReader As System.IO.StreamReader = Nothing
        Dim oMemoryStream As System.IO.MemoryStream = Nothing

        Try
            oMemoryStream = New System.IO.MemoryStream

            Dim settings As New Xml.XmlWriterSettings
            settings.Encoding = encoding

            Dim writer As Xml.XmlWriter = Xml.XmlWriter.Create(oMemoryStream, settings)

            Serializer.Serialize(writer, Me)
            ' Rewinds before reading, because writing left the position at the end of the stream.
            oMemoryStream.Seek(0, SeekOrigin.Begin)
            oStreamReader = New System.IO.StreamReader(oMemoryStream, encoding)

            Return oStreamReader.ReadToEnd
        Finally
            If (Not oStreamReader Is Nothing) Then
                oStreamReader.Dispose()
            End If
            If (Not oMemoryStream Is Nothing) Then
                oMemoryStream.Dispose()
            End If
        End Try
    End Function
    
    Public Overridable Shadows Function Serialize() As String
        Return Me.Serialize(System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' Returns False with obj Nothing and the cause in exception instead of throwing.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_Scalar, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = IPE_Scalar.Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_Scalar) As Boolean
        Dim exception As System.Exception = Nothing
        Return IPE_Scalar.Deserialize(xml, obj, exception)
    End Function
    
    ''' <summary>
    ''' The xsi:type attribute on the root selects which subclass is created. XML without it cannot
    ''' be read, because IPE_Scalar itself cannot be instantiated.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As IPE_Scalar
        Dim oStringReader As System.IO.StringReader = Nothing
        Try
            oStringReader = New System.IO.StringReader(xml)

            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(oStringReader)), IPE_Scalar)
        Finally
            If (Not oStringReader Is Nothing) Then
                oStringReader.Dispose()
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' Returns True on success, or False with the exception from the two-argument SaveToFile.
    ''' </summary>
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    Public Overridable Shadows Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return Me.SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function
    
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String)
        Me.SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    
    ''' <summary>
    ''' Serializes before opening the file, so an error leaves an existing file untouched.
    ''' Otherwise the file is replaced and written in the given encoding.
    ''' </summary>
    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim streamWriter As System.IO.StreamWriter = Nothing
        Try
            Dim xmlString As String = Me.Serialize(encoding)
            streamWriter = New System.IO.StreamWriter(fileName, False, encoding)
            ' WriteLine leaves a line break after the root element, which loading tolerates.
            streamWriter.WriteLine(xmlString)
            streamWriter.Close()
        Finally
            If (Not streamWriter Is Nothing) Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As IPE_Scalar, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_Scalar, ByRef exception As System.Exception) As Boolean
        Return IPE_Scalar.LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_Scalar) As Boolean
        Dim exception As System.Exception = Nothing
        Return IPE_Scalar.LoadFromFile(fileName, obj, exception)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String) As IPE_Scalar
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' Opens an existing file read-only, decodes all of it with the given encoding unless a byte
    ''' order mark overrides it, closes it, and then parses. The result is the subclass named by
    ''' xsi:type.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As IPE_Scalar
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            file = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New System.IO.StreamReader(file, encoding)
            Dim xmlString As String = sr.ReadToEnd
            sr.Close()
            file.Close()

            Return Deserialize(xmlString)
        Finally
            If (Not file Is Nothing) Then
                file.Dispose()
            End If
            If (Not sr Is Nothing) Then
                sr.Dispose()
            End If
        End Try
    End Function
End Class
