Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

' GENERATED CODE. DO NOT CHANGE MANUALLY
''' <summary>
'''basic elements without any interpretation a geometric description or PMI
''' </summary>
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"), _
System.ComponentModel.DesignerCategoryAttribute("code"), _
System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.inspection-plusplus.org"), _
System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.inspection-plusplus.org", IsNullable:=False), _
System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_RoundedEdgeJoint)), System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Prismatic)), _
System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Sphere)), System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_HemiSphere)), _
System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Cone)), System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_TruncatedCone)), _
System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Bolt)), System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_ThreadedBolt)), _
System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Point)), System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_SymmetricPoint)), _
System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_SurfacePoint)), System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_HighestPoint)), _
System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_CurvePoint)), System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_VertexPoint)), _
System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_EdgePoint)), System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_CutPoint)), _
System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Plane)), System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_LimitedPlane)), _
System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_SectionPlane)), System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Annulus)), _
System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Line)), System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_LimitedLine)), _
System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Hole)), System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_RoundHole)), _
System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_ThreadedHole)), System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Slot)), _
System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_KeyHole)), System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_FlangedSlot)), _
System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_FlangedRoundHole)), System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_RegularPolygonalHole)), _
System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_RectangularHole)), System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_RoundedRectangularHole)), _
System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_OblongHole)), System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Freeform)), _
System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Face)), System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Curve)), _
System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Circle))> _
Public Class IPE_Geometric
Inherits IPE_Single

''' <summary>
''' Each XmlInclude on this class lets its serializer write any listed subtype, with an xsi:type
''' attribute on the root, and read it back as that subtype. Serializing a subtype that is not
''' listed through this class throws InvalidOperationException.
''' </summary>
<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
Private materialThicknessField As Double

''' <summary>
''' By the XmlSerializer convention, MaterialThickness is written only while this flag is True,
''' and reading sets the flag to True when the element is present. A Double cannot be Nothing,
''' so leaving the flag False is the only way to omit the value. Setting MaterialThickness alone
''' does not put it in the XML.
''' </summary>
<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
Private materialThicknessFieldSpecified As Boolean

<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
Private moveByMaterialThicknessField As Boolean

''' <summary>
''' MoveByMaterialThickness uses the same pairing. A False value and an absent element can only
''' be told apart through this flag.
''' </summary>
<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
Private moveByMaterialThicknessFieldSpecified As Boolean

''' <summary>
''' The Vector3D members need no flag. A Nothing reference is left out of the XML and stays
''' Nothing after reading.
''' </summary>
<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
Private orientationField As Vector3D

<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
Private originField As Vector3D

<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
Private touchDirectionField As Vector3D

'''<remarks/>
Public Property MaterialThickness() As Double
    Get
        Return Me.materialThicknessField
    End Get
    Set
        Me.materialThicknessField = Value
    End Set
End Property

'''<remarks/>
<System.Xml.Serialization.XmlIgnoreAttribute()> _
Public Property MaterialThicknessSpecified() As Boolean
    Get
        Return Me.materialThicknessFieldSpecified
    End Get
    Set
        Me.materialThicknessFieldSpecified = Value
    End Set
End Property

'''<remarks/>
Public Property MoveByMaterialThickness() As Boolean
    Get
        Return Me.moveByMaterialThicknessField
    End Get
    Set
        Me.moveByMaterialThicknessField = Value
    End Set
End Property

'''<remarks/>
<System.Xml.Serialization.XmlIgnoreAttribute()> _
Public Property MoveByMaterialThicknessSpecified() As Boolean
    Get
        Return Me.moveByMaterialThicknessFieldSpecified
    End Get
    Set
        Me.moveByMaterialThicknessFieldSpecified = Value
    End Set
End Property

'''<remarks/>
Public Property Orientation() As Vector3D
    Get
        Return Me.orientationField
    End Get
    Set
        Me.orientationField = Value
    End Set
End Property

'''<remarks/>
Public Property Origin() As Vector3D
    Get
        Return Me.originField
    End Get
    Set
        Me.originField = Value
    End Set
End Property

