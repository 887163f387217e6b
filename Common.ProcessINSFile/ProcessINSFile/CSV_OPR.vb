' Bundles one measurement operation from a CSV input, such as a contour, hole or edge strategy or
' a computed element like DIST, SYM or PLN, with its main ClsCSVFeature, the ordered member
' features in FeatureInExecutionOrder and the role-to-feature links in Pairs. Several setters push
' a new value down to CSVFeature and to every member feature, so one assignment here updates the
' whole group. Mirror rewrites the object in place for the opposite side by swapping L/R markers
' in every ID and looking the features up again, while Clone first gives deep copies of Pairs and
' the member list. ExportToIP and ExportToCoreView walk the members in order and chain each one to
' its predecessor's name, with fixed sequences for some strategies, and GetCommandRange maps the
' first and last member to PCD commands. Fields marked NonSerialized come back as Nothing after
' binary deserialization, because that process runs no field initializers.
Option Explicit On

Imports System.Collections.ObjectModel
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows
Imports Common
Imports Common.BasisKlassen
Imports Common.CommonEnumerations
Imports Common.Helper
Imports Common.Math.WAI
Imports Common.PCDWrapper
Imports Common.PCDWrapper.SharedClasses.ClsFeatureLabel
Imports Common.ProcessIPDFile
Imports Common.ProcessThePPCommands
Imports Common.ProcessThePPCommands.PPEvaluations.EvaluateFormModul.EvaluateWHAT_FORM_Elements
Imports Common.ProcessThePPCommands.PPEvaluations.IdentifyRMEAS.FindFEATCommand
Imports Common.Resources
Imports IPPDMSHID
Imports PCDLRN

Namespace ProcessINSFile

