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

    ''' <summary>
    ''' A field of its own, separate from IPE_Hole's MainAxis despite the same name and type;
    ''' IPE_LimitedLine inherits it and declares nothing more.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private mainAxisField As Vector3D

    ''' <summary>
    ''' Written as a MainAxis element after the inherited IPE_Geometric members, whether the
    ''' instance is an IPE_Line or an IPE_LimitedLine.
    ''' </summary>
    Public Property MainAxis() As Vector3D
        Get
            Return Me.mainAxisField
        End Get
        Set
            ' Stored as given without any check, and written back unchanged.
            Me.mainAxisField = value
        End Set
    End Property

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

End Class
