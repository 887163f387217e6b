Imports Common.PCDWrapper
Imports System.IO
Imports System.Windows
Imports System.Xml.Serialization
Imports Common.CommonEnumerations
Imports Common.SerializableCommentClasses
Imports System.Windows.Data
Imports System.Collections.ObjectModel
Imports Common.ProcessThePPCommands
Imports Common.Math
Imports Common.Math.WAI
Imports System.Text.RegularExpressions
Imports Common.Resources
Imports Common.ProcessIPDFile
Imports System.Reflection

Namespace ProcessINSFile
''' <summary>
''' The Vanguard Contour Point
''' </summary>
''' <remarks></remarks>
<Serializable()>
Public Class VWContourPoint
    Inherits ClsVWFeatureBase
    Implements IVWFeature

    ''' <summary>
    ''' Vanguard Point feature created on INS file
    ''' </summary>
    ''' <remarks></remarks>
    Private i_OPR As CSV_OPR

    ''' <summary>
    ''' The CreationGUID for contour point
    ''' </summary>
    ''' <remarks></remarks>
    Public Const sCreationGUID As String = "e4c57f1d-2b9f-4660-a077-d02d34ad9026"


    ''' <summary>
    ''' The CreationGUID for contour point created on PP
    ''' </summary>
    ''' <remarks></remarks>
    Public Const sCreationGUID_PP As String = "edcb9712-8c8f-493a-9b03-81992d670934"

    Public Const sCreationGUID_EEP As String = "81ded070-f18e-4f2c-bdca-6102cff35665"
    ''' <summary>
    ''' seperator in output strings
    ''' </summary>
    ''' <remarks></remarks>
    Private Const sSeperator As String = ": "
    ''' <summary>
    ''' Coord Format
    ''' </summary>
    ''' <remarks></remarks>
    Private Const sCoordFormat As String = "F3"
    ''' <summary>
    ''' Vect Format
    ''' </summary>
    ''' <remarks></remarks>
    Private Const sVectFormat As String = "F6"

    ''' <summary>
    ''' Held per instance. The setters of ID, CreationGUID, Distance, Layer and the RP1 snap
    ''' flags each append one "name = value" line per call, and so does the safe-move read. Only
    ''' New(sTKFeatureType, OPR) clears the list, so every later set of these properties on this
    ''' instance adds to the same list.
    ''' </summary>
    Private _PropertiesStringList As New List(Of String)

    ''' <summary>
    ''' Hod die VW Commands in einer Sprache die (VB, PCDLrn, Excel, ...) verstehen kann
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property WrappedCmd As ClsCommandWrapper

    ''' <summary>
    ''' Holds all the points
    ''' </summary>
    Private Property InternalPoints As ObservableCollection(Of ClsVWFeature)
    ''' <summary>
    ''' The Observable Collection as View
    ''' </summary>
    ''' <returns></returns>
    Public Property InternalPointsView As ListCollectionView


    Public Property PCDCmd As PCDLRN.Command

    Protected _ID As String
    <XmlAttribute()>
    Public Property ID As String Implements IVWFeature.ID
        Set(value As String)
            _ID = value
            ' Every set, including a repeat with the same value, appends another line to the
            ' properties list.
            _PropertiesStringList.Add("ID = " + value)
        End Set
        Get
            Return _ID
        End Get
    End Property


    Public Property IndexInPP As Integer Implements IVWFeature.IndexInPP
    ''' <summary>
    ''' Alle Geometrie Punkte die intern zu einem Vanguard Feature gehören
    ''' in der Reihenfolge wie sie ausgeführt werden müssen in
    ''' Pre_Probing_PT1, Pre_Probing_PT2, Form_PT1, Form_PT2
    ''' Pre_Probing_PT1, Pre_Probing_PT2, Form_PT1, Mid_PT, Tng_Pt
    ''' </summary>
    <XmlAttribute()>
    Public Property ExecutionOrder As List(Of ClsVWFeature) = New List(Of ClsVWFeature)

    Protected _CreationGUID As String
    ''' <summary>
    ''' The Vanguard Setname, zB. FOO_BA_001, ...
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlElement(ElementName:="MyCreationGUID")>
    Public Property CreationGUID As String
        Set(value As String)
            _CreationGUID = value
            _PropertiesStringList.Add("CreationGUID = " + value)
        End Set
        Get
            Return _CreationGUID
        End Get
    End Property

    ''' <summary>
    ''' UID is left out of the XML, so after deserialization it is the new ClsUID from the
    ''' initializer.
    ''' </summary>
    <XmlIgnore>
    Public Property UID As New Common.PCDWrapper.ClsUID

    ''' <summary>
    ''' Vanguard Punktopration
    ''' </summary>
    Public Property OPR As CSV_OPR

    Public Property RMeas() As New oRMEAS Implements IVWFeature.RMeas

    Protected _Distance As String
    Public Property Distance As String
        Set(value As String)
            _Distance = value
            _PropertiesStringList.Add("Distance = " + value)
        End Set
        Get
            Return _Distance
        End Get
    End Property
    Private _Layer As String
    Public Property Layer As String Implements IVWFeature.Layer
        Set(value As String)
            _Layer = value
            _PropertiesStringList.Add("Layer = " + value)
        End Set
        Get
            Return _Layer
        End Get
    End Property

    Public Property PPP1 As ClsVWFeature
    Public Property PPP2 As ClsVWFeature
    Public Property DP1 As ClsVWFeature
    Public Property DP2 As ClsVWFeature
    Public Property DP3 As ClsVWFeature
    Public Property DP4 As ClsVWFeature
    Public Property DP5 As ClsVWFeature
    Public Property SafeMovePnt As New oXYZ

    ''' <summary>
    ''' XmlSerializer ignores &lt;NonSerialized&gt;; it applies only to runtime serialization of
    ''' this field.
    ''' </summary>
    <NonSerialized>
    Private _SliceCADPlane As New WAI.Plane
    Public Property SliceCADPlane As Plane
        Set(value As Plane)
            _SliceCADPlane = value
        End Set
        Get
            Return _SliceCADPlane
        End Get
    End Property
    <NonSerialized>
    Private _R1RunoutPoint As oRunoutPoint
    Public Property R1RunoutPoint As oRunoutPoint
        Set(value As oRunoutPoint)
            _R1RunoutPoint = value
        End Set
        Get
            Return _R1RunoutPoint
        End Get
    End Property
    <NonSerialized>
    Private _R2RunoutPoint As oRunoutPoint
    Public Property R2RunoutPoint As oRunoutPoint
        Set(value As oRunoutPoint)
            _R2RunoutPoint = value
        End Set
        Get
            Return _R2RunoutPoint
        End Get
    End Property
    <NonSerialized>
    Private _R1Valid As Boolean
    Public Property R1Valid As Boolean
        Set(value As Boolean)
            _R1Valid = value
        End Set
        Get
            Return _R1Valid
        End Get
    End Property
    <NonSerialized>
    Private _R2Valid As Boolean
    Public Property R2Valid As Boolean
        Set(value As Boolean)
            _R2Valid = value
        End Set
        Get
            Return _R2Valid
        End Get
    End Property

    Private _SliceCADPlaneID As String = String.Empty
    Public Property SliceCADPlaneID As String
        Set(value As String)
            _SliceCADPlaneID = value
            ' Reaches only the points that exist at this moment. A point assigned later keeps its
            ' own SliceCADPlaneID until this property is set again.
            If PPP1 IsNot Nothing Then
                PPP1.SliceCADPlaneID = _SliceCADPlaneID
            End If
            If PPP2 IsNot Nothing Then
                PPP2.SliceCADPlaneID = _SliceCADPlaneID
            End If
            If DP1 IsNot Nothing Then
                DP1.SliceCADPlaneID = _SliceCADPlaneID
            End If
            If DP2 IsNot Nothing Then
                DP2.SliceCADPlaneID = _SliceCADPlaneID
            End If
            If DP3 IsNot Nothing Then
                DP3.SliceCADPlaneID = _SliceCADPlaneID
            End If
            If DP4 IsNot Nothing Then
                DP4.SliceCADPlaneID = _SliceCADPlaneID
            End If
            If DP5 IsNot Nothing Then
                DP5.SliceCADPlaneID = _SliceCADPlaneID
            End If
        End Set
        Get
            Return _SliceCADPlaneID
        End Get
    End Property


    Public Property SliceCADPlaneCSVFeature As ClsCSVFeature

    Protected _IsSymmetrical As Boolean
    Public Property IsSymmetrical As Boolean Implements IVWFeature.IsSymmetrical
        Set(value As Boolean)
            _IsSymmetrical = value
            ' Assigning Layer also appends a "Layer = ..." line to the properties list on
            ' every call.
            If value = True Then
                'siehe IPS_DefaultParams.vb - Attribute RP_LayerContour
                Layer = "33"
            Else
                'siehe IPS_DefaultParams.vb - Attribute RP_LayerContour
                Layer = "32"
            End If
            If PPP1 IsNot Nothing Then
                PPP1.Symmetrical = value
                If value Then
                    PPP1.Layer = "1"
                Else
                    PPP1.Layer = "0"
                End If
            End If

            If PPP2 IsNot Nothing Then
                PPP2.Symmetrical = value
                If value Then
                    PPP2.Layer = "1"
                Else
                    PPP2.Layer = "0"
                End If
            End If

            ' The DP layers copy Layer, which the lines above have just set, so this order must
            ' stay. Symmetrical DPs get "33" and others "32", while PPP1 and PPP2 get "1" or "0".
            If DP1 IsNot Nothing Then
                DP1.Symmetrical = value
                DP1.Layer = Layer
            End If
            If DP2 IsNot Nothing Then
                DP2.Symmetrical = value
                DP2.Layer = Layer
            End If
            If DP3 IsNot Nothing Then
                DP3.Symmetrical = value
                DP3.Layer = Layer
            End If
            If DP4 IsNot Nothing Then
                DP4.Symmetrical = value
                DP4.Layer = Layer
            End If
            If DP5 IsNot Nothing Then
                DP5.Symmetrical = value
                DP5.Layer = Layer
            End If
        End Set
        Get
            Return _IsSymmetrical
        End Get
    End Property

    Protected _RP1SnapSurfaceVector As Boolean = False
    Public Property RP1SnapSurfaceVector As Boolean
        Set(value As Boolean)
            _RP1SnapSurfaceVector = value
            _PropertiesStringList.Add("RP1SnapSurfaceVector = " + value.ToString)
        End Set
        Get
            Return _RP1SnapSurfaceVector
        End Get
    End Property
    Protected _RP1SnapEdgeVector As Boolean = False
    Public Property RP1SnapEdgeVector As Boolean
        Set(value As Boolean)
            _RP1SnapEdgeVector = value
            _PropertiesStringList.Add("RP1SnapEdgeVector = " + value.ToString)
        End Set
        Get
            Return _RP1SnapEdgeVector
        End Get
    End Property
    Public Property WriteCase As ClsVWFeature.ENUM_WRITECASE = ClsVWFeature.ENUM_WRITECASE.NEW_CREATED_FEATURE Implements IVWFeature.WriteCase

    ''' <summary>
    ''' Public parameterless constructor, which XmlSerializer requires.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Creates a VW-Feature for the given PCD Command
    ''' Expects the values already inside
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal sTKFeatureType As String, Optional ByVal OPR As CSV_OPR = Nothing)
        ' Clears the properties list; GetStringListOfProperties relies on this constructor
        ' for that reset.
        _PropertiesStringList.Clear()
        MP = sTKFeatureType
        Try
            If OPR IsNot Nothing Then
                ' Sets RMeas only when OPR carries a TELRILIN_MEASURE_REF strategy parameter. An error
                ' shows a message and leaves the object with MP already set.
                Read_RMEASFromOPR(OPR)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, NameOf(VWContourPoint) + " - Sub New(sTKFeatureType, OPR)", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Für aus dem CSV - File der Ini eingelesenen Vanguard Punkte
    ''' </summary>
    Public Sub New(ByVal VWFeatureList As VWFeatures, sTKFeatureType As String, OPR As CSV_OPR)
        ' Picks the points by role from the list, and a role that is not found leaves that point
        ' Nothing. This constructor does not clear the properties list. An unsupported type
        ' shows a message and leaves MP and OPR set but no points.
        Try
            MP = sTKFeatureType
            Me.OPR = OPR
            Read_RMEASFromOPR(OPR)
            Select Case sTKFeatureType
                Case Is = "VWBA"
                    'für die Berechnung der center zb: VWBA
                    'wird ein vorab gesammelter Punkt benötigt der nicht so heißt wie die feature doppelt ist
                    _PPP1 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_PT1)
                    _PPP2 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_PT2)
                    _DP1 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_FORM_PT1)
                    _DP2 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_FORM_PT2)
                Case Is = "VWBD"
                    ' add specific VB1 Load Localization symmetrical
                    Select Case OPR.CSVFeature.Parent.CSVSettings.Firma
                        ' VWBD is accepted for this one ENUM_COMPANIES value only and throws for
                        ' any other. OPR.CSVFeature.Parent.CSVSettings must be reachable here.
                        Case Is = ENUM_COMPANIES.SEAT
                            _PPP1 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_PT1)
                            _PPP2 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_PT2)
                            _DP1 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_FORM_PT1)
                            _DP2 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_FORM_PT2)
                            _DP3 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_CORNER_PT)
                        Case Else
                            Throw New Exception(vbCrLf + "Not yet supported : " & sTKFeatureType)
                    End Select
                Case Is = "VWBF"
                    'add pre probe and check
                    _PPP1 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_TNG_PT)
                    _PPP2 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_FORM_PT1)
                    ' For VWBF, DP1 takes the TELRILIN_TNG_PT role and DP2 the TELRILIN_FORM_PT1 role. The
                    ' runout and export code depend on this assignment.
                    _DP1 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_TNG_PT)
                    _DP2 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_FORM_PT1)
                Case Is = "VWBH"
                    _PPP1 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_PT1)
                    _PPP2 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_MID_PT)
                    _DP1 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_FORM_PT1)
                    _DP2 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_MID_PT)
                    _DP3 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_TNG_PT)
                    _DP4 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_MID_TNG_PT)
                Case Is = "VWBK"
                    _PPP1 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_PT1)
                    _PPP2 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_CUT_PT)
                    _DP1 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_FORM_PT1)
                    _DP2 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_CUT_PT)
                Case Is = "VWBM"
                    _PPP1 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_PT1)
                    _PPP2 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_PT2)
                    _DP1 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_FORM_PT1)
                    _DP2 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_FORM_PT2)
                    _DP3 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_TNG_PT)
                Case Is = "VWBN"
                    _PPP1 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_PT1)
                    _PPP2 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_PT2)
                    _DP1 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_FORM_PT1)
                    _DP2 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_FORM_PT2)
                    _DP3 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_TNG_PT)
                    _DP4 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_CORNER_TNG_PT)
                    _DP5 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_CORNER_PLN)
                Case Is = "VWBP"
                    _PPP1 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_PT1)
                    _PPP2 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_MID_PT)
                    ' Each fallback uses the second role only when the first is absent, so a list
                    ' holding both always yields the first.
                    If _PPP2 Is Nothing Then
                        _PPP2 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_PT2)
                    End If

                    _DP1 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_FORM_PT1)
                    _DP2 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_MID_PT)
                    If _DP2 Is Nothing Then
                        _DP2 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_FORM_PT2)
                    End If

                    _DP3 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_TNG_PT)
                    _DP4 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_MID_TNG_PT)
                    _DP5 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_EDGE_MID_PT)
                    If _DP5 Is Nothing Then
                        _DP5 = VWFeatureList.FindByRole(ClsVWFeature.ENUM_ROLE.TELRILIN_CORNER_PT)
                    End If
                Case Else
                    Throw New Exception(vbCrLf + "Not yet supported : " & sTKFeatureType)
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, NameOf(VWContourPoint) + " - Sub New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub


    ''' <summary>
    ''' Filled by the CSV File - Could be extended in the future and by the ini File
    ''' </summary>
    ''' <param name="cmd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Read_VWContourPoint_FromCommand(cmd As PCDLRN.Command) As Boolean
        ' Rebuilds the object from the command's toolkit data. If a point needed by the MP is
        ' missing, or a toolkit read throws, the error is shown and False is returned; fields
        ' already read stay as they are.
        Dim bAns As Boolean = False
        Try
            WrappedCmd = New ClsCommandWrapper(cmd, Nothing)
            Dim c As New List(Of ClsVWFeature)

            Me._PCDCmd = cmd
            Me.ID = cmd.ID
            SetID = CStr(cmd.GetToolkitData("Set"))

            CreationGUID = CStr(cmd.GetToolkitData("CreationGUID"))

            MP = CStr(cmd.GetToolkitData("VWMP"))
            SetID = CStr(cmd.GetToolkitData("Set"))
            RMeas.ID = CStr(cmd.GetToolkitData("RELATIVEMEASUREFEATURE"))
            RMeas.IDX = CStr(cmd.GetToolkitData("RELATIVEMEASUREFEATUREX"))
            RMeas.IDY = CStr(cmd.GetToolkitData("RELATIVEMEASUREFEATUREY"))
            RMeas.IDZ = CStr(cmd.GetToolkitData("RELATIVEMEASUREFEATUREZ"))
            RMeas.Type = CInt(cmd.GetToolkitData("RMEASTYPE"))

            Me.Distance = CStr(cmd.GetToolkitData("Distance"))

            MP = CStr(cmd.GetToolkitData("VWMP"))

            ActlThickness = CStr(cmd.GetToolkitData("ActlThickness"))
            ThicknessToggle = CInt(cmd.GetToolkitData("ThicknessToggle"))

            Dim Thickness = cmd.GetToolkitData("ActlThickness")

            ' add Safe Move XYZ
            SafeMovePnt = ReadTheSafeMovePointForAContourFeature(cmd)

            ' add CAD Plane
            SliceCADPlane.X = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("SliceCAD_Coord.X")))
            SliceCADPlane.Y = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("SliceCAD_Coord.Y")))
            SliceCADPlane.Z = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("SliceCAD_Coord.Z")))
            SliceCADPlane.I = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("SliceCAD_Vector.I")))
            SliceCADPlane.J = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("SliceCAD_Vector.J")))
            SliceCADPlane.K = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("SliceCAD_Vector.K")))

            PPP1 = ClsVWFeature.Read_VWFeature("PPP1", cmd, Me)
            PPP2 = ClsVWFeature.Read_VWFeature("PPP2", cmd, Me)

            DP1 = ClsVWFeature.Read_VWFeature("DP1", cmd, Me)
            DP2 = ClsVWFeature.Read_VWFeature("DP2", cmd, Me)
            DP3 = ClsVWFeature.Read_VWFeature("DP3", cmd, Me)
            DP4 = ClsVWFeature.Read_VWFeature("DP4", cmd, Me)
            DP5 = ClsVWFeature.Read_VWFeature("DP5", cmd, Me)

            ' das Vanguard Programm setzt PPP2TheoCenter = DP1TheoCenter zu damit die Absturzgefahr geringer wird
            ' und VW-Center die gewünschte Erfassungslage hat, diese muss bei der Wiedereinlesung zurück gewechselt sein
            If MP = "VWBK" Then
                ' Runs before the runout vectors are computed, so from here on PPP2 carries DP2's
                ' THEO, TARG and ACTL values. If PPP2 or DP2 is missing for VWBK, the read fails
                ' with a message and returns False.
                PPP2.THEO = DP2.THEO
                PPP2.TARG = DP2.TARG
                PPP2.ACTL = DP2.ACTL
            End If

            R1Valid = ClsVWFeature.Read_BooleanValueFromTKCommand(CStr(cmd.GetToolkitData("R1Valid")))
            R2Valid = ClsVWFeature.Read_BooleanValueFromTKCommand(CStr(cmd.GetToolkitData("R2Valid")))

            R1RunoutPoint = New oRunoutPoint
            R1RunoutPoint.IsValid = ClsVWFeature.Read_BooleanValueFromTKCommand(CStr(cmd.GetToolkitData("R1Valid")))
            R1RunoutPoint.Name = CStr(cmd.GetToolkitData("Runout1"))
            R2RunoutPoint = New oRunoutPoint
            R2RunoutPoint.Name = "R2"

            Dim temPointX2Y2 As New Vektor3
            Dim temPointP3 As New Vektor3

            ' Both runout points share the normalized slice-plane vector, so SliceCADPlane must be
            ' filled before this line.
            R1RunoutPoint.PlaneVector = SliceCADPlane.Vector.Normalize
            R2RunoutPoint.PlaneVector = SliceCADPlane.Vector.Normalize

            Select Case Me.MP
                Case Is = "VWBF"
                    ' For VWBF the direction runs from DP2 to DP1, and the surface vector is DP2's
                    ' vector projected into the slice plane. The other types use DP1's vector
                    ' unprojected. DP2 is the reference because CreateList_FeatureInExecutionOrder
                    ' gives DP2 the TELRILIN_FORM_PT1 role for VWBF.
                    temPointX2Y2 = (DP1.THEO.Point - DP2.THEO.Point).ToVector.Normalize
                    temPointP3 = DP2.THEO.Vector.Normalize
                    R1RunoutPoint.SurfaceVector = Structures.Vektor3.GetOrthoganalProjectedVectorToPlane(temPointP3, R1RunoutPoint.PlaneVector, True).Normalize
                    R1RunoutPoint.EdgeVector = Structures.Vektor3.Cross(R1RunoutPoint.PlaneVector, R1RunoutPoint.SurfaceVector).Normalize
                    R1RunoutPoint.EdgeVector = Structures.Vektor3.GetOrthoganalProjectedVector(temPointX2Y2, R1RunoutPoint.EdgeVector).Normalize
                    'ActlTG DP1 and DP2, PPP1 and PPP2 are same and equivalent layer 1
                    DP2.Distance = 1
                    ' This and the DP2 distance above are set to 1 on every read.
                    ' Convert_ToCSV_OPR exports only the DP1 and PPP1 distances for VWBF, so these
                    ' two values stay on the in-memory points.
                    PPP2.Distance = 1
                Case Else
                    ' Here the direction runs from DP1 to DP2 (DP2 minus DP1). The R2 branch below
                    ' uses the reverse, DP1 minus DP2, so the two runout points are built from
                    ' opposite directions.
                    temPointX2Y2 = (-DP1.THEO.Point + DP2.THEO.Point).ToVector.Normalize
                    R1RunoutPoint.SurfaceVector = DP1.THEO.Vector
                    R1RunoutPoint.EdgeVector = Structures.Vektor3.Cross(R1RunoutPoint.PlaneVector, R1RunoutPoint.SurfaceVector)
                    R1RunoutPoint.EdgeVector = Structures.Vektor3.GetOrthoganalProjectedVector(temPointX2Y2, R1RunoutPoint.EdgeVector).Normalize
            End Select

            Select Case Me.MP
                ' Only these types get R2 surface and edge vectors. For VWBF, VWBH and VWBK,
                ' R2RunoutPoint keeps just PlaneVector and the name "R2".
                Case Is = "VWBA", "VWBD", "VWBM", "VWBN", "VWBP"

                    Select Case Me.MP
                        Case Is = "VWBP"
                            ' VWBP needs DP5 for the R2 direction. Without it the read stops with
                            ' this message and returns False.
                            If Me.DP5 Is Nothing Then
                                Throw New Exception("DP5 is nothing: " & Me.ID)
                            Else
                                temPointX2Y2 = (DP5.THEO.Point - DP2.THEO.Point).ToVector.Normalize
                            End If
                            ' The cross product with the slice-plane normal gives a direction in
                            ' the slice plane, across the DP2-to-DP5 line. DP2's vector is then
                            ' projected against it to form the R2 surface vector.
                            temPointP3 = Structures.Vektor3.Cross(R2RunoutPoint.PlaneVector, temPointX2Y2).Normalize
                            R2RunoutPoint.SurfaceVector = Structures.Vektor3.GetOrthoganalProjectedVector(DP2.THEO.Vector, temPointP3)
                            R2RunoutPoint.EdgeVector = Structures.Vektor3.Cross(R2RunoutPoint.PlaneVector, R2RunoutPoint.SurfaceVector)
                            R2RunoutPoint.EdgeVector = Structures.Vektor3.GetOrthoganalProjectedVector(temPointX2Y2, R2RunoutPoint.EdgeVector).Normalize
                            'ActlTG DP1 and DP2, PPP1 and PPP2 are same and equivalent layer 1
                            DP2.Distance = 1
                            ' Set to 1 on every read together with DP2.Distance above. The R2
                            ' fallback below multiplies by DP2.Distance, so a derived R2 point
                            ' lands one unit from DP2.
                            PPP2.Distance = 1
                        Case Else
                            temPointX2Y2 = (-DP2.THEO.Point + DP1.THEO.Point).ToVector.Normalize
                            R2RunoutPoint.SurfaceVector = DP2.THEO.Vector
                            R2RunoutPoint.EdgeVector = Structures.Vektor3.Cross(R2RunoutPoint.PlaneVector, R2RunoutPoint.SurfaceVector)
                            R2RunoutPoint.EdgeVector = Structures.Vektor3.GetOrthoganalProjectedVector(temPointX2Y2, R2RunoutPoint.EdgeVector).Normalize
                    End Select
            End Select

            ' set Runout points, if invalid type, use distance of DP1
            Select Case Me.MP
                Case Is = "VWBF"
                    'in theo Zentrum
                    R1RunoutPoint.Point = DP2.THEO.Point + R1RunoutPoint.EdgeVector * 1
                    R1RunoutPoint.Name = String.Format("({0})", DP2.ID)
                Case Is = "VWBK"
                    'in theo Zentrum
                    R1RunoutPoint.Name = String.Format("({0})", DP1.ID)
                    R1RunoutPoint.Point.X = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("RUNOUTPNT1THEOCENTER.X")))
                    R1RunoutPoint.Point.Y = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("RUNOUTPNT1THEOCENTER.Y")))
                    R1RunoutPoint.Point.Z = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("RUNOUTPNT1THEOCENTER.Z")))

                    ' When Point.Lenght is 0, the value read from the command is not used. The
                    ' point is recomputed from DP1 along the edge vector and flagged, so callers
                    ' can tell it was derived. Example: DP1 at (100,50,20), edge vector (0,1,0)
                    ' and DP1.Distance 3 give (100,53,20).
                    If R1RunoutPoint.Point.Lenght = 0 Then
                        R1RunoutPoint.IsReadFromAutomationReturnsZero = True
                        R1RunoutPoint.Point = DP1.THEO.Point + R1RunoutPoint.EdgeVector * DP1.Distance
                    End If
                Case Is = "VWBA", "VWBD", "VWBM", "VWBN", "VWBP"
                    'Point in theo center
                    R1RunoutPoint.Name = String.Format("({0})", DP1.ID)
                    R1RunoutPoint.Point.X = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("RUNOUTPNT1THEOCENTER.X")))
                    R1RunoutPoint.Point.Y = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("RUNOUTPNT1THEOCENTER.Y")))
                    R1RunoutPoint.Point.Z = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("RUNOUTPNT1THEOCENTER.Z")))

                    If R1RunoutPoint.Point.Lenght = 0 Then
                        'bug Repair Pattern: toolkit returns wrong value, (0,0, DP1.THEO.Point.Z)
                        R1RunoutPoint.IsReadFromAutomationReturnsZero = True
                        R1RunoutPoint.Point = DP1.THEO.Point + R1RunoutPoint.EdgeVector * DP1.Distance
                    Else
                        'ok, real point
                        Select Case CInt(Structures.Vektor3.WinkelZwischen(Structures.Point3.GetOrthoganalProjectedVector((DP1.ACTL.Point - DP2.ACTL.Point).ToVector, (R1RunoutPoint.Point - DP1.ACTL.Point).ToVector), (R1RunoutPoint.Point - DP1.ACTL.Point).ToVector))
                            ' CInt rounds half to even, so results from 0 up to 0.5 land in Case 0
                            ' and mark the point read from the command as incorrect. Results from
                            ' 179.5 to 180.5 land in Case 180, which changes no flag, and every
                            ' other angle changes none either.
                            Case Is = 0
                                'wrong RO point in automation
                                R1RunoutPoint.IsRunoutpointFromAutomationIncorrect = True
                            Case Is = 180
                        End Select
                    End If

                    ' R2RunoutPoint
                    R2RunoutPoint.Name = String.Format("({0})", DP2.ID)
                    R2RunoutPoint.Point.X = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("RUNOUTPNT2THEOCENTER.X")))
                    R2RunoutPoint.Point.Y = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("RUNOUTPNT2THEOCENTER.Y")))
                    R2RunoutPoint.Point.Z = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("RUNOUTPNT2THEOCENTER.Z")))

                    ' The same fallback for R2, built from DP2 and DP2.Distance. For VWBP,
                    ' DP2.Distance was set to 1 above, so a derived R2 point lies one unit from
                    ' DP2 along the R2 edge vector.
                    If R2RunoutPoint.Point.Lenght = 0 Then
                        R2RunoutPoint.IsReadFromAutomationReturnsZero = True
                        R2RunoutPoint.Point = DP2.THEO.Point + R2RunoutPoint.EdgeVector * DP2.Distance
                    End If
                Case Else
                    ' Reached by VWBH and by any MP not listed above. Here R1 is always computed,
                    ' never read, and R2 keeps only its plane vector and the name "R2".
                    R1RunoutPoint.Point = DP1.THEO.Point + R1RunoutPoint.EdgeVector * DP1.Distance
                    R1RunoutPoint.Name = String.Format("({0})", DP1.ID)
            End Select

            ' Set only after all points are read. The IsSymmetrical setter pushes Layer and the
            ' Symmetrical flag only to points that are not Nothing at that moment.
            IsSymmetrical = ClsVWFeature.Read_BooleanValueFromTKCommand(CStr(cmd.GetToolkitData("Symmetrical")))

            ' Thickness and its toggle are copied to the points only when ActlThickness is
            ' non-blank. Otherwise each point keeps what Read_VWFeature gave it.
            If Not String.IsNullOrWhiteSpace(ActlThickness) Then
                If PPP1 IsNot Nothing Then
                    PPP1.ActlThickness = ActlThickness
                    PPP1.ThicknessToggle = ThicknessToggle
                End If
                If PPP2 IsNot Nothing Then
                    PPP2.ActlThickness = ActlThickness
                    PPP2.ThicknessToggle = ThicknessToggle
                    'set layer for symmetrical feature
                    If IsSymmetrical Then
                        PPP2.Layer = 1
                    Else
                        PPP2.Layer = 0
                    End If
                End If
                If DP1 IsNot Nothing Then
                    DP1.ActlThickness = ActlThickness
                    DP1.ThicknessToggle = ThicknessToggle
                End If
                If DP2 IsNot Nothing Then
                    DP2.ActlThickness = ActlThickness
                    DP2.ThicknessToggle = ThicknessToggle
                End If
                If DP3 IsNot Nothing Then
                    DP3.ActlThickness = ActlThickness
                    DP3.ThicknessToggle = ThicknessToggle
                End If
                If DP4 IsNot Nothing Then
                    DP4.ActlThickness = ActlThickness
                    DP4.ThicknessToggle = ThicknessToggle
                End If
                If DP5 IsNot Nothing Then
                    DP5.ActlThickness = ActlThickness
                    DP5.ThicknessToggle = ThicknessToggle
                End If

            End If


            ' keine paarigkeitsprüfung sondern Fehler durch Toolkit, 22.11.2018
            'werden bereits bei jeder Kommando TG Berechnung die Toolkit Fehler ausgewertet, 2.11.2022

            If PPP1 IsNot Nothing Then
                c.Add(PPP1)
            End If
            If PPP2 IsNot Nothing Then
                c.Add(PPP2)
            End If
            If DP1 IsNot Nothing Then
                c.Add(DP1)
            End If
            If DP2 IsNot Nothing Then
                c.Add(DP2)
            End If
            If DP3 IsNot Nothing Then
                c.Add(DP3)
            End If
            If DP4 IsNot Nothing Then
                c.Add(DP4)
            End If
            If DP5 IsNot Nothing Then
                c.Add(DP5)
            End If

            ' Holds the non-null points in the fixed order PPP1, PPP2, DP1 to DP5, which differs
            ' from ExecutionOrder (for VWBN, DP2 comes before DP1 there). For an
            ' ObservableCollection, WPF's default view is a ListCollectionView, so the TryCast
            ' yields a view.
            InternalPoints = New ObservableCollection(Of ClsVWFeature)(c)
            InternalPointsView = TryCast(CollectionViewSource.GetDefaultView(InternalPoints), ListCollectionView)

            bAns = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, NameOf(Read_VWContourPoint_FromCommand) + "()", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try

        Return bAns
    End Function

    ''' <summary>
    ''' es wird bei der Erstellung immer das Feature DP1 als Prototyp gewählt (plan:edge), deshalb wird bei einer Erstellung
    ''' aus der GUI der Name des Prototyps für den Typ (discrete, single, multi break, anlge, singleothers) in der INS - Datei
    ''' geändert
    ''' </summary>
    ''' <param name="cmd"></param>
    ''' <param name="sType"></param>
    ''' <param name="sFeatureID"></param>
    ''' <param name="OPR"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Write_VWContourPoint(ByRef cmd As PCDLRN.Command, sType As String, sFeatureID As String, Optional ByRef OPR As CSV_OPR = Nothing) As Boolean
        Dim bAns As Boolean = False
        Try
            Dim sPostFix As String = String.Empty
            If OPR IsNot Nothing AndAlso OPR.CSVFeature IsNot Nothing Then
                sPostFix = OPR.CSVFeature.XMLPostFix
            End If

            Dim startTime As DateTime = DateTime.Now

            ' cmd is ByRef, so the caller's variable now refers to the newly added contour
            ' command. The command passed in serves only to reach its parent command list.
            cmd = cmd.Parent.AddByCreationGuid(VWContourPoint.sCreationGUID, True)
            ' When OPR and its CSVFeature exist, the feature's XMLPostFix is appended to the type;
            ' for example, sType "VWBA" with postfix "_X" gives "VWBA_X".
            cmd.PutToolkitData(sType + sPostFix, "VWMP")
            cmd.ID = sFeatureID

            ' Update_VWContourPoint needs OPR with a CSVFeature. With OPR Nothing it shows its own
            ' error and returns False, so this method returns False too.
            If Update_VWContourPoint(cmd, OPR) Then
                Dim xyz As Object = cmd.GetToolkitData("PPP2TheoCenter.X")

                Dim endTime As DateTime = DateTime.Now
                Dim elapsed As System.TimeSpan = New System.TimeSpan(endTime.Ticks - startTime.Ticks)
                ' The whole seconds include any minutes, and Milliseconds is padded to three
                ' digits. For example, 1.234 s prints as 01.234 and 2.005 s as 02.005.
                Trace.WriteLine(NameOf(Write_VWContourPoint) + " - " + sType + " " + cmd.ID + sSeperator + (elapsed.Ticks \ TimeSpan.TicksPerSecond).ToString.PadLeft(2, "0"c) & "." & elapsed.Milliseconds.ToString.PadLeft(3, "0"c))
                bAns = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, NameOf(Write_VWContourPoint), MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
        Return bAns
    End Function

    ''' <summary>
    ''' Verwendete Toolkit Kommandos
    ''' ACTLTHICKNESS, PPP1, PPP2, DP1, DP2, R1, R2, RUNOUTPNT1THEOCENTER(1,Was sie will oder Automatik),NEWSET,
    ''' SETADVOPTION (AVOIDANCEMOVEDISTANCE,AVOIDANCEMOVE), COMPUTE RUNOUT1THEOCENTER: Force Radius
    ''' </summary>
    ''' <history>
    ''' Datum:16.3.2018 / Vers.2.6.0
    '''       - oInsCommand und Attributes gelöscht
    ''' Datum:21.1.2019 / Vers. 2.6.3
    '''       - VW-Center, bei Bezugspunkten in die Erfassungslage gestellt
    '''       - Baustelle VWB_Change.vb
    ''' </history>
    Public Function Update_VWContourPoint(ByRef cmd As PCDLRN.Command, ByRef OPR As CSV_OPR) As Boolean
        ' Writes this object's state into the toolkit command and recomputes it. OPR and
        ' OPR.CSVFeature must be set. Me.OPR must also be set whenever PPP1, PPP2, DP1 or DP2
        ' exist, because their branches test Me.OPR.CSVFeature while taking the strategy name from
        ' the OPR argument.
        Dim bAns As Boolean = False
        Try
            Dim startTime As DateTime = DateTime.Now

            Dim allCmds As PCDLRN.Commands = cmd.Parent

            cmd.PutToolkitData(SetID, "Set")

            ' Auto-move settings are written only for a newly created feature. Updating an
            ' existing command keeps the avoidance move and safe distance already on it.
            If Me.WriteCase = ClsVWFeature.ENUM_WRITECASE.NEW_CREATED_FEATURE Then
                If OPR.CSVFeature.AutoMoveDistance <> 0.0# Then
                    cmd.PutToolkitData(OPR.CSVFeature.AutoMoveDistance, "SafeDistance")
                End If
                ' For RADIUS_COMBI_SINGLE90, a non-zero AutoMoveDistance2 replaces the
                ' SafeDistance written just above. AutoMoveType values not listed here write no
                ' AvoidanceMove.
                Select Case OPR.CSVFeature.AutoMoveType
                    Case ENUM_AUTOMOVE.RADIUS_COMBI_SINGLE90
                        cmd.PutToolkitData(3, "AvoidanceMove")
                        If OPR.CSVFeature.AutoMoveDistance2 <> 0.0# Then
                            cmd.PutToolkitData(OPR.CSVFeature.AutoMoveDistance2, "SafeDistance")
                        End If
                    Case ENUM_AUTOMOVE.RADIUS_ONLY
                        cmd.PutToolkitData(2, "AvoidanceMove")
                    Case ENUM_AUTOMOVE.SINGLE90_ONLY
                        cmd.PutToolkitData(1, "AvoidanceMove")
                    Case ENUM_AUTOMOVE.NO_AUTOMOVE
                        cmd.PutToolkitData(0, "AvoidanceMove")
                End Select
            End If

            ' ActlThickness comes from the CSV feature and is written only when DP1 exists.
            If DP1 IsNot Nothing Then
                cmd.PutToolkitData(OPR.CSVFeature.Thick, "ActlThickness")
            End If

            If PPP1 IsNot Nothing Then
                PPP1.Write_VWFeature("PPP1", cmd, PPP1.CSVFeature)
                If Me.OPR.CSVFeature IsNot Nothing AndAlso Me.OPR.CSVFeature.MST IsNot Nothing Then
                    Dim _DistCenter As String = String.Empty
                    ' The TELRILIN_BK strategy names its distances differently. The names looked up in
                    ' these branches match the parameter names Convert_ToCSV_OPR writes for VWBK,
                    ' so both places must change together.
                    Select Case OPR.CSVFeature.MST.StrategyName
                        Case Is = ("TELRILIN_BK")
                            _DistCenter = Me.OPR.CSVFeature.MST.FindParamValueByRolename("TELRILIN_DIST_PRE_PROBING_PT_BK")
                        Case Else
                            _DistCenter = Me.OPR.CSVFeature.MST.FindParamValueByRolename("TELRILIN_DIST_PRE_PROBING_PT1")
                    End Select
                    cmd.PutToolkitData(_DistCenter, "PPP1Distance")
                End If
            Else
                ' The Skip flags are only ever set to True here, for points that are Nothing. A
                ' present point does not clear a Skip flag already on the command.
                cmd.PutToolkitData(True, "PPP1Skip")
            End If

            If PPP2 IsNot Nothing Then
                PPP2.Write_VWFeature("PPP2", cmd, PPP2.CSVFeature)
                If Me.OPR.CSVFeature IsNot Nothing AndAlso Me.OPR.CSVFeature.MST IsNot Nothing Then
                    Dim _DistCenter As String = String.Empty
                    Select Case OPR.CSVFeature.MST.StrategyName
                        Case Is = ("TELRILIN_BK")
                            'correction 6.11.2024
                            'PPP2TheoCenter will not be writen to, it is the same as DP2TheoCenter
                            'at RO (Run Out) modifications he changed - revert
                            ' sonst kommt es beim laden der Telrilin_BK Feature zu verschiebungen
                            ' des PPP2TheoCenter und DP2TheoCenter
                            _DistCenter = Me.OPR.CSVFeature.MST.FindParamValueByRolename("TELRILIN_OFFSET_PROBING_PT")
                        Case Else
                            _DistCenter = Me.OPR.CSVFeature.MST.FindParamValueByRolename("TELRILIN_DIST_PRE_PROBING_PT2")
                    End Select
                    Dim PPP2TheoXBefore = cmd.GetToolkitData("PPP2TheoCenter.X")

                    cmd.PutToolkitData(_DistCenter, "PPP2Distance")

                End If
            Else
                cmd.PutToolkitData(True, "PPP2Skip")
            End If

            If DP1 IsNot Nothing Then
                DP1.Write_VWFeature("DP1", cmd, DP1.CSVFeature)
                If Me.OPR.CSVFeature IsNot Nothing AndAlso Me.OPR.CSVFeature.MST IsNot Nothing Then
                    Dim _DistForm As String = String.Empty
                    Select Case OPR.CSVFeature.MST.StrategyName
                        Case Is = ("TELRILIN_BK")
                            _DistForm = Me.OPR.CSVFeature.MST.FindParamValueByRolename("TELRILIN_DIST_FORM_PT_BK")
                        Case Else
                            _DistForm = Me.OPR.CSVFeature.MST.FindParamValueByRolename("TELRILIN_DIST_FORM_PT1")
                    End Select
                    cmd.PutToolkitData(_DistForm, "DP1Distance")
                End If
            Else
                cmd.PutToolkitData(True, "DP1Skip")
            End If

            If DP2 IsNot Nothing Then
                DP2.Write_VWFeature("DP2", cmd, DP2.CSVFeature)
                If Me.OPR.CSVFeature IsNot Nothing AndAlso Me.OPR.CSVFeature.MST IsNot Nothing Then
                    Dim _DistForm As String = String.Empty
                    Select Case OPR.CSVFeature.MST.StrategyName
                        Case Is = ("TELRILIN_BK")
                            ' For TELRILIN_BK, DP2 and PPP2 both take TELRILIN_OFFSET_PROBING_PT, which
                            ' Convert_ToCSV_OPR exports from DP2.Distance.
                            _DistForm = Me.OPR.CSVFeature.MST.FindParamValueByRolename("TELRILIN_OFFSET_PROBING_PT")
                        Case Else
                            _DistForm = Me.OPR.CSVFeature.MST.FindParamValueByRolename("TELRILIN_DIST_FORM_PT2")
                    End Select
                    cmd.PutToolkitData(_DistForm, "DP2Distance")
                End If
            Else
                cmd.PutToolkitData(True, "DP2Skip")
            End If

            If DP3 IsNot Nothing Then
                DP3.Write_VWFeature("DP3", cmd, DP3.CSVFeature)
            Else
                cmd.PutToolkitData(True, "DP3Skip")
            End If

            If DP4 IsNot Nothing Then
                DP4.Write_VWFeature("DP4", cmd, DP4.CSVFeature)
            Else
                cmd.PutToolkitData(True, "DP4Skip")
            End If

            If DP5 IsNot Nothing Then
                DP5.Write_VWFeature("DP5", cmd, DP5.CSVFeature)
            Else
                cmd.PutToolkitData(True, "DP5Skip")
            End If

            ' Only an ID of Nothing skips this block; an empty string still runs the lookup.
            If Me.RMeas.ID IsNot Nothing Then
                Dim allOPR As ClsCSVFeatures = OPR.CSVFeature.Parent
                Dim exportID As String = String.Empty

                Dim RMEASCSVFeature As ClsCSVFeature =
                    allOPR.FindCSVFeatureByName(Me.RMeas.ID)

                If RMEASCSVFeature IsNot Nothing Then
                    Dim RMEASCSVFeatureName As String = RMEASCSVFeature.CSVFeatureName
                    ' Every point of a contour OPR gets IsMeasuredAsFeatureInsideAContourPoint in
                    ' Convert_ToCSV_OPR. For such a feature the command lookup goes through the
                    ' name of the OPR that holds it, not through the feature's own name.
                    If RMEASCSVFeature.IsMeasuredAsFeatureInsideAContourPoint Then
                        Dim ParentOPR As CSV_OPR = RMEASCSVFeature.OPR
                        If ParentOPR Is Nothing Then
                            Throw New Exception("VWFeature - Write_VWFeature() RMEASCSVFeature.ParentOPR is nothing")
                        Else
                            RMEASCSVFeatureName = ParentOPR.Name
                        End If
                    End If

                    Dim RelCmd = allCmds.Item(RMEASCSVFeatureName)
                    If RelCmd Is Nothing Then
                        Throw New Exception("VWFeature - Write_VWFeature() cmds.Item(ParentOPR.Name) is nothing")
                    Else
                        If RelCmd.IsToolkitCommand Then
                            ' A reference measured inside a toolkit command is addressed through
                            ' that command's item list. For example, command "C1" and reference
                            ' "P7" give "C1.ITEM[P7]", which Convert_ToCSV_OPR cuts back to "P7"
                            ' on export.
                            exportID = RelCmd.ID + ".ITEM[" + Me.RMeas.ID + "]"
                        Else
                            exportID = Me.RMeas.ID
                        End If
                    End If

                End If

                ' If the reference name is not found among the CSV features, exportID stays empty
                ' and no relative-measure data is written, without any message.
                If Not String.IsNullOrEmpty(exportID) Then
                    cmd.PutToolkitData(1, "RMEASTYPE")
                    cmd.PutToolkitData(exportID, "RELATIVEMEASUREFEATURE")
                    cmd.PutToolkitData(exportID, "RELATIVEMEASUREFEATUREX")
                    cmd.PutToolkitData(exportID, "RELATIVEMEASUREFEATUREY")
                    cmd.PutToolkitData(exportID, "RELATIVEMEASUREFEATUREZ")

                End If
            End If

            If OPR.CSVFeature IsNot Nothing AndAlso Not OPR.CSVFeature.ParentCSV_SET Is Nothing Then
                cmd.PutToolkitData(OPR.CSVFeature.ParentCSV_SET.ID, "SET")
            End If
            ' Symmetrical is only ever written as True here. A feature that is not symmetrical
            ' leaves the value already on the command.
            If OPR.CSVFeature.IsSymmetrical Then
                cmd.PutToolkitData(True, "Symmetrical")
            End If
            ' ThicknessToggle is written on every update: 1 when the feature is marked for a
            ' flipped vector, otherwise 0.
            If OPR.CSVFeature.IsMarkedForFlipVector Then
                cmd.PutToolkitData(1, "ThicknessToggle")
            Else
                cmd.PutToolkitData(0, "ThicknessToggle")
            End If
            Dim ZofDP1 = cmd.GetToolkitData("PPP2TheoCenter.X")
            ' Compute runs only after all toolkit data above is in place; ReDraw follows it.
            cmd.Compute()
            cmd.ReDraw()
            Dim ZofDP1Computed = cmd.GetToolkitData("PPP2TheoCenter.X")

            bAns = True
            Dim endTime As DateTime = DateTime.Now
            Dim elapsed As System.TimeSpan = New System.TimeSpan(endTime.Ticks - startTime.Ticks)
            Trace.WriteLine(NameOf(Update_VWContourPoint) + " - " + cmd.GetToolkitData("VWMP").ToString + " " + cmd.ID + sSeperator + (elapsed.Ticks \ TimeSpan.TicksPerSecond).ToString.PadLeft(2, "0"c) & "." & elapsed.Milliseconds.ToString.PadLeft(3, "0"c))
        Catch ex As Exception
            MessageBox.Show(ex.Message, NameOf(Update_VWContourPoint), MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
        Return bAns
    End Function
    ''' <summary>
    ''' Writes the feature as toolkit command XML
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function XMLSerializeToFile(SR As StreamWriter) As Boolean
        ' Writes only a header and an empty Command element carrying MP and UID.Lo + UID.Hi; no
        ' point data is written. The caller owns the writer and closes it.
        Dim bAns As Boolean = False
        Try
            'Write Header
            SR.WriteLine("<?xml version=""1.0"" ?>")
            SR.WriteLine("<!-- Toolkit Feature  -->")
            SR.WriteLine("<Command Type=""ToolKit Feature"" CTN=""" & MP & """ UID=""" & CStr(UID.Lo + UID.Hi) & """>")
            SR.WriteLine("</Command>")
            bAns = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Public Function XMLSerializeToFile", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try

        Return bAns
    End Function

    ''' <summary>
    ''' Creates a OPR from a Contour Vanguard Pointfeature
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Convert_ToCSV_OPR(Optional ByRef _PlaneCnt As Integer = -1) As CSV_OPR
        Dim bAns As CSV_OPR = Nothing
        Try
            ' Builds a fresh OPR on every call and keeps it in i_OPR. On any failure the warning
            ' is shown and Nothing is returned.
            i_OPR = New CSV_OPR With {.WrappedCmd = WrappedCmd, .Name = ID, .IsSymmetrical = IsSymmetrical}

            i_OPR.ParentCSV_SET.ID = SetID

            ' Rebuilds ExecutionOrder for MP and renames points whose IDs still start with "Temp",
            ' so the loop below sees final IDs and roles.
            CreateList_FeatureInExecutionOrder(MP)

            ' Feature InExecutionOrder holen und ergänzen
            For Each oVWFeature As ClsVWFeature In ExecutionOrder
                Dim CSVFeature As ClsCSVFeature = oVWFeature.Convert_ToCSVFeature(Me)

                CSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_vector_feature

                ' For the pre-probing and first form points, the role names set below are the
                ' strategy parameter names (TELRILIN_DIST_...), the same names Update_VWContourPoint
                ' reads from the strategy.
                Select Case oVWFeature.RoleName

                    Case Is = ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_PT1
                        CSVFeature.RoleName = "TELRILIN_DIST_PRE_PROBING_PT1"

                    Case Is = ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_PT2
                        CSVFeature.RoleName = "TELRILIN_DIST_PRE_PROBING_PT2"

                    Case Is = ClsVWFeature.ENUM_ROLE.TELRILIN_FORM_PT2 'erst die BKs
                        CSVFeature.RoleName = "TELRILIN_FORM_PT2"

                    Case Is = ClsVWFeature.ENUM_ROLE.TELRILIN_CORNER_PT
                        CSVFeature.RoleName = "TELRILIN_CORNER_PT"
                    Case Is = ClsVWFeature.ENUM_ROLE.TELRILIN_CORNER_PLN
                        CSVFeature.RoleName = "TELRILIN_CORNER_PLN"

                    Case Is = ClsVWFeature.ENUM_ROLE.TELRILIN_TNG_PT
                        CSVFeature.RoleName = "TELRILIN_TNG_PT"
                    Case Is = ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_CUT_PT
                        CSVFeature.RoleName = "TELRILIN_PRE_PROBING_CUT_PT"
                    Case Is = ClsVWFeature.ENUM_ROLE.TELRILIN_CUT_PT 'erst die BKs
                        CSVFeature.RoleName = "TELRILIN_CUT_PT"

                    Case Is = ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_MID_PT
                        CSVFeature.RoleName = "TELRILIN_PRE_PROBING_MID_PT"

                    Case Is = ClsVWFeature.ENUM_ROLE.TELRILIN_MID_TNG_PT 'erst die BKs
                        CSVFeature.RoleName = "TELRILIN_MID_TNG_PT"

                    Case Is = ClsVWFeature.ENUM_ROLE.TELRILIN_MID_PT
                        CSVFeature.RoleName = "TELRILIN_MID_PT"

                    Case Is = ClsVWFeature.ENUM_ROLE.TELRILIN_CORNER_TNG_PT
                        CSVFeature.RoleName = "TELRILIN_CORNER_TNG_PT"

                    Case Is = ClsVWFeature.ENUM_ROLE.TELRILIN_EDGE_MID_PT
                        CSVFeature.RoleName = "TELRILIN_EDGE_MID_PT"

                        ' Zusaetzliche Werte aus der Ini-Datei
                    Case Is = ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_TNG_PT
                        CSVFeature.RoleName = "TELRILIN_PRE_PROBING_TNG_PT"

                    Case Is = ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_FORM_PT1
                        CSVFeature.RoleName = "TELRILIN_PRE_PROBING_FORM_PT1" 'Werte aus der Ini-Datei

                    Case Is = ClsVWFeature.ENUM_ROLE.TELRILIN_FORM_PT1 'erst die BKs
                        CSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.const_point
                        ' Entfernung als Parameter des TELRILIN-Formpunkts (features_inspection_strategies.xml)
                        ' TELRILIN_FORM_PT1
                        ' TELRILIN_DIST_FORM_PT1 0
                        ' TELRILIN_DIST_PRE_PROBING_PT1
                        CSVFeature.RoleName = "TELRILIN_DIST_FORM_PT1"
                        ' Only the TELRILIN_FORM_PT1 feature carries the strategy. Its parameter names
                        ' must match those Update_VWContourPoint reads with
                        ' FindParamValueByRolename.
                        Dim cMst As New oCSV_MST
                        'bei Updates auch ContourPoint.New() anpassen!!!
                        ' beide Vanguard und Vanguard Plus VWBA, VWBD
                        Select Case MP
                            Case Is = "VWBA", "VWBD"
                                ' Width 6, three decimals, right-aligned: a numeric 2.5 gives "
                                ' 2.500" and 12.5 gives "12.500". A Distance held as a string is
                                ' only padded to six characters, not rounded.
                                cMst.ParamPairs.Add(New oParamPair("TELRILIN_DIST_FORM_PT1", String.Format("{0,6:0.000}", Me.DP1.Distance)))
                                cMst.ParamPairs.Add(New oParamPair("TELRILIN_DIST_PRE_PROBING_PT1", String.Format("{0,6:0.000}", Me.PPP1.Distance)))
                                cMst.ParamPairs.Add(New oParamPair("TELRILIN_DIST_FORM_PT2", String.Format("{0,6:0.000}", Me.DP2.Distance)))
                                cMst.ParamPairs.Add(New oParamPair("TELRILIN_DIST_PRE_PROBING_PT2", String.Format("{0,6:0.000}", Me.PPP2.Distance)))
                            Case Is = "VWBF"
                                cMst.ParamPairs.Add(New oParamPair("TELRILIN_DIST_FORM_PT1", String.Format("{0,6:0.000}", Me.DP1.Distance)))
                                cMst.ParamPairs.Add(New oParamPair("TELRILIN_DIST_PRE_PROBING_PT1", String.Format("{0,6:0.000}", Me.PPP1.Distance)))
                            Case Is = "VWBH"
                                cMst.ParamPairs.Add(New oParamPair("TELRILIN_DIST_FORM_PT1", String.Format("{0,6:0.000}", Me.DP1.Distance)))
                                cMst.ParamPairs.Add(New oParamPair("TELRILIN_DIST_PRE_PROBING_PT1", String.Format("{0,6:0.000}", Me.PPP1.Distance)))
                            Case Is = "VWBK"
                                cMst.ParamPairs.Add(New oParamPair("TELRILIN_DIST_FORM_PT_BK", String.Format("{0,6:0.000}", Me.DP1.Distance)))
                                cMst.ParamPairs.Add(New oParamPair("TELRILIN_DIST_PRE_PROBING_PT_BK", String.Format("{0,6:0.000}", Me.PPP1.Distance)))
                                cMst.ParamPairs.Add(New oParamPair("TELRILIN_OFFSET_PROBING_PT", String.Format("{0,6:0.000}", Me.DP2.Distance)))
                            Case Is = "VWBM"
                                cMst.ParamPairs.Add(New oParamPair("TELRILIN_DIST_FORM_PT1", String.Format("{0,6:0.000}", Me.DP1.Distance)))
                                cMst.ParamPairs.Add(New oParamPair("TELRILIN_DIST_PRE_PROBING_PT1", String.Format("{0,6:0.000}", Me.PPP1.Distance)))
                                cMst.ParamPairs.Add(New oParamPair("TELRILIN_DIST_FORM_PT2", String.Format("{0,6:0.000}", Me.DP2.Distance)))
                                cMst.ParamPairs.Add(New oParamPair("TELRILIN_DIST_PRE_PROBING_PT2", String.Format("{0,6:0.000}", Me.PPP2.Distance)))
                            Case Is = "VWBN"
                                cMst.ParamPairs.Add(New oParamPair("TELRILIN_DIST_FORM_PT1", String.Format("{0,6:0.000}", Me.DP1.Distance)))
                                ' The pre-probing distances are fixed here rather than taken from
                                ' PPP1 and PPP2; the Integer 3 formats as " 3.000".
                                cMst.ParamPairs.Add(New oParamPair("TELRILIN_DIST_PRE_PROBING_PT1", String.Format("{0,6:0.000}", 3)))
                                cMst.ParamPairs.Add(New oParamPair("TELRILIN_DIST_FORM_PT2", String.Format("{0,6:0.000}", Me.DP2.Distance)))
                                cMst.ParamPairs.Add(New oParamPair("TELRILIN_DIST_PRE_PROBING_PT2", String.Format("{0,6:0.000}", 3)))
                            Case Is = "VWBP"
                                cMst.ParamPairs.Add(New oParamPair("TELRILIN_DIST_FORM_PT1", String.Format("{0,6:0.000}", Me.DP1.Distance)))
                                cMst.ParamPairs.Add(New oParamPair("TELRILIN_DIST_PRE_PROBING_PT1", String.Format("{0,6:0.000}", Me.PPP1.Distance)))
                            Case Else
                                Throw New Exception("Not yet supported: " + MP)
                        End Select
                        ' RMeas.IDExport is filled only here, in the TELRILIN_FORM_PT1 branch.
                        ' Write_ToCSVFile reads it, so Convert_ToCSV_OPR must run before the CSV
                        ' export or the TELRILIN_MEASURE_REF pair is left out.
                        If Me.RMeas.Type = oRMEAS.RMEAS_TYPE.RMEAS_SINGLE Then
                            Me.RMeas.IDExport = Me.RMeas.ID
                        ElseIf Me.RMeas.Type = oRMEAS.RMEAS_TYPE.RMEAS_MULTI Then
                            ' For RMEAS_MULTI each non-empty axis overwrites the one before, so Z
                            ' wins over Y and Y over X. For example, IDX "P1", IDY empty and IDZ
                            ' "P3" export "P3".
                            If Not String.IsNullOrEmpty(Me.RMeas.IDX) Then
                                Me.RMeas.IDExport = Me.RMeas.IDX
                            End If
                            If Not String.IsNullOrEmpty(Me.RMeas.IDY) Then
                                Me.RMeas.IDExport = Me.RMeas.IDY
                            End If
                            If Not String.IsNullOrEmpty(Me.RMeas.IDZ) Then
                                Me.RMeas.IDExport = Me.RMeas.IDZ
                            End If
                        End If

                        If Not String.IsNullOrEmpty(Me.RMeas.IDExport) Then

                            ' Cuts a toolkit reference back to its item name.
                            ' Update_VWContourPoint writes references as "<command>.ITEM[<id>]",
                            ' so "C1.ITEM[P7]" splits on the brackets into "C1.ITEM", "P7" and "".
                            ' Three parts leave "P7", while a plain "P7" gives one part and stays
                            ' unchanged.
                            Dim parts = Me.RMeas.IDExport.Split("["c, "]"c)

                            ' Ensure exactly three parts
                            If parts.Length = 3 Then
                                Me.RMeas.IDExport = parts(1)
                            End If

                            ' IDExport is a string and is stored as it is, without padding.
                            cMst.ParamPairs.Add(New oParamPair("TELRILIN_MEASURE_REF", Me.RMeas.IDExport))
                        End If
                        CSVFeature.MST = cMst
                End Select
                i_OPR.FeatureInExecutionOrder.Add(CSVFeature)
            Next
            'CSV OPR.CSVFeature should be converted from DP1 ?
            i_OPR.CSVFeature = DP1.Convert_ToCSVFeature(Me)

            ' DP1 must exist by now, because the OPR's own CSVFeature was just converted from it.
            ' A _PlaneCnt of -1 means no slice plane is built. Otherwise the ByRef counter goes up
            ' by one for each matching contour ID and numbers the new plane.
            If _PlaneCnt <> -1 Then
                'it is creating a the wizard, check if it possible to add.
                Dim rc = New Regex(ProcessThePPCommands.SharedPattern.RegexPattern.PatternVWMP)
                Dim sPlaneID As String = ID
                If rc.Matches(ID).Count > 0 Then
                    'it is contour point
                    _PlaneCnt += 1
                    'se collect, el analisis en ProcessIPP.ADD
                    'iSymCnt refers only A, D and N, P also
                    Dim sPlaneIDPartial As String = ID.Substring(1, 4)   ' as BA, BF, BH, BK, BM, BN, BP, for plane BD is not valid
                    Dim SNewPlane As New ClsCSVFeature
                    ' ID.Substring(1, 4) takes characters two to five of the ID. For an ID such as
                    ' "xABCDyz" and a counter of 0, this gives "EABCD0001_____". An ID shorter
                    ' than five characters throws.
                    SNewPlane.CSVFeatureName = "E" + sPlaneIDPartial + _PlaneCnt.ToString.PadLeft(4, "0"c) + "_____"
                    'save the information in the Auxiliar CSV_Feature.
                    SNewPlane.X = Me.SliceCADPlane.X.ToString(sCoordFormat)
                    ' Like X, these use Double.ToString with F3 or F6 in the current culture, so
                    ' 12.3456 is written as 12.346 or 12,346 depending on the machine's decimal
                    ' separator.
                    SNewPlane.Y = Me.SliceCADPlane.Y.ToString(sCoordFormat)
                    SNewPlane.Z = Me.SliceCADPlane.Z.ToString(sCoordFormat)
                    SNewPlane.I = Me.SliceCADPlane.I.ToString(sVectFormat)
                    SNewPlane.J = Me.SliceCADPlane.J.ToString(sVectFormat)
                    SNewPlane.K = Me.SliceCADPlane.K.ToString(sVectFormat)
                    SNewPlane.Thick = String.Empty
                    SNewPlane.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_plane_feature
                    SNewPlane.CSVFeatureType = "PLN"
                    'Save temp plane.
                    Me.SliceCADPlaneCSVFeature = SNewPlane
                    Me.SliceCADPlaneID = SNewPlane.CSVFeatureName
                    'Create PLN
                    i_OPR.CSVFeature.SectionCutPlane = SNewPlane
                    'Mark the FEA with its PLN as Symmetrical
                    If IsSymmetrical Then
                        ' The plane's layer follows the contour: "1" when symmetrical, otherwise
                        ' "0", the same values the IsSymmetrical setter gives PPP1 and PPP2.
                        i_OPR.CSVFeature.SectionCutPlane.Layer = "1"
                    Else
                        i_OPR.CSVFeature.SectionCutPlane.Layer = "0"
                    End If

                End If
            End If

            ' Every point is marked as measured inside a contour. Update_VWContourPoint relies on
            ' this flag to resolve a relative-measure reference through the OPR's command name.
            If VerifyIf.IsVWContourPoint(MP) Then
                i_OPR.OperationType = "TELRILIN_EDGE"
                For Each _Item In i_OPR.FeatureInExecutionOrder
                    _Item.IsMeasuredAsFeatureInsideAContourPoint = True
                Next
            End If

            ' Strategy should be set or demanded later ?
            i_OPR.IsSymmetrical = IsSymmetrical

            i_OPR.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.Konturpunkt

            bAns = i_OPR
        Catch ex As Exception
            MessageBox.Show(ex.Message, NameOf(Convert_ToCSV_OPR) + "()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

        Return bAns
    End Function

    ''' <summary>
    ''' Do not convert the OPR from here, the parents is a Automatic CSV OPR FEA, take care with the DP1
    ''' </summary>
    ''' <param name="Parent">the CSV Automatic Contour OP</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Convert_ToCSVFeature(Parent As Object, Optional ByRef _PlaneCnt As Integer = -1) As ClsCSVFeature Implements IVWFeature.Convert_ToCSVFeature
        ' Delegates to DP1, which must be set; _PlaneCnt is not used here.
        Return DP1.Convert_ToCSVFeature(Parent)
    End Function

    ''' <summary>
    ''' Ergänzt ein sinnvolles Feature hinzu
    ''' </summary>
    ''' <param name="CSVFeature">ref to the new CSVFeature</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Create_FromCSVFeature(CSVFeature As ClsCSVFeature) As IVWFeature Implements IVWFeature.Create_FromCSVFeature
        Return Nothing
    End Function

    Private Function ReadTheSafeMovePointForAContourFeature(Cmd As PCDLRN.Command) As oPoint
        Dim bAns As oPoint = Nothing
        Try
            ' A blank coordinate keeps oPoint's default value. CDbl parses with the current
            ' culture, the same culture CStr uses in WriteTheSafeMovePointForAContourFeature. On
            ' any failure the error is shown and Nothing is returned.
            Dim SafeMovePnt As New oPoint
            Dim s As String

            'SafeMovePnt
            s = CStr(Cmd.GetToolkitData("SafeMovePnt.X"))

            Dim strX As String = CStr(Cmd.GetToolkitData("SafeMovePnt.X"))
            Dim strY As String = CStr(Cmd.GetToolkitData("SafeMovePnt.Y"))
            Dim strZ As String = CStr(Cmd.GetToolkitData("SafeMovePnt.Z"))

            If Not String.IsNullOrWhiteSpace(strX) Then
                SafeMovePnt.X = CDbl(strX)
            End If
            If Not String.IsNullOrWhiteSpace(strY) Then
                SafeMovePnt.Y = CDbl(strY)
            End If
            If Not String.IsNullOrWhiteSpace(strZ) Then
                SafeMovePnt.Z = CDbl(strZ)
            End If

            ' used for Plausi Window 10.7.2023
            _PropertiesStringList.Add("SafeMovePnt.X = " + CStr(SafeMovePnt.X))
            _PropertiesStringList.Add("SafeMovePnt.Y = " + CStr(SafeMovePnt.Y))
            _PropertiesStringList.Add("SafeMovePnt.Z = " + CStr(SafeMovePnt.Z))

            bAns = SafeMovePnt
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ReadTheSafeMovePointForAContourFeature", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
        Return bAns
    End Function

    Private Function WriteTheSafeMovePointForAContourFeature(SafeMovePnt As ProcessINSFile.oXYZ, ByRef Cmd As PCDLRN.Command) As Boolean
        Dim bAns As Boolean = False
        Try
            ' CStr formats with the current culture, the same one CDbl uses when the point is read
            ' back.
            Cmd.PutToolkitData(CStr(SafeMovePnt.X), "SafeMovePnt.X")
            Cmd.PutToolkitData(CStr(SafeMovePnt.Y), "SafeMovePnt.Y")
            Cmd.PutToolkitData(CStr(SafeMovePnt.Z), "SafeMovePnt.Z")
            bAns = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "WriteTheSafeMovePointForAContourFeature", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
        Return bAns
    End Function

    ''' <summary>
    ''' Changes the Point for a VWPoint inside a Contour fature
    ''' </summary>
    ''' <param name="sFeatureID"></param>
    ''' <param name="sSuffix"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Create_IDFromTempPoint(ByVal sFeatureID As String, ByVal sParentFeatureID As String, ByVal sSuffix As String) As String
        ' Only IDs starting with "Temp" (case-sensitive) are replaced. For example, "Temp3" with
        ' parent "P100" and suffix "_01" becomes "P100_01"; other IDs pass through unchanged. An
        ' ID of Nothing throws, shows the error and returns Nothing.
        Dim bAns As String = sFeatureID
        Try
            'Create Points for the Feature
            If sFeatureID.StartsWith("Temp") Then
                'Damit bekommt jeder punkt direkt den Namen des Kontur punktes + Suffix
                'Also oft mit BA_01, oft ohne _01
                bAns = sParentFeatureID + sSuffix
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, NameOf(VWContourPoint) + " - " + NameOf(Create_IDFromTempPoint) + "()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return bAns
    End Function

    ''' <summary>
    ''' Creates the List_FeatureInExecutionOrder for a Vanguard-Feature which includes more than one Point
    ''' just for EDGE VanguardFeatures
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateList_FeatureInExecutionOrder(ByVal sTKFeatureType As String)
        Try
            ' Cleared first so repeated calls rebuild the order. For an unknown type the list
            ' stays empty after the message.
            ExecutionOrder.Clear()

            'Calc ID of the new VWPoints
            Dim iVertextPointCreationAlgorithmBuiltIn() As String = New String() {}

            Dim iVertextPointCreationAlgorithmBuiltInClass() As String = New String() {}
            Dim iVertextPointCreationAlgorithm() As String

            Dim sVWType As String = String.Empty

            ' Both the short form (VWBA) and the strategy form (TELRILIN_BA) are accepted, except VWBD,
            ' which matches only its short form.
            Select Case sTKFeatureType
                Case Is = "VWBA", "TELRILIN_BA" ' #HASH_FROM_6! consider full names such as VW_BA_1003, to simplify comparing ! etc for other
                    'für die Berechnung der center zb: VWBA
                    'wird ein vorab gesammelter Punkt benötigt der nicht so heißt wie die feature doppelt ist
                    sVWType = "VWBA"
                    iVertextPointCreationAlgorithmBuiltInClass = New String() {
                        "TELRILIN_PRE_PROBING_PT1",
                        "TELRILIN_PRE_PROBING_PT2",
                        "TELRILIN_FORM_PT1",
                        "TELRILIN_FORM_PT2"
                    }
                    iVertextPointCreationAlgorithm = New String() {
                        "TELRILIN_PRE_PROBING_PT1",
                        "TELRILIN_PRE_PROBING_PT2",
                        "TELRILIN_FORM_PT1",
                        "TELRILIN_FORM_PT2"
                    }

                    If PPP1 IsNot Nothing Then
                        ExecutionOrder.Add(PPP1)
                        PPP1.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_PT1
                        ' DP1.ID is evaluated even when the ID is kept, so DP1 must be set
                        ' whenever PPP1 is. The same holds for DP2 wherever PPP2 takes its name
                        ' from DP2.
                        PPP1.ID = Create_IDFromTempPoint(PPP1.ID, DP1.ID, "_01")
                    End If
                    If PPP2 IsNot Nothing Then
                        ExecutionOrder.Add(PPP2)
                        PPP2.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_PT2
                        PPP2.ID = Create_IDFromTempPoint(PPP2.ID, DP2.ID, "_01")
                    End If
                    If DP1 IsNot Nothing Then
                        ExecutionOrder.Add(DP1)
                        DP1.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_FORM_PT1
                    End If
                    If DP2 IsNot Nothing Then
                        ExecutionOrder.Add(DP2)
                        DP2.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_FORM_PT2
                    End If
                Case Is = "VWBF", "TELRILIN_BF" 'Hier immer vorsicht da BF -> Beyond Form
                    ' add specific VB1 Load Localization
                    sVWType = "VWBF"
                    iVertextPointCreationAlgorithmBuiltInClass = New String() {
                        "TELRILIN_PRE_PROBING_TNG_PT",
                        "TELRILIN_PRE_PROBING_FORM_PT1",
                        "TELRILIN_TNG_PT",
                        "TELRILIN_FORM_PT1"
                    }
                    iVertextPointCreationAlgorithm = New String() {
                        "TELRILIN_TNG_PT",
                        "TELRILIN_FORM_PT1"
                    }
                    If PPP1 IsNot Nothing Then
                        ExecutionOrder.Add(PPP1)
                        PPP1.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_TNG_PT
                        ' For VWBF the T1 to T3 fields of both PPP points are cleared each time
                        ' the order is built.
                        PPP1.ID = Create_IDFromTempPoint(PPP1.ID, DP1.ID, "_01")

                        'Vanguard Components
                        PPP1.T1 = String.Empty
                        PPP1.T2 = String.Empty
                        PPP1.T3 = String.Empty

                    End If
                    If PPP2 IsNot Nothing Then
                        ExecutionOrder.Add(PPP2)
                        PPP2.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_FORM_PT1
                        PPP2.ID = Create_IDFromTempPoint(PPP2.ID, DP2.ID, "_01")

                        'Vanguard Components
                        PPP2.T1 = String.Empty
                        PPP2.T2 = String.Empty
                        PPP2.T3 = String.Empty


                    End If
                    If DP1 IsNot Nothing Then
                        ExecutionOrder.Add(DP1)
                        DP1.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_TNG_PT
                    End If
                    If DP2 IsNot Nothing Then
                        ExecutionOrder.Add(DP2)
                        DP2.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_FORM_PT1
                    End If
                Case Is = "VWBK", "TELRILIN_BK"
                    sVWType = "VWBK"
                    iVertextPointCreationAlgorithmBuiltInClass = New String() {
                        "TELRILIN_PRE_PROBING_PT1",
                        "TELRILIN_PRE_PROBING_CUT_PT",
                        "TELRILIN_FORM_PT1",
                        "TELRILIN_CUT_PT"
                    }
                    iVertextPointCreationAlgorithm = New String() {
                        "TELRILIN_PRE_PROBING_PT1",
                        "TELRILIN_CUT_PT",
                        "TELRILIN_FORM_PT1"
                    }

                    If PPP1 IsNot Nothing Then
                        ExecutionOrder.Add(PPP1)
                        PPP1.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_PT1
                        PPP1.ID = Create_IDFromTempPoint(PPP1.ID, DP1.ID, "_01")
                    End If
                    If PPP2 IsNot Nothing Then
                        ExecutionOrder.Add(PPP2)
                        PPP2.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_CUT_PT
                        PPP2.ID = Create_IDFromTempPoint(PPP2.ID, DP2.ID, "_01")
                    End If
                    If DP1 IsNot Nothing Then
                        ExecutionOrder.Add(DP1)
                        DP1.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_FORM_PT1
                    End If
                    If DP2 IsNot Nothing Then
                        ExecutionOrder.Add(DP2)
                        DP2.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_CUT_PT
                    End If
                Case Is = "VWBH", "TELRILIN_BH"
                    sVWType = "VWBH"
                    iVertextPointCreationAlgorithmBuiltInClass = New String() {
                        "TELRILIN_PRE_PROBING_PT1",
                        "TELRILIN_PRE_PROBING_MID_PT",
                        "TELRILIN_FORM_PT1",
                        "TELRILIN_MID_PT",
                        "TELRILIN_TNG_PT",
                        "TELRILIN_MID_TNG_PT"
                    }
                    iVertextPointCreationAlgorithm = New String() {
                        "TELRILIN_PRE_PROBING_PT1",
                        "TELRILIN_MID_PT",
                        "TELRILIN_FORM_PT1"
                    }

                    If PPP1 IsNot Nothing Then
                        ExecutionOrder.Add(PPP1)
                        PPP1.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_PT1
                        PPP1.ID = Create_IDFromTempPoint(PPP1.ID, DP1.ID, "_01")
                    End If
                    If PPP2 IsNot Nothing Then
                        ExecutionOrder.Add(PPP2)
                        PPP2.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_MID_PT
                        PPP2.ID = Create_IDFromTempPoint(PPP2.ID, DP2.ID, "_01")
                    End If
                    If DP1 IsNot Nothing Then
                        ExecutionOrder.Add(DP1)
                        DP1.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_FORM_PT1
                    End If
                    If DP2 IsNot Nothing Then
                        ExecutionOrder.Add(DP2)
                        DP2.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_MID_PT
                    End If
                    ' A skipped DP3 or DP4 stays out of the order and keeps its previous role
                    ' name.
                    If DP3 IsNot Nothing AndAlso Not DP3.Skip Then
                        ExecutionOrder.Add(DP3)
                        DP3.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_TNG_PT
                    End If
                    If DP4 IsNot Nothing AndAlso Not DP4.Skip Then
                        ExecutionOrder.Add(DP4)
                        DP4.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_MID_TNG_PT
                    End If
                Case Is = "VWBN", "TELRILIN_BN"
                    sVWType = "VWBN"
                    iVertextPointCreationAlgorithmBuiltInClass = New String() {
                        "TELRILIN_PRE_PROBING_PT1",
                        "TELRILIN_PRE_PROBING_PT2",
                        "TELRILIN_FORM_PT2",
                        "TELRILIN_TNG_PT",
                        "TELRILIN_FORM_PT1",
                        "TELRILIN_CORNER_TNG_PT",
                        "TELRILIN_CORNER_PLN"
                    }
                    iVertextPointCreationAlgorithm = New String() {
                        "TELRILIN_PRE_PROBING_PT1",
                        "TELRILIN_PRE_PROBING_PT2",
                        "TELRILIN_FORM_PT2",
                        "TELRILIN_TNG_PT",
                        "TELRILIN_FORM_PT1",
                        "TELRILIN_CORNER_PLN"
                    }
                    ' Eine neue Ecke wird durch 3 Punkte gemacht PPP1, DP1(FP2), PPP2(FP1), DP3(Tng), DP2(FP2), DP4(Tng)
                    If PPP1 IsNot Nothing Then
                        ' VWBN puts DP2 and DP3 before DP1 in the order, and PPP2 takes its name
                        ' from DP1 with "_02" rather than from DP2.
                        ExecutionOrder.Add(PPP1)
                        PPP1.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_PT1
                        PPP1.ID = Create_IDFromTempPoint(PPP1.ID, DP1.ID, "_01")
                    End If
                    If PPP2 IsNot Nothing Then
                        ExecutionOrder.Add(PPP2)
                        PPP2.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_PT2
                        PPP2.ID = Create_IDFromTempPoint(PPP2.ID, DP1.ID, "_02")

                    End If
                    If DP2 IsNot Nothing Then
                        ExecutionOrder.Add(DP2)
                        DP2.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_FORM_PT2
                    End If
                    If DP3 IsNot Nothing Then
                        ExecutionOrder.Add(DP3)
                        DP3.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_TNG_PT
                    End If
                    If DP1 IsNot Nothing Then
                        ExecutionOrder.Add(DP1)
                        DP1.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_FORM_PT1
                    End If
                    If DP4 IsNot Nothing Then
                        ExecutionOrder.Add(DP4)
                        DP4.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_CORNER_TNG_PT
                    End If
                    ' A missing DP5 is created here from DP4's THEO position and vector, named
                    ' DP1.ID + "_03", and stored in DP5, so the object keeps it after this call.
                    If DP5 Is Nothing AndAlso DP4 IsNot Nothing AndAlso DP1 IsNot Nothing Then
                        DP5 = New ClsVWFeature
                        DP5.MP = MP
                        DP5.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_CORNER_PLN
                        DP5.Layer = Layer
                        DP5.Symmetrical = CStr(IsSymmetrical)
                        DP5.ID = DP1.ID + "_03"

                        DP5.THEO.X = DP4.THEO.X
                        DP5.THEO.Y = DP4.THEO.Y
                        DP5.THEO.Z = DP4.THEO.Z
                        DP5.THEO.I = DP4.THEO.I
                        DP5.THEO.J = DP4.THEO.J
                        DP5.THEO.K = DP4.THEO.K
                        ExecutionOrder.Add(DP5)
                    End If
                Case Is = "VWBM", "TELRILIN_BM"
                    sVWType = "VWBM"
                    iVertextPointCreationAlgorithmBuiltInClass = New String() {
                        "TELRILIN_PRE_PROBING_PT1",
                        "TELRILIN_PRE_PROBING_PT2",
                        "TELRILIN_FORM_PT1",
                        "TELRILIN_FORM_PT2",
                        "TELRILIN_TNG_PT"
                    }
                    iVertextPointCreationAlgorithm = New String() {
                        "TELRILIN_PRE_PROBING_PT1",
                        "TELRILIN_PRE_PROBING_PT2",
                        "TELRILIN_FORM_PT1",
                        "TELRILIN_FORM_PT2",
                        "TELRILIN_TNG_PT"
                    }

                    If PPP1 IsNot Nothing Then
                        ExecutionOrder.Add(PPP1)
                        PPP1.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_PT1
                        PPP1.ID = Create_IDFromTempPoint(PPP1.ID, DP1.ID, "_01")
                    End If
                    If PPP2 IsNot Nothing Then
                        ExecutionOrder.Add(PPP2)
                        PPP2.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_PT2
                        ' As for VWBN, PPP2 takes DP1's ID with "_02".
                        PPP2.ID = Create_IDFromTempPoint(PPP2.ID, DP1.ID, "_02")

                    End If
                    If DP1 IsNot Nothing Then
                        ExecutionOrder.Add(DP1)
                        DP1.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_FORM_PT1
                    End If
                    If DP2 IsNot Nothing Then
                        ExecutionOrder.Add(DP2)
                        DP2.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_FORM_PT2
                    End If
                    If DP3 IsNot Nothing Then
                        ExecutionOrder.Add(DP3)
                        DP3.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_TNG_PT
                    End If
                Case Is = "VWBP", "TELRILIN_BP"
                    sVWType = "VWBP"
                    iVertextPointCreationAlgorithmBuiltInClass = New String() {
                        "TELRILIN_PRE_PROBING_PT1",
                        "TELRILIN_PRE_PROBING_MID_PT",
                        "TELRILIN_FORM_PT1",
                        "TELRILIN_MID_PT",
                        "TELRILIN_TNG_PT",
                        "TELRILIN_MID_TNG_PT",
                        "TELRILIN_EDGE_MID_PT"
                    }
                    iVertextPointCreationAlgorithm = New String() {
                        "TELRILIN_PRE_PROBING_PT1",
                        "TELRILIN_MID_PT",
                        "TELRILIN_FORM_PT1",
                        "TELRILIN_EDGE_MID_PT"
                    }

                    If PPP1 IsNot Nothing Then
                        ExecutionOrder.Add(PPP1)
                        PPP1.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_PT1
                        PPP1.ID = Create_IDFromTempPoint(PPP1.ID, DP1.ID, "_01")
                    End If
                    If PPP2 IsNot Nothing Then
                        ExecutionOrder.Add(PPP2)
                        PPP2.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_PT2
                        PPP2.ID = Create_IDFromTempPoint(PPP2.ID, DP2.ID, "_01")
                    End If
                    If DP1 IsNot Nothing Then
                        ExecutionOrder.Add(DP1)
                        DP1.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_FORM_PT1
                    End If
                    If DP2 IsNot Nothing Then
                        ExecutionOrder.Add(DP2)
                        DP2.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_MID_PT
                    End If
                    If DP3 IsNot Nothing AndAlso Not DP3.Skip Then
                        ExecutionOrder.Add(DP3)
                        DP3.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_TNG_PT
                    End If
                    If DP4 IsNot Nothing AndAlso Not DP4.Skip Then
                        ExecutionOrder.Add(DP4)
                        DP4.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_MID_TNG_PT
                    End If
                    'wo ist der ursprüngliche EDGE_MID_PT
                    If DP5 IsNot Nothing Then
                        ExecutionOrder.Add(DP5)
                        DP5.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_EDGE_MID_PT
                    End If
                Case Is = "VWBD"
                    ' add specific VB1 Load Localization symmetrical
                    sVWType = "VWBD"
                    iVertextPointCreationAlgorithmBuiltInClass = New String() {
                        "TELRILIN_PRE_PROBING_PT1",
                        "TELRILIN_PRE_PROBING_PT2",
                        "TELRILIN_FORM_PT1",
                        "TELRILIN_FORM_PT2",
                        "TELRILIN_CORNER_PT"
                    }
                    iVertextPointCreationAlgorithm = New String() {
                        "TELRILIN_PRE_PROBING_PT1",
                        "TELRILIN_PRE_PROBING_PT2",
                        "TELRILIN_FORM_PT1",
                        "TELRILIN_FORM_PT2",
                        "TELRILIN_CORNER_PT"
                    }

                    If PPP1 IsNot Nothing Then
                        ExecutionOrder.Add(PPP1)
                        PPP1.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_PT1
                        PPP1.ID = Create_IDFromTempPoint(PPP1.ID, DP1.ID, "_01")
                    End If
                    If PPP2 IsNot Nothing Then
                        ExecutionOrder.Add(PPP2)
                        PPP2.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_PRE_PROBING_PT2
                        PPP2.ID = Create_IDFromTempPoint(PPP2.ID, DP2.ID, "_01")
                    End If
                    If DP1 IsNot Nothing Then
                        ExecutionOrder.Add(DP1)
                        DP1.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_FORM_PT1
                    End If
                    If DP2 IsNot Nothing Then
                        ExecutionOrder.Add(DP2)
                        DP2.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_FORM_PT2
                    End If
                    If DP3 IsNot Nothing AndAlso Not DP3.Skip Then
                        ExecutionOrder.Add(DP3)
                        DP3.RoleName = ClsVWFeature.ENUM_ROLE.TELRILIN_CORNER_PT
                    End If
                Case Else
                    MessageBox.Show("Not yet supported:" & sTKFeatureType + vbCrLf + vbCrLf + NameOf(CreateList_FeatureInExecutionOrder) + "()", NameOf(VWContourPoint), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message, NameOf(VWContourPoint) + " - " + NameOf(CreateList_FeatureInExecutionOrder) + "()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Gets the T1 Info
    ''' </summary>
    ''' <param name="cmd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ReadTheRPSComment(cmd As PCDLRN.Command) As String
        Dim sMethodname As String = String.Format(System.Globalization.CultureInfo.CurrentCulture, "{0} - {1}", NameOf(VWContourPoint), NameOf(ReadTheRPSComment))
        Dim bAns As String = String.Empty
        Try
            ' First rereads the whole object from cmd, replacing all points. The search then
            ' returns the first T1, T2 or T3 containing "RPS_" in any case, checking DP1 before
            ' DP2 and so on. DP3 to DP5 are skipped when Nothing; reaching DP1 or DP2 as Nothing
            ' shows the error and returns an empty string.
            Read_VWContourPoint_FromCommand(cmd)
            'Go through All Points and get T1, if start with RPS, take it
            If (Not String.IsNullOrEmpty(DP1.T1)) AndAlso (DP1.T1.ToUpper.Contains("RPS_")) Then
                bAns = DP1.T1
            ElseIf (Not String.IsNullOrEmpty(DP1.T2)) AndAlso (DP1.T2.ToUpper.Contains("RPS_")) Then
                bAns = DP1.T2
            ElseIf (Not String.IsNullOrEmpty(DP1.T3)) AndAlso (DP1.T3.ToUpper.Contains("RPS_")) Then
                bAns = DP1.T3
            ElseIf (Not String.IsNullOrEmpty(DP2.T1)) AndAlso (DP2.T1.ToUpper.Contains("RPS_")) Then
                bAns = DP2.T1
            ElseIf (Not String.IsNullOrEmpty(DP2.T2)) AndAlso (DP2.T2.ToUpper.Contains("RPS_")) Then
                bAns = DP2.T2
            ElseIf (Not String.IsNullOrEmpty(DP2.T3)) AndAlso (DP2.T3.ToUpper.Contains("RPS_")) Then
                bAns = DP2.T3
            ElseIf DP3 IsNot Nothing AndAlso (Not String.IsNullOrEmpty(DP3.T1)) AndAlso (DP3.T1.ToUpper.Contains("RPS_")) Then
                bAns = DP3.T1
            ElseIf DP3 IsNot Nothing AndAlso (Not String.IsNullOrEmpty(DP3.T2)) AndAlso (DP3.T2.ToUpper.Contains("RPS_")) Then
                bAns = DP3.T2
            ElseIf DP3 IsNot Nothing AndAlso (Not String.IsNullOrEmpty(DP3.T3)) AndAlso (DP3.T3.ToUpper.Contains("RPS_")) Then
                bAns = DP3.T3
            ElseIf DP4 IsNot Nothing AndAlso (Not String.IsNullOrEmpty(DP4.T1)) AndAlso (DP4.T1.ToUpper.Contains("RPS_")) Then
                bAns = DP4.T1
            ElseIf DP4 IsNot Nothing AndAlso (Not String.IsNullOrEmpty(DP4.T2)) AndAlso (DP4.T2.ToUpper.Contains("RPS_")) Then
                bAns = DP4.T2
            ElseIf DP4 IsNot Nothing AndAlso (Not String.IsNullOrEmpty(DP4.T3)) AndAlso (DP4.T3.ToUpper.Contains("RPS_")) Then
                bAns = DP4.T3
            ElseIf DP5 IsNot Nothing AndAlso (Not String.IsNullOrEmpty(DP5.T1)) AndAlso (DP5.T1.ToUpper.Contains("RPS_")) Then
                bAns = DP5.T1
            ElseIf DP5 IsNot Nothing AndAlso (Not String.IsNullOrEmpty(DP5.T2)) AndAlso (DP5.T2.ToUpper.Contains("RPS_")) Then
                bAns = DP5.T2
            ElseIf DP5 IsNot Nothing AndAlso (Not String.IsNullOrEmpty(DP5.T3)) AndAlso (DP5.T3.ToUpper.Contains("RPS_")) Then
                bAns = DP5.T3
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, sMethodname, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bAns
    End Function

    Private Function Read_RMEASFromOPR(ByRef OPR As CSV_OPR) As Boolean
        Dim bAns As Boolean = False
        Try
            ' Me.OPR is replaced even by Nothing. RMeas becomes a single reference only when the
            ' strategy has a TELRILIN_MEASURE_REF parameter; otherwise it keeps its previous values.
            Me.OPR = OPR

            If OPR IsNot Nothing AndAlso OPR.CSVFeature IsNot Nothing AndAlso OPR.CSVFeature.MST IsNot Nothing Then
                Dim MP_MEAS_REF As oParamPair = OPR.CSVFeature.MST.FindParamPairByRolename("TELRILIN_MEASURE_REF")
                If MP_MEAS_REF IsNot Nothing Then
                    Me.RMeas.Type = oRMEAS.RMEAS_TYPE.RMEAS_SINGLE
                    Me.RMeas.ID = MP_MEAS_REF.ParamValue
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, NameOf(VWContourPoint) + " - " + NameOf(Read_RMEASFromOPR) + "()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bAns
    End Function

    ''' <summary>
    ''' IPP Content Analyze Function - Used for Testing and Error Correction
    ''' </summary>
    ''' <param name="cmd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetStringListOfProperties(cmd As PCDLRN.Command) As List(Of String)
        Dim bAns As New List(Of String)
        Try
            ' This constructor clears the new instance's list first, so the result holds what the
            ' following read appends.
            Dim VWCP As New VWContourPoint(String.Empty, Nothing)
            If VWCP.Read_VWContourPoint_FromCommand(cmd) Then
                ' Hands back the instance's list itself, not a copy.
                bAns = VWCP._PropertiesStringList
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, NameOf(GetStringListOfProperties), MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
        Return bAns
    End Function


    Public Shared Sub RecurseProperties(ByVal o As Object, ByVal level As Integer)
        ' Loop through all properties of the object, printing.
        For Each p As PropertyInfo In o.[GetType]().GetProperties()
            ' Ignore indexed properties.
            If 0 < p.GetIndexParameters().Length Then
                ' Indexed properties need index arguments for GetValue, so they are skipped.
                Continue For
            End If
            ' Indent two spaces per recursion level.
            Console.Write(New String(" "c, 2 * level))
            ' Print name and value of property (unless it's null).
            Console.Write(p.Name)
            Console.Write(" = ")
            Dim pvalue As Object = p.GetValue(o, Nothing)
            If pvalue Is Nothing Then
                Console.WriteLine("<null>")
            ElseIf IsMyOwnType(p.PropertyType) Then
                ' Recurse, indenting subsequent lines more.
                Console.WriteLine("<object>")
                ' Only properties whose type is defined in this assembly are expanded further; all
                ' others print through ToString.
                RecurseProperties(pvalue, level + 1)
            Else
                ' Base case -- simple type.
                Console.WriteLine(pvalue.ToString())
            End If
        Next
    End Sub

    Public Shared Function IsMyOwnType(ByVal t As Type) As Boolean
        ' Is the type defined in this assembly?
        Return t.Assembly Is Assembly.GetExecutingAssembly()
    End Function

    ''' <summary>
    ''' Write ToCSVFile - Export Command, Used when Exporting the Automatic CSV from the IPP File
    ''' </summary>
    ''' <param name="locCSVWriter"></param>
    ''' <param name="TELRILIN_DefaultParams"></param>
    ''' <param name="VWCP"></param>
    ''' <param name="iTG"></param>
    ''' <param name="iMST"></param>
    ''' <param name="CSVSettings"></param>
    ''' <returns></returns>
    Public Shared Function Write_ToCSVFile(ByRef locCSVWriter As IO.StreamWriter, TELRILIN_DefaultParams As oAllDefaults_TELRILIN, VWCP As VWContourPoint, ByRef iTG As Integer, ByRef iMST As Integer, CSVSettings As oCSVSettings) As Boolean
        Dim bAns As Boolean = False
        Try

            ' MP must be in the short form: "VWBA" gives "BA", while "TELRILIN_BA" gives "G_" and ends
            ' in the Case Else exception.
            Dim sNewMP As String = VWCP.MP.Substring(2, 2)

            Dim sRMSTN As String
            Dim iEXTRATG As Integer = 0
            Dim RMEASString As String = String.Empty

            Select Case sNewMP
                Case Is = "BA"

                    Dim DefGR As New BA(VWCP)

                    ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCP.DP2, TELRILIN_DefaultParams, iTG, CSVSettings, Nothing, Nothing)
                    ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCP.PPP1, TELRILIN_DefaultParams, iTG, CSVSettings, Nothing, Nothing)
                    ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCP.PPP2, TELRILIN_DefaultParams, iTG, CSVSettings, Nothing, Nothing)
                    If VWCP.RMeas IsNot Nothing AndAlso Not String.IsNullOrEmpty(VWCP.RMeas.IDExport) Then
                        RMEASString = "," + "TELRILIN_MEASURE_REF" + "," + VWCP.RMeas.IDExport
                        ' The count after the MST number is the number of fields that follow it.
                        ' TELRILIN_BA plus four name/value pairs make 9, and the TELRILIN_MEASURE_REF pair
                        ' adds 2 for 11.
                        iEXTRATG = 11
                    Else
                        iEXTRATG = 9
                    End If

                    ' nur FEA, da BAs nicht per Cmd erzeugt werden, Skip immerfalse,
                    '   Immer Formpt1, TNG, Formpt2, PrePros1, <extra P>, PrePro2
                    '   Fehlt + Schritt: Default Parameter Schreiben, hier nicht weil Automatischer FEA
                    '   noch kein PCD-Command zugewiesen 
                    sRMSTN = "MST,MST" + CStr(iMST) + "," + CStr(iEXTRATG) + ",TELRILIN_BA,TELRILIN_DIST_FORM_PT1," + DefGR.TELRILIN_DIST_FORM_PT1 + "," +
                        "TELRILIN_DIST_PRE_PROBING_PT1," + DefGR.TELRILIN_DIST_PRE_PROBING_PT1 + "," +
                        "TELRILIN_DIST_FORM_PT2," + DefGR.TELRILIN_DIST_FORM_PT2 + "," +
                        "TELRILIN_DIST_PRE_PROBING_PT2," + DefGR.TELRILIN_DIST_PRE_PROBING_PT2 + RMEASString
                    Dim sRMOPR As String
                    ' The number after TELRILIN_EDGE is the count of role/ID pairs that follow, four
                    ' here.
                    sRMOPR = "OPR," + VWCP.ID + _
                    ",TELRILIN_EDGE,4,TELRILIN_FORM_PT1," + VWCP.DP1.ID + _
                    ",TELRILIN_FORM_PT2," + VWCP.DP2.ID + _
                    ",TELRILIN_PRE_PROBING_PT1," + VWCP.PPP1.ID + _
                    ",TELRILIN_PRE_PROBING_PT2," + VWCP.PPP2.ID

                    ' The point given the MST and OPR lines is written last; every other point is
                    ' written before it with Nothing for both.
                    ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCP.DP1, TELRILIN_DefaultParams, iTG, CSVSettings, sRMSTN, sRMOPR)
                    ' iMST and iTG are ByRef, so numbering continues across calls, and iMST goes
                    ' up once per contour point.
                    iMST = iMST + 1

                Case Is = "BF"
                    Dim DefGR As New BF(VWCP)

                    ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCP.DP1, TELRILIN_DefaultParams, iTG, CSVSettings, Nothing, Nothing)
                    If VWCP.RMeas IsNot Nothing AndAlso Not String.IsNullOrEmpty(VWCP.RMeas.IDExport) Then
                        RMEASString = "," + "TELRILIN_MEASURE_REF" + "," + VWCP.RMeas.IDExport
                        ' TELRILIN_BF plus two pairs is 5; with the reference pair it is 7.
                        iEXTRATG = 7
                    Else
                        iEXTRATG = 5
                    End If
                    ' nur FEA, da BFs nicht per Cmd erzeugt werden, Skip immer false,
                    '   Immer Formpt1, TNG, Formpt2, PrePros1, <extra P>, PrePro2
                    '   Fehlt + Schritt: Default Parameter Schreiben, hier nicht weil Automatischer FEA
                    '   noch kein PCD-Command zugewiesen 
                    sRMSTN = "MST,MST" + CStr(iMST) + "," + CStr(iEXTRATG) + ",TELRILIN_BF,TELRILIN_DIST_FORM_PT1," + DefGR.TELRILIN_DIST_FORM_PT1 + "," +
                        "TELRILIN_DIST_PRE_PROBING_PT1," + DefGR.TELRILIN_DIST_PRE_PROBING_PT1 + RMEASString
                    Dim sRMOPR As String
                    ' For VWBF, DP2 holds the TELRILIN_FORM_PT1 role and DP1 the TELRILIN_TNG_PT role,
                    ' matching CreateList_FeatureInExecutionOrder, so DP2 carries the MST and OPR
                    ' lines.
                    sRMOPR = "OPR," + VWCP.ID + _
                    ",TELRILIN_EDGE,2,TELRILIN_FORM_PT1," + VWCP.DP2.ID + _
                    ",TELRILIN_TNG_PT," + VWCP.DP1.ID
                    ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCP.DP2, TELRILIN_DefaultParams, iTG, CSVSettings, sRMSTN, sRMOPR)
                    iMST = iMST + 1


                Case Is = "BH"
                    Dim DefGR As New BH(VWCP)


                    ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCP.DP2, TELRILIN_DefaultParams, iTG, CSVSettings, Nothing, Nothing)

                    '4 bzw 6 ist konstante für FEA(Edge, Plane), Immer: Poin1, Vorhaltep1, formpoint1, vorhaltepunkt2, formpoint2. Immer Formpt1, PrePro1, MIDPoint, TNG (Schlüssellochpunkt), MidTng 
                    ' bei Bohungen hier auf jeden Fall nur die Formpoints und die Innenpunkte mit Skip=false auflisten
                    Dim iNrOfPointsEXTRATG As Integer = 3

                    ' The pair count starts at 3 for FORM_PT1, PRE_PROBING_PT1 and MID_PT. Each
                    ' DP3 or DP4 that is not skipped adds one pair to the OPR line and is written
                    ' as a feature. DP3 and DP4 must be set, since Skip is read from them
                    ' directly.
                    If VWCP.DP3.Skip = False Then
                        iNrOfPointsEXTRATG = iNrOfPointsEXTRATG + 1
                        ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCP.DP3, TELRILIN_DefaultParams, iTG, CSVSettings, Nothing, Nothing)
                    End If
                    If VWCP.DP4.Skip = False Then
                        iNrOfPointsEXTRATG = iNrOfPointsEXTRATG + 1
                        ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCP.DP4, TELRILIN_DefaultParams, iTG, CSVSettings, Nothing, Nothing)
                    End If

                    ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCP.PPP1, TELRILIN_DefaultParams, iTG, CSVSettings, Nothing, Nothing)
                    If VWCP.RMeas IsNot Nothing AndAlso Not String.IsNullOrEmpty(VWCP.RMeas.IDExport) Then

                        RMEASString = "," + "TELRILIN_MEASURE_REF" + "," + VWCP.RMeas.IDExport
                        iEXTRATG = 7
                    Else
                        iEXTRATG = 5
                    End If

                    sRMSTN = "MST,MST" + CStr(iMST) + "," + CStr(iEXTRATG) + ",TELRILIN_BH,TELRILIN_DIST_FORM_PT1," + DefGR.TELRILIN_DIST_FORM_PT1 + "," +
                        "TELRILIN_DIST_PRE_PROBING_PT1," + DefGR.TELRILIN_DIST_PRE_PROBING_PT1 + RMEASString
                    Dim sRMOPR As String
                    sRMOPR = "OPR," + VWCP.ID + _
                        ",TELRILIN_EDGE," + CStr(iNrOfPointsEXTRATG) + ",TELRILIN_FORM_PT1," + VWCP.DP1.ID + _
                        ",TELRILIN_PRE_PROBING_PT1," + VWCP.PPP1.ID + _
                        ",TELRILIN_MID_PT," + VWCP.DP2.ID
                    If VWCP.DP3.Skip = False Then
                        sRMOPR = sRMOPR + ",TELRILIN_TNG_PT," + VWCP.DP3.ID
                    End If
                    If VWCP.DP4.Skip = False Then
                        sRMOPR = sRMOPR + ",TELRILIN_MID_TNG_PT," + VWCP.DP4.ID
                    End If
                    ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCP.DP1, TELRILIN_DefaultParams, iTG, CSVSettings, sRMSTN, sRMOPR)
                    iMST = iMST + 1

                Case Is = "BK"
                    Dim DefGR As New BK(VWCP)

                    ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCP.DP2, TELRILIN_DefaultParams, iTG, CSVSettings, Nothing, Nothing)

                    ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCP.PPP1, TELRILIN_DefaultParams, iTG, CSVSettings, Nothing, Nothing)
                    If VWCP.RMeas IsNot Nothing AndAlso Not String.IsNullOrEmpty(VWCP.RMeas.IDExport) Then
                        RMEASString = "," + "TELRILIN_MEASURE_REF" + "," + VWCP.RMeas.IDExport
                        ' TELRILIN_BK plus three pairs is 7; with the reference pair it is 9.
                        iEXTRATG = 9
                    Else
                        iEXTRATG = 7
                    End If

                    sRMSTN = "MST,MST" + CStr(iMST) + "," + CStr(iEXTRATG) + ",TELRILIN_BK,TELRILIN_DIST_FORM_PT_BK," + DefGR.TELRILIN_DIST_FORM_PT_BK + "," +
                       "TELRILIN_DIST_PRE_PROBING_PT_BK," + DefGR.TELRILIN_DIST_PRE_PROBING_PT_BK + "," +
                       "TELRILIN_OFFSET_PROBING_PT," + DefGR.TELRILIN_OFFSET_PROBING_PT + RMEASString
                    Dim sRMOPR As String
                    sRMOPR = "OPR," + VWCP.ID + _
                    ",TELRILIN_EDGE,3,TELRILIN_FORM_PT1," + VWCP.DP1.ID + _
                    ",TELRILIN_PRE_PROBING_PT1," + VWCP.PPP1.ID + _
                    ",TELRILIN_CUT_PT," + VWCP.DP2.ID

                    ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCP.DP1, TELRILIN_DefaultParams, iTG, CSVSettings, sRMSTN, sRMOPR)
                    iMST = iMST + 1

                Case Is = "BM"
                    Dim DefGR As New BA(VWCP)


                    ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCP.DP2, TELRILIN_DefaultParams, iTG, CSVSettings, Nothing, Nothing)
                    ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCP.DP3, TELRILIN_DefaultParams, iTG, CSVSettings, Nothing, Nothing)

                    ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCP.PPP1, TELRILIN_DefaultParams, iTG, CSVSettings, Nothing, Nothing)
                    ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCP.PPP2, TELRILIN_DefaultParams, iTG, CSVSettings, Nothing, Nothing)
                    If VWCP.RMeas IsNot Nothing AndAlso Not String.IsNullOrEmpty(VWCP.RMeas.IDExport) Then
                        RMEASString = "," + "TELRILIN_MEASURE_REF" + "," + VWCP.RMeas.IDExport
                        iEXTRATG = 11
                    Else
                        iEXTRATG = 9
                    End If

                    '4 bzw 6 ist konstante für FEA(Edge, Plane), Immer: Poin1, Vorhaltep1, formpoint1, vorhaltepunkt2, formpoint2. Immer Formpt1, PrePro1, TNG, Formpt2, PrePro2
                    sRMSTN = "MST,MST" + CStr(iMST) + "," + CStr(iEXTRATG) + ",TELRILIN_BM,TELRILIN_DIST_FORM_PT1," + DefGR.TELRILIN_DIST_FORM_PT1 + "," +
                        "TELRILIN_DIST_PRE_PROBING_PT1," + DefGR.TELRILIN_DIST_PRE_PROBING_PT1 + "," +
                        "TELRILIN_DIST_FORM_PT2," + DefGR.TELRILIN_DIST_FORM_PT2 + "," +
                        "TELRILIN_DIST_PRE_PROBING_PT2," + DefGR.TELRILIN_DIST_PRE_PROBING_PT2 + RMEASString
                    Dim sRMOPR As String
                    ' Five role/ID pairs follow TELRILIN_EDGE here.
                    sRMOPR = "OPR," + VWCP.ID + _
                    ",TELRILIN_EDGE,5,TELRILIN_FORM_PT1," + VWCP.DP1.ID + _
                    ",TELRILIN_FORM_PT2," + VWCP.DP2.ID + _
                    ",TELRILIN_PRE_PROBING_PT1," + VWCP.PPP1.ID + _
                    ",TELRILIN_PRE_PROBING_PT2," + VWCP.PPP2.ID + _
                    ",TELRILIN_TNG_PT," + VWCP.DP3.ID
                    ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCP.DP1, TELRILIN_DefaultParams, iTG, CSVSettings, sRMSTN, sRMOPR)
                    iMST = iMST + 1

                Case Is = "BN"
                    Dim DefGR As New BA(VWCP)
                    'Für Vanguard Biegeriss werden paarweise die beiden Punkte bewertet, BM verhält sich wie bei der Vanguard
                    ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCP.DP2, TELRILIN_DefaultParams, iTG, CSVSettings, Nothing, Nothing)
                    ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCP.DP3, TELRILIN_DefaultParams, iTG, CSVSettings, Nothing, Nothing)
                    ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCP.DP4, TELRILIN_DefaultParams, iTG, CSVSettings, Nothing, Nothing)
                    ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCP.PPP1, TELRILIN_DefaultParams, iTG, CSVSettings, Nothing, Nothing)
                    ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCP.PPP2, TELRILIN_DefaultParams, iTG, CSVSettings, Nothing, Nothing)
                    ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCP.DP5, TELRILIN_DefaultParams, iTG, CSVSettings, Nothing, Nothing)
                    If VWCP.RMeas IsNot Nothing AndAlso Not String.IsNullOrEmpty(VWCP.RMeas.IDExport) Then
                        RMEASString = "," + "TELRILIN_MEASURE_REF" + "," + VWCP.RMeas.IDExport
                        iEXTRATG = 11
                    Else
                        iEXTRATG = 9
                    End If

                    '8 konstante für FEA(Edge, Plane). Immer: Poin1, Vorhaltep1, formpoint1, vorhaltepunkt2, formpoint2, Immer Formpt1, PrePro1, TNGForm, PrePro2, Formpoint2, CornerPoint
                    sRMSTN = "MST,MST" + CStr(iMST) + "," + CStr(iEXTRATG) + ",TELRILIN_BN,TELRILIN_DIST_FORM_PT1," + DefGR.TELRILIN_DIST_FORM_PT1 + "," +
                        "TELRILIN_DIST_PRE_PROBING_PT1," + DefGR.TELRILIN_DIST_PRE_PROBING_PT1 + "," +
                        "TELRILIN_DIST_FORM_PT2," + DefGR.TELRILIN_DIST_FORM_PT2 + "," +
                        "TELRILIN_DIST_PRE_PROBING_PT2," + DefGR.TELRILIN_DIST_PRE_PROBING_PT2 + RMEASString
                    Dim sRMOPR As String
                    ' Seven pairs follow TELRILIN_EDGE, from FORM_PT1 to CORNER_PLN. DP5 must exist;
                    ' CreateList_FeatureInExecutionOrder creates it for VWBN when it is missing
                    ' and DP4 and DP1 are set.
                    sRMOPR = "OPR," + VWCP.ID + _
                    ",TELRILIN_EDGE,7,TELRILIN_FORM_PT1," + VWCP.DP1.ID + _
                    ",TELRILIN_FORM_PT2," + VWCP.DP2.ID + _
                    ",TELRILIN_PRE_PROBING_PT1," + VWCP.PPP1.ID + _
                    ",TELRILIN_PRE_PROBING_PT2," + VWCP.PPP2.ID + _
                    ",TELRILIN_TNG_PT," + VWCP.DP3.ID + _
                    ",TELRILIN_CORNER_TNG_PT," + VWCP.DP4.ID + _
                    ",TELRILIN_CORNER_PLN," + VWCP.DP5.ID

                    ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCP.DP1, TELRILIN_DefaultParams, iTG, CSVSettings, sRMSTN, sRMOPR)
                    iMST = iMST + 1


                Case Is = "BP"
                    Dim DefGR As New BH(VWCP)

                    ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCP.DP2, TELRILIN_DefaultParams, iTG, CSVSettings, Nothing, Nothing)
                    ' The pair count starts at 4 for FORM_PT1, PRE_PROBING_PT1, MID_PT and
                    ' EDGE_MID_PT, and each DP3 or DP4 that is not skipped adds one.
                    Dim iNrOfPointsEXTRATG As Integer = 4
                    '4 bzw 6 ist konstante für FEA(Edge, Plane), Immer: Poin1, Vorhaltep1(PrePro1), formpoint1, vorhaltepunkt2(MiddlePro1), formpoint2. Immer Formpt1, PrePro1, MIDPoint, TNG (Schlüssellochpunkt), MidTng 
                    ' bei Bohungen hier auf jeden Fall nur die Formpoints und die Innenpunkte mit Skip=false auflisten

                    If VWCP.DP3.Skip = False Then
                        iNrOfPointsEXTRATG = iNrOfPointsEXTRATG + 1
                        ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCP.DP3, TELRILIN_DefaultParams, iTG, CSVSettings, Nothing, Nothing)
                    End If
                    If VWCP.DP4.Skip = False Then
                        iNrOfPointsEXTRATG = iNrOfPointsEXTRATG + 1
                        ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCP.DP4, TELRILIN_DefaultParams, iTG, CSVSettings, Nothing, Nothing)
                    End If

                    ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCP.DP5, TELRILIN_DefaultParams, iTG, CSVSettings, Nothing, Nothing)

                    ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCP.PPP1, TELRILIN_DefaultParams, iTG, CSVSettings, Nothing, Nothing)
                    If VWCP.RMeas IsNot Nothing AndAlso Not String.IsNullOrEmpty(VWCP.RMeas.IDExport) Then
                        RMEASString = "," + "TELRILIN_MEASURE_REF" + "," + VWCP.RMeas.IDExport
                        iEXTRATG = 7
                    Else
                        iEXTRATG = 5
                    End If

                    sRMSTN = "MST,MST" + CStr(iMST) + "," + CStr(iEXTRATG) + ",TELRILIN_BP,TELRILIN_DIST_FORM_PT1," + DefGR.TELRILIN_DIST_FORM_PT1 + "," +
                        "TELRILIN_DIST_PRE_PROBING_PT1," + DefGR.TELRILIN_DIST_PRE_PROBING_PT1 + RMEASString
                    Dim sRMOPR As String
                    sRMOPR = "OPR," + VWCP.ID + _
                        ",TELRILIN_EDGE," + CStr(iNrOfPointsEXTRATG) + ",TELRILIN_FORM_PT1," + VWCP.DP1.ID + _
                        ",TELRILIN_PRE_PROBING_PT1," + VWCP.PPP1.ID + _
                        ",TELRILIN_MID_PT," + VWCP.DP2.ID
                    If VWCP.DP3.Skip = False Then
                        sRMOPR = sRMOPR + ",TELRILIN_TNG_PT," + VWCP.DP3.ID
                    End If
                    If VWCP.DP4.Skip = False Then
                        sRMOPR = sRMOPR + ",TELRILIN_MID_TNG_PT," + VWCP.DP4.ID
                    End If
                    sRMOPR = sRMOPR + ",TELRILIN_EDGE_MID_PT," + VWCP.DP5.ID

                    ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCP.DP1, TELRILIN_DefaultParams, iTG, CSVSettings, sRMSTN, sRMOPR)
                    iMST = iMST + 1

                Case Is = "BD"
                    Dim DefGR As New BA(VWCP)


                    ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCP.DP2, TELRILIN_DefaultParams, iTG, CSVSettings, Nothing, Nothing)
                    ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCP.DP3, TELRILIN_DefaultParams, iTG, CSVSettings, Nothing, Nothing)

                    ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCP.PPP1, TELRILIN_DefaultParams, iTG, CSVSettings, Nothing, Nothing)
                    ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCP.PPP2, TELRILIN_DefaultParams, iTG, CSVSettings, Nothing, Nothing)
                    If VWCP.RMeas IsNot Nothing AndAlso Not String.IsNullOrEmpty(VWCP.RMeas.IDExport) Then
                        RMEASString = "," + "TELRILIN_MEASURE_REF" + "," + VWCP.RMeas.IDExport
                        iEXTRATG = 11
                    Else
                        iEXTRATG = 9
                    End If

                    '4 bzw 6 ist konstante für FEA(Edge, Plane), Immer: Poin1, Vorhaltep1, formpoint1, vorhaltepunkt2, formpoint2. Immer Formpt1, PrePro1, TNG, Formpt2, PrePro2
                    sRMSTN = "MST,MST" + CStr(iMST) + "," + CStr(iEXTRATG) + ",TELRILIN_BD,TELRILIN_DIST_FORM_PT1," + DefGR.TELRILIN_DIST_FORM_PT1 + "," +
                        "TELRILIN_DIST_PRE_PROBING_PT1," + DefGR.TELRILIN_DIST_PRE_PROBING_PT1 + "," +
                        "TELRILIN_DIST_FORM_PT2," + DefGR.TELRILIN_DIST_FORM_PT2 + "," +
                        "TELRILIN_DIST_PRE_PROBING_PT2," + DefGR.TELRILIN_DIST_PRE_PROBING_PT2 + RMEASString
                    Dim sRMOPR As String
                    sRMOPR = "OPR," + VWCP.ID + _
                    ",TELRILIN_EDGE,5,TELRILIN_FORM_PT1," + VWCP.DP1.ID + _
                    ",TELRILIN_FORM_PT2," + VWCP.DP2.ID + _
                    ",TELRILIN_PRE_PROBING_PT1," + VWCP.PPP1.ID + _
                    ",TELRILIN_PRE_PROBING_PT2," + VWCP.PPP2.ID + _
                    ",TELRILIN_CORNER_PT," + VWCP.DP3.ID
                    ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCP.DP1, TELRILIN_DefaultParams, iTG, CSVSettings, sRMSTN, sRMOPR)
                    iMST = iMST + 1
                Case Else
                    Throw New Exception("Not yet supported: " & sNewMP)
            End Select

            bAns = True


        Catch ex As Exception
            MessageBox.Show(ex.Message, NameOf(VWContourPoint) + " - " + NameOf(Write_ToCSVFile) + "()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
        Return bAns
    End Function
    ''' <summary>
    ''' Vanguard Point ToCSVFile - Used if the User want to export the VWP files
    ''' </summary>
    ''' <param name="locCSVWriter"></param>
    ''' <param name="VWCP"></param>
    ''' <param name="iTG"></param>
    ''' <param name="iMST"></param>
    ''' <param name="CSVSettings"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Write_ToCSVFile(ByRef locCSVWriter As IO.StreamWriter, VWCP As VWContourPoint, ByRef iTG As Integer, ByRef iMST As Integer, CSVSettings As oCSVSettings) As Boolean
        Dim bAns As Boolean = False
        Try
            ' Runs the same export with fresh default parameters whose IsT1WrittenToTheCSVFile is
            ' True.
            Dim locTELRILIN_DefaultParams = New oAllDefaults_TELRILIN With {.IsT1WrittenToTheCSVFile = True}
            bAns = VWContourPoint.Write_ToCSVFile(locCSVWriter, locTELRILIN_DefaultParams, VWCP, iTG, iMST, CSVSettings)
        Catch ex As Exception
            MessageBox.Show(ex.Message, NameOf(VWContourPoint) + " - " + NameOf(Write_ToCSVFile) + "()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
        Return bAns
    End Function

End Class
End Namespace
