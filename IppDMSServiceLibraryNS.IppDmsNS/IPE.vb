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

    ''' <summary>
    ''' Private and hidden from editors; XmlSerializer reaches it only through Description, and a
    ''' Nothing value writes no Description element.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private descriptionField As String

    ''' <summary>
    ''' Backing array for Function; it starts as Nothing, which writes no Function elements.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private functionField() As String

    ''' <summary>
    ''' Protected because the class is MustInherit; reading builds the subclass named by xsi:type.
    ''' </summary>
    Protected Sub New()
        ' Chains to the IppDMSentity constructor, so base members are set up before any IPE
        ' member; this class sets no field itself.
        MyBase.New
    End Sub

    ''' <summary>
    ''' Every subclass inherits this property, and the serializer writes IPE's elements before those
    ''' declared in subclasses.
    ''' </summary>
    Public Property Description() As String
        Get
            Return Me.descriptionField
        End Get
        Set
            ' Stored as given; an empty string is still written as an empty Description element,
            ' unlike Nothing, which omits it.
            Me.descriptionField = value
        End Set
    End Property

    ''' <summary>
    ''' Bracketed because Function is a Visual Basic keyword. XmlElement names the XML element
    ''' Function and flattens the array, so the strings {"A", "B"} become two Function elements in
    ''' that order.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Function")>  _
    Public Property [Function]() As String()
        Get
            ' Returns the stored array, not a copy, so edits to its items change this element.
            Return Me.functionField
        End Get
        Set
            Me.functionField = value
        End Set
    End Property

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

    ''' <summary>
    ''' Boolean with no matching Specified member, so it is always written, as false when never set,
    ''' and a missing element reads back as false.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private calculatedElementField As Boolean

    ''' <summary>
    ''' Array of calculations held apart from calculatedElementField; neither setter reads or
    ''' changes the other.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private calculation_NominalElementField() As Calculation_NominalElement

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private use_LeftField As Boolean

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private use_RightField As Boolean

    ''' <summary>
    ''' Protected because the class is MustInherit; reading builds the subclass named by xsi:type.
    ''' </summary>
    Protected Sub New()
        ' Chains to IPE's constructor, which chains to IppDMSentity's, so every base level is
        ' initialized before the concrete subclass's constructor body runs.
        MyBase.New
    End Sub

    ''' <summary>
    ''' No check ties this flag to Calculation_NominalElement: a true flag with no calculations, or
    ''' calculations with a false flag, are both stored and written as given.
    ''' </summary>
    Public Property CalculatedElement() As Boolean
        Get
            Return Me.calculatedElementField
        End Get
        Set
            Me.calculatedElementField = value
        End Set
    End Property

    ''' <summary>
    ''' The property shares its name with its element type; XmlElement flattens the array, so each
    ''' calculation is a Calculation_NominalElement element directly inside this element, and that
    ''' name makes reading build Calculation_NominalElement rather than the Calculation base.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Calculation_NominalElement")>  _
    Public Property Calculation_NominalElement() As Calculation_NominalElement()
        Get
            ' Returns the stored array, so callers share it with this element.
            Return Me.calculation_NominalElementField
        End Get
        Set
            ' Assigning Nothing clears all calculations; on the next write no
            ' Calculation_NominalElement element appears.
            Me.calculation_NominalElementField = value
        End Set
    End Property

    ''' <summary>
    ''' Like CalculatedElement, always written and false by default; it is independent of Use_Right,
    ''' so both may be true at once.
    ''' </summary>
    Public Property Use_Left() As Boolean
        Get
            Return Me.use_LeftField
        End Get
        Set
            Me.use_LeftField = value
        End Set
    End Property

    ''' <summary>
    ''' Set separately from Use_Left; no setter reads the other flag, so all four combinations of
    ''' the two are kept.
    ''' </summary>
    Public Property Use_Right() As Boolean
        Get
            Return Me.use_RightField
        End Get
        Set
            Me.use_RightField = value
        End Set
    End Property

End Class
