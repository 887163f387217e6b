Imports System.IO
Imports System.Xml.Serialization
Imports Common.CommonEnumerations

Namespace ProcessINSFile

	''' <summary>
	''' Only public read/write properties reach the XML; Protected fields, the read-only
	''' SelectedCulture and MirrorLayers stay out. XmlSerializer needs the implicit public
	''' parameterless constructor. The field initializers therefore supply the default for any
	''' element missing from an older file. Renaming a public property drops its saved value on the
	''' next load.
	''' </summary>
	<Serializable()>
	Public Class oCSVSettings

#Region "Fields"
		Protected _SelectedCarside As Integer = 0
		Protected _SelectedLanguage As String
		Protected _SelectedProbeFile As String

		Protected _iSelectedLanguage As Integer = 0
		Protected _XMLPostFix As String = String.Empty

		Protected _InsertAtLabel As String

		''' <summary>
		''' Writing dimensions adds new statement at LABELs only. This filed holds this label value.
		''' </summary>
		''' <remarks>Only needed in XML mode</remarks>
		Protected _DimensionsInsertAtLabel As String
		Protected _SearchWithLike As String
		Protected _IsAskedForAutoFeatures As Boolean
		''' <summary>
		''' Will be set true if during the K-system alignment loop or the Teileprüfungsloop the user has decided to make fixture adjustment measurements
		''' </summary>
		''' <remarks></remarks>
		Protected _IsAskedForFixtureAdjustmentDuringMainAlignmentLoop As Boolean
		Protected _IsAskedForTKFeatures As Boolean
		Protected _IsXMLFileAskedFor As Boolean
		Protected _IsWriteGroups As Boolean
		Protected _IsWriteStructurLabels As Boolean = True
		Protected _IsWritePCDAutoFeatureIfSupported As Boolean = False
		Protected _IsStandardpartFromToolkitFolder As Boolean
		Protected _IsWriteLabels As Boolean = True
		Protected _IsPCDVisible As Boolean
		Protected _IsWriteCSVGroup As Boolean
		Protected _IsWriteTip As Boolean
		Protected _IsMirrorDuringImport As Boolean = True
		Protected _IsAssignArmEnvironmentDuringImport As Boolean
		Protected _IsXYZOutputUnconditioned As Boolean
		Protected _IsChangemanagerSupportEnabledFor_Comments As Boolean = True
		Protected _IsChangemanagerSupportEnabledFor_Alignments As Boolean = True
		''' <summary>
		''' Thresholds are kept as text and passed through unchanged; nothing here checks that they
		''' parse as numbers. Threshold_Mappen, by contrast, is a Double.
		''' </summary>
		Protected _Threshold_XYZ As String = "0.001"
		Protected _Threshold_TOL As String = "0.001"
		Protected _Threshold_IJK As String = "0.00001"
		Protected _Threshold_VAR As String = "0.001"
		Protected _Threshold_Mappen As Double = 1
		Protected _IsSchreibenFromEventSelected As Boolean
		''' <summary>
		''' XmlIgnore on the property keeps this out of the XML, and NonSerialized keeps it out of
		''' binary serialization. Every instance, including loaded ones, therefore starts with these
		''' 26 entries. New String(25) declares an upper bound of 25, i.e. 26 slots, so the
		''' initializer must list exactly 26 values or the code does not compile.
		''' </summary>
		<NonSerialized()> Protected _MirrorLayers As String() = New String(25) {"1", "17", "33", "37", "41", "289", "45", "293", "297", "301", "49", "53", "57", "305", "61", "309", "313", "317", "65", "69", "73", "321", "77", "325", "329", "333"}
#Region "Timer Setting"
		Protected _IntervalTimer_PCD As Integer = 3
		Protected _IntervalTimer_PP As Integer = 3
		Protected _NumberOfHitsForUpdateFromCAD As Integer = 20
#End Region
		Protected _MaxSearchLength As Double = 5
		Protected _MaxDistanceESFToCAD As Double = 0.1
		Protected _OpenESFDialog As Boolean = True


		''' <summary>
		''' Holds the OEM
		''' </summary>
		''' <remarks></remarks>
		Protected _Firma As ENUM_COMPANIES
		Protected _ShowIppFeatureMode As Integer = 0
		''' <summary>
		''' Default-Settings für die CreateLineOutput-Methode
		''' </summary>
		Protected _OuputCase As ENUM_OUTPUT = ENUM_OUTPUT.BOTH

		''' <summary>
		''' Backs DimensionWriteAtMode; only read for companies the getter does not override.
		''' </summary>
		Protected _DimensionWriteAtMode As ENUM_INSERTATMODE = ENUM_INSERTATMODE.CURSOR
		''' <summary>
		''' No initializer, so it starts at 0, which is OFF.
		''' </summary>
		Protected _Suchlauf1 As ENUM_SUCHLAUF

		'###################################################
		'##################  Koordinatensystem  ############
		'###################################################
		''' <summary>
		''' Gibt an ob einzelne Koordinaten oder Punktkolekktive eingefügt werden sollen
		''' </summary>
		Protected _PointType As ENUM_POINTTYP = ENUM_POINTTYP.SURFACE
		Protected _Koordinatensystem As ENUM_KOORDINATENSYSTEM = ENUM_KOORDINATENSYSTEM.LOCAL_PLANE

		''' <summary>
		''' Kann die CAD Datei + externe CAD Referenz + Taster vorbereitete E51 Datei sein.
		''' </summary>
		Protected _IPDFileName As String

