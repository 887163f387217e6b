' Holds the shared state for writing commands into a PCDLRN part program. This includes the
' application, part program and command list in use, alignment IDs, plane and feature vectors,
' coordinate-system matrices, default auto-feature objects and flags set during a run. A VB
' module's members are shared, so every caller reads and writes the same values, and each value
' must be set before any code path relies on it. A helper reports exceptions in a message box.
Option Explicit On
Option Strict On

Imports System.Runtime.InteropServices
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common
Imports Common.BasisKlassen
Imports System.ComponentModel
Imports Common.ProcessIPDFile.ProcessIPDFile
Imports Common.ProcessThePPCommands.ProcessThePPCommands
Imports Common.WriteToPCD.WriteToPCD
Imports Common.WriteToPCD.WriteFeaturesToPP
Imports Common.WriteToPCD.NS_WritePCDCommandsFromOPR.ClsGetData
Imports Common.WriteToPCD.NS_WritePCDCommandsFromOPR.ClsWritePCDCommandsFromOPR
Imports Common.WriteToPCD.NS_WritePCDCommandsFromCSVFeature
Imports Common.WriteToPCD.PMPLocalization

Imports System.Windows.Forms
Imports Common.Math.SOLLETIX


Public Module Module_GlobalDeclarations

    Public Const m_WKS As String = "WKS"
    ''' <summary>
    ''' Codes start at 1, so a variable of this type that was never assigned holds 0 and matches
    ''' none of the names.
    ''' </summary>
    Public Enum MyAxis
        ZAXIS = 1
        XAXIS = 2
        YAXIS = 3
    End Enum
    ''' <summary>
    ''' OFF is 0, so a fresh variable of this type starts out as OFF.
    ''' </summary>
    Public Enum Suchlauf
        OFF = 0
        LOCHMITTE = 1
        SCHAFTANTASTUNG = 2
    End Enum

    Public Enum MyClosestAlignment
        XY = 1
        YZ = 2
        ZX = 3
    End Enum

    ''' <summary>
    ''' Pairs the level, rotate and origin axes each with a text name and an integer code, and
    ''' nothing checks that the two agree. Because this is a structure, assignment copies it, so
    ''' changes made through a copy never reach m_AlignmentAxis.
    ''' </summary>
    Public Structure AllAlignmentAxis
        Private _sLevelAxis As String
        Private _LevelAxisID As Integer
        Private _sRotateAxis As String
        Private _RotateAxis As Integer
        ''' <summary>
        ''' This backing field is public as well, so code can set the origin name here or through
        ''' sOriginAxis, and both write the same storage.
        ''' </summary>
        Public _sOriginAxis As String
        Private _OriginAxis As Integer

        Public Property sLevelAxis() As String
            Get
                Return _sLevelAxis
            End Get
            Set(ByVal value As String)
                _sLevelAxis = value
            End Set
        End Property

        Public Property LevelAxis() As Integer
            Get
                Return _LevelAxisID
            End Get
            Set(ByVal value As Integer)
                _LevelAxisID = value
            End Set
        End Property

        Public Property sRotateAxis() As String
            Get
                Return _sRotateAxis
            End Get
            Set(ByVal value As String)
                _sRotateAxis = value
            End Set
        End Property

        Public Property RotateAxis() As Integer
            Get
                Return _RotateAxis
            End Get
            Set(ByVal value As Integer)
                _RotateAxis = value
            End Set
        End Property

        Public Property sOriginAxis() As String
            Get
                Return _sOriginAxis
            End Get
            Set(ByVal value As String)
                _sOriginAxis = value
            End Set
        End Property

        Public Property OriginAxis() As Integer
            Get
                Return _OriginAxis
            End Get
            Set(ByVal value As Integer)
                _OriginAxis = value
            End Set
        End Property
    End Structure

    Public m_AlignmentAxis As New AllAlignmentAxis
    Public res As New StringRes
    ''' <summary>
    ''' Compares the pointer size of the running process with 8 bytes, so the result is True only
    ''' when the process itself runs as 64-bit.
    ''' </summary>
    Public Function Is64BitOS() As Boolean
        Return Marshal.SizeOf(GetType(IntPtr)) = 8
    End Function
    Public m_RefAlignmentID_SL1 As String
    Public m_AlignmentID_SL1_1 As String
    Public m_AlignmentID_SL1_2 As String
    Public m_AlignmentID_LearnMode As String
    Public m_AlignmentID As String
    Public m_IDMeasPlane As String
    Public m_IDAlignmentPlane As String

    Public m_CSVFeaturesToWrite As ClsCSVFeatures
    Public m_VW_PointsForFeatureMeasurement As List(Of ProcessINSFile.VWLochmessung.clsVWEdgePoint)
    Public m_Retract As Double
    Public m_Prehit As Double
    Public m_TheoProbeRad As Double

    Public m_PlaneNormalVector As Vektor3
    Public m_PlaneOrientVector As Vektor3
    Public m_PlaneVector As Vektor3
    Public m_PlaneCenter As Point
    Public m_PlanePCDLevelAxis As PCDLRN.ENUM_AXIS_TYPE

    Public m_FeatureNormalVector As Vektor3
    Public m_FeatureOrientVector As Vektor3
    Public m_FeatureVector As Vektor3
    Public m_FeatureCenter As Point
    Public m_FeaturePCDLevelAxis As PCDLRN.ENUM_AXIS_TYPE
    Public m_FeaturePCDRotateAxis As PCDLRN.ENUM_AXIS_TYPE
    Public m_FeaturePCDOriginAxis As PCDLRN.ENUM_AXIS_TYPE

    ''' <summary>
    ''' Creates a COM object while the module initializes; if the PCDLRN.DmisMatrix class cannot be
    ''' created, initialization fails and every later access to this module throws.
    ''' </summary>
    Public m_CadToPartDMISMatrix As PCDLRN.DmisMatrix = CType(CreateObject("PCDLRN.DmisMatrix"), PCDLRN.DmisMatrix)
    Public m_OffsetXML As New Point
    Public m_Language As String

    Public m_GenericPlaneNormalID As String
    Public m_GenericPlaneOrientID As String
    Public m_GenericFeatureOrientID As String
    Public m_GenericFeatureNormalID As String
    Public m_StartAlnCmd As PCDLRN.Command
    Public m_IsXMLFileAskedFor As Boolean
    Public m_XMLTextWriter As Xml.XmlTextWriter
    Public m_Exit As Boolean
    Public m_DefAutoLine As PCDAutoLine
    Public m_DefAutoPlane As PCDAutoPlane
    Public m_DefAutoCircle As PCDAutoCircle
    Public m_DefAutoCylinder As PCDAutoCylinder
    Public m_DefAutoEdge As PCDAutoEdge
    Public m_DefAutoRoundSlot As PCDAutoRoundSlot
    Public m_DefAutoSphere As PCDAutoSphere
    Public m_DefAutoSquareSlot As PCDAutoSquareSlot
    Public m_DefAutoSurfacePoint As PCDAutoSurfacePoint
    Public m_DefAutoVectorPoint As PCDAutoVectorPoint
    Public m_DefAutoPolygon As PCDAutoPolygon

    Public m_IsPrehitWasSetToASmalerValue As Boolean
    Public m_IsRetractWasSetToASmalerValue As Boolean

    Public m_AllCSVFeatures As ClsCSVFeatures

    Public m_IsWriteLabels As Boolean
    Public m_IsWriteCSVGroup As Boolean

    ''' <summary>
    ''' These start as Nothing until assigned, so any code that issues commands through them needs
    ''' them set first.
    ''' </summary>
    Public m_Pcd As PCDLRN.Application
    Public m_Pp As PCDLRN.PartProgram
    Public m_Cmds As PCDLRN.Commands
    Public m_AsyncWorker As BackgroundWorker


    Public m_LastAlignmentUID As New oCmdUid
    Public OriginCoorSys As PCDLRN.DmisMatrix
    Public OriginCoorSysCadToPart As PCDLRN.DmisMatrix

    ''' <summary>
    ''' The last rotation angles start at 0 degrees or radians as the callers use them, so the first
    ''' comparison against them sees no prior rotation.
    ''' </summary>
    Public m_LastXRotateAngle As Double = 0
    Public m_LastYRotateAngle As Double = 0
    Public m_LastZRotateAngle As Double = 0
    Public m_ArmAssignment As ENUM_ARMASSIGNMENT
    Public m_IsArmAssignmentUnconditioned As Boolean


    ''' <summary>
    ''' Each matrix is a separate COM instance, so changing one coordinate system leaves the others
    ''' untouched.
    ''' </summary>
    Public m_PlaneKS As PCDLRN.DmisMatrix = CType(CreateObject("PCDLRN.DmisMatrix"), PCDLRN.DmisMatrix)
    Public m_FeatureKS As PCDLRN.DmisMatrix = CType(CreateObject("PCDLRN.DmisMatrix"), PCDLRN.DmisMatrix)
    Public m_CADKS As PCDLRN.DmisMatrix = CType(CreateObject("PCDLRN.DmisMatrix"), PCDLRN.DmisMatrix)
    Public m_CurM2PKS As PCDLRN.DmisMatrix = CType(CreateObject("PCDLRN.DmisMatrix"), PCDLRN.DmisMatrix)
    Public m_STARTM2PKS As PCDLRN.DmisMatrix = CType(CreateObject("PCDLRN.DmisMatrix"), PCDLRN.DmisMatrix)
    ''' <summary>
    ''' New on an enum yields 0, which matches none of XY, YZ or ZX until a value is assigned.
    ''' </summary>
    Public m_ClosestAlignment As New MyClosestAlignment
    Public m_AddedFeatures As New List(Of oCmdUid)

    Public m_PPSettings As New PartProgammSettings

    ''' <summary>
    ''' COM class names are looked up without regard to case, so this spelling creates the same kind
    ''' of object as the matrices above.
    ''' </summary>
    Public m_MachinetoPart_RotateAboutX As PCDLRN.DmisMatrix = CType(CreateObject("PCDLRN.DMISMatrix"), PCDLRN.DmisMatrix)
    Public m_MachinetoPart_RotateAboutY As PCDLRN.DmisMatrix = CType(CreateObject("PCDLRN.DMISMatrix"), PCDLRN.DmisMatrix)
    Public m_MachinetoPart_RotateAboutZ As PCDLRN.DmisMatrix = CType(CreateObject("PCDLRN.DMISMatrix"), PCDLRN.DmisMatrix)
    Public m_res As New StringRes
    ''' <summary>
    ''' Shows the exception text followed by the caller's name, with the application's product name
    ''' as the title.
    ''' </summary>
    Public Sub GenericExeptionMessage(ByVal locEx As Exception, ByVal sSubOrFunctionName As String)
        Try
            ' If locEx is Nothing, reading Message throws here, and the Catch below reports that
            ' instead.
            Windows.Forms.MessageBox.Show(locEx.Message & vbNewLine & vbNewLine & sSubOrFunctionName, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Catch ex As Exception
            ' The fallback box names this helper itself, so a failure while reporting is still
            ' shown rather than lost.
            Windows.Forms.MessageBox.Show(ex.Message & vbNewLine & vbNewLine & "GenericExeptionMessage", My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        End Try

    End Sub


End Module
