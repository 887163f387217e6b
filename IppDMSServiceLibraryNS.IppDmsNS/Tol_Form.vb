Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization

' Form tolerances. Tol_Circularity (IppDms.VB.vb) also derives from Tol_Form.

''' <summary>
''' Abstract base of the form tolerances: one scalar criterion (ToleranceValue, MinMax).
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_Straightness)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_ProfileOfSurface)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_ProfileOfLine)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_Pattern)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_Flatness)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_Cylindricity)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Tol_Circularity))>  _
Public MustInherit Class Tol_Form
    Inherits Tolerance

    ''' <summary>
    ''' Private, so XmlSerializer does not write this field; the Criterion property below is what
    ''' appears in the XML. It starts as Nothing, so a new form tolerance has no criterion until one
    ''' is assigned.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private criterionField As ScalarToleranceCriterion

    ''' <summary>
    ''' Protected because the class is MustInherit; reading builds the subclass named by xsi:type.
    ''' </summary>
    Protected Sub New()
        ' The subclasses in this file declare no constructor, so each gets an implicit public
        ' parameterless one that calls this. XmlSerializer needs that public constructor on the
        ' concrete type it creates, and it cannot create Tol_Form itself because the class is
        ' MustInherit.
        MyBase.New
    End Sub

    ''' <summary>
    ''' This is the only member Tol_Form adds to Tolerance. The subclasses in this file declare
    ''' none, so in XML a flatness, straightness or other form tolerance differs only by its element
    ''' or xsi:type name. The XmlInclude attributes on the class let a serializer built for Tol_Form
    ''' read and write the seven listed subtypes. A new subclass left off that list makes such a
    ''' serializer throw InvalidOperationException when it meets that subclass.
    ''' </summary>
    Public Property Criterion() As ScalarToleranceCriterion
        Get
            ' Returns the stored reference itself, so a caller that changes the returned criterion
            ' also changes this tolerance.
            Return Me.criterionField
        End Get
        Set
            ' No check is made. Assigning Nothing clears the criterion, and XmlSerializer then
            ' leaves the Criterion element out when writing. The assigned object is shared with
            ' the caller, not copied.
            Me.criterionField = value
        End Set
    End Property

End Class

''' <summary>
''' Straightness form tolerance.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Tol_Straightness
    Inherits Tol_Form

End Class

''' <summary>
''' ProfileOfSurface form tolerance.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Tol_ProfileOfSurface
    Inherits Tol_Form

End Class

''' <summary>
''' ProfileOfLine form tolerance.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Tol_ProfileOfLine
    Inherits Tol_Form

End Class

''' <summary>
''' Pattern form tolerance.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Tol_Pattern
    Inherits Tol_Form

End Class

''' <summary>
''' Flatness form tolerance.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Tol_Flatness
    Inherits Tol_Form

End Class

''' <summary>
''' Cylindricity form tolerance.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Tol_Cylindricity
    Inherits Tol_Form

End Class