#Region "OEM specific settings"

		''' <summary>
		''' EINS keeps the default on a named member: this enum has no 0, and XmlSerializer refuses
		''' to write an enum value that has no name.
		''' </summary>
		Protected _MultiplikantInkrementB As ENUM_EINSZWEIDREI = ENUM_EINSZWEIDREI.EINS

		Protected _OffsetArmPoint_T1A0B0 As Common.Math.WAI.Point
		Protected _OffsetArmPoint_T2A0B0 As Common.Math.WAI.Point
		Protected _OffsetArmPoint_T3A0B0 As Common.Math.WAI.Point
		Protected _OffsetTaster_T1A0B0 As Common.Math.WAI.Point
		Protected _OffsetTaster_T2A0B0 As Common.Math.WAI.Point
		Protected _OffsetTaster_T3A0B0 As Common.Math.WAI.Point
		Protected _T2Vector As Common.Math.WAI.Vektor3

		''' <summary>
		''' Mastaping resolution of IBB-Achse. It is used to determine the dimension of IPower-Achse
		''' </summary>
		Protected _Resolution_BAxis As Double
		Protected _InkrementB As Double

#End Region

		Protected _ProbeFileName As String
		Protected _DefaultStandardPartFileName As String
		''' <summary>
		''' This field hold the last exported files for DMIS and Tracy3D
		''' </summary>
		Protected _LastSelectedIXVIVANIppDMSExportFile As String
		''' <summary>
		''' This fiel holds the default selected export folder for exporting to DCA3+ files
		''' </summary>
		Protected _LastSelectedFileForExportToDCA3Plus As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
		''' <summary>
		''' Holds info about how the Hole search movement shall be done if a user import file is used.
		''' Beacause the FeatureOffset of the external file will not be used in a third party systems anyway!
		''' </summary>
		Protected _LochSuchlauftiefeModus As ENUM_LOCHSUCHLAUFTIEFE = ENUM_LOCHSUCHLAUFTIEFE.FEATURE_OFFSET


		''' <summary>
		''' Holds the depth value for the search movements. Depth Z must be a positive value e.g. 3.5 instead of -3.5 !!!
		''' </summary>
		''' <remarks></remarks>
		Protected _BenutzerDefinierteLochSuchlauftiefe As Double = 3.5

		Protected _LangesLochAusrichten As ENUM_JANEIN = ENUM_JANEIN.JA
		''' <summary>
		''' Backs InsertAtMode; END_OF_PARTPROGRAM is what the getter returns for companies without
		''' an override until something else is set.
		''' </summary>
		Protected _IsInsertAtCursor As ENUM_INSERTATMODE = ENUM_INSERTATMODE.END_OF_PARTPROGRAM
		''' <summary>
		''' No initializer, so it starts at 0, which is PRESSWERK.
		''' </summary>
		Protected _Bereich As ENUM_BEREICH
		Protected _AdjustFixturingCase As ENUM_FIXTURING_CASE = ENUM_FIXTURING_CASE.ALWAYS
		Protected _IsFullScreenComment As ENUM_JANEIN = ENUM_JANEIN.NEIN
		Protected _IsSearchOnCommentsEnabled As Boolean = False

#Region "Animatedswitch bitonlayer"

		Protected _IsBitOnLayerFilterEnabled As Boolean
		Protected _IsBitOnLevelFilterSelected As Boolean
		Protected _IsAnimatedSwitchBitOnLayerFilterEnabled As Boolean

#End Region

		Protected _ImportedFileFormat As ENUM_IMPORT_FILEFORMAT = ENUM_IMPORT_FILEFORMAT.NOTDEFINED
		Protected _IsAutoLoadCSV As Boolean
		Protected _IsAutoLoadMR As Boolean
		Protected _IsShowMissingFeatures As Boolean = True
		Protected _IsCenterlineVisible As Boolean
		Protected _IsAttachedPPVisible As Boolean
		Protected _IsZeigeRMEASDialog As Boolean = True
		Protected _IsShowXYZCoordColumn As Boolean = False
		Protected _IsWriteRMEASReferences As Boolean = True

		''' <summary>
		''' Mit welchem virtuellen Messpunkt kann schon eine Rpm geschrieben werden ?
		''' </summary>
		Protected _NebenPRSTyp As SCHREIBE_NEBENRPS = SCHREIBE_NEBENRPS.NOT_DEFINED
		''' <summary>
		''' Resette die Drift und den Feature Counter am Programmende
		''' </summary>
		Protected _IsResetTheFeatureCounters As Boolean
		Protected _IsVWNormSchritteSchreiben As Boolean

		''' <summary>
		''' Starts as an empty list rather than Nothing, so entries can be added before any file is
		''' loaded. A loaded file or the setter can still replace the list.
		''' </summary>
		Protected _ImportedCSVFileList As New List(Of String)


		''' <summary>
		''' Same as the CSV list: empty by default, replaceable through the setter.
		''' </summary>
		Protected _ImportedIppDMSFileList As New List(Of String)
		Protected _IsLastImportIPPDms As Boolean

		''' <summary>
		''' Diese Variable hält die letzte ausgewählte Statusdatei für das Changemanagement
		''' </summary>
		Protected _LetzteStatusCMDatei As String

		''' <summary>
		''' Default ist false. Sonst werden die MP Kommentare aus der Report Datei entfernt.
		''' </summary>
		Protected _IsRemoveMPCommentDuringCSVExport As Boolean

		Private _DimensionTolerance As Double = 1.5
		''' <summary>
		''' Defines the axis which will used to set the Normals-Vector direction
		''' </summary>
		Private _DimensionAxisForSurfaceVector As String = "T"
		Private _CreateDimensions As Boolean = True

		Private _CopID As String

		Protected _LastUserSelectedStandardpartFile As String = String.Empty
		Protected _LastFileFormatForCoreViewExport As String = String.Empty
		Protected _IsMultiThreadingEnabled As Boolean
		Protected _NumberOfThreads As Integer = 32
		Protected _SelectedAnchorable As Integer = 0
		Protected _ModuleReadOrder As Integer = -1

#End Region