'''<remarks/>
Public Property TouchDirection() As Vector3D
    Get
        Return Me.touchDirectionField
    End Get
    Set
        Me.touchDirectionField = Value
    End Set
End Property

#Region "Serializer"

''' <summary>
''' Built on first use and then reused for every call on this class. Each class holds its own
''' shared instance for its own root type, because creating an XmlSerializer generates and loads
''' code and is costly.
''' </summary>
Private Shared ReadOnly Property Serializer() As XmlSerializer
    Get
        If sSerializer Is Nothing Then
            sSerializer = New XmlSerializer(GetType(IPE_Geometric))
        End If
        Return sSerializer
    End Get
End Property
Private Shared sSerializer As XmlSerializer

#End Region

#Region "Serialize/Deserialize"

''' <summary>
''' Serializes current EP_Single object into an XML document
''' </summary>
''' <returns>string XML value</returns>
Public Overridable Overloads Function Serialize(encoding As System.Text.Encoding) As String
    Dim sr As StreamReader = Nothing
    Dim ms = New MemoryStream()
    Try
        'xml writer settings
        Dim settings As XmlWriterSettings = New XmlWriterSettings()
        settings.Encoding = encoding
        ' The writer puts bytes in the given encoding into ms. It adds a declaration naming
        ' that encoding and, for UTF-8, a byte-order mark.
        Dim xwr As XmlWriter = XmlWriter.Create(ms, settings)
        Serializer.Serialize(xwr, Me)
        ' Serializing leaves the position at the end, so it is moved back before reading.
        ms.Seek(0, SeekOrigin.[Begin])
        ' The reader decodes with the given encoding unless a byte-order mark names another
        ' Unicode encoding. It drops the mark, so the returned string starts at the declaration.
        sr = New StreamReader(ms, encoding)
        Return sr.ReadToEnd()
    Finally

        If sr IsNot Nothing Then
            ' Disposing sr also closes ms. Disposing ms again has no further effect, and
            ' it still covers the case where sr was never created.
            sr.Dispose()
        End If
        If ms IsNot Nothing Then
            ms.Dispose()
        End If
    End Try
End Function

Public Overridable Overloads Function Serialize() As String
    ' UTF-8 is the default for every overload that takes no encoding.
    Return Serialize(System.Text.Encoding.UTF8)
End Function


