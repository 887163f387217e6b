' Holds a plane, which is a geometric element with a main axis added, and converts it to and from
' XML in the inspection-plusplus namespace. Its XmlInclude list names IPE_LimitedPlane,
' IPE_SectionPlane and IPE_Annulus, so the serializer built for IPE_Plane can read and write those
' types too. Serialize and Deserialize work on strings through that cached serializer, and the
' file methods wrap them. Each operation has a throwing form plus Boolean forms that report
' failure through a ByRef exception, with UTF-8 as the default encoding.
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' Because of these includes, an IPE_LimitedPlane serialized here is written as an IPE_Plane root
''' element carrying xsi:type="IPE_LimitedPlane". Deserializing that document returns a limited
''' plane instance typed as IPE_Plane.
''' </summary>
<System.SerializableAttribute(), _
System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_LimitedPlane)), _
System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_SectionPlane)), _
System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Annulus)), _
System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"), _
System.ComponentModel.DesignerCategoryAttribute("code"), _
System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"), _
System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=False)> _
Public Class IPE_Plane
    Inherits IPE_Geometric

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private mainAxisField As Vector3D

    ''' <summary>
    ''' The axis is written as a MainAxis element after the inherited IPE_Geometric elements,
    ''' because XmlSerializer writes base-class members first.
    ''' </summary>
    Public Property MainAxis As Vector3D
        Get
            Return mainAxisField
        End Get
        Set(value As Vector3D)
            mainAxisField = value
        End Set
    End Property

#Region "XML serialisation"
    ''' <summary>
    ''' Built on first use and reused afterwards. Derived classes keep their own serializers, so
    ''' this one is used only when code calls IPE_Plane's own methods.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer
    Private Shared ReadOnly Property Serializer As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(IPE_Plane))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Shadows breaks the override chain. When a derived plane is serialized through an IPE_Plane
    ''' variable, this method runs and this serializer writes the instance with an xsi:type
    ''' attribute, which is why the includes above are needed. The bytes are written with the given
    ''' encoding and decoded back with it.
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
            ' Moves back to the start so the reader returns the bytes that were just written.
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
    ''' Both ByRef outputs start as Nothing, and only the branch that is taken sets one of them.
    ''' </summary>
    Public Shared Function Deserialize(xml As String, ByRef obj As IPE_Plane, ByRef exception As Exception) As Boolean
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

    Public Shared Function Deserialize(xml As String, ByRef obj As IPE_Plane) As Boolean
        Dim ex As Exception = Nothing
        Return Deserialize(xml, obj, ex)
    End Function

    Public Shared Function Deserialize(xml As String) As IPE_Plane
        Dim strReader As StringReader = Nothing
        Try
            strReader = New StringReader(xml)
            ' CType succeeds for IPE_Plane and for any of the included derived types the XML names
            ' through xsi:type.
            Return CType(Serializer.Deserialize(XmlReader.Create(strReader)), IPE_Plane)
        Finally
            If (Not strReader Is Nothing) Then
                strReader.Dispose()
            End If
        End Try
    End Function

    Public Overridable Shadows Function SaveToFile(fileName As String, encoding As Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            ' Converts any exception from the throwing overload into False and stores it in the
            ' ByRef exception.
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
            ' The XML is produced before the file is opened, so a failure here leaves an existing
            ' file untouched. After that, the StreamWriter with append False replaces its contents
            ' and WriteLine adds a trailing line break.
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

    Public Shared Function LoadFromFile(fileName As String, encoding As Encoding, ByRef obj As IPE_Plane, ByRef exception As Exception) As Boolean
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

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As IPE_Plane, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As IPE_Plane) As Boolean
        Dim e As Exception = Nothing
        Return LoadFromFile(fileName, obj, e)
    End Function

    Public Shared Function LoadFromFile(fileName As String) As IPE_Plane
        Return LoadFromFile(fileName, Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(fileName As String, encoding As Encoding) As IPE_Plane
        Dim fStream As FileStream = Nothing
        Dim reader As StreamReader = Nothing
        Try
            ' Throws when the file does not exist, because FileMode.Open never creates one.
            fStream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            reader = New StreamReader(fStream, encoding)
            Dim xml As String = reader.ReadToEnd
            ' The file is released before parsing. Disposing again in Finally only matters if
            ' opening or reading fails first.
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
