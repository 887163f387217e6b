' Holds the shared state of a hole-type measurement feature and moves it between a CSV feature, a
' PCDLRN command's toolkit data, and XML via the serialization attributes. Create_FromCSVFeature
' fills the properties from a ClsCSVFeature. Update_VWHoleFeature then writes them onto a command
' as toolkit entries, and Read_FromCommand_VWHoleFeature reads the same keys back.
' Convert_ToCSVFeature goes the other way through the wrapped ClsVWFeature. Most strategy data
' lives in that wrapped Feature object, which WriteCase proxies and which the create and read
' paths replace wholesale. Each Function member catches its own exceptions and shows them in a
' message box rather than rethrowing.
Imports Common.PCDWrapper.ClsUID
Imports Common.PCDWrapper.Classes

Imports System.Xml.Serialization
Imports System.Windows

Namespace ProcessINSFile
	Partial Public MustInherit Class VW_HOLE
		Inherits ClsVWFeatureBase
		Implements IVWFeature
		'New (06.03.2015)
		Public Sub New(ByVal CSVSettings As oCSVSettings)
			' Field initializers have already run before this body, so _Feature was first built
			' from the default oCSVSettings instance that _CSVSettings starts with. Setting
			' _CSVSettings first and then rebuilding _Feature means the wrapped feature is made
			' from the settings passed in.
			_CSVSettings = CSVSettings
			_Feature = New ClsVWFeature(Me, CSVSettings)
		End Sub
		'Interface
		Private _CSVSettings As New oCSVSettings
		Private _Layer As String
		Private _IsSymmetrical As Boolean
		Public Property Layer() As String Implements IVWFeature.Layer
			Get
				Return _Layer
			End Get
			Set(ByVal value As String)
				_Layer = value
			End Set
		End Property
		Public Property IsSymmetrical() As Boolean Implements IVWFeature.IsSymmetrical
			Get
				Return _IsSymmetrical
			End Get
			Set(ByVal value As Boolean)
				_IsSymmetrical = value
			End Set
		End Property
		Public Property CSVSettings() As oCSVSettings
			Get
				Return _CSVSettings
			End Get
			Set(ByVal value As oCSVSettings)
				_CSVSettings = value
			End Set
		End Property
		''' <summary>
		''' Create_FromCSVFeature copies this from Feature.ID and Read_FromCommand_VWHoleFeature
		''' from cmd.ID. Update_VWHoleFeature writes it to cmd.ID before anything else.
		''' </summary>
		Protected _ID As String
		<XmlAttribute()>
		Public Property ID() As String Implements IVWFeature.ID
			Get
				Return _ID
			End Get
			Set(ByVal value As String)
				_ID = value
			End Set
		End Property
		Protected _IndexInPP As Integer
		Public Property IndexInPP() As Integer Implements IVWFeature.IndexInPP
			Get
				Return _IndexInPP
			End Get
			Set(ByVal value As Integer)
				_IndexInPP = value
			End Set
		End Property
		'MessStrategie
		Protected _Feature As New ClsVWFeature(Me, CSVSettings)
		''' <summary>
		''' Create_FromCSVFeature and Read_FromCommand_VWHoleFeature replace this wholesale. It must
		''' be non-null whenever Convert_ToCSVFeature, Update_VWHoleFeature or WriteCase run, since
		''' each dereferences it without a check.
		''' </summary>
		Public Property Feature() As ClsVWFeature
			Get
				Return _Feature
			End Get
			Set(ByVal value As ClsVWFeature)
				_Feature = value
			End Set
		End Property
		'CSVFeature
		Protected _CSVFeature As ClsCSVFeature
		Public Property CSVFeature() As ClsCSVFeature
			Get
				Return _CSVFeature
			End Get
			Set(ByVal value As ClsCSVFeature)
				_CSVFeature = value
			End Set
		End Property
#Region "Common VW_Feature properties"
		''' <summary>
		''' Excluded from XML; its Hi and Lo parts are refilled from cmd.GetUniqueID when the
		''' feature is read from a command.
		''' </summary>
		Protected _UID As New Common.PCDWrapper.ClsUID
		<XmlIgnore()>
		Public Property UID() As Common.PCDWrapper.ClsUID
			Get
				Return _UID
			End Get
			Set(value As Common.PCDWrapper.ClsUID)
				_UID = value
			End Set
		End Property
		Protected _CounterClockwise As String
		<XmlElement(ElementName:="CounterClockwise")>
		Public Property CounterClockwise() As String
			Get
				Return _CounterClockwise
			End Get
			Set(ByVal value As String)
				_CounterClockwise = value
			End Set
		End Property
		''' <summary>
		''' LongSpacer and LongDepth are not set by the CSV path in this class. They are written to
		''' the command only for newly created features and are read back from the keys of the same
		''' names.
		''' </summary>
		Protected _LongSpacer As Double
		<XmlElement(ElementName:="LongSpacer")>
		Public Property LongSpacer() As Double
			Get
				Return _LongSpacer
			End Get
			Set(ByVal value As Double)
				_LongSpacer = value
			End Set
		End Property
		Protected _LongDepth As Double
		<XmlElement(ElementName:="LongDepth")>
		Public Property LongDepth() As Double
			Get
				Return _LongDepth
			End Get
			Set(ByVal value As Double)
				_LongDepth = value
			End Set
		End Property
		''' <summary>
		''' Comes from the TELRILIN_DIST_PLANE_PT parameter when created from CSV. It is written
		''' under ShortSpacer for new features and again whenever that parameter is flagged as
		''' changed.
		''' </summary>
		Protected _ShortSpacer As Double
		<XmlElement(ElementName:="ShortSpacer")>
		Public Property ShortSpacer() As Double
			Get
				Return _ShortSpacer
			End Get
			Set(ByVal value As Double)
				_ShortSpacer = value
			End Set
		End Property
		''' <summary>
		''' Comes from TELRILIN_OFFSET_PROBING_PT when created from CSV, with its sign inverted for
		''' features marked for vector flipping.
		''' </summary>
		Protected _ShortDepth As Double
		<XmlElement(ElementName:="ShortDepth")>
		Public Property ShortDepth() As Double
			Get
				Return _ShortDepth
			End Get
			Set(ByVal value As Double)
				_ShortDepth = value
			End Set
		End Property

		''' <summary>
		''' Starts at 1 rather than the Double default of 0.
		''' </summary>
		Protected _DistanceFromCorner As Double = 1
		<XmlElement(ElementName:="DistanceFromCorner")>
		Public Property DistanceFromCorner() As Double
			Get
				Return _DistanceFromCorner
			End Get
			Set(ByVal value As Double)
				_DistanceFromCorner = value
			End Set
		End Property
		Protected _SafeMovePnt As New oXYZ
		<XmlElement(ElementName:="SafeMovePnt")>
		Public Overloads Property SafeMovePnt() As oXYZ
			Get
				Return _SafeMovePnt
			End Get
			Set(ByVal value As oXYZ)
				_SafeMovePnt = value
			End Set
		End Property
		''' <summary>
		''' Read from the SafeDistance toolkit key; this class does not write it back to a command.
		''' </summary>
		Protected _SafeDistance As Double
		<XmlElement(ElementName:="SafeDistance")>
		Public Overloads Property SafeDistance() As Double
			Get
				Return _SafeDistance
			End Get
			Set(ByVal value As Double)
				_SafeDistance = value
			End Set
		End Property
		Protected _RMeas As New oRMEAS ' Added 10.05.2019
		Public Property RMeas() As oRMEAS Implements IVWFeature.RMeas
			Get
				Return _RMeas
			End Get
			Set(ByVal value As oRMEAS)
				_RMeas = value
			End Set
		End Property
		''' <summary>
		''' These three rule strings start as String.Empty rather than Nothing.
		''' </summary>
		Protected _Valvivia_ERule As String = String.Empty
		<System.Xml.Serialization.XmlAttribute(DataType:="string", AttributeName:="Valvivia_ERule")>
		Public Property Valvivia_ERule() As String
			Get
				Return _Valvivia_ERule
			End Get
			Set(ByVal value As String)
				_Valvivia_ERule = value
			End Set
		End Property
		Protected _VW_ERule As String = String.Empty
		<System.Xml.Serialization.XmlAttribute(DataType:="string", AttributeName:="VW_ERule")>
		Public Property VW_ERule() As String
			Get
				Return _VW_ERule
			End Get
			Set(ByVal value As String)
				_VW_ERule = value
			End Set
		End Property
		Protected _HOLE_ERule As String = String.Empty
		<System.Xml.Serialization.XmlAttribute(DataType:="string", AttributeName:="HOLE_ERule")>
		Public Property HOLE_ERule() As String
			Get
				Return _HOLE_ERule
			End Get
			Set(ByVal value As String)
				_HOLE_ERule = value
			End Set
		End Property

		Protected _HOLE_Search As oCSVSettings.ENUM_SUCHLAUF = oCSVSettings.ENUM_SUCHLAUF.OFF
		<System.Xml.Serialization.XmlAttribute(AttributeName:="Hole Search", DataType:="Integer")>
		Public Property HOLE_Search() As oCSVSettings.ENUM_SUCHLAUF
			Get
				Return _CSVSettings.Suchlauf1
			End Get
			Set(ByVal value As oCSVSettings.ENUM_SUCHLAUF)
				_HOLE_Search = value
			End Set
		End Property

		''' <summary>
		''' HOLE_CheckStamped and HOLE_ShowErrorMessageIfNotStamped default to True, but
		''' Create_FromCSVFeature turns both off and sets HOLE_CheckDistanceStamped to 1. All three
		''' reach the command only for newly created features.
		''' </summary>
		Protected _HOLE_CheckStamped As Boolean = True
		<System.Xml.Serialization.XmlAttribute(DataType:="string", AttributeName:="Check if stamped")>
		Public Property HOLE_CheckStamped() As Boolean
			Get
				Return _HOLE_CheckStamped
			End Get
			Set(ByVal value As Boolean)
				_HOLE_CheckStamped = value
			End Set
		End Property
		Protected _HOLE_CheckDistanceStamped As Double
		<System.Xml.Serialization.XmlAttribute(DataType:="string", AttributeName:="Check Distance")>
		Public Property HOLE_CheckDistanceStamped() As Double
			Get
				Return _HOLE_CheckDistanceStamped
			End Get
			Set(ByVal value As Double)
				_HOLE_CheckDistanceStamped = value
			End Set
		End Property

		Protected _HOLE_ShowErrorMessageIfNotStamped As Boolean = True
		<System.Xml.Serialization.XmlAttribute(DataType:="string", AttributeName:="Show message if not stamped")>
		Public Property HOLE_ShowErrorMessageIfNotStamped() As Boolean
			Get
				Return _HOLE_ShowErrorMessageIfNotStamped
			End Get
			Set(ByVal value As Boolean)
				_HOLE_ShowErrorMessageIfNotStamped = value
			End Set
		End Property
		''' <summary>
		''' Overridable, unlike its neighbours, so a derived hole type can supply its own value.
		''' </summary>
		Protected _SmallestDimension As Double
		<XmlElement(ElementName:="SmallestDimension")>
		Public Overridable Property SmallestDimension() As Double
			Get
				Return _SmallestDimension
			End Get
			Set(ByVal value As Double)
				_SmallestDimension = value
			End Set
		End Property