#Region "oCSV_OPR_NEW"

    ''' <summary>
    ''' Ein CSv_OPR - Objekt enthält alle Punkte eines Formmerkmals oder einer Kontur.
    ''' </summary>
    ''' <remarks></remarks> 
    <Serializable()>
    Public Class CSV_OPR
        Implements ICSVFeature
        Implements ICSVOPR
        Implements ICloneable
        Implements IEquatable(Of CSV_OPR)

        Public Event EventTrackIsAlreadyPresent As ICSVFeature.EventTrackIsAlreadyPresentEventHandler Implements ICSVFeature.EventTrackIsAlreadyPresent

        ''' <summary>
        ''' Forms the first half of the message box captions, in the form "CSV_OPR -
        ''' &lt;method&gt;", so an error shown to the user names the class and the method that
        ''' caught it.
        ''' </summary>
        Const ConstClassName As String = "CSV_OPR"

#Region "neue properties aus UI-031"
#Region "Zugriff auf CSV_OPR aus CSV_MainVM"

        ''' <summary>
        ''' Starts with its own empty member collection, so the fan-out setters and member loops
        ''' below can run on a bare object. Clone and Mirror use this constructor, and Mirror's name
        ''' probe (New CSV_OPR With {.Name = ...}) depends on it staying cheap and side-effect free.
        ''' </summary>
        Public Sub New()
            FeatureInExecutionOrder = New CollectionOfCSVFeature

        End Sub


        ''' <summary>
        ''' Shares the passed collection instead of copying it. OperationType is TELRILIN_EDGE for
        ''' strategy names starting with "TELRILIN_B" and TELRILIN_HOLE for all others. After an exception the
        ''' object is left partly set up.
        ''' </summary>
        Public Sub New(CSVFeature As ClsCSVFeature, _
                       _FeaturesInExecutionOrder As CollectionOfCSVFeature)
            Const sSUBNAME As String = "Sub New(1)"
            Dim sFullMethodeName As String = String.Format("{0} - {1}", ConstClassName, sSUBNAME)
            Try
                FeatureInExecutionOrder = _FeaturesInExecutionOrder

                ' CSVFeature and its MST must both be set, or the next line throws. StartsWith
                ' here is ordinal and case-sensitive, so only names that begin exactly with
                ' "TELRILIN_B" become edge operations; every other name, including an empty one,
                ' is treated as a hole.
                Me.CSVFeature = CSVFeature
                If CSVFeature.MST.StrategyName.StartsWith("TELRILIN_B") Then
                    Me.OperationType = "TELRILIN_EDGE"
                Else
                    Me.OperationType = "TELRILIN_HOLE"
                End If


                ' The ID setter writes the same _Name field as Name, so from here on Name, ID and
                ' the wrapped feature's ID hold the same text.
                Me.ID = CSVFeature.ID

                ' New objects start with the "remove" picture and the found-in-PP-but-not-in-CSV
                ' flag. AssociateImageFromOPRType can later replace the picture according to
                ' OperationType.
                Me.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.remove

                Me.IsFoundInPPButNotPresentInCSVList = True
            Catch ex As Exception
                MessageBox.Show(ex.Message, sFullMethodeName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub

        Public Property IndexInMarkedItems As Integer Implements ICSVFeature.IndexInMarkedItems

#End Region

        Private _UidCollection As ClsUIDs
        Public Property UidCollection As ClsUIDs
            Get
                Return _UidCollection
            End Get
            Set(value As ClsUIDs)
                _UidCollection = value
            End Set
        End Property

        ''' <summary>
        ''' Contains all commands that have been added in order to create that PCD-feature.
        ''' </summary>
        ''' <remarks>The LIST is just a reference to a complete list which contains alle the commands in the complete program
        ''' This means that after changes again new commands will be added to the list
        ''' </remarks>
        <NonSerialized()>
        Private _RecentAddedCommandsList As ObservableCollection(Of ClsCommandWrapper)
        ''' <summary>
        ''' The setter forwards the list to CSVFeature when one is set, but it does not touch the
        ''' member features. This differs from WrappedPOPunkt and Cmds, which reach every entry of
        ''' FeatureInExecutionOrder.
        ''' </summary>
        Public Property RecentAddedCommandsList As ObservableCollection(Of ClsCommandWrapper) Implements ICSVFeature.RecentAddedCommandsList
            Get
                Return _RecentAddedCommandsList
            End Get
            Set(ByVal value As ObservableCollection(Of ClsCommandWrapper))
                _RecentAddedCommandsList = value
                If Me.CSVFeature IsNot Nothing Then
                    Me.CSVFeature.RecentAddedCommandsList = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' The list is not serialized, so after binary deserialization this property yields Nothing
        ''' until it is assigned again.
        ''' </summary>
        <NonSerialized> Private _CSVFeature_List As New List(Of ClsCSVFeature)
        Public Property CSVFeature_List As List(Of ClsCSVFeature)
            Get
                Return _CSVFeature_List
            End Get
            Set(value As List(Of ClsCSVFeature))
                _CSVFeature_List = value
            End Set
        End Property


        <NonSerialized> Private _WrappedCmd As ClsCommandWrapper

        Public Property WrappedCmd As ClsCommandWrapper
            Get
                Return _WrappedCmd
            End Get
            Set(ByVal value As ClsCommandWrapper)
                _WrappedCmd = value
            End Set
        End Property

        <NonSerialized> Private _WrappedPOPunkt As ClsCommandWrapper = Nothing

        ''' <summary>
        ''' Setting a value fans it out to CSVFeature, when present, and to every member feature.
        ''' FeatureInExecutionOrder must not be Nothing, and a Nothing entry in it makes the loop
        ''' throw before the later members are updated.
        ''' </summary>
        Public Property WrappedPOPunkt As ClsCommandWrapper Implements ICSVFeature.WrappedPOPunkt
            Get
                Return _WrappedPOPunkt
            End Get
            Set(ByVal value As ClsCommandWrapper)
                _WrappedPOPunkt = value
                If Me.CSVFeature IsNot Nothing Then
                    Me.CSVFeature.WrappedPOPunkt = value
                End If
                Dim curFeature As ClsCSVFeature
                For Each curFeature In Me.FeatureInExecutionOrder
                    curFeature.WrappedPOPunkt = value

                Next

            End Set
        End Property


        ''' <summary>
        ''' Die Schreibe-Klasse nimmt alle Werte aus dem aktuellen Objekt und erzeugt eine Collection von ClsCommandWrapper (DataSources\ProcessThePPCommands)
        ''' </summary>
        ''' <remarks></remarks>
        <NonSerialized>
        Private _Schreibe As ClsSchreibeNachPCD = New ClsSchreibeNachPCD(Me)
        ''' <summary>
        ''' The backing field is built per instance with this object as its owner, before any
        ''' constructor body runs. The field is not serialized, so after binary deserialization it
        ''' is Nothing and must be assigned again.
        ''' </summary>
        Public Property Schreibe As ClsSchreibeNachPCD
            Get
                Return _Schreibe
            End Get
            Set(ByVal value As ClsSchreibeNachPCD)
                _Schreibe = value
            End Set
        End Property

        ''' <summary>
        ''' Reads the label through CSVFeature and gives Nothing while no feature is attached,
        ''' instead of throwing.
        ''' </summary>
        Public ReadOnly Property FeatureLabel As SharedClasses.ClsFeatureLabel
            Get
                If Me.CSVFeature Is Nothing Then
                    Return Nothing
                Else
                    Return CSVFeature.FeatureLabel
                End If
            End Get
        End Property

        ''' <summary>
        ''' Merkmals-Commands im PCD
        ''' </summary>
        ''' <remarks></remarks>
        <NonSerialized>
        Private _Cmds As Commands
        ''' <summary>
        ''' Fans the PCD command collection out to CSVFeature and to each member feature in the same
        ''' way as WrappedPOPunkt, with the same rule that FeatureInExecutionOrder must hold a
        ''' collection.
        ''' </summary>
        Public Property Cmds As Commands
            Get
                Return _Cmds
            End Get
            Set(ByVal value As Commands)
                _Cmds = value
                If Not Me.CSVFeature Is Nothing Then
                    Me.CSVFeature.Cmds = value
                End If
                Dim curFeature As ClsCSVFeature
                For Each curFeature In Me.FeatureInExecutionOrder
                    curFeature.Cmds = value
                Next
            End Set
        End Property

        'Wird im ControlPanel Datagrid verwendet (DataGridCheckBoxColumn)
        Public Property IsMarkedForWriteIt As Boolean = False Implements ICSVFeature.IsMarkedForWriteIt
        Public Property IsSelectedAsAlignmentOrEinstellpunkt As Boolean = False Implements ICSVFeature.IsSelectedAsAlignmentOrEinstellpunkt

        ''' <summary>
        ''' True only for edge operations with strategy TELRILIN_BP or TELRILIN_BN. When CSVFeature or MST is
        ''' Nothing, the getter ends without a Return and yields False.
        ''' </summary>
        Public ReadOnly Property IsWriteAbleJustAsTKFeature As Boolean
            Get
                If Not Me.CSVFeature Is Nothing AndAlso Not Me.CSVFeature.MST Is Nothing Then
                    Select Case OperationType
                        Case "TELRILIN_EDGE"
                            Select Case Me.CSVFeature.MST.StrategyName
                                Case "TELRILIN_BP", "TELRILIN_BN"
                                    Return True
                                Case Else
                                    Return False
                            End Select
                        Case "TELRILIN_HOLE"
                            Return False
                        Case Else
                            Return False
                    End Select
                End If
            End Get
        End Property

        ''' <summary>
        ''' Wird im ControlPanel Datagrid verwendet (DataGridCheckBoxColumn)
        '''   Wenn IsMarkedForFlipVector als aktiv markiert ist dann bedeutet das das für diesen CSV 
        '''     Setzen der Einstellelemente die Vektoren um 180 gedreht werden sollen
        ''' </summary>
        ''' <remarks></remarks>
        Protected _IsMarkedForFlipVector As Boolean = False
        Public Property IsMarkedForFlipVector As Boolean Implements ICSVFeature.IsMarkedForFlipVector
            Get
                Return _IsMarkedForFlipVector
            End Get
            Set(value As Boolean)
                _IsMarkedForFlipVector = value
            End Set
        End Property


        ''' <summary>
        ''' Je nach Feature sind bis zu 9 Attribute zu setzen
        ''' </summary>
        ''' <remarks></remarks>
        Public Property NorralorAttributes As oNORRALORAttributes Implements ICSVFeature.NorralorAttributes

        ''' <summary>
        ''' Wird im ControlPanel Combobox AUS CSV-OPR Commands Passen verwendet
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Operation As ENUM_OPERATION Implements ICSVFeature.Operation


        ''' <summary>
        ''' Ein ZZ-Merkmal kann Neben-RPS sein, wenn es Teil einer Bohrungsausrichtung ist
        '''   Diese Property wird zur Zeit noch nicht eingesetzt
        ''' </summary>
        ''' <remarks></remarks>
        Public Property IsNebenRPSInWKSAlignmentLoop As Boolean Implements ICSVFeature.IsNebenRPSInWKSAlignmentLoop

        'IsNebenRPSInWKSAlignmentLoop selbsterklärend
        'IsMarkedAsNeben-RPS erlaubt das markieren eines Merkmals als "Neben-RPS"
        '=> ViewModel.Cmd_MarkSelectedFeature()
        'Die Information muss dann danach aktualisiert werden !
        '=> IsVectorPointAlreadyPresentInPP()
        'Neben-RPS werden auch verwendet um zu verifizieren ob ein als Neben-RPS markiertes Feature schon
        'in der PP enthalten ist.
        Public Property IsEinstellpunkt As Boolean Implements ICSVFeature.IsEinstellpunkt
        ''' <summary>
        ''' Reads straight through CSVFeature without a Nothing check, so CSVFeature must be
        ''' attached before this or IsRightSideFeature is read.
        ''' </summary>
        Public ReadOnly Property IsLeftSideFeature As Boolean Implements ICSVFeature.IsLeftSideFeature
            Get
                Return Me.CSVFeature.IsLeftSideFeature
            End Get
        End Property

        Public ReadOnly Property IsRightSideFeature As Boolean Implements ICSVFeature.IsRightSideFeature
            Get
                Return Me.CSVFeature.IsRightSideFeature
            End Get
        End Property

        Public ReadOnly Property IsMeasuredFeature As Boolean Implements ICSVFeature.IsMeasuredFeature
            'Manche Hersteller vermessen nicht alle Punkte
            'Wenn der CSV aus der CAD zugeführt wurde 
            'muss anhand einer anderen Datei ermittelt werden welche Punkte vermessen sind
            Get
                ' The IXVIVAN measured flag is consulted only when the feature's CSV settings name
                ' that company. For any other company, or with no feature or no settings, the
                ' result is False. For example, an IXVIVAN feature whose IsIXVIVANMeasuredFeature
                ' is True yields True.
                If Me.CSVFeature IsNot Nothing AndAlso Me.CSVFeature.CSVSettings IsNot Nothing AndAlso Me.CSVFeature.CSVSettings.Firma = ENUM_COMPANIES.ENUM_IXVIVAN Then
                    If Me.CSVFeature IsNot Nothing Then
                        Return Me.CSVFeature.IsIXVIVANMeasuredFeature
                    End If
                End If
                Return False
            End Get
        End Property

        Public Property IsNebenRPS As Boolean Implements ICSVFeature.IsNebenRPS
        Public Property IsAlreadyPresentInPP As Boolean Implements ICSVFeature.IsAlreadyPresentInPP
        Public Property IsAlreadyPresentPartially As Boolean Implements ICSVFeature.IsAlreadyPresentPartially

        Public Property IsIncompletelyDefined As Boolean = False Implements ICSVFeature.IsIncompletelyDefined
        Public Property IsVectorPointAlreadyPresentInPP As Boolean Implements ICSVFeature.IsVectorPointAlreadyPresentInPP

        'Zeigt an ob für das Einstellzeichnen ein Vektor benötigt wird (Rechtes RPS-Feature)
        Private _IsPOVectorPointInsideAlignmentLoop As Boolean
        ''' <summary>
        ''' Keeps the flag on this object and copies it to CSVFeature when one is attached. The
        ''' member features are not updated.
        ''' </summary>
        Public Property IsPOVectorPointInsideAlignmentLoop As Boolean Implements ICSVFeature.IsPOVectorPointInsideAlignmentLoop
            Get
                Return _IsPOVectorPointInsideAlignmentLoop
            End Get
            Set(value As Boolean)
                _IsPOVectorPointInsideAlignmentLoop = value
                If Me.CSVFeature IsNot Nothing Then
                    Me.CSVFeature.IsPOVectorPointInsideAlignmentLoop = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' If FeatureFound_InPP_But_NotPresentInCSV = True, then is true is the corresponding feature 
        '''   is already present in the CSV-list
        ''' The feature appears twice in the list, once for the "normal" entry, the other when the change was completed
        ''' When the "IsMarkedForMirrorButExistsAlreadyInCSVList" is checked this feature should 
        '''   be noted
        ''' </summary>
        ''' <remarks></remarks>
        Public Property IsMarkedForMirrorButExistsAlreadyInCSVList As Boolean Implements ICSVOPR.IsMarkedForMirrorButExistsAlreadyInCSVList
        Public Property IsPresentInCSVMoreThanOnce As Boolean

        ''' <summary>
        ''' Ein Messelementz für welches kein Formmerkmal erkannt worden ist kann nur als 
        ''' TK-Merkmal ausgegeben werden
        ''' wenn das Messelement als TK-Merkmal in der Pp enthalten ist muss es entfernt 
        ''' und im Bereich der TK-Merkmale aufgenommen werdenkönnen
        '''   Es wird entsprechend gebraucht, wenn die meisten 
        '''      Messelemente aus einem Formmerkmale bestehen der Aufwand aber 
        '''      zu groß ist. 
        '''      Das Messelement wird dann als TK-Merkmal geführt
        '''    Charakterisiert ein Messelement als TK-Merkmal
        '''      HLKnKe - Zeichnungsmaß mit Toleranzen (S.138)
        '''      Summen- Gesamtrichtungstoleranzen (137)
        '''      übergeordnete Ebenheitstoleranzen (S.137)
        '''      Koaxialität /ANGU Winkel zwischen Achsen (S.123)
        '''      Zusammengesetzte Ebene (JDEV)
        '''      übergeordnete ANGU Winkelpläne (S.128)
        '''      rel. Position in Tiefe und Höhe (S.144)
        ''' </summary>
        ''' <remarks></remarks>
        Protected _IsMarkedToReplaceWithATKFeature As Boolean = False
        Public Property IsMarkedToReplaceWithATKFeature As Boolean
            Get
                Return _IsMarkedToReplaceWithATKFeature
            End Get
            Set(value As Boolean)
                _IsMarkedToReplaceWithATKFeature = value
            End Set
        End Property

        ''' <summary>
        ''' Beschreibt ein Messfeature welches nicht in der CSV-List vorhanden ist
        ''' Wird bei der Erzeugung der ClsWerkzeugListe benötigt
        ''' Stellt das Gegenstück dazu dar IsAlreadyPresentInPP
        ''' Ein Messfeature für welches kein Formmerkmal erkannt worden ist 
        '''    kann nur als ATK-Kommando ausgegeben werden
        ''' TK-Feature ob ein Feature als TK-Type interpretiert wird 
        '''    entscheidet der Analyst
        ''' Wird hier nur gesetzt wenn das Feature als TK vorhanden ist
        '''   später kann das Feature ausgenommen werden. 
        '''   Voraussetzung dazu ist das es als Messeeement in der List 
        '''       vorhanden ist
        ''' </summary>
        ''' <remarks></remarks>
        Protected _IsFoundInPPButNotPresentInCSVList As Boolean = False
        Public Property IsFoundInPPButNotPresentInCSVList As Boolean Implements ICSVFeature.IsFoundInPPButNotPresentInCSVList
            Get
                Return _IsFoundInPPButNotPresentInCSVList
            End Get
            Set(value As Boolean)
                _IsFoundInPPButNotPresentInCSVList = value
            End Set
        End Property

        ''' <summary>
        ''' Wird noch nicht verwendet
        ''' 
        ''' *1)
        ''' Hiermit kann gesteuert werden ob das reine Laserfeature als Messfeature ODER als
        ''' Formmerkmal ausgegeben werden soll.
        ''' 
        ''' Wenn nur einfache Laserfeatures gewünscht sind muss dieser Wert als False definiert werden
        '''   das ist die Default-Einstellung die in OPR_Factory_MST gesetzt wird
        ''' </summary>
        ''' <remarks></remarks>
        Protected _IsMeasuredAsLaserFeature As Boolean = False
        Public Property IsMeasuredAsLaserFeature As Boolean
            Get
                Return _IsMeasuredAsLaserFeature
            End Get
            Set(value As Boolean)
                _IsMeasuredAsLaserFeature = value
            End Set
        End Property

        Protected _IsSetMember As Boolean
        Public Property IsSetMember As Boolean
            Get
                Return _IsSetMember
            End Get
            Set(value As Boolean)
                _IsSetMember = value
            End Set
        End Property

        ''' <summary>
        ''' True only when the import data holds both a lower and an upper value for tolerance
        ''' characteristic 5. With only the lower value present, or with no import data at all, the
        ''' result is False.
        ''' </summary>
        Public ReadOnly Property IsAbstandDeltaA As Boolean
            Get
                Dim bIsAbstandDeltaA As Boolean = False
                If Me.CSVFeature Is Nothing OrElse Me.CSVFeature.ImportDictionary Is Nothing Then
                    bIsAbstandDeltaA = False
                Else
                    Dim sLowerTolerance As String = String.Empty
                    Dim sUpperTolerance As String = String.Empty
                    ' When a key is missing, TryGetValue leaves the string at the type's default.
                    ' Both Nothing and an empty string count as absent in the check below.
                    Me.CSVFeature.ImportDictionary.TryGetValue("TolCharacteristic5.LowerToleranceValue", sLowerTolerance)
                    Me.CSVFeature.ImportDictionary.TryGetValue("TolCharacteristic5.UpperToleranceValue", sUpperTolerance)
                    If Not String.IsNullOrEmpty(sLowerTolerance) AndAlso Not String.IsNullOrEmpty(sUpperTolerance) Then
                        bIsAbstandDeltaA = True
                    End If
                End If
                Return bIsAbstandDeltaA
            End Get
        End Property

        Protected _IsDeletionCandidate As Boolean = False
        Public Property IsDeletionCandidate As Boolean Implements ICSVFeature.IsDeletionCandidate
            Get
                Return _IsDeletionCandidate
            End Get
            Set(value As Boolean)
                _IsDeletionCandidate = value
            End Set
        End Property

        Private _IsUnsupported As Boolean
        ''' <summary>
        ''' Wird verwendet um zu kennzeichnen dass man ein Feature nicht mehr löschen darf 
        ''' Wird zur Zeit noch in CSV_OPR_Factory gesetzt
        ''' </summary>
        ''' <remarks></remarks>
        Public Property IsUnsupported As Boolean
            Get
                Return _IsUnsupported
            End Get
            Set(value As Boolean)
                _IsUnsupported = True
            End Set
        End Property

        ''' <summary>
        ''' Zeichnet alle Features aus, die zur Zeit unterstützt werden
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property IsFeatureSupported As Boolean Implements ICSVFeature.IsFeatureSupported
            Get
                Dim IFS As Boolean = False
                Select Case Me.OperationType
                    Case "TELRILIN_EDGE", "TELRILIN_HOLE"
                        ' CSVFeature must be attached for edge and hole operations. The
                        ' null-conditional yields Nothing when MST is missing, and that matches
                        ' none of the listed names, so the result is False.
                        Select Case CSVFeature.MST?.StrategyName
                            Case "TELRILIN_BA" _
                              , "TELRILIN_BD" _
                              , "TELRILIN_BH" _
                              , "TELRILIN_BF" _
                              , "TELRILIN_BM" _
                              , "TELRILIN_BK" _
                              , "TELRILIN_BN" _
                              , "TELRILIN_BP" _
                              , "TELRILIN_CK" _
                              , "TELRILIN_DK" _
                              , "TELRILIN_EK" _
                              , "TELRILIN_GK" _
                              , "TELRILIN_HK" _
                              , "TELRILIN_IK"
                                Return True
                            Case Else
                                Return False
                        End Select
                    ' For every other supported operation type the strategy name plays no part:
                    ' the type alone decides.
                    Case "DIST"
                        Return True
                    Case "SYM"
                        Return True
                    Case "SPT"
                        Return True
                    Case "PLN"
                        Return True
                    Case "PITCH3"
                        Return True
                    Case "PITCH4"
                        Return True
                    Case "TELRILIN_DIST_PT_PLN"
                        Return True
                    Case "FRM"
                        Return True
                    Case "TELRILIN_REF"
                        Return True
                    Case "PROJ"
                        Return True
                    Case "CUT"
                        Return True
                    Case Else
                        Return False
                End Select
            End Get
        End Property

        Public ReadOnly Property IsBerechnungsElement As Boolean
            Get
                ' Liste aller Merkmale die als allgemeinen Formmerkmale betrachtet werden
                Select Case OperationType
                    ' Compared with IsFeatureSupported, this list leaves out SPT, FRM and the edge
                    ' and hole types. A SPT or FRM operation is therefore supported but not a
                    ' computed element, and a TELRILIN_HOLE is neither.
                    Case "DIST",
                         "SYM",
                         "PLN", "PITCH3", "PITCH4",
                         "TELRILIN_REF", "TELRILIN_DIST_PT_PLN",
                         "PROJ", "CUT"
                        'Abstandmerkmale
                        'Symmetriemerkmale
                        'Lagemerkmale
                        'Strategien berechnen keine Vektoren
                        'Verweis auf einen Berechnungspunkt
                        'Level 2 Strategien: wie TELRILIN_REF aber mit Ebene
                        'Level 2 Strategien: AB_1-1_01
                        'Projektionsmerkmale immer deklariert, nie gemessen
                        'FORCED Berechnungs/Hilfselemente
                        Return True
                    Case Else
                        Return False
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Each instance gets its own empty set by default. The field is not serialized, so a
        ''' deserialized object has Nothing here until a parent set is assigned.
        ''' </summary>
        <NonSerialized> Protected _ParentCSV_SET As CSV_SET = New CSV_SET

        Public Overridable Property ParentCSV_SET As CSV_SET Implements ICSVFeature.ParentCSV_SET
            Get
                Return _ParentCSV_SET
            End Get
            Set(ByVal value As CSV_SET)
                _ParentCSV_SET = value
            End Set
        End Property
