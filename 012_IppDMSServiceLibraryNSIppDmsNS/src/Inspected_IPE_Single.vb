Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization

' Measured counterparts of the plan elements (inspection results).

''' <summary>
''' Abstract base of the measured single elements.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Scalar)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Distance)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Angle)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Geometric)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_RoundedEdgeJoint)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Prismatic)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Sphere)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_HemiSphere)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Cone)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_TruncatedCone)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Bolt)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_ThreadedBolt)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Point)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_SymmetricPoint)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_SurfacePoint)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_HighestPoint)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_CurvePoint)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_VertexPoint)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_EdgePoint)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_CutPoint)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Plane)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_LimitedPlane)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_SectionPlane)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Annulus)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Line)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_LimitedLine)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Hole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_RoundHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_ThreadedHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Slot)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_KeyHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_FlangedSlot)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_FlangedRoundHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_RegularPolygonalHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_RectangularHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_RoundedRectangularHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_OblongHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Freeform)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Face)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Curve)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Circle)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Generic)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Form))>  _
Public MustInherit Class Inspected_IPE_Single
    Inherits Inspected_IPE

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    ''' <summary>
    ''' Protected because the class is MustInherit; reading builds the subclass named by xsi:type.
    ''' </summary>
    Protected Sub New()
        MyBase.New
    End Sub

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Built on first use and then reused, since constructing an XmlSerializer generates code.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_Single))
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_Single, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_Single) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As Inspected_IPE_Single
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), Inspected_IPE_Single)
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_Single, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_Single, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_Single) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As Inspected_IPE_Single
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Inspected_IPE_Single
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
''' Abstract base of the measured scalar elements.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Distance)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Angle))>  _
Public MustInherit Class Inspected_IPE_Scalar
    Inherits Inspected_IPE_Single

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    ''' <summary>
    ''' Protected because the class is MustInherit; reading builds the subclass named by xsi:type.
    ''' </summary>
    Protected Sub New()
        MyBase.New
    End Sub

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Built on first use and then reused, since constructing an XmlSerializer generates code.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_Scalar))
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_Scalar, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_Scalar) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As Inspected_IPE_Scalar
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), Inspected_IPE_Scalar)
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_Scalar, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_Scalar, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_Scalar) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As Inspected_IPE_Scalar
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Inspected_IPE_Scalar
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
''' A measured distance.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Inspected_IPE_Distance
    Inherits Inspected_IPE_Scalar

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Built on first use and then reused, since constructing an XmlSerializer generates code.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_Distance))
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_Distance, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_Distance) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As Inspected_IPE_Distance
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), Inspected_IPE_Distance)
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_Distance, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_Distance, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_Distance) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As Inspected_IPE_Distance
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Inspected_IPE_Distance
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
''' Abstract base of the measured prismatic elements.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Sphere)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_HemiSphere)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Cone)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_TruncatedCone)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Bolt)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_ThreadedBolt))>  _
Public MustInherit Class Inspected_IPE_Prismatic
    Inherits Inspected_IPE_Geometric

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    ''' <summary>
    ''' Protected because the class is MustInherit; reading builds the subclass named by xsi:type.
    ''' </summary>
    Protected Sub New()
        MyBase.New
    End Sub

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Built on first use and then reused, since constructing an XmlSerializer generates code.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_Prismatic))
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_Prismatic, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_Prismatic) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As Inspected_IPE_Prismatic
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), Inspected_IPE_Prismatic)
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_Prismatic, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_Prismatic, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_Prismatic) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As Inspected_IPE_Prismatic
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Inspected_IPE_Prismatic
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
''' A measured sphere.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_HemiSphere))>  _
Public Class Inspected_IPE_Sphere
    Inherits Inspected_IPE_Prismatic

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Built on first use and then reused, since constructing an XmlSerializer generates code.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_Sphere))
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_Sphere, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_Sphere) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As Inspected_IPE_Sphere
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), Inspected_IPE_Sphere)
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_Sphere, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_Sphere, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_Sphere) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As Inspected_IPE_Sphere
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Inspected_IPE_Sphere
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
''' A measured hemisphere.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Inspected_IPE_HemiSphere
    Inherits Inspected_IPE_Sphere

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Built on first use and then reused, since constructing an XmlSerializer generates code.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_HemiSphere))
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_HemiSphere, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_HemiSphere) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As Inspected_IPE_HemiSphere
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), Inspected_IPE_HemiSphere)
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_HemiSphere, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_HemiSphere, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_HemiSphere) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As Inspected_IPE_HemiSphere
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Inspected_IPE_HemiSphere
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
''' A measured cone.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_TruncatedCone))>  _
Public Class Inspected_IPE_Cone
    Inherits Inspected_IPE_Prismatic

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Built on first use and then reused, since constructing an XmlSerializer generates code.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_Cone))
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_Cone, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_Cone) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As Inspected_IPE_Cone
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), Inspected_IPE_Cone)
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_Cone, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_Cone, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_Cone) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As Inspected_IPE_Cone
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Inspected_IPE_Cone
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
''' Base of the measured holes.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_RoundHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_ThreadedHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_Slot)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_KeyHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_FlangedSlot)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_FlangedRoundHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_RegularPolygonalHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_RectangularHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_RoundedRectangularHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_OblongHole))>  _
Public Class Inspected_IPE_Hole
    Inherits Inspected_IPE_Geometric

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Built on first use and then reused, since constructing an XmlSerializer generates code.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_Hole))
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_Hole, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_Hole) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As Inspected_IPE_Hole
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), Inspected_IPE_Hole)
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_Hole, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_Hole, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_Hole) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As Inspected_IPE_Hole
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Inspected_IPE_Hole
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
''' A measured round hole.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Inspected_IPE_ThreadedHole))>  _
Public Class Inspected_IPE_RoundHole
    Inherits Inspected_IPE_Hole

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Built on first use and then reused, since constructing an XmlSerializer generates code.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_RoundHole))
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_RoundHole, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_RoundHole) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As Inspected_IPE_RoundHole
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), Inspected_IPE_RoundHole)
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_RoundHole, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_RoundHole, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_RoundHole) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As Inspected_IPE_RoundHole
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Inspected_IPE_RoundHole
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
''' A measured threaded hole.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Inspected_IPE_ThreadedHole
    Inherits Inspected_IPE_RoundHole

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Built on first use and then reused, since constructing an XmlSerializer generates code.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_ThreadedHole))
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_ThreadedHole, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_ThreadedHole) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As Inspected_IPE_ThreadedHole
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), Inspected_IPE_ThreadedHole)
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_ThreadedHole, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_ThreadedHole, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_ThreadedHole) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As Inspected_IPE_ThreadedHole
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Inspected_IPE_ThreadedHole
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
''' A measured slot.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Inspected_IPE_Slot
    Inherits Inspected_IPE_Hole

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Built on first use and then reused, since constructing an XmlSerializer generates code.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_Slot))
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_Slot, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_Slot) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As Inspected_IPE_Slot
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), Inspected_IPE_Slot)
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_Slot, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_Slot, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_Slot) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As Inspected_IPE_Slot
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Inspected_IPE_Slot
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
''' A measured key hole.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Inspected_IPE_KeyHole
    Inherits Inspected_IPE_Hole

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Built on first use and then reused, since constructing an XmlSerializer generates code.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_KeyHole))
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_KeyHole, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_KeyHole) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As Inspected_IPE_KeyHole
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), Inspected_IPE_KeyHole)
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_KeyHole, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_KeyHole, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_KeyHole) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As Inspected_IPE_KeyHole
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Inspected_IPE_KeyHole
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
''' A measured flanged slot.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Inspected_IPE_FlangedSlot
    Inherits Inspected_IPE_Hole

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Built on first use and then reused, since constructing an XmlSerializer generates code.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_FlangedSlot))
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_FlangedSlot, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_FlangedSlot) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As Inspected_IPE_FlangedSlot
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), Inspected_IPE_FlangedSlot)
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_FlangedSlot, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_FlangedSlot, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_FlangedSlot) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As Inspected_IPE_FlangedSlot
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Inspected_IPE_FlangedSlot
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
''' A measured flanged round hole.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Inspected_IPE_FlangedRoundHole
    Inherits Inspected_IPE_Hole

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Built on first use and then reused, since constructing an XmlSerializer generates code.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_FlangedRoundHole))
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_FlangedRoundHole, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_FlangedRoundHole) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As Inspected_IPE_FlangedRoundHole
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), Inspected_IPE_FlangedRoundHole)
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_FlangedRoundHole, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_FlangedRoundHole, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_FlangedRoundHole) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As Inspected_IPE_FlangedRoundHole
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Inspected_IPE_FlangedRoundHole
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
''' A measured regular polygonal hole.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Inspected_IPE_RegularPolygonalHole
    Inherits Inspected_IPE_Hole

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Built on first use and then reused, since constructing an XmlSerializer generates code.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_RegularPolygonalHole))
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_RegularPolygonalHole, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_RegularPolygonalHole) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As Inspected_IPE_RegularPolygonalHole
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), Inspected_IPE_RegularPolygonalHole)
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_RegularPolygonalHole, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_RegularPolygonalHole, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_RegularPolygonalHole) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As Inspected_IPE_RegularPolygonalHole
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Inspected_IPE_RegularPolygonalHole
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
''' A measured freeform face.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Inspected_IPE_Face
    Inherits Inspected_IPE_Freeform

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Built on first use and then reused, since constructing an XmlSerializer generates code.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_Face))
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_Face, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_Face) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As Inspected_IPE_Face
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), Inspected_IPE_Face)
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_Face, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_Face, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_Face) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As Inspected_IPE_Face
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Inspected_IPE_Face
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
''' A measured freeform curve.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Inspected_IPE_Curve
    Inherits Inspected_IPE_Freeform

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Built on first use and then reused, since constructing an XmlSerializer generates code.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_Curve))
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_Curve, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_Curve) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As Inspected_IPE_Curve
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), Inspected_IPE_Curve)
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_Curve, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_Curve, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_Curve) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As Inspected_IPE_Curve
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Inspected_IPE_Curve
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
''' A measured circle.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Inspected_IPE_Circle
    Inherits Inspected_IPE_Geometric

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Built on first use and then reused, since constructing an XmlSerializer generates code.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_Circle))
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_Circle, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_Circle) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As Inspected_IPE_Circle
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), Inspected_IPE_Circle)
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_Circle, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_Circle, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_Circle) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As Inspected_IPE_Circle
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Inspected_IPE_Circle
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
''' A measured generic element.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Inspected_IPE_Generic
    Inherits Inspected_IPE_Single

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Built on first use and then reused, since constructing an XmlSerializer generates code.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_Generic))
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_Generic, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_Generic) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As Inspected_IPE_Generic
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), Inspected_IPE_Generic)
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_Generic, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_Generic, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_Generic) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As Inspected_IPE_Generic
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Inspected_IPE_Generic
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
''' A measured form element.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Inspected_IPE_Form
    Inherits Inspected_IPE_Single

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Built on first use and then reused, since constructing an XmlSerializer generates code.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_Form))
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_Form, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_Form) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As Inspected_IPE_Form
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), Inspected_IPE_Form)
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_Form, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_Form, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_Form) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As Inspected_IPE_Form
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Inspected_IPE_Form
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
''' A measured group of elements.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Inspected_IPE_Group
    Inherits Inspected_IPE

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Built on first use and then reused, since constructing an XmlSerializer generates code.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Inspected_IPE_Group))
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_Group, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Inspected_IPE_Group) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As Inspected_IPE_Group
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), Inspected_IPE_Group)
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Inspected_IPE_Group, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_Group, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Inspected_IPE_Group) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As Inspected_IPE_Group
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Inspected_IPE_Group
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
