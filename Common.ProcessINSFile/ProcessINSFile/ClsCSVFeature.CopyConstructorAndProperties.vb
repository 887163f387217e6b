' Holds the copy constructor, the constructor from a command wrapper and the accessors of a
' feature read from a CSV row. Most properties are plain pass-throughs to backing fields. The
' geometry properties build fresh points, lines and normalized vectors from the stored components
' on every read, and the "FlipDependent" variants negate or move them when IsMarkedForFlipVector
' is set. IPDDefaults, IppDmsPlan and CSVSettings read through Parent, so a feature answers from
' the collection it is attached to. Schreibe is created on first read and bound to this feature.
Option Strict Off
Option Explicit On

Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports IppDMSServiceLibraryNS.IppDMSwh
Imports Common.Math
Imports Common.Math.SOLLETIX.Structures
Imports Common.PCDWrapper
Imports PCDLRN
Imports Common.CommonEnumerations
Imports Common.Resources
Imports Common.BasisKlassen.ExtensionMethods

Namespace ProcessINSFile

    Partial Public Class ClsCSVFeature
        Implements System.ICloneable
        Implements ICSVFeature
        Implements INotifyPropertyChanged


#Region "Private Variables"
#Region "Writeit-Parameter"
#End Region
        ''' <summary>
        ''' Each instance starts with its own CSV_OPR and CSV_SET, so ParentDistOrSymOPR and
        ''' ParentCSV_SET return an object, not Nothing, until a setter assigns otherwise.
        ''' </summary>
        Private _ParentDistOrSymOPR As New CSV_OPR
        Private _IsInReplaceByFeatureMode As Boolean = False
        Private _ParentCSV_SET As New CSV_SET
        ''' <summary>
        ''' Callers can Add to these lists without first checking them for Nothing.
        ''' </summary>
        Private _CSVInputLines As New List(Of String)
        Private _PartProgramList As New List(Of String)
        ''' <summary>
        ''' RoleName starts as an empty string rather than Nothing, so string methods on it work
        ''' before any assignment.
        ''' </summary>
        Private _RoleName As String = String.Empty

#End Region

        ''' <summary>
        ''' Copy constructor. Only TorlaRiaIDAttributes is explicitly cloned. Parent, ParentCSV_SET
        ''' and Cmds end up shared with the source, because their setters just store the reference.
        ''' Fields with no assignment here keep their initial values: CSVInputLines and
        ''' PartProgramList start as new empty lists, and Schreibe, Hitpattern, AlignmentMatrix and
        ''' MathAttibutesMTA stay Nothing.
        ''' </summary>
        Public Sub New(ByVal CSVFeature As ClsCSVFeature)
            ' The default block of the other constructors first: the setters below write into
            ' FeatureData, and mirroring into UnflippedSurfaceVector.
            Me.New()
            ' Any exception, including the NullReferenceException when CSVFeature is Nothing, is
            ' caught and shown as a warning. The constructor then returns normally, with the
            ' values copied before the failure and the rest left at their defaults.
            Try
                ' The attributes are cloned only when the source has them; otherwise the field
                ' keeps what the parameterless constructor left.
                If CSVFeature.TorlaRiaIDAttributes IsNot Nothing Then
                    Me.TorlaRiaIDAttributes = CSVFeature.TorlaRiaIDAttributes.Clone
                End If

                With CSVFeature

                    ' Values go through the public setters, not the backing fields, so whatever
                    ' logic those setters hold also runs here, in this order.
                    ArmAssignment = .ArmAssignment

                    AutoMoveDistance = .AutoMoveDistance

                    AutoMoveType = .AutoMoveType

                    Attr1 = .Attr1

                    CSVFeatureName = .CSVFeatureName

                    CSVFeatureType = .CSVFeatureType
                    ' The CSVFileName and CSVFullFileName setters only store the string, so both
                    ' names are copied as they are, without being derived from each other.
                    CSVFileName = .CSVFileName
                    CSVFullFileName = .CSVFullFileName
                    ' Only the single input line is copied; CSVInputLines is not assigned here.
                    CSVInputLine = .CSVInputLine
                    DirectionOfCheck = .DirectionOfCheck

                    FlangeHeight = .FlangeHeight
                    FlangeRadius = .FlangeRadius

                    ' The I/J/K groups and the Unflipped groups copied at the block further down
                    ' are separate values. The copy therefore keeps any difference the source had
                    ' between them instead of recomputing one from the other.
                    I = .I
                    I1 = .I1

                    I2 = .I2
                    IndexInCSVFile = .IndexInCSVFile

                    IsMarkedForFlipVector = .IsMarkedForFlipVector
                    IsMarkedForMirrorButExistsAlreadyInCSVList = .IsMarkedForMirrorButExistsAlreadyInCSVList
                    IsMarkedForWriteIt = .IsMarkedForWriteIt

                    IsMeasuredAsFeatureInsideAContourPoint = .IsMeasuredAsFeatureInsideAContourPoint
                    IsMirroredAlready = .IsMirroredAlready
                    IsPresentInCSVMoreThanOnce = .IsPresentInCSVMoreThanOnce
                    IsSetMember = .IsSetMember
                    IsWrittenAs = .IsWrittenAs

                    IsSymmetriepunktFeature = .IsSymmetriepunktFeature
                    IsVectorPointAlreadyPresentInPP = .IsVectorPointAlreadyPresentInPP
                    IsWrittenAlready = .IsWrittenAlready

                    J = .J
                    J1 = .J1
                    J2 = .J2
                    K = .K
                    K1 = .K1
                    K2 = .K2
                    Layer = .Layer
                    LineNumberInCSVFile = .LineNumberInCSVFile
                    LineNumberInPP = .LineNumberInPP

                    MeasuringTask = .MeasuringTask
                    Me.MissingReferenceFeatures = .MissingReferenceFeatures

                    MST = New oCSV_MST
                    MST = .MST
                    MSTName = .MSTName
                    NewCSVFeatureName = .NewCSVFeatureName

                    Me.Normteil = Me.Normteil
                    Me.Normteil = .Normteil
                    Orient = .Orient

                    ' Parent is stored by reference, so IPDDefaults, IppDmsPlan and CSVSettings on
                    ' the copy answer from the same collection as the source.
                    Parent = .Parent
                    PCDFeatureFeatureType = .PCDFeatureFeatureType
                    PCDFeatureBitmapSourceUri = .PCDFeatureBitmapSourceUri
                    PCDFeatureTypePicture = .PCDFeatureTypePicture
                    Rad = .Rad
                    TG = .TG
                    Thick = .Thick

                    OutputFlags = .OutputFlags
                    TG = .TG

                    TOL = .TOL
                    TOLName = .TOLName
                    TXT = .TXT
                    TXTName = .TXTName

                    ' GetVectorFlipDependent and UnflippedVector read these Unflipped components.
                    ' Together with IsMarkedForFlipVector, they make the copy's flip-dependent
                    ' vectors equal the source's.
                    IUnflipped = .IUnflipped
                    JUnflipped = .JUnflipped
                    KUnflipped = .KUnflipped
                    I1Unflipped = .I1Unflipped
                    J1Unflipped = .J1Unflipped
                    K1Unflipped = .K1Unflipped
                    I2Unflipped = .I2Unflipped
                    J2Unflipped = .J2Unflipped
                    K2Unflipped = .K2Unflipped

                    Var1 = .Var1
                    Var2 = .Var2
                    X = .X
                    Y = .Y
                    Z = .Z

                    EnumVWMP = .EnumVWMP
                    PCDFeatureFeatureType = .PCDFeatureFeatureType
                    PCDFeatureTypePicture = .PCDFeatureTypePicture
                    PCDFeatureBitmapSourceUri = .PCDFeatureBitmapSourceUri

                    ImportDictionary = .ImportDictionary
                    IsMarkedForFlipVector = .IsMarkedForFlipVector

                    ' This replaces the fresh CSV_SET from the field initializer with the source's
                    ' object.
                    ParentCSV_SET = .ParentCSV_SET

                    Cmds = .Cmds
                End With

            Catch ex As Exception
                ' The caption names the constructor, and the user only gets a warning; the caller
                ' receives the partly copied object.
                System.Windows.MessageBox.Show(ex.Message, "Sub New()", Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning)
            End Try
        End Sub
        ''' <summary>
        ''' Unlike the copy constructor, this one does not chain to Me.New(), so only the field
        ''' initializers and the two assignments below set up the object.
        ''' </summary>
        Public Sub New(ByVal wCmd As ClsCommandWrapper)
            ' The caption joins the class-name constant with this signature, so a warning shows
            ' which constructor failed.
            Dim ConstSub As String = String.Format("{0} - {1}", ConstClassName, "Sub New(wCmd As ClsCommandWrapper)")
            Try
                ' If wCmd is Nothing this line throws, the message box appears, and MST stays
                ' unset because the next line is skipped.
                Me.ID = wCmd.ID
                Me.MST = New oCSV_MST

            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, ConstSub, Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning)
            End Try
        End Sub

        Public Property ReferencedFeaturesInPPOrder As List(Of ClsCSVFeature)
            Get
                Return _ReferencedFeaturesInPPOrder
            End Get
            Set(value As List(Of ClsCSVFeature))
                _ReferencedFeaturesInPPOrder = value
            End Set
        End Property

        ''' <summary>
        ''' The first read creates a ClsSchreibeNachPCD bound to this feature. Assigning Nothing
        ''' makes the next read create a new one. Only the setter raises PropertyChanged, not the
        ''' lazy creation.
        ''' </summary>
        Public Property Schreibe As ClsSchreibeNachPCD
            Get
                If _Schreibe Is Nothing Then
                    _Schreibe = New ClsSchreibeNachPCD(Me)
                End If
                Return _Schreibe
            End Get
            Set(value As ClsSchreibeNachPCD)
                _Schreibe = value
                OnPropertyChanged("Schreibe")
            End Set
        End Property

        Public Property IndexInMarkedItems As Integer Implements ICSVFeature.IndexInMarkedItems
            Get
                Return _IndexInMarkedItems
            End Get
            Set(value As Integer)
                _IndexInMarkedItems = value
            End Set
        End Property

        Public Property RecentAddedCommandsList As ObservableCollection(Of ClsCommandWrapper) Implements ICSVFeature.RecentAddedCommandsList
            Get
                Return _RecentAddedCommandsList
            End Get
            Set(value As ObservableCollection(Of ClsCommandWrapper))
                _RecentAddedCommandsList = value
            End Set
        End Property

        ''' <summary>
        ''' XmlSerializer skips this property. Reading it with Parent set to Nothing throws a
        ''' NullReferenceException.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore>
        Public ReadOnly Property IPDDefaults As Common.ProcessIPDFile.ProcessIPDFile.IPDDefaults
            Get
                Return Parent.IPDDefaults
            End Get
        End Property

        ''' <summary>
        ''' A plain reference holder. The copy constructor hands the same Commands object to the
        ''' copy.
        ''' </summary>
        Public Property Cmds As PCDLRN.Commands
            Get
                Return _Cmds
            End Get
            Set(value As PCDLRN.Commands)
                _Cmds = value
            End Set
        End Property

        Public Property WrappedPOPunkt As ClsCommandWrapper Implements ICSVFeature.WrappedPOPunkt
            Get
                Return _WrappedPOPunkt
            End Get
            Set(value As ClsCommandWrapper)
                _WrappedPOPunkt = value
            End Set
        End Property

        Public Property Iterat321Alignment As o321Alignment
            Get
                Return _Iterat321Alignment
            End Get
            Set(value As o321Alignment)
                _Iterat321Alignment = value
            End Set
        End Property

        Public Property WrappedCmd As ClsCommandWrapper
            Get
                Return _WrappedCmd
            End Get
            Set(value As ClsCommandWrapper)
                _WrappedCmd = value
            End Set
        End Property

        Public Property IppDmsFeature As IppDMSServiceLibraryNS.IppDMSwh.IppDmsFeature
            Get
                Return _IppDmsFeature
            End Get
            Set(value As IppDMSServiceLibraryNS.IppDMSwh.IppDmsFeature)
                _IppDmsFeature = value
            End Set
        End Property

        ''' <summary>
        ''' Like IPDDefaults, it has no value of its own and needs Parent to be set.
        ''' </summary>
        Public ReadOnly Property IppDmsPlan As IPlan
            Get
                Return Parent.IppDmsPlan
            End Get
        End Property

        Public Property AlignmentMatrix As clsAlignmentMatrix
            Get
                Return _AlignmentMatrix
            End Get
            Set(value As clsAlignmentMatrix)
                _AlignmentMatrix = value
            End Set
        End Property

        ''' <summary>
        ''' Raises PropertyChanged so bound views refresh when a new hit pattern is assigned.
        ''' </summary>
        Public Property Hitpattern As VWLochmessung.clsHitPattern
            Get
                Return _Hitpattern
            End Get
            Set(value As VWLochmessung.clsHitPattern)
                _Hitpattern = value
                OnPropertyChanged("Hitpattern")
            End Set
        End Property

        ''' <summary>
        ''' Walks Hitpattern.VWLochMessung.MP.Moves on each read, so every object in that chain must
        ''' be set. Hitpattern is Nothing after the copy constructor until someone assigns it.
        ''' </summary>
        Public ReadOnly Property FeatureMoves As VWLochmessung.ClsFeatureMoves
            Get
                Return Hitpattern.VWLochMessung.MP.Moves
            End Get
        End Property

        Public Property GemesseneElementeDictionary As Dictionary(Of String, ClsUID)
            Get
                Return _GemesseneElementeDictionary
            End Get
            Set(value As Dictionary(Of String, ClsUID))
                _GemesseneElementeDictionary = value
            End Set
        End Property

        ''' <summary>
        ''' dY of zero counts as left: with dY = 0 this returns True and IsRightSideFeature returns
        ''' False. The two properties are exact complements, so each feature is on exactly one side.
        ''' </summary>
        Public ReadOnly Property IsLeftSideFeature As Boolean Implements ICSVFeature.IsLeftSideFeature
            Get
                If dY <= 0 Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' Uses the strict comparison, so dY = 0.001 is right and dY = 0 is not.
        ''' </summary>
        Public ReadOnly Property IsRightSideFeature As Boolean Implements ICSVFeature.IsRightSideFeature
            Get
                If dY > 0 Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        Public Property Operation As ENUM_OPERATION Implements ICSVFeature.Operation
            Get
                Return _Operation
            End Get
            Set(value As ENUM_OPERATION)
                _Operation = value
            End Set
        End Property

        Public Property IsNebenRPSInWKSAlignmentLoop As Boolean Implements ICSVFeature.IsNebenRPSInWKSAlignmentLoop
            Get
                Return _IsNebenRPSInWKSAlignmentLoop
            End Get
            Set(value As Boolean)
                _IsNebenRPSInWKSAlignmentLoop = value
            End Set
        End Property

        Public Property IsEinstellpunkt As Boolean Implements ICSVFeature.IsEinstellpunkt
            Get
                Return _IsEinstellpunkt
            End Get
            Set(value As Boolean)
                _IsEinstellpunkt = value
            End Set
        End Property

        ''' <summary>
        ''' A new Point is built from dX, dY, dZ on every read, so changing the returned object does
        ''' not change the feature.
        ''' </summary>
        Public ReadOnly Property Point As SOLLETIX.Point
            Get
                Return New SOLLETIX.Point(dX, dY, dZ)
            End Get
        End Property

        ''' <summary>
        ''' Combines Point with the normalized Vector, so the line's direction ignores the flip flag
        ''' and the Unflipped components.
        ''' </summary>
        Public ReadOnly Property LineInLochSollRichtung As SOLLETIX.Line
            Get
                Return New SOLLETIX.Line(Point, Vector)
            End Get
        End Property

        ''' <summary>
        ''' Normalized on each read: components (0, 0, 2) give (0, 0, 1).
        ''' </summary>
        Public ReadOnly Property Vector As SOLLETIX.Vektor3
            Get
                Return New SOLLETIX.Vektor3(dI, dJ, dK).Normalize()
            End Get
        End Property

        Public Property MathAttibutesMTA As clsMathAttributes
            Get
                Return _MathAttibutesMTA
            End Get
            Set(value As clsMathAttributes)
                _MathAttibutesMTA = value
            End Set
        End Property

        ''' <summary>
        ''' Starts from UnflippedVector, not Vector. With unflipped components (0, 0, 1) and the
        ''' flag set, the result is (0, 0, -1); without the flag it is (0, 0, 1).
        ''' </summary>
        Public ReadOnly Property GetVectorFlipDependent As SOLLETIX.Vektor3
            Get
                Dim vec As SOLLETIX.Vektor3 = UnflippedVector
                If IsMarkedForFlipVector Then
                    vec = -vec
                End If
                Return vec
            End Get
        End Property

        ''' <summary>
        ''' Negates PlaneVector under the same flag, so flipped and unflipped results always point
        ''' in opposite directions.
        ''' </summary>
        Public ReadOnly Property GetPlaneVectorFlipDependent As SOLLETIX.Vektor3
            Get
                Dim vec As SOLLETIX.Vektor3 = PlaneVector
                If IsMarkedForFlipVector Then
                    vec = -vec
                End If
                Return vec
            End Get
        End Property

        ''' <summary>
        ''' Reads MathAttibutesMTA directly, so it throws while that property is Nothing, as it is
        ''' after the copy constructor.
        ''' </summary>
        Public ReadOnly Property GetFeatureVectorFlipDependent As SOLLETIX.Vektor3
            Get
                Dim vec As SOLLETIX.Vektor3 = MathAttibutesMTA.FeatureVektorCAD
                If IsMarkedForFlipVector Then
                    vec = -vec
                End If
                Return vec
            End Get
        End Property

        ''' <summary>
        ''' When flipped, the CAD center moves along the CAD feature line to the plane with normal
        ''' PlaneVector, shifted by dThick against PlaneVector. Example: center (0,0,0), feature
        ''' vector (0,0,1), PlaneVector (0,0,1), dThick 2 gives the plane z = -2 and the point
        ''' (0,0,-2). Unflipped, the CAD center is returned unchanged.
        ''' </summary>
        Public ReadOnly Property GetFeatureCenterFlipDependent As SOLLETIX.Point
            Get
                Dim centerPoint As SOLLETIX.Point = MathAttibutesMTA.FeatureCenterCAD
                If IsMarkedForFlipVector Then
                    Dim featureLine As New SOLLETIX.Line(MathAttibutesMTA.FeatureCenterCAD, MathAttibutesMTA.FeatureVektorCAD)
                    Dim offsetPlane As New SOLLETIX.Plane(MathAttibutesMTA.FeatureCenterCAD - PlaneVector * dThick, PlaneVector)
                    centerPoint = Point3.IntersectLinePlane(featureLine, offsetPlane)
                End If
                Return centerPoint
            End Get
        End Property

        ''' <summary>
        ''' Always the unflipped direction, unlike GetVectorFlipDependent, which honours
        ''' IsMarkedForFlipVector.
        ''' </summary>
        Public ReadOnly Property FeatureVector As SOLLETIX.Vektor3
            Get
                Return UnflippedVector
            End Get
        End Property

        ''' <summary>
        ''' Starts from the normalized dI2/dJ2/dK2 direction and passes it to ProjectedToVector on
        ''' Vector, so the result also changes when dI/dJ/dK change.
        ''' </summary>
        Public ReadOnly Property PlaneVector As SOLLETIX.Vektor3
            Get
                Dim vec As SOLLETIX.Vektor3 = New SOLLETIX.Vektor3(dI2, dJ2, dK2).Normalize()
                vec = Vector.ProjectedToVector(vec)
                Return vec
            End Get
        End Property

        ''' <summary>
        ''' Uses only the dI1/dJ1/dK1 group and does not depend on Vector or the flip flag.
        ''' </summary>
        Public ReadOnly Property OrientVector As SOLLETIX.Vektor3
            Get
                Return New SOLLETIX.Vektor3(dI1, dJ1, dK1).Normalize()
            End Get
        End Property

        ''' <summary>
        ''' The base for GetVectorFlipDependent and FeatureVector. It is kept separate from Vector,
        ''' so the two can differ when the stored components differ.
        ''' </summary>
        Public ReadOnly Property UnflippedVector As SOLLETIX.Vektor3
            Get
                Return New SOLLETIX.Vektor3(dIUnflipped, dJUnflipped, dKUnflipped).Normalize()
            End Get
        End Property

        Public Property AvailableESFOptical As AvailableESF
            Get
                Return _AvailableESFOptical
            End Get
            Set(value As AvailableESF)
                _AvailableESFOptical = value
            End Set
        End Property

        Public Property Parent As ClsCSVFeatures
            Get
                Return _Parent
            End Get
            Set(value As ClsCSVFeatures)
                _Parent = value
            End Set
        End Property

        ''' <summary>
        ''' The getter prefers the Parent's settings. The own field is returned only when there is
        ''' no Parent or the Parent has none, so a value set here does not show while the Parent has
        ''' settings.
        ''' </summary>
        Public Property CSVSettings As oCSVSettings
            Get
                If Parent IsNot Nothing AndAlso Parent.CSVSettings IsNot Nothing Then
                    Return Parent.CSVSettings
                Else
                    Return _CSVSettings
                End If
            End Get
            Set(value As oCSVSettings)
                ' Assigning Nothing pauses in an attached debugger, but the Nothing is still
                ' stored.
                If value Is Nothing Then
                    If Debugger.IsAttached Then Debugger.Break()
                End If
                _CSVSettings = value
            End Set
        End Property

        Public Property ParentDistOrSymOPR As CSV_OPR
            Get
                Return _ParentDistOrSymOPR
            End Get
            Set(value As CSV_OPR)
                _ParentDistOrSymOPR = value
            End Set
        End Property

        Public Property SectionCutPlane As ClsCSVFeature Implements ICSVFeature.SectionCutPlane
            Get
                Return _SectionCutPlane
            End Get
            Set(value As ClsCSVFeature)
                _SectionCutPlane = value
            End Set
        End Property

        Public Property IsInReplaceByFeatureMode As Boolean
            Get
                Return _IsInReplaceByFeatureMode
            End Get
            Set(value As Boolean)
                _IsInReplaceByFeatureMode = value
            End Set
        End Property

        Public Property WinkelToRotateToForStandardParts As Double
            Get
                Return _WinkelToRotateToForStandardParts
            End Get
            Set(value As Double)
                _WinkelToRotateToForStandardParts = value
            End Set
        End Property

        Public Overridable Property ParentCSV_SET As CSV_SET Implements ICSVFeature.ParentCSV_SET
            Get
                Return _ParentCSV_SET
            End Get
            Set(value As CSV_SET)
                _ParentCSV_SET = value
            End Set
        End Property

        ''' <summary>
        ''' While the field is Nothing, the current CSVFeatureName is returned. Setting it back to
        ''' Nothing restores that fallback, and any other value overrides it.
        ''' </summary>
        Public Overridable Property IDInAttachPP As String Implements ICSVFeature.IDInAttachPP
            Get
                If _IDInAttachPP Is Nothing Then
                    Return CSVFeatureName
                Else
                    Return _IDInAttachPP
                End If
            End Get
            Set(value As String)
                _IDInAttachPP = value
            End Set
        End Property

        ''' <summary>
        ''' Independent of CSVInputLines; neither property fills the other.
        ''' </summary>
        Public Property CSVInputLine As String
            Get
                Return _CSVInputLine
            End Get
            Set(value As String)
                _CSVInputLine = value
            End Set
        End Property

        Public Property CSVInputLines As List(Of String)
            Get
                Return _CSVInputLines
            End Get
            Set(value As List(Of String))
                _CSVInputLines = value
            End Set
        End Property

        ''' <summary>
        ''' Needs at least 12 characters and joins the characters at index 9 and 11. A 13-character
        ''' name "ABCDEFGHIJKLM" gives "JL". A name of 11 characters or fewer, or Nothing, gives an
        ''' empty string.
        ''' </summary>
        Public ReadOnly Property Alignment_ID As String
            Get
                If CSVFeatureName Is Nothing Then
                    Return String.Empty
                ElseIf CSVFeatureName.Length > 11 Then
                    Return CSVFeatureName.Substring(9, 1) & CSVFeatureName.Substring(11, 1)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public Property CSVFileName As String Implements ICSVFeature.CSVFileName
            Get
                Return _CSVFileName
            End Get
            Set(value As String)
                _CSVFileName = value
            End Set
        End Property

        ''' <summary>
        ''' The copy constructor does not copy this list, so a copy starts with its own empty list.
        ''' </summary>
        Public Property PartProgramList As List(Of String)
            Get
                Return _PartProgramList
            End Get
            Set(value As List(Of String))
                _PartProgramList = value
            End Set
        End Property

        Public Property RoleName As String
            Get
                Return _RoleName
            End Get
            Set(value As String)
                _RoleName = value
            End Set
        End Property

        Public Property CSVFullFileName As String Implements ICSVFeature.CSVFullFileName
            Get
                Return _CSVFullFileName
            End Get
            Set(value As String)
                _CSVFullFileName = value
            End Set
        End Property

        ''' <summary>
        ''' LineNumberInCSVFile and IndexInCSVFile are stored separately and copied separately;
        ''' neither is computed from the other.
        ''' </summary>
        Public Property LineNumberInCSVFile As Integer
            Get
                Return _LineNumberInCSVFile
            End Get
            Set(value As Integer)
                _LineNumberInCSVFile = value
            End Set
        End Property

        Public Property IndexInCSVFile As Integer
            Get
                Return _IndexInCSVFile
            End Get
            Set(value As Integer)
                _IndexInCSVFile = value
            End Set
        End Property

        ''' <summary>
        ''' Held apart from CSVFeatureName and does not take part in the IDInAttachPP fallback,
        ''' which reads CSVFeatureName only.
        ''' </summary>
        Public Property NewCSVFeatureName As String
            Get
                Return _NewCSVFeatureName
            End Get
            Set(value As String)
                _NewCSVFeatureName = value
            End Set
        End Property
    End Class

End Namespace