#End Region

#Region "CSV - Properties"

        ''' <summary>
        ''' Ist die CSVFeature Bezeichnung  
        ''' </summary>
        ''' <remarks></remarks>
        Protected _Name As String
        ''' <summary>
        ''' Name and ID read and write the same _Name field, so renaming through either one also
        ''' renames through the other. Equals and FindByID compare on this value.
        ''' </summary>
        Public Overridable Property Name As String
            Get
                Return Me._Name
            End Get
            Set(ByVal Value As String)
                Me._Name = Value
            End Set
        End Property


        'Wird als Key bei der Schlüsselerzeugung für die _ICSV_OPR_Collection verwendet
        Public Overridable Property ID As String Implements ICSVFeature.ID
            Get
                Return Me._Name
            End Get
            Set(ByVal Value As String)
                Me._Name = Value
            End Set
        End Property

        ''' <summary>
        ''' Reads the MP value through _CSVFeature without a Nothing check, so a feature must be
        ''' attached.
        ''' </summary>
        Public ReadOnly Property VWMP As String Implements ICSVFeature.VWMP
            Get
                Return _CSVFeature.MP
            End Get
        End Property

        Private _CSVInputLine As String


        Public Property CSVInputLine As String
            Get
                Return _CSVInputLine
            End Get
            Set(ByVal Value As String)
                _CSVInputLine = Value
            End Set
        End Property


        ''' <summary>
        ''' Mit dieser Eingenschaft kann diejenige Zeile in der CSV-Datei identifiziert werden, aus der heraus dieses Feature erzeugt wurde
        ''' </summary>
        ''' <remarks>Wird besonders für Fehleranalyse verwendet um die CSV-Datei in police zu editieren</remarks>
        Protected _LineNumberInCSVFile As Integer
        Public Property LineNumberInCSVFile As Integer
            Get
                Return Me._LineNumberInCSVFile
            End Get
            Set
                Me._LineNumberInCSVFile = Value
            End Set
        End Property

        Protected _OperationType As String
        ''' <summary>
        ''' Holds a free text type that several Select Case blocks compare case-sensitively:
        ''' IsFeatureSupported, IsBerechnungsElement, IsWriteAbleJustAsTKFeature,
        ''' AssociateImageFromOPRType and Clone. A value outside their lists falls to their Case
        ''' Else branches.
        ''' </summary>
        Public Overridable Property OperationType As String
            Get
                Return Me._OperationType
            End Get
            Set(ByVal Value As String)
                Me._OperationType = Value
            End Set
        End Property

        Protected _IDInAttachPP As String
        Public Overridable Property IDInAttachPP As String Implements ICSVFeature.IDInAttachPP
            Get
                Return Me._IDInAttachPP
            End Get
            Set(ByVal Value As String)
                Me._IDInAttachPP = Value
            End Set
        End Property

        ''' <summary>
        ''' INNENKOERPER and AUSSENKOERPER are aliases with the values of INNER (0) and OUTER (1),
        ''' so they compare equal to them. UNDEFINED follows the last explicit value and gets 2.
        ''' </summary>
        Public Enum ENUM_INNEROUTER
            INNER
            OUTER
            INNENKOERPER = INNER
            AUSSENKOERPER = OUTER
            UNDEFINED
        End Enum

        ''' <summary>
        ''' A new object counts as an outer body until told otherwise.
        ''' </summary>
        Protected _InnerOuterType As ENUM_INNEROUTER = ENUM_INNEROUTER.OUTER
        Public Overridable Property InnerOuterType As ENUM_INNEROUTER
            Get
                Return Me._InnerOuterType
            End Get
            Set(ByVal Value As ENUM_INNEROUTER)
                Me._InnerOuterType = Value
            End Set
        End Property

        Protected _NumberOfFeatures As Integer
        ''' <summary>
        ''' Stores an Integer and exposes it as text. Setting "07" makes the getter return "7". Text
        ''' that CInt cannot convert, including an empty string, throws in the setter.
        ''' </summary>
        Public Overridable Property NumberOfFeatures As String
            Get
                Return CStr(Me._NumberOfFeatures)
            End Get
            Set(ByVal Value As String)
                Me._NumberOfFeatures = CInt(Value)
            End Set
        End Property

        Protected _NumberOfPairs As Integer
        ''' <summary>
        ''' Works like NumberOfFeatures: the text is converted with CInt on set and back with CStr
        ''' on get.
        ''' </summary>
        Public Overridable Property NumberOfPairs As String
            Get
                Return CStr(Me._NumberOfPairs)
            End Get
            Set(ByVal Value As String)
                Me._NumberOfPairs = CInt(Value)
            End Set
        End Property

        Protected _Pairs As oPairs = New oPairs
        ''' <summary>
        ''' Links role names to feature names and features. ExportToIP for TELRILIN_BD, both role
        ''' lookups, CreateClone_ByRoleName, Clone and Mirror all read or rewrite these pairs.
        ''' </summary>
        Public Overridable Property Pairs As oPairs
            Get
                Return Me._Pairs
            End Get
            Set(ByVal Value As oPairs)
                Me._Pairs = Value
            End Set
        End Property

        Protected _Features As List(Of String) = New List(Of String)
        ''' <summary>
        ''' IDs of the features this operation refers to. Mirror replaces the list with mirrored
        ''' IDs, and it keeps the unchanged ID for some VC and ZZ entries.
        ''' </summary>
        Public Overridable Property Features As List(Of String)
            Get
                Return Me._Features
            End Get
            Set(ByVal Value As List(Of String))
                Me._Features = Value
            End Set
        End Property

        Protected _Axis As String
        Public Overridable Property Axis As String
            Get
                Return Me._Axis
            End Get
            Set(ByVal Value As String)
                Me._Axis = Value
            End Set
        End Property

        Protected _MOVE_X As String
        Public Overridable Property MOVE_X As String
            Get
                Return Me._MOVE_X
            End Get
            Set(ByVal Value As String)
                Me._MOVE_X = Value
            End Set
        End Property

        Protected _MOVE_Y As String
        Public Overridable Property MOVE_Y As String
            Get
                Return Me._MOVE_Y
            End Get
            Set(ByVal Value As String)
                Me._MOVE_Y = Value
            End Set
        End Property

        Protected _MOVE_Z As String
        Public Overridable Property MOVE_Z As String
            Get
                Return Me._MOVE_Z
            End Get
            Set(ByVal Value As String)
                Me._MOVE_Z = Value
            End Set
        End Property

        Protected _TXT As CSV_TXT = New CSV_TXT
        Public Property TXT As CSV_TXT Implements ICSVFeature.TXT
            Get
                Return Me._TXT
            End Get
            Set(ByVal Value As CSV_TXT)
                Me._TXT = Value
            End Set
        End Property


        Protected _CSVFeature As ClsCSVFeature

        ''' <summary>
        ''' The main feature of this operation. Many members read through it without a Nothing
        ''' check, for example VWMP, IsWrittenAs, ArmAssignment, IsHole and the export methods.
        ''' </summary>
        Public Overridable Property CSVFeature As ClsCSVFeature
            Get
                Return Me._CSVFeature
            End Get
            Set(ByVal Value As ClsCSVFeature)
                Me._CSVFeature = Value
            End Set
        End Property

        'Der Rückverweis auf den Container aus dem das CSVFeature kommt
        'kann bei der Interpretation verwendet werden
        Public ReadOnly Property CSVFeatures As ClsCSVFeatures
            Get
                ' Gives back the container the main feature came from, or Nothing when no feature
                ' is attached.
                If CSVFeature IsNot Nothing Then
                    Return CSVFeature.Parent
                Else
                    Return Nothing
                End If
            End Get
        End Property

        ''' <summary>
        ''' wenn oCSV_OPR das SectionCutPlane-Feature ist
        ''' findet die Verwendung in der Klasse Schreibe
        '''  Method Write_FEAT
        ''' </summary>
        ''' <remarks></remarks>
        Public Property SectionCutPlane() As ClsCSVFeature Implements ICSVFeature.SectionCutPlane
            Get
                ' The plane is stored only on CSVFeature through the setter, and this getter
                ' always returns Nothing. Read CSVFeature.SectionCutPlane to see the stored value.
                Return Nothing
            End Get
            Set(ByVal value As ClsCSVFeature)

                If Me.CSVFeature IsNot Nothing Then
                    Me.CSVFeature.SectionCutPlane = value
                End If
            End Set
        End Property

        Protected _CONSTorDISTFeature As ClsCSVFeature

        ''' <summary>
        ''' Mirror looks this feature up again under the mirrored operation name, but only when a
        ''' feature is already set here.
        ''' </summary>
        Public Overridable Property CONSTorDISTFeature As ClsCSVFeature
            Get
                Return Me._CONSTorDISTFeature
            End Get
            Set(ByVal Value As ClsCSVFeature)
                Me._CONSTorDISTFeature = Value
            End Set
        End Property

        ''' <summary>
        ''' Enthält alle Features die zu dieser Cannula gehöen
        ''' </summary>
        ''' <remarks></remarks>
        Protected _FeatureInExecutionOrder As CollectionOfCSVFeature
        ''' <summary>
        ''' Order matters. Both exports chain each member to the one before it, and GetCommandRange
        ''' takes the first and the last member as the ends of the command range. Mirror rebuilds
        ''' the list in the same order.
        ''' </summary>
        Public Overridable Property FeatureInExecutionOrder As CollectionOfCSVFeature
            Get
                Return Me._FeatureInExecutionOrder
            End Get
            Set(ByVal Value As CollectionOfCSVFeature)
                Me._FeatureInExecutionOrder = Value
            End Set
        End Property

        Protected _MissingReferenceFeatures As MissingReferenceFeatures = New MissingReferenceFeatures
        ''' <summary>
        ''' Spezifische Properties wie Referenzfeature usw die erst später ermittelt werden
        ''' </summary>
        ''' <remarks></remarks>
        Public Property MissingReferenceFeatures As MissingReferenceFeatures
            Get
                Return Me._MissingReferenceFeatures
            End Get
            Set(ByVal Value As MissingReferenceFeatures)
                Me._MissingReferenceFeatures = Value
            End Set
        End Property

        Protected _Mandatory_TELRILIN_Rolenames As List(Of String) = New List(Of String)
        Public Property Mandatory_TELRILIN_Rolenames As List(Of String)
            Get
                Return Me._Mandatory_TELRILIN_Rolenames
            End Get
            Set(ByVal Value As List(Of String))
                Me._Mandatory_TELRILIN_Rolenames = Value
            End Set
        End Property

        Protected _Missing_TELRILIN_Rolenames As List(Of String) = New List(Of String)
        Public Property Missing_TELRILIN_Rolenames As List(Of String)
            Get
                Return Me._Missing_TELRILIN_Rolenames
            End Get
            Set(ByVal Value As List(Of String))
                Me._Missing_TELRILIN_Rolenames = Value
            End Set
        End Property

        Protected _PCDFeatureBitmapSourceUri As System.Uri
        ''' <summary>
        ''' Ist ein Bindungselement für das Steurelelement von XAML
        '''  zeigt das Bild des PCD-Features an
        ''' </summary>
        ''' <remarks>Siehe _cvo_pnl_optionen.xaml</remarks>
        Public Property PCDFeatureBitmapSourceUri As System.Uri Implements ICSVFeature.PCDFeatureBitmapSourceUri
            Get
                Return Me._PCDFeatureBitmapSourceUri
            End Get
            Set(ByVal value As System.Uri)
                Me._PCDFeatureBitmapSourceUri = value
            End Set
        End Property

        Protected _PCDFeatureType As OBTYPE
        Public Overridable Property PCDFeatureFeatureType As OBTYPE Implements ICSVFeature.PCDFeatureFeatureType
            Get
                Return Me._PCDFeatureType
            End Get
            Set(ByVal Value As OBTYPE)
                Me._PCDFeatureType = Value
            End Set
        End Property


        'Bindungselement
        Protected _PCDFeatureTypePicture As System.Drawing.Bitmap
        Public Property PCDFeatureTypePicture As System.Drawing.Bitmap Implements ICSVFeature.PCDFeatureTypePicture
            Get
                Return Me._PCDFeatureTypePicture
            End Get
            Set(ByVal value As System.Drawing.Bitmap)
                Me._PCDFeatureTypePicture = value
            End Set
        End Property
#End Region

#Region "CSV - FeatureSammlung Properties"
        Public Property IsWrittenAlready As Boolean Implements ICSVFeature.IsWrittenAlready

        <NonSerialized> Protected _IsWrittenAs As ClsWriteMode
        ''' <summary>
        ''' Requires CSVFeature, because the setter copies the mode to it without a check. The field
        ''' is not serialized.
        ''' </summary>
        Public Property IsWrittenAs As ClsWriteMode Implements ICSVFeature.IsWrittenAs
            Get
                Return Me._IsWrittenAs
            End Get
            Set(value As ClsWriteMode)
                Me._IsWrittenAs = value
                Me.CSVFeature.IsWrittenAs = value
            End Set
        End Property

#Region "This CVS-FeatureSammlung has been written, and has one of the following modes"
        ''' <summary>
        ''' Dieses Merkmal ist in der Mitte einer Rotationsachse und ist Teil einer Rotationssymmetrischen Messstrategie
        ''' </summary>
        ''' <remarks></remarks>
        Public Property IsSymmetrical As Boolean Implements ICSVFeature.IsSymmetrical

        ''' <summary>
        ''' Dieses CSV-Merkmal wird als Zugmerkmal bei Zugbohrung ausgewertet
        ''' </summary>
        ''' <remarks></remarks>
        Public Property IsReferencedByZZ As Boolean Implements ICSVFeature.IsReferencedByZZ

        ' Wird nur verwendet wenn IsReferencedByZZ true ist,
        '     enthält dann alle Merkale aus dem Bezug-Set (ZZ-KW....
        '    Wird in CSV_SetAndRahmen.ParseZugCommand. (CSV_SetAndRahmen.ParseZugCommand) gesetzt
        Private _ReferencedZZCSVFeatures As List(Of ICSVFeature) = New List(Of ICSVFeature)
        Public Property ReferencedZZCSVFeatures As List(Of ICSVFeature) Implements ICSVFeature.ReferencedZZCSVFeatures
            Get
                Return _ReferencedZZCSVFeatures
            End Get
            Set(value As List(Of ICSVFeature))
                _ReferencedZZCSVFeatures = value
            End Set
        End Property

#End Region

#Region "This CVS-FeatureSammlung has been written, and has one of the following modes"
        'Merkmal Profil und Lage beim Formmerkmal 
        '   Bohrungsmittel
        '     einer Bahnungsmitte bei Formmerkmal Nut oder Steg
        'Merkmal = Formmerkmal.nennMerkmalHole
        'Aufruf in CSV_FeatureSammlung.SCH_CSV_GetriebeMerkmal

        Public ReadOnly Property IsVWCounturpoint As Boolean
            Get
                ' Uses the original strategy name rather than MST.StrategyName. The test is a
                ' case-sensitive prefix match, so "TELRILIN_BA" gives True and "TELRILIN_CA" gives
                ' False.
                If CSVFeature.GetOriginalMessStrategyName().StartsWith("TELRILIN_B") Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property


        Private _IsHole As Boolean
        Public ReadOnly Property IsHole As Boolean Implements ICSVFeature.IsHole
            Get
                ' Recomputed on every read, so _IsHole only holds the result of the last read.
                ' Strategy names outside the list, including the contour (...K) ones, give False.
                Me._IsHole = False
                Select Case CSVFeature.GetOriginalMessStrategyName()
                    Case "TELRILIN_CA",
                         "TELRILIN_CB",
                         "TELRILIN_CC",
                         "TELRILIN_CD",
                         "TELRILIN_HA",
                         "TELRILIN_HB",
                         "TELRILIN_HC",
                         "TELRILIN_HD",
                         "TELRILIN_DA", "TELRILIN_DB", "TELRILIN_DC", "TELRILIN_DD", "TELRILIN_DE", "TELRILIN_DF", "TELRILIN_DG", "TELRILIN_DH", "TELRILIN_DI", _
                         "TELRILIN_IA", "TELRILIN_IB", "TELRILIN_IC", "TELRILIN_ID", "TELRILIN_IE", "TELRILIN_IF", _
                         "TELRILIN_IG", "TELRILIN_IH", "TELRILIN_II", "TELRILIN_EA", "TELRILIN_EB", "TELRILIN_EC", "TELRILIN_ED", "TELRILIN_EE", "TELRILIN_EF", _
                         "TELRILIN_EG", "TELRILIN_EH", "TELRILIN_EI", "TELRILIN_GA", "TELRILIN_GB", "TELRILIN_GC", "TELRILIN_GD", "TELRILIN_LA", _
                         "TELRILIN_LF", "TELRILIN_LB", "TELRILIN_LG", "TELRILIN_LC", "TELRILIN_LD", "TELRILIN_LE"
                        Me._IsHole = True
                    Case Else
                End Select
                Return Me._IsHole
            End Get

        End Property

        ''' <summary>
        ''' One axis object per operation. The alignment lookups hand this same instance to the
        ''' feature they return, so later changes to it are seen on both sides.
        ''' </summary>
        Public Property AlnAxis As PMPAlnAxis = New PMPAlnAxis() Implements ICSVFeature.AlnAxis

        Protected _ArmAssignment As ENUM_ARMASSIGNMENT = ENUM_ARMASSIGNMENT.NOTDEFINED
        Public Property ArmAssignment As ENUM_ARMASSIGNMENT Implements ICSVFeature.ArmAssignment
            Get
                Return Me._ArmAssignment
            End Get
            Set(value As ENUM_ARMASSIGNMENT)
                Me._ArmAssignment = value
                ' Requires CSVFeature, and FeatureInExecutionOrder must not be Nothing. The loop
                ' writes a member only when its value differs, which avoids redundant assignments
                ' on members that already agree.
                Me.CSVFeature.ArmAssignment = value
                Dim curFeature As ClsCSVFeature
                For Each curFeature In Me.FeatureInExecutionOrder
                    If Not curFeature.ArmAssignment = value Then
                        curFeature.ArmAssignment = value
                    End If

                Next
            End Set
        End Property


        Public Property IsChangeFeature As Boolean Implements ICSVFeature.IsChangeFeature
        Protected _IsMirroredAlready As Boolean
        ''' <summary>
        ''' Set to True at the end of a successful Mirror. Mirror checks it first and returns at
        ''' once, so a second call does not swap the sides back.
        ''' </summary>
        Public Property IsMirroredAlready As Boolean
            Get
                Return Me._IsMirroredAlready
            End Get
            Set(value As Boolean)
                Me._IsMirroredAlready = value
            End Set
        End Property

        Public Property CSVFileName As String Implements ICSVFeature.CSVFileName
        Public Property CSVFullFileName As String Implements ICSVFeature.CSVFullFileName

        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Public Property Layer As String Implements ICSVFeature.Layer
            Get
                ' The getter gives an empty string when no feature is attached. The setter writes
                ' to _CSVFeature without a check, so it needs a feature.
                If _CSVFeature IsNot Nothing Then
                    Return _CSVFeature.Layer
                Else
                    Return String.Empty
                End If
            End Get
            Set(value As String)
                _CSVFeature.Layer = value
            End Set
        End Property


#End Region
#End Region


#Region "CSV - Member"

        ''' <summary>
        ''' A new point collection is created per instance. It is not serialized, so after binary
        ''' deserialization BA returns Nothing.
        ''' </summary>
        <NonSerialized> Protected _BA As KONTOURPOINTS = New KONTOURPOINTS

        Public ReadOnly Property BA As KONTOURPOINTS

            Get
                Return _BA
            End Get
        End Property

#End Region

#Region "Interface Implementation"
        ''' <summary>
        ''' Two operations are equal when their Name values match exactly, with a case-sensitive
        ''' ordinal comparison. Mirror relies on this through List.Contains. Me.Name must be set,
        ''' since the comparison is called on it.
        ''' </summary>
        Public Overloads Function Equals(other As CSV_OPR) As Boolean Implements IEquatable(Of CSV_OPR).Equals
            If other Is Nothing Then
                Return False
            Else
                Return (Me.Name.Equals(other.Name))
            End If
        End Function

        ''' <summary>
        ''' Makes a shallow copy and then gives it its own Pairs and its own member list with cloned
        ''' entries. References such as CSVFeature, TXT, Features, AlnAxis and Schreibe stay shared
        ''' with the original. If anything throws, a message is shown and Nothing is returned.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Clone = Nothing
            Try
                Dim clone1 As New CSV_OPR
                ' MemberwiseClone copies every field reference, so this replaces the object
                ' created on the line above.
                clone1 = DirectCast(Me.MemberwiseClone(), CSV_OPR)

                'Anpassungen
                'als Pairs steht jetzt ein tiefer kopierter Satz zur Verfügung
                clone1.Pairs = New oPairs
                clone1.FeatureInExecutionOrder = New CollectionOfCSVFeature
                For Each loc_Pair In Me.Pairs

                    clone1.Pairs.Add(DirectCast(loc_Pair.Clone(), oPair))
                    ' Each source pair's feature is pointed back at this original object, not at
                    ' the copy. A pair without a CSVFeature throws here, which ends the clone with
                    ' Nothing.
                    loc_Pair.CSVFeature.OPR = Me
                Next

                ' Nothing entries in the member list are skipped, so the copy can be shorter than
                ' the original.
                For Each loc_CSVFeatures In Me.FeatureInExecutionOrder
                    If Not loc_CSVFeatures Is Nothing Then
                        clone1.FeatureInExecutionOrder.Add(DirectCast(loc_CSVFeatures.Clone(), ClsCSVFeature))
                        loc_CSVFeatures.OPR = Me
                        Select Case Me.OperationType
                            Case "TELRILIN_EDGE"
                                'CSVFeature.OPR ist der "Vater"
                                loc_CSVFeatures.OPR = Me
                        End Select

                    End If
                Next
                Clone = clone1
            Catch ex As Exception
                MessageBox.Show(ex.Message, Name, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Function

#Region "Region Mirror"

        ''' <summary>
        ''' Mirrors this object itself rather than a copy: theMirror is Me. Callers that need the
        ''' unmirrored data must Clone first. Features are looked up again in
        ''' MirroredCSVFeaturesList by their swapped IDs. If an exception occurs the object may be
        ''' left half mirrored, IsMirroredAlready stays False, and the object is still returned.
        ''' </summary>
        Public Function Mirror(MirroredCSVFeaturesList As List(Of ClsCSVFeature), allOPRCommands As List(Of CSV_OPR), allCSVFeatures As ClsCSVFeatures) As CSV_OPR

            Const CS_FuncName As String = "Mirror()"
            Mirror = Nothing
            Dim theMirror As CSV_OPR = Nothing
            Try
                If IsMirroredAlready Then
                    Return Me
                End If
                theMirror = Me
                If theMirror Is Nothing Then
                    Return theMirror
                Else

                    ' Get_MirroredFeatureID swaps the L/R markers in the name. Because Name and ID
                    ' share a field, this changes the ID as well.
                    theMirror.Name = Get_MirroredFeatureID(theMirror.Name)
                    ' The input line gets a "MIRRORED: " prefix, so the line from which a mirrored
                    ' object came can be told apart when tracing back into the CSV file.
                    theMirror.CSVInputLine = "MIRRORED: " & CSV_TXT.Mirror_InputLine(theMirror.CSVInputLine)

                    Dim LocMirroredCSVFeatureID As String = Get_MirroredFeatureID(theMirror.CSVFeature.CSVFeatureName)
                    ' FindByID gives Nothing when the mirrored ID is missing from the list, and
                    ' the main feature then becomes Nothing.
                    theMirror.CSVFeature = ClsCSVFeature.FindByID(LocMirroredCSVFeatureID, MirroredCSVFeaturesList)

                    For Each loc_Pair In theMirror.Pairs
                        loc_Pair.FeatureName = Get_MirroredFeatureID(loc_Pair.CSVFeature.CSVFeatureName)
                        ' The pair takes the swapped name even when no mirrored feature is found.
                        ' Only a pair whose feature was found is linked back to this object.
                        loc_Pair.CSVFeature = ClsCSVFeature.FindByID(loc_Pair.FeatureName, MirroredCSVFeaturesList)
                        If loc_Pair.CSVFeature IsNot Nothing Then
                            loc_Pair.CSVFeature.OPR = theMirror
                        End If

                    Next

                    ' Builds a new list instead of editing Features while it is being enumerated.
                    Dim loc_Mirrored_Feature_List As New List(Of String)
                    'Prüfung, ob das Feature ein VC ist, und ob es im OPR vorhanden ist.
                    ' Wenn es vorhanden ist muss es gelöscht werden.
                    ' Wenn es nicht vorhanden ist muss der umgerechnete VC-Name 
                    '  in _Features eingetragen werden (für die spätere Auswertung).
                    For Each FeatureIDStep1 In Me.Features

                        If VerifyIf.IsVC(FeatureIDStep1) Then
                            ' Contains uses the name-only Equals, so the probe object only needs a
                            ' Name. The following Find instead takes the first operation whose
                            ' name contains the ID as a substring, so it can match a longer name.
                            If allOPRCommands.Contains(New CSV_OPR With {.Name = FeatureIDStep1}) Then
                                Dim originalVCFeature As CSV_OPR = allOPRCommands.Find(Function(x) x.Name.Contains(FeatureIDStep1))
                                ' A VC that lies between symmetrical features keeps its original
                                ' name, because it stays the same on both sides.
                                If Not originalVCFeature Is Nothing AndAlso VerifyIf.IsVCBetweenSymmetricalFeatures(originalVCFeature, allCSVFeatures) Then
                                    loc_Mirrored_Feature_List.Add(originalVCFeature.Name)
                                    Continue For
                                End If
                            End If
                        End If
                        ' A ZZ feature on the centerline likewise keeps its original name, as it
                        ' is shared by both sides.
                        If VerifyIf.IsZZ(FeatureIDStep1) Then
                            Dim originalZZFeature_CSVFeat As ClsCSVFeature = allCSVFeatures.FindCSVFeatureByName(FeatureIDStep1)
                            If originalZZFeature_CSVFeat IsNot Nothing AndAlso VerifyIf.IsZZFeatureOnCenterline(originalZZFeature_CSVFeat, allCSVFeatures) Then
                                loc_Mirrored_Feature_List.Add(originalZZFeature_CSVFeat.CSVFeatureName)
                                Continue For
                            End If
                        End If

                        ' Every other ID is mirrored. For example, "XL00000000R1" becomes
                        ' "XR00000000L1".
                        Dim sMirroredFeatureID As String = Get_MirroredFeatureID(FeatureIDStep1)
                        loc_Mirrored_Feature_List.Add(sMirroredFeatureID)
                    Next FeatureIDStep1
                    theMirror.Features = loc_Mirrored_Feature_List

                    ' This local hides the property of the same name. It is filled from the old
                    ' member list and assigned to the property only after the loop ends.
                    Dim FeatureInExecutionOrder As New CollectionOfCSVFeature
                    For Each loc_CSVFeature_in_Execution In theMirror.FeatureInExecutionOrder
                        Dim MirrorID As String

                        MirrorID = Get_MirroredFeatureID(loc_CSVFeature_in_Execution.CSVFeatureName)
                        ' An ID missing from MirroredCSVFeaturesList adds Nothing to the new list.
                        ' Later loops such as GetCSVFeature and the alignment lookups skip Nothing
                        ' entries.
                        Dim MirrooredCSVFeature = ClsCSVFeature.FindByID(MirrorID, MirroredCSVFeaturesList)
                        FeatureInExecutionOrder.Add(MirrooredCSVFeature)
                    Next

                    theMirror.FeatureInExecutionOrder = FeatureInExecutionOrder ' Liste mit den zum OPR (zur Cannula) gehörenden Features
                    ' Uses theMirror.Name, which already holds the mirrored name, because the
                    ' construction feature carries the same ID as the operation.
                    If theMirror.CONSTorDISTFeature IsNot Nothing Then
                        theMirror.CONSTorDISTFeature = ClsCSVFeature.FindByID(theMirror.Name, MirroredCSVFeaturesList)
                    End If
                    theMirror.IsMirroredAlready = True
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "oCSV_OPR - " & CS_FuncName & "  " & Me.Name, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return theMirror

        End Function

#End Region

#End Region

#Region "CSV - Methods"

        ''' <summary>
        ''' Gives an empty string while no feature is attached. Otherwise it returns CSVFeature's
        ''' strategy name, and on an exception the message is shown and the empty string stays.
        ''' </summary>
        Public Function GetMessStrategyName() As String Implements ICSVFeature.GetMessStrategyName
            GetMessStrategyName = String.Empty
            Try
                If Not CSVFeature Is Nothing Then
                    GetMessStrategyName = CSVFeature.GetMessStrategyName()
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "CSV_OPR - " & "GetMessStrategyName()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Function

        ''' <summary>
        ''' Returns the attached feature when there is one. Otherwise it takes the first member
        ''' whose name equals Name, stores it in CSVFeature for later calls, and returns it. With no
        ''' match the function returns Nothing and CSVFeature stays unset.
        ''' </summary>
        Public Function GetCSVFeature() As ClsCSVFeature Implements ICSVFeature.GetCSVFeature
            Try
                If Not Me.CSVFeature Is Nothing Then
                    Return Me.CSVFeature
                End If

                For Each loc_CSVFeature In Me.FeatureInExecutionOrder
                    If Not loc_CSVFeature Is Nothing Then
                        If loc_CSVFeature.CSVFeatureName = Me.Name Then
                            Me.CSVFeature = loc_CSVFeature
                            GetCSVFeature = Me.CSVFeature
                            Return GetCSVFeature
                        End If
                    End If
                Next loc_CSVFeature
            Catch ex As Exception
                MessageBox.Show(ex.Message, NameOf(GetCSVFeature), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Function

        ''' <summary>
        ''' Sucht das erste Feature in der Liste FeatureInExecutionOrder 
        '''   welches die Koordinatenachsen-Aufruf-Anweisung enthält
        '''     Das essentielle beim Setzen 
        '''        ist das es dort möglich ist, eine Linie als Koordinatenachse heranzuziehen
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetCSVFeatureForAlignmentNew() As ClsCSVFeature
            Const sSUBNAME As String = "GetCSVFeatureForAlignmentNew"
            Dim sFULLMETHODNAME As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", ConstClassName, sSUBNAME)
            GetCSVFeatureForAlignmentNew = Nothing
            Try
                Dim RPSUmbenennungsMatchCollection As MatchCollection = Nothing
                ' The regex for RPS identifiers is shared with the PP command processing, so it
                ' gives stricter matches than the plain "RPS" substring test in
                ' GetCSVFeatureForAlignment.
                Dim RegexRPS As Regex = New Regex(ProcessThePPCommands.SharedPattern.RegexPattern.RPSIndentifier)

                For Each x As ClsCSVFeature In Me.FeatureInExecutionOrder
                    If x IsNot Nothing AndAlso x.TXT IsNot Nothing AndAlso x.TXT.Items IsNot Nothing Then
                        For Each oOneTXTCmd As String In x.TXT.Items
                            RPSUmbenennungsMatchCollection = RegexRPS.Matches(oOneTXTCmd)
                            If Not RPSUmbenennungsMatchCollection.Count = 0 Then
                                Dim m As Match = RPSUmbenennungsMatchCollection(0)
                                If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
                                ' The found member receives this operation's AlnAxis instance
                                ' itself, so the member and the operation share one axis object.
                                x.AlnAxis = Me.AlnAxis
                                Return x
                            End If
                        Next oOneTXTCmd
                    End If
                Next x

                Return Nothing
            Catch ex As Exception
                MessageBox.Show(ex.Message, sFULLMETHODNAME, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Function

        ''' <summary>
        ''' Sucht das erste Feature in der Liste FeatureInExecutionOrder
        '''   welches die Koordinatenachsen-Aufruf-Anweisung enthält
        ''' Das essentielle beim Setzen 
        '''   ist das es dort möglich ist, eine Linie als Koordinatenachse heranzuziehen
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetCSVFeatureForAlignment() As ClsCSVFeature
            Const sSUBNAME As String = "GetCSVFeatureForAlignment"
            Dim sFULLMETHODNAME As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", ConstClassName, sSUBNAME)
            GetCSVFeatureForAlignment = Nothing
            Try
                ' CSVFeature must be attached, or the test throws and the function returns
                ' Nothing. A main feature that already has an axis wins over every member.
                If Not CSVFeature.AlnAxis Is Nothing Then
                    'Me.CSVFeature... selber ist ein Kandidat
                    'Me.CSVFeature... selber ist die Grösse welche die Einstellung beinhaltet
                    Return Me.CSVFeature
                End If

                For Each x As ClsCSVFeature In Me.FeatureInExecutionOrder
                    If x IsNot Nothing AndAlso x.TXT IsNot Nothing AndAlso x.TXT.Items IsNot Nothing Then
                        For Each oOneTXTCmd As String In x.TXT.Items
                            ' The test ignores case, so an item such as "rps-x" matches as well.
                            ' The first matching member in execution order is taken, and it gets
                            ' this operation's AlnAxis.
                            If oOneTXTCmd.ToUpper.Contains("RPS") Then
                                x.AlnAxis = Me.AlnAxis
                                Return x
                            End If
                        Next oOneTXTCmd
                    End If
                Next x

                Return Nothing
            Catch ex As Exception
                MessageBox.Show(ex.Message, sFULLMETHODNAME, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Function


        Public Function GetCSVFeaturesMeasuredButNotUsedForAlignment() As List(Of ClsCSVFeature)
            Dim x_csvFeatures As New List(Of ClsCSVFeature)
            Const sSUBNAME As String = "GetCSVFeaturesMeasuredButNotUsedForAlignment"
            Dim sFULLMETHODNAME As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", ConstClassName, sSUBNAME)
            Try
                For Each x As ClsCSVFeature In Me.FeatureInExecutionOrder
                    If x IsNot Nothing Then
                        Dim bIsAlreadyUsedInAlignment As Boolean = False
                        ' Members with no TXT items are neither RPS nor collected. Only members
                        ' that have text and none mentioning RPS end up in the result.
                        If x.TXT IsNot Nothing AndAlso x.TXT.Items IsNot Nothing AndAlso x.TXT.Items.Count > 0 Then
                            For Each oOneTXTCmd As String In x.TXT.Items
                                If oOneTXTCmd.ToUpper.Contains("RPS") Then
                                    bIsAlreadyUsedInAlignment = True
                                    Exit For
                                End If
                            Next oOneTXTCmd
                            ' For example, items {"KW1"} add the member, items {"RPS_X", "KW1"} do
                            ' not, and an empty item list leaves the member out.
                            If bIsAlreadyUsedInAlignment = False Then
                                x_csvFeatures.Add(x)
                            End If
                        End If

                    End If
                Next x

            Catch ex As Exception
                MessageBox.Show(ex.Message, sFULLMETHODNAME, MessageBoxButton.OK, MessageBoxImage.Exclamation)

            End Try
            ' On an exception the message is shown and the members collected so far are returned,
            ' so the list may be partial.
            Return x_csvFeatures
        End Function

        ''' <summary>
        ''' 
        ''' </summary>
        ''' <param name="SW"></param>
        ''' <param name="Defaults"></param>
        ''' <param name="sRMEAS_IDFromMethodCall"> RMEAS_ID kann aus Feat-Cmd ermittelt oder auch dem Aufruf der Methode als Parameter übergeben werden</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ExportToIP(ByRef SW As StreamWriter, Defaults As Class_IPExport_Defaults, Optional sRMEAS_IDFromMethodCall As String = "") As Boolean
            ' Writes this operation to the stream with a form that depends on the main feature's
            ' strategy name, and returns True when that strategy has an export form and nothing
            ' threw. CSVFeature must be attached. Strategy names that are not listed give False
            ' without writing anything.
            ExportToIP = False
            Try
                SW.Flush()
                Dim OPRMessStrategyName As String = Me.CSVFeature.GetMessStrategyName()
                Select Case Me.CSVFeature.GetMessStrategyName()
                    Case "TELRILIN_BA", "TELRILIN_BF", "TELRILIN_BH", "TELRILIN_BM", "TELRILIN_BN", "TELRILIN_BP"
                        For Each loc_CSVFeature In Me.FeatureInExecutionOrder
                            ' für die Ausgabe des Merkmals bei IP ist der Refeatureid für die 
                            ' Merkmalskette von entscheidung
                            Dim LocRefFeatureID As String = String.Empty
                            ' IndexOf returns the first position of the object. The first member
                            ' takes the reference passed in by the caller, and each later member
                            ' takes its predecessor's name. For members [A, B, C], A gets
                            ' sRMEAS_IDFromMethodCall, B gets "A" and C gets "B".
                            Dim IndexOfParent As Integer = Me.FeatureInExecutionOrder.IndexOf(loc_CSVFeature)

                            If IndexOfParent > 0 Then
                                LocRefFeatureID = FeatureInExecutionOrder(IndexOfParent - 1).CSVFeatureName
                                loc_CSVFeature.ExportToIP(SW, Defaults, LocRefFeatureID)
                            Else
                                loc_CSVFeature.ExportToIP(SW, Defaults, sRMEAS_IDFromMethodCall)
                            End If
                        Next
                        ExportToIP = True
                    Case "TELRILIN_BK"
                        ' TELRILIN_BK gibt es nicht mehr - wird nur aus moralischen Gründen belassen
                        '   die kaum zu nutzende Kontingenz kann nur als einfaches konstruiertes Punktmerkmal
                        '   abgebildet werden. Grund ist das hier immer nur dann
                        '   gemessen wird wenn die letzte RPS-Achse vermessen ist.
                        SW.Flush()
                        Dim sMeasureRef As String = Me.CSVFeature.GetTELRILIN_MEASURE_REF()
                        Dim UPMerkmalGleich As String = "FEAT/EDGEPOINT,"
                        Dim RMEAS_Uerpsungspunkt As String = String.Empty
                        If Not String.IsNullOrEmpty(sMeasureRef) Then
                            RMEAS_Uerpsungspunkt = ",RMEASX(" & sMeasureRef & ")" & ",RMEASY(" & sMeasureRef & ")" & ",RMEASZ(" & sMeasureRef & ")"
                        End If
                        ' TELRILIN_BK needs both roles among FeatureInExecutionOrder. If either is
                        ' missing, the next lines throw, the exception is caught and the function
                        ' returns False.
                        Dim cSTRP As ClsCSVFeature = FindCSVFeature_ByRoleName("TELRILIN_FORM_PT1")
                        Dim cUP As ClsCSVFeature = FindCSVFeature_ByRoleName("TELRILIN_CUT_PT")
                        Dim ptSTRP As New Common.Math.WAI.Point(cSTRP.X, cSTRP.Y, cSTRP.Z)
                        Dim ptUP As New Common.Math.WAI.Point(cUP.X, cUP.Y, cUP.Z)
                        Dim vecSTRP As New Common.Math.WAI.Vektor3(cSTRP.I, cSTRP.J, cSTRP.K)
                        Dim vecUP As New Common.Math.WAI.Vektor3(cUP.I, cUP.J, cUP.K)

                        ' Each line runs through one feature's point along the other feature's
                        ' vector, so the two lines cross where the strip point and the edge point
                        ' directions meet. The crossing becomes the position of the edge point.
                        Dim lineSTRP As New Common.Math.WAI.Line(ptSTRP, vecUP)
                        Dim lineUP As New Common.Math.WAI.Line(ptUP, vecSTRP)

                        Dim ptStrip As Common.Math.WAI.Point = Common.Math.WAI.Structures.Point3.IntersectLineLine(lineSTRP, lineUP)

                        ' The crossing point is written with "F3", so 12.34567 becomes 12.346. The
                        ' current culture decides the decimal separator. The RMEAS suffix is added
                        ' only when GetTELRILIN_MEASURE_REF returned text.
                        UPMerkmalGleich = UPMerkmalGleich & cUP.CSVFeatureName & "," & ptStrip.X.ToString("F3") & "," & ptStrip.Y.ToString("F3") & "," & ptStrip.Z.ToString("F3") & "," & cSTRP.I & "," & cSTRP.J & "," & cSTRP.K & "," & cUP.I & "," & cUP.J & "," & cUP.K & RMEAS_Uerpsungspunkt & ";"

                        SW.WriteLine(UPMerkmalGleich)
                        SW.Flush()
                        cUP.Write_TXTToIPFile(SW, Defaults)
                        cUP.Write_TGToIPFile(SW, Defaults, cUP.CSVFeatureName)

                        'Stützpunktmerkmal (Strip)
                        UPMerkmalGleich = "FEAT/POINT,"
                        ' The strip point is tied to the edge point by name through RMEAS. If that
                        ' name is empty, the suffix from the measure reference above is kept.
                        sMeasureRef = cUP.CSVFeatureName
                        If Not String.IsNullOrEmpty(sMeasureRef) Then
                            RMEAS_Uerpsungspunkt = ",RMEASX(" & sMeasureRef & ")" & ",RMEASY(" & sMeasureRef & ")" & ",RMEASZ(" & sMeasureRef & ")"
                        End If
                        ' Unlike the edge point, these coordinates are written with default
                        ' ToString, so their digits follow the values and the decimal separator
                        ' follows the current culture.
                        UPMerkmalGleich = UPMerkmalGleich & cSTRP.CSVFeatureName & "," & cSTRP.X & "," & cSTRP.Y & "," & cSTRP.Z & "," & cSTRP.I & "," & cSTRP.J & "," & cSTRP.K & RMEAS_Uerpsungspunkt & ";"
                        SW.WriteLine(UPMerkmalGleich)
                        SW.Flush()
                        cSTRP.Write_TXTToIPFile(SW, Defaults)
                        cSTRP.Write_TGToIPFile(SW, Defaults, cSTRP.CSVFeatureName)
                        ExportToIP = True
                    Case "TELRILIN_BD"
                        Dim lastCSVFeatureName As String = String.Empty
                        ' TELRILIN_BD writes its parts in a fixed order: PRE_PROBING_PT1,
                        ' PRE_PROBING_PT2, FORM_PT1, FORM_PT2, CORNER_PLN, then CORNER_PT.
                        ' lastCSVFeatureName carries each exported name forward as the next
                        ' reference. For each role only the first pair counts.
                        For Each oPair1 As oPair In Me.Pairs
                            ' A role is exported only when its pair's feature also appears among
                            ' the members, matched by name. A pair whose CSVFeature is Nothing
                            ' throws, which makes the function return False.
                            If oPair1.RoleName = "TELRILIN_PRE_PROBING_PT1" Then
                                ' Vorsondieren
                                For Each oCSVFeature As ClsCSVFeature In Me.FeatureInExecutionOrder
                                    If String.Equals(oPair1.CSVFeature.CSVFeatureName, oCSVFeature.CSVFeatureName) Then
                                        oPair1.CSVFeature.ExportToIP(SW, Defaults, "")
                                        lastCSVFeatureName = oPair1.CSVFeature.CSVFeatureName
                                        Exit For
                                    End If
                                Next
                                Exit For
                            End If
                        Next

                        For Each oPair1 As oPair In Me.Pairs
                            If oPair1.RoleName = "TELRILIN_PRE_PROBING_PT2" Then
                                ' Vorsondieren
                                For Each oCSVFeature As ClsCSVFeature In Me.FeatureInExecutionOrder
                                    If String.Equals(oPair1.CSVFeature.CSVFeatureName, oCSVFeature.CSVFeatureName) Then
                                        oPair1.CSVFeature.ExportToIP(SW, Defaults, lastCSVFeatureName)
                                        lastCSVFeatureName = oPair1.CSVFeature.CSVFeatureName
                                        Exit For
                                    End If
                                Next
                                Exit For
                            End If
                        Next

                        Dim FormPointLeftLoaderValue As String = String.Empty
                        For Each oPair1 As oPair In Me.Pairs
                            If oPair1.RoleName = "TELRILIN_FORM_PT1" Then
                                ' Vorsondieren
                                For Each oCSVFeature As ClsCSVFeature In Me.FeatureInExecutionOrder
                                    If String.Equals(oPair1.CSVFeature.CSVFeatureName, oCSVFeature.CSVFeatureName) Then
                                        FormPointLeftLoaderValue = oCSVFeature.CSVFeatureName
                                        oPair1.CSVFeature.ExportToIP(SW, Defaults, lastCSVFeatureName)
                                        lastCSVFeatureName = oPair1.CSVFeature.CSVFeatureName
                                        Exit For
                                    End If
                                Next
                                Exit For
                            End If
                        Next
                        Dim FormPointRightLoaderValue As String = String.Empty
                        For Each oPair1 As oPair In Me.Pairs
                            If oPair1.RoleName = "TELRILIN_FORM_PT2" Then
                                ' Vorsondieren
                                For Each oCSVFeature As ClsCSVFeature In Me.FeatureInExecutionOrder
                                    If String.Equals(oPair1.CSVFeature.CSVFeatureName, oCSVFeature.CSVFeatureName) Then
                                        FormPointRightLoaderValue = oCSVFeature.CSVFeatureName
                                        oPair1.CSVFeature.ExportToIP(SW, Defaults, lastCSVFeatureName)
                                        lastCSVFeatureName = oPair1.CSVFeature.CSVFeatureName
                                        Exit For
                                    End If
                                Next
                                Exit For
                            End If
                        Next
                        Dim aTELRILIN_CORNER_PLN_LoaderValue As String = String.Empty
                        Dim pfLeftLoaderValue As String = String.Empty
                        Dim pfRightLoaderValue As String = String.Empty
                        Dim lineLoaderValue As String = String.Empty


                        For Each oPair1 As oPair In Me.Pairs
                            If oPair1.RoleName = "TELRILIN_CORNER_PLN" Then
                                ' Vorsondieren
                                For Each oCSVFeature As ClsCSVFeature In Me.FeatureInExecutionOrder
                                    If String.Equals(oPair1.CSVFeature.CSVFeatureName, oCSVFeature.CSVFeatureName) Then
                                        aTELRILIN_CORNER_PLN_LoaderValue = oCSVFeature.CSVFeatureName
                                        oPair1.CSVFeature.ExportToIP(SW, Defaults, "")
                                        lastCSVFeatureName = oPair1.CSVFeature.CSVFeatureName

                                        ' The plane and line counters are global, so the names
                                        ' stay unique across every operation in one export. With
                                        ' PlaneCounter at 4 and LineCounter at 2, this writes
                                        ' PLANE5, PLANE6 and LINE3.
                                        ModGlobalDeclaration.PlaneCounter = ModGlobalDeclaration.PlaneCounter + 1
                                        pfLeftLoaderValue = "PLANE" & ModGlobalDeclaration.PlaneCounter

                                        ' Each plane is built with CAST from a form point name
                                        ' recorded above. A missing TELRILIN_FORM_PT1 or
                                        ' TELRILIN_FORM_PT2 pair leaves that name empty, which
                                        ' writes "CAST,;".
                                        SW.WriteLine("CFEAT/PLANE," & pfLeftLoaderValue & ",CAST," & FormPointLeftLoaderValue & ";")

                                        ModGlobalDeclaration.PlaneCounter = ModGlobalDeclaration.PlaneCounter + 1
                                        pfRightLoaderValue = "PLANE" & ModGlobalDeclaration.PlaneCounter
                                        SW.WriteLine("CFEAT/PLANE," & pfRightLoaderValue & ",CAST," & FormPointRightLoaderValue & ";")

                                        ModGlobalDeclaration.LineCounter = ModGlobalDeclaration.LineCounter + 1

                                        lineLoaderValue = "LINE" & ModGlobalDeclaration.LineCounter
                                        SW.WriteLine("CFEAT/LINE," & lineLoaderValue & ",INTER," & pfLeftLoaderValue & "," & pfRightLoaderValue & ";")
                                        Exit For
                                    End If
                                Next
                                Exit For
                            End If
                        Next

                        For Each oPair1 As oPair In Me.Pairs
                            If oPair1.RoleName = "TELRILIN_CORNER_PT" Then
                                ' Vorsondieren
                                For Each oCSVFeature As ClsCSVFeature In Me.FeatureInExecutionOrder
                                    If String.Equals(oPair1.CSVFeature.CSVFeatureName, oCSVFeature.CSVFeatureName) Then
                                        ' The corner point takes two references joined by a comma:
                                        ' the corner plane's name, then the intersection line, for
                                        ' example "CP1,LINE3".
                                        oPair1.CSVFeature.ExportToIP(SW, Defaults, aTELRILIN_CORNER_PLN_LoaderValue & "," & lineLoaderValue)
                                        lastCSVFeatureName = oPair1.CSVFeature.CSVFeatureName
                                        Exit For
                                    End If
                                Next
                                Exit For
                            End If
                        Next
                    Case "TELRILIN_VC"
                        ' A VC point is built from exactly two inputs. Any other member count
                        ' returns False before anything is written.
                        If Me.FeatureInExecutionOrder.Count <> 2 Then
                            Return False
                        End If
                        Dim Begin As ClsCSVFeature = Me.FeatureInExecutionOrder(0)
                        Dim Anfang As ClsCSVFeature = Me.FeatureInExecutionOrder(1)
                        ' For example, a main feature named VC1 with members P1 and P2 writes
                        ' "CFEAT/POINT,VC1,P1,P2;", followed by the feature's text and tolerance
                        ' lines.
                        Dim Zeile As String = String.Format("CFEAT/POINT,{0},{1},{2};", Me.CSVFeature.CSVFeatureName, Begin.CSVFeatureName, Anfang.CSVFeatureName)
                        SW.WriteLine(Zeile)
                        SW.Flush()
                        Me.CSVFeature.Write_TXTToIPFile(SW, Defaults)
                        Me.CSVFeature.Write_TGToIPFile(SW, Defaults, Me.CSVFeature.CSVFeatureName)

                    Case Else
                        Return False
                End Select
                ' Reached by TELRILIN_BD and TELRILIN_VC as well, so they return True when nothing threw.
                ExportToIP = True
            Catch ex As Exception
                MessageBox.Show(ex.Message, "CSV_OPR - " & "ExportToIP()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Function

        ''' <summary>
        ''' Gives True once the members are written for a listed strategy, and False for any other
        ''' strategy or on an exception. CSVFeature must be attached.
        ''' </summary>
        Public Function ExportToCoreView(ByRef SW As StreamWriter) As Boolean
            ExportToCoreView = False
            Try
                SW.Flush()
                Dim sMessStrategyName As String = Me.CSVFeature.GetMessStrategyName()
                Select Case sMessStrategyName
                    ' All listed strategies, including TELRILIN_BK, TELRILIN_BD and TELRILIN_VC, use the same
                    ' chaining by predecessor here. See ExportToIP for an example.
                    Case "TELRILIN_BA", "TELRILIN_BF", "TELRILIN_BH", "TELRILIN_BM", "TELRILIN_BN", "TELRILIN_BP", "TELRILIN_BK", "TELRILIN_BD", "TELRILIN_VC"
                        For Each loc_CSVFeature In Me.FeatureInExecutionOrder
                            ' für die Ausgabe des Merkmals bei IP ist der Refeatureid für die 
                            ' Merkmalskette von entscheidung
                            Dim LocRefFeatureID As String
                            Dim IndexOfParent As Integer = Me.FeatureInExecutionOrder.IndexOf(loc_CSVFeature)
                            If IndexOfParent > 0 Then
                                LocRefFeatureID = FeatureInExecutionOrder(IndexOfParent - 1).CSVFeatureName
                                loc_CSVFeature.ExportToCoreView(SW, LocRefFeatureID)
                            Else
                                loc_CSVFeature.ExportToCoreView(SW, "")
                            End If
                        Next
                        ' TELRILIN_VC also writes its own constructed feature after its two inputs.
                        ' Either way, True is returned below.
                        If sMessStrategyName = "TELRILIN_VC" Then
                            Me.CSVFeature.ExportToCoreView(SW, "")
                        Else
                            ExportToCoreView = True
                        End If
                    Case Else
                        Return False
                End Select
                ExportToCoreView = True
            Catch ex As Exception
                MessageBox.Show(ex.Message, "CSV_OPR - " & "ExportToCoreView()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Function

        ''' <summary>
        ''' Clones the feature behind a role, names the copy with the first free suffix _01 to _09
        ''' among the pairs, and adds a pair for it with a TELRILIN_PRE_PROBING_ role.
        ''' </summary>
        Public Sub CreateClone_ByRoleName(sRoleName As String, ByRef CSVFeatures As ClsCSVFeatures)
            Try
                ' Looks the role up through Pairs and the given container. When no pair has the
                ' role, or its feature is missing, nothing is created.
                Dim CSVFeatureSource As ClsCSVFeature = Me.FindCSVFeature_ByRoleName(sRoleName, CSVFeatures)
                If CSVFeatureSource IsNot Nothing Then
                    Dim FeatureClone As New ClsCSVFeature
                    ' The clone enters the container before it is renamed; the rename below
                    ' changes that same object. Its text, tolerance, strategy data and output
                    ' flags are then cleared or reset, so it carries only the point data.
                    FeatureClone = TryCast(CSVFeatureSource.Clone(), ClsCSVFeature)
                    FeatureClone.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_vector_feature
                    CSVFeatures.Add(FeatureClone)
                    FeatureClone.TG = Nothing
                    FeatureClone.OutputFlags = New TG_OutputFlags()
                    FeatureClone.TXT = Nothing
                    FeatureClone.MST = Nothing
                    ' suchen nach einer freien Featurebenennung im Baum
                    Dim Prefix As String = String.Empty
                    Dim Locpair As oPair
                    ' Takes the first free suffix. With pairs A_01 and A_02 already present, the
                    ' clone of A becomes A_03. When _01 to _09 are all taken, the loop ends with
                    ' _09.
                    For foo As Integer = 1 To 9
                        Prefix = String.Format("{0}_0{1}", FeatureClone.CSVFeatureName, foo)
                        Locpair = Me.Pairs.FindPairByFeatureName(Prefix)
                        If Locpair Is Nothing Then
                            Exit For
                        End If
                    Next
                    FeatureClone.CSVFeatureName = Prefix
                    Dim oPair1 As New oPair
                    oPair1.CSVFeature = FeatureClone
                    oPair1.FeatureName = FeatureClone.CSVFeatureName
                    ' The first four characters of the role are dropped. "TELRILIN_FORM_PT1" becomes
                    ' "TELRILIN_PRE_PROBING_FORM_PT1". A role shorter than four characters throws, and
                    ' the exception is caught.
                    oPair1.RoleName = "TELRILIN_PRE_PROBING_" & sRoleName.Substring(4, sRoleName.Length - 4)
                    Me.Pairs.Add(oPair1)

                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "CSV_OPR - " & "FindCSVFeature_ByRoleName()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Sub

        ''' <summary>
        ''' Gibt die von diesem CSV-Objekt erzeugten Wrapper zurück
        ''' Wird in Klasse ClsSchreibeNachPCD verwendet!
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetCommandRange(_Cmds As Commands) As ClsCommandWrapper()
            ' Returns two wrappers that bound the PCD commands of this operation, or Nothing when
            ' they cannot be found. An empty member list makes First throw, which is caught and
            ' gives Nothing.
            Dim sFullMethodeName As String = String.Format("{0} - {1}", ConstClassName, NameOf(GetCommandRange))
            GetCommandRange = Nothing
            Try
                Dim AnfangsFeature As ClsCSVFeature = Me.FeatureInExecutionOrder.First
                Dim EndFeature As ClsCSVFeature = Me.FeatureInExecutionOrder.Last
                ' Both ends are looked up in the given command collection by the IDs of the first
                ' and last members in execution order.
                Dim AnfangsCmd As Command = _Cmds.Item(AnfangsFeature.ID)
                Dim Endcmd As Command = _Cmds.Item(EndFeature.ID)
                If AnfangsCmd Is Nothing OrElse Endcmd Is Nothing Then
                    Return Nothing
                End If

                Dim WrappedAnfangsCmd As ClsCommandWrapper = New ClsCommandWrapper(AnfangsCmd, Nothing)
                Dim WrappedEndCmd As ClsCommandWrapper = New ClsCommandWrapper(Endcmd, Nothing)

                If WrappedAnfangsCmd Is Nothing OrElse WrappedEndCmd Is Nothing Then
                    Return Nothing
                End If

                ' The start comes from the first contour-point command of the first member's UID
                ' group, and the end from the last contour-point command of the last member's
                ' group.
                Dim AnfangsPunkt As ClsCommandWrapper = WrappedAnfangsCmd.Uid.GetFirstCommandOnContourPoint
                Dim EndPunkt As ClsCommandWrapper = WrappedEndCmd.Uid.GetLastCommandOnContourPoint

                ' When both are contour points less than 1 apart, the contour is closed and the
                ' two contour points themselves form the range. Otherwise the range runs from the
                ' first member's command to the command that ends the last member's location
                ' dimensions. When either contour point is missing the function ends with Nothing.
                If AnfangsPunkt IsNot Nothing AndAlso EndPunkt IsNot Nothing Then
                    'In einem geschlossenen  Polygon Merkmal (der Anfang ist immer gleich dem Ende daher muss der Wert um quelle1 zurück
                    ' back zum eigentlichen Anfangsmerkmal zurückgesetzt werden

                    If AnfangsPunkt.Type = PCDLRN.ENUMFEATURES.CONTOURPOINT AndAlso EndPunkt.Type = PCDLRN.ENUMFEATURES.CONTOURPOINT AndAlso
                        (AnfangsPunkt.WMove.WXYZ.ToWaiPoint - EndPunkt.WMove.WXYZ.ToWaiPoint).Lenght < 1 Then
                        Return New ClsCommandWrapper() {AnfangsPunkt, EndPunkt}
                    Else
                        Dim wrappedEndCmdBeginn As New ClsCommandWrapper(WrappedEndCmd.WFeature.FindFeatureLocationEndDimensionCommand, Nothing)
                        Return New ClsCommandWrapper() {WrappedAnfangsCmd, wrappedEndCmdBeginn}
                    End If
                End If
                If Debugger.IsAttached Then Debugger.Break()
            Catch ex As Exception
                MessageBox.Show(ex.Message, sFullMethodeName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Function

        ''' <summary>
        ''' Only the first pair with the role counts. Its feature is looked up by the pair's
        ''' FeatureName in the given container, so the result is Nothing when that name is not in
        ''' it, even if a later pair has the same role.
        ''' </summary>
        Public Function FindCSVFeature_ByRoleName(sRoleName As String, _
                                                  CSVFeatures As ClsCSVFeatures) As ClsCSVFeature
            Try
                For Each oPair As oPair In Me.Pairs
                    If oPair.RoleName = sRoleName Then
                        Return CSVFeatures.FindCSVFeatureByName(oPair.FeatureName)
                    End If
                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, "CSV_OPR - " & "FindCSVFeature_ByRoleName()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Function

        ''' <summary>
        ''' Unlike the overload above, this one ignores Pairs and compares the role stored on each
        ''' member feature. The first member in execution order with that role wins, and the result
        ''' is Nothing when none has it.
        ''' </summary>
        Public Function FindCSVFeature_ByRoleName(sRoleName As String) As ClsCSVFeature
            Try
                For Each oCSVFeature As ClsCSVFeature In Me.FeatureInExecutionOrder
                    If oCSVFeature.RoleName = sRoleName Then
                        Return oCSVFeature
                    End If
                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, "CSV_OPR - " & "FindCSVFeature_ByRoleName()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Function

        Public Function AssociateImageFromOPRType() As Boolean
            AssociateImageFromOPRType = False
            Try

                ' The picture depends only on OperationType, plus the name for holes.
                ' TELRILIN_EDGE and unknown types fall to Case Else and get the contour point
                ' picture. The function returns True unless setting a picture throws.
                Select Case OperationType
                    Case "DIST", "DIST-C", "PITCH3", "PITCH4", "TELRILIN_DIST_PT_PLN"
                        Me.PCDFeatureBitmapSourceUri = Common.Resources.GlobalImageSourceUriClass.dimension_distance
                    Case "SYM"
                        Me.PCDFeatureBitmapSourceUri = Common.Resources.GlobalImageSourceUriClass.dimension_symmetry
                    Case "PLN"
                        Me.PCDFeatureBitmapSourceUri = Common.Resources.GlobalImageSourceUriClass.const_plane
                    Case "SPT"
                        Me.PCDFeatureBitmapSourceUri = Common.Resources.GlobalImageSourceUriClass.const_point
                    Case "TELRILIN_PROFILE"
                        Me.PCDFeatureBitmapSourceUri = Common.Resources.GlobalImageSourceUriClass.dimension_profile
                    Case "TELRILIN_POS_SQUARE"
                        Me.PCDFeatureBitmapSourceUri = Common.Resources.GlobalImageSourceUriClass.dimension_location
                    Case "TELRILIN_REF", "PROJ", "CUT"
                        Me.PCDFeatureBitmapSourceUri = Common.Resources.GlobalImageSourceUriClass.const_point
                    Case "TELRILIN_HOLE"
                        Me.PCDFeatureBitmapSourceUri = Common.Resources.GlobalImageSourceUriClass.Konturpunkt
                        ' Only names of exactly 14 characters are examined, and the two characters
                        ' at zero-based index 12 and 13, the last two, pick the picture. A
                        ' 14-character name ending in "EK" gets the square slot picture. Other
                        ' endings and lengths keep the contour point picture.
                        Select Case Me.Name.Length
                            Case 14
                                ' es kann sich hier nur um einen Konutrpunkt handeln
                                ' das Namensformat ist TELRILIN_XX_00_00X
                                ' der Position 12 und 13 enthält den Merkmalstyp
                                ' hier wird das konsolidierte Konturpunktmerkmal als Darstellung verwendet
                                Dim sMerkmalstyp As String = String.Empty
                                sMerkmalstyp = Me.Name.Substring(12, 2)
                                Select Case sMerkmalstyp
                                    Case "CK", "HK"
                                        Me.PCDFeatureBitmapSourceUri = Common.Resources.GlobalImageSourceUriClass.auto_circle_feature
                                    Case "DK", "IK"
                                        Me.PCDFeatureBitmapSourceUri = Common.Resources.GlobalImageSourceUriClass.auto_roundslot_feature
                                    Case "EK"
                                        Me.PCDFeatureBitmapSourceUri = Common.Resources.GlobalImageSourceUriClass.auto_squareslot_feature
                                    Case "GK"
                                        Me.PCDFeatureBitmapSourceUri = Common.Resources.GlobalImageSourceUriClass.auto_polygon_feature
                                End Select
                        End Select

                    Case Else
                        Me.PCDFeatureBitmapSourceUri = Common.Resources.GlobalImageSourceUriClass.Konturpunkt
                End Select
                AssociateImageFromOPRType = True
            Catch ex As Exception
                Const sSUBNAME As String = "AssociateImageFromOPRType"
                Dim sFullMethodeName As String = String.Format("{0} - {1}", ConstClassName, sSUBNAME)
                MessageBox.Show(ex.Message, sFullMethodeName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Function

        ''' <summary>
        ''' Gives the ID and the operation type in brackets, for example "[XL01, TELRILIN_HOLE]",
        ''' which is what lists and the debugger show.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return String.Format("[{0}, {1}]", Me.ID, Me.OperationType)
        End Function

        ''' <summary>
        ''' Swaps the side marker of a feature ID. Only the characters at zero-based index 1 and 10
        ''' are changed: L becomes R and R becomes L, and any other character there stays as it is.
        ''' For example, "XL00000000R1" becomes "XR00000000L1". Applying the swap twice gives back
        ''' the original ID. A shorter ID is swapped only at the positions it has.
        ''' </summary>
        Public Shared Function Get_MirroredFeatureID(sOriginalFeatureID As String) As String
            Get_MirroredFeatureID = String.Empty
            Try
                ' Nothing and the empty string both give an empty string, and an exception also
                ' leaves the result empty.
                If String.IsNullOrEmpty(sOriginalFeatureID) Then
                    Return Get_MirroredFeatureID
                End If

                Dim stringArra_OF_SingleMerkmalsCharacters() As Char = sOriginalFeatureID.ToCharArray
                If stringArra_OF_SingleMerkmalsCharacters.Length > 1 Then
                    Select Case stringArra_OF_SingleMerkmalsCharacters(1)
                        Case "L"c
                            stringArra_OF_SingleMerkmalsCharacters(1) = "R"c
                        Case "R"c
                            stringArra_OF_SingleMerkmalsCharacters(1) = "L"c
                    End Select
                End If
                If stringArra_OF_SingleMerkmalsCharacters.Length > 10 Then
                    Select Case stringArra_OF_SingleMerkmalsCharacters(10)
                        Case "L"c
                            stringArra_OF_SingleMerkmalsCharacters(10) = "R"c
                        Case "R"c
                            stringArra_OF_SingleMerkmalsCharacters(10) = "L"c
                    End Select
                End If
                Get_MirroredFeatureID = Convert.ToString(New String(stringArra_OF_SingleMerkmalsCharacters))
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Get_MirroredFeatureID - " & sOriginalFeatureID, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Function

        Private Shared i_IDToFind As String

        ''' <summary>
        ''' Finds the first operation whose Name equals ID exactly, or Nothing when none does. The
        ''' ID reaches the Find predicate through the shared field set just before the search.
        ''' </summary>
        Public Shared Function FindByID(ID As String, ListOfCSV As List(Of CSV_OPR)) As CSV_OPR
            FindByID = Nothing
            Try
                i_IDToFind = ID
                FindByID = ListOfCSV.Find(AddressOf Find)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ClsCSVFeature - " & NameOf(FindByID) & "()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Function

        ''' <summary>
        ''' Compares against i_IDToFind, so it only gives meaningful results after FindByID has set
        ''' that field. ID checks on their own should go through FindByID.
        ''' </summary>
        Shared Function Find(locOPR As CSV_OPR) As Boolean
            If locOPR.Name = i_IDToFind Then
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Keeps the name to find in an instance field instead of a shared one. Found holds the
        ''' first feature whose CSVFeatureName equals the name, or Nothing.
        ''' </summary>
        Public Class CSVFeatureFinder

            Public Found As ClsCSVFeature
            Private mToFind As String
            Public Sub New(lst As List(Of ClsCSVFeature), tofind As String)
                Me.mToFind = tofind
                ' The search runs in the constructor, so Found is ready as soon as the object
                ' exists, and a new finder is needed for each name.
                Found = lst.Find(AddressOf find)
            End Sub

            Private Function find(LocCSV As ClsCSVFeature) As Boolean
                Return LocCSV.CSVFeatureName = mToFind
            End Function

        End Class
#End Region

    End Class

#End Region

End Namespace
