Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization

' Calculations: how an element is built from other elements (Operation on Operand()).

''' <summary>
''' An operation (for example IPP_SYMMETRY) applied to operands.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Calculation_NominalElement)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Calculation_ActualElementDetection))>  _
Public Class Calculation
    Inherits IppDMSentity

    ''' <summary>
    ''' Private and hidden from editors; XmlSerializer ignores private fields, so this array reaches
    ''' XML only through the Operand property.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private operandField() As Operand

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private operationField As String

    ''' <summary>
    ''' XmlElement on an array flattens it: each item is written as its own Operand element directly
    ''' inside the calculation, in array order, with no wrapper element, and Nothing writes none.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Operand")>  _
    Public Property Operand() As Operand()
        Get
            ' Returns the stored array itself, so changing an item through the result changes this
            ' calculation.
            Return Me.operandField
        End Get
        Set
            Me.operandField = value
        End Set
    End Property

    ''' <summary>
    ''' Calculation_NominalElement and Calculation_ActualElementDetection add no members, so both
    ''' carry exactly this Operation and Operand pair; a Nothing value writes no Operation element.
    ''' </summary>
    Public Property Operation() As String
        Get
            Return Me.operationField
        End Get
        Set
            ' Stored without checking against any list of operation names, so any text is kept and
            ' written.
            Me.operationField = value
        End Set
    End Property

End Class

''' <summary>
''' Calculation of a nominal element from other elements.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Calculation_NominalElement
    Inherits Calculation

End Class

''' <summary>
''' Calculation that detects an actual element.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Calculation_ActualElementDetection
    Inherits Calculation

End Class

''' <summary>
''' One operand of a calculation: references to geometric elements by uuid.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)>  _
Public Class Operand

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private iPE_Geometric_refField() As ID4Referencing

    ''' <summary>
    ''' Flattened like Operand: each reference becomes its own IPE_Geometric_ref element inside the
    ''' Operand element, in array order.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("IPE_Geometric_ref")>  _
    Public Property IPE_Geometric_ref() As ID4Referencing()
        Get
            Return Me.iPE_Geometric_refField
        End Get
        Set
            ' Keeps the caller's array reference, so later changes the caller makes to that array
            ' show up here.
            Me.iPE_Geometric_refField = value
        End Set
    End Property

End Class