''' <summary>
''' Deserializes workflow markup into an EP_Single object
''' </summary>
''' <param name="xml">string workflow markup to deserialize</param>
'''      <param name="obj">Output EP_Single object</param>
'''      <param name="exception">output Exception value if deserialize failed</param>
'''      <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
Public Shared Function Deserialize(xml As String, ByRef obj As IPE_Geometric, ByRef exception As System.Exception) As Boolean
    ' Both outputs are cleared first, so a failed call leaves obj Nothing and never a value
    ' from an earlier call.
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

Public Shared Function Deserialize(xml As String, ByRef obj As IPE_Geometric) As Boolean
    ' The exception is discarded; only success or failure reaches the caller.
    Dim exception As System.Exception = Nothing
    Return Deserialize(xml, obj, exception)
End Function

Public Shared Function Deserialize(xml As String) As IPE_Geometric
    Dim stringReader As StringReader = Nothing
    Try
        stringReader = New StringReader(xml)
        ' The root must be an IPE_Geometric element in the inspection-plusplus namespace. When
        ' an xsi:type names an included subtype, the result is an instance of that subtype.
        ' Because the text comes from a string, any encoding named in its declaration is
        ' ignored.
        Return DirectCast(Serializer.Deserialize(XmlReader.Create(stringReader)), IPE_Geometric)
    Finally
        If stringReader IsNot Nothing Then
            stringReader.Dispose()
        End If
    End Try
End Function

#End Region

#Region "Save/Load"

''' <summary>
''' Saves current EP_Single object into file
''' </summary>
'''      <param name="fileName">full path of outupt xml file</param>
'''      <param name="exception">output Exception value if failed</param>
'''      <returns>true if can save the object; otherwise, false</returns>
Public Overridable Overloads Function SaveToFile(fileName As String, encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
    ' Cleared first, so a True return always comes with exception Nothing.
    exception = Nothing
    Try
        SaveToFile(fileName, encoding)
        Return True
    Catch ex As System.Exception
        exception = ex
        Return False
    End Try
End Function

Public Overridable Overloads Function SaveToFile(fileName As String, ByRef exception As System.Exception) As Boolean
    Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
End Function

Public Overridable Overloads Sub SaveToFile(fileName As String)
    SaveToFile(fileName, System.Text.Encoding.UTF8)
End Sub

Public Overridable Overloads Sub SaveToFile(fileName As String, encoding As System.Text.Encoding)
    Dim streamWriter As StreamWriter = Nothing
    Try
        ' Serializing happens before the file is opened, so a failure there leaves an existing
        ' file untouched.
        Dim xmlString As String = Serialize(encoding)
        ' Append is False, so an existing file is overwritten. This writer puts the encoding's
        ' byte-order mark, if it has one, at the start.
        streamWriter = New StreamWriter(fileName, False, encoding)
        ' WriteLine adds a line break after the document.
        streamWriter.WriteLine(xmlString)
        streamWriter.Close()
    Finally
        If streamWriter IsNot Nothing Then
            ' Dispose after Close has no further effect. It still closes the file when writing
            ' throws after the writer was created.
            streamWriter.Dispose()
        End If
    End Try
End Sub

''' <summary>
''' load current EP_Single object from file
''' </summary>
'''     <param name="fileName">full path of source xml file</param>
''' <param name="obj">EP_Single object</param>
'''     <param name="exception">output Exception value if failed</param>
'''     <returns>true if can load the object; otherwise, false</returns>
'''
Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding, ByRef obj As IPE_Geometric, ByRef exception As System.Exception) As Boolean
    ' Cleared first, so a failed load never leaves a previous object in obj.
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

Public Shared Function LoadFromFile(fileName As String, ByRef obj As IPE_Geometric, ByRef exception As System.Exception) As Boolean
    Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
End Function

Public Shared Function LoadFromFile(fileName As String, ByRef obj As IPE_Geometric) As Boolean
    Dim exception As System.Exception = Nothing
    Return LoadFromFile(fileName, obj, exception)
End Function

Public Shared Function LoadFromFile(fileName As String) As IPE_Geometric
    Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
End Function

Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding) As IPE_Geometric
    Dim fileStream As FileStream = Nothing
    Dim streamReader As StreamReader = Nothing
    Try
        ' FileMode.Open throws FileNotFoundException when the file does not exist. The Boolean
        ' overloads turn that into False.
        fileStream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
        ' A byte-order mark at the start of the file takes precedence over encoding. The given
        ' encoding applies only to files without one.
        streamReader = New StreamReader(fileStream, encoding)
        Dim xmlString As String = streamReader.ReadToEnd()
        ' The whole file is read and both streams are closed before parsing, so the file is
        ' not held open while the XML is deserialized.
        streamReader.Close()
        fileStream.Close()
        Return Deserialize(xmlString)
    Finally
        If fileStream IsNot Nothing Then
            ' This covers the case where reading threw before the explicit Close calls.
            ' Disposing streams that are already closed has no further effect.
            fileStream.Dispose()
        End If
        If streamReader IsNot Nothing Then
            streamReader.Dispose()
        End If
    End Try
End Function

#End Region
End Class

' GENERATED CODE. DO NOT CHANGE MANUALLY
''' 	<summary>
'''All cylindric or conic shaped elements will be described reference to a cylindric or conic coordinate 
'''system (rphiz). Examples for such elements are the standard turbine profiles or genara stator profile.
'''The geometric description of elements should be in the most possible standard way, at least one 
'''coordinate system should be given.
''' 	</summary>
''' 
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"), _
System.ComponentModel.DesignerCategoryAttribute("code"), _
System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.inspection-plusplus.org"), _
System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.inspection-plusplus.org", IsNullable:=False)> _
Public Class IPE_RoundedEdgeJoint
Inherits IPE_Geometric

''' <summary>
''' Flash, Gap, Radius1 and Radius2 have no Specified flag, so they are always written, as 0
''' when never set. A Nothing MainAxis is left out.
''' </summary>
<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
Private flashField As Double

<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
Private gapField As Double

<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
Private mainAxisField As Vector3D

<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
Private radius1Field As Double

<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
Private radius2Field As Double