#Region "Properties"

		Public Property SelectedCarside As Integer
			Get
				Return Me._SelectedCarside
			End Get
			Set(ByVal Value As Integer)
				Me._SelectedCarside = Value

			End Set
		End Property

		Public Property SelectedLanguage As String
			Get
				Return Me._SelectedLanguage
			End Get
			Set(ByVal Value As String)
				Me._SelectedLanguage = Value

			End Set
		End Property

		Public Property SelectedProbeFile As String
			Get
				Return Me._SelectedProbeFile
			End Get
			Set(ByVal Value As String)
				Me._SelectedProbeFile = Value

			End Set
		End Property

		''' <summary>
		''' Only "de" and "cz" are recognised; any other value, including Nothing or "en", gives
		''' en-US. "cz" maps to the culture name cs-CZ. A new CultureInfo is created on every read.
		''' </summary>
		Public ReadOnly Property SelectedCulture As System.Globalization.CultureInfo
			Get
				Select Case Me.SelectedLanguage
					Case "de"
						SelectedCulture = New System.Globalization.CultureInfo("de-DE")
					Case "cz"
						SelectedCulture = New Globalization.CultureInfo("cs-CZ")
					Case Else
						SelectedCulture = New System.Globalization.CultureInfo("en-US")
				End Select

			End Get
		End Property


		''' <summary>
		'''Stellvertreter-Property da als XML-Version das aktuelle _iSelectedLanguage erst durch Vergabe des XML_Versions-Ausdrucks erhalten wird
		''' weil z.B. SelectedLanguage "1" als Wert hat, valueoflanguage: 2
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property iSelectedLanguage As Integer
			Get
				' Kept independently of SelectedLanguage; SelectedCulture reads only the string.
				Return Me._iSelectedLanguage
			End Get
			Set(ByVal Value As Integer)
				Me._iSelectedLanguage = Value

			End Set
		End Property


		Public Property XMLPostFix As String
			Get
				Return Me._XMLPostFix
			End Get
			Set(ByVal Value As String)
				Me._XMLPostFix = Value

			End Set
		End Property

		Public Property InsertAtLabel As String
			Get
				Return Me._InsertAtLabel
			End Get
			Set(ByVal Value As String)
				Me._InsertAtLabel = Value

			End Set
		End Property
		Public Property DimensionsInsertAtLabel As String
			Get
				Return Me._DimensionsInsertAtLabel
			End Get
			Set(ByVal Value As String)
				Me._DimensionsInsertAtLabel = Value

			End Set
		End Property

		Public Property SearchWithLike As String
			Get
				Return Me._SearchWithLike
			End Get
			Set(ByVal Value As String)
				Me._SearchWithLike = Value

			End Set
		End Property

		Public Property IsAskedForAutoFeatures As Boolean
			Get
				Return Me._IsAskedForAutoFeatures
			End Get
			Set(ByVal Value As Boolean)
				Me._IsAskedForAutoFeatures = Value

			End Set
		End Property

		Public Property IsAskedForFixtureAdjustmentDuringMainAlignmentLoop As Boolean
			Get
				Return Me._IsAskedForFixtureAdjustmentDuringMainAlignmentLoop
			End Get
			Set(ByVal Value As Boolean)
				Me._IsAskedForFixtureAdjustmentDuringMainAlignmentLoop = Value

			End Set
		End Property

		Public Property IsAskedForTKFeatures As Boolean
			Get
				Return Me._IsAskedForTKFeatures
			End Get
			Set(ByVal Value As Boolean)
				Me._IsAskedForTKFeatures = Value

			End Set
		End Property

		Public Property IsXMLFileAskedFor As Boolean
			Get
				Return Me._IsXMLFileAskedFor
			End Get
			Set(ByVal Value As Boolean)
				Me._IsXMLFileAskedFor = Value

			End Set
		End Property

		Public Property IsWriteGroups As Boolean
			Get
				Return Me._IsWriteGroups
			End Get
			Set(ByVal Value As Boolean)
				Me._IsWriteGroups = Value

			End Set
		End Property

		Public Property IsWriteStructurLabels As Boolean
			Get
				Return Me._IsWriteStructurLabels
			End Get
			Set(ByVal Value As Boolean)
				Me._IsWriteStructurLabels = Value

			End Set
		End Property

		''' <summary>
		''' Should the incoming point be written as AUTO feature PCDATA if corresponding PCD type supports this
		''' </summary>
		Public Property IsWritePCDAutoFeatureIfSupported As Boolean
			Get
				Return Me._IsWritePCDAutoFeatureIfSupported

			End Get
			Set(ByVal Value As Boolean)
				Me._IsWritePCDAutoFeatureIfSupported = Value

			End Set
		End Property

		Public Property IsStandardpartFromToolkitFolder As Boolean
			Get
				Return Me._IsStandardpartFromToolkitFolder
			End Get
			Set(ByVal Value As Boolean)
				Me._IsStandardpartFromToolkitFolder = Value

			End Set
		End Property

		Public Property IsWriteLabels As Boolean
			Get
				Return Me._IsWriteLabels
			End Get
			Set(ByVal Value As Boolean)
				Me._IsWriteLabels = Value

			End Set
		End Property

		Public Property IsPCDVisible As Boolean
			Get
				Return Me._IsPCDVisible
			End Get
			Set(ByVal Value As Boolean)
				Me._IsPCDVisible = Value

			End Set
		End Property

		''' <summary>
		''' Hält WriteCSVGroup() ob false dann weiter, sonst Eintrag in Logsheet und exit
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks>Für das CSV Modul</remarks>
		Public Property IsWriteCSVGroup As Boolean
			Get
				Return Me._IsWriteCSVGroup
			End Get
			Set(ByVal Value As Boolean)
				Me._IsWriteCSVGroup = Value

			End Set
		End Property

		Public Property IsWriteTip As Boolean
			Get
				Return Me._IsWriteTip
			End Get
			Set(ByVal Value As Boolean)
				Me._IsWriteTip = Value

			End Set
		End Property

		''' <summary>
		''' Hält LoadOutOfOrientationPoints as well as Load35Points.ParseAndStoreToPcd ob mirrored return
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		Public Property IsMirrorDuringImport As Boolean
			Get
				Return Me._IsMirrorDuringImport
			End Get
			Set(ByVal Value As Boolean)
				Me._IsMirrorDuringImport = Value

			End Set
		End Property

		Public Property IsAssignArmEnvironmentDuringImport As Boolean
			Get
				Return Me._IsAssignArmEnvironmentDuringImport
			End Get
			Set(ByVal Value As Boolean)
				Me._IsAssignArmEnvironmentDuringImport = Value

			End Set
		End Property

		Public Property IsXYZOutputUnconditioned As Boolean
			Get
				Return Me._IsXYZOutputUnconditioned
			End Get
			Set(ByVal Value As Boolean)
				Me._IsXYZOutputUnconditioned = Value

			End Set
		End Property

