Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization

' The inspection plan element (IPE) and its single-element base. Members as the callers read them.

''' <summary>
''' Abstract base of every inspection plan element. InspectionPlan.IPE() holds its subclasses,
''' each written with xsi:type naming the subclass and read back as that subclass.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Single)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Scalar)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Distance)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Angle)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Geometric)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_RoundedEdgeJoint)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Prismatic)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Sphere)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_HemiSphere)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Cone)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_TruncatedCone)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Bolt)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_ThreadedBolt)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Point)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_SymmetricPoint)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_SurfacePoint)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_HighestPoint)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_CurvePoint)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_VertexPoint)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_EdgePoint)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_CutPoint)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Plane)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_LimitedPlane)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_SectionPlane)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Annulus)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Line)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_LimitedLine)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Hole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_RoundHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_ThreadedHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Slot)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_KeyHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_FlangedSlot)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_FlangedRoundHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_RegularPolygonalHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_RectangularHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_RoundedRectangularHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_OblongHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Freeform)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Face)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Curve)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Circle)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Generic)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Form)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Group))>  _
Public MustInherit Class IPE
    Inherits IppDMSentity

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private descriptionField As String

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private functionField() As String

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    ''' <summary>
    ''' Protected because the class is MustInherit; reading builds the subclass named by xsi:type.
    ''' </summary>
    Protected Sub New()
        MyBase.New
    End Sub

    Public Property Description() As String
        Get
            Return Me.descriptionField
        End Get
        Set
            Me.descriptionField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("Function")>  _
    Public Property [Function]() As String()
        Get
            Return Me.functionField
        End Get
        Set
            Me.functionField = value
        End Set
    End Property

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Built on first use and then reused, since constructing an XmlSerializer generates code.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(IPE))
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As IPE
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), IPE)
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As IPE, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As IPE
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As IPE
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
''' Abstract base of the single (not grouped) elements. A calculated element is built from
''' other elements through Calculation_NominalElement instead of being measured itself.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Scalar)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Distance)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Angle)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Geometric)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_RoundedEdgeJoint)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Prismatic)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Sphere)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_HemiSphere)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Cone)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_TruncatedCone)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Bolt)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_ThreadedBolt)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Point)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_SymmetricPoint)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_SurfacePoint)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_HighestPoint)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_CurvePoint)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_VertexPoint)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_EdgePoint)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_CutPoint)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Plane)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_LimitedPlane)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_SectionPlane)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Annulus)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Line)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_LimitedLine)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Hole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_RoundHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_ThreadedHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Slot)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_KeyHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_FlangedSlot)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_FlangedRoundHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_RegularPolygonalHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_RectangularHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_RoundedRectangularHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_OblongHole)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Freeform)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Face)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Curve)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Circle)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Generic)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Form))>  _
Public MustInherit Class IPE_Single
    Inherits IPE

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private calculatedElementField As Boolean

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private calculation_NominalElementField() As Calculation_NominalElement

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private use_LeftField As Boolean

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private use_RightField As Boolean

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    ''' <summary>
    ''' Protected because the class is MustInherit; reading builds the subclass named by xsi:type.
    ''' </summary>
    Protected Sub New()
        MyBase.New
    End Sub

    Public Property CalculatedElement() As Boolean
        Get
            Return Me.calculatedElementField
        End Get
        Set
            Me.calculatedElementField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("Calculation_NominalElement")>  _
    Public Property Calculation_NominalElement() As Calculation_NominalElement()
        Get
            Return Me.calculation_NominalElementField
        End Get
        Set
            Me.calculation_NominalElementField = value
        End Set
    End Property

    Public Property Use_Left() As Boolean
        Get
            Return Me.use_LeftField
        End Get
        Set
            Me.use_LeftField = value
        End Set
    End Property

    Public Property Use_Right() As Boolean
        Get
            Return Me.use_RightField
        End Get
        Set
            Me.use_RightField = value
        End Set
    End Property

#Region "Serialize/Deserialize"
    ''' <summary>
    ''' Built on first use and then reused, since constructing an XmlSerializer generates code.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(IPE_Single))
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_Single, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IPE_Single) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As IPE_Single
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), IPE_Single)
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As IPE_Single, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_Single, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IPE_Single) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As IPE_Single
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As IPE_Single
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
