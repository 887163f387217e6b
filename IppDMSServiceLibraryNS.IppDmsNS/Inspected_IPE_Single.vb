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

    ''' <summary>
    ''' Protected because the class is MustInherit; reading builds the subclass named by xsi:type.
    ''' </summary>
    Protected Sub New()
        ' Runs Inspected_IPE's parameterless constructor before anything else here.
        ' Inspected_IPE_Scalar's constructor and the implicit public constructors of
        ' Inspected_IPE_Generic and Inspected_IPE_Form all reach Inspected_IPE through this call.
        ' XmlSerializer needs those public parameterless constructors to create instances when
        ' reading. In Visual Basic the base constructor finishes before a derived class's field
        ' initializers run.
        MyBase.New
    End Sub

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

    ''' <summary>
    ''' Protected because the class is MustInherit; reading builds the subclass named by xsi:type.
    ''' </summary>
    Protected Sub New()
        ' Passes construction on to Inspected_IPE_Single, and from there to Inspected_IPE.
        ' Inspected_IPE_Distance declares no constructor, so the compiler gives it a public
        ' parameterless one that calls this. That is the constructor XmlSerializer uses when a
        ' root or xsi:type names Inspected_IPE_Distance.
        MyBase.New
    End Sub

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

    ''' <summary>
    ''' Protected because the class is MustInherit; reading builds the subclass named by xsi:type.
    ''' </summary>
    Protected Sub New()
        ' Passes construction on to Inspected_IPE_Geometric's parameterless constructor.
        ' Inspected_IPE_Sphere and Inspected_IPE_Cone reach it through their implicit public
        ' constructors. Inspected_IPE_HemiSphere and Inspected_IPE_TruncatedCone reach it one
        ' level further down, through Sphere and Cone. Each step in the chain finishes its base
        ' part before its own field initializers run.
        MyBase.New
    End Sub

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

End Class