'''<remarks/>
Public Property Flash() As Double
    Get
        Return Me.flashField
    End Get
    Set
        Me.flashField = Value
    End Set
End Property

'''<remarks/>
Public Property Gap() As Double
    Get
        Return Me.gapField
    End Get
    Set
        Me.gapField = Value
    End Set
End Property

'''<remarks/>
Public Property MainAxis() As Vector3D
    Get
        Return Me.mainAxisField
    End Get
    Set
        Me.mainAxisField = Value
    End Set
End Property

'''<remarks/>
Public Property Radius1() As Double
    Get
        Return Me.radius1Field
    End Get
    Set
        Me.radius1Field = Value
    End Set
End Property

'''<remarks/>
Public Property Radius2() As Double
    Get
        Return Me.radius2Field
    End Get
    Set
        Me.radius2Field = Value
    End Set
End Property

#Region "Serializer"

''' <summary>
''' This serializer has IPE_RoundedEdgeJoint as its root type. It writes and expects an
''' IPE_RoundedEdgeJoint root element, not IPE_Geometric.
''' </summary>
Private Shared ReadOnly Property Serializer() As XmlSerializer
    Get
        If sSerializer Is Nothing Then
            sSerializer = New XmlSerializer(GetType(IPE_RoundedEdgeJoint))
        End If
        Return sSerializer
    End Get
End Property
Private Shared sSerializer As XmlSerializer

#End Region

#Region "Serialize/Deserialize"

''' <summary>
''' Serializes current EP_Single object into an XML document
''' </summary>
''' <returns>string XML value</returns>
Public Overridable Overloads Function Serialize(encoding As System.Text.Encoding) As String
    ' This has the same signature as the base Serialize but no Overrides, so it hides the base
    ' version instead of replacing it. A call through an IPE_Geometric reference runs the base
    ' version, which writes an IPE_Geometric root with xsi:type instead of an
    ' IPE_RoundedEdgeJoint root.
    Dim sr As StreamReader = Nothing
    Dim ms = New MemoryStream()
    Try
        'xml writer settings
        Dim settings As XmlWriterSettings = New XmlWriterSettings()
        settings.Encoding = encoding
        Dim xwr As XmlWriter = XmlWriter.Create(ms, settings)
        Serializer.Serialize(xwr, Me)
        ms.Seek(0, SeekOrigin.[Begin])
        sr = New StreamReader(ms, encoding)
        Return sr.ReadToEnd()
    Finally

        If sr IsNot Nothing Then
            sr.Dispose()
        End If
        If ms IsNot Nothing Then
            ms.Dispose()
        End If
    End Try
End Function

Public Overridable Overloads Function Serialize() As String
    Return Serialize(System.Text.Encoding.UTF8)
End Function


''' <summary>
''' Deserializes workflow markup into an EP_Single object
''' </summary>
''' <param name="xml">string workflow markup to deserialize</param>
'''      <param name="obj">Output EP_Single object</param>
'''      <param name="exception">output Exception value if deserialize failed</param>
'''      <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
Public Shared Function Deserialize(xml As String, ByRef obj As IPE_RoundedEdgeJoint, ByRef exception As System.Exception) As Boolean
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

Public Shared Function Deserialize(xml As String, ByRef obj As IPE_RoundedEdgeJoint) As Boolean
    Dim exception As System.Exception = Nothing
    Return Deserialize(xml, obj, exception)
End Function

Public Shared Function Deserialize(xml As String) As IPE_RoundedEdgeJoint
    Dim stringReader As StringReader = Nothing
    Try
        stringReader = New StringReader(xml)
        ' A document written by the base class's Serialize has an IPE_Geometric root and fails
        ' here, even though it describes this type.
        Return DirectCast(Serializer.Deserialize(XmlReader.Create(stringReader)), IPE_RoundedEdgeJoint)
    Finally
        If stringReader IsNot Nothing Then
            stringReader.Dispose()
        End If
    End Try
End Function

#End Region

#Region "Save/Load"

