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

    ''' <summary>
    ''' Backing field for MainAxis; because it is declared here, each hole class in this file
    ''' carries it by inheritance, IPE_ThreadedHole through IPE_RoundHole.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private mainAxisField As Vector3D

    ''' <summary>
    ''' Written as a MainAxis element after the members inherited from IPE_Geometric and its bases,
    ''' and before the members a subclass declares, such as Diameter in IPE_RoundHole.
    ''' </summary>
    Public Property MainAxis() As Vector3D
        Get
            ' Returns whatever was last assigned or read from XML; after construction it holds the
            ' default value of Vector3D.
            Return Me.mainAxisField
        End Get
        Set
            ' Stored without any check, so the axis is written back exactly as it was given.
            Me.mainAxisField = value
        End Set
    End Property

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

    ''' <summary>
    ''' A Double starts at 0.0 and has no Specified member, so a round hole whose Diameter was never
    ''' set is still written with a Diameter element holding 0.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private diameterField As Double

    ''' <summary>
    ''' XmlSerializer writes the number culture-invariantly, so 6.5 is written as 6.5 even where the
    ''' local decimal mark is a comma; IPE_ThreadedHole inherits this property and adds none of its
    ''' own.
    ''' </summary>
    Public Property Diameter() As Double
        Get
            ' When the Diameter element is missing on read, the value stays 0.0, the same as an
            ' explicit zero, so the two cases cannot be told apart here; non-numeric text makes
            ' deserialization throw instead.
            Return Me.diameterField
        End Get
        Set
            ' No range check: negative values, zero, NaN and infinity are all stored, and the last
            ' two are written as NaN and INF.
            Me.diameterField = value
        End Set
    End Property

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

End Class
