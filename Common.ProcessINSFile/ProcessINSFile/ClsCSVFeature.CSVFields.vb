Option Strict Off

Imports System.ComponentModel
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.CommonEnumerations
Imports System.Math
Imports System.Linq
Imports Common.PCDWrapper.SharedClasses
Imports Common.ProcessIPDFile.oCSVHelper
Imports Common.CommonStrings
Imports GMFeatures
Imports Common.Math.WAI
Imports System.Xml.Serialization


Namespace ProcessINSFile
    ''' <summary>
    ''' Klasse für Merkmale
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class ClsCSVFeature
        Implements ICloneable, INotifyPropertyChanged, ICSVFeature


        ''' <summary>
        ''' Assigning an MST also maps its StrategyNameInCSVFile to EnumVWMP through the case list
        ''' below.
        ''' </summary>
        Public Property MST As oCSV_MST
            Get
                Return _MST
            End Get
            Set(ByVal value As oCSV_MST)
                _MST = value

                If value IsNot Nothing Then

                    ' Names outside this list, and a Nothing value, leave EnumVWMP as it was.
                    ' Assigning a new MST therefore does not reset a mapping made by an earlier
                    ' one.
                    Select Case value.StrategyNameInCSVFile
                        Case "TELRILIN_CA"
                            Me.EnumVWMP = ENUM_VWMP.CA
                        Case "TELRILIN_CB"
                            Me.EnumVWMP = ENUM_VWMP.CB
                        Case "TELRILIN_CK"
                            Me.EnumVWMP = ENUM_VWMP.CK
                        Case "TELRILIN_DG"
                            Me.EnumVWMP = ENUM_VWMP.DG
                        Case "TELRILIN_DH"
                            Me.EnumVWMP = ENUM_VWMP.DH
                        Case "TELRILIN_DK"
                            Me.EnumVWMP = ENUM_VWMP.DK
                        Case "TELRILIN_EG"
                            Me.EnumVWMP = ENUM_VWMP.EG
                        Case "TELRILIN_EH"
                            Me.EnumVWMP = ENUM_VWMP.EH
                        Case "TELRILIN_EK"
                            Me.EnumVWMP = ENUM_VWMP.EK
                        Case "TELRILIN_GA"
                            Me.EnumVWMP = ENUM_VWMP.GA
                        Case "TELRILIN_GB"
                            Me.EnumVWMP = ENUM_VWMP.GB
                        Case "TELRILIN_GK"
                            Me.EnumVWMP = ENUM_VWMP.GK
                        Case "TELRILIN_HA"
                            Me.EnumVWMP = ENUM_VWMP.HA
                        Case "TELRILIN_HB"
                            Me.EnumVWMP = ENUM_VWMP.HB
                        Case "TELRILIN_HK"
                            Me.EnumVWMP = ENUM_VWMP.HK
                        Case "TELRILIN_IG"
                            Me.EnumVWMP = ENUM_VWMP.IG
                        Case "TELRILIN_IH"
                            Me.EnumVWMP = ENUM_VWMP.IH
                        Case "TELRILIN_II"
                            Me.EnumVWMP = ENUM_VWMP.II
                        Case "TELRILIN_IK"
                            Me.EnumVWMP = ENUM_VWMP.IK


                    End Select
                End If

            End Set
        End Property

        ''' <summary>
        ''' The field is excluded from binary serialization, so an instance restored that way has
        ''' MST Nothing.
        ''' </summary>
        <NonSerialized()> _
        Private _MST As oCSV_MST

        Public Property TXT As CSV_TXT Implements ICSVFeature.TXT

            Get
                Return Me._TXT
            End Get
            Set(ByVal value As CSV_TXT)
                Me._TXT = value
            End Set
        End Property
        ''' <summary>
        ''' TG-Satz; Toleranzgruppe in Kombination mit dem MP-Satz (siehe Tabelle 3-5)
        ''' </summary>
        ''' <remarks>
        ''' Diese Eigenschaft wird nicht weiter verwendet, da die zugehörige Permodell-Datei stark veraltet und unüersichtlich ist.
        ''' </remarks>
        Public Property TG As CSV_TG


        Public Property OutputFlags As TG_OutputFlags


        ''' <summary>
        ''' TOL-Satz : Ordinate Summenmaß
        ''' Auf Tabelle 3-6 und Tabelle 3-7
        ''' </summary>
        ''' <remarks></remarks>
        Public Property TOL As CSV_TOL

        Public Property OPR As CSV_OPR
        Public Property MP As String
            Get
                'Wenn das MP-Satz leer ist, wird versucht, die Merkmalsbezeichnung zu prüfen.
                'Ist die Merkmalsbezeichnesung so aufgeteilt, dass sie mit CA,CB,CK,DG,DH, DK,EG, EH,EK,GA,GB,GK,HA,HB, JA, JB, JK,KA, KB, KK endet , wird
                'diese vermutlich als MP interpretiert
                If _MP Is Nothing AndAlso Not ID Is Nothing Then
                    ' The fallback applies only while _MP is Nothing; an empty string counts as
                    ' set and is returned as is. A 14-character ID yields its last two characters,
                    ' and other lengths return Nothing.
                    If ID.Length = 14 Then
                        Return ID.Substring(12, 2)
                    End If
                End If

                Return _MP
            End Get
            Set(value As String)

                _MP = value
            End Set
        End Property

        Public Property IsSetMember As Boolean


        Public ReadOnly Property IsKonturPunkt As Boolean
            Get
                ' This is recomputed on every read. Either an MST strategy name matching "TELRILIN_B*"
                ' or an MP starting with "B" makes it True, and neither check can reset the other.
                ' Reading MP here may itself derive MP from a 14-character ID.
                _IsKonturPunkt = False
                If Me.MST IsNot Nothing Then
                    If Me.MST.StrategyName Like "TELRILIN_B*" Then
                        _IsKonturPunkt = True
                    End If
                End If

                ' This goes through the MP getter, so an unset MP can still come from the last two
                ' characters of a 14-character ID.
                If MP IsNot Nothing Then
                    If Me.MP.StartsWith("B") Then
                        _IsKonturPunkt = True
                    End If
                End If

                Return _IsKonturPunkt
            End Get

        End Property

        Public Property IsLangesLangloch As Boolean
            Get
                Return Me._IsLangesLangloch
            End Get
            Set(ByVal value As Boolean)
                Me._IsLangesLangloch = value
            End Set
        End Property



        Public Property IsLangesRechteckloch As Boolean
            Get
                Return Me._IsLangesRechteckloch
            End Get
            Set(value As Boolean)
                Me._IsLangesRechteckloch = value
            End Set
        End Property

        Public Property IsDurchmesserGGZehn As Boolean
            Get
                Return _IsDurchmesserGGZehn
            End Get
            Set(value As Boolean)
                _IsDurchmesserGGZehn = value
            End Set
        End Property


        Public Property IsMarkedForMirror As Boolean
            Get
                Return Me._IsMarkedForMirror

            End Get
            Set(value As Boolean)
                Me._IsMarkedForMirror = value
            End Set
        End Property

        Public Property IsIXVIVANMeasuredFeature As Boolean
            Get
                Return Me._IsIXVIVANMeasuredFeature

            End Get
            Set(value As Boolean)
                Me._IsIXVIVANMeasuredFeature = value
            End Set
        End Property

        Public Property IsUpdateInCADCoordinates As Boolean
            Get
                Return Me._IsUpdateInCADCoordinates
            End Get
            Set(value As Boolean)
                Me._IsUpdateInCADCoordinates = value
            End Set
        End Property

        Public Property Normteil As Normteil
            Get
                Return _Normteil
            End Get
            Set(value As Normteil)
                Me._Normteil = value

            End Set
        End Property

        Public Property ReasonWhyTheCSVFeatureDidntImport As String
            Get
                Return _ReasonWhyTheCSVFeatureDidntImport
            End Get
            Set(value As String)
                _ReasonWhyTheCSVFeatureDidntImport = value
            End Set
        End Property

        Public Property RowIndexInGrid As Integer
            Get
                Return _RowIndexInGrid
            End Get
            Set(value As Integer)
                _RowIndexInGrid = value
            End Set
        End Property

        Public Property TELRILIN_ZZ As TELRILIN_ZZ


        ''' <summary>
        ''' The hierarchic concept for measuring the contour DMS features just like in the CMM Scenario:
        ''' A DMS BMWIPLxx feature may hold various BMWIPP features, like BMWIPPLxx-01 and BMWIPPLxx-02 for eg.
        ''' </summary>
        ''' <remarks>As expected the 'L' or 'H' designation appears in the name of both the IPDFeature and its child BMWIPP CSVFeature. If you open the original permodel.ins, you'd notice
        ''' that these two are also nothing but the VPNames for two different features at the same position. 
        ''' </remarks>
        Public Property MissingReferenceFeatures As MissingReferenceFeatures

        Public ReadOnly Property VWMP As String Implements ICSVFeature.VWMP

            Get
                Dim VWMPValue As String = String.Empty
                If (Me.CSVFeatureName Is Nothing) Then
                    Return VWMPValue
                Else
                    ' Lengths 14 and above take the two characters at index 12 and 13, which are
                    ' the last two only when the length is exactly 14. Lengths 5 to 13 take the
                    ' last two characters, and lengths 0 to 4 return an empty string.
                    If (Me.CSVFeatureName.Length > 13) Then
                        ' This part must be executed for the feature name of BMWIPL0008-01-01F01M01
                        Return Me.CSVFeatureName.Substring(12, 2)
                    Else
                        If (Me.CSVFeatureName.Length > 4) Then
                            ' This part must be executed for the feature name of GF01-01-01L-001
                            Return Me.CSVFeatureName.Substring(Me._CSVFeatureName.Length - 2, 2)
                        End If
                    End If
                End If
                Return VWMPValue
            End Get

        End Property

        Public ReadOnly Property TELRILIN_Messprinzip As String


            Get
                Dim Messprinzip As String = String.Empty
                If (MST IsNot Nothing) Then
                    ' Get the name of the Messtrategy from CSV File
                    Dim tmpMessprinzip As String = MST.StrategyNameInCSVFile

                    ' Check if this Teiel directive will be a gemessenes Merkmal or a Punkt des Schnittpunktes
                    If (tmpMessprinzip IsNot Nothing) Then
                        ' Only a strategy name starting with "TELRILIN_" gives a value, and Replace
                        ' removes every "TELRILIN_" in it, not only the prefix. When MST is set but its
                        ' name lacks the prefix, the result is empty and the feature name is not
                        ' used as a fallback.
                        If tmpMessprinzip.StartsWith("TELRILIN_") Then
                            tmpMessprinzip = MST.StrategyNameInCSVFile.Replace("TELRILIN_", "")
                            Messprinzip = tmpMessprinzip
                        End If
                    End If
                Else
                    If (CSVFeatureName IsNot Nothing) Then
                        ' Without MST, only a 14-character name yields its last two characters;
                        ' all other cases return an empty string.
                        If (CSVFeatureName.Length = 14) Then
                            Messprinzip = CSVFeatureName.Substring(12, 2)
                        End If
                    End If
                End If
                Return (Messprinzip)
            End Get
        End Property

        Public Property XMLPostFix As String
            Get
                Return Me._XMLPostfix
            End Get
            Set(ByVal value As String)
                Me._XMLPostfix = value
            End Set
        End Property

        Public ReadOnly Property FeatureLabel As ClsFeatureLabel
            Get
                ' Once created, the label is cached and reused, so later changes to CSVFeatureName
                ' or to the company setting are not reflected. Cases that return Nothing are not
                ' cached and are evaluated again on the next read.
                If (_FeatureLabel IsNot Nothing) Then
                    Return (_FeatureLabel)
                End If


                If (Parent IsNot Nothing) Then
                    Select Case Parent.CSVSettings.Firma
                        Case ENUM_COMPANIES.IXVIVAN, ENUM_COMPANIES.PSA, ENUM_COMPANIES.Volkswagen
                            ' IXVIVAN_IPP is IXVIVAN: a feature read from an IPP CSV gets the IPP label.
                            If Me.ImportType = ENUM_IMPORT_FROM.BMWIPP Then
                                'Die Merkmalsbezeichnung BMWIPP0012-01F01D01 mit der Emulation IXVIVAN Iad Iae Iaz
                                'Die Merkmalsbezeichnung BMWIPPL0014-01F01K01 mit der Emulation IXVIVAN Lad Lae Laz
                                'Die Merkmalsbezeichnung BMWIPPL0020-01F01M01 mit der Emulation IXVIVAN Lad Lae Laz
                                ' The IXVIVAN-IPL and IXVIVAN-IPH features shall be emulated ALWAYS as GROUP features in Inspection Plan
                                If (Me.IppDmsFeature IsNot Nothing) Then
                                End If
                                ' IXVIVAN_IPP features always get a GROUP label with the "BMWIPP" prefix,
                                ' whatever IppDmsFeature returns.
                                _FeatureLabel = New ClsFeatureLabel("BMWIPP", Me.CSVFeatureName, "GROUP")
                            ElseIf (Me.IsHilfspunkt) Then
                                ' Auxiliary points get no label, and the Nothing is returned before
                                ' the cache is filled.
                                Return (Nothing)
                            Else
                                Dim Len As Integer = Me.CSVFeatureName.Length
                                ' CSVFeatureName must be set here, since its Length is read before
                                ' the label is built.
                                _FeatureLabel = New ClsFeatureLabel("", Me.CSVFeatureName, "TELRILIN")

                            End If
                    End Select
                End If

                Return _FeatureLabel

            End Get


        End Property

        Public Property PCDFeatureBitmapSourceUri As Uri Implements ICSVFeature.PCDFeatureBitmapSourceUri

        Public Property PCDFeatureTypePicture As Drawing.Bitmap Implements ICSVFeature.PCDFeatureTypePicture

        Public Overridable Property PCDFeatureFeatureType As PCDLRN.OBTYPE Implements ICSVFeature.PCDFeatureFeatureType
            Get
                Return Me._PCDFeatureType
            End Get
            Set(value As PCDLRN.OBTYPE)
                Me._PCDFeatureType = value
            End Set
        End Property



        Public Overridable Property CSVFeatureName() As String

            Get

                Return Me._CSVFeatureName

            End Get

            Set(ByVal value As String)

                Me._CSVFeatureName = value

                ' The MP is derived here only if Parent is already set when the name is assigned,
                ' and only for IXVIVAN, PSA and Volkswagen settings. A name assigned before the parent
                ' is attached leaves _MP untouched. For those companies the value must not be
                ' Nothing, since its Length is read.
                If (Not (Me.Parent Is Nothing)) Then

                    Select Case Me.Parent.CSVSettings.Firma

                        Case ENUM_COMPANIES.IXVIVAN, ENUM_COMPANIES.PSA, ENUM_COMPANIES.Volkswagen

                            If (value.Length = 14) Then
                                ' A 14-character name overwrites any MP set earlier with its last
                                ' two characters (indexes 12 and 13). Any other length keeps the
                                ' previous MP.
                                Me.MP = value.Substring(12, 2)
                            End If

                    End Select


                End If


            End Set


        End Property

        ''' <summary>
        ''' ID reads and writes the same field as CSVFeatureName, but without the MP derivation done
        ''' in that setter. A name set through ID reaches MP only through the fallback in the MP
        ''' getter.
        ''' </summary>
        Public Overridable Property ID As String Implements ICSVFeature.ID
            Get
                Return Me._CSVFeatureName
            End Get
            Set(value As String)
                Me._CSVFeatureName = value
            End Set
        End Property


        Public ReadOnly Property IDFullNameInPP As String
            Get
                Dim FN As String = String.Empty
                Try
                    ' Features written as ESF are addressed as an item of a container:
                    ' "<container>.ITEM[<name>]". The container is OPR.Name when the feature is
                    ' measured inside a contour point, otherwise the feature's own name, e.g. "A1"
                    ' gives "A1.ITEM[A1]". OPR must then be set.
                    If Not IsWrittenAs Is Nothing AndAlso IsWrittenAs.IsESF Then
                        If IsMeasuredAsFeatureInsideAContourPoint Then
                            FN = Me.OPR.Name & ".ITEM[" & Me.CSVFeatureName & "]"
                        Else
                            FN = Me.CSVFeatureName & ".ITEM[" & Me.CSVFeatureName & "]"
                        End If
                    Else
                        ' With no IsWrittenAs, or a non-ESF one, the plain feature name is used.
                        FN = Me.CSVFeatureName
                    End If
                Catch ex As Exception
                    ' An exception is shown in a message box and does not propagate. The caller
                    ' receives whatever FN held at that point, usually an empty string.
                    System.Windows.MessageBox.Show(ex.Message, "ClsCSVFeature - IDFullNameInPP()", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning)
                End Try

                Return FN
            End Get

        End Property
        ''' <summary>
        ''' Unlike the parameterless overload, this one takes the ESF form from the command found in
        ''' the measuring program, not from IsWrittenAs. When no command with the searched name
        ''' exists, the result is an empty string.
        ''' </summary>
        Public ReadOnly Property IDFullNameInPP(ByVal Cmds As PCDLRN.Commands) As String

            Get
                Dim ft As PCDLRN.Command
                Dim FN As String = String.Empty
                Try
                    ' Das Berechnungsmerkmal, welches so benannt wurde, dass es auch als Namen für das Merkmal, das einen Schnittpunkt enthält, gebrauchst wirf, finden
                    ' Dies kann passieren, wenn dieses Berechnungsmerkmal als zusätzliches Element in der Messstrategie noch benötigt wird. Z.B H0316-01

                    Dim SearchName As String = Me.CSVFeatureName

                    ' get the MST Name from the M the current feature is assigned to
                    Dim MSTName As String = Me.GetMessStrategyName()
                    Select Case Me.VWMP
                        ' For VWMP "VC" the search stays on the feature's own name, even when the
                        ' feature is measured inside a contour point.
                        Case "VC" ' die Messgröße, die als Rundheitsmerkmal gemessen  werden muss enthield den Namen der Kontur. Unbedingt korrigieren
                            ' Durchmesserlänge darf nur durch Abstand bemessen werden. Das ist im Rundheit dann nicht
                        Case Else
                            If Me.IsMeasuredAsFeatureInsideAContourPoint Then
                                SearchName = Me.OPR.Name
                            End If
                    End Select

                    ft = Cmds.Item(SearchName)

                    ' A missing command leaves FN empty; callers must treat the empty string as
                    ' not found.
                    If Not ft Is Nothing Then
                        ' Now check if the Feature 'ft'   is an ES type or not.
                        If VerifyIf.IsESFeatureForVW(ft) Then
                            If Me.IsMeasuredAsFeatureInsideAContourPoint Then
                                FN = Me.OPR.Name & ".ITEM[" & Me.CSVFeatureName & "]"
                                ' This is the same value the fall-through would return; the early
                                ' exit only skips the remaining branches.
                                Return FN
                            Else
                                FN = Me.CSVFeatureName & ".ITEM[" & Me.CSVFeatureName & "]"
                            End If
                        Else
                            FN = Me.CSVFeatureName
                        End If

                    End If
                Catch ex As Exception
                    System.Windows.MessageBox.Show(ex.Message, "ClsCSVFeature - IDFullNameInPP()", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning)
                End Try

                Return FN
            End Get
        End Property
        Public Overridable Property CSVFeatureType() As String

        Public Property FeatureData As MathData
            Get
                Return Me._FeatureData
            End Get
            Set(ByVal value As MathData)
                Me._FeatureData = value
            End Set
        End Property

        Public Property X() As String

            Get
                Return Me._X
            End Get

            Set(ByVal value As String)
                Me._X = value
                ' This keeps the string and its numeric copy in FeatureData in step. Replacing
                ' FeatureData later does not update the strings X, Y and Z, and the numeric value
                ' follows ConvertToDouble rather than the implicit conversion used by dVar1 or
                ' dThick.
                Me._FeatureData.XYZ.X = ConvertToDouble(value)
            End Set
        End Property

        Public Property Y() As String

            Get
                Return Me._Y
            End Get

            Set(ByVal value As String)

                Me._Y = value
                Me._FeatureData.XYZ.Y = ConvertToDouble(value)
            End Set
        End Property
        Public Property Z() As String

            Get
                Return Me._Z
            End Get

            Set(ByVal value As String)

                Me._Z = value
                Me._FeatureData.XYZ.Z = ConvertToDouble(value)
            End Set
        End Property
        Public ReadOnly Property IJK As Common.Math.WAI.Vektor3
            Get
                Return (New Common.Math.WAI.Vektor3(Me.dI, Me.dJ, Me.dK))
            End Get
        End Property

        Public ReadOnly Property IJKUnflipped As Common.Math.WAI.Vektor3
            Get
                Return (New Common.Math.WAI.Vektor3(Me.dIUnflipped, Me.dJUnflipped, Me.dKUnflipped))
            End Get
        End Property
        Public Property I As String
            Get
                Return Me._I
            End Get
            Set(ByVal value As String)
                ' Unlike X, Y, Z, I1 to K2 and the three unflipped direction values, the I, J and
                ' K setters do not touch FeatureData. FeatureData.IJK is filled only from
                ' IUnflipped, JUnflipped and KUnflipped.
                Me._I = value
            End Set
        End Property
        Public Property J As String

            Get
                Return Me._J
            End Get
            Set(value As String)
                Me._J = value
            End Set
        End Property
        Public Property K As String

            Get
                Return Me._K
            End Get
            Set(value As String)
                Me._K = value
            End Set
        End Property
        Public Property Attr1 As String
            Get
                Return Me._Attr1
            End Get
            Set(value As String)
                Me._Attr1 = value
            End Set
        End Property
        Public Property Var1 As String
            Get
                Return Me._Var1
            End Get
            Set(value As String)
                Me._Var1 = value
            End Set
        End Property

        Public ReadOnly Property dVar1 As Double

            Get
                Dim dValue As Double = Double.NaN
                If Not String.IsNullOrEmpty(Me.Var1) Then
                    ' Var1 is converted implicitly under Option Strict Off. Empty or Nothing gives
                    ' NaN, and text that is not a number throws InvalidCastException instead of
                    ' returning NaN.
                    dValue = Me.Var1
                End If
                Return dValue
            End Get

        End Property

        Public Property Var2 As String
            Get
                Return Me._Var2
            End Get
            Set(value As String)
                Me._Var2 = value
            End Set
        End Property

        Public ReadOnly Property dVar2 As Double

            Get
                Dim dValue As Double = Double.NaN
                If Not String.IsNullOrEmpty(Me.Var2) Then
                    ' This follows the same rule as dVar1: empty gives NaN and non-numeric text
                    ' throws.
                    dValue = Me.Var2
                End If
                Return dValue
            End Get
        End Property
        Public Property I1 As String

            Get
                Return Me._I1
            End Get
            Set(value As String)


                Me._I1 = value
                Me._FeatureData.IJK_1.I = ConvertToDouble(value)
            End Set
        End Property

        Public Property J1 As String

            Get
                Return Me._J1
            End Get
            Set(value As String)

                Me._J1 = value
                Me._FeatureData.IJK_1.J = ConvertToDouble(value)
            End Set
        End Property

        Public Property K1 As String

            Get
                Return Me._K1
            End Get
            Set(value As String)

                Me._K1 = value
                Me._FeatureData.IJK_1.K = ConvertToDouble(value)
            End Set
        End Property


        Public Property Orient As String
            Get
                Return Me._Orient
            End Get
            Set(value As String)
                Me._Orient = value
            End Set
        End Property
        Public Property TOLName As String
            Get
                Return Me._TOLName
            End Get
            Set(value As String)
                Me._TOLName = value
            End Set
        End Property
        Public Property Layer As String Implements ICSVFeature.Layer
            Get
                Return Me._Layer
            End Get
            Set(value As String)
                Me._Layer = value
            End Set
        End Property

        Public ReadOnly Property IsOddLayerDefined As Boolean
            Get
                ' An empty or non-numeric Layer falls through to the default False. CInt rounds
                ' half to even before the parity test, so "2.5" becomes 2 and "3.5" becomes 4, and
                ' both count as even. A negative odd value such as "-3" gives -3 Mod 2 = -1, which
                ' is not above 0, so it is also False.
                If Not String.IsNullOrEmpty(Layer) Then
                    If (IsNumeric(Layer)) Then
                        If (CInt(Layer) Mod 2 > 0) Then
                            Return True
                        Else
                            Return False
                        End If
                    End If
                End If

            End Get

        End Property


        Public ReadOnly Property dThick As Double

            Get
                Dim Thick As Double = Double.NaN
                If Not String.IsNullOrEmpty(Me.Thick) Then
                    ' This follows the same rule as dVar1: empty gives NaN and non-numeric text
                    ' throws. FeatureData.Thick is filled separately by ConvertToDouble in the
                    ' Thick setter.
                    Thick = Me.Thick
                End If
                Return Thick
            End Get
        End Property

        Public Property Thick As String

            Get
                Return Me._Thick
            End Get
            Set(value As String)

                Me._Thick = value
                Me._FeatureData.Thick = ConvertToDouble(value)
            End Set
        End Property

        Public Property ZGS As String

            Get
                Return Me._ZGS
            End Get
            Set(value As String)
                Me._ZGS = value
            End Set
        End Property
        Public Property Rad As String

            Get
                Return Me._Rad
            End Get
            Set(value As String)
                Me._Rad = value
            End Set
        End Property
        Public Property TXTName As String

            Get
                Return Me._TXTName
            End Get
            Set(value As String)
                Me._TXTName = value
            End Set
        End Property

        Public Property MSTName As String

            Get
                Return Me._MSTName
            End Get
            Set(value As String)
                Me._MSTName = value
            End Set
        End Property


        Public Property FlangeRadius As String
            Get
                Return Me._FlangeRadius
            End Get
            Set(value As String)
                Me._FlangeRadius = value
            End Set
        End Property
        Public Property FlangeHeight As String
            Get
                Return Me._FlangeHeight
            End Get
            Set(value As String)
                Me._FlangeHeight = value
            End Set
        End Property


        Public Overridable Property LanromexIDAttributes() As ClsLanromexIDAttributes

            Get
                Return Me._LanromexIDAttributes
            End Get
            Set(ByVal value As ClsLanromexIDAttributes)
                Me._LanromexIDAttributes = value
            End Set
        End Property

        Public Overridable Property TorlaRiaIDAttributes() As oTorlaRiaIDAttributes
            Get

                Return Me._TorlaRiaIDAttributes

            End Get

            Set(ByVal value As oTorlaRiaIDAttributes)

                Me._TorlaRiaIDAttributes = value

            End Set
        End Property

        ''' <summary>
        ''' Eigenschaft zur Ablage von IXVIVAN spezifischen Attributen Ia6e und Ii21
        ''' Siehe Dokument 832410
        ''' </summary>
        Public Overridable Property IXVIVANAttributes As ClsIXVIVANAttributes

        Public Overridable Property NorralorAttributes As oNORRALORAttributes Implements ICSVFeature.NorralorAttributes

        Public Property I2 As String

            Get
                Return Me._I2
            End Get
            Set(value As String)

                Me._I2 = value
                Me._FeatureData.IJK_2.I = ConvertToDouble(value)
            End Set
        End Property

        Public Property J2 As String

            Get
                Return Me._J2
            End Get
            Set(value As String)

                Me._J2 = value
                Me._FeatureData.IJK_2.J = ConvertToDouble(value)
            End Set
        End Property

        Public Property K2 As String

            Get
                Return Me._K2
            End Get
            Set(value As String)

                Me._K2 = value
                Me._FeatureData.IJK_2.K = ConvertToDouble(value)
            End Set

        End Property

        Public Property IUnflipped As String
            Get
                If (String.IsNullOrEmpty(Me._IUnflipped)) Then
                    Me._IUnflipped = Me.I
                End If

                Return Me._IUnflipped
            End Get
            Set(ByVal value As String)
                Me._IUnflipped = value
                Me._FeatureData.IJK.I = ConvertToDouble(value)
                ' The notification names dIUnflipped, not IUnflipped, so bindings to the string
                ' property are not refreshed by this setter; the same holds for J and K.
                OnPropertyChanged("dIUnflipped")
            End Set
        End Property

        Public Property JUnflipped As String
            Get

                If (String.IsNullOrEmpty(Me._JUnflipped)) Then
                    Me._JUnflipped = Me.J
                End If

                Return Me._JUnflipped
            End Get
            Set(value As String)
                _JUnflipped = value
                Me._FeatureData.IJK.J = ConvertToDouble(value)
                OnPropertyChanged("dJUnflipped")
            End Set
        End Property


        Public Property KUnflipped As String
            Get
                ' Es ist möglich, dass ein Merkmal nur in einer x-richtung bemessen werden soll. z.B Fenestr Fake oder Dreibohrraster - ES
                ' Dann ist bei rechnung das Kunflupped = k. Soll zum IPP-File geschrieben werden, muss Kunflupped=kunflipped sein, da es vergessen wurde darüber neu zu entscheiden

                If (String.IsNullOrEmpty(Me._KUnflipped)) Then
                    Me._KUnflipped = Me.K
                End If

                Return Me._KUnflipped
            End Get
            Set(value As String)
                _KUnflipped = value
                Me._FeatureData.IJK.K = ConvertToDouble(value)
                OnPropertyChanged("dKUnflipped")
            End Set
        End Property


        Public Property I1Unflipped As String
            Get

                If (String.IsNullOrEmpty(Me._I1Unflipped)) Then
                    Me._I1Unflipped = Me.I1
                End If

                Return Me._I1Unflipped
            End Get
            Set(value As String)
                ' Unlike IUnflipped, this setter does not write FeatureData; FeatureData.IJK_1
                ' follows the I1 setter. The same holds for the J1, K1, I2, J2 and K2 unflipped
                ' values.
                Me._I1Unflipped = value
            End Set
        End Property


        Public Property J1Unflipped As String
            Get

                If (String.IsNullOrEmpty(Me._J1Unflipped)) Then
                    Me._J1Unflipped = Me.J1
                End If

                Return Me._J1Unflipped
            End Get
            Set(value As String)
                _J1Unflipped = value
            End Set
        End Property


        Public Property K1Unflipped As String
            Get

                If (String.IsNullOrEmpty(Me._K1Unflipped)) Then
                    Me._K1Unflipped = Me.K1
                End If

                Return Me._K1Unflipped
            End Get
            Set(value As String)
                _K1Unflipped = value
            End Set
        End Property

        Public Property I2Unflipped As String
            Get

                If (String.IsNullOrEmpty(Me._I2Unflipped)) Then
                    Me._I2Unflipped = Me.I2
                End If

                Return Me._I2Unflipped
            End Get
            Set(value As String)
                Me._I2Unflipped = value
            End Set
        End Property


        Public Property J2Unflipped As String
            Get

                If (String.IsNullOrEmpty(Me._J2Unflipped)) Then
                    Me._J2Unflipped = Me.J2
                End If

                Return Me._J2Unflipped
            End Get
            Set(value As String)
                _J2Unflipped = value
            End Set
        End Property


        Public Property K2Unflipped As String
            Get
                If (String.IsNullOrEmpty(Me._K2Unflipped)) Then
                    Me._K2Unflipped = Me.K2
                End If

                Return Me._K2Unflipped
            End Get
            Set(value As String)
                Me._K2Unflipped = value
            End Set
        End Property

        ''' <summary>
        ''' Eigenschaft, in der der Richtungsvektor gespeichert wird
        ''' </summary>
        ''' <remarks>Dient der Darstellung der Messaufgabe als Linie am CAD-Modell</remarks>
        Private _VectorUnflipped As Common.Math.WAI.Vektor3
        Public ReadOnly Property VectorUnflipped As Common.Math.WAI.Vektor3
            Get

                ' Reading the three unflipped getters here latches their fallback copies from I, J
                ' and K. The strings are passed to IJK through implicit conversion under Option
                ' Strict Off, so non-numeric text throws.
                _VectorUnflipped.IJK(Me.IUnflipped, Me.JUnflipped, Me.KUnflipped)
                Return Me._VectorUnflipped
            End Get
        End Property

        Public Property MeasuringTask As String
            Get
                Return Me._MeasuringTask
            End Get
            Set(value As String)
                Me._MeasuringTask = value
            End Set
        End Property

        Public Property DirectionOfCheck As String

            Get
                Return Me._DirectionOfCheck

            End Get

            Set(ByVal value As String)

                Me._DirectionOfCheck = value

            End Set

        End Property


        Public Property IsSymmetriepunktFeature As Boolean

            Get
                Return Me._IsSymmetriepunktFeature

            End Get

            Set(ByVal value As Boolean)

                Me._IsSymmetriepunktFeature = value

            End Set

        End Property


        Public Property SymmetriepunktIndex As Integer
            Get
                Return _SymmetriepunktIndex
            End Get
            Set(value As Integer)
                _SymmetriepunktIndex = value
            End Set
        End Property

        Public Property IsWrittenAlready As Boolean Implements ICSVFeature.IsWrittenAlready
            Get
                Return Me._IsWrittenAlready

            End Get
            Set(value As Boolean)
                Me._IsWrittenAlready = value
            End Set
        End Property

        Public Property IsFeatureWrittenAsPCDAutoFeature As Boolean
            Get
                Return (Me._IsFeatureWrittenAsPCDAutoFeature)
            End Get
            Set(value As Boolean)
                Me._IsFeatureWrittenAsPCDAutoFeature = value
            End Set
        End Property

        Public Property IsSymmetrical As Boolean Implements ICSVFeature.IsSymmetrical
            Get
                ' automatic setting of the feature's symmetry.If the 7th numeric field is odd its is symetric else if its even then its asymetric
                If Not String.IsNullOrEmpty(Layer) Then
                    ' A non-empty Layer always overrides the stored flag, so the setter only has
                    ' effect while Layer is empty. CDbl does not round: "2.5" Mod 2 = 0.5 gives
                    ' True, and "-3" Mod 2 = -1 gives True, both of which IsOddLayerDefined
                    ' reports as False. Non-numeric text throws InvalidCastException.
                    If (CDbl(Layer) Mod 2 = 0) Then
                        Return False
                    Else
                        Return True
                    End If


                Else
                    ' The stored flag is used only while Layer is empty.
                    Return Me._IsSymmetrical
                End If

            End Get
            Set(value As Boolean)
                Me._IsSymmetrical = value
            End Set
        End Property


        Public Property IsReferencedByZZ As Boolean Implements ICSVFeature.IsReferencedByZZ
            Get
                Return (Me._IsReferencedByZZ)
            End Get
            Set(value As Boolean)
                Me._IsReferencedByZZ = value
            End Set
        End Property

        ''' <summary>
        ''' Needed when as a feature collection is the referenced feature and should be referenced by more than one feature
        ''' </summary>
        ''' <remarks>Used in the Lanromex ES features like RTSP/RTSK.
        ''' SHOULD NOT BE CONFUSED with the case where a feature should reference more than one feature, like CD, AK, etc
        ''' Also the TELRILIN_ZZ property is completely different from this. It is only needed when a TELRILIN_ZZ macro is created for a part. see documentation for details
        ''' </remarks>
        Public Property ReferencedZZCSVFeatures As List(Of ICSVFeature) Implements ICSVFeature.ReferencedZZCSVFeatures

        Public Property IsFlipped As Boolean
            Get
                Return (Me._IsFlipped)
            End Get
            Set(value As Boolean)
                Me._IsFlipped = value
            End Set
        End Property


        Public Property MeasureDepth As Double
            Get
                Return (Me._MeasureDepth)
            End Get
            Set(value As Double)
                Me._MeasureDepth = value
            End Set
        End Property


        Public ReadOnly Property LochSuchlauftiefe As Double
            Get

                ' 0.3 applies when there are no settings, or when the mode is none of the three
                ' below.
                Dim Laenge As Double = 0.3
                If Me.CSVSettings IsNot Nothing Then
                    Select Case Me.CSVSettings.LochSuchlauftiefeModus
                        Case oCSVSettings.ENUM_LOCHSUCHLAUFTIEFE.FEATURE_OFFSET
                            ' MeasureDepth is used as stored, including 0 when it was never set.
                            Laenge = Me.MeasureDepth
                        Case oCSVSettings.ENUM_LOCHSUCHLAUFTIEFE.USER_DEFINED
                            Laenge = Me.CSVSettings.BenutzerDefinierteLochSuchlauftiefe
                        Case oCSVSettings.ENUM_LOCHSUCHLAUFTIEFE.DREI_FUENF
                            ' This is a fixed depth of 3.5, independent of the feature.
                            Laenge = 3.5
                    End Select

                End If

                Return Laenge
            End Get
        End Property

        Public Property MeasureDepth_LageErkennung As Double
            Get
                Return (Me._MeasureDepth_LageErkennung)
            End Get
            Set(value As Double)
                Me._MeasureDepth_LageErkennung = value
            End Set
        End Property


        Public Property MeasureSpacer As Double
            Get
                Return (Me._MeasureSpacer)
            End Get
            Set(value As Double)
                Me._MeasureSpacer = value
            End Set
        End Property

        Public Property IsAlreadyPresentInPP As Boolean Implements ICSVFeature.IsAlreadyPresentInPP

            Get
                Return Me._IsAlreadyPresentInPP
            End Get
            Set(value As Boolean)
                Me._IsAlreadyPresentInPP = value
            End Set
        End Property

        ''' <summary>
        ''' Flag ein, das anzeigt, ob das Merkmal bereits teilweise im PP vorhanden ist
        ''' </summary>
        ''' <remarks>Wird benötigt, wenm cih nur das ein Element einer Gemessenes Merkmal im PP habe, y.B die Anzahl der Punkte oder der obere Durchmesser einer Rundheit-Messaufgabe
        ''' Diese Eigenschaft ist für die VW-Vergleich unbedingt benötigt. Das Arbeiten der Datenbasis sehr vereinfacht</remarks>
        <XmlIgnore()>
        Public Property IsAlreadyPresentPartially As Boolean Implements ICSVFeature.IsAlreadyPresentPartially
            Get
                Return _IsAlreadyPresentPartially
            End Get
            Set(value As Boolean)
                _IsAlreadyPresentPartially = value
                ' Unlike most flags in this class, changes here raise PropertyChanged. The
                ' property is excluded from XML serialization, so it is False after
                ' deserialization through XmlSerializer.
                OnPropertyChanged("IsAlreadyPresentPartially")
            End Set
        End Property

        Public Property IsIncompletelyDefined As Boolean Implements ICSVFeature.IsIncompletelyDefined

            Get
                Return (Me._IsIncompletelyDefined)
            End Get
            Set(ByVal value As Boolean)
                Me._IsIncompletelyDefined = value
            End Set

        End Property


        Public Property IsNormteilMissing As Boolean
            Get
                Return (Me._IsNormteilMissing)
            End Get
            Set(ByVal value As Boolean)
                Me._IsNormteilMissing = value
            End Set
        End Property


    End Class

End Namespace