#Region "Changemanagement"

		Public Property IsChangemanagerSupportEnabledFor_Comments As Boolean
			Get
				Return Me._IsChangemanagerSupportEnabledFor_Comments
			End Get
			Set(ByVal Value As Boolean)
				Me._IsChangemanagerSupportEnabledFor_Comments = Value

			End Set
		End Property

		Public Property IsChangemanagerSupportEnabledFor_Alignments As Boolean
			Get
				Return Me._IsChangemanagerSupportEnabledFor_Alignments
			End Get
			Set(ByVal Value As Boolean)
				Me._IsChangemanagerSupportEnabledFor_Alignments = Value

			End Set
		End Property

		Public Property Threshold_XYZ As String
			Get
				Return Me._Threshold_XYZ
			End Get
			Set(ByVal Value As String)
				Me._Threshold_XYZ = Value

			End Set
		End Property

		Public Property Threshold_TOL As String
			Get
				Return Me._Threshold_TOL
			End Get
			Set(ByVal Value As String)
				Me._Threshold_TOL = Value

			End Set
		End Property

		Public Property Threshold_IJK As String
			Get
				Return Me._Threshold_IJK
			End Get
			Set(ByVal Value As String)
				Me._Threshold_IJK = Value

			End Set
		End Property

		Public Property Threshold_VAR As String
			Get
				Return Me._Threshold_VAR
			End Get
			Set(ByVal Value As String)
				Me._Threshold_VAR = Value

			End Set
		End Property

		Public Property Threshold_Mappen As Double
			Get
				Return Me._Threshold_Mappen
			End Get
			Set(ByVal Value As Double)
				Me._Threshold_Mappen = Value

			End Set
		End Property

		''' <summary>
		''' Wert ist True nach schreiben der Ausblendevents, damit der Meßplan nocheinmal neu erkannt werden muß wenn inzwischen editiert
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property IsSchreibenFromEventSelected As Boolean
			Get
				Return Me._IsSchreibenFromEventSelected
			End Get
			Set(ByVal Value As Boolean)
				Me._IsSchreibenFromEventSelected = Value

			End Set
		End Property

		''' <summary>
		''' Trägt Leveleinträge für die ausgegrauten Layer beim Schreiben des Changemanagements
		''' </summary>
		<XmlIgnore()>
		Public Property MirrorLayers As String()
			Get
				Return Me._MirrorLayers
			End Get
			Set(ByVal Value As String())
				Me._MirrorLayers = Value

			End Set
		End Property
#End Region

#Region "Timer Interval"

		''' <summary>
		''' Zeitintervall für Timer PCD-Point array in milliseconds
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property IntervalTimer_PCD As Integer
			Get
				Return Me._IntervalTimer_PCD
			End Get
			Set(ByVal Value As Integer)
				Me._IntervalTimer_PCD = Value

			End Set
		End Property

		''' <summary>
		''' Zeitintervall für Timer PP wird auf dem PPForm beim Öffnen abgeglichen und aktualisiert
		''' </summary>
		''' <value></value>
		''' <returns>Zeitintervall in milliseconds</returns>
		''' <remarks></remarks>
		Public Property IntervalTimer_PP As Integer
			Get
				Return Me._IntervalTimer_PP
			End Get
			Set(ByVal Value As Integer)
				Me._IntervalTimer_PP = Value

			End Set
		End Property
		Public Property NumberOfHitsForUpdateFromCAD As Integer
			Get
				Return Me._NumberOfHitsForUpdateFromCAD
			End Get
			Set(ByVal Value As Integer)
				Me._NumberOfHitsForUpdateFromCAD = Value

			End Set
		End Property

#End Region

		Public Property MaxSearchLength As Double
			Get
				Return Me._MaxSearchLength
			End Get
			Set(ByVal Value As Double)
				Me._MaxSearchLength = Value

			End Set
		End Property

		Public Property MaxDistanceESFToCAD As Double
			Get
				Return Me._MaxDistanceESFToCAD
			End Get
			Set(ByVal Value As Double)
				Me._MaxDistanceESFToCAD = Value

			End Set
		End Property

		Public Property OpenESFDialog As Boolean
			Get
				Return Me._OpenESFDialog
			End Get
			Set(ByVal Value As Boolean)
				Me._OpenESFDialog = Value

			End Set
		End Property

		Public Property Firma As ENUM_COMPANIES
			Get
				Return Me._Firma
			End Get
			Set(ByVal Value As ENUM_COMPANIES)
				Me._Firma = Value

			End Set
		End Property

		''' <summary>
		''' Holds the default state of the IppFeatureMode: either 'Model' or 'Material' mode, based on nominal or actual coordinates of a featureids  IPP file
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks>0 = Modelmode,1=Materialmode</remarks>
		Public Property ShowIppFeatureMode As Integer
			Get
				Return Me._ShowIppFeatureMode
			End Get
			Set(ByVal Value As Integer)
				Me._ShowIppFeatureMode = Value

			End Set
		End Property

		Public Property OuputCase As ENUM_OUTPUT
			Get
				Return Me._OuputCase
			End Get
			Set(ByVal Value As ENUM_OUTPUT)
				Me._OuputCase = Value

			End Set
		End Property

		Public Property DimensionWriteAtMode As ENUM_INSERTATMODE
			Get
				' For JALBEREX, MELLETOR and VW_B the getter always returns CURSOR and ignores the
				' stored value; the setter still stores it. Saving reads through this getter, so
				' for these companies the file holds CURSOR and the stored choice does not survive
				' a save and load.
				Select Case Me.Firma
					Case ENUM_COMPANIES.JALBEREX, ENUM_COMPANIES.VW, ENUM_COMPANIES.VW_B
						Return ENUM_INSERTATMODE.CURSOR
					Case Else
						Return Me._DimensionWriteAtMode
				End Select
			End Get
			Set(ByVal Value As ENUM_INSERTATMODE)
				Me._DimensionWriteAtMode = Value

			End Set
		End Property

		''' <summary>
		''' Holds Suchlauf settings: False: No Suchlauf, True Suchlauf
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks>Wird bei destruct_Arm_Taster_T0A0B0 ausgewertet</remarks>
		Public Property Suchlauf1 As ENUM_SUCHLAUF
			Get
				Return Me._Suchlauf1
			End Get
			Set(ByVal Value As ENUM_SUCHLAUF)
				Me._Suchlauf1 = Value

			End Set
		End Property

		''' <summary>
		''' Hält die Information darüber ob einzelne Punkte oder Punktkolektive auf ein Feature ausgerichtet werden sollen.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks>hält vorerst nur 0 für Surface Kreis, Langloch sowie 1 alle anderen Vektoren herkömmlichen Einrichtens</remarks>
		Public Property PointType As ENUM_POINTTYP
			Get
				Return Me._PointType
			End Get
			Set(ByVal Value As ENUM_POINTTYP)
				Me._PointType = Value

			End Set
		End Property

		Public Property Koordinatensystem As ENUM_KOORDINATENSYSTEM
			Get
				Return Me._Koordinatensystem
			End Get
			Set(ByVal Value As ENUM_KOORDINATENSYSTEM)
				Me._Koordinatensystem = Value

			End Set
		End Property

		Public Property IPDFileName As String
			Get
				Return Me._IPDFileName
			End Get
			Set(ByVal Value As String)
				Me._IPDFileName = Value

			End Set
		End Property


		''' <summary>
		''' Werte eingeben als 1 ,2 oder 3 zur Festlegung der einzelnen Multiplikanten der UP. Achse (B): B(1) * A "+" B(2) * B "+" B(3) * C
		''' </summary>
		''' <value></value>
		''' <returns>_MultiplikantInkrementB As B(1) * A "+" B(2) * B "+" B(3) * C</returns>
		''' <remarks></remarks>
		Public Property MultiplikantInkrementB As ENUM_EINSZWEIDREI
			Get
				Return Me._MultiplikantInkrementB
			End Get
			Set(ByVal Value As ENUM_EINSZWEIDREI)
				Me._MultiplikantInkrementB = Value

			End Set
		End Property

		''' <summary>
		''' Offset in der Halterung
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property OffsetArmPoint_T1A0B0 As Common.Math.WAI.Point
			Get
				Return Me._OffsetArmPoint_T1A0B0

			End Get
			Set(ByVal value As Common.Math.WAI.Point)
				Me._OffsetArmPoint_T1A0B0 = value

			End Set
		End Property

		Public Property OffsetArmPoint_T2A0B0 As Common.Math.WAI.Point
			Get
				Return Me._OffsetArmPoint_T2A0B0

			End Get
			Set(ByVal value As Common.Math.WAI.Point)
				Me._OffsetArmPoint_T2A0B0 = value

			End Set
		End Property

		Public Property OffsetArmPoint_T3A0B0 As Common.Math.WAI.Point
			Get
				Return Me._OffsetArmPoint_T3A0B0

			End Get
			Set(ByVal value As Common.Math.WAI.Point)
				Me._OffsetArmPoint_T3A0B0 = value

			End Set
		End Property

		''' <summary>
		''' Offset Taster
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property OffsetTaster_T1A0B0 As Common.Math.WAI.Point
			Get
				Return Me._OffsetTaster_T1A0B0

			End Get
			Set(ByVal value As Common.Math.WAI.Point)
				Me._OffsetTaster_T1A0B0 = value

			End Set
		End Property

		Public Property OffsetTaster_T2A0B0 As Common.Math.WAI.Point
			Get
				Return Me._OffsetTaster_T2A0B0

			End Get
			Set(ByVal value As Common.Math.WAI.Point)
				Me._OffsetTaster_T2A0B0 = value

			End Set
		End Property

		Public Property OffsetTaster_T3A0B0 As Common.Math.WAI.Point
			Get
				Return Me._OffsetTaster_T3A0B0

			End Get
			Set(ByVal value As Common.Math.WAI.Point)
				Me._OffsetTaster_T3A0B0 = value

			End Set
		End Property

		''' <summary>
		''' Vector Tasterlänge in mm
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property T2Vector As Common.Math.WAI.Vektor3
			Get
				Return Me._T2Vector

			End Get
			Set(ByVal value As Common.Math.WAI.Vektor3)
				Me._T2Vector = value

			End Set
		End Property

		Public Property ResolutionBAxis As Double
			Get
				Return Me._Resolution_BAxis
			End Get
			Set(ByVal Value As Double)
				Me._Resolution_BAxis = Value

			End Set
		End Property

		''' <summary>
		''' _InkrementB ist als Stellungnahme für die virtuelle Winkelachse zu sehen
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property InkrementB As Double
			Get
				Return Me._InkrementB

			End Get
			Set(ByVal value As Double)
				Me._InkrementB = value

			End Set
		End Property

		Public Property ProbeFileName As String
			Get
				Return Me._ProbeFileName
			End Get
			Set(ByVal Value As String)
				Me._ProbeFileName = Value

			End Set
		End Property

		Public Property DefaultStandardPartFileName As String
			Get
				Return Me._DefaultStandardPartFileName
			End Get
			Set(ByVal Value As String)
				Me._DefaultStandardPartFileName = Value

			End Set
		End Property

		Public Property LastSelectedIXVIVANIppDMSExportFile As String
			Get
				Return Me._LastSelectedIXVIVANIppDMSExportFile
			End Get
			Set(ByVal Value As String)
				Me._LastSelectedIXVIVANIppDMSExportFile = Value

			End Set
		End Property

		''' <summary>
		''' This filed holds the default selected export folder for exporting to DCA3+ files
		''' </summary>
		''' <value></value>
		Public Property LastSelectedFileForExportToDCA3Plus As String
			Get
				Return Me._LastSelectedFileForExportToDCA3Plus
			End Get
			Set(ByVal Value As String)
				Me._LastSelectedFileForExportToDCA3Plus = Value

			End Set
		End Property

		Public Property LochSuchlauftiefeModus As ENUM_LOCHSUCHLAUFTIEFE
			Get
				Return Me._LochSuchlauftiefeModus
			End Get
			Set(ByVal Value As ENUM_LOCHSUCHLAUFTIEFE)
				Me._LochSuchlauftiefeModus = Value

			End Set
		End Property

		''' <summary>
		''' Diese Variable hält einen externen Wert für die Suchlauftiefe beim Löcher einmessen bei unconditioned doppelten Wert (Durchmesser) ausgegeben
		'''- Conditioned positive one value (Radius)
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks>_BenutzerDefinierteLochSuchlauftiefe holt alle Suchlauftiefen für Löcher bei User Defines Modus unabhängig vom Lochdurchmesser - conditioned
		''' unconditioned ist doppelter Wert (Durchmesser) aber auch in Modus Importlochsuchlauftiefe "conditioned"</remarks>
		Public Property BenutzerDefinierteLochSuchlauftiefe As Double
			Get
				Return Me._BenutzerDefinierteLochSuchlauftiefe

			End Get
			Set(ByVal value As Double)
				Me._BenutzerDefinierteLochSuchlauftiefe = value

			End Set
		End Property

		Public Property LangesLochAusrichten As ENUM_JANEIN
			Get
				Return Me._LangesLochAusrichten
			End Get
			Set(ByVal Value As ENUM_JANEIN)
				Me._LangesLochAusrichten = Value

			End Set
		End Property

		''' <summary>
		''' Hält die Information wohin das Macro das Einfügen der Features kodieren soll
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks>0 sollte den EopP Status haben, bei Integers damit Truepoints einfacher werden.</remarks>
		Public Property InsertAtMode As ENUM_INSERTATMODE
			Get
				' Same company override as DimensionWriteAtMode, but forcing END_OF_PARTPROGRAM.
				' The value is backed by _IsInsertAtCursor and appears in the XML under the
				' property name InsertAtMode. For these companies a save writes
				' END_OF_PARTPROGRAM.
				Select Case Me.Firma
					Case ENUM_COMPANIES.JALBEREX, ENUM_COMPANIES.VW, ENUM_COMPANIES.VW_B
						Return ENUM_INSERTATMODE.END_OF_PARTPROGRAM
					Case Else
						Return Me._IsInsertAtCursor
				End Select
			End Get
			Set(ByVal Value As ENUM_INSERTATMODE)
				Me._IsInsertAtCursor = Value

			End Set
		End Property

		Public Property Bereich As ENUM_BEREICH
			Get
				Return Me._Bereich
			End Get
			Set(ByVal Value As ENUM_BEREICH)
				Me._Bereich = Value

			End Set
		End Property

		Public Property AdjustFixturingCase As ENUM_FIXTURING_CASE
			Get
				Return Me._AdjustFixturingCase
			End Get
			Set(ByVal Value As ENUM_FIXTURING_CASE)
				Me._AdjustFixturingCase = Value

			End Set
		End Property

		Public Property IsFullScreenComment As ENUM_JANEIN
			Get
				Return Me._IsFullScreenComment
			End Get
			Set(ByVal Value As ENUM_JANEIN)
				Me._IsFullScreenComment = Value

			End Set
		End Property

		Public Property IsSearchOnCommentsEnabled As Boolean
			Get
				Return Me._IsSearchOnCommentsEnabled

			End Get
			Set(ByVal value As Boolean)
				Me._IsSearchOnCommentsEnabled = value

			End Set
		End Property

#Region "Animatedswitch bitonlayer"

		''' <summary>
		''' _IsBitOnLayerFilterEnabled holds the status of bit on layer filter e.g. ON=1 Filter active, OFF=0 Filter NOT active
		''' </summary>
		Public Property IsBitOnLayerFilterEnabled As Boolean
			Get
				Return Me._IsBitOnLayerFilterEnabled

			End Get
			Set(ByVal value As Boolean)
				Me._IsBitOnLayerFilterEnabled = value

			End Set
		End Property

		''' <summary>
		''' _IsBitOnLevelFilterSelected holds selektierte Level-Bit Code for Level filter e.g. Level 1 if true
		''' </summary>
		Public Property IsBitOnLevelFilterSelected As Boolean
			Get
				Return Me._IsBitOnLevelFilterSelected
			End Get
			Set(ByVal value As Boolean)
				Me._IsBitOnLevelFilterSelected = value

			End Set
		End Property

		''' <summary>
		''' _IsAnimatedSwitchBitOnLayerFilterEnabled holds true if bit on layer must set to false otherwise leave untouched if false
		''' </summary>
		Public Property IsAnimatedSwitchBitOnLayerFilterEnabled As Boolean
			Get
				Return _IsAnimatedSwitchBitOnLayerFilterEnabled
			End Get
			Set(ByVal value As Boolean)
				Me._IsAnimatedSwitchBitOnLayerFilterEnabled = value

			End Set
		End Property

