' Wraps one feature row from an INS file in an object that classifies the row as a drill hole,
' element seat, element pin, deep hole or thread. The constructor first formats the raw position,
' orientation, diameter and depth values on the wrapped ClsCSVFeature. It then maps the
' EWI_FEATURE_NAME text to the two enums. For some names, and for an empty name without a thread
' callout, it refines the kind from the feature's direction and size. Recognised kinds finally get
' a PC-DMIS feature type, an icon URI and a type string written back onto the same ClsCSVFeature,
' which stays the shared state that every accessor reads.
Imports System.ComponentModel
Imports Common.Math.WAI
Imports Common.Math.WAI.Helper
Imports Common.Resources.GlobalImageSourceUriClass

Namespace ProcessINSFile
    ''' <summary>
    ''' Holds the classification plus slots for related features, intersection points and
    ''' measurement results that other code fills in later; only WinkelZuTipZweiVektor raises
    ''' PropertyChanged.
    ''' </summary>
    <Serializable>
    Public Class oNORRALORAttributes
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Der EWIFeautureType  ist abhängig vom Auto, in der es eingebaut wird
        ''' Er wird daher aus dem INS File ausgelesen
        ''' </summary>
        ''' <remarks></remarks>
        Public Enum ENUM_EWI_FEATURE_NAME
            UNBEKANNT = 0
            BOHRUNG = 1
            ELEMENTSITZ = 2      'eigentlich 1
            ELEMENTSTIFT = 3     'eigentlich 1
            TIEFLOCHBOHRUNG = 4   'eigentlich 2
            GEWINDE = 5          'eigentlich 2
            ''' <summary>
            ''' From here on the values are numbered implicitly, so MESSBARETIEFSENKUNG is 7 and so
            ''' on up to KZI1 = 11; the constructor below never assigns any of these.
            ''' </summary>
            MESSBARETIEFLOCHBOHRUNG = 6
            MESSBARETIEFSENKUNG
            MESSBARESENKUNG
            MESSBAREDURCHGANGSBOHRUNG
            MESSBAREBLINDLOCHBOHRUNG
            KZI1
        End Enum

        ''' <summary>
        ''' Der FormelementTyp definiert den Namen des Elementes
        ''' Jedes Feature, das in der EWIEinrichtung eingemessen wird, wird in dieser Klasse gesammelt
        ''' </summary>
        ''' <remarks></remarks>
        Public Enum ENUM_FORMELEMENTTYP
            ''' <summary>
            ''' Numbered implicitly from 0 to 10; the code in this class only ever sets BOHRUNG_S1P,
            ''' ELEMENTSITZ_S1H, ELEMENTSTIFT, TIEFLOCHBOHRUNG_S1H and TIEFLOCHBOHRUNG_S2H_GEWINDE.
            ''' </summary>
            UNBEKANNT = 0
            BOHRUNG_S1P
            ELEMENTSITZ_S1H
            ELEMENTSTIFT
            TIEFLOCHBOHRUNG_S1H
            TIEFLOCHBOHRUNG_S2H_GEWINDE
            MESSBARE_TIEFLOCHBOHRUNG
            CapSphere
            Circle
            ZylinderElement
            ZylinderStift
        End Enum

        ''' <summary>
        ''' Leaves CSVFeature as Nothing, so FunctionalMeasureDescription and FunctionBereich throw
        ''' a NullReferenceException until a feature is assigned.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Any failure inside is reported in a message box and swallowed, so the object is still
        ''' created, keeping only the values assigned before the failing step.
        ''' </summary>
        Public Sub New(_locCSVFeature As ClsCSVFeature)
            Try
                'Übernehmen des Features in diese Klasse

                _CSVFeature = _locCSVFeature
                ' Positions are formatted to 4 decimals and the orientation components below to 6;
                ' each key is read straight from ImportDictionary.
                CSVFeature.X = CSVFeature.ConvertToFormattedString(CSVFeature.ImportDictionary("X_POSITION"), 4)
                CSVFeature.Y = CSVFeature.ConvertToFormattedString(CSVFeature.ImportDictionary("Y_POSITION"), 4)
                CSVFeature.Z = CSVFeature.ConvertToFormattedString(CSVFeature.ImportDictionary("Z_POSITION"), 4)
                CSVFeature.I = CSVFeature.ConvertToFormattedString(CSVFeature.ImportDictionary("X_ORIENTATION_D"), 6)
                CSVFeature.J = CSVFeature.ConvertToFormattedString(CSVFeature.ImportDictionary("Y_ORIENTATION_D"), 6)
                CSVFeature.K = CSVFeature.ConvertToFormattedString(CSVFeature.ImportDictionary("Z_ORIENTATION_D"), 6)

                'Orientierungswerte werden gespeichert
                'Die Orientierungswerte können später beim Spiegelz. geändert werden
                CSVFeature.IUnflipped = CSVFeature.I
                ' These copies are taken before any mirroring touches I, J and K, so they keep the
                ' values as they came from the file.
                CSVFeature.JUnflipped = CSVFeature.J
                CSVFeature.KUnflipped = CSVFeature.K

                'DiameterWert
                CSVFeature.Var1 = CSVFeature.ConvertToFormattedString(CSVFeature.ImportDictionary("DIAMETER_1"), 3)
                ' Var1 takes DIAMETER_1 and Var2 takes DEPTH, both to 3 decimals; the geometry
                ' check later compares dVar1 and dVar2 against fixed limits.
                CSVFeature.Var2 = CSVFeature.ConvertToFormattedString(CSVFeature.ImportDictionary("DEPTH"), 3)

                ' When the column is absent, EwiFeatureName keeps its default UNBEKANNT, so the
                ' Select on EwiFeatureName below matches nothing and no PC-DMIS type is set.
                If CSVFeature.ImportDictionary.ContainsKey("EWI_FEATURE_NAME") Then ' Zur Kompatiblität zu aktuellen INSFiles ohne Feature Name47 Spalte
                    'Es ist mitunter erforderlich zu wissen, ob Bohrung, Tieflochbohrung, usw.
                    'Das Feld ist diesbezügl. auszuwerten. Es steht im INSFile: z.B. EWI_FEATURE_NAME;ELEMENTSITZ

                    EwiFeatureName = ENUM_EWI_FEATURE_NAME.UNBEKANNT
                    ' Each recognised name sets both enums together so they stay consistent.
                    Select Case CSVFeature.ImportDictionary("EWI_FEATURE_NAME")
                        Case "BOHRUNG"
                            EwiFeatureName = ENUM_EWI_FEATURE_NAME.BOHRUNG
                            Formelementtyp = ENUM_FORMELEMENTTYP.BOHRUNG_S1P
                        Case "ELEMENTSITZ"
                            EwiFeatureName = ENUM_EWI_FEATURE_NAME.ELEMENTSITZ
                            Formelementtyp = ENUM_FORMELEMENTTYP.ELEMENTSITZ_S1H
                        Case "ELEMENTSTIFT"
                            EwiFeatureName = ENUM_EWI_FEATURE_NAME.ELEMENTSTIFT
                            Formelementtyp = ENUM_FORMELEMENTTYP.ELEMENTSTIFT
                            ' The geometry check may overwrite the values just set, for example
                            ' turning a horizontal pin with dVar1 = 10 and dVar2 = 50 into
                            ' TIEFLOCHBOHRUNG.
                            ErmittleElementTypeÜberEigenschaften(CSVFeature)
                        ' KANALBOHRUNG is treated exactly like TIEFLOCHBOHRUNG.
                        Case "TIEFLOCHBOHRUNG", "KANALBOHRUNG"
                            EwiFeatureName = ENUM_EWI_FEATURE_NAME.TIEFLOCHBOHRUNG
                            Formelementtyp = ENUM_FORMELEMENTTYP.TIEFLOCHBOHRUNG_S1H
                            ErmittleElementTypeÜberEigenschaften(CSVFeature)
                        Case "GEWINDE"
                            EwiFeatureName = ENUM_EWI_FEATURE_NAME.GEWINDE
                            Formelementtyp = ENUM_FORMELEMENTTYP.TIEFLOCHBOHRUNG_S2H_GEWINDE
                        Case "" 'vom IPE Konverter
                            ' A non-empty thread callout makes the row a thread; otherwise only
                            ' direction and size decide, and if no rule matches the kind stays
                            ' UNBEKANNT.
                            If Not String.IsNullOrEmpty(CSVFeature.ImportDictionary("THREAD_CALLOUT")) Then
                                EwiFeatureName = ENUM_EWI_FEATURE_NAME.GEWINDE
                                Formelementtyp = ENUM_FORMELEMENTTYP.TIEFLOCHBOHRUNG_S2H_GEWINDE
                            Else
                                ErmittleElementTypeÜberEigenschaften(CSVFeature)
                            End If
                        Case Else
                            ' The exception is caught by the constructor's own Catch, so an
                            ' unknown name ends up as a message box and a feature without a
                            ' PC-DMIS type.
                            Throw New Exception($"Unbekannter Formelementtyp {CSVFeature.ImportDictionary("EWI_FEATURE_NAME")}")
                    End Select
                End If
                ' Runs after the optional mapping and geometry check, so it sees the final kind;
                ' UNBEKANNT and the implicitly numbered kinds leave the PC-DMIS fields untouched.
                Select Case EwiFeatureName
                    Case ENUM_EWI_FEATURE_NAME.BOHRUNG,
                        ENUM_EWI_FEATURE_NAME.ELEMENTSITZ,
                        ENUM_EWI_FEATURE_NAME.ELEMENTSTIFT,
                        ENUM_EWI_FEATURE_NAME.TIEFLOCHBOHRUNG,
                        ENUM_EWI_FEATURE_NAME.GEWINDE
                        CSVFeature.PCDFeatureFeatureType = CType(656, PCDLRN.OBTYPE)
                        CSVFeature.PCDFeatureBitmapSourceUri = auto_cylinder_feature
                        ' Stores the enum name as text, e.g. "TIEFLOCHBOHRUNG".
                        CSVFeature.CSVFeatureType = EwiFeatureName.ToString
                End Select
            Catch ex As Exception
                ' Shows the error with an information icon instead of rethrowing, so callers
                ' cannot detect a failed construction.
                System.Windows.MessageBox.Show(ex.Message, "oNORRALORAttributes - New()", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Information)
            End Try

        End Sub

        ''' <summary>
        ''' Reads CSVFeature (the field), not the parameter, and may overwrite EwiFeatureName and
        ''' Formelementtyp; if neither rule matches, both keep the values they had on entry.
        ''' </summary>
        Private Function ErmittleElementTypeÜberEigenschaften(_CSVFeature As ClsCSVFeature) As Boolean
            Dim _functionReturnValue As Boolean = False

            Try

                ' Tolerance for the angle checks, in the same units as the 90 and 180 they are
                ' compared with.
                Dim maxDelta As Double = 0.01

                ' Set before any check, so the result is True even if a later step throws; the
                ' constructor ignores it.
                _functionReturnValue = True
                ' Angle between the feature direction and the Z axis; about 90 means a horizontal
                ' axis, about 0 or 180 a vertical one.
                Dim Winkel1 As Double = Structures.Vektor3.WinkelZwischen(New Vektor3(0, 0, 1), CSVFeature.Vector)
                ' Example: an angle of 89.995 gives |89.995 - 90| = 0.005 < 0.01, so a feature
                ' with dVar1 = 8 and dVar2 = 40 or more becomes a deep hole.
                If System.Math.Abs(Winkel1 - 90) < maxDelta Then
                    If CSVFeature.dVar1 >= 8 AndAlso CSVFeature.dVar2 >= 40 Then 'ggf zu berücksichtigen, dass es einen Referenzstift 60mm gibt
                        EwiFeatureName = ENUM_EWI_FEATURE_NAME.TIEFLOCHBOHRUNG
                        Formelementtyp = ENUM_FORMELEMENTTYP.TIEFLOCHBOHRUNG_S1H
                    End If
                ElseIf System.Math.Abs(Winkel1 - 180) < maxDelta OrElse System.Math.Abs(Winkel1) < maxDelta Then
                    ' Example: an angle of 180 with dVar1 = 4 and dVar2 = 6 becomes an element
                    ' pin; an angle of 45 matches neither branch and changes nothing.
                    If CSVFeature.dVar1 < 5 AndAlso
                        CSVFeature.dVar2 < 10 Then
                        EwiFeatureName = ENUM_EWI_FEATURE_NAME.ELEMENTSTIFT
                        Formelementtyp = ENUM_FORMELEMENTTYP.ELEMENTSTIFT
                        ' Die Kombi Stift und TieflochMessung wird dann in SubErmittleFormelemente behandelt
                    End If
                End If
            Catch ex As Exception
                ' Builds the message box caption with NameOf, so it follows renames of the class
                ' or method.
                Dim aktMeth As String = String.Format(System.Globalization.CultureInfo.CurrentCulture,
                                                       "Class {0} - {1}()",
                                                       NameOf(oNORRALORAttributes),
                                                       NameOf(ErmittleElementTypeÜberEigenschaften))
                System.Windows.MessageBox.Show(ex.Message, aktMeth, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Information)
            End Try
            Return _functionReturnValue
        End Function 'ErmittleElementTypeÜberEigenschaften

        ''' <summary>
        ''' This and the other ICSVFeatures properties start as Nothing and must be assigned before
        ''' use.
        ''' </summary>
        Public Property SchnittpunktMitTieflochbohrungCollection As ICSVFeatures

        ''' <summary>
        ''' Both dictionaries are created empty with the object, so callers can add entries at once.
        ''' </summary>
        Public Property SchnittpunktListMitElementsitzDictionary As New Dictionary(Of String, List(Of Point))

        Public Property SchnittpunktListMitTieflochbohrungDictionary As New Dictionary(Of String, List(Of Point))

        Public Property MessungenPerTieflochbohrungCollection As ICSVFeatures

        Public Property MessbareTieflochbohrungCollection As ICSVFeatures

        Public Property ElementstiftCollection As ICSVFeatures

        Public Property SchnittpunktMitElementsitzList As List(Of Point)

        ''' <summary>
        ''' NaN marks that no angle has been computed yet.
        ''' </summary>
        Private _WinkelZuTipZweiVektor As Double = Double.NaN

        Public Property WinkelZuTipZweiVektor As Double
            Get
                Return _WinkelZuTipZweiVektor
            End Get
            Set(value As Double)
                _WinkelZuTipZweiVektor = value
                ' Notifies listeners such as a bound WPF view after each assignment, even when the
                ' value is unchanged.
                OnPropertyChanged("WinkelZuTipZweiVektor")

            End Set
        End Property

        ''' <summary>
        ''' NaN marks that no distance has been computed yet; unlike WinkelZuTipZweiVektor, it
        ''' raises no change notification.
        ''' </summary>
        Public Property AbstandZumStartPunkt As Double = Double.NaN

        ''' <summary>
        ''' Hier werden alle CSVFeature Daten aufbewahrt
        ''' </summary>
        ''' <remarks></remarks>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _CSVFeature As ClsCSVFeature

        ''' <summary>
        ''' The constructor writes these through the public properties; both start at UNBEKANNT,
        ''' which the second Select in the constructor ignores.
        ''' </summary>
        Protected _Formelementtyp As ENUM_FORMELEMENTTYP = ENUM_FORMELEMENTTYP.UNBEKANNT

        Protected _EwiFeatureName As ENUM_EWI_FEATURE_NAME = ENUM_EWI_FEATURE_NAME.UNBEKANNT

        Public Property TipVectorForMeasurement As Vektor3

        ''' <summary>
        ''' Es gibt zwei messungen in unterschied zum regulären ablauf --> spiegel ist bei bohrungsposition bei gegenläufigen bohrungen mitzuzeichnen
        ''' </summary>
        Public Property IsMessungGegenläufig As Boolean

        ''' <summary>
        ''' This and the two properties below link to related features; they are never set in this
        ''' class.
        ''' </summary>
        Public Property CorrespondentTieflochMessung As ClsCSVFeature

        Public Property CorrespondentElementsitz As ClsCSVFeature
        Public Property CorrespondentElementsitzStift As ClsCSVFeature
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _TouchDirection As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _MaterialThickness As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _IsFlipped As Boolean
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _Symmetry As Boolean

        <Browsable(False)>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _IsMeasuredFeature As Boolean
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _IsFunctionCPK As Boolean
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _IsFunctionBodyInWhite As Boolean
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _IsFunctionAlignment As Boolean
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _IsFunctionInline As Boolean
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _IsFunctionProductionRun As Boolean
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _FeatureAttributes As ClsFeatureAttributes

        ''' <summary>
        ''' Wraps the shared field that the constructor assigns directly before formatting the
        ''' values on it.
        ''' </summary>
        Public Property CSVFeature As ClsCSVFeature
            Get
                Return _CSVFeature
            End Get
            Set(value As ClsCSVFeature)
                _CSVFeature = value
            End Set
        End Property

        Public Property Formelementtyp As ENUM_FORMELEMENTTYP
            Get
                Return _Formelementtyp
            End Get
            Set(value As ENUM_FORMELEMENTTYP)
                _Formelementtyp = value
            End Set
        End Property

        Public Property EwiFeatureName As ENUM_EWI_FEATURE_NAME
            Get
                Return _EwiFeatureName
            End Get
            Set(value As ENUM_EWI_FEATURE_NAME)
                _EwiFeatureName = value
            End Set
        End Property

        Public Property TouchDirection As String
            Get
                Return _TouchDirection
            End Get
            Set(value As String)
                _TouchDirection = value
            End Set
        End Property

        Public Property MaterialThickness As String
            Get
                Return _MaterialThickness
            End Get
            Set(value As String)
                _MaterialThickness = value
            End Set
        End Property

        ''' <summary>
        ''' Reads the dictionary on every call and holds no copy, so later changes to
        ''' ImportDictionary are visible here.
        ''' </summary>
        Public ReadOnly Property FunctionalMeasureDescription As String
            Get
                Return CSVFeature.ImportDictionary("IPEGroup.Function.FunctionalMeasure.Description")
            End Get
        End Property

        Public Property IsFlipped As Boolean
            Get
                Return _IsFlipped
            End Get
            Set(value As Boolean)
                _IsFlipped = value
            End Set
        End Property

        Public Property Symmetry As Boolean
            Get
                Return _Symmetry
            End Get
            Set(value As Boolean)
                _Symmetry = value
            End Set
        End Property

        Public Property IsMeasuredFeature As Boolean
            Get
                Return _IsMeasuredFeature
            End Get
            Set(value As Boolean)
                _IsMeasuredFeature = value
            End Set
        End Property

        Public Property IsFunctionCPK As Boolean
            Get
                Return _IsFunctionCPK
            End Get
            Set(value As Boolean)
                _IsFunctionCPK = value
            End Set
        End Property

        Public Property IsFunctionBodyInWhite As Boolean
            Get
                Return _IsFunctionBodyInWhite
            End Get
            Set(value As Boolean)
                _IsFunctionBodyInWhite = value
            End Set
        End Property

        Public Property IsFunctionAlignment As Boolean
            Get
                Return _IsFunctionAlignment
            End Get
            Set(value As Boolean)
                _IsFunctionAlignment = value
            End Set
        End Property

        Public Property IsFunctionInline As Boolean
            Get
                Return _IsFunctionInline
            End Get
            Set(value As Boolean)
                _IsFunctionInline = value
            End Set
        End Property

        Public Property IsFunctionProductionRun As Boolean
            Get
                Return _IsFunctionProductionRun
            End Get
            Set(value As Boolean)
                _IsFunctionProductionRun = value
            End Set
        End Property

        Public ReadOnly Property FunctionBereich As String
            Get
                ' Like FunctionalMeasureDescription, this needs CSVFeature set and the key present
                ' in ImportDictionary.
                Return CSVFeature.ImportDictionary("IPEGroup.Function.Bereich")
            End Get
        End Property

        ''' <summary>
        ''' Hier werden Featureattribute (Scanrichtug der Formelemente bzw. Materialdicke) gespeichert
        ''' </summary>
        ''' <remarks>diese Klasse benötigt dann zusätzliches WPF GUI</remarks>
        Public Property FeatureAttributes As ClsFeatureAttributes
            Get
                Return _FeatureAttributes
            End Get
            Set(value As ClsFeatureAttributes)
                _FeatureAttributes = value
            End Set
        End Property

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Overridable so derived classes can add work around each notification.
        ''' </summary>
        Protected Overridable Sub OnPropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