''' <summary>
''' Saves current EP_Single object into file
''' </summary>
'''      <param name="fileName">full path of outupt xml file</param>
'''      <param name="exception">output Exception value if failed</param>
'''      <returns>true if can save the object; otherwise, false</returns>
Public Overridable Overloads Function SaveToFile(fileName As String, encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
    exception = Nothing
    Try
        SaveToFile(fileName, encoding)
        Return True
    Catch ex As System.Exception
        exception = ex
        Return False
    End Try
End Function

Public Overridable Overloads Function SaveToFile(fileName As String, ByRef exception As System.Exception) As Boolean
    Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
End Function

Public Overridable Overloads Sub SaveToFile(fileName As String)
    SaveToFile(fileName, System.Text.Encoding.UTF8)
End Sub

Public Overridable Overloads Sub SaveToFile(fileName As String, encoding As System.Text.Encoding)
    Dim streamWriter As StreamWriter = Nothing
    Try
        ' This unqualified call binds to this class's Serialize, so the file gets an
        ' IPE_RoundedEdgeJoint root element.
        Dim xmlString As String = Serialize(encoding)
        streamWriter = New StreamWriter(fileName, False, encoding)
        streamWriter.WriteLine(xmlString)
        streamWriter.Close()
    Finally
        If streamWriter IsNot Nothing Then
            streamWriter.Dispose()
        End If
    End Try
End Sub

''' <summary>
''' load current EP_Single object from file
''' </summary>
'''     <param name="fileName">full path of source xml file</param>
''' <param name="obj">EP_Single object</param>
'''     <param name="exception">output Exception value if failed</param>
'''     <returns>true if can load the object; otherwise, false</returns>
'''
Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding, ByRef obj As IPE_RoundedEdgeJoint, ByRef exception As System.Exception) As Boolean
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

Public Shared Function LoadFromFile(fileName As String, ByRef obj As IPE_RoundedEdgeJoint, ByRef exception As System.Exception) As Boolean
    Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
End Function

Public Shared Function LoadFromFile(fileName As String, ByRef obj As IPE_RoundedEdgeJoint) As Boolean
    Dim exception As System.Exception = Nothing
    Return LoadFromFile(fileName, obj, exception)
End Function

Public Shared Function LoadFromFile(fileName As String) As IPE_RoundedEdgeJoint
    Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
End Function

Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding) As IPE_RoundedEdgeJoint
    Dim fileStream As FileStream = Nothing
    Dim streamReader As StreamReader = Nothing
    Try
        fileStream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
        streamReader = New StreamReader(fileStream, encoding)
        Dim xmlString As String = streamReader.ReadToEnd()
        streamReader.Close()
        fileStream.Close()
        Return Deserialize(xmlString)
    Finally
        If fileStream IsNot Nothing Then
            fileStream.Dispose()
        End If
        If streamReader IsNot Nothing Then
            streamReader.Dispose()
        End If
    End Try
End Function

#End Region
End Class

' GENERATED CODE. DO NOT CHANGE MANUALLY
''' 	<summary>
'''All prisimatic elements are described by there point or vector of revolution and at least one point.
'''IPE_Cone
'''IPE_Sphere
'''IPE_HemiSphere
'''IPE_TruncatedCone
'''IPE_Bolt
'''IPE_ThreadedBolt
''' 	</summary>
''' 
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"), _
System.ComponentModel.DesignerCategoryAttribute("code"), _
System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.inspection-plusplus.org"), _
System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.inspection-plusplus.org", IsNullable:=False), _
System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Cone)), System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Sphere)), _
System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_HemiSphere)), System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_TruncatedCone)), _
System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_Bolt)), System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_ThreadedBolt))> _
Public MustInherit Class IPE_Prismatic
Inherits IPE_Geometric

''' <summary>
''' MeasuringAid has no Specified flag and is always written, as False when never set. A Nothing
''' StandardPartReference or MainAxis is left out.
''' </summary>
<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
Private mainAxisField As Vector3D

<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
Private measuringAidField As Boolean

<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
Private standardPartReferenceField As String

'''<remarks/>
Public Property MainAxis() As Vector3D
    Get
        Return Me.mainAxisField
    End Get
    Set
        Me.mainAxisField = Value
    End Set
End Property

'''<remarks/>
Public Property MeasuringAid() As Boolean
    Get
        Return Me.measuringAidField
    End Get
    Set
        Me.measuringAidField = Value
    End Set
