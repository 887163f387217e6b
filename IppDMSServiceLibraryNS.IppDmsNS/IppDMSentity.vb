' Maps a base inspection entity type and a change-record type to XML with XmlSerializer, and moves
' them between objects, strings and files. Each class keeps one serializer in a Shared field,
' built on first use. Serialize writes through an XmlWriter into memory and decodes the bytes back
' into a string; SaveToFile writes that string to disk; LoadFromFile reads a file's text and
' passes it to Deserialize. The ByRef and exception-capturing overloads all call into the throwing
' ones, so the real work is in Serialize(encoding), Deserialize(xml), SaveToFile(fileName,
' encoding) and LoadFromFile(fileName, encoding). The options below require every variable to be
' declared but allow implicit narrowing conversions and late binding.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization


''' <summary>
''' Base class for every entity type in the list below. The XmlInclude entries let the one
''' serializer built for IppDMSentity recognise each listed subclass, so any of them can be written
''' and read back through this base type. A subclass instance is written under the IppDMSentity root
''' element with an xsi:type attribute naming its real type, and Deserialize returns it as that
''' subclass. A new subclass that is not added to this list makes XmlSerializer throw
''' InvalidOperationException when it is serialized as IppDMSentity.
''' </summary>
<Serializable> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org")> _
<System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)> _
<System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.ProductStructureContext)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.InspectionTask)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.InspectionProgram)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.InspectionSubProgram)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.ToleranceSource)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tolerance)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_UserDefined)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_Textual)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_Size)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_LinearSize)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_Distance)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_Diameter)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_Angle)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_AngularSize)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_Roughness)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_ProfileOfPoint)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_Position)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_PlaneWithReference)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_PlaneAngle)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_PlaneAngle_YZ)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_PlaneAngle_XZ)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_PlaneAngle_XY)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_Form)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_Straightness)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_ProfileOfSurface)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_ProfileOfLine)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_Pattern)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_Flatness)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_Cylindricity)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_Circularity)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_Discrete)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_Enumeration)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_Boolean)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_AxisWithReference)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_AxisPos)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_AxisPos_Z)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_AxisPos_Y)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_AxisPos_X)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_AxisDistance)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_AxisDist_Z)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_AxisDist_Y)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_AxisDist_X)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_AxisDist_B)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_AxisDist_A)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_AxisAngle)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_AxisAngle_Z)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_AxisAngle_Y)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Tol_AxisAngle_X)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.ReferenceSystem)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.InspectionPlan)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspection)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_Single)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_Scalar)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_Distance)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_Angle)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_Geometric)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_RoundedEdgeJoint)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_Prismatic)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_Sphere)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_HemiSphere)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_Cone)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_TruncatedCone)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_Bolt)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_ThreadedBolt)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_Point)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_SymmetricPoint)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_SurfacePoint)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_HighestPoint)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_CurvePoint)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_VertexPoint)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_EdgePoint)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_CutPoint)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_Plane)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_LimitedPlane)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_SectionPlane)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_Annulus)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_Line)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_LimitedLine)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_Hole)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_RoundHole)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_ThreadedHole)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_Slot)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_KeyHole)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_FlangedSlot)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_FlangedRoundHole)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_RegularPolygonalHole)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_RectangularHole)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_RoundedRectangularHole)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_OblongHole)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_Freeform)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_Face)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_Curve)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_Circle)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_Generic)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_Form)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Inspected_IPE_Group)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.PositionedPart)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.GeometricObject)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Part)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Part_Single)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Part_Assembly)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Feature)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.DatumTarget)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Datum)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Comment)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Picture)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.QC)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.QC_Single)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.QC_Group)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Generic_Attribute_Type)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Gen_Vector3D_Type)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Gen_Numerical_Type)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Gen_Function_Type)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Gen_Enumeration_Type)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Gen_Boolean_Type)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Generic_IPE_Type)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Generic_Attribute)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Vector3D_Attribute)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Textual_Attribute)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Numerical_Attribute)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Boolean_Attribute)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Calculation)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Calculation_NominalElement)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Calculation_ActualElementDetection)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_Single)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_Scalar)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_Distance)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_Angle)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_Geometric)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_RoundedEdgeJoint)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_Prismatic)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_Sphere)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_HemiSphere)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_Cone)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_TruncatedCone)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_Bolt)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_ThreadedBolt)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_Point)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_SymmetricPoint)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_SurfacePoint)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_HighestPoint)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_CurvePoint)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_VertexPoint)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_EdgePoint)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_CutPoint)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_Plane)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_LimitedPlane)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_SectionPlane)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_Annulus)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_Line)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_LimitedLine)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_Hole)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_RoundHole)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_ThreadedHole)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_Slot)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_KeyHole)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_FlangedSlot)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_FlangedRoundHole)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_RegularPolygonalHole)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_RectangularHole)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_RoundedRectangularHole)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_OblongHole)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_Freeform)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_Face)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_Curve)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_Circle)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_Generic)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_Form)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.IPE_Group)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.AnalysisTemplate_Element)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.AnalysisTemplate_Part)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.AnalysisTemplate)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.AlignmentStrategy)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Alignment_RPS)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Alignment_FSS)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Alignment_Bestfit)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IppDmsNS.Alignment_321))> _
Public Class IppDMSentity

    ''' <summary>
    ''' Backing field for SystemID. The property has no XML attribute, so it is written as a child
    ''' element named SystemID in the class namespace. EditorBrowsable only hides these fields from
    ''' the editor; XmlSerializer works through the public properties, not these private fields.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Private systemIDField As ID4Objects

    ''' <summary>
    ''' Extension items for this entity; when Nothing, no Extension elements are written.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Private extensionField() As Extension

    ''' <summary>
    ''' Change records for this entity, written in array order as one History element per entry.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Private historyField() As History

    ''' <summary>
    ''' DisplayID entries, written one DisplayID element per array slot.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Private displayIDField() As DisplayID

    ''' <summary>
    ''' ID4Referencing values, written as repeated Comment_ref elements.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Private comment_refField() As ID4Referencing

    ''' <summary>
    ''' Text for the name XML attribute; when it is Nothing, the attribute is left out of the
    ''' output.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Private nameField As String

    ''' <summary>
    ''' Plain get/set with no validation. XmlSerializer uses this setter while reading, so any check
    ''' added here also runs during Deserialize.
    ''' </summary>
    Public Property SystemID() As ID4Objects
        Get
            Return Me.systemIDField
        End Get
        Set
            Me.systemIDField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlElement("Extension") writes the array without a wrapper: each item becomes a sibling
    ''' Extension element directly under the entity. The getter returns the stored array itself, so
    ''' changing its slots through the returned reference changes this entity.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Extension")> _
    Public Property Extension() As Extension()
        Get
            Return Me.extensionField
        End Get
        Set
            Me.extensionField = value
        End Set
    End Property

    ''' <summary>
    ''' Uses the same unwrapped layout, so two entries produce two consecutive History elements in
    ''' their array order.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("History")> _
    Public Property History() As History()
        Get
            Return Me.historyField
        End Get
        Set
            Me.historyField = value
        End Set
    End Property

    ''' <summary>
    ''' DisplayID items are serialized the same way, one element per slot with no container element.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("DisplayID")> _
    Public Property DisplayID() As DisplayID()
        Get
            Return Me.displayIDField
        End Get
        Set
            Me.displayIDField = value
        End Set
    End Property

    ''' <summary>
    ''' The element name is given explicitly, so renaming the property leaves the XML unchanged. The
    ''' same holds for the other XmlElement names in this class.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Comment_ref")> _
    Public Property Comment_ref() As ID4Referencing()
        Get
            Return Me.comment_refField
        End Get
        Set
            Me.comment_refField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlAttribute maps this property to an attribute on the entity's own element instead of a
    ''' child element. The lowercase property name is the attribute name in the XML, so renaming the
    ''' property changes the file format.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property name() As String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property

#Region "Serialize/Deserialize"

    ''' <summary>
    ''' One cached serializer for IppDMSentity, shared by all instances and all calls in this class.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

    ''' <summary>
    ''' Builds the XmlSerializer the first time it is needed and returns the same object afterwards.
    ''' Every type in the XmlInclude list is part of this one serializer.
    ''' </summary>
    Private Shared ReadOnly Property Serializer As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(IppDMSentity))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Serializes current IppDMSentity object into an XML document.
    ''' </summary>
    ''' <param name="encoding">encoding of XML.</param>
    ''' <returns>string that contains XML document.</returns>
    Public Overridable Function Serialize(ByVal encoding As Encoding) As String
        ' Produces the XML text in two stages. The serializer writes encoded bytes into a
        ' MemoryStream, and those bytes are then decoded with the same encoding into the returned
        ' string. Because the encoding is placed in XmlWriterSettings, the XML declaration names
        ' it. For example, Serialize() passes UTF-8, so the text opens with a declaration saying
        ' utf-8, even though the result is a .NET string.
        Dim stReader As StreamReader = Nothing
        Dim stream As MemoryStream = Nothing

        Try
            stream = New MemoryStream
            ' These settings also decide whether a byte order mark goes into the stream.
            ' Encoding.UTF8 supplies one, and the StreamReader below detects and removes it, so it
            ' does not appear at the start of the returned string.
            Dim settings As New XmlWriterSettings With {.Encoding = encoding}
            Dim writer As XmlWriter = XmlWriter.Create(stream, settings)

            ' Passing Me means a subclass instance goes through the base serializer, which adds
            ' its xsi:type attribute.
            Serializer.Serialize(writer, Me)

            ' After writing, the stream position is at the end. Rewinding to 0 lets the reader see
            ' the whole document; without it, ReadToEnd would return an empty string.
            stream.Seek(0, SeekOrigin.Begin)

            stReader = New StreamReader(stream, encoding)

            ' The string is built inside the Try, so the Finally block disposes both objects only
            ' after the text has been read out.
            Return stReader.ReadToEnd
        Finally

            ' Disposing the StreamReader also closes the MemoryStream under it. The later stream
            ' Dispose then does nothing, but it still releases the stream when an exception
            ' occurred before the reader was created.
            If stReader IsNot Nothing Then
                stReader.Dispose()
            End If

            If stream IsNot Nothing Then
                stream.Dispose()
            End If

        End Try
    End Function

    ' <summary>
    ' Serializes current IppDMSentity object into an XML document.
    ' </summary>
    ' <returns>string that contains XML document.</returns>
    Public Overridable Function Serialize() As String
        ' Uses UTF-8 by default, which is why the declaration in this output names utf-8.
        Return Serialize(Encoding.UTF8)
    End Function

    ''' <summary> 
    ''' Deserializes IppDMSentity object from XML document.
    ''' </summary> 
    ''' <param name="xml">string that contains XML document.</param>
    ''' <param name="obj">IppDMSentity instance.</param>
    ''' <param name="exception">Deserialization exception.</param>
    ''' <returns>true if deserialization is success.</returns>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IppDMSentity, ByRef exception As Exception) As Boolean
        ' Both ByRef outputs are cleared before the attempt. On failure obj is Nothing and
        ' exception holds the cause; on success exception stays Nothing.
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary> 
    ''' Deserializes IppDMSentity object from XML document.
    ''' </summary> 
    ''' <param name="xml">string that contains XML document.</param>
    ''' <param name="obj">IppDMSentity instance.</param>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1045:DoNotPassTypesByReference")> _
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As IppDMSentity) As Boolean
        ' Drops the exception detail. Callers that need to know why parsing failed should use the
        ' three-argument overload.
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary> 
    ''' Deserializes IppDMSentity object from XML document.
    ''' </summary> 
    ''' <param name="xml">string that contains XML document.</param> 
    Public Shared Function Deserialize(ByVal xml As String) As IppDMSentity
        ' The text is read through a StringReader, so it is already decoded. Any encoding named in
        ' the document's XML declaration has no effect on how it is read.
        Dim stringReader As StringReader = Nothing

        Try
            stringReader = New StringReader(xml)
            ' The root element must be IppDMSentity in the class namespace. A document whose root
            ' is a subclass name is rejected with InvalidOperationException, because subclasses
            ' are expected under the base root with xsi:type.
            Return DirectCast(Serializer.Deserialize(XmlReader.Create(stringReader)), IppDMSentity)
        Finally
            ' Runs whether deserialization succeeded or threw.
            If stringReader IsNot Nothing Then
                stringReader.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Saves current IppDMSentity object into file.
    ''' </summary>
    ''' <param name="fileName">name of the file.</param>
    ''' <param name="encoding">Encoding of the file</param>
    ''' <param name="exception">saving exception.</param>
    ''' <returns>true if operation is success.</returns>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef exception As Exception) As Boolean
        ' Cleared first, so exception is Nothing whenever True is returned.
        exception = Nothing

        Try
            ' Any failure, whether in serialization or in opening or writing the file, is caught
            ' below and reported as False with the exception.
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Saves current IppDMSentity object into file.
    ''' </summary>
    ''' <param name="fileName">name of the file.</param>
    ''' <param name="exception">saving exception.</param>
    ''' <returns>true if operation is success.</returns>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1045:DoNotPassTypesByReference")> _
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        ' UTF-8 is the default encoding the file is written in.
        Return SaveToFile(fileName, Encoding.UTF8, exception)
    End Function

    ''' <summary>
    ''' Saves current IppDMSentity object into file.
    ''' </summary>
    ''' <param name="fileName">name of the file.</param>
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        ' Throwing form with UTF-8 as the default; errors come out as exceptions instead of a
        ' False result.
        SaveToFile(fileName, Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Saves current IppDMSentity object into file.
    ''' </summary>
    ''' <param name="fileName">name of the file.</param>
    ''' <param name="encoding">Encoding of the file.</param>
    Public Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As Encoding)
        ' Serializes first, then writes the string to the file, replacing any earlier contents.
        Dim streamWriter As StreamWriter = Nothing

        Try
            ' Serialization finishes before the file is opened. If it throws, no file is created
            ' and an existing file keeps its old contents.
            Dim xml As String = Serialize(encoding)
            ' The encoding argument sets both the XML declaration that Serialize writes and the
            ' bytes in the file, and this StreamWriter writes that encoding's byte order mark, if
            ' it has one, first.
            streamWriter = New StreamWriter(fileName, False, encoding) 'use the requested encoding for files
            ' WriteLine adds a line terminator after the document, so the file holds one newline
            ' more than Serialize returns.
            streamWriter.WriteLine(xml)
            ' Close flushes the buffered text to disk. The Dispose in Finally then does nothing on
            ' success, but it closes the file if WriteLine threw.
            streamWriter.Close()
        Finally
            If streamWriter IsNot Nothing Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub

    ''' <summary> 
    ''' Deserializes workflow from file.
    ''' </summary> 
    ''' <param name="fileName">name of the file.</param>
    ''' <param name="encoding">Encoding of the file.</param>
    ''' <param name="obj">IppDMSentity instance.</param>
    ''' <param name="exception">Deserialization exception.</param>
    ''' <returns>true if deserialization is success.</returns>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef obj As IppDMSentity, ByRef exception As Exception) As Boolean
        ' Follows the same contract as the string Deserialize: outputs are reset first, then any
        ' failure, including a missing file or bad XML, gives False with the exception set.
        exception = Nothing
        obj = Nothing

        Try
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary> 
    ''' Deserializes workflow from file.
    ''' </summary> 
    ''' <param name="fileName">name of the file.</param>
    ''' <param name="obj">IppDMSentity instance.</param>
    ''' <param name="exception">Deserialization exception.</param>
    ''' <returns>true if deserialization is success.</returns>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1045:DoNotPassTypesByReference")> _
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IppDMSentity, ByRef exception As Exception) As Boolean
        ' UTF-8 matches the encoding that SaveToFile uses by default.
        Return LoadFromFile(fileName, Encoding.UTF8, obj, exception)
    End Function

    ''' <summary> 
    ''' Deserializes workflow from file.
    ''' </summary> 
    ''' <param name="fileName">name of the file.</param>
    ''' <param name="obj">IppDMSentity instance.</param>
    ''' <returns>true if deserialization is success.</returns>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1045:DoNotPassTypesByReference")> _
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As IppDMSentity) As Boolean
        ' Drops the exception detail and keeps only the success flag.
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    ''' <summary> 
    ''' Deserializes workflow from file.
    ''' </summary> 
    ''' <param name="fileName">name of the file.</param>
    Public Shared Function LoadFromFile(ByVal fileName As String) As IppDMSentity
        ' UTF-8 is the default because SaveToFile writes UTF-8 by default.
        Return LoadFromFile(fileName, Encoding.UTF8)
    End Function

    ''' <summary> 
    ''' Deserializes workflow from file.
    ''' </summary> 
    ''' <param name="fileName">name of the file.</param>
    ''' <param name="encoding">Encoding of the file.</param>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding) As IppDMSentity
        ' Reads the whole file into a string and closes it before parsing. The file is therefore
        ' no longer held open while Deserialize runs, and a parse error never leaves it open.
        Dim fileStream As FileStream = Nothing
        Dim streamReader As StreamReader = Nothing

        Try
            ' FileMode.Open throws FileNotFoundException when the file is absent instead of
            ' creating it. FileAccess.Read lets read-only files load.
            fileStream = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
            ' This StreamReader overload still honours a byte order mark, so a file written by
            ' SaveToFile with a byte order mark decodes in its own encoding whatever is passed.
            streamReader = New StreamReader(fileStream, encoding)
            ' ReadToEnd decodes the entire file at once. The trailing newline that SaveToFile adds
            ' is whitespace after the root element, which the XML reader accepts.
            Dim xml As String = streamReader.ReadToEnd()
            ' Closing explicitly here releases the file before parsing. The Dispose calls in
            ' Finally still close it if ReadToEnd throws.
            streamReader.Close()
            fileStream.Close()

            ' Deserialize receives decoded text, so the encoding named inside the file is not
            ' consulted. Only the encoding argument, or a byte order mark, decides how the bytes
            ' are decoded.
            Return Deserialize(xml)
        Finally
            ' Disposing the FileStream and then the StreamReader that wraps it does no harm,
            ' because disposing an already closed stream does nothing.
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

''' <summary>
''' Change record holding Action, Author, Comment and DateTime as child elements named after the
''' properties. Arrays of it sit in IppDMSentity.History, and a single record can also be saved or
''' loaded alone with History as the root element, using the same helper methods as IppDMSentity.
''' </summary>
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inspection-plusplus.org")> _
<System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inspection-plusplus.org", IsNullable:=false)> _
Public Class History

    ''' <summary>
    ''' Free text; no values are checked, and Nothing leaves the element out of the XML.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Private actionField As String

    ''' <summary>
    ''' Free text, written as an Author element when it is not Nothing.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Private authorField As String

    ''' <summary>
    ''' Free text, written as a Comment element when it is not Nothing.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Private commentField As String

    ''' <summary>
    ''' Date is a value type, so this field always holds a value. A record whose time was never set
    ''' is written with the default Date.MinValue instead of leaving the element out.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Private dateTimeField As Date

    Public Property Action() As String
        Get
            Return Me.actionField
        End Get
        Set
            Me.actionField = value
        End Set
    End Property

    Public Property Author() As String
        Get
            Return Me.authorField
        End Get
        Set
            Me.authorField = value
        End Set
    End Property

    Public Property Comment() As String
        Get
            Return Me.commentField
        End Get
        Set
            Me.commentField = value
        End Set
    End Property

    ''' <summary>
    ''' Written as xs:dateTime text. The Kind of the assigned Date decides whether a time-zone
    ''' offset, a Z, or no zone appears in the XML.
    ''' </summary>
    Public Property DateTime() As Date
        Get
            Return Me.dateTimeField
        End Get
        Set
            Me.dateTimeField = value
        End Set
    End Property

#Region "Serialize/Deserialize"

    ''' <summary>
    ''' A separate cache from IppDMSentity's, because this serializer uses History as its root type.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

    ''' <summary>
    ''' Created once on first use, then reused by every Serialize and Deserialize call for History.
    ''' </summary>
    Private Shared ReadOnly Property Serializer As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(History))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Serializes current History object into an XML document.
    ''' </summary>
    ''' <param name="encoding">encoding of XML.</param>
    ''' <returns>string that contains XML document.</returns>
    Public Overridable Function Serialize(ByVal encoding As Encoding) As String
        ' Same two-stage process as in IppDMSentity: the bytes are written to memory with the
        ' given encoding and then decoded back with that encoding. A standalone record is written
        ' with History as the root element.
        Dim stReader As StreamReader = Nothing
        Dim stream As MemoryStream = Nothing

        Try
            stream = New MemoryStream
            ' The encoding here sets the XML declaration and any byte order mark, which the
            ' StreamReader below removes.
            Dim settings As New XmlWriterSettings With {.Encoding = encoding}
            Dim writer As XmlWriter = XmlWriter.Create(stream, settings)

            Serializer.Serialize(writer, Me)

            ' Rewinding is required; without it, the reader starts at the end and returns an empty
            ' string.
            stream.Seek(0, SeekOrigin.Begin)

            stReader = New StreamReader(stream, encoding)

            Return stReader.ReadToEnd
        Finally

            ' The reader closes the MemoryStream with it. The stream Dispose below covers the case
            ' where the reader was never created.
            If stReader IsNot Nothing Then
                stReader.Dispose()
            End If

            If stream IsNot Nothing Then
                stream.Dispose()
            End If

        End Try
    End Function

    ' <summary>
    ' Serializes current History object into an XML document.
    ' </summary>
    ' <returns>string that contains XML document.</returns>
    Public Overridable Function Serialize() As String
        ' UTF-8 default, so the declaration names utf-8.
        Return Serialize(Encoding.UTF8)
    End Function

    ''' <summary> 
    ''' Deserializes History object from XML document.
    ''' </summary> 
    ''' <param name="xml">string that contains XML document.</param>
    ''' <param name="obj">History instance.</param>
    ''' <param name="exception">Deserialization exception.</param>
    ''' <returns>true if deserialization is success.</returns>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As History, ByRef exception As Exception) As Boolean
        ' Both outputs are reset so that a failure leaves obj as Nothing and exception set.
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary> 
    ''' Deserializes History object from XML document.
    ''' </summary> 
    ''' <param name="xml">string that contains XML document.</param>
    ''' <param name="obj">History instance.</param>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1045:DoNotPassTypesByReference")> _
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As History) As Boolean
        ' Discards the exception detail and keeps only the success flag.
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary> 
    ''' Deserializes History object from XML document.
    ''' </summary> 
    ''' <param name="xml">string that contains XML document.</param> 
    Public Shared Function Deserialize(ByVal xml As String) As History
        ' The string is already decoded text, so its XML declaration's encoding is not used while
        ' reading.
        Dim stringReader As StringReader = Nothing

        Try
            stringReader = New StringReader(xml)
            ' The document's root must be a History element in the class namespace; any other root
            ' throws InvalidOperationException.
            Return DirectCast(Serializer.Deserialize(XmlReader.Create(stringReader)), History)
        Finally
            If stringReader IsNot Nothing Then
                stringReader.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Saves current History object into file.
    ''' </summary>
    ''' <param name="fileName">name of the file.</param>
    ''' <param name="encoding">Encoding of the file</param>
    ''' <param name="exception">saving exception.</param>
    ''' <returns>true if operation is success.</returns>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef exception As Exception) As Boolean
        ' Cleared so that a True result always comes with exception set to Nothing.
        exception = Nothing

        Try
            ' Failures in serialization or file access are caught below and reported as False.
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Saves current History object into file.
    ''' </summary>
    ''' <param name="fileName">name of the file.</param>
    ''' <param name="exception">saving exception.</param>
    ''' <returns>true if operation is success.</returns>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1045:DoNotPassTypesByReference")> _
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        ' Passes UTF-8 as the default encoding, matching LoadFromFile's default.
        Return SaveToFile(fileName, Encoding.UTF8, exception)
    End Function

    ''' <summary>
    ''' Saves current History object into file.
    ''' </summary>
    ''' <param name="fileName">name of the file.</param>
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        ' Throwing variant with UTF-8; errors propagate to the caller.
        SaveToFile(fileName, Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Saves current History object into file.
    ''' </summary>
    ''' <param name="fileName">name of the file.</param>
    ''' <param name="encoding">Encoding of the file.</param>
    Public Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As Encoding)
        Dim streamWriter As StreamWriter = Nothing

        Try
            ' Serializing before opening the file means a serialization error leaves any existing
            ' file unchanged.
            Dim xml As String = Serialize(encoding)
            ' The encoding argument sets both the XML declaration and the file bytes, with that
            ' encoding's byte order mark if it has one.
            streamWriter = New StreamWriter(fileName, False, encoding) 'use the requested encoding for files
            ' WriteLine adds one line terminator after the XML.
            streamWriter.WriteLine(xml)
            ' Flushes and closes on success; the Dispose in Finally closes the file if writing
            ' threw.
            streamWriter.Close()
        Finally
            If streamWriter IsNot Nothing Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub

    ''' <summary> 
    ''' Deserializes workflow from file.
    ''' </summary> 
    ''' <param name="fileName">name of the file.</param>
    ''' <param name="encoding">Encoding of the file.</param>
    ''' <param name="obj">History instance.</param>
    ''' <param name="exception">Deserialization exception.</param>
    ''' <returns>true if deserialization is success.</returns>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef obj As History, ByRef exception As Exception) As Boolean
        ' Outputs are reset first, so a missing file or bad content yields False, obj as Nothing,
        ' and the exception.
        exception = Nothing
        obj = Nothing

        Try
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary> 
    ''' Deserializes workflow from file.
    ''' </summary> 
    ''' <param name="fileName">name of the file.</param>
    ''' <param name="obj">History instance.</param>
    ''' <param name="exception">Deserialization exception.</param>
    ''' <returns>true if deserialization is success.</returns>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1045:DoNotPassTypesByReference")> _
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As History, ByRef exception As Exception) As Boolean
        ' UTF-8 default, matching what SaveToFile writes by default.
        Return LoadFromFile(fileName, Encoding.UTF8, obj, exception)
    End Function

    ''' <summary> 
    ''' Deserializes workflow from file.
    ''' </summary> 
    ''' <param name="fileName">name of the file.</param>
    ''' <param name="obj">History instance.</param>
    ''' <returns>true if deserialization is success.</returns>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1045:DoNotPassTypesByReference")> _
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As History) As Boolean
        ' Discards the exception and returns only whether loading worked.
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    ''' <summary> 
    ''' Deserializes workflow from file.
    ''' </summary> 
    ''' <param name="fileName">name of the file.</param>
    Public Shared Function LoadFromFile(ByVal fileName As String) As History
        ' Throwing form with UTF-8 as the default encoding.
        Return LoadFromFile(fileName, Encoding.UTF8)
    End Function

    ''' <summary> 
    ''' Deserializes workflow from file.
    ''' </summary> 
    ''' <param name="fileName">name of the file.</param>
    ''' <param name="encoding">Encoding of the file.</param>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding) As History
        ' Reads the file fully into a string, closes it, then parses that string with Deserialize.
        Dim fileStream As FileStream = Nothing
        Dim streamReader As StreamReader = Nothing

        Try
            ' Throws FileNotFoundException for a missing file; read-only access is enough.
            fileStream = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
            ' A byte order mark in the file overrides the encoding argument when decoding.
            streamReader = New StreamReader(fileStream, encoding)
            Dim xml As String = streamReader.ReadToEnd()
            streamReader.Close()
            ' The file is released here, before parsing starts.
            fileStream.Close()

            ' Parsing uses the decoded text, so the encoding declared inside the file is not
            ' consulted.
            Return Deserialize(xml)
        Finally
            ' Disposing the already closed stream and reader does nothing on success, but releases
            ' the file if reading threw.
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