#End Region
#Region "Derived VW_Feature properties"
		''' <summary>
		''' The Artifact members describe a standard part. Read_NormteilProperties fills the
		''' diameter, base and length values from a Normteil, and Read_FromCommand_VWHoleFeature
		''' reloads them from toolkit keys. Of these, Update_VWHoleFeature writes only ArtifactID to
		''' the command.
		''' </summary>
		Protected _ArtifactType As String
		Public Property ArtifactType() As String
			Get
				Return _ArtifactType
			End Get
			Set(ByVal value As String)
				_ArtifactType = value
			End Set
		End Property
		Protected _ArtifactID As String
		Public Property ArtifactID() As String
			Get
				Return _ArtifactID
			End Get
			Set(ByVal value As String)
				_ArtifactID = value
			End Set
		End Property
		Protected _ArtifactMeasureBasePlane As Boolean
		Public Property ArtifactMeasureBasePlane() As Boolean
			Get
				Return _ArtifactMeasureBasePlane
			End Get
			Set(ByVal value As Boolean)
				_ArtifactMeasureBasePlane = value
			End Set
		End Property
		''' <summary>
		''' Created eagerly because the command reader assigns X, Y and Z component by component
		''' into the existing object.
		''' </summary>
		Protected _ArtifactTheoCoord As New oXYZ
		Public Property ArtifactTheoCoord() As oXYZ
			Get
				Return _ArtifactTheoCoord
			End Get
			Set(ByVal value As oXYZ)
				_ArtifactTheoCoord = value
			End Set
		End Property
		''' <summary>
		''' Created eagerly for the same reason as the coordinates: I, J and K are assigned one at a
		''' time into this object.
		''' </summary>
		Protected _ArtifactTheoVector As New oIJK
		Public Property ArtifactTheoVector As oIJK
			Get
				Return _ArtifactTheoVector
			End Get
			Set(ByVal value As oIJK)
				_ArtifactTheoVector = value
			End Set
		End Property
		Protected _ArtifactMeasCoord As New oXYZ
		Public Property ArtifactMeasCoord() As oXYZ
			Get
				Return _ArtifactMeasCoord
			End Get
			Set(ByVal value As oXYZ)
				_ArtifactMeasCoord = value
			End Set
		End Property
		Protected _ArtifactMeasVector As New oIJK
		Public Property ArtifactMeasVector As oIJK
			Get
				Return _ArtifactMeasVector
			End Get
			Set(ByVal value As oIJK)
				_ArtifactMeasVector = value
			End Set
		End Property

		Protected _ArtifactTheoDiameter As Double
		Public Property ArtifactTheoDiameter() As Double
			Get
				Return _ArtifactTheoDiameter
			End Get
			Set(ByVal value As Double)
				_ArtifactTheoDiameter = value
			End Set
		End Property
		Protected _ArtifactMeasDiameter As Double
		Public Property ArtifactMeasDiameter() As Double
			Get
				Return _ArtifactMeasDiameter
			End Get
			Set(ByVal value As Double)
				_ArtifactMeasDiameter = value
			End Set
		End Property
		Protected _ArtifactBaseHeight As Double
		Public Property ArtifactBaseHeight() As Double
			Get
				Return _ArtifactBaseHeight
			End Get
			Set(ByVal value As Double)
				_ArtifactBaseHeight = value
			End Set
		End Property
		''' <summary>
		''' Set to half of the part's DA value, so a DA of 12 gives a base radius of 6.
		''' </summary>
		Protected _ArtifactBaseRadius As Double
		Public Property ArtifactBaseRadius() As Double
			Get
				Return _ArtifactBaseRadius
			End Get
			Set(ByVal value As Double)
				_ArtifactBaseRadius = value
			End Set
		End Property
		Protected _ArtifactTheoLength As Double
		Public Property ArtifactTheoLength() As Double
			Get
				Return _ArtifactTheoLength
			End Get
			Set(ByVal value As Double)
				_ArtifactTheoLength = value
			End Set
		End Property
		Protected _ArtifactMeasLength As Double
		Public Property ArtifactMeasLength() As Double
			Get
				Return _ArtifactMeasLength
			End Get
			Set(ByVal value As Double)
				_ArtifactMeasLength = value
			End Set
		End Property
		Protected _ArtifactTheoTopDiameter As Double
		Public Property ArtifactTheoTopDiameter() As Double
			Get
				Return _ArtifactTheoTopDiameter
			End Get
			Set(ByVal value As Double)
				_ArtifactTheoTopDiameter = value
			End Set
		End Property
		Protected _ArtifactMeasTopDiameter As Double
		Public Property ArtifactMeasTopDiameter() As Double
			Get
				Return _ArtifactMeasTopDiameter
			End Get
			Set(ByVal value As Double)
				_ArtifactMeasTopDiameter = value
			End Set
		End Property

		''' <summary>
		''' Read back from the toolkit key ArtifactNumberOfPoints.
		''' </summary>
		Protected _ArtifactNumberOfPointsPerLevel As Integer
		Public Property ArtifactNumberOfPointsPerLevel() As Integer
			Get
				Return _ArtifactNumberOfPointsPerLevel
			End Get
			Set(ByVal value As Integer)
				_ArtifactNumberOfPointsPerLevel = value
			End Set
		End Property
		Protected _ArtifactNumberOfLevels As Integer
		Public Property ArtifactNumberOfLevels() As Integer
			Get
				Return _ArtifactNumberOfLevels
			End Get
			Set(ByVal value As Integer)
				_ArtifactNumberOfLevels = value
			End Set
		End Property
		Protected _ArtifactCounterClockwise As Boolean
		Public Property ArtifactCounterClockwise() As Boolean
			Get
				Return _ArtifactCounterClockwise
			End Get
			Set(ByVal value As Boolean)
				_ArtifactCounterClockwise = value
			End Set
		End Property
		Protected _ArtifactStartAngle As Double
		Public Property ArtifactStartAngle() As Double
			Get
				Return _ArtifactStartAngle
			End Get
			Set(ByVal value As Double)
				_ArtifactStartAngle = value
			End Set
		End Property
		Protected _ArtifactStartAngle2 As Double
		Public Property ArtifactStartAngle2() As Double
			Get
				Return _ArtifactStartAngle2
			End Get
			Set(ByVal value As Double)
				_ArtifactStartAngle2 = value
			End Set
		End Property
		Protected _ArtifactSpanAngle As Double
		Public Property ArtifactSpanAngle() As Double
			Get
				Return _ArtifactSpanAngle
			End Get
			Set(ByVal value As Double)
				_ArtifactSpanAngle = value
			End Set
		End Property
		Protected _ArtifactTopClearanceDistance As Double
		Public Property ArtifactTopClearanceDistance() As Double
			Get
				Return _ArtifactTopClearanceDistance
			End Get
			Set(ByVal value As Double)
				_ArtifactTopClearanceDistance = value
			End Set
		End Property
		Protected _ArtifactBottomClearanceDistance As Double
		Public Property ArtifactBottomClearanceDistance() As Double
			Get
				Return _ArtifactBottomClearanceDistance
			End Get
			Set(ByVal value As Double)
				_ArtifactBottomClearanceDistance = value
			End Set
		End Property
		Protected _ArtifactBasePlaneSpacer As Double
		Public Property ArtifactBasePlaneSpacer() As Double
			Get
				Return _ArtifactBasePlaneSpacer
			End Get
			Set(ByVal value As Double)
				_ArtifactBasePlaneSpacer = value
			End Set
		End Property
		''' <summary>
		''' Set only from a Gewindestift part's Pitch.
		''' </summary>
		Protected _TheoPitch As Double
		Public Property TheoPitch() As Double
			Get
				Return _TheoPitch
			End Get
			Set(ByVal value As Double)
				_TheoPitch = value
			End Set
		End Property


		''' <summary>
		''' Wie schon in der MST-Maske kann es auch bei den verschiedenen abgeleiteten normteilbasierten Messstrategien hilfreich sein einen WriteCase zu haben
		''' WriteCase selbst ist dann ein Proxy zum WriteCase des VW_FEATURES
		''' </summary>
		''' <remarks>Needed for VW_Stamped_Holes only (for now)</remarks>
		Public Property WriteCase() As ClsVWFeature.ENUM_WRITECASE Implements IVWFeature.WriteCase
			Get
				' Reads and writes go straight to _Feature, so replacing Feature changes the value
				' seen here. Update_VWHoleFeature writes the full set of hole keys only when this
				' is NEW_CREATED_FEATURE.
				Return _Feature.WriteCase
			End Get
			Set(ByVal value As ClsVWFeature.ENUM_WRITECASE)
				_Feature.WriteCase = value
			End Set
		End Property

