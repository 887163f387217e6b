' Sets up the geometry and hit containers for probing one hole feature through the PCDLRN
' automation objects. From a ClsCSVFeature and the current part-program command, the constructor
' reads the probe radius and the prehit distance. It then builds a surface plane, a feature plane
' and their flipped counterparts, derives offset planes from them, and places one hit container on
' each plane. It finishes by choosing a measuring-point strategy (MP) from the feature's ENUM_VWMP
' value and passing itself to it, so the strategy can read and fill these planes and hit sets.
' Callers then use the members ending in FlipDependent, which pick the normal or the flipped
' variant from CSVFeature.IsMarkedForFlipVector. Most hit-set setters raise PropertyChanged so
' bound views refresh.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Globalization.CultureInfo
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Windows
Imports System.Windows.Data
Imports System.Xml.Serialization
Imports Common.BasisKlassen
Imports Common.CommonEnumerations
Imports Common.Math
Imports Common.PCDWrapper
Imports Common.Helper
Imports Common.Math.WAI
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature
Imports IppDMS.Dms
Imports PCDLRN

Namespace VWLochmessung
  ''' <summary>
  ''' One instance per measured hole. It holds every plane and hit set for both probing directions,
  ''' so flip handling is a read-time choice rather than a rebuild.
  ''' </summary>
  <Serializable()>
  Public Class ClsVWLochMessung
    Implements INotifyPropertyChanged


    Public Sub New()

    End Sub
    ''' <summary>
    ''' The order of steps matters. Probe radius and prehit are read first because the prehit planes
    ''' use them. MathAttibutesMTA must exist before any plane is built. All planes and hit sets
    ''' must exist before MP is created, because MP receives this object.
    ''' </summary>
    Public Sub New(_CSVFeature As ClsCSVFeature)
      Const _FunctionName As String = "Sub New()"
      Dim _MeTag As String = String.Format(CurrentCulture, "{0} - {1}", NameOf(ClsVWLochMessung), _FunctionName)
      Try

        ' The feature is shared, not copied, and gets its writer here. Everything built below
        ' reads its CAD attributes through CSVFeature.
        Me.CSVFeature = _CSVFeature
        Me.CSVFeature.Schreibe = New ClsSchreibeNachPCD(Me.CSVFeature)
        Dim Cmd As PCDLRN.Command
        ' Cmds is only fetched when the feature has none. It comes from the application resource
        ' "AppPcd" and its active part program. If either is missing, the exception goes to the
        ' catch below and construction stops.
        If Me.CSVFeature.Cmds Is Nothing Then
          Dim _PCDApp As PCDLRN.Application = TryCast(System.Windows.Application.Current.TryFindResource("AppPcd"), PCDLRN.Application)
          If _PCDApp Is Nothing Then Throw New Exception("AppPCD Is Nothing")
          Dim _PP As PCDLRN.PartProgram = _PCDApp.ActivePartProgram
          If _PP Is Nothing Then Throw New Exception("PP Is Nothing")
          Me.CSVFeature.Cmds = _PP.Commands
        End If
        ' The part program's current command is the context used to evaluate probe and setting
        ' expressions.
        Cmd = Me.CSVFeature.Cmds.CurrentCommand
        Me.TheoProbeRad = GetCurrentTheoProbeRad(Cmd)
        Me.Prehit = GetCurrentPrehit(Cmd)

        Me.CSVFeature.MathAttibutesMTA = New clsMathAttributes(Me.CSVFeature)

        Dim FeatureCenterCAD As WAI.Point = Me.CSVFeature.MathAttibutesMTA.FeatureCenterCAD
        Dim PlaneVektorCAD As Vektor3 = Me.CSVFeature.MathAttibutesMTA.PlaneVektorCAD
        Dim FeatureVektorCAD As Vektor3 = Me.CSVFeature.MathAttibutesMTA.FeatureVektorCAD
        ' This first value is a placeholder; the projection below overwrites it before any use.
        Dim FeatureVektorMTA As Vektor3 = Me.CSVFeature.MathAttibutesMTA.PlaneVektorCAD

        Dim lMeasureDepth As Double = Me.CSVFeature.MeasureDepth
        Dim lUIMeasureDepth As Double = Me.CSVFeature.LochSuchlauftiefe
        Dim dThick = Me.CSVFeature.dThick

        ' SurfPlane and every plane derived from it use this projected vector as normal, while
        ' FeaturePlane keeps the raw FeatureVektorCAD.
        FeatureVektorMTA = FeatureVektorCAD.ProjectedToVector(PlaneVektorCAD)

        ' Both feature planes pass through the CAD centre and differ only in the sign of the
        ' normal.
        Me.FeaturePlane = New Plane(FeatureCenterCAD, FeatureVektorCAD)
        Me.FeaturePlaneFlipped = New Plane(FeatureCenterCAD, -FeatureVektorCAD)
        ' SurfPlane passes through the CAD centre, so its point is the reference for the unflipped
        ' offsets below.
        Me.SurfPlane = New WAI.Plane(FeatureCenterCAD, FeatureVektorMTA)
        ' The flipped surface plane sits dThick back along the projected vector and faces the
        ' opposite way. Example: centre (0,0,0), vector (0,0,1), dThick 2 gives point (0,0,-2) and
        ' normal (0,0,-1).
        Me.SurfPlaneFlipped = New WAI.Plane(FeatureCenterCAD - (FeatureVektorMTA * Me.CSVFeature.dThick), -FeatureVektorMTA)
        ' Measure-depth planes are shifted by minus MeasureDepth, opposite in sign to the prehit
        ' planes, which use plus (Prehit + radius). Example: MeasureDepth 3, Prehit 2, radius 1.5
        ' gives offsets -3 and +3.5 from the same base plane.
        Me.SurfPlaneAtMeasureDepth = Me.SurfPlane.OffsetVerschiebung(-lMeasureDepth)
        Me.SurfPlaneAtMeasureDepthFlipped = Me.SurfPlaneFlipped.OffsetVerschiebung(-lMeasureDepth)

        ' For the GA, GB and GK colour variants, the flipped measure-depth plane keeps its flipped
        ' normal but takes the unflipped plane's point. Both depth planes then pass through the
        ' same location.
        Select Case Me.CSVFeature.EnumVWMP
          Case ENUM_VWMP.GA_Green, ENUM_VWMP.GA_Red, ENUM_VWMP.GA_Blue, ENUM_VWMP.GB_Green, ENUM_VWMP.GB_Red, ENUM_VWMP.GB_Blue, ENUM_VWMP.GK_Green, ENUM_VWMP.GK_Red, ENUM_VWMP.GK_Blue
            Me.SurfPlaneAtMeasureDepthFlipped.Point = Me.SurfPlaneAtMeasureDepth.Point
        End Select


        ' The Lagebest planes use LochSuchlauftiefe rather than MeasureDepth, so the search depth
        ' can be tuned apart from the measuring depth.
        Me.SurfPlaneAtMeasureDepthLageErkennung = Me.SurfPlane.OffsetVerschiebung(-lUIMeasureDepth)
        Me.SurfPlaneAtMeasureDepthLageErkennungFlipped = Me.SurfPlaneFlipped.OffsetVerschiebung(-lUIMeasureDepth)

        'Call to set SurfacePlaneInPrehitDistance.....
        Me.SurfPlaneInPrehitDistance = Me.SurfPlane.OffsetVerschiebung(Me.Prehit + Me.TheoProbeRad)
        ' The flipped prehit plane is offset from SurfPlaneFlipped with the same Prehit + radius
        ' amount, so both directions keep the same clearance.
        Me.SurfPlaneInPrehitDistanceFlipped = Me.SurfPlaneFlipped.OffsetVerschiebung(Me.Prehit + Me.TheoProbeRad)


        'Align
        Me._AlignHits = New clsVWHits(Me.CSVFeature, Me.SurfPlaneAtMeasureDepth, NameOf(AlignHits))
        ' Each container receives the plane it is probed on and its own property name as a label.
        ' Renaming a property therefore changes that label too.
        Me._AlignHitsFlipped = New clsVWHits(Me.CSVFeature, Me.SurfPlaneAtMeasureDepthFlipped, NameOf(AlignHitsFlipped))
        Me._AlignHitsNullEins = New clsVWSurfaceHits(Me.CSVFeature, Me.SurfPlane, NameOf(AlignHitsNullEins))
        Me._AlignHitsNullEinsFlipped = New clsVWSurfaceHits(Me.CSVFeature, Me.SurfPlaneFlipped, NameOf(AlignHitsNullEinsFlipped))
        Me._AlignSurfHits = New clsVWSurfaceHits(Me.CSVFeature, Me.SurfPlane, NameOf(AlignSurfHits))
        Me._AlignSurfHitsFlipped = New clsVWSurfaceHits(Me.CSVFeature, Me.SurfPlaneFlipped, NameOf(AlignSurfHitsFlipped))

        'Lagebest
        Me._LagebestHits = New clsVWHits(Me.CSVFeature, Me.SurfPlaneAtMeasureDepthLageErkennung, NameOf(LagebestHits))
        Me._LagebestHitsFlipped = New clsVWHits(Me.CSVFeature, Me.SurfPlaneAtMeasureDepthLageErkennungFlipped, NameOf(LagebestHitsFlipped))
        ' The NullEins surface sets sit on the surface planes themselves, not on a depth plane.
        Me._LagebestHitsNullEins = New clsVWSurfaceHits(Me.CSVFeature, Me.SurfPlane, NameOf(LagebestHitsNullEins))
        Me._LagebestHitsNullEinsFlipped = New clsVWSurfaceHits(Me.CSVFeature, Me.SurfPlaneFlipped, NameOf(LagebestHitsNullEinsFlipped))

        ' SurfHitsFlipped, FeatHitsFlipped and the VAPHitsNullEins pair are not created here. They
        ' stay Nothing until something assigns them.
        Me._SurfHits = New clsVWSurfaceHits(Me.CSVFeature, Me.SurfPlane, NameOf(SurfHits))
        Me._IstEbene1Hits = New clsVWSurfaceHits(Me.CSVFeature, Me.SurfPlane, NameOf(IstEbene1Hits))
        Me._IstEbene1HitsFlipped = New clsVWSurfaceHits(Me.CSVFeature, Me.SurfPlaneFlipped, NameOf(IstEbene1HitsFlipped))
        Me._SurfHitsNullEins = New clsVWSurfaceHits(Me.CSVFeature, Me.SurfPlane, NameOf(SurfHitsNullEins))
        Me._SurfHitsNullEinsFlipped = New clsVWSurfaceHits(Me.CSVFeature, Me.SurfPlaneFlipped, NameOf(SurfHitsNullEinsFlipped))
        Me._FeatHitsNullEins = New clsVWSurfaceHits(Me.CSVFeature, Me.SurfPlane, NameOf(FeatHitsNullEins))
        Me._FeatHitsNullEinsFlipped = New clsVWSurfaceHits(Me.CSVFeature, Me.SurfPlaneFlipped, NameOf(FeatHitsNullEinsFlipped))
        Me._FeatHits = New clsVWHits(Me.CSVFeature, Me.SurfPlaneAtMeasureDepth, NameOf(FeatHits))
        Me._FeatureHitsAtMeasureDepth = New clsVWHits(Me.CSVFeature, Me.SurfPlaneAtMeasureDepth, NameOf(FeatureHitsAtMeasureDepth))
        Me._FeatureHitsAtMeasureDepthFlipped = New clsVWHits(Me.CSVFeature, Me.SurfPlaneAtMeasureDepthFlipped, NameOf(FeatureHitsAtMeasureDepthFlipped))
        Me._PlaneOnTopHits = New clsVWHits(Me.CSVFeature, Me.SurfPlane, NameOf(Me.PlaneOnTopHits))
        Me._VapHits = New clsVWHits(Me.CSVFeature, Me.SurfPlane, NameOf(VapHits))
        Me._VapHitsFlipped = New clsVWHits(Me.CSVFeature, Me.SurfPlaneFlipped, NameOf(VapHitsFlipped))
        ' The collection starts empty. LCVLochMessung is a view over the same instance, so items
        ' added later appear in bound lists.
        Me.VWHitsObservableCollection = New ObservableCollection(Of clsVWHits)

        Dim _VWHitsObservableCollection = Me.VWHitsObservableCollection
        Me.LCVLochMessung = New ListCollectionView(Me.VWHitsObservableCollection)

        ' The strategy is chosen last because it is handed Me and may read the planes and hit sets
        ' set up above. EG and EH share one class.
        Select Case CSVFeature.EnumVWMP
          Case ENUM_VWMP.CA : Me.MP = New ClsCA(_CSVFeature, Me)
          Case ENUM_VWMP.CK : Me.MP = New ClsCK(_CSVFeature, Me)
          Case ENUM_VWMP.CB : Me.MP = New ClsCB(_CSVFeature, Me)
          Case ENUM_VWMP.DG : Me.MP = New ClsDG(_CSVFeature, Me)
          Case ENUM_VWMP.DK : Me.MP = New ClsDK(_CSVFeature, Me)
          Case ENUM_VWMP.DH : Me.MP = New ClsDH(_CSVFeature, Me)
          Case ENUM_VWMP.EG, ENUM_VWMP.EH : Me.MP = New Cls_EG_EH(_CSVFeature, Me)
          Case ENUM_VWMP.EK : Me.MP = New ClsEK(_CSVFeature, Me)
          Case ENUM_VWMP.GA : Me.MP = New ClsGA(_CSVFeature, Me)
          Case ENUM_VWMP.GB : Me.MP = New ClsGB(_CSVFeature, Me)
          Case ENUM_VWMP.GK : Me.MP = New ClsGK(_CSVFeature, Me)
          Case ENUM_VWMP.HA : Me.MP = New ClsHA(_CSVFeature, Me)
          Case ENUM_VWMP.HB : Me.MP = New ClsHB(_CSVFeature, Me)
          Case ENUM_VWMP.HK : Me.MP = New ClsHK(_CSVFeature, Me)
          Case ENUM_VWMP.IK : Me.MP = New ClsIK(_CSVFeature, Me)
          Case ENUM_VWMP.II : Me.MP = New ClsII(_CSVFeature, Me)
          Case ENUM_VWMP.IG : Me.MP = New ClsIG(_CSVFeature, Me)
          ' For UNKNOWN, and for any value not listed, MP stays Nothing, and so do the CA and EK
          ' accessors.
          Case ENUM_VWMP.UNKNOWN
        End Select

      Catch ex As Exception
        ' An exception ends construction at that point and is only shown to the user. The caller
        ' still gets the instance, with every field not yet set left Nothing or at its default.
        MessageBox.Show(ex.Message, _MeTag, MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try
    End Sub

    Public Property TELRILINEdgePoints As clsVWEdgePoints

    Public Property CSVFeature As ClsCSVFeature

    ''' <summary>
    ''' Three states: Nothing means not yet determined, True or False once a caller has decided.
    ''' </summary>
    Public Property IsFeatureVektorGleichDurchzugsVektor As Boolean? = Nothing

    ''' <summary>
    ''' Starts as NaN rather than Nothing, so HasValue is True even before a real height is stored.
    ''' </summary>
    Public Property PlungedHoleHeight As Double? = Double.NaN
    Public Property PlungedHoleSaveDistance As Double = 0

    Public Property LCVLochMessung As ListCollectionView
    Public Property VWHitsObservableCollection As ObservableCollection(Of clsVWHits)  'ObserableCollection for VWHits ListCollectionView 

    Public Property FeaturePlane As Plane
    Public Property FeaturePlaneFlipped As Plane

    ''' <summary>
    ''' Computed on each read from the current FeaturePlane, so a replaced FeaturePlane is reflected
    ''' at once. Each read returns a new plane offset by 12.
    ''' </summary>
    Public ReadOnly Property FeaturePlaneInPierceDistance As Plane
      Get
        Return Me.FeaturePlane.OffsetVerschiebung(12)
      End Get
    End Property
    Public ReadOnly Property FeaturePlaneInPierceDistanceFlipped As Plane
      Get
        Return Me.FeaturePlaneFlipped.OffsetVerschiebung(12)
      End Get
    End Property


    ''' <summary>
    ''' Explicit backing field with no change notification. Replacing SurfPlane later does not move
    ''' the derived planes that the constructor already built from it.
    ''' </summary>
    Dim _SurfPlane As New Plane()
    Public Property SurfPlane As Plane
      Get
        Return _SurfPlane
      End Get
      Set(value As Plane)
        _SurfPlane = value
      End Set
    End Property

    ''' <summary>
    ''' Unlike SurfPlane, the pierce-distance planes below are recomputed on every read, while the
    ''' stored depth and prehit planes stay as built.
    ''' </summary>
    Public Property SurfPlaneFlipped As New Plane()
    Public ReadOnly Property SurfPlaneInPierceDistance As Plane
      Get
        Return Me.SurfPlane.OffsetVerschiebung(12)
      End Get
    End Property
    Public ReadOnly Property SurfPlaneInPierceDistanceFlipped As Plane
      Get
        Return Me.SurfPlaneFlipped.OffsetVerschiebung(12)
      End Get
    End Property

    Public Property SurfPlaneAtMeasureDepth As New Plane()
    Public Property SurfPlaneAtMeasureDepthFlipped As New Plane()

    Public Property SurfPlaneAtMeasureDepthLageErkennung As New Plane()
    Public Property SurfPlaneAtMeasureDepthLageErkennungFlipped As New Plane()

    Public Property SurfPlaneInPrehitDistance As New Plane()
    Public Property SurfPlaneInPrehitDistanceFlipped As New Plane()

    Public Property TheoProbeRad As Double
    Public Property Prehit As Double

    ''' <summary>
    ''' Holds the strategy selected in the constructor. The typed accessors below use TryCast, so
    ''' they return Nothing when MP is of another class.
    ''' </summary>
    Public Property MP As ClsMP
    Public ReadOnly Property CA As ClsCA
      Get
        Return TryCast(Me.MP, ClsCA)
      End Get
    End Property
    Public ReadOnly Property EK As ClsEK
      Get
        Return TryCast(Me.MP, ClsEK)
      End Get
    End Property
    Protected _VapBP As New clsVectorPoints
    'Maschinell angefahrene Berührpunkte (Hits) auf Lagebestimmungsebene 
    Protected _LagebestHitsCALC As New clsVectorPoints
    'Parallelverschobene Punkte auf Lagebestimmungsebene
    Protected _LagebestHitsBP As New clsVectorPoints
    'Maschinell angefahrene Berührpunkte (Hits) auf Ist-Ebene 1
    Protected _PlaneOnTopBP As New clsVectorPoints
    'Maschinell angefahrene Berührpunkte (Hits) pro Piercing
    Protected _SurfHitsBP As New clsVectorPoints
    'Maschinell angefahrene Berührpunkte (Hits) auf Merkmalsflanke
    Protected _FeatHitsCALC As New clsVectorPoints
    'Maschinell angefahrene Berührpunkte (Hits) auf Merkmalsflanke
    Protected _FeatHitsBP As New clsVectorPoints
    'Ermittelte Punkte zur Lagekorrektur
    Protected _AlignHitsBP As New clsVectorPoints

    Public Property VapBP As clsVectorPoints
      Get
        Return _VapBP
      End Get
      Set(value As clsVectorPoints)
        _VapBP = value
      End Set
    End Property

    Public Property LagebestHitsCALC As clsVectorPoints
      Get
        Return _LagebestHitsCALC
      End Get
      Set(value As clsVectorPoints)
        _LagebestHitsCALC = value
      End Set
    End Property

    Public Property LagebestHitsBP As clsVectorPoints
      Get
        Return _LagebestHitsBP
      End Get
      Set(value As clsVectorPoints)
        _LagebestHitsBP = value
      End Set
    End Property

    Public Property PlaneOnTopBP As clsVectorPoints
      Get
        Return _PlaneOnTopBP
      End Get
      Set(value As clsVectorPoints)
        _PlaneOnTopBP = value
      End Set
    End Property

    Public Property SurfHitsBP As clsVectorPoints
      Get
        Return _SurfHitsBP
      End Get
      Set(value As clsVectorPoints)
        _SurfHitsBP = value
      End Set
    End Property

    Public Property FeatHitsCALC As clsVectorPoints
      Get
        Return _FeatHitsCALC
      End Get
      Set(value As clsVectorPoints)
        _FeatHitsCALC = value
      End Set
    End Property

    Public Property FeatHitsBP As clsVectorPoints
      Get
        Return _FeatHitsBP
      End Get
      Set(value As clsVectorPoints)
        _FeatHitsBP = value
      End Set
    End Property

    Public Property AlignHitsBP As clsVectorPoints
      Get
        Return _AlignHitsBP
      End Get
      Set(value As clsVectorPoints)
        _AlignHitsBP = value
      End Set
    End Property

    ''' <summary>
    ''' Reads and writes slot 0 of VapHits. A Nothing entry is only reported through a message box;
    ''' the property does not change the list itself beyond the assignment in the setter.
    ''' </summary>
    Public Property VapHit As clsVWHit
      Get
        Try
          If Me.VapHits.Item(0) Is Nothing Then Throw New ArgumentNullException(NameOf(Me.VapHits) & ".Item(0) Is Nothing")
        Catch ex As Exception
          MessageBox.Show(ex.Message, $"{NameOf(ClsVWLochMessung)} - {NameOf(VapHit)}", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Me.VapHits.Item(0)
      End Get
      Set(value As clsVWHit)
        Try
          If Me.VapHits.Item(0) Is Nothing Then Throw New ArgumentNullException(NameOf(Me.VapHits) & ".Item(0) Is Nothing")
        Catch ex As Exception
          MessageBox.Show(ex.Message, $"{NameOf(ClsVWLochMessung)} - {NameOf(VapHit)}", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Me.VapHits.Item(0) = value
      End Set
    End Property

    Public Property VapHitFlipped As clsVWHit
      Get

        Try
          If Me.VapHitsFlipped.Item(0) Is Nothing Then Throw New ArgumentNullException(NameOf(Me.VapHitsFlipped) & ".Item(0) Is Nothing")
        Catch ex As Exception
          MessageBox.Show(ex.Message, $"{NameOf(ClsVWLochMessung)} - {NameOf(VapHitFlipped)}", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Me.VapHitsFlipped.Item(0)
      End Get
      Set(value As clsVWHit)
        Try
          If Me.VapHitsFlipped.Item(0) Is Nothing Then Throw New ArgumentNullException(NameOf(Me.VapHitsFlipped) & ".Item(0) Is Nothing")
        Catch ex As Exception
          MessageBox.Show(ex.Message, $"{NameOf(ClsVWLochMessung)} - {NameOf(VapHitFlipped)}", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Me.VapHitsFlipped.Item(0) = value
      End Set
    End Property

    'VAPHITs XYZ - NullEins
    Protected _VAPHitNullEins As clsVWSurfaceHits
    ''' <summary>
    ''' Setters from here on raise PropertyChanged with their own name so WPF bindings refresh.
    ''' These NullEins VAP sets are never filled by the constructor.
    ''' </summary>
    Public Property VAPHitsNullEins As clsVWSurfaceHits
      Get
        Return _VAPHitNullEins
      End Get
      Set(value As clsVWSurfaceHits)
        _VAPHitNullEins = value
        OnPropertyChanged(NameOf(Me.VAPHitsNullEins))
      End Set
    End Property

    'VAPHITs XYZ - NullEins Flipped
    Protected _VAPHitNullEinsFlipped As clsVWSurfaceHits
    Public Property VAPHitsNullEinsFlipped As clsVWSurfaceHits
      Get
        Return _VAPHitNullEinsFlipped
      End Get
      Set(value As clsVWSurfaceHits)
        _VAPHitNullEinsFlipped = value
        OnPropertyChanged(NameOf(Me.VAPHitsNullEinsFlipped))
      End Set
    End Property


    'Maschinell angefahrene Berührpunkte (Hits) auf der Vorhalteverfahrebene
    Protected _VapHits As clsVWHits
    Public Property VapHits As clsVWHits
      Get
        Return _VapHits
      End Get
      Set(value As clsVWHits)
        _VapHits = value
        OnPropertyChanged(NameOf(Me.VapHits))
      End Set
    End Property

    'Maschinell angefahrene Berührpunkte (Hits) auf der Vorhalteverfahrebene flipped
    Protected _VapHitsFlipped As clsVWHits
    Public Property VapHitsFlipped As clsVWHits
      Get
        Return _VapHitsFlipped
      End Get
      Set(value As clsVWHits)
        _VapHitsFlipped = value
        OnPropertyChanged(NameOf(Me.VapHitsFlipped))
      End Set
    End Property


    'Maschinell angefahrene Berührpunkte (Hits) auf der Lagebestimmungsebene
    Protected _LagebestHits As clsVWHits
    Public Property LagebestHits As clsVWHits
      Get
        Return _LagebestHits
      End Get
      Set(value As clsVWHits)
        _LagebestHits = value
        OnPropertyChanged(NameOf(Me.LagebestHits))
      End Set
    End Property

    'Maschinell angefahrene Berührpunkte (Hits) auf der Lagebestimmungsebene flipped
    Protected _LagebestHitsFlipped As clsVWHits
    Public Property LagebestHitsFlipped As clsVWHits
      Get
        Return _LagebestHitsFlipped
      End Get
      Set(value As clsVWHits)
        _LagebestHitsFlipped = value
        OnPropertyChanged(NameOf(Me.LagebestHitsFlipped))
      End Set
    End Property


    'LagebestHits XYZ  - NullEins
    Protected _LagebestHitsNullEins As clsVWSurfaceHits
    Public Property LagebestHitsNullEins As clsVWSurfaceHits
      Get
        Return _LagebestHitsNullEins
      End Get
      Set(value As clsVWSurfaceHits)
        _LagebestHitsNullEins = value
        OnPropertyChanged(NameOf(Me.LagebestHitsNullEins))
      End Set
    End Property

    'LagebestHits XYZ Flipped - NullEins
    Protected _LagebestHitsNullEinsFlipped As clsVWSurfaceHits
    Public Property LagebestHitsNullEinsFlipped As clsVWSurfaceHits
      Get
        Return _LagebestHitsNullEinsFlipped
      End Get
      Set(value As clsVWSurfaceHits)
        _LagebestHitsNullEinsFlipped = value
        OnPropertyChanged(NameOf(Me.LagebestHitsNullEinsFlipped))
      End Set
    End Property

    'Maschinell angefahrene Berührpunkte (Hits) auf der Ist-Ebene 1 (für Flächenbildung)
    Protected _PlaneOnTopHits As clsVWHits
    ''' <summary>
    ''' This setter raises no PropertyChanged, so bound views do not see a replaced PlaneOnTopHits.
    ''' </summary>
    Public Property PlaneOnTopHits As clsVWHits
      Get
        Return _PlaneOnTopHits
      End Get
      Set(value As clsVWHits)
        _PlaneOnTopHits = value
      End Set
    End Property


    'SurfHits XYZ - null eins 
    Protected _SurfHitsNullEins As clsVWSurfaceHits
    Public Property SurfHitsNullEins As clsVWSurfaceHits
      Get
        Return _SurfHitsNullEins
      End Get
      Set(value As clsVWSurfaceHits)
        _SurfHitsNullEins = value
        OnPropertyChanged(NameOf(Me.SurfHitsNullEins))
      End Set
    End Property

    'SurfHits XYZ flipped- null eins 
    Protected _SurfHitsNullEinsFlipped As clsVWSurfaceHits
    Public Property SurfHitsNullEinsFlipped As clsVWSurfaceHits
      Get
        Return _SurfHitsNullEinsFlipped
      End Get
      Set(value As clsVWSurfaceHits)
        _SurfHitsNullEinsFlipped = value
        OnPropertyChanged(NameOf(Me.SurfHitsNullEinsFlipped))
      End Set
    End Property

    'FeatHits XYZ - null eins 
    Protected _FeatHitsNullEins As clsVWSurfaceHits
    Public Property FeatHitsNullEins As clsVWSurfaceHits
      Get
        Return _FeatHitsNullEins
      End Get
      Set(value As clsVWSurfaceHits)
        _FeatHitsNullEins = value
        OnPropertyChanged(NameOf(Me.FeatHitsNullEins))
      End Set
    End Property

    'FeatHits XYZ flipped- null eins 
    Protected _FeatHitsNullEinsFlipped As clsVWSurfaceHits
    Public Property FeatHitsNullEinsFlipped As clsVWSurfaceHits
      Get
        Return _FeatHitsNullEinsFlipped
      End Get
      Set(value As clsVWSurfaceHits)
        _FeatHitsNullEinsFlipped = value
        OnPropertyChanged(NameOf(Me.FeatHitsNullEinsFlipped))
      End Set
    End Property

    'Maschinell angefahrene Berührpunkte (Hits) auf MerkmalsFlanke FEAT_ANGLE_IN_PLUNGE in Ist-Ebene 2
    'alter SurfHitsPerPierce
    Protected _SurfHits As clsVWHits
    Public Property SurfHits As clsVWHits
      Get
        Return _SurfHits
      End Get
      Set(value As clsVWHits)
        _SurfHits = value
        OnPropertyChanged(NameOf(Me.SurfHits))
      End Set
    End Property

    'Maschinell angefahrene Berührpunkte (Hits) auf MerkmalsFlanke FEAT_ANGLE_IN_PLUNGE in Ist-Ebene 2
    'alter SurfHitsPerPierce
    Protected _SurfHitsFlipped As clsVWHits
    Public Property SurfHitsFlipped As clsVWHits
      Get
        Return _SurfHitsFlipped
      End Get
      Set(value As clsVWHits)
        _SurfHitsFlipped = value
        OnPropertyChanged(NameOf(Me.SurfHitsFlipped))
      End Set
    End Property

    'Die Punkt die später alignt werden - grün - erste Hit im Prozess
    Protected _AlignSurfHits As clsVWHits
    Public Property AlignSurfHits As clsVWHits
      Get
        Return _AlignSurfHits
      End Get
      Set(value As clsVWHits)
        _AlignSurfHits = value
        OnPropertyChanged(NameOf(Me.AlignSurfHits))
      End Set
    End Property

    'Die Punkt die später alignt werden - grün - erste Hit im Prozess flipped
    Protected _AlignSurfHitsFlipped As clsVWHits
    Public Property AlignSurfHitsFlipped As clsVWHits
      Get
        Return _AlignSurfHitsFlipped
      End Get
      Set(value As clsVWHits)
        _AlignSurfHitsFlipped = value
        OnPropertyChanged(NameOf(Me.AlignSurfHitsFlipped))
      End Set
    End Property

    'Maschinell angefahrene Berührpunkte (Hits) auf IstEbene1 bei größerer Breite XVektor + 2mm
    Protected _IstEbene1Hits As clsVWSurfaceHits
    Public Property IstEbene1Hits As clsVWSurfaceHits
      Get
        Return _IstEbene1Hits
      End Get
      Set(value As clsVWSurfaceHits)
        _IstEbene1Hits = value
        OnPropertyChanged(NameOf(Me.IstEbene1Hits))
      End Set
    End Property

    'Maschinell angefahrene Berührpunkte (Hits) auf IstEbene1 bei größerer Breite XVektor + 2mm flipped
    Protected _IstEbene1HitsFlipped As clsVWSurfaceHits
    Public Property IstEbene1HitsFlipped As clsVWSurfaceHits
      Get
        Return _IstEbene1HitsFlipped
      End Get
      Set(value As clsVWSurfaceHits)
        _IstEbene1HitsFlipped = value
        OnPropertyChanged(NameOf(Me.IstEbene1HitsFlipped))
      End Set
    End Property


    'Maschinell angefahrene Berührpunkte (Hits) auf Merkmalsebene zur Lagebestimmung
    Protected _FeatureHitsAtMeasureDepth As clsVWHits
    Public Property FeatureHitsAtMeasureDepth As clsVWHits
      Get
        Return _FeatureHitsAtMeasureDepth
      End Get
      Set(value As clsVWHits)
        _FeatureHitsAtMeasureDepth = value
        OnPropertyChanged(NameOf(Me.FeatureHitsAtMeasureDepth))
      End Set
    End Property

    'Maschinell angefahrene Berührpunkte (Hits) auf Merkmalsebene zur Lagebestimmung flipped
    Protected _FeatureHitsAtMeasureDepthFlipped As clsVWHits
    Public Property FeatureHitsAtMeasureDepthFlipped As clsVWHits
      Get
        Return _FeatureHitsAtMeasureDepthFlipped
      End Get
      Set(value As clsVWHits)
        _FeatureHitsAtMeasureDepthFlipped = value
        OnPropertyChanged(NameOf(Me.FeatureHitsAtMeasureDepthFlipped))
      End Set
    End Property

    'Maschinell angefahrene Berührpunkte (Hits) auf Merkmalsflanke für Flächengleichung
    Protected _FeatHits As clsVWHits
    Public Property FeatHits As clsVWHits
      Get
        Return _FeatHits
      End Get
      Set(value As clsVWHits)
        _FeatHits = value
        OnPropertyChanged(NameOf(Me.FeatHits))
      End Set
    End Property

    'Maschinell angefahrene Berührpunkte (Hits) auf Merkmalsflanke für Flächengleichung flipped
    Protected _FeatHitsFlipped As clsVWHits
    Public Property FeatHitsFlipped As clsVWHits
      Get
        Return _FeatHitsFlipped
      End Get
      Set(value As clsVWHits)
        _FeatHitsFlipped = value
        OnPropertyChanged(NameOf(Me.FeatHitsFlipped))
      End Set
    End Property


    'Ermittelte Punkte zur Lagekorrektur (X,Y,Z Vektor) 
    Protected _AlignHits As clsVWHits
    Public Property AlignHits As clsVWHits
      Get
        Return _AlignHits
      End Get
      Set(value As clsVWHits)
        _AlignHits = value
        OnPropertyChanged(NameOf(Me.AlignHits))
      End Set
    End Property

    'Ermittelte Punkte zur Lagekorrektur (X,Y,Z Vektor) flipped
    Protected _AlignHitsFlipped As clsVWHits
    Public Property AlignHitsFlipped As clsVWHits
      Get
        Return _AlignHitsFlipped
      End Get
      Set(value As clsVWHits)
        _AlignHitsFlipped = value
        OnPropertyChanged(NameOf(Me.AlignHitsFlipped))
      End Set
    End Property


    'Ermittelte Punkte zur Lagekorrektur (Y und Z) 
    Protected _AlignHitsNullEins As clsVWSurfaceHits
    Public Property AlignHitsNullEins As clsVWSurfaceHits
      Get
        Return _AlignHitsNullEins
      End Get
      Set(value As clsVWSurfaceHits)
        _AlignHitsNullEins = value
        OnPropertyChanged(NameOf(Me.AlignHitsNullEins))
      End Set
    End Property

    'Ermittelte Punkte zur Lagekorrektur (Y und Z) flipped
    Protected _AlignHitsNullEinsFlipped As clsVWSurfaceHits
    Public Property AlignHitsNullEinsFlipped As clsVWSurfaceHits
      Get
        Return _AlignHitsNullEinsFlipped
      End Get
      Set(value As clsVWSurfaceHits)
        _AlignHitsNullEinsFlipped = value
        OnPropertyChanged(NameOf(Me.AlignHitsNullEinsFlipped))
      End Set
    End Property

    ''' <summary>
    ''' Returns a hit only when the chosen list holds exactly one entry, otherwise Nothing. Before
    ''' returning, it writes the strategy's flip-dependent approach move into that shared hit
    ''' object, so MP must be set when a hit exists.
    ''' </summary>
    Public ReadOnly Property GetVAPFlipDependent As clsVWHit
      Get
        Dim result As clsVWHit = Nothing

        If CSVFeature.IsMarkedForFlipVector Then

          If Me.VapHitsFlipped IsNot Nothing AndAlso Me.VapHitsFlipped.Count = 1 Then result = Me.VapHitsFlipped(0)

        Else

          If Me.VapHits IsNot Nothing AndAlso Me.VapHits.Count = 1 Then result = Me.VapHits(0)

        End If

        If result Is Nothing Then Return Nothing
        result.MoveToApproachHit = Me.MP.Moves.MoveToApproachVapFlipDependent

        Return result
      End Get
    End Property
    ''' <summary>
    ''' The FlipDependent getters here and below all follow the same rule: IsMarkedForFlipVector
    ''' selects the Flipped set, else the normal one. The choice is made on each read, so changing
    ''' the flag takes effect without rebuilding.
    ''' </summary>
    Public ReadOnly Property GetLageBestHitsFlipDependent As clsVWHits
      Get
        Dim result As clsVWHits = Nothing

        If CSVFeature.IsMarkedForFlipVector Then

          result = Me.LagebestHitsFlipped
        Else
          result = Me.LagebestHits
        End If

        Return result
      End Get
    End Property
    Public ReadOnly Property GetAlignHitsFlipDependent As clsVWHits
      Get
        Dim result As clsVWHits = Nothing

        If CSVFeature.IsMarkedForFlipVector Then
          result = Me.AlignHitsFlipped
        Else
          result = Me.AlignHits
        End If

        Return result
      End Get
    End Property

    ''' <summary>
    ''' Returns Nothing while TELRILINEdgePoints is unset; otherwise it picks the flipped or normal
    ''' edge points from it.
    ''' </summary>
    Public ReadOnly Property GetVWEdgePointsFlipDependent As clsVWEdgePoints
      Get
        Dim result As clsVWEdgePoints = Nothing

        If TELRILINEdgePoints Is Nothing Then
          result = Nothing
        ElseIf CSVFeature.IsMarkedForFlipVector Then
          result = Me.TELRILINEdgePoints.TELRILINEdgePointsFlipped
        Else
          result = Me.TELRILINEdgePoints.TELRILINEdgePoints
        End If

        Return result

      End Get
    End Property
    ''' <summary>
    ''' TELRILINEdgePoints must be set before this is read.
    ''' </summary>
    Public ReadOnly Property GetVWEdgePointsAlignFlipDependent As clsVWEdgePoints
      Get
        Dim result As clsVWEdgePoints = Nothing


        If CSVFeature.IsMarkedForFlipVector Then
          result = Me.TELRILINEdgePoints.TELRILINEdgePointsAlignFlipped
        Else
          result = Me.TELRILINEdgePoints.TELRILINEdgePointsAlign
        End If

        Return result

      End Get
    End Property

    ''' <summary>
    ''' SurfHitsFlipped is never created by the constructor, so the flipped branch yields Nothing
    ''' until it is assigned.
    ''' </summary>
    Public ReadOnly Property GetSurfHitsFlipDependent As clsVWHits
      Get
        Dim result As clsVWHits = Nothing

        If CSVFeature.IsMarkedForFlipVector Then
          result = Me.SurfHitsFlipped
        Else
          result = Me.SurfHits
        End If

        Return result
      End Get
    End Property
    ''' <summary>
    ''' Gives the distance from the CAD centre to the chosen prehit plane's point. Unflipped,
    ''' SurfPlane's point is the centre itself, so the result is the offset moved by
    ''' OffsetVerschiebung. Flipped, it also includes the dThick shift of SurfPlaneFlipped.
    ''' </summary>
    Public ReadOnly Property GetPrehitDistanceFlipDependent As Double
      Get

        Dim Distance As Double
        If CSVFeature.IsMarkedForFlipVector Then
          Distance = (SurfPlaneInPrehitDistanceFlipped.Point - CSVFeature.MathAttibutesMTA.FeatureCenterCAD).Lenght
        Else
          Distance = (SurfPlaneInPrehitDistance.Point - CSVFeature.MathAttibutesMTA.FeatureCenterCAD).Lenght
        End If
        Return Distance
      End Get

    End Property
    Public ReadOnly Property GetFeatfHitsFlipDependent As clsVWHits
      Get
        Dim result As clsVWHits = Nothing

        If CSVFeature.IsMarkedForFlipVector Then
          result = Me.FeatHitsFlipped
        Else
          result = Me.FeatHits
        End If

        Return result
      End Get
    End Property
    Public ReadOnly Property GetFeatureHitsAtMeasureDepthFlipDependent As clsVWHits
      Get
        Dim result As clsVWHits = Nothing

        If CSVFeature.IsMarkedForFlipVector Then
          result = Me.FeatureHitsAtMeasureDepthFlipped
        Else
          result = Me.FeatureHitsAtMeasureDepth
        End If

        Return result
      End Get
    End Property

    Protected _MoveBetweenSurfaceAndFeatureHit As New WAI.Point
    Public Property MoveBetweenSurfaceAndFeatureHit As WAI.Point
      Get
        Return _MoveBetweenSurfaceAndFeatureHit
      End Get
      Set(value As WAI.Point)
        _MoveBetweenSurfaceAndFeatureHit = value
      End Set
    End Property

    Protected _MoveToApproachVAP As WAI.Point
    Public Property MoveToApproachVAP As WAI.Point
      Get
        Return _MoveToApproachVAP
      End Get
      Set(value As WAI.Point)
        _MoveToApproachVAP = value
      End Set
    End Property

    ''' <summary>
    ''' The approach point is where a line through the first VAP hit, along FeatureVektorCAD, meets
    ''' the prehit plane of the same direction. The chosen list needs at least one hit, because
    ''' Item(0) is read unconditionally.
    ''' </summary>
    Public ReadOnly Property GetMoveToApproachVapFlipDependent As WAI.Point
      Get
        Dim result As WAI.Point

        Dim _VAP_Flip_Dependent As New clsVWHit
        If CSVFeature.IsMarkedForFlipVector Then
          _VAP_Flip_Dependent = VapHitsFlipped.Item(0)
          Dim VAPLineFlipped As New WAI.Line(_VAP_Flip_Dependent.Point, CSVFeature.MathAttibutesMTA.FeatureVektorCAD)
          ' The line uses the unflipped FeatureVektorCAD in both branches; only the target plane
          ' differs.
          result = VAPLineFlipped.Intersect(Me.SurfPlaneInPrehitDistanceFlipped)
        Else
          _VAP_Flip_Dependent = VapHits.Item(0)
          Dim VAPLine As New WAI.Line(_VAP_Flip_Dependent.Point, CSVFeature.MathAttibutesMTA.FeatureVektorCAD)
          result = VAPLine.Intersect(Me.SurfPlaneInPrehitDistance)
        End If

        Return result
      End Get
    End Property


    ''' <summary>
    ''' Returns a new list holding the same IDs, so callers can add or remove entries without
    ''' altering ProjectedPointsOnPlaneID.
    ''' </summary>
    Public Function GetProjectedFeatureHits() As List(Of String)
      Dim result As New List(Of String)

      For Each ID As String In Me.ProjectedPointsOnPlaneID
        result.Add(ID)
      Next

      Return result
    End Function

    Protected _ProjectedPointsOnPlaneID As New List(Of String)
    Public Property ProjectedPointsOnPlaneID As List(Of String) 'Project points on featureplan
      Get
        Return _ProjectedPointsOnPlaneID
      End Get
      Set(value As List(Of String))
        _ProjectedPointsOnPlaneID = value
      End Set
    End Property

    ''' <summary>
    ''' SurfHits is treated as a List(Of clsVWHit). For feature types outside the Case list, its
    ''' points are returned in stored order whatever the flip flag.
    ''' </summary>
    Public Function GetPointsForHitsOnSurfaceFlipDependent() As List(Of WAI.Point)
      Dim Result As New List(Of WAI.Point)
      Dim _ListVWHits As List(Of clsVWHit) = Me.SurfHits
      Select Case CSVFeature.EnumVWMP
        ' For these types the flipped case uses IstEbene1HitsFlipped, not a SurfHits set. The
        ' unflipped case walks SurfHits backwards. Example: stored A, B, C yields points of C, B,
        ' A.
        Case ENUM_VWMP.CA, ENUM_VWMP.CB, ENUM_VWMP.DG, ENUM_VWMP.DH, ENUM_VWMP.EG, ENUM_VWMP.EH
          If CSVFeature.IsMarkedForFlipVector Then
            _ListVWHits = Me.IstEbene1HitsFlipped
          Else
            ' Reverse runs on a copy, so the stored SurfHits order used elsewhere stays unchanged.
            _ListVWHits = New List(Of clsVWHit)(_ListVWHits)
            _ListVWHits.Reverse()
          End If
      End Select
      For Each _VWHit As clsVWHit In _ListVWHits
        Result.Add(_VWHit.VP.Point)
      Next
      Return Result
    End Function
    ''' <summary>
    ''' Supports a wider set of feature types than GetPointsForHitsOnSurfaceFlipDependent: it also
    ''' covers GA, GB, HA, HB and IG.
    ''' </summary>
    Public Function GetIstebene1HitsFlipDependent() As clsVWSurfaceHits
      Dim result As clsVWSurfaceHits
      Const _FunctionName As String = "GetIstebene1HitsFlipDependent"
      Dim _MeTag = String.Format(CurrentCulture, "{0} - {1}", NameOf(clsVWHits), _FunctionName)
      ' Preset before the Try, so an unsupported type still returns the unreversed IstEbene1Hits
      ' after the message.
      result = Me.IstEbene1Hits
      Try
        Select Case CSVFeature.EnumVWMP
          Case ENUM_VWMP.CA, ENUM_VWMP.CB, ENUM_VWMP.DG, ENUM_VWMP.DH, ENUM_VWMP.EG, ENUM_VWMP.EH, ENUM_VWMP.GA, ENUM_VWMP.GB,
               ENUM_VWMP.HA, ENUM_VWMP.HB, ENUM_VWMP.IG
            If CSVFeature.IsMarkedForFlipVector Then
              result = Me.IstEbene1HitsFlipped
            Else
              ' A reversed copy, so the stored IstEbene1Hits keep their order.
              result = New clsVWSurfaceHits(Me.IstEbene1Hits)
              result.Reverse()
            End If
          ' Other feature types are reported and fall back to the preset value instead of failing
          ' the caller.
          Case Else
            Throw New Exception("Not yet supported - " & CSVFeature.EnumVWMP.ToString)
        End Select

      Catch ex As Exception
        MessageBox.Show(ex.Message, _MeTag, MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try
      Return result
    End Function
    ''' <summary>
    ''' Copies the VP points of PlaneOnTopHits in stored order, with no flip handling. An empty set
    ''' gives an empty list.
    ''' </summary>
    Public Function GetPointsForPlaneOnTop() As List(Of WAI.Point)
      Dim Result As New List(Of WAI.Point)
      For Each _VWHit As clsVWHit In PlaneOnTopHits
        Result.Add(_VWHit.VP.Point)
      Next
      Return Result
    End Function

    ''' <summary>
    ''' Collects the VP of every unflipped FeatHits entry in order into a new clsVectorPoints.
    ''' </summary>
    Public Function GetHitsOnFeature() As clsVectorPoints
      Dim Result As New clsVectorPoints
      For Each _VWHit As clsVWHit In FeatHits
        Result.Add(_VWHit.VP)
      Next
      Return Result
    End Function
    ''' <summary>
    ''' Returns the theoretical probe radius, half of PROBEDATA("TDIAM"). Example: a 3 mm tip gives
    ''' 1.5. A laser probe gives 0 so the prehit offsets use Prehit alone. A Nothing command also
    ''' gives 0, without a message.
    ''' </summary>
    Public Function GetCurrentTheoProbeRad(Cmd As PCDLRN.Command) As Double
      Dim result As Double = 0.0
      Const _FunctionName As String = "GetCurrentTheoProbeRad"
      Dim _MeTag As String = String.Format(CurrentCulture, "{0} - {1}", NameOf(ClsVWLochMessung), _FunctionName)

      Try

        ' Exit Function leaves before the Return, but the function value is still the default 0,
        ' matching result.
        If VerifyIf.IsLaserProbeActive(Cmd) Then
          result = 0
          Exit Function
        End If

        If Cmd IsNot Nothing Then

          result = Cmd.SolveExpression("PROBEDATA(""TDIAM"")").DoubleValue / 2
          ' A zero diameter is reported in a message box, and 0 is still returned to the
          ' constructor.
          If result = 0.0 Then Throw New Exception("GetCurrentTheoProbeRad = 0")

        End If


      Catch ex As Exception
        MessageBox.Show(ex.Message, _MeTag, MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try
      Return result
    End Function
    ''' <summary>
    ''' Reads the part program's Prehit setting through the command. A Nothing command or an
    ''' evaluation error leaves the value at 0, the latter after a message.
    ''' </summary>
    Public Function GetCurrentPrehit(Cmd As PCDLRN.Command) As Double
      Const _FunctionName As String = "GetCurrentPrehit"
      Dim _MeTag As String = String.Format(CurrentCulture, "{0} - {1}", NameOf(ClsVWLochMessung), _FunctionName)
      GetCurrentPrehit = 0.0
      Try

        If Cmd IsNot Nothing Then
          ' The value goes straight into the function name, so the function returns it without a
          ' Return statement.
          GetCurrentPrehit = Cmd.SolveExpression("GetSetting(""Prehit"")").DoubleValue
        End If


      Catch ex As Exception
        MessageBox.Show(ex.Message, _MeTag, MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try
    End Function

    ''' <summary>
    ''' Moves the part program's insertion point to just after Cmd, then lets the hit set write its
    ''' commands there. It returns whatever command VWHits reports, or Nothing when Cmd is Nothing
    ''' or writing fails.
    ''' </summary>
    Public Function SchreibeAlleHits(ByVal Cmd As PCDLRN.Command, VWHits As clsVWHits) As PCDLRN.Command

      Const _FunctionName As String = "SchreibeAlleHits"
      Dim _MeTag As String = String.Format(CurrentCulture, "{0} - {1}", NameOf(ClsVWLochMessung), _FunctionName)
      SchreibeAlleHits = Nothing
      Try

        If Cmd Is Nothing Then Return Nothing
        Dim AKt_Uid As New ClsUID(Cmd)
        ' Must run before writing; otherwise the new commands would land at whatever insertion
        ' point was last set.
        Cmd.Parent.InsertionPointAfter(Cmd)
        SchreibeAlleHits = VWHits.SchreibeAlleHits(Cmd)

      Catch ex As Exception
        MessageBox.Show(ex.Message, _MeTag, MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try
    End Function

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Raised only by setters that call it; plain auto-properties and SurfPlane change silently.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(propertyName As String)
      RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

  End Class
End Namespace
