Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization

' The hole family. IPE_RectangularHole and IPE_OblongHole (dmsapi.vb) also derive from IPE_Hole.

''' <summary>
''' Base of the holes: a hole at Origin whose axis is MainAxis.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_RoundHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_ThreadedHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Slot)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_KeyHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_FlangedSlot)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_FlangedRoundHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_RegularPolygonalHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_RectangularHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_RoundedRectangularHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_OblongHole))>  _
Public Class IPE_Hole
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
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(IPE_Hole))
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_Hole, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_Hole) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As IPE_Hole
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), IPE_Hole)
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As IPE_Hole, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_Hole, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_Hole) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As IPE_Hole
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As IPE_Hole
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
''' A round hole of the given Diameter.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_ThreadedHole))>  _
Public Class IPE_RoundHole
    Inherits IPE_Hole

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private diameterField As Double

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    Public Property Diameter() As Double
        Get
            Return Me.diameterField
        End Get
        Set
            Me.diameterField = value
        End Set
    End Property

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Built on first use and then reused, since constructing an XmlSerializer generates code.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(IPE_RoundHole))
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_RoundHole, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_RoundHole) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As IPE_RoundHole
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), IPE_RoundHole)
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As IPE_RoundHole, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_RoundHole, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_RoundHole) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As IPE_RoundHole
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As IPE_RoundHole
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
''' A threaded round hole.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class IPE_ThreadedHole
    Inherits IPE_RoundHole

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Built on first use and then reused, since constructing an XmlSerializer generates code.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(IPE_ThreadedHole))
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_ThreadedHole, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_ThreadedHole) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As IPE_ThreadedHole
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), IPE_ThreadedHole)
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As IPE_ThreadedHole, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_ThreadedHole, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_ThreadedHole) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As IPE_ThreadedHole
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As IPE_ThreadedHole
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
''' A slot.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class IPE_Slot
    Inherits IPE_Hole

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Built on first use and then reused, since constructing an XmlSerializer generates code.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(IPE_Slot))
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_Slot, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_Slot) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As IPE_Slot
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), IPE_Slot)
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As IPE_Slot, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_Slot, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_Slot) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As IPE_Slot
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As IPE_Slot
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
''' A key hole.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class IPE_KeyHole
    Inherits IPE_Hole

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Built on first use and then reused, since constructing an XmlSerializer generates code.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(IPE_KeyHole))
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_KeyHole, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_KeyHole) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As IPE_KeyHole
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), IPE_KeyHole)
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As IPE_KeyHole, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_KeyHole, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_KeyHole) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As IPE_KeyHole
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As IPE_KeyHole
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
''' A flanged slot.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class IPE_FlangedSlot
    Inherits IPE_Hole

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Built on first use and then reused, since constructing an XmlSerializer generates code.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(IPE_FlangedSlot))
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_FlangedSlot, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_FlangedSlot) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As IPE_FlangedSlot
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), IPE_FlangedSlot)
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As IPE_FlangedSlot, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_FlangedSlot, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_FlangedSlot) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As IPE_FlangedSlot
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As IPE_FlangedSlot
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
''' A flanged round hole.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class IPE_FlangedRoundHole
    Inherits IPE_Hole

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Built on first use and then reused, since constructing an XmlSerializer generates code.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(IPE_FlangedRoundHole))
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_FlangedRoundHole, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_FlangedRoundHole) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As IPE_FlangedRoundHole
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), IPE_FlangedRoundHole)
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As IPE_FlangedRoundHole, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_FlangedRoundHole, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_FlangedRoundHole) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As IPE_FlangedRoundHole
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As IPE_FlangedRoundHole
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
''' A regular polygonal hole.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class IPE_RegularPolygonalHole
    Inherits IPE_Hole

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Built on first use and then reused, since constructing an XmlSerializer generates code.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(IPE_RegularPolygonalHole))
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_RegularPolygonalHole, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_RegularPolygonalHole) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As IPE_RegularPolygonalHole
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), IPE_RegularPolygonalHole)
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As IPE_RegularPolygonalHole, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_RegularPolygonalHole, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_RegularPolygonalHole) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As IPE_RegularPolygonalHole
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As IPE_RegularPolygonalHole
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