#End Region
		''' <summary>
		''' Maps the search mode to the integer code stored under HOLE_Search: OFF gives 2, MANUAL 0
		''' and SHANK 1, and any other value keeps the default 2. Returns True once the put
		''' succeeds; otherwise it shows the error and returns False. Update_VWHoleFeature calls it
		''' only for newly created features.
		''' </summary>
		Public Function Write_HoleSearch_Property(ByRef Cmd As PCDLRN.Command) As Boolean
			Dim bRet As Boolean = False
			Try
				Dim iLauf As Integer = 2
				Select Case HOLE_Search
					Case oCSVSettings.ENUM_SUCHLAUF.OFF : iLauf = 2
					Case oCSVSettings.ENUM_SUCHLAUF.MANUAL : iLauf = 0
					Case oCSVSettings.ENUM_SUCHLAUF.SHANK : iLauf = 1
				End Select
				Cmd.PutToolkitData(iLauf, "HOLE_Search")
				bRet = True
			Catch ex As Exception
				MessageBox.Show(ex.Message, "Write_HoleSearch_Property", MessageBoxButton.OK, MessageBoxImage.Exclamation)
			End Try
			Return bRet
		End Function
		''' <summary>
		''' Restores the TK command properties used bei HOLE and all derived Classes.
		''' </summary>
		''' <param name="cmd"></param>
		''' <returns>True, if succeeded</returns>
		''' <remarks>The properties are not exposed over xml-Serialization</remarks>
		Public Overridable Function Read_FromCommand_VWHoleFeature(ByVal cmd As PCDLRN.Command, ByRef Parent As IVWFeature) As Boolean
			' All reads run in a fixed order inside one Try. An exception part way leaves the
			' earlier properties already overwritten while the later ones keep their old values,
			' and the method returns False.
			Dim bRet As Boolean = False
			Try
				ID = cmd.ID
				Dim iHi As Integer = 0
				Dim iLo As Integer = 0
				' GetUniqueID fills both halves through its ByRef arguments, and they are stored
				' into the existing UID object rather than a new one.
				cmd.GetUniqueID(iHi, iLo)
				UID.Hi = iHi
				UID.Lo = iLo
				' Feature becomes whatever Read_VWFeature returns; the mirroring block at the end
				' runs only if that result is not Nothing.
				Feature = ClsVWFeature.Read_VWFeature("", cmd, Parent)
				MP = cmd.GetToolkitData("VWMP")
				SetID = cmd.GetToolkitData("Set")

				' Numeric and boolean entries pass through CStr and the Read_*ValueFromTKCommand
				' helpers rather than direct casts, so those helpers decide how each raw toolkit
				' value is turned into a number or flag.
				ActlThickness = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("ActlThickness")))
				' HOLE_Search is stored as a number, so it is read as a Double and narrowed with
				' CInt before it reaches the enum-typed property.
				HOLE_Search = CInt(ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("HOLE_Search"))))
				HOLE_CheckStamped = ClsVWFeature.Read_BooleanValueFromTKCommand(CStr(cmd.GetToolkitData("HOLE_CheckStamped")))
				HOLE_CheckDistanceStamped = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("HOLE_CheckDistanceStamped")))
				HOLE_ShowErrorMessageIfNotStamped = ClsVWFeature.Read_BooleanValueFromTKCommand(CStr(cmd.GetToolkitData("HOLE_ShowErrorMessageIfNotStamped")))
				SafeDistance = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("SafeDistance")))
				LongDepth = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("LongDepth")))
				ShortDepth = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("ShortDepth")))
				LongSpacer = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("LongSpacer")))
				ShortSpacer = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("ShortSpacer")))

				'Normteilatributes
				ArtifactID = cmd.GetToolkitData("ARTIFACT")
				ArtifactType = cmd.GetToolkitData("ArtifactType")
				ArtifactMeasureBasePlane = ClsVWFeature.Read_BooleanValueFromTKCommand(CStr(cmd.GetToolkitData("ArtifactMeasureBasePlane")))
				' Vector components are stored under keys ending in .X, .Y and .Z but land in I, J
				' and K. Theo and meas values are read in interleaved pairs into the objects
				' created by the field initializers.
				ArtifactTheoVector.I = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("ArtifactTheoVector.X")))
				ArtifactMeasVector.I = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("ArtifactMeasVector.X")))
				ArtifactTheoVector.J = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("ArtifactTheoVector.Y")))
				ArtifactMeasVector.J = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("ArtifactMeasVector.Y")))
				ArtifactTheoVector.K = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("ArtifactTheoVector.Z")))
				ArtifactMeasVector.K = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("ArtifactMeasVector.Z")))

				ArtifactTheoCoord.X = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("ArtifactTheoCoord.X")))
				ArtifactMeasCoord.X = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("ArtifactMeasCoord.X")))
				ArtifactTheoCoord.Y = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("ArtifactTheoCoord.Y")))
				ArtifactMeasCoord.Y = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("ArtifactMeasCoord.Y")))
				ArtifactTheoCoord.Z = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("ArtifactTheoCoord.Z")))
				ArtifactMeasCoord.Z = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("ArtifactMeasCoord.Z")))
				ArtifactTheoDiameter = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("ArtifactTheoDiameter")))
				ArtifactMeasDiameter = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("MeasTheoDiameter")))
				ArtifactTheoLength = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("ArtifactTheoLength")))
				ArtifactMeasLength = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("ArtifactMeasLength")))
				ArtifactTheoTopDiameter = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("ArtifactTheoTopDiameter")))
				ArtifactMeasTopDiameter = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("ArtifactMeasTopDiameter")))
				' CInt rounds to the nearest integer with ties to even, so a stored 7.5 becomes 8
				' and 6.5 becomes 6; the level count below is converted the same way.
				ArtifactNumberOfPointsPerLevel = CInt(ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("ArtifactNumberOfPoints"))))
				ArtifactNumberOfLevels = CInt(ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("ArtifactNumberOfLevels"))))
				ArtifactCounterClockwise = ClsVWFeature.Read_BooleanValueFromTKCommand(CStr(cmd.GetToolkitData("ArtifactCounterClockwise")))
				ArtifactStartAngle = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("ArtifactStartAngle")))
				ArtifactSpanAngle = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("ArtifactSpanAngle")))
				ArtifactStartAngle2 = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("ArtifactStartAngle2")))
				ArtifactTopClearanceDistance = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("ArtifactTopClearanceDistance")))
				ArtifactBottomClearanceDistance = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("ArtifactBottomClearanceDistance")))
				ArtifactBasePlaneSpacer = ClsVWFeature.Read_DoubleValueFromTKCommand(CStr(cmd.GetToolkitData("BasePlaneSpacer")))

				' This mirrors the values just read into the strategy's parameters with the same
				' pairing Create_FromCSVFeature uses. ShortDepth maps to TELRILIN_OFFSET_PROBING_PT and
				' ShortSpacer maps to TELRILIN_DIST_PLANE_PT.
				If Feature IsNot Nothing Then
					Feature.ActlThickness = ActlThickness
					Feature.TELRILIN_OFFSET_PROBING_PT = ShortDepth
					Feature.TELRILIN_DIST_PLANE_PT = ShortSpacer
					Feature.TELRILIN_STANDARDPART = ArtifactID
				End If
				bRet = True
			Catch ex As Exception
				MessageBox.Show(ex.Message, "VW_HOLE - Read_FromCommand_VWHoleFeature()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
			End Try
			Return bRet
		End Function


		''' <summary>
		''' Convert the current feature to CSVFeature
		''' </summary>
		''' <param name="Parent"></param>
		''' <param name="_PlaneCnt"></param>
		''' <returns>the new CSVFeature Or Nothing, if failed</returns>
		''' <remarks></remarks>
		Public Function Convert_ToCSVFeature(Parent As Object, Optional ByRef _PlaneCnt As Integer = -1) As ClsCSVFeature Implements IVWFeature.Convert_ToCSVFeature
			Dim CSVFeature As ClsCSVFeature = Nothing
			Try
				CSVFeature = Feature.Convert_ToCSVFeature(Parent)
			Catch ex As Exception
				MessageBox.Show(ex.Message & vbNewLine & vbNewLine & ID, "Convert_ToCSVFeature", MessageBoxButton.OK, MessageBoxImage.Exclamation)
			End Try
			Return CSVFeature
		End Function


		Overridable Function Create_FromCSVFeature(ByVal CSVFeature As ClsCSVFeature) As IVWFeature Implements IVWFeature.Create_FromCSVFeature
			' Me is returned whether or not the steps below succeed. After a failure the caller
			' gets a partly filled object, and only the message box reports the error.
			Dim VW_HOLEFeature As IVWFeature = Me
			Try
				' Feature is rebuilt first because its ID is copied into Me.ID further down.
				Feature = ClsVWFeature.CreateFromCSVFeature(CSVFeature, CSVSettings, "")
				If CSVFeature.MST IsNot Nothing Then
					' Only the two TELRILIN parameters are picked out and all others are ignored;
					' if a name occurs twice, the last pair wins. CDbl throws on text it cannot
					' convert, which skips the rest of the method and goes to the Catch.
					For Each item In CSVFeature.MST.ParamPairs
						Select Case item.ParamName
							Case "TELRILIN_OFFSET_PROBING_PT" : ShortDepth = CDbl(item.ParamValue)
							Case "TELRILIN_DIST_PLANE_PT" : ShortSpacer = CDbl(item.ParamValue)
						End Select
					Next
					' The flip runs after the loop, so it applies to the final value: a
					' TELRILIN_OFFSET_PROBING_PT of 2.5 gives ShortDepth -2.5 for a flipped
					' feature. Because it sits inside the MST check, ShortDepth is untouched when
					' there is no MST.
					If CSVFeature.IsMarkedForFlipVector Then ShortDepth *= -1
				End If
				Me.ID = Feature.ID
				' ActlThickness is 0 unless the vector is marked for flipping, in which case it
				' takes the CSV thickness. Update_VWHoleFeature writes it to the command under the
				' same flip condition.
				If CSVFeature.IsMarkedForFlipVector = False Then
					Me.ActlThickness = 0
				Else
					Me.ActlThickness = CSVFeature.Thick
				End If
				HOLE_CheckDistanceStamped = 1	'just a default
				HOLE_CheckStamped = False
				HOLE_ShowErrorMessageIfNotStamped = False

				' Standard-part data is read last, after the defaults above have been set.
				If CSVFeature.Normteil IsNot Nothing Then
					Read_NormteilProperties(CSVFeature.Normteil)
				End If
			Catch ex As Exception
				MessageBox.Show(ex.Message & vbNewLine & vbNewLine & ID, "Create_FromCSVFeature", MessageBoxButton.OK, MessageBoxImage.Exclamation)
			End Try
			Return VW_HOLEFeature
		End Function
		''' <summary>
		''' Always sets ArtifactID, then fills measurements only for KUGEL and GEWINDESTIFT parts
		''' whose detail object is present; other part types keep their previous Artifact values.
		''' The theo and meas diameters start equal, and so do the lengths for a GEWINDESTIFT, all
		''' taken from the part's D and H.
		''' </summary>
		Public Function Read_NormteilProperties(Normteil As Normteil) As Boolean
			Dim bRet As Boolean
			Try
				ArtifactID = Normteil.ID
				Select Case Normteil.Typ
					Case NORMTEILTYP.KUGEL
						If Normteil.Kugel IsNot Nothing Then
							ArtifactTheoDiameter = Normteil.Kugel.D
							ArtifactMeasDiameter = Normteil.Kugel.D
							ArtifactBaseHeight = Normteil.Kugel.T
							' DA is halved, so a DA of 10 gives a base radius of 5.
							ArtifactBaseRadius = Normteil.Kugel.DA / 2
						End If
					Case NORMTEILTYP.GEWINDESTIFT
						If Normteil.Gewindestift IsNot Nothing Then
							ArtifactTheoDiameter = Normteil.Gewindestift.D
							ArtifactMeasDiameter = Normteil.Gewindestift.D
							ArtifactBaseHeight = Normteil.Gewindestift.T
							ArtifactBaseRadius = Normteil.Gewindestift.DA / 2
							ArtifactTheoLength = Normteil.Gewindestift.H
							ArtifactMeasLength = Normteil.Gewindestift.H
							TheoPitch = Normteil.Gewindestift.Pitch
						End If
				End Select
			Catch ex As Exception
				MessageBox.Show(ex.Message, "VW_HOLE - Read_NormteilProperties()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
			End Try
			Return bRet
		End Function
		''' <summary>
		''' Writes ArtifactID under ARTIFACT and reads it straight back. A mismatch is raised as an
		''' exception, so it reaches the same message box as a failed write.
		''' </summary>
		Public Function Updade_NormteilProperties(ByRef cmd As PCDLRN.Command, Normteil As Normteil) As Boolean
			Dim bRet As Boolean
			Try
				cmd.PutToolkitData(ArtifactID, "ARTIFACT")
				If Not String.Equals(CStr(cmd.GetToolkitData("ARTIFACT")), ArtifactID) Then Throw New Exception("Can't update ArtifactID")
			Catch ex As Exception
				MessageBox.Show(ex.Message, "VW_HOLE - Updade_NormteilProperties()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
			End Try
			Return bRet
		End Function
		''' <summary>
		''' Update the current VWHoloFeature for the passed cmd
		''' </summary>
		''' <param name="cmd"></param>
		''' <param name="CSVFeature"></param>
		''' <returns>True if succeeded</returns>
		''' <remarks>Will be used by derived features from CSV Features.
		''' Keep in mind, that some Methods for updating have to be overwritten</remarks>
		Overridable Function Update_VWHoleFeature(ByRef cmd As PCDLRN.Command, ByRef CSVFeature As ClsCSVFeature) As Boolean
			' Order matters here. The ID and the wrapped Feature are written first, and a failed
			' Write_VWFeature throws before any hole-specific key is touched. Later blocks can
			' write keys again: ShortSpacer and ShortDepth are rewritten when their MST change
			' flags are set, even if the NEW_CREATED_FEATURE branch already wrote them.
			Dim bRet As Boolean = False
			Try
				' The command takes this feature's ID before any other data is written to it.
				cmd.ID = Me.ID
				'Updating VWFeature
				If Not Feature.Write_VWFeature("", cmd, CSVFeature) Then Throw New Exception("Can't write MELLETOR hole feature " & ID)

				' For flipped features ActlThickness is written on every update regardless of
				' WriteCase. It is written again further down when the CSV marks its thickness as
				' changed.
				If CSVFeature.IsMarkedForFlipVector Then cmd.PutToolkitData(ActlThickness, "ActlThickness")

				' Only newly created features get the full set of stamped-check, spacer, depth,
				' set and search keys. Other write cases leave those entries as they are, apart
				' from the change-flag blocks below.
				Select Case WriteCase
					Case ClsVWFeature.ENUM_WRITECASE.NEW_CREATED_FEATURE
						cmd.PutToolkitData(HOLE_CheckStamped, "HOLE_CheckStamped")
						cmd.PutToolkitData(HOLE_CheckDistanceStamped, "HOLE_CheckDistanceStamped")
						cmd.PutToolkitData(HOLE_ShowErrorMessageIfNotStamped, "HOLE_ShowErrorMessageIfNotStamped")
						cmd.PutToolkitData(LongDepth, "LongDepth")
						cmd.PutToolkitData(LongSpacer, "LongSpacer")
						cmd.PutToolkitData(ShortSpacer, "ShortSpacer")
						cmd.PutToolkitData(ShortDepth, "ShortDepth")
						' The SET key is left out when the feature has no parent set.
						If CSVFeature.ParentCSV_SET IsNot Nothing Then
							cmd.PutToolkitData(CSVFeature.ParentCSV_SET.ID, "SET")
						End If
						Write_HoleSearch_Property(cmd)
				End Select


				' After ShortSpacer is written, both the MST-level flag and the matching param
				' pair's flag are cleared, so the same change is not written again on the next
				' update.
				If CSVFeature.MST IsNot Nothing AndAlso CSVFeature.MST.IsChangeOn_TELRILIN_DIST_PLANE_PT Then
					cmd.PutToolkitData(ShortSpacer, "ShortSpacer")
					CSVFeature.MST.IsChangeOn_TELRILIN_DIST_PLANE_PT = False
					Dim pp As oParamPair = CSVFeature.MST.FindParamPairByRolename("TELRILIN_DIST_PLANE_PT")
					If pp IsNot Nothing Then pp.IsChangeOn_ParamValue = False
				End If
				' This is the same as the spacer block above. ShortDepth is rewritten only when
				' TELRILIN_OFFSET_PROBING_PT was flagged as changed, and both of its flags are reset.
				If CSVFeature.MST IsNot Nothing AndAlso CSVFeature.MST.IsChangeOn_TELRILIN_OFFSET_PROBING_PT Then
					cmd.PutToolkitData(ShortDepth, "ShortDepth")
					CSVFeature.MST.IsChangeOn_TELRILIN_OFFSET_PROBING_PT = False
					Dim pp As oParamPair = CSVFeature.MST.FindParamPairByRolename("TELRILIN_OFFSET_PROBING_PT")
					If pp IsNot Nothing Then pp.IsChangeOn_ParamValue = False
				End If
				' The thickness change flag is cleared on the CSVFeature passed in, so this call
				' consumes the change.
				If CSVFeature.IsChangeOn_Thick Then
					cmd.PutToolkitData(Me.ActlThickness, "ActlThickness")
					CSVFeature.IsChangeOn_Thick = False
				End If

				'Add normteil properties 
				If CSVFeature.Normteil IsNot Nothing AndAlso Not String.IsNullOrEmpty(CSVFeature.Normteil.ID) Then
					Updade_NormteilProperties(cmd, CSVFeature.Normteil)
				End If
				' Only the six listed original strategy names get the FromBelow, FromAbove,
				' cylinder and slot keys; every other name skips this block.
				Select Case CSVFeature.GetOriginalMessStrategyName()
					Case "TELRILIN_HA", "TELRILIN_HB", "TELRILIN_HD", "TELRILIN_IG", "TELRILIN_IH", "TELRILIN_II"
						If CSVFeature.MST IsNot Nothing Then
							Dim pp = CSVFeature.MST.FindParamPairByRolename("TELRILIN_OFFSET_PROBING_PT")
							If pp IsNot Nothing AndAlso Not String.IsNullOrEmpty(pp.ParamValue) Then
								' FromAbove lies one unit further out than FromBelow on the same
								' side, and both are written negated. A raw value of 2 gives FA 3,
								' so FromBelow is -2 and FromAbove -3. A raw value of -2 gives
								' FromBelow 2 and FromAbove 3, and 0 gives 0 for both because
								' Math.Sign(0) is 0. The raw MST text is used here, not
								' ShortDepth, so the flip applied in Create_FromCSVFeature does
								' not affect these keys.
								Dim depth As Double = CDbl(pp.ParamValue)
								Dim FA As Double = Math.Sign(depth) * (Math.Abs(depth) + 1)
								cmd.PutToolkitData(-depth, "FromBelow")
								cmd.PutToolkitData(-FA, "FromAbove")
							End If
							pp = CSVFeature.MST.FindParamPairByRolename("TELRILIN_DIST_PLANE_PT")
							If pp IsNot Nothing AndAlso Not String.IsNullOrEmpty(pp.ParamValue) Then
								Dim cyl1 As Double = CDbl(pp.ParamValue)
								' The second cylinder and slot distance lie 3 above the first. A
								' TELRILIN_DIST_PLANE_PT of 5 writes 5 to Cylinder1 and SlotDistance1,
								' and 8 to Cylinder2 and SlotDistance2.
								Dim cyl2 As Double = cyl1 + 3
								cmd.PutToolkitData(cyl1, "Cylinder1")
								cmd.PutToolkitData(cyl2, "Cylinder2")
								cmd.PutToolkitData(cyl1, "SlotDistance1")
								cmd.PutToolkitData(cyl2, "SlotDistance2")
							End If
						End If
				End Select
				' This line is reached only when every step above ran without an exception; any
				' failure goes to the Catch, which shows the message and leaves the result False.
				bRet = True
			Catch ex As Exception
				MessageBox.Show(ex.Message, "Update_VWHoleFeature", MessageBoxButton.OK, MessageBoxImage.Exclamation)
			End Try
			Return bRet
		End Function

	End Class
End Namespace
