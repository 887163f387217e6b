' Holds the settings object for this processing step: recognition keywords, numeric search and
' alignment parameters, and on/off switches. Each property only reads or writes its backing field,
' with no validation and no links between values, so callers see exactly what was last set, loaded
' or passed to the long constructor. Field initializers give a new instance its defaults, and the
' DefaultValue attributes repeat those values; the property grid's Reset and XmlSerializer's
' omit-when-default rule both depend on that match. Two static pairs save and load an instance,
' one through ADSoapSerializer and one through XmlSerializer. ArtDerElementErkennung_Converter
' offers drop-down suggestions for ElementtypErkennung but still accepts free text.
#Region "Options"
Option Strict On
Option Explicit On
Option Infer Off
#End Region
#Region "Imports"
Imports System.ComponentModel
Imports Common.Localization.CSVConverterView
Imports System.Xml.Serialization

#End Region
#Region "Group Abstract Features"

Namespace ProcessINSFile
    '''' <summary>
    '''' Eigenschaften 
    '''' </summary>
    <Serializable(), DefaultPropertyAttribute("Title"), DescriptionAttribute("Application Properties")> Public Class AudiplanProperties
        Protected _Title As String
        ''' <summary>
        ''' Boolean switches start False, which matches the DefaultValue(False) on each of their
        ''' properties. A False switch is therefore left out of XML output and comes back False from
        ''' the initializer.
        ''' </summary>
        Protected _bAutoKreissuche As Boolean = False
        Protected _bAusrichtung As Boolean = False
        ''' <summary>
        ''' "PCS" and the "RPS" below must stay equal to the DefaultValue strings on NameAusrichtung
        ''' and RPSKennung. If they differ, a value omitted from an XML file as default would reload
        ''' as the initializer instead.
        ''' </summary>
        Protected _sNameAusrichtung As String = "PCS"
        Protected _sRPSKennung As String = "RPS"
        ''' <summary>
        ''' A new instance starts at 5 here. DefaultValue(5) on Iterationen is what the property
        ''' grid's Reset applies and what XmlSerializer compares against when deciding whether to
        ''' write it.
        ''' </summary>
        Protected _iIterationen As Integer = 5

        ''' <summary>
        ''' These initializers match DefaultValue(0.02) on Toleranz and DefaultValue(2.5) on
        ''' Zielradius. Keep each pair identical when changing either one.
        ''' </summary>
        Protected _dToleranz As Double = 0.02
        Protected _dZielradius As Double = 2.5
        Protected _dSuchabstand As Double = 1.0 'standardmäßig < 1 mm
        Protected _dDurchmesser As Double = 4.0 'standardmäßig > 4 mm

        ''' <summary>
        ''' None of the recognition strings from here down has a DefaultValue attribute on its
        ''' property. XmlSerializer therefore writes each of them every time, and the grid offers no
        ''' Reset for them.
        ''' </summary>
        Protected _sElementTyperkennung As String = "VALVIVIA"
        Protected _sKreisErkennung As String = "Kreis"
        Protected _sLanglochErkennung As String = "Rundloch"
        Protected _sRechtecklochErkennung As String = "Rechteckloch"
        Protected _sBeschnitt As String = "Beschnitt"
        Protected _sNEckErkennung As String = "Vieleck"
        Protected _sKugelErkennung As String = "Kugel"
        ''' <summary>
        ''' Stored and returned verbatim; nothing in this class interprets the pattern. The
        ''' parameterized constructor does not assign it, so it keeps this initializer unless it is
        ''' set through ElementName or loaded from a file.
        ''' </summary>
        Protected _sElementName As String = "[A-Z][A-Z][A-Z][A-Z]###[LR][A-Z][A-A]"

        Protected _bRMeasJanein As Boolean = False
        ''' <summary>
        ''' The long constructor takes these point strings in the order R, F, G, BA, V, Corner,
        ''' which is not the declaration order here. Arguments must follow the parameter list:
        ''' adjacent String parameters that are swapped still compile.
        ''' </summary>
        Protected _sRPunktErkennung As String = "R("
        Protected _sFPunktErkennung As String = "F("
        Protected _sGPunktErkennung As String = "G("
        Protected _sVPunktErkennung As String = "Vorantastpunkt"
        Protected _sCornerPunktErkennung As String = "Cornerpunkt"
        Protected _sBAPunktErkennung As String = "BA-Punkt"

        Protected _bBTAAusrichtungJaNein As Boolean = False

        Protected _bERuleJaNein As Boolean = False

        Protected _bPositionJanein As Boolean = False

        Protected _bTasterEinfügen As Boolean = False
        Protected _bZweiarmProgrammJaNein As Boolean = False
        ''' <summary>
        ''' Backs the property NamenNur10StellenJaNein and is filled from the constructor argument
        ''' b10StelligeNamenJaNein. Search for all three names when tracing this switch.
        ''' </summary>
        Protected _b9StelligeNamenJaNein As Boolean = False
        ''' <summary>
        ''' Starts as an empty string. Its property has no DefaultValue, so XmlSerializer writes it
        ''' even when it is empty.
        ''' </summary>
        Protected _sKantenPunktVektorIsEdgeVector As String = ""
        ''' <summary>
        ''' The long constructor does not assign this switch, so it stays False unless it is set
        ''' through LochungenNurEinmalMessen or read from a file.
        ''' </summary>
        Protected _bLochungenNurEinmalMessen As Boolean = False
        ''' <summary>
        ''' Private, unlike the Protected fields around it, so derived classes must go through the
        ''' Merkmalname property to reach it.
        ''' </summary>
        Private _Merkmalname As String = ""

        ''' <summary>
        ''' Leaves every field at its initializer. XmlSerializer needs a public parameterless
        ''' constructor and calls it before applying the elements it finds, so any element missing
        ''' from a file keeps the value set here.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Positional constructor with 31 parameters. RPSKennung comes before NameAusrichtung here,
        ''' while the fields are declared the other way round. _sElementName,
        ''' _bLochungenNurEinmalMessen and _IsMirrorPMPFeaturesEnabled are not parameters and keep
        ''' their initializers.
        ''' </summary>
        Public Sub New(ByVal AutoKreissuche As Boolean, ByVal Suchabstand As Double, ByVal Durchmesser As Double, ByVal Ausrichtung As Boolean, ByVal RPSKennung As String, ByVal NameAusrichtung As String, _
                           ByVal Iterationen As Integer, ByVal Toleranz As Double, ByVal Zielradius As Double, _
                           ByVal ElementtypErkennung As String, ByVal KreisErkennung As String, ByVal LanglochErkennung As String, ByVal RechtecklochErkennung As String, ByVal BeschnittErkennung As String, ByVal NEckErkennung As String, ByVal KugelErkennung As String, _
                           ByVal RMeasJaNein As Boolean, ByVal RPunktErkennung As String, ByVal FPunktErkennung As String, ByVal GPunktErkennung As String, ByVal BAPunktErkennung As String, ByVal VPunktErkennung As String, ByVal CornerPunktErkennung As String, _
                           ByVal BTAAusrichtungJaNein As Boolean, _
                           ByVal ERuleJaNein As Boolean, _
                           ByVal PositionJaNein As Boolean, _
                           ByVal TasterEinfügenJaNein As Boolean, _
                           ByVal ZweiarmProgrammJaNein As Boolean, ByVal b10StelligeNamenJaNein As Boolean, ByVal sMerkmalName As String, ByVal sKantenPunktVektorIsEdgeVector As String)


            ' Straight copies with no checks: a negative Suchabstand, an Iterationen of zero or
            ' Nothing for any string is stored as given.
            _bAutoKreissuche = AutoKreissuche
            _dSuchabstand = Suchabstand
            _dDurchmesser = Durchmesser
            _bAusrichtung = Ausrichtung
            _sRPSKennung = RPSKennung
            _sNameAusrichtung = NameAusrichtung
            _iIterationen = Iterationen
            _dToleranz = Toleranz
            _dZielradius = Zielradius

            _sElementTyperkennung = ElementtypErkennung
            _sKreisErkennung = KreisErkennung
            _sLanglochErkennung = LanglochErkennung
            _sRechtecklochErkennung = RechtecklochErkennung
            _sBeschnitt = BeschnittErkennung
            _sNEckErkennung = NEckErkennung
            _sKugelErkennung = KugelErkennung

            _bRMeasJanein = RMeasJaNein
            _sRPunktErkennung = RPunktErkennung
            _sFPunktErkennung = FPunktErkennung
            _sGPunktErkennung = GPunktErkennung
            _sBAPunktErkennung = BAPunktErkennung
            _sVPunktErkennung = VPunktErkennung
            _sCornerPunktErkennung = CornerPunktErkennung

            _bBTAAusrichtungJaNein = BTAAusrichtungJaNein

            _bERuleJaNein = ERuleJaNein

            _bPositionJanein = PositionJaNein

            _bTasterEinfügen = TasterEinfügenJaNein
            _bZweiarmProgrammJaNein = ZweiarmProgrammJaNein
            ' The b10StelligeNamenJaNein argument lands in _b9StelligeNamenJaNein, which
            ' NamenNur10StellenJaNein exposes.
            _b9StelligeNamenJaNein = b10StelligeNamenJaNein
            ' Written to the private field directly, so an override in a derived class is not
            ' involved here.
            _Merkmalname = sMerkmalName
            _sKantenPunktVektorIsEdgeVector = sKantenPunktVektorIsEdgeVector
        End Sub

#Region "AutoKreissuche"
        ''' <summary>
        ''' Pass-through property. Overridable lets a derived class add checks or side effects, and
        ''' the grid and XmlSerializer then go through that override.
        ''' </summary>
        <Localize.LocCategory("Category_AutoKreissuche"), Localize.LocDisplayname("Displayname_AutoKreissucheJaNein")> _
        <Browsable(True), [ReadOnly](False), Bindable(False), DefaultValue(False), DesignOnly(False), Localize.LocDescription("Description_AutoKreissucheJaNein")> _
        Public Overridable Property [AutoKreissuche]() As Boolean
            Get
                Return Me._bAutoKreissuche
            End Get
            Set(ByVal Value As Boolean)
                Me._bAutoKreissuche = Value
            End Set
        End Property
        ''' <summary>
        ''' DefaultValue(1.0) matches the initializer 1.0. Example: saving with Suchabstand = 1.0
        ''' writes no Suchabstand element, and loading restores 1.0 from the initializer. If the
        ''' initializer were changed to 0.5 without changing the attribute, that saved 1.0 would
        ''' come back as 0.5.
        ''' </summary>
        <Localize.LocCategory("Category_AutoKreissuche"), Localize.LocDisplayname("Displayname_Suchabstand")> _
        <Browsable(True), [ReadOnly](False), Bindable(False), DefaultValue(1.0), DesignOnly(False), Localize.LocDescription("Description_Suchabstand")> _
        Public Overridable Property [Suchabstand]() As Double
            Get
                Return Me._dSuchabstand
            End Get
            Set(ByVal Value As Double)
                Me._dSuchabstand = Value
            End Set
        End Property
        ''' <summary>
        ''' DefaultValue(4.0) pairs with the initializer 4.0 in the same way as Suchabstand.
        ''' </summary>
        <Localize.LocCategory("Category_AutoKreissuche"), Localize.LocDisplayname("Displayname_Durchmesser")> _
        <Browsable(True), [ReadOnly](False), Bindable(False), DefaultValue(4.0), DesignOnly(False), Localize.LocDescription("Description_Durchmesser")> _
        Public Overridable Property [Durchmesser]() As Double
            Get
                Return Me._dDurchmesser
            End Get
            Set(ByVal Value As Double)
                Me._dDurchmesser = Value
            End Set
        End Property

