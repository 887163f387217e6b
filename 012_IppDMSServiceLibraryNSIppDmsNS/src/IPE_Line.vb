Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization

' Line elements.

''' <summary>
''' A line through Origin along MainAxis.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_LimitedLine))>  _
Public Class IPE_Line
    Inherits IPE_Geometric

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private mainAxisField As Vector3D

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    Public Property MainAxis() As Vector3D
        Get
            Return Me.mainAxisField
        End Get
        Set
            Me.mainAxisField = value
        End Set
    End Property

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Built on first use and then reused, since constructing an XmlSerializer generates code.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(IPE_Line))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Shadows hides the base member: through a base-typed variable the base serializer runs and
    ''' writes its own root with xsi:type naming this class.
    ''' </summary>
    Public Overridable Shadows Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing
        Try
            ms = New MemoryStream
            Dim settings As New System.Xml.XmlWriterSettings
            settings.Encoding = encoding
            Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, settings)
            Serializer.Serialize(writer, Me)
            ms.Seek(0, SeekOrigin.Begin)
            sr = New StreamReader(ms)
            Return sr.ReadToEnd
        Finally
            If sr IsNot Nothing Then sr.Dispose()
            If ms IsNot Nothing Then ms.Dispose()
        End Try
    End Function

    Public Overridable Shadows Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_Line, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_Line) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As IPE_Line
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), IPE_Line)
        Finally
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function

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
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As StreamWriter = Nothing
        Try
            ' The XML is built before the file is opened, so a failure leaves an existing file intact.
            Dim xml As String = Serialize(encoding)
            sw = New StreamWriter(fileName, False, System.Text.Encoding.UTF8)
            sw.WriteLine(xml)
            sw.Close()
        Finally
            If sw IsNot Nothing Then sw.Dispose()
        End Try
    End Sub

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As IPE_Line, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_Line, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_Line) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As IPE_Line
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As IPE_Line
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            ' A byte order mark in the file overrides the given encoding.
            sr = New StreamReader(fs, encoding)
            Dim xml As String = sr.ReadToEnd
            sr.Close()
            fs.Close()
            Return Deserialize(xml)
        Finally
            If fs IsNot Nothing Then fs.Dispose()
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function
#End Region
End Class

''' <summary>
''' A line of limited length.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class IPE_LimitedLine
    Inherits IPE_Line

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Built on first use and then reused, since constructing an XmlSerializer generates code.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(IPE_LimitedLine))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Shadows hides the base member: through a base-typed variable the base serializer runs and
    ''' writes its own root with xsi:type naming this class.
    ''' </summary>
    Public Overridable Shadows Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing
        Try
            ms = New MemoryStream
            Dim settings As New System.Xml.XmlWriterSettings
            settings.Encoding = encoding
            Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, settings)
            Serializer.Serialize(writer, Me)
            ms.Seek(0, SeekOrigin.Begin)
            sr = New StreamReader(ms)
            Return sr.ReadToEnd
        Finally
            If sr IsNot Nothing Then sr.Dispose()
            If ms IsNot Nothing Then ms.Dispose()
        End Try
    End Function

    Public Overridable Shadows Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_LimitedLine, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_LimitedLine) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As IPE_LimitedLine
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), IPE_LimitedLine)
        Finally
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function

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
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    Public Overridable Shadows Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As StreamWriter = Nothing
        Try
            ' The XML is built before the file is opened, so a failure leaves an existing file intact.
            Dim xml As String = Serialize(encoding)
            sw = New StreamWriter(fileName, False, System.Text.Encoding.UTF8)
            sw.WriteLine(xml)
            sw.Close()
        Finally
            If sw IsNot Nothing Then sw.Dispose()
        End Try
    End Sub

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As IPE_LimitedLine, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_LimitedLine, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_LimitedLine) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As IPE_LimitedLine
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As IPE_LimitedLine
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            ' A byte order mark in the file overrides the given encoding.
            sr = New StreamReader(fs, encoding)
            Dim xml As String = sr.ReadToEnd
            sr.Close()
            fs.Close()
            Return Deserialize(xml)
        Finally
            If fs IsNot Nothing Then fs.Dispose()
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function
#End Region
End Class