End Property

'''<remarks/>
Public Property StandardPartReference() As String
    Get
        Return Me.standardPartReferenceField
    End Get
    Set
        Me.standardPartReferenceField = Value
    End Set
End Property

#Region "Serializer"

Private Shared ReadOnly Property Serializer() As XmlSerializer
    Get
        If sSerializer Is Nothing Then
            ' The class is MustInherit, so this serializer can only create the subtypes listed
            ' in the class's XmlInclude attributes. A document must name one of them in
            ' xsi:type on the root.
            sSerializer = New XmlSerializer(GetType(IPE_Prismatic))
        End If
        Return sSerializer
    End Get
End Property
Private Shared sSerializer As XmlSerializer

#End Region

#Region "Serialize/Deserialize"

''' <summary>
''' Serializes current EP_Single object into an XML document
''' </summary>
''' <returns>string XML value</returns>
Public Overridable Overloads Function Serialize(encoding As System.Text.Encoding) As String
    Dim sr As StreamReader = Nothing
    Dim ms = New MemoryStream()
    Try
        'xml writer settings
        Dim settings As XmlWriterSettings = New XmlWriterSettings()
        settings.Encoding = encoding
        Dim xwr As XmlWriter = XmlWriter.Create(ms, settings)
        ' Me is always a concrete subtype here, so the root is written as IPE_Prismatic with
        ' an xsi:type naming that subtype. A subtype missing from the XmlInclude list throws
        ' InvalidOperationException.
        Serializer.Serialize(xwr, Me)
        ms.Seek(0, SeekOrigin.[Begin])
        sr = New StreamReader(ms, encoding)
        Return sr.ReadToEnd()
    Finally

        If sr IsNot Nothing Then
            sr.Dispose()
        End If
        If ms IsNot Nothing Then
            ms.Dispose()
        End If
    End Try
End Function

Public Overridable Overloads Function Serialize() As String
    Return Serialize(System.Text.Encoding.UTF8)
End Function


''' <summary>
''' Deserializes workflow markup into an EP_Single object
''' </summary>
''' <param name="xml">string workflow markup to deserialize</param>
'''      <param name="obj">Output EP_Single object</param>
'''      <param name="exception">output Exception value if deserialize failed</param>
'''      <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
Public Shared Function Deserialize(xml As String, ByRef obj As IPE_Prismatic, ByRef exception As System.Exception) As Boolean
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

Public Shared Function Deserialize(xml As String, ByRef obj As IPE_Prismatic) As Boolean
    Dim exception As System.Exception = Nothing
    Return Deserialize(xml, obj, exception)
End Function

Public Shared Function Deserialize(xml As String) As IPE_Prismatic
    Dim stringReader As StringReader = Nothing
    Try
        stringReader = New StringReader(xml)
        ' Without an xsi:type, the serializer cannot create the abstract type and throws
        ' InvalidOperationException. The Boolean overloads report this as False.
        Return DirectCast(Serializer.Deserialize(XmlReader.Create(stringReader)), IPE_Prismatic)
    Finally
        If stringReader IsNot Nothing Then
            stringReader.Dispose()
        End If
    End Try
End Function

#End Region

#Region "Save/Load"

''' <summary>
''' Saves current EP_Single object into file
''' </summary>
'''      <param name="fileName">full path of outupt xml file</param>
'''      <param name="exception">output Exception value if failed</param>
'''      <returns>true if can save the object; otherwise, false</returns>
Public Overridable Overloads Function SaveToFile(fileName As String, encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
    exception = Nothing
    Try
        SaveToFile(fileName, encoding)
        Return True
    Catch ex As System.Exception
        exception = ex
        Return False
    End Try
End Function

Public Overridable Overloads Function SaveToFile(fileName As String, ByRef exception As System.Exception) As Boolean
    Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
End Function

Public Overridable Overloads Sub SaveToFile(fileName As String)
    SaveToFile(fileName, System.Text.Encoding.UTF8)
End Sub

Public Overridable Overloads Sub SaveToFile(fileName As String, encoding As System.Text.Encoding)
    Dim streamWriter As StreamWriter = Nothing
    Try
        ' This binds to this class's Serialize, so the file holds an IPE_Prismatic root
        ' carrying the subtype in xsi:type.
        Dim xmlString As String = Serialize(encoding)
        streamWriter = New StreamWriter(fileName, False, encoding)
        streamWriter.WriteLine(xmlString)
        streamWriter.Close()
    Finally
        If streamWriter IsNot Nothing Then
            streamWriter.Dispose()
        End If
    End Try
End Sub

''' <summary>
''' load current EP_Single object from file
''' </summary>
'''     <param name="fileName">full path of source xml file</param>
''' <param name="obj">EP_Single object</param>
'''     <param name="exception">output Exception value if failed</param>
'''     <returns>true if can load the object; otherwise, false</returns>
'''
Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding, ByRef obj As IPE_Prismatic, ByRef exception As System.Exception) As Boolean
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