#End Region

#Region "Merkmale"

        ''' <summary>
        ''' Exposes _bAusrichtung under a different name; the constructor fills it from the
        ''' Ausrichtung argument.
        ''' </summary>
        <Localize.LocCategory("Category_Ausrichtung"), Localize.LocDisplayname("Displayname_AusrichtungJaNein")> _
        <Browsable(True), [ReadOnly](False), Bindable(False), DefaultValue(False), DesignOnly(False), Localize.LocDescription("Description_Ausrichtung")> _
        Public Overridable Property [AusrichtungJaNein]() As Boolean
            Get
                Return Me._bAusrichtung
            End Get
            Set(ByVal Value As Boolean)
                Me._bAusrichtung = Value
            End Set
        End Property

        ''' <summary>
        ''' Only this setter or a file load changes the value, because no constructor parameter
        ''' covers it.
        ''' </summary>
        <Localize.LocCategory("Category_Ausrichtung"), Localize.LocDisplayname("Displayname_LochungenNurEinmalMessen")> _
        <Browsable(True), [ReadOnly](False), Bindable(False), DefaultValue(False), DesignOnly(False), Localize.LocDescription("Description_LochungenNurEinmalMessen")> _
        Public Overridable Property [LochungenNurEinmalMessen]() As Boolean
            Get
                Return Me._bLochungenNurEinmalMessen
            End Get
            Set(ByVal Value As Boolean)
                Me._bLochungenNurEinmalMessen = Value
            End Set
        End Property

        ''' <summary>
        ''' DefaultValue("RPS") pairs with the _sRPSKennung initializer. A value equal to "RPS" is
        ''' omitted from XML and reloads from the initializer.
        ''' </summary>
        <Localize.LocCategory("Category_Ausrichtung"), Localize.LocDisplayname("Displayname_RPSKennung")> _
        <Browsable(True), [ReadOnly](False), Bindable(False), DefaultValue("RPS"), DesignOnly(False), Localize.LocDescription("Description_RPSKennung")> _
        Public Overridable Property [RPSKennung]() As String
            Get
                Return Me._sRPSKennung
            End Get
            Set(ByVal Value As String)
                Me._sRPSKennung = Value
            End Set
        End Property

        ''' <summary>
        ''' DefaultValue("PCS") pairs with the _sNameAusrichtung initializer in the same way.
        ''' </summary>
        <Localize.LocCategory("Category_Ausrichtung"), Localize.LocDisplayname("Displayname_NameAusrichtung")> _
        <Browsable(True), [ReadOnly](False), Bindable(False), DefaultValue("PCS"), DesignOnly(False), Localize.LocDescription("Description_NameAusrichtung")> _
        Public Overridable Property [NameAusrichtung]() As String
            Get
                Return Me._sNameAusrichtung
            End Get
            Set(ByVal Value As String)
                Me._sNameAusrichtung = Value
            End Set
        End Property

        ''' <summary>
        ''' The setter accepts any Integer, including zero or negative counts.
        ''' </summary>
        <Localize.LocCategory("Category_Ausrichtung"), Localize.LocDisplayname("Displayname_AnzahlDerIterationen")> _
        <Browsable(True), [ReadOnly](False), Bindable(False), DefaultValue(5), DesignOnly(False), Localize.LocDescription("Description_AnzahlDerIterationen")> _
        Public Overridable Property [Iterationen]() As Integer
            Get
                Return Me._iIterationen
            End Get
            Set(ByVal Value As Integer)
                Me._iIterationen = Value
            End Set
        End Property

        ''' <summary>
        ''' The omit check compares the Double exactly. A value of 0.02 typed as that literal is
        ''' skipped, while a computed 0.020000000000000004 is written out.
        ''' </summary>
        <Localize.LocCategory("Category_Ausrichtung"), Localize.LocDisplayname("Displayname_Toleranz")> _
        <Browsable(True), [ReadOnly](False), Bindable(False), DefaultValue(0.02), DesignOnly(False), Localize.LocDescription("Description_Toleranz")> _
        Public Overridable Property [Toleranz]() As Double
            Get
                Return Me._dToleranz
            End Get
            Set(ByVal Value As Double)
                Me._dToleranz = Value
            End Set
        End Property
        ''' <summary>
        ''' DefaultValue(2.5) matches the _dZielradius initializer.
        ''' </summary>
        <Localize.LocCategory("Category_Ausrichtung"), Localize.LocDisplayname("Displayname_Zielradius")> _
        <Browsable(True), [ReadOnly](False), Bindable(False), DefaultValue(2.5), DesignOnly(False), Localize.LocDescription("Description_Zielradius")> _
        Public Overridable Property [Zielradius]() As Double
            Get
                Return Me._dZielradius
            End Get
            Set(ByVal Value As Double)
                Me._dZielradius = Value
            End Set
        End Property

#End Region

#Region "Elementtyp"
        ''' <summary>
        ''' The TypeConverter attribute gives this property its drop-down in the grid. Unlike most
        ''' properties here it is not Overridable and has no DefaultValue, so it is always written
        ''' to XML.
        ''' </summary>
        <TypeConverter(GetType(ArtDerElementErkennung_Converter))> _
        <Localize.LocCategory("CategoryAttribute_ElementtypErkennung")> _
         <Localize.LocDisplayname("Displayname_ElementtypErkennung")> _
         <Localize.LocDescription("Description_ElementtypErkennung")> _
        Public Property [ElementtypErkennung]() As String
            Get
                Return Me._sElementTyperkennung
            End Get
            Set(ByVal Value As String)
                ' Any string is stored, including ones the converter does not list, because the
                ' converter's list is not exclusive.
                Me._sElementTyperkennung = Value
            End Set
        End Property

        ''' <summary>
        ''' The recognition strings have no DefaultValue, so non-empty values are always written. A
        ''' property set to Nothing is left out by XmlSerializer, and on reload it gets its
        ''' initializer back, for example "Kreis" here.
        ''' </summary>
        <Localize.LocCategory("CategoryAttribute_ElementtypErkennung")> _
        <DisplayName("Displayname_ElementtypErkennung_Kreis")> _
        <Browsable(True), [ReadOnly](False), Bindable(False), DesignOnly(False), Localize.LocDescription("Description_ElementtypErkennung_Kreis")> _
        Public Property [KreisErkennung]() As String
            Get
                Return Me._sKreisErkennung
            End Get
            Set(ByVal Value As String)
                Me._sKreisErkennung = Value
            End Set
        End Property

        <Localize.LocCategory("CategoryAttribute_ElementtypErkennung")> _
        <DisplayName("Displayname_ElementtypErkennung_Langloch")> _
        <Browsable(True), [ReadOnly](False), Bindable(False), DesignOnly(False), Localize.LocDescription("Description_ElementtypErkennung_Langloch")> _
        Public Property [LanglochErkennung]() As String
            Get
                Return Me._sLanglochErkennung
            End Get
            Set(ByVal Value As String)
                Me._sLanglochErkennung = Value
            End Set
        End Property

        <Localize.LocCategory("CategoryAttribute_ElementtypErkennung")> _
        <DisplayName("Displayname_ElementtypErkennung_Rechteckloch")> _
        <Browsable(True), [ReadOnly](False), Bindable(False), DesignOnly(False), Localize.LocDescription("Description_ElementtypErkennung_Rechteckloch")> _
        Public Property [RechtecklochErkennung]() As String
            Get
                Return Me._sRechtecklochErkennung
            End Get
            Set(ByVal Value As String)
                Me._sRechtecklochErkennung = Value
            End Set
        End Property


        <Localize.LocCategory("CategoryAttribute_ElementtypErkennung")> _
        <DisplayName("Displayname_ElementtypErkennung_NEck")> _
        <Browsable(True), [ReadOnly](False), Bindable(False), DesignOnly(False), Localize.LocDescription("Description_ElementtypErkennung_NEck")> _
        Public Property [NEckErkennung]() As String
            Get
                Return Me._sNEckErkennung
            End Get
            Set(ByVal Value As String)
                Me._sNEckErkennung = Value
            End Set
        End Property

        <Localize.LocCategory("CategoryAttribute_ElementtypErkennung")> _
        <DisplayName("Displayname_ElementtypErkennung_Kugel")> _
        <Browsable(True), [ReadOnly](False), Bindable(False), DesignOnly(False), Localize.LocDescription("Description_ElementtypErkennung_Kugel")> _
        Public Property [KugelErkennung]() As String
            Get
                Return Me._sKugelErkennung
            End Get
            Set(ByVal Value As String)
                Me._sKugelErkennung = Value
            End Set
        End Property

        <Localize.LocCategory("CategoryAttribute_ElementtypErkennung")> _
        <DisplayName("Displayname_ElementtypErkennung_Beschnitt")> _
        <Browsable(True), [ReadOnly](False), Bindable(False), DesignOnly(False), Localize.LocDescription("Description_ElementtypErkennung_Beschnitt")> _
        Public Property [BeschnittErkennung]() As String
            Get
                Return Me._sBeschnitt
            End Get
            Set(ByVal Value As String)
                Me._sBeschnitt = Value
            End Set
        End Property

        ''' <summary>
        ''' Holds the pattern text verbatim with no checking. The grid and XML treat it as an
        ''' ordinary string.
        ''' </summary>
        <Localize.LocCategory("CategoryAttribute_ElementtypErkennung")> _
          <DisplayName("Displayname_ElementtypErkennung_ElementName")> _
          <Browsable(True), [ReadOnly](False), Bindable(False), DesignOnly(False), Localize.LocDescription("Description_ElementtypErkennung_ElementName")> _
          Public Property [ElementName]() As String
            Get
                Return Me._sElementName
            End Get
            Set(ByVal Value As String)
                Me._sElementName = Value
            End Set
        End Property
#End Region


        ''' <summary>
        ''' Carries only localization attributes, so it uses the standard defaults: browsable and
        ''' editable. It is not Overridable, and it reads and writes the private _Merkmalname.
        ''' </summary>
        <Localize.LocCategory("Category_Merkmal"), Localize.LocDisplayname("Displayname_MerkmalID")> _
        <Localize.LocDescription("Description_MerkmalID")> _
        Public Property [Merkmalname]() As String
            Get
                Return _Merkmalname
            End Get
            Set(ByVal Value As String)
                _Merkmalname = Value
            End Set
        End Property

        ''' <summary>
        ''' Pass-through switch in the same category as Merkmalname. DefaultValue(False) matches its
        ''' uninitialized backing field.
        ''' </summary>
        <Localize.LocCategory("Category_Merkmal"), Localize.LocDisplayname("Displayname_ERuleJaNein")> _
        <Browsable(True), [ReadOnly](False), Bindable(False), DefaultValue(False), DesignOnly(False), Localize.LocDescription("Description_ERuleJaNein")> _
        Public Overridable Property [ERuleJaNein]() As Boolean
            Get
                Return Me._bERuleJaNein
            End Get
            Set(ByVal Value As Boolean)
                Me._bERuleJaNein = Value
            End Set
        End Property

        <Localize.LocCategory("Category_Merkmal"), Localize.LocDisplayname("Displayname_PositionJaNein")> _
        <Browsable(True), [ReadOnly](False), Bindable(False), DefaultValue(False), DesignOnly(False), Localize.LocDescription("Description_PositionJaNein")> _
        Public Overridable Property [PositionJaNein]() As Boolean
            Get
                Return Me._bPositionJanein
            End Get
            Set(ByVal Value As Boolean)
                Me._bPositionJanein = Value
            End Set
        End Property

        ''' <summary>
        ''' Unlike most switches here it is not Overridable, so derived classes cannot intercept it.
        ''' </summary>
        <Localize.LocCategory("Category_RMeas"), Localize.LocDisplayname("Displayname_RMeasJaNein")> _
      <Browsable(True), [ReadOnly](False), Bindable(False), DefaultValue(False), DesignOnly(False), Localize.LocDescription("Description_RMeasJaNein")> _
      Public Property [RMeasJaNein]() As Boolean
            Get
                Return Me._bRMeasJanein
            End Get
            Set(ByVal Value As Boolean)
                Me._bRMeasJanein = Value
            End Set
        End Property
        ''' <summary>
        ''' The point-recognition strings in this category are plain pass-throughs with no
        ''' DefaultValue. They are always serialized, and Nothing reloads as the initializer.
        ''' </summary>
        <Localize.LocCategory("Category_RMeas")> _
             <DisplayName("Displayname_ElementtypErkennung_FPunkt")> _
             <Browsable(True), [ReadOnly](False), Bindable(False), DesignOnly(False), Localize.LocDescription("Description_ElementtypErkennung_FPunkt")> _
             Public Property [FPunktErkennung]() As String
            Get
                Return Me._sFPunktErkennung
            End Get
            Set(ByVal Value As String)
                Me._sFPunktErkennung = Value
            End Set
        End Property

        <Localize.LocCategory("Category_RMeas")> _
            <DisplayName("Displayname_ElementtypErkennung_GPunkt")> _
            <Browsable(True), [ReadOnly](False), Bindable(False), DesignOnly(False), Localize.LocDescription("Description_ElementtypErkennung_GPunkt")> _
            Public Property [GPunktErkennung]() As String
            Get
                Return Me._sGPunktErkennung
            End Get
            Set(ByVal Value As String)
                Me._sGPunktErkennung = Value
            End Set
        End Property

        <Localize.LocCategory("Category_RMeas")> _
        <DisplayName("Displayname_ElementtypErkennung_VPunkt")> _
        <Browsable(True), [ReadOnly](False), Bindable(False), DesignOnly(False), Localize.LocDescription("Description_ElementtypErkennung_VPunkt")> _
        Public Property [VPunktErkennung]() As String
            Get
                Return Me._sVPunktErkennung
            End Get
            Set(ByVal Value As String)
                Me._sVPunktErkennung = Value
            End Set
        End Property

        <Localize.LocCategory("Category_RMeas")> _
           <DisplayName("Displayname_ElementtypErkennung_CornerPunkt")> _
           <Browsable(True), [ReadOnly](False), Bindable(False), DesignOnly(False), Localize.LocDescription("Description_ElementtypErkennung_CornerPunkt")> _
           Public Property [CornerPunktErkennung]() As String
            Get
                Return Me._sCornerPunktErkennung
            End Get
            Set(ByVal Value As String)
                Me._sCornerPunktErkennung = Value
            End Set
        End Property

        ''' <summary>
        ''' The displayed key contains a hyphen; the backing field is _sBAPunktErkennung, whose
        ''' initializer is "BA-Punkt".
        ''' </summary>
        <Localize.LocCategory("Category_RMeas")> _
          <DisplayName("Displayname_ElementtypErkennung_BA-Punkt")> _
          <Browsable(True), [ReadOnly](False), Bindable(False), DesignOnly(False), Localize.LocDescription("Description_ElementtypErkennung_BA-Punkt")> _
          Public Property [BAPunktErkennung]() As String
            Get
                Return Me._sBAPunktErkennung
            End Get
            Set(ByVal Value As String)
                Me._sBAPunktErkennung = Value
            End Set
        End Property


        ''' <summary>
        ''' The backing field is declared after this property and has no initializer, so it starts
        ''' False, which matches DefaultValue(False). The long constructor does not set it.
        ''' </summary>
        <Localize.LocCategory("Category_MirrorPMPFeatures"), Localize.LocDisplayname("Displayname_IsMirrorPMPFeaturesEnabled")> _
     <Browsable(True), [ReadOnly](False), Bindable(False), DefaultValue(False), DesignOnly(False), Localize.LocDescription("Description_IsMirrorPMPFeaturesEnabled")> _
     Public Overridable Property [IsMirrorPMPFeaturesEnabled]() As Boolean
            Get
                Return _IsMirrorPMPFeaturesEnabled
            End Get
            Set(ByVal Value As Boolean)
                _IsMirrorPMPFeaturesEnabled = Value
            End Set
        End Property
        Protected _IsMirrorPMPFeaturesEnabled As Boolean