#End Region

		Public Property ImportedFileFormat As ENUM_IMPORT_FILEFORMAT
			Get
				Return Me._ImportedFileFormat

			End Get
			Set(ByVal value As ENUM_IMPORT_FILEFORMAT)
				Me._ImportedFileFormat = value

			End Set
		End Property

		Public Property IsAutoLoadCSV As Boolean
			Get
				Return Me._IsAutoLoadCSV
			End Get
			Set(ByVal Value As Boolean)
				Me._IsAutoLoadCSV = Value

			End Set
		End Property

		Public Property IsAutoLoadMR As Boolean
			Get
				Return Me._IsAutoLoadMR
			End Get
			Set(ByVal Value As Boolean)
				Me._IsAutoLoadMR = Value

			End Set
		End Property

		Public Property IsShowMissingFeatures As Boolean
			Get
				Return Me._IsShowMissingFeatures
			End Get
			Set(ByVal Value As Boolean)
				Me._IsShowMissingFeatures = Value

			End Set
		End Property

		Public Property IsCenterlineVisible As Boolean
			Get
				Return Me._IsCenterlineVisible
			End Get
			Set(ByVal Value As Boolean)
				Me._IsCenterlineVisible = Value

			End Set
		End Property

		Public Property IsAttachedPPVisible As Boolean
			Get
				Return Me._IsAttachedPPVisible
			End Get
			Set(ByVal Value As Boolean)
				Me._IsAttachedPPVisible = Value

			End Set
		End Property

		Public Property IsZeigeRMEASDialog As Boolean
			Get
				Return Me._IsZeigeRMEASDialog
			End Get
			Set(ByVal Value As Boolean)
				Me._IsZeigeRMEASDialog = Value

			End Set
		End Property

		Public Property IsShowXYZCoordColumn As Boolean
			Get
				Return Me._IsShowXYZCoordColumn
			End Get
			Set(ByVal Value As Boolean)
				Me._IsShowXYZCoordColumn = Value

			End Set
		End Property

		''' <summary>
		''' Schreibe die Referenz Punkte
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property IsWriteRMEASReferences As Boolean
			Get
				Return Me._IsWriteRMEASReferences

			End Get
			Set(ByVal value As Boolean)
				Me._IsWriteRMEASReferences = value

			End Set
		End Property

		Public Property NebenPRSTyp As SCHREIBE_NEBENRPS
			Get
				Return Me._NebenPRSTyp
			End Get
			Set(ByVal Value As SCHREIBE_NEBENRPS)
				Me._NebenPRSTyp = Value

			End Set
		End Property


		Public Property IsResetTheFeatureCounters As Boolean
			Get
				Return Me._IsResetTheFeatureCounters
			End Get
			Set(ByVal Value As Boolean)
				Me._IsResetTheFeatureCounters = Value

			End Set
		End Property

		''' <summary>
		''' Ziehe NORM-Schreibweise ab oder nicht ?
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks>Siehe auch InfoOBS V01.2007 Kapitel 4.6 + Formel</remarks>
		Public Property IsVWNormSchritteSchreiben As Boolean
			Get
				Return Me._IsVWNormSchritteSchreiben
			End Get
			Set(ByVal Value As Boolean)
				Me._IsVWNormSchritteSchreiben = Value

			End Set
		End Property

		Public Property ImportedCSVFileList As List(Of String)
			Get
				Return Me._ImportedCSVFileList
			End Get
			Set(ByVal Value As List(Of String))
				Me._ImportedCSVFileList = Value

			End Set
		End Property

		''' <summary>
		''' Diese Property hält die geladene IppDMs Datei
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property ImportedIppDMSFileList As List(Of String)
			Get
				Return Me._ImportedIppDMSFileList
			End Get
			Set(ByVal Value As List(Of String))
				Me._ImportedIppDMSFileList = Value

			End Set
		End Property
		''' <summary>
		''' Holds info whether last import fitle was an IPPDms file or CSV file. True = IppDms file.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks>Is uded to set the default file format for exporting and to define the default multi selection file importing (CSV or IPPDms)</remarks>
		Public Property IsLastImportIPPDms() As Boolean
			Get
				Return Me._IsLastImportIPPDms
			End Get
			Set(ByVal Value As Boolean)
				Me._IsLastImportIPPDms = Value

			End Set
		End Property

		Public Property LetzteStatusCMDatei As String
			Get
				Return Me._LetzteStatusCMDatei
			End Get
			Set(ByVal Value As String)
				Me._LetzteStatusCMDatei = Value

			End Set
		End Property

		Public Property IsRemoveMPCommentDuringCSVExport As Boolean
			Get
				Return Me._IsRemoveMPCommentDuringCSVExport
			End Get
			Set(ByVal Value As Boolean)
				Me._IsRemoveMPCommentDuringCSVExport = Value

			End Set
		End Property

		''' <summary>
		''' Hält die global definierte Toleranz für Punkt- und Vektorabgang beim Einfügen von messwerten.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		Public Property DimensionTolerance As Double
			Get
				' Rounds to three decimals by formatting and parsing, e.g. 1.23456 becomes "1.235"
				' and then 1.235. Both steps use the current culture, so the text also round-trips
				' under a comma-decimal culture. The setter keeps full precision, but the XML
				' receives the rounded value because saving reads this getter.
				Return CDbl(Me._DimensionTolerance.ToString("F3"))
			End Get
			Set(ByVal value As Double)
				Me._DimensionTolerance = value

			End Set
		End Property

		''' <summary>
		''' Defines how the surfacevector will be determined in case of dimensions are calculated
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property DimensionAxisForSurfaceVector() As String
			Get
				Return Me._DimensionAxisForSurfaceVector
			End Get
			Set(ByVal value As String)
				Me._DimensionAxisForSurfaceVector = value
			End Set
		End Property

		''' <summary>
		''' Defines if dimensions shall be calculated
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property CreateDimensions() As Boolean
			Get
				Return Me._CreateDimensions
			End Get
			Set(ByVal value As Boolean)
				Me._CreateDimensions = value
			End Set
		End Property

		Public Property CopID() As String
			Get
				Return Me._CopID
			End Get
			Set(ByVal value As String)
				Me._CopID = value
			End Set
		End Property

		''' <summary>
		''' Holds the user selected standard part file for being used for the next ception file to be imported
		''' </summary>
		Public Property LastUserSelectedStandardpartFile As String
			Get
				Return Me._LastUserSelectedStandardpartFile
			End Get
			Set(ByVal Value As String)
				Me._LastUserSelectedStandardpartFile = Value
			End Set
		End Property

		''' <summary>
		''' Holds the last used file format e.g. dmis or tracy
		''' </summary>
		Public Property LastFileFormatForCoreViewExport As String
			Get
				Return Me._LastFileFormatForCoreViewExport
			End Get
			Set(ByVal Value As String)
				Me._LastFileFormatForCoreViewExport = Value
			End Set
		End Property

		Public Property IsMultiThreadingEnabled As Boolean
			Get
				Return Me._IsMultiThreadingEnabled
			End Get
			Set(ByVal value As Boolean)
				Me._IsMultiThreadingEnabled = value
				' Application.Current must not be Nothing when this setter runs, and it also runs
				' while settings are loaded from XML. The shared resource is only overwritten when
				' the key already resolves; a missing key is not created.
				If System.Windows.Application.Current.TryFindResource("IsMultiThreadingEnabled") IsNot Nothing Then
					System.Windows.Application.Current.Resources.Item("IsMultiThreadingEnabled") = value

				End If
			End Set
		End Property

		Public Property NumberOfThreads As Integer
			Get
				Return Me._NumberOfThreads
			End Get
			Set(ByVal value As Integer)
				Me._NumberOfThreads = value
				' Same rule as IsMultiThreadingEnabled: the new count goes into an existing
				' application resource only.
				If System.Windows.Application.Current.TryFindResource("NumberOfThreads") IsNot Nothing Then
					System.Windows.Application.Current.Resources.Item("NumberOfThreads") = value

				End If
			End Set
		End Property

		Public Property SelectedAnchorable As Integer
			Get
				Return Me._SelectedAnchorable
			End Get
			Set(ByVal value As Integer)
				Me._SelectedAnchorable = value
			End Set
		End Property

		Public Property ModuleReadOrder As Integer
			Get
				Return Me._ModuleReadOrder
			End Get
			Set(ByVal value As Integer)
				Me._ModuleReadOrder = value
			End Set
		End Property