Public Shared Function LoadFromFile(fileName As String, ByRef obj As IPE_Prismatic, ByRef exception As System.Exception) As Boolean
    Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
End Function

Public Shared Function LoadFromFile(fileName As String, ByRef obj As IPE_Prismatic) As Boolean
    Dim exception As System.Exception = Nothing
    Return LoadFromFile(fileName, obj, exception)
End Function

Public Shared Function LoadFromFile(fileName As String) As IPE_Prismatic
    Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
End Function

Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding) As IPE_Prismatic
    Dim fileStream As FileStream = Nothing
    Dim streamReader As StreamReader = Nothing
    Try
        fileStream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
        streamReader = New StreamReader(fileStream, encoding)
        Dim xmlString As String = streamReader.ReadToEnd()
        streamReader.Close()
        fileStream.Close()
        Return Deserialize(xmlString)
    Finally
        If fileStream IsNot Nothing Then
            fileStream.Dispose()
        End If
        If streamReader IsNot Nothing Then
            streamReader.Dispose()
        End If
    End Try
End Function

#End Region
End Class

' GENERATED CODE. DO NOT CHANGE MANUALLY
''' 	<summary>
'''The most simple element is the sphere.
'''IPE_HemiSphere
''' 	</summary>
''' 
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"), _
System.ComponentModel.DesignerCategoryAttribute("code"), _
System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.inspection-plusplus.org"), _
System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.inspection-plusplus.org", IsNullable:=False), _
System.Xml.Serialization.XmlIncludeAttribute(GetType(IPE_HemiSphere))> _
Public Class IPE_Sphere
Inherits IPE_Prismatic

''' <summary>
''' Diameter has no Specified flag, so it is always written, as 0 when never set.
''' </summary>
<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
Private diameterField As Double

'''<remarks/>
Public Property Diameter() As Double
    Get
        Return Me.diameterField
    End Get
    Set
        Me.diameterField = Value
    End Set
End Property

#Region "Serializer"

Private Shared ReadOnly Property Serializer() As XmlSerializer
    Get
        If sSerializer Is Nothing Then
            ' The XmlInclude for IPE_HemiSphere lets this serializer read an IPE_Sphere root
            ' with xsi:type IPE_HemiSphere. In that case Deserialize returns that subtype.
            sSerializer = New XmlSerializer(GetType(IPE_Sphere))
        End If
        Return sSerializer
    End Get
End Property
Private Shared sSerializer As XmlSerializer

#End Region

#Region "Serialize/Deserialize"

''' <summary>
''' Serializes current EP_Single object into an XML document
''' </summary>
''' <returns>string XML value</returns>
Public Overridable Overloads Function Serialize(encoding As System.Text.Encoding) As String
    Dim sr As StreamReader = Nothing
    Dim ms = New MemoryStream()
    Try
        'xml writer settings
        Dim settings As XmlWriterSettings = New XmlWriterSettings()
        settings.Encoding = encoding
        Dim xwr As XmlWriter = XmlWriter.Create(ms, settings)
        ' Called through an IPE_Prismatic or IPE_Geometric reference, the hidden base versions
        ' run instead, and the root element takes that base name.
        Serializer.Serialize(xwr, Me)
        ms.Seek(0, SeekOrigin.[Begin])
        sr = New StreamReader(ms, encoding)
        Return sr.ReadToEnd()
    Finally

        If sr IsNot Nothing Then
            sr.Dispose()
        End If
        If ms IsNot Nothing Then
            ms.Dispose()
        End If
    End Try
End Function

Public Overridable Overloads Function Serialize() As String
    Return Serialize(System.Text.Encoding.UTF8)
End Function


''' <summary>
''' Deserializes workflow markup into an EP_Single object
''' </summary>
''' <param name="xml">string workflow markup to deserialize</param>
'''      <param name="obj">Output EP_Single object</param>
'''      <param name="exception">output Exception value if deserialize failed</param>
'''      <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
Public Shared Function Deserialize(xml As String, ByRef obj As IPE_Sphere, ByRef exception As System.Exception) As Boolean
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

