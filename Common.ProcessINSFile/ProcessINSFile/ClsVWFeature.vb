' Holds one feature's data as a serializable object. That covers its identifiers, distances,
' points, vectors, tolerances and flags, its links to measurement-program commands and wrappers,
' and the change-manager objects attached to it. Every constructor first calls
' InitializeProperties and then fills only the fields its arguments supply: a wrapped command, a
' parent with CSV settings, a distance text or CSV settings alone. Command handles, wrappers and
' change managers are NonSerialized, so after deserialization they read Nothing while the plain
' data survives. CSV settings sit in one Shared field, so whichever constructor or setter supplies
' them last changes them for every instance.
Imports System.Windows
Imports Common.PCDWrapper

Namespace ProcessINSFile
    <Serializable()> Partial Public Class ClsVWFeature
        Inherits ClsVWFeatureBase
        Implements IVWFeature

#Region "Properties INS File"
        ''' <summary>
        ''' Stored and returned unchanged by the Parent property. It is not marked NonSerialized, so
        ''' whatever object is put here must itself be serializable, or serializing this feature
        ''' fails.
        ''' </summary>
        Protected _parent As Object
        ''' <summary>
        ''' Prefix for the message-box captions built in the constructors, for example "ClsVWFeature
        ''' - Sub New(1)", which shows which overload reported an error.
        ''' </summary>
        Private Const ConstClassName As String = "ClsVWFeature"
        ''' <summary>
        ''' Both VWFeatures fields are plain references. Their getters hand out the same instance
        ''' they hold, so changes made through a property are seen by everything else that holds
        ''' this feature.
        ''' </summary>
        Private _VWFeatureFromPPInRMeasList As VWFeatures
        Private _VWFeaturesForCSVExportToMTA As VWFeatures
        Private _IsSymmetrical As Boolean
        ''' <summary>
        ''' Unlike _WPCDCmd, these two wrapper lists are not NonSerialized. Their ClsCommandWrapper
        ''' items are written out along with the feature, so that type has to be serializable too.
        ''' </summary>
        Private _WCommandsFeature As List(Of ClsCommandWrapper)
        Private _WMissingReferencePlaneList As List(Of ClsCommandWrapper)
        ''' <summary>
        ''' Shared, so one settings object serves all instances: the constructors taking
        ''' oCSVSettings and the CSVSettings setter replace it for every feature at once. For
        ''' example, creating a second feature with other settings changes what the first one reads.
        ''' Being Shared, it is also not part of an instance's serialized state. The initializer
        ''' runs once on first use of the class, so a default object exists before any constructor
        ''' passes one.
        ''' </summary>
        Private Shared i_CSVSettings As oCSVSettings = New oCSVSettings