#End Region


#Region "XML Serialization Specific Collection Type"

		''' <summary>
		''' Returns the settings path whether or not the file exists yet, so the same path serves
		''' XmlDeserialize and XMLSerialize. On any failure a message box is shown and Nothing is
		''' returned, which XmlDeserialize answers with defaults.
		''' </summary>
		Public Shared Function GetFilename() As String
			Dim sFilename As String = Nothing
			' Used both as the trace text and as the message box caption.
			Dim procedureName = String.Format("{0} - {1}", NameOf(oCSVSettings), NameOf(GetFilename))
			Try


				Trace.WriteLine(procedureName)

				' Folder under the roaming application data path. Create also makes missing parent
				' folders and is only called when the folder is absent.
				Dim DI As New DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Contoso Instruments\CSV to PC-DMIS Converter\")
				Trace.WriteLine($"LocalApplicationDataDirectoryInfo - {DI.FullName}, Exists = {DI.Exists}")
				If Not DI.Exists Then
					DI.Create()
					Trace.WriteLine($"LocalApplicationDataDirectoryInfo.Exists - {DI.Exists()}")
				End If

				Dim sDefaultCSVSettingsFileName As String = DI.FullName & "\DefaultCSVSettings.xml"

				Dim fi As New FileInfo(sDefaultCSVSettingsFileName)
				If fi.Exists Then
					Trace.WriteLine($"FI.FullName - {fi.FullName}")

					sFilename = fi.FullName
				Else
					Trace.WriteLine($"sNewFilenane - {sDefaultCSVSettingsFileName}")
					sFilename = sDefaultCSVSettingsFileName
				End If
			Catch ex As Exception
				System.Windows.MessageBox.Show(ex.Message, procedureName, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
			End Try
			Return sFilename
		End Function

		''' <summary>
		''' Overwrites the file: a StreamWriter opened with only a path truncates an existing file
		''' and writes UTF-8.
		''' </summary>
		Public Sub XMLSerialize(ByVal Dateiname As String)
			Dim formatter As XmlSerializer

			' This constructor overload reuses the serializer assembly it generates for the type,
			' so building one per call does not keep generating new assemblies.
			formatter = New XmlSerializer(GetType(oCSVSettings))

			Dim stream As New StreamWriter(Dateiname)

			formatter.Serialize(stream, Me)

			stream.Flush()
			stream.Close()

		End Sub

		''' <summary>
		''' Returns defaults when the name is empty or the file does not exist; neither case creates
		''' a file. A file that fails to parse is deleted and replaced by the defaults, so the
		''' settings it held are lost.
		''' </summary>
		Public Shared Function XmlDeserialize(ByVal Dateiname As String) As Common.ProcessINSFile.ProcessINSFile.oCSVSettings
			Dim fi As FileInfo = Nothing

			Dim result As New oCSVSettings
			Dim mySerializer As XmlSerializer = Nothing
			Dim myTextReader As StreamReader = Nothing

			Try



				If String.IsNullOrEmpty(Dateiname) Then Return result

				Dim t As Type = GetType(Common.ProcessINSFile.ProcessINSFile.oCSVSettings)
				Dim tn As String = t.FullName

				mySerializer = New XmlSerializer(t)
				fi = New FileInfo(Dateiname)

				If fi.Exists Then
					myTextReader = New StreamReader(Dateiname)
					result = TryCast(mySerializer.Deserialize(myTextReader), Common.ProcessINSFile.ProcessINSFile.oCSVSettings)
				End If

			Catch ex As Exception

				Try
					' The reader is closed before the delete because its open handle would keep
					' the file from being deleted.
					myTextReader.Close()
					fi.Delete()
					' result is still the fresh default instance here, since the failed
					' Deserialize never assigned it.
					result.XMLSerialize(Dateiname)
				Catch ex2 As Exception
					' A failed recovery is only shown to the user; the defaults are still
					' returned.
					System.Windows.MessageBox.Show($"{ex2.Message}{vbNewLine}{vbNewLine}{Dateiname}", "oCSVSettings  - XmlDeserialize()", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
				End Try

			Finally
				mySerializer = Nothing
				' Closing again does no harm: a second Close on a StreamReader has no effect.
				If myTextReader IsNot Nothing Then myTextReader.Close()

			End Try

			Return result
		End Function

#End Region

#Region "Enumerators"

		''' <summary>
		''' XmlSerializer writes enum members by name. Renaming a member breaks existing settings
		''' files, while changing its number does not.
		''' </summary>
		Public Enum ENUM_BEREICH
			PRESSWERK = 0
			PRODUKTION = 1

			WERKZEUGBAU
		End Enum

		<Serializable()>
		Public Enum ENUM_DIMENSION_WRITE_AT
			FEATURE = 0
			LABEL = 1
			CURSOR = 2
			ENDE = 3
		End Enum

		''' <summary>
		''' No member has the value 0, so a field of this type needs an explicit initializer before
		''' it can be saved.
		''' </summary>
		Public Enum ENUM_EINSZWEIDREI
			EINS = 1
			ZWEI = 2
			DREI = 3
		End Enum

		''' <summary>
		''' Der Fall ob ständig oder einmalig nach der dauerhaften Hauptloop der User Fixture verstellt werden kann.
		''' </summary>
		''' <remarks></remarks>
		Public Enum ENUM_FIXTURING_CASE
			ALWAYS = 0
			YES_NO = 1
		End Enum

		''' <summary>
		''' NOTDEFINED is 3, not 0; a field of this type without an initializer would read as TXT,
		''' which is why _ImportedFileFormat sets NOTDEFINED explicitly.
		''' </summary>
		Public Enum ENUM_IMPORT_FILEFORMAT
			TXT = 0
			EMB = 1
			CSV = 2
			NOTDEFINED = 3
		End Enum

		''' <summary>
		''' CURSOR is 0, so a field of this type left without an initializer reads as CURSOR.
		''' </summary>
		Public Enum ENUM_INSERTATMODE
			CURSOR = 0
			ID = 1
			END_OF_PARTPROGRAM = 2
		End Enum

		''' <summary>
		''' JA is 0, so a field of this type left without an initializer means JA, not NEIN.
		''' </summary>
		Public Enum ENUM_JANEIN
			JA = 0
			NEIN = 1
		End Enum

		Public Enum ENUM_KOORDINATENSYSTEM
			LOCAL_CAD = 0
			LOCAL_PLANE = 1
			LOCAL_PLANE_AND_FEATURE = 2
			ALIGNFEATUREKS
			CAD
			FK
			GESCHWENKT
			IXVIVAN_Trailer_Coordinate
			PLANEKS
			PPS
			TK
			WEAR
			LOCHKOORDINATENSYSTEM
		End Enum

		''' <summary>
		''' Mannloch Suchlauftiefe Modusumschalter
		''' </summary>
		''' <remarks></remarks>
		Public Enum ENUM_LOCHSUCHLAUFTIEFE
			FEATURE_OFFSET = 0
			USER_DEFINED = 1
			DREI_FUENF = 2
		End Enum

		<Serializable()>
		Public Enum ENUM_OUTPUT
			NONE = 0
			BOTH = 1
			REPORT = 2
			STATISTICS = 3
			PRINTER
			TEXT_FILE
		End Enum

		''' <summary>
		''' Without explicit values SURFACE is 0 and VECTOR is 1; inserting a member before VECTOR
		''' shifts its number but not its name in the XML.
		''' </summary>
		Public Enum ENUM_POINTTYP
			SURFACE
			VECTOR
			SURFACEPOINT = SURFACE
			VECTORPOINT = VECTOR
		End Enum

		Public Enum ENUM_SUCHLAUF
			OFF = 0
			MANUAL = 1
			SHANK = 2
			NO = OFF
			YES
		End Enum

		Public Enum ENUM_SUCHLAUFKRITERIUM
			AUS = 0
			ACHT = 1
			ZEHN = 2
			ZWOELF = 3
		End Enum

		Public Enum SCHREIBE_NEBENRPS
			NOT_DEFINED = 0
			ALS_EINSTELLPUNKT = 1
			IN_AUSRICHTUNG = 2
		End Enum

#End Region

	End Class
End Namespace