Public Shared Function Deserialize(xml As String, ByRef obj As IPE_Sphere) As Boolean
    Dim exception As System.Exception = Nothing
    Return Deserialize(xml, obj, exception)
End Function

Public Shared Function Deserialize(xml As String) As IPE_Sphere
    Dim stringReader As StringReader = Nothing
    Try
        stringReader = New StringReader(xml)
        ' A document written by the IPE_Prismatic or IPE_Geometric Serialize has a different
        ' root element name. It fails here even when it describes a sphere.
        Return DirectCast(Serializer.Deserialize(XmlReader.Create(stringReader)), IPE_Sphere)
    Finally
        If stringReader IsNot Nothing Then
            stringReader.Dispose()
        End If
    End Try
End Function

#End Region

#Region "Save/Load"

''' <summary>
''' Saves current EP_Single object into file
''' </summary>
'''      <param name="fileName">full path of outupt xml file</param>
'''      <param name="exception">output Exception value if failed</param>
'''      <returns>true if can save the object; otherwise, false</returns>
Public Overridable Overloads Function SaveToFile(fileName As String, encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
    exception = Nothing
    Try
        SaveToFile(fileName, encoding)
        Return True
    Catch ex As System.Exception
        exception = ex
        Return False
    End Try
End Function

Public Overridable Overloads Function SaveToFile(fileName As String, ByRef exception As System.Exception) As Boolean
    Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
End Function

Public Overridable Overloads Sub SaveToFile(fileName As String)
    SaveToFile(fileName, System.Text.Encoding.UTF8)
End Sub

Public Overridable Overloads Sub SaveToFile(fileName As String, encoding As System.Text.Encoding)
    Dim streamWriter As StreamWriter = Nothing
    Try
        Dim xmlString As String = Serialize(encoding)
        streamWriter = New StreamWriter(fileName, False, encoding)
        streamWriter.WriteLine(xmlString)
        streamWriter.Close()
    Finally
        If streamWriter IsNot Nothing Then
            streamWriter.Dispose()
        End If
    End Try
End Sub

''' <summary>
''' load current EP_Single object from file
''' </summary>
'''     <param name="fileName">full path of source xml file</param>
''' <param name="obj">EP_Single object</param>
'''     <param name="exception">output Exception value if failed</param>
'''     <returns>true if can load the object; otherwise, false</returns>
'''
Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding, ByRef obj As IPE_Sphere, ByRef exception As System.Exception) As Boolean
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

Public Shared Function LoadFromFile(fileName As String, ByRef obj As IPE_Sphere, ByRef exception As System.Exception) As Boolean
    Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
End Function

Public Shared Function LoadFromFile(fileName As String, ByRef obj As IPE_Sphere) As Boolean
    Dim exception As System.Exception = Nothing
    Return LoadFromFile(fileName, obj, exception)
End Function

Public Shared Function LoadFromFile(fileName As String) As IPE_Sphere
    Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
End Function

Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding) As IPE_Sphere
    Dim fileStream As FileStream = Nothing
    Dim streamReader As StreamReader = Nothing
    Try
        fileStream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
        streamReader = New StreamReader(fileStream, encoding)
        Dim xmlString As String = streamReader.ReadToEnd()
        streamReader.Close()
        fileStream.Close()
        Return Deserialize(xmlString)
    Finally
        If fileStream IsNot Nothing Then
            fileStream.Dispose()
        End If
        If streamReader IsNot Nothing Then
            streamReader.Dispose()
        End If
    End Try
End Function

#End Region
End Class