#End Region

        ''' <summary>
        ''' Any exception from InitializeProperties is shown in a WPF message box and swallowed. The
        ''' caller therefore always gets an instance back, possibly only partly initialised.
        ''' </summary>
        Public Sub New()
            Dim sMethode As String = String.Format("{0} - Sub New(0)", ConstClassName)

            Try
                Me.InitializeProperties()
            Catch ex As Exception
                MessageBox.Show(ex.Message, sMethode, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Sub
        ''' <summary>
        ''' Builds the feature from a measurement-program command, which must at runtime be a
        ''' ClsCommandWrapper. Failures are reported in a message box rather than thrown to the
        ''' caller.
        ''' </summary>
        Public Sub New(cmd As PCDLRN.Command)
            Dim sMethode As String = String.Format("{0} - Sub New(1)", ConstClassName)

            Try
                Me.InitializeProperties()

                ' Assigning WPCDCmd also fills WPCDFeatCmd through that property's setter. ID and
                ' IsCmdIsDCCFeature are then copied from the wrapper once, so later changes on the
                ' wrapper are not reflected in these two values.
                If TypeOf cmd Is ClsCommandWrapper Then
                    Me.WPCDCmd = cmd
                    Me.ID = Me.WPCDCmd.ID
                    Me.IsCmdIsDCCFeature = Me.WPCDCmd.IsDCCFeature
                Else
                    ' This exception is caught by the Catch below and only displayed. The caller
                    ' still receives an instance whose WPCDCmd, ID and IsCmdIsDCCFeature keep the
                    ' values InitializeProperties left.
                    Throw New NotImplementedException("This case is not supported yet")
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, sMethode, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Sub
        ''' <summary>
        ''' Unlike the first two constructors, this one has no Try, so exceptions from
        ''' InitializeProperties reach the caller. It stores the owner and replaces the Shared
        ''' settings used by all instances.
        ''' </summary>
        Public Sub New(ByVal Parent As Object, ByVal CSVSettings As oCSVSettings)
            Me.InitializeProperties()

            Me._parent = Parent
            ' Replacing the Shared field here changes CSVSettings for every existing ClsVWFeature,
            ' not only this one.
            i_CSVSettings = CSVSettings
        End Sub
        ''' <summary>
        ''' Creates a feature that carries only a distance parsed from text; every other field keeps
        ''' what InitializeProperties set.
        ''' </summary>
        Public Sub New(ByVal sDistance As String)
            Me.InitializeProperties()

            ' CDbl parses with the current culture's number format, so the decimal separator in
            ' the text must match it; for example "12,5" reads as 12.5 under a culture that uses a
            ' comma. Non-numeric text raises InvalidCastException, which is not caught here.
            ' Writing the field directly skips the Distance setter, which would store the same
            ' value anyway.
            Me._Distance = CDbl(sDistance)
        End Sub
        ''' <summary>
        ''' Only replaces the Shared settings after initialisation; as with the parent overload,
        ''' exceptions propagate.
        ''' </summary>
        Public Sub New(ByVal CSVSettings As oCSVSettings)
            Me.InitializeProperties()

            i_CSVSettings = CSVSettings
        End Sub

#Region "Properties INS File"
        Public Property VWFeatureFromPPInRMeasList() As VWFeatures
            Get
                Return Me._VWFeatureFromPPInRMeasList
            End Get
            Set(ByVal value As VWFeatures)
                Me._VWFeatureFromPPInRMeasList = value
            End Set
        End Property
        Public Property VWFeaturesForCSVExportToMTA() As VWFeatures
            Get
                Return Me._VWFeaturesForCSVExportToMTA
            End Get
            Set(ByVal value As VWFeatures)
                Me._VWFeaturesForCSVExportToMTA = value
            End Set
        End Property
        ''' <summary>
        ''' Implements IVWFeature.IsSymmetrical as a plain flag with no side effects.
        ''' </summary>
        Public Property IsSymmetrical() As Boolean Implements IVWFeature.IsSymmetrical
            Get
                Return Me._IsSymmetrical
            End Get
            Set(ByVal value As Boolean)
                Me._IsSymmetrical = value
            End Set
        End Property
        ''' <summary>
        ''' The getter returns the list object itself, not a copy, so Add or Remove through this
        ''' property changes the feature's own list.
        ''' </summary>
        Public Property WCommandsFeature() As List(Of ClsCommandWrapper)
            Get
                Return Me._WCommandsFeature
            End Get
            Set(ByVal value As List(Of ClsCommandWrapper))
                Me._WCommandsFeature = value
            End Set
        End Property
        ''' <summary>
        ''' Returns the stored list itself. It stays Nothing unless InitializeProperties or a caller
        ''' assigns one.
        ''' </summary>
        Public Property WMissingReferencePlaneList() As List(Of ClsCommandWrapper)
            Get
                Return Me._WMissingReferencePlaneList
            End Get
            Set(ByVal value As List(Of ClsCommandWrapper))
                Me._WMissingReferencePlaneList = value
            End Set
        End Property
        ''' <summary>
        ''' Hidden from debugger variable windows; its value is still visible through the Layer
        ''' property. Being Protected, partial parts and subclasses can write it without going
        ''' through the setter.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Protected _Layer As String
        Public Property Layer() As String Implements IVWFeature.Layer
            Get
                Return Me._Layer
            End Get
            Set(ByVal value As String)
                Me._Layer = value
            End Set
        End Property
        ''' <summary>
        ''' Typed Object, so callers have to cast to the owner type they expect; the same value is
        ''' set by the parent-and-settings constructor.
        ''' </summary>
        Public Property Parent() As Object
            Get
                Return Me._parent
            End Get
            Set(ByVal value As Object)
                Me._parent = value
            End Set
        End Property
        ''' <summary>
        ''' Marked NonSerialized, so after deserialization this list is Nothing until reassigned.
        ''' Code reading FeatureListForCSVExport on a restored feature must allow for that.
        ''' </summary>
        <NonSerialized()> Protected _FeatureListForCSVExport As List(Of String)
        ''' <summary>
        ''' Unlike the command fields, the CSV feature objects are serialized with this feature.
        ''' </summary>
        Protected _CSVFeature As ClsCSVFeature
        Public Property CSVFeature() As ClsCSVFeature
            Get
                Return Me._CSVFeature
            End Get
            Set(ByVal value As ClsCSVFeature)
                Me._CSVFeature = value
            End Set
        End Property
        Protected _IsVWMP As Boolean
        Public Property IsVWMP() As Boolean
            Get
                Return Me._IsVWMP
            End Get
            Set(ByVal value As Boolean)
                Me._IsVWMP = value
            End Set
        End Property
        Protected _IsFidesFeature As Boolean
        Public Property IsFidesFeature() As Boolean
            Get
                Return Me._IsFidesFeature
            End Get
            Set(ByVal value As Boolean)
                Me._IsFidesFeature = value
            End Set
        End Property
        Protected _CSVFidesFeature As ClsCSVFeature
        Public Property CSVFidesFeature() As ClsCSVFeature
            Get
                Return Me._CSVFidesFeature
            End Get
            Set(ByVal value As ClsCSVFeature)
                Me._CSVFidesFeature = value
            End Set
        End Property

        ''' <summary>
        ''' An instance property over the Shared field. Setting it on one feature changes the value
        ''' that every other feature's getter returns.
        ''' </summary>
        Public Property CSVSettings As oCSVSettings
            Get
                Return i_CSVSettings
            End Get
            Set(value As oCSVSettings)
                i_CSVSettings = value
            End Set
        End Property
        ''' <summary>
        ''' Backing field for IVWFeature.RMeas; it is serialized with the feature because it lacks
        ''' NonSerialized.
        ''' </summary>
        Protected _RMeas As oRMEAS
        Public Property RMeas() As oRMEAS Implements IVWFeature.RMeas
            Get
                Return Me._RMeas
            End Get
            Set(ByVal value As oRMEAS)
                Me._RMeas = value
            End Set
        End Property
        Protected _IsCmdIsDCCFeature As Boolean
        Public Property IsCmdIsDCCFeature() As Boolean
            Get
                Return Me._IsCmdIsDCCFeature
            End Get
            Set(ByVal value As Boolean)
                Me._IsCmdIsDCCFeature = value
            End Set
        End Property
        Protected _IsDistanceDimension As Boolean
        Public Property IsDistanceDimension() As Boolean
            Get
                Return Me._IsDistanceDimension
            End Get
            Set(ByVal value As Boolean)
                Me._IsDistanceDimension = value
            End Set
        End Property
        ''' <summary>
        ''' Setting IsDMISElement always builds a fresh DMISFeature for this object, even when the
        ''' flag is set to False or to its current value.
        ''' </summary>
        Protected _IsDMISElement As Boolean
        Public Property IsDMISElement() As Boolean
            Get
                Return Me._IsDMISElement
            End Get
            Set(ByVal value As Boolean)
                Me._IsDMISElement = value
                ' Replaces any DMISFeature assigned earlier, so data set on the old one is
                ' dropped. Set IsDMISElement before configuring DMISFeature, not after.
                Me.DMISFeature = New DMISFeature(Me)
            End Set
        End Property
        Protected _SliceCADPlaneCSVFeature As ClsCSVFeature
        Public Property SliceCADPlaneCSVFeature() As ClsCSVFeature
            Get
                Return Me._SliceCADPlaneCSVFeature
            End Get
            Set(ByVal value As ClsCSVFeature)
                Me._SliceCADPlaneCSVFeature = value
            End Set
        End Property
        Protected _SliceCADPlaneID As String
        Public Property SliceCADPlaneID() As String
            Get
                Return Me._SliceCADPlaneID
            End Get
            Set(ByVal value As String)
                Me._SliceCADPlaneID = value
            End Set
        End Property
        Protected _DMISFeature As DMISFeature
        ''' <summary>
        ''' No access modifier, so in a VB class this property is Public, like the ones declared
        ''' with Public.
        ''' </summary>
        Property DMISFeature() As DMISFeature
            Get
                Return Me._DMISFeature
            End Get
            Set(ByVal value As DMISFeature)
                Me._DMISFeature = value
            End Set
        End Property
        Protected _IsPCDAutoElementByUser As Boolean
        Public Property IsPCDAutoElementByUser() As Boolean
            Get
                Return Me._IsPCDAutoElementByUser
            End Get
            Set(ByVal value As Boolean)
                Me._IsPCDAutoElementByUser = value
            End Set
        End Property
#End Region

        Public Property FeatureListForCSVExport As List(Of String)
            Get
                Return Me._FeatureListForCSVExport
            End Get
            Set(value As List(Of String))
                Me._FeatureListForCSVExport = value
            End Set
        End Property

        ''' <summary>
        ''' NonSerialized: references gathered from the live program are not kept across
        ''' serialization and read Nothing afterwards.
        ''' </summary>
        <NonSerialized()> Protected _PCDCommandsWithReferences As List(Of oRefID)
        Public Property PCDCommandsWithReferences As List(Of oRefID)
            Get
                Return Me._PCDCommandsWithReferences
            End Get
            Set(value As List(Of oRefID))
                Me._PCDCommandsWithReferences = value
            End Set
        End Property

        ''' <summary>
        ''' NonSerialized, like the wrapper fields below. After deserialization both are Nothing, so
        ''' the PCDCmd getter also returns Nothing.
        ''' </summary>
        <NonSerialized()> Protected _PCDCmd As PCDLRN.Command
        ''' <summary>
        ''' Hier wird das Feature Cmd als Base Command gespeichert, dass Command ist direkt in der PCD gespeichert
        ''' </summary>
        Public Property PCDCmd() As PCDLRN.Command
            Get
                ' A command assigned directly through PCDCmd takes precedence. The wrapper is only
                ' a fallback while _PCDCmd is Nothing; for example, after the wrapper constructor
                ' alone, PCDCmd returns the wrapper. Setting PCDCmd back to Nothing restores that
                ' fallback.
                If (Me._PCDCmd Is Nothing) AndAlso (Not Me.WPCDCmd Is Nothing) Then
                    Return Me.WPCDCmd
                Else
                    Return Me._PCDCmd
                End If
            End Get
            Set(ByVal value As PCDLRN.Command)
                Me._PCDCmd = value
            End Set
        End Property

        <NonSerialized()> Protected _WPCDCmd As ClsCommandWrapper
        ''' <summary>
        ''' Hier wird das Feature Cmd als Base Command gespeichert, dass Command ist direkt in der PCD gespeichert
        ''' </summary>
        Public Property WPCDCmd() As ClsCommandWrapper
            Get
                Return Me._WPCDCmd
            End Get
            Set(value As ClsCommandWrapper)
                ' The wrapper is stored first, then WPCDFeatCmd is taken from it. If the second
                ' step throws, _WPCDCmd already holds the new value while WPCDFeatCmd keeps the
                ' old one.
                Me._WPCDCmd = value
                ' Precondition: value must be a ClsCommandWrapperBase and not Nothing. A different
                ' type raises InvalidCastException, and Nothing makes the WFeature access throw
                ' NullReferenceException.
                Me.WPCDFeatCmd = DirectCast(value, ClsCommandWrapperBase).WFeature
            End Set
        End Property

        ''' <summary>
        ''' Filled automatically each time WPCDCmd is set. A value assigned here directly lasts only
        ''' until WPCDCmd is assigned again.
        ''' </summary>
        <NonSerialized()> Protected _WPCDFeatCmd As ClsFeatureCommandWrapper
        ''' <summary>
        ''' Hier wird das Feature Cmd als FeatureCommand gespeichert, dieses Command ist aus dem CMD abgeleitet und kann verändert werden
        ''' </summary>
        Public Property WPCDFeatCmd() As ClsFeatureCommandWrapper
            Get
                Return Me._WPCDFeatCmd
            End Get
            Set(value As ClsFeatureCommandWrapper)
                Me._WPCDFeatCmd = value
            End Set
        End Property

        ''' <summary>
        ''' These FeatCmd fields hold handles to live program commands. They are NonSerialized and
        ''' independent: setting one does not touch PCDCmd, WPCDCmd or the others.
        ''' </summary>
        <NonSerialized()> Protected _PCDConstOffsetPoint As PCDLRN.FeatCmd
        Public Property PCDConstOffsetPoint() As PCDLRN.FeatCmd
            Get
                Return Me._PCDConstOffsetPoint
            End Get
            Set(ByVal value As PCDLRN.FeatCmd)
                Me._PCDConstOffsetPoint = value
            End Set
        End Property
        <NonSerialized()> Protected _PCDConstPiercePoint As PCDLRN.FeatCmd
        Public Property PCDConstPiercePoint() As PCDLRN.FeatCmd
            Get
                Return Me._PCDConstPiercePoint
            End Get
            Set(ByVal value As PCDLRN.FeatCmd)
                Me._PCDConstPiercePoint = value
            End Set
        End Property
        <NonSerialized()> Protected _PCDFeatCmd As PCDLRN.FeatCmd
        Public Property PCDFeatCmd() As PCDLRN.FeatCmd
            Get
                Return Me._PCDFeatCmd
            End Get
            Set(ByVal value As PCDLRN.FeatCmd)
                Me._PCDFeatCmd = value
            End Set
        End Property
        <NonSerialized()> Protected _PCDAutoFeatCmd As PCDLRN.FeatCmd
        Public Property PCDAutoFeatCmd() As PCDLRN.FeatCmd
            Get
                Return Me._PCDAutoFeatCmd
            End Get
            Set(ByVal value As PCDLRN.FeatCmd)
                Me._PCDAutoFeatCmd = value
            End Set
        End Property
        <NonSerialized()> Protected _PCDConstAlignPlane As PCDLRN.FeatCmd
        Public Property PCDConstAlignPlane() As PCDLRN.FeatCmd
            Get
                Return Me._PCDConstAlignPlane
            End Get
            Set(ByVal value As PCDLRN.FeatCmd)
                Me._PCDConstAlignPlane = value
            End Set
        End Property
        ''' <summary>
        ''' The change-manager fields are all NonSerialized. A deserialized feature has none
        ''' attached until they are assigned again.
        ''' </summary>
        <NonSerialized()> Protected _ChangeManagerDistanceDimensions As ChangeManager_DistanceDimensions
        Public Property ChangeManagerDistanceDimensions() As ChangeManager_DistanceDimensions
            Get
                Return Me._ChangeManagerDistanceDimensions
            End Get
            Set(ByVal value As ChangeManager_DistanceDimensions)
                Me._ChangeManagerDistanceDimensions = value
            End Set
        End Property
        <NonSerialized()> Protected _ChangeManagerProfileDimensions As ChangeManager_ProfileDimensionCommands
        Public Property ChangeManagerProfileDimensions() As ChangeManager_ProfileDimensionCommands
            Get
                Return Me._ChangeManagerProfileDimensions
            End Get
            Set(ByVal value As ChangeManager_ProfileDimensionCommands)
                Me._ChangeManagerProfileDimensions = value
            End Set
        End Property
        <NonSerialized()> Protected _ChangeManagerLocationDimensionCommands As ChangeManager_LocationDimensionCommands
        Public Property ChangeManagerLocationDimensionCommands() As ChangeManager_LocationDimensionCommands
            Get
                Return Me._ChangeManagerLocationDimensionCommands
            End Get
            Set(ByVal value As ChangeManager_LocationDimensionCommands)
                Me._ChangeManagerLocationDimensionCommands = value
            End Set
        End Property

        ''' <summary>
        ''' The backing field's name differs from the property name
        ''' ChangeManagerLocationDimensionCommand; partial parts and subclasses must use this field
        ''' name.
        ''' </summary>
        <NonSerialized()> Protected _ChangeManagerDimensionCommand As ChangeManager_LocationDimensionCommand
        Public Property ChangeManagerLocationDimensionCommand() As ChangeManager_LocationDimensionCommand
            Get
                Return Me._ChangeManagerDimensionCommand
            End Get
            Set(ByVal value As ChangeManager_LocationDimensionCommand)
                Me._ChangeManagerDimensionCommand = value
            End Set
        End Property
        <NonSerialized()> Protected _ChangeManagerAlignmentCommand As ChangeManager_AlignmentCommand
        Public Property ChangeManagerAlignmentCommand() As ChangeManager_AlignmentCommand
            Get
                Return Me._ChangeManagerAlignmentCommand
            End Get
            Set(ByVal value As ChangeManager_AlignmentCommand)
                Me._ChangeManagerAlignmentCommand = value
            End Set
        End Property
        <NonSerialized()> Protected _CM_VWFeatureInPCD As ChangeManager_VWFeatureInPCD
        Public Property CM_VWFeatureInPCD() As ChangeManager_VWFeatureInPCD
            Get
                Return Me._CM_VWFeatureInPCD
            End Get
            Set(ByVal value As ChangeManager_VWFeatureInPCD)
                Me._CM_VWFeatureInPCD = value
            End Set
        End Property
        <NonSerialized()> Protected _ChangeManager_AlignmentsCommands_RotateToFeature As ChangeManager_TransOffset_AlignCmds
        ''' <summary>
        ''' This property will be used if this feature is used to rotate the vehicle.
        ''' </summary>
        Public Property ChangeManager_AlignmentsCommands_RotateToFeature() As ChangeManager_TransOffset_AlignCmds
            Get
                Return Me._ChangeManager_AlignmentsCommands_RotateToFeature
            End Get
            Set(value As ChangeManager_TransOffset_AlignCmds)
                Me._ChangeManager_AlignmentsCommands_RotateToFeature = value
            End Set
        End Property
        ''' <summary>
        ''' Holds a list even though the property name is singular. It is Nothing unless something
        ''' assigns it, so check before iterating.
        ''' </summary>
        <NonSerialized()> Protected _ChangeManager_ThicknessAlignmentCommand As List(Of ChangeManager_ThicknessAlignmentCommand)
        Public Property ChangeManager_ThicknessAlignmentCommand() As List(Of ChangeManager_ThicknessAlignmentCommand)
            Get
                Return Me._ChangeManager_ThicknessAlignmentCommand
            End Get
            Set(value As List(Of ChangeManager_ThicknessAlignmentCommand))
                Me._ChangeManager_ThicknessAlignmentCommand = value
            End Set
        End Property

        ''' <summary>
        ''' Both contour-move lists hold raw PCDLRN.Command references rather than wrappers. Like
        ''' the other command data, they are dropped on serialization.
        ''' </summary>
        <NonSerialized()> Protected _ChangeManager_KonturPunktMoves As List(Of PCDLRN.Command)
        Public Property ChangeManager_KonturPunktMoves As List(Of PCDLRN.Command)
            Get
                Return Me._ChangeManager_KonturPunktMoves
            End Get
            Set(value As List(Of PCDLRN.Command))
                Me._ChangeManager_KonturPunktMoves = value
            End Set
        End Property
        <NonSerialized()> Protected _ChangeManager_KonturPunktMovesBehindFeatureAndBeforeELabel As List(Of PCDLRN.Command)
        Public Property ChangeManager_KonturPunktMovesBehindFeatureAndBeforeELabel As List(Of PCDLRN.Command)
            Get
                Return Me._ChangeManager_KonturPunktMovesBehindFeatureAndBeforeELabel
            End Get
            Set(value As List(Of PCDLRN.Command))
                Me._ChangeManager_KonturPunktMovesBehindFeatureAndBeforeELabel = value
            End Set
        End Property

#Region "Properties INS File"
        ''' <summary>
        ''' Backing field for IVWFeature.ID. The wrapper constructor copies it from the wrapper's
        ''' ID, and it is not kept in sync afterwards.
        ''' </summary>
        Protected _ID As String
        Public Property ID() As String Implements IVWFeature.ID
            Get
                Return Me._ID
            End Get
            Set(ByVal Value As String)
                Me._ID = Value
            End Set
        End Property
        Protected _Skip As Boolean
        Public Property Skip() As Boolean
            Get
                Return Me._Skip
            End Get
            Set(ByVal value As Boolean)
                Me._Skip = value
            End Set
        End Property

        Protected _DistanceFromCorner As Double
        Public Property DistanceFromCorner() As Double
            Get
                Return Me._DistanceFromCorner
            End Get
            Set(ByVal value As Double)
                Me._DistanceFromCorner = value
            End Set
        End Property
        ''' <summary>
        ''' Also written directly by the string constructor. The setter has no extra logic, so both
        ''' paths store the same value.
        ''' </summary>
        Protected _Distance As Double
        Public Property Distance() As Double
            Get
                Return Me._Distance
            End Get
            Set(ByVal value As Double)
                Me._Distance = value

            End Set
        End Property

        ''' <summary>
        ''' Var1 and Var2 are plain doubles. They read 0 until assigned, unless InitializeProperties
        ''' gives them another start value.
        ''' </summary>
        Protected _Var1 As Double
        Public Property Var1() As Double
            Get
                Return Me._Var1
            End Get
            Set(ByVal value As Double)
                Me._Var1 = value
            End Set
        End Property
        Protected _Var2 As Double
        Public Property Var2() As Double
            Get
                Return Me._Var2
            End Get
            Set(ByVal value As Double)
                Me._Var2 = value
            End Set
        End Property

        ''' <summary>
        ''' The TELRILIN fields are stored exactly as set; none of their setters validates the value
        ''' or updates other fields.
        ''' </summary>
        Protected _TELRILIN_STANDARDPART As String
        Public Property TELRILIN_STANDARDPART() As String
            Get
                Return Me._TELRILIN_STANDARDPART
            End Get
            Set(ByVal value As String)
                Me._TELRILIN_STANDARDPART = value
            End Set
        End Property
        Protected _TELRILIN_OFFSET_PROBING_PT As Double
        Public Property TELRILIN_OFFSET_PROBING_PT() As Double
            Get
                Return Me._TELRILIN_OFFSET_PROBING_PT
            End Get
            Set(ByVal value As Double)
                Me._TELRILIN_OFFSET_PROBING_PT = value
            End Set
        End Property
        Protected _TELRILIN_DIST_PLANE_PT As Double
        Public Property TELRILIN_DIST_PLANE_PT() As Double
            Get
                Return Me._TELRILIN_DIST_PLANE_PT
            End Get
            Set(ByVal value As Double)
                Me._TELRILIN_DIST_PLANE_PT = value
            End Set
        End Property
        Protected _TELRILIN_DIST_PRE_PROBING_PT1 As Double
        Public Property TELRILIN_DIST_PRE_PROBING_PT1() As Double
            Get
                Return Me._TELRILIN_DIST_PRE_PROBING_PT1
            End Get
            Set(ByVal value As Double)
                Me._TELRILIN_DIST_PRE_PROBING_PT1 = value
            End Set
        End Property
        Protected _TELRILIN_DIST_PRE_PROBING_PT2 As Double
        Public Property TELRILIN_DIST_PRE_PROBING_PT2() As Double
            Get
                Return Me._TELRILIN_DIST_PRE_PROBING_PT2
            End Get
            Set(ByVal value As Double)
                Me._TELRILIN_DIST_PRE_PROBING_PT2 = value
            End Set
        End Property
        Protected _TELRILIN_DIST_FORM_PT1 As Double
        Public Property TELRILIN_DIST_FORM_PT1() As Double
            Get
                Return Me._TELRILIN_DIST_FORM_PT1
            End Get
            Set(ByVal value As Double)
                Me._TELRILIN_DIST_FORM_PT1 = value
            End Set
        End Property
        Protected _TELRILIN_DIST_FORM_PT2 As Double
        Public Property TELRILIN_DIST_FORM_PT2() As Double
            Get
                Return Me._TELRILIN_DIST_FORM_PT2
            End Get
            Set(ByVal value As Double)
                Me._TELRILIN_DIST_FORM_PT2 = value
            End Set
        End Property
        Protected _TELRILIN_DIST_FORM_PT_BK As Double
        Public Property TELRILIN_DIST_FORM_PT_BK() As Double
            Get
                Return Me._TELRILIN_DIST_FORM_PT_BK
            End Get
            Set(ByVal value As Double)
                Me._TELRILIN_DIST_FORM_PT_BK = value
            End Set
        End Property
        Protected _TELRILIN_DIST_PRE_PROBING_PT_BK As Double
        Public Property TELRILIN_DIST_PRE_PROBING_PT_BK() As Double
            Get
                Return Me._TELRILIN_DIST_PRE_PROBING_PT_BK
            End Get
            Set(ByVal value As Double)
                Me._TELRILIN_DIST_PRE_PROBING_PT_BK = value
            End Set
        End Property

        Protected _ERule As String
        Public Property ERule() As String
            Get
                Return Me._ERule
            End Get
            Set(ByVal value As String)
                Me._ERule = value
            End Set
        End Property

        Protected _DimensionID As String
        Public Property DimensionID() As String
            Get
                Return Me._DimensionID
            End Get
            Set(ByVal value As String)
                Me._DimensionID = value
            End Set
        End Property

        ''' <summary>
        ''' ACTL, THEO and TARG each hold an oPoint reference or value exactly as set. None is
        ''' derived from the others.
        ''' </summary>
        Protected _ACTL As oPoint
        Public Property ACTL() As oPoint
            Get
                Return Me._ACTL
            End Get
            Set(ByVal value As oPoint)
                Me._ACTL = value
            End Set
        End Property
        Protected _THEO As oPoint
        Public Property THEO() As oPoint
            Get
                Return Me._THEO
            End Get
            Set(ByVal value As oPoint)
                Me._THEO = value
            End Set
        End Property
        Protected _TARG As oPoint
        Public Property TARG() As oPoint
            Get
                Return Me._TARG
            End Get
            Set(ByVal value As oPoint)
                Me._TARG = value
            End Set
        End Property

        ''' <summary>
        ''' The vector properties are independent stores: setting SurfaceVector, for example, does
        ''' not update SurfaceVectorTheo, SurfaceVectorTarg or SurfaceReportVector.
        ''' </summary>
        Protected _ReportVector As oIJK
        Public Property ReportVector() As oIJK
            Get
                Return Me._ReportVector
            End Get
            Set(ByVal value As oIJK)
                Me._ReportVector = value
            End Set
        End Property
        Protected _SurfaceVector As oIJK
        Public Property SurfaceVector() As oIJK
            Get
                Return Me._SurfaceVector
            End Get
            Set(ByVal value As oIJK)
                Me._SurfaceVector = value
            End Set
        End Property
        Protected _SurfaceVectorTheo As oIJK
        Public Property SurfaceVectorTheo() As oIJK
            Get
                Return Me._SurfaceVectorTheo
            End Get
            Set(ByVal value As oIJK)
                Me._SurfaceVectorTheo = value
            End Set
        End Property
        Protected _SurfaceVectorTarg As oIJK
        Public Property SurfaceVectorTarg() As oIJK
            Get
                Return Me._SurfaceVectorTarg
            End Get
            Set(ByVal value As oIJK)
                Me._SurfaceVectorTarg = value
            End Set
        End Property
        Protected _SurfaceReportVector As oIJK
        Public Property SurfaceReportVector() As oIJK
            Get
                Return Me._SurfaceReportVector
            End Get
            Set(ByVal value As oIJK)
                Me._SurfaceReportVector = value
            End Set
        End Property
        Protected _SlotVectorTheo As oIJK
        Public Property SlotVectorTheo() As oIJK
            Get
                Return Me._SlotVectorTheo
            End Get
            Set(ByVal value As oIJK)
                Me._SlotVectorTheo = value
            End Set
        End Property
        Protected _SlotVectorTarg As oIJK
        Public Property SlotVectorTarg() As oIJK
            Get
                Return Me._SlotVectorTarg
            End Get
            Set(ByVal value As oIJK)
                Me._SlotVectorTarg = value
            End Set
        End Property

        Protected _PlaneVector As oIJK
        Public Property PlaneVector() As oIJK
            Get
                Return Me._PlaneVector
            End Get
            Set(ByVal value As oIJK)
                Me._PlaneVector = value
            End Set
        End Property

        ''' <summary>
        ''' The DimAxis tolerances and the IsDimension flags are separate fields, and nothing in
        ''' this class sets one from the other. Code that changes a tolerance must set the matching
        ''' flag itself if it needs one.
        ''' </summary>
        Protected _DimAxis_X As oTol
        Public Property DimAxis_X() As oTol
            Get
                Return Me._DimAxis_X
            End Get
            Set(ByVal value As oTol)
                Me._DimAxis_X = value
            End Set
        End Property

        Protected _DimAxis_Y As oTol
        Public Property DimAxis_Y() As oTol
            Get
                Return Me._DimAxis_Y
            End Get
            Set(ByVal value As oTol)
                Me._DimAxis_Y = value
            End Set
        End Property

        Protected _DimAxis_Z As oTol
        Public Property DimAxis_Z() As oTol
            Get
                Return Me._DimAxis_Z
            End Get
            Set(ByVal value As oTol)
                Me._DimAxis_Z = value
            End Set
        End Property

        Protected _DimAxis_RT As oTol
        Public Property DimAxis_RT() As oTol
            Get
                Return Me._DimAxis_RT
            End Get
            Set(ByVal value As oTol)
                Me._DimAxis_RT = value
            End Set
        End Property

        Protected _DimAxis_D As oTol
        Public Property DimAxis_D() As oTol
            Get
                Return Me._DimAxis_D
            End Get
            Set(ByVal value As oTol)
                Me._DimAxis_D = value
            End Set
        End Property

        Protected _DimAxis_L As oTol
        Public Property DimAxis_L() As oTol
            Get
                Return Me._DimAxis_L
            End Get
            Set(ByVal value As oTol)
                Me._DimAxis_L = value
            End Set
        End Property

        Protected _IsToolkitCommand As Boolean
        Public Property IsToolkitCommand() As Boolean
            Get
                Return Me._IsToolkitCommand
            End Get
            Set(ByVal value As Boolean)
                Me._IsToolkitCommand = value
            End Set
        End Property

        ''' <summary>
        ''' The field name differs from the property name ToolkitCommandParentFeatureID; code inside
        ''' the class family has to use this name.
        ''' </summary>
        Protected _ToolkitCommandOuterID As String
        Public Property ToolkitCommandParentFeatureID() As String
            Get
                Return Me._ToolkitCommandOuterID
            End Get

            Set(ByVal value As String)
                Me._ToolkitCommandOuterID = value
            End Set
        End Property


        Protected _IsDimensionX As Boolean
        ''' <summary>
        ''' No access modifier on the IsDimension properties, so they are Public by VB's default for
        ''' class members.
        ''' </summary>
        Property IsDimensionX() As Boolean
            Get
                Return Me._IsDimensionX
            End Get
            Set(ByVal value As Boolean)
                Me._IsDimensionX = value
            End Set
        End Property


        Protected _IsDimensionY As Boolean
        Property IsDimensionY() As Boolean
            Get
                Return Me._IsDimensionY
            End Get
            Set(ByVal value As Boolean)
                Me._IsDimensionY = value
            End Set
        End Property

        Protected _IsDimensionZ As Boolean
        Property IsDimensionZ() As Boolean
            Get
                Return Me._IsDimensionZ
            End Get
            Set(ByVal value As Boolean)
                Me._IsDimensionZ = value
            End Set
        End Property

        Protected _IsDimensionRT As Boolean
        Property IsDimensionRT() As Boolean
            Get
                Return Me._IsDimensionRT
            End Get
            Set(ByVal value As Boolean)
                Me._IsDimensionRT = value
            End Set
        End Property

        Protected _IsDimensionD As Boolean
        Property IsDimensionD() As Boolean
            Get
                Return Me._IsDimensionD
            End Get
            Set(ByVal value As Boolean)
                Me._IsDimensionD = value
            End Set
        End Property

        Protected _IsDimensionDA As Boolean
        Property IsDimensionDA() As Boolean
            Get
                Return Me._IsDimensionDA
            End Get
            Set(ByVal value As Boolean)
                Me._IsDimensionDA = value
            End Set
        End Property

        Protected _IsDimensionDB As Boolean
        Property IsDimensionDB() As Boolean
            Get
                Return Me._IsDimensionDB
            End Get
            Set(ByVal value As Boolean)
                Me._IsDimensionDB = value
            End Set
        End Property

        Protected _IsDimensionL As Boolean
        Property IsDimensionL() As Boolean
            Get
                Return Me._IsDimensionL
            End Get
            Set(ByVal value As Boolean)
                Me._IsDimensionL = value
            End Set
        End Property

        ''' <summary>
        ''' T1, T2 and T3 are free strings stored unchanged, with no parsing or checks on set.
        ''' </summary>
        Protected _T1 As String
        Public Property T1() As String
            Get
                Return Me._T1
            End Get
            Set(ByVal value As String)
                Me._T1 = value
            End Set
        End Property
        Protected _T2 As String
        Public Property T2() As String
            Get
                Return Me._T2
            End Get
            Set(ByVal value As String)
                Me._T2 = value
            End Set
        End Property
        Protected _T3 As String
        Public Property T3() As String
            Get
                Return Me._T3
            End Get
            Set(ByVal value As String)
                Me._T3 = value
            End Set
        End Property

        ''' <summary>
        ''' The ClsUID is held by reference and serialized with the feature.
        ''' </summary>
        Protected _UID As ClsUID
        Public Property UID() As ClsUID
            Get
                Return Me._UID
            End Get
            Set(ByVal value As ClsUID)
                Me._UID = value
            End Set
        End Property

        ''' <summary>
        ''' The value is whatever the caller assigns; no code in this class recomputes it when
        ''' commands move.
        ''' </summary>
        Protected _IndexInPP As Integer
        ''' <summary>
        ''' Index of the current command within the PP
        ''' </summary>
        Public Property IndexInPP() As Integer Implements IVWFeature.IndexInPP
            Get
                Return Me._IndexInPP
            End Get
            Set(value As Integer)
                Me._IndexInPP = value
            End Set
        End Property

        Protected _DesiredPoint As String
        Public Property DesiredPoint As String
            Get
                Return Me._DesiredPoint
            End Get
            Set(value As String)
                Me._DesiredPoint = value
            End Set
        End Property
        ''' <summary>
        ''' Field initializers run before the constructor body, so InitializeProperties can still
        ''' overwrite these start values. Without such an overwrite, a new feature starts with role
        ''' UNKOWN, update case IsNotSupported, write case NEW_CREATED_FEATURE and export case
        ''' UNKNOWN.
        ''' </summary>
        Protected _RoleName As ENUM_ROLE = ENUM_ROLE.UNKOWN
        Public Property RoleName() As ENUM_ROLE
            Get
                Return Me._RoleName
            End Get
            Set(ByVal value As ENUM_ROLE)
                Me._RoleName = value
            End Set
        End Property
        Protected _UpdateCase As ENUM_UPDATE_CASE = ENUM_UPDATE_CASE.IsNotSupported
        Public Property UpdateCase() As ENUM_UPDATE_CASE
            Get
                Return Me._UpdateCase
            End Get
            Set(ByVal value As ENUM_UPDATE_CASE)
                Me._UpdateCase = value
            End Set
        End Property

        ''' <summary>
        ''' Backing field for IVWFeature.WriteCase. Its start value NEW_CREATED_FEATURE applies to
        ''' every constructor unless something reassigns it.
        ''' </summary>
        Protected _WriteCase As ENUM_WRITECASE = ENUM_WRITECASE.NEW_CREATED_FEATURE
        Public Property WriteCase() As ENUM_WRITECASE Implements IVWFeature.WriteCase
            Get
                Return Me._WriteCase
            End Get
            Set(ByVal value As ENUM_WRITECASE)
                Me._WriteCase = value
            End Set
        End Property

        Protected _CSVExportCase As ENUM_CSVEXPORTCASE = ENUM_CSVEXPORTCASE.UNKNOWN
        Public Property CSVExportCase() As ENUM_CSVEXPORTCASE
            Get
                Return Me._CSVExportCase
            End Get
            Set(ByVal value As ENUM_CSVEXPORTCASE)
                Me._CSVExportCase = value
            End Set
        End Property


        ''' <summary>
        ''' Holds the VWContourPoint as set; unlike the command fields, it is serialized with the
        ''' feature.
        ''' </summary>
        Protected _ESFContourPoint As VWContourPoint
        Public Property ESFContourPoint() As VWContourPoint
            Get
                Return Me._ESFContourPoint
            End Get
            Set(ByVal value As VWContourPoint)
                Me._ESFContourPoint = value
            End Set
        End Property

#End Region


    End Class
End Namespace