#Region "TasterEinfügen"
        ''' <summary>
        ''' Pass-through switch; it is also assigned by the long constructor from
        ''' BTAAusrichtungJaNein.
        ''' </summary>
        <Localize.LocCategory("Category_Sonstige"), Localize.LocDisplayname("Displayname_BTAAusrichtungJaNein")> _
       <Browsable(True), [ReadOnly](False), Bindable(False), DefaultValue(False), DesignOnly(False), Localize.LocDescription("Description_BTAAusrichtungJaNein")> _
       Public Overridable Property [BTAAusrichtungJaNein]() As Boolean
            Get
                Return Me._bBTAAusrichtungJaNein
            End Get
            Set(ByVal Value As Boolean)
                Me._bBTAAusrichtungJaNein = Value
            End Set
        End Property

        ''' <summary>
        ''' Exposes _bTasterEinfügen; the constructor parameter is named TasterEinfügenJaNein.
        ''' </summary>
        <Localize.LocCategory("Category_Sonstige"), Localize.LocDisplayname("Displayname_TasterEinfügenJaNein")> _
          <Browsable(True), [ReadOnly](False), Bindable(False), DefaultValue(False), DesignOnly(False), Localize.LocDescription("Description_TasterEinfügenJaNein")> _
          Public Overridable Property [TasterEinfügenJaNein]() As Boolean
            Get
                Return Me._bTasterEinfügen
            End Get
            Set(ByVal Value As Boolean)
                Me._bTasterEinfügen = Value
            End Set
        End Property
#End Region

#Region "ZweiarmProgramm"
        <Localize.LocCategory("Category_Sonstige"), Localize.LocDisplayname("Displayname_ZweiarmProgrammJaNein")> _
          <Browsable(True), [ReadOnly](False), Bindable(False), DefaultValue(False), DesignOnly(False), Localize.LocDescription("Description_ZweiarmProgrammJaNein")> _
          Public Overridable Property [ZweiarmProgrammJaNein]() As Boolean
            Get
                Return Me._bZweiarmProgrammJaNein
            End Get
            Set(ByVal Value As Boolean)
                Me._bZweiarmProgrammJaNein = Value
            End Set
        End Property
#End Region

#Region "10StelligeNamen"
        ''' <summary>
        ''' Reads and writes _b9StelligeNamenJaNein; the property name and the field name do not
        ''' share the digit.
        ''' </summary>
        <Localize.LocCategory("Category_Sonstige"), Localize.LocDisplayname("Displayname_10StelligeNamenJaNein")> _
            <Browsable(True), [ReadOnly](False), Bindable(False), DefaultValue(False), DesignOnly(False), Localize.LocDescription("Description_10StelligeNamenJaNein")> _
            Public Overridable Property [NamenNur10StellenJaNein]() As Boolean
            Get
                Return Me._b9StelligeNamenJaNein
            End Get
            Set(ByVal Value As Boolean)
                Me._b9StelligeNamenJaNein = Value
            End Set
        End Property
#End Region

        ''' <summary>
        ''' A String rather than a Boolean, so any text is accepted. It starts empty, and with no
        ''' DefaultValue it is written to XML even when empty.
        ''' </summary>
        <Localize.LocCategory("Category_Sonstige"), Localize.LocDisplayname("Displayname_KantenPunktVektorIsEdgeVector")> _
               <Localize.LocDescription("Description_KantenPunktVektorIsEdgeVector")> _
        Public Overridable Property [KantenPunktVektorIsEdgeVector]() As String
            Get
                Return Me._sKantenPunktVektorIsEdgeVector
            End Get
            Set(ByVal Value As String)
                Me._sKantenPunktVektorIsEdgeVector = Value
            End Set
        End Property
#Region "Serialisierung"
        ''' <summary>
        ''' Wraps Filename in a FileInfo and passes it first, before the instance. The helper's
        ''' argument order is the reverse of this method's.
        ''' </summary>
        Public Shared Sub SerializeSoapToFile(ByVal adr As AudiplanProperties, ByVal Filename As String)
            ADSoapSerializer.SerializeToFile(New System.IO.FileInfo(Filename), adr)
        End Sub

        ''' <summary>
        ''' DirectCast throws InvalidCastException if the helper returns an object of another type;
        ''' a Nothing result is returned as Nothing.
        ''' </summary>
        Public Shared Function DeserializeSoapFromFile(ByVal Filename As String) As AudiplanProperties

            Return DirectCast(ADSoapSerializer.DeserializeFromFile(New System.IO.FileInfo(Filename)), AudiplanProperties)

        End Function


        ''' <summary>
        ''' Reads a file written by XMLSerializeToFile back into a new instance.
        ''' </summary>
        Public Shared Function XMLDeserializeFromFile(ByVal Dateiname As String) As AudiplanProperties
            Dim locSerializer As System.Xml.Serialization.XmlSerializer
            Dim locReader As System.IO.StreamReader

            locSerializer = New XmlSerializer(GetType(AudiplanProperties))
            ' Opened before the Try, so a missing file throws here and there is nothing yet to
            ' close.
            locReader = New System.IO.StreamReader(Dateiname)
            Try
                ' A malformed file makes Deserialize throw InvalidOperationException; the Finally
                ' still closes the reader. Elements the file lacks keep the parameterless
                ' constructor's initializers.
                Return DirectCast(locSerializer.Deserialize(locReader), AudiplanProperties)
            Finally
                locReader.Close()
            End Try
        End Function

        ''' <summary>
        ''' The StreamWriter constructor creates the file or overwrites an existing one entirely.
        ''' </summary>
        Public Shared Sub XMLSerializeToFile(ByVal Dateiname As String, ByVal locVALVIVIAPlanProperties As AudiplanProperties)
            Dim locSerializer As System.Xml.Serialization.XmlSerializer
            Dim locWriter As System.IO.StreamWriter

            locSerializer = New XmlSerializer(GetType(AudiplanProperties))
            locWriter = New System.IO.StreamWriter(Dateiname)
            ' Only public read/write properties are written, and any whose value equals its
            ' DefaultValue is skipped. A field with no public property, such as _Title, is not
            ' saved.
            locSerializer.Serialize(locWriter, locVALVIVIAPlanProperties)
            ' Flushes and closes the writer so the whole document is on disk when the method
            ' returns.
            locWriter.Flush()
            locWriter.Close()
            locWriter = Nothing
        End Sub
#End Region

    End Class
#End Region
#Region "ArtDerElementErkennung_Convert"
    '---------------------------------------------------------------------------------------------------
    Public Class ArtDerElementErkennung_Converter
        Inherits System.ComponentModel.StringConverter

        ''' <summary>
        ''' A public parameterless constructor lets the TypeConverter attribute create this
        ''' converter from its Type.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Returning True makes the grid show a drop-down for the property.
        ''' </summary>
        Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
            ' The drop-down lists the entries in this order. "VALVIVIA" is also the initializer of
            ' _sElementTyperkennung, so a new instance shows a listed entry.
            Dim localstrings As String() = {"MELLETOR", "VALVIVIA"}
            Return New System.ComponentModel.TypeConverter.StandardValuesCollection(localstrings)
        End Function

        ''' <summary>
        ''' False makes the list a set of suggestions only. Typed text such as "ABC" is accepted and
        ''' stored as ElementtypErkennung.
        ''' </summary>
        Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return False
        End Function
    End Class
#End Region
End Namespace
