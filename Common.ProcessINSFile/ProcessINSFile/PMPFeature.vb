' Holds the alignment and feature data that inspection processing works with, in three
' serializable classes. PMPAlnAxis turns the first comment line that contains "RPS" into per-axis
' flags, a neighbour-point flag and a stored copy of that line. It can then rebuild an instruction
' text such as "RPS(3)[Fx|fz]" from those flags. PMPAlnInfo bundles four PMPAlnAxis references
' with alignment switches. PMPFeature is a property bag for one feature: nominal values, vectors,
' tolerances, identifiers, mirroring and update state. The flags must be parsed before the
' instruction is built, because with no axis flags set the builder returns an empty string.
Option Explicit On
Option Strict On

Imports System.Text.RegularExpressions
Imports System.Windows

Imports Common.BasisKlassen
Imports Common.CommonEnumerations
Imports Common.Helper
Imports Common.Math
Imports Common.PCDWrapper

Imports PCDLib
Imports Common.ProcessThePPCommands
Imports Common.Localization
Imports Common.SerializableCommentClasses
Imports System.Text.RegularExpressions.Regex


Namespace ProcessINSFile
''' <summary>
''' Per-feature RPS axis state. String fields start as empty strings rather than Nothing, so the
''' String.IsNullOrEmpty checks below treat an unassigned number and an empty number the same way.
''' </summary>
<Serializable()> _
Public Class PMPAlnAxis

#Region "variables"
    ''' <summary>
    ''' The uppercase flags are set by ReadRPSInformationsFromCommentLines from tokens whose first
    ''' character is F, H, S or T. CreateFeatureRPSAlignmentComment writes them out as "Fx", "Fy"
    ''' and "Fz".
    ''' </summary>
    Private bX As Boolean
    Private bY As Boolean
    Private bZ As Boolean
    Private bH As Boolean
    Private bV As Boolean

    ''' <summary>
    ''' The lowercase flags are set only from tokens whose first character is a lowercase 'f', and
    ''' are written out as "fx", "fy" and "fz".
    ''' </summary>
    Private _fx As Boolean
    Private _fy As Boolean
    Private _fz As Boolean

    Private _fxInRPSFeature As Boolean
    Private _fyInRPSFeature As Boolean
    Private _fzInRPSFeature As Boolean

    Private bIsRPSFeature As Boolean
    Private bIsRPSFeatureOfTypeHole As Boolean
    ''' <summary>
    ''' Set to True when any digit run on the parsed RPS line falls in the range 21 to 49. Parsing
    ''' never resets it to False.
    ''' </summary>
    Private bIsNebenRPSFeatureInSymmetriepunkt As Boolean

    ''' <summary>
    ''' Empty by default. CreateFeatureRPSAlignmentComment appends "(number)" only when this is
    ''' non-empty, and iRPSFeatureNummer maps it to -1 when it is empty or not numeric.
    ''' </summary>
    Private _sRPSFeatureNummer As String = String.Empty

    ''' <summary>
    ''' Receives the whole RPS line as read, before its axis tokens are examined, so it is filled
    ''' even when no token sets a flag.
    ''' </summary>
    Private _RPSAlignmentComment As String = String.Empty
#End Region

#Region "properties"
    Public Property X() As Boolean
        Get
            Return Me.bX
        End Get
        Set(ByVal value As Boolean)
            Me.bX = value
        End Set
    End Property
    Public Property Y() As Boolean
        Get
            Return Me.bY
        End Get
        Set(ByVal value As Boolean)
            Me.bY = value
        End Set
    End Property
    Public Property Z() As Boolean
        Get
            Return Me.bZ
        End Get
        Set(ByVal value As Boolean)
            Me.bZ = value
        End Set
    End Property
    Public Property H() As Boolean
        Get
            Return Me.bH
        End Get
        Set(ByVal value As Boolean)
            Me.bH = value
        End Set
    End Property
    Public Property V() As Boolean
        Get
            Return Me.bV
        End Get
        Set(ByVal value As Boolean)
            Me.bV = value
        End Set
    End Property

    Public Property fx() As Boolean
        Get
            Return Me._fx
        End Get
        Set(ByVal value As Boolean)
            Me._fx = value
        End Set
    End Property
    Public Property fy() As Boolean
        Get
            Return Me._fy
        End Get
        Set(ByVal value As Boolean)
            Me._fy = value
        End Set
    End Property
    Public Property fz() As Boolean
        Get
            Return Me._fz
        End Get
        Set(ByVal value As Boolean)
            Me._fz = value
        End Set
    End Property

    Public Property fxInRPSFeature() As Boolean
        Get
            Return Me._fxInRPSFeature
        End Get
        Set(ByVal value As Boolean)
            Me._fxInRPSFeature = value
        End Set
    End Property
    Public Property fyInRPSFeature() As Boolean
        Get
            Return Me._fyInRPSFeature
        End Get
        Set(ByVal value As Boolean)
            Me._fyInRPSFeature = value
        End Set
    End Property
    Public Property fzInRPSFeature() As Boolean
        Get
            Return Me._fzInRPSFeature
        End Get
        Set(ByVal value As Boolean)
            Me._fzInRPSFeature = value
        End Set
    End Property

    Public Property IsRPSFeature() As Boolean
        Get
            Return Me.bIsRPSFeature
        End Get
        Set(ByVal value As Boolean)
            Me.bIsRPSFeature = value
        End Set
    End Property
    Public Property IsRPSFeatureOfTypeHole() As Boolean
        Get
            Return Me.bIsRPSFeatureOfTypeHole
        End Get
        Set(ByVal value As Boolean)
            Me.bIsRPSFeatureOfTypeHole = value
        End Set
    End Property
    Public Property IsNebenRPSFeatureInSymmetriepunkt() As Boolean
        Get
            Return Me.bIsNebenRPSFeatureInSymmetriepunkt
        End Get
        Set(ByVal value As Boolean)
            Me.bIsNebenRPSFeatureInSymmetriepunkt = value
        End Set
    End Property
    ''' <summary>
    ''' Rettungspunkt
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Wird zur Zeit nirgends verwendet!</remarks>
    Public ReadOnly Property iRPSFeatureNummer() As Integer
        Get
            ' Example: "12" gives 12, while "", Nothing and "A1" give -1. IsNumeric also accepts
            ' text such as "3.7", which CInt then rounds to an integer. A numeric string outside
            ' the Integer range makes CInt throw an OverflowException from this getter.
            If Not String.IsNullOrEmpty(Me.sRPSFeatureNummer) Then
                If IsNumeric(Me.sRPSFeatureNummer) Then
                    Return CInt(Me.sRPSFeatureNummer)
                End If
            End If
            Return -1
        End Get
    End Property
    ''' <summary>
    ''' Rettungspunkt
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property sRPSFeatureNummer() As String
        Get
            Return Me._sRPSFeatureNummer
        End Get
        Set(ByVal value As String)
            Me._sRPSFeatureNummer = value
        End Set
    End Property

    Public Property RPSAlignmentComment() As String
        Get
            Return Me._RPSAlignmentComment
        End Get
        Set(ByVal value As String)
            Me._RPSAlignmentComment = value
        End Set
    End Property


#End Region

#Region "Methods"

    ''' <summary>
    ''' Returns True as soon as one line containing "RPS" has been processed, so later RPS lines are
    ''' ignored. It returns False when CommentLines is Nothing, when no line contains "RPS", or when
    ''' an exception occurs. Flags are only ever set to True here, so calling it again on the same
    ''' object adds to the earlier results instead of replacing them.
    ''' </summary>
    Public Function ReadRPSInformationsFromCommentLines(ByVal CommentLines As CSV_TXT) As Boolean
        'RPS(1)[FF]H
        Dim retVal As Boolean = False
        Try
            If CommentLines Is Nothing Then
                Return False
            End If

            For Each myLine As String In CommentLines.Items
                ' String.Contains is case-sensitive and ordinal, so a line with only "rps" is
                ' skipped.
                If myLine.Contains("RPS") Then
                    ' "\d*" also yields an empty match at every non-digit position. The IsNumeric
                    ' test in the loop drops those empty matches, leaving the digit runs. Digits
                    ' anywhere on the line count, not only the ones inside the brackets.
                    Dim RPSNummerPattern As String = "\d*"
                    Dim GesampleFeatureStringPattern As String = SharedPattern.RegexPattern.RPSMainAlignAxis

                    Dim rxGesampleFeatureString As Regex = New Regex(GesampleFeatureStringPattern)
                    Dim rxRPSNummer As Regex = New Regex(RPSNummerPattern)

                    Dim aMatches As MatchCollection = Nothing
                    aMatches = rxRPSNummer.Matches(myLine)

                    For Each aMatch As Match In aMatches
                        If IsNumeric(aMatch.ToString) Then
                            Dim iFeatureNummer As Integer = CInt(aMatch.ToString)
                            ' Example: in "RPS(23)[Fx]" the run "23" lies within 21 to 49 and sets
                            ' the flag, while "RPS(1)" yields 1 and leaves the flag alone.
                            If iFeatureNummer >= 21 AndAlso iFeatureNummer < 50 Then
                                IsNebenRPSFeatureInSymmetriepunkt = True
                            End If
                        End If
                    Next

                    aMatches = rxGesampleFeatureString.Matches(myLine)
                    RPSAlignmentComment = myLine
                    For Each amatch As Match In aMatches
                        ' Each match of the shared axis pattern is split into characters. The
                        ' first character decides which group of flags the remaining characters
                        ' feed. A zero-length match would make aChArr(0) throw, and the Catch
                        ' below then ends parsing.
                        Dim aChArr() As Char = amatch.Value.ToCharArray
                        Select Case aChArr(0)
                            ' The comparison is an exact Char comparison, so 'F' feeds the
                            ' uppercase group and 'f' the lowercase group. The axis letters after
                            ' the first character are accepted in either case, and other
                            ' characters are skipped. Example: the token "Fxz" sets X and Z; "fY"
                            ' sets fy.
                            Case "F"c, "H"c, "S"c, "T"c
                                For i As Integer = 1 To aChArr.Length - 1
                                    Select Case aChArr(i)
                                        Case "X"c, "x"c
                                            Me.X = True
                                        Case "Y"c, "y"c
                                            Me.Y = True
                                        Case "Z"c, "z"c
                                            Me.Z = True
                                    End Select
                                Next
                            Case "f"c
                                For i As Integer = 1 To aChArr.Length - 1
                                    Select Case aChArr(i)
                                        Case "X"c, "x"c
                                            Me.fx = True
                                        Case "Y"c, "y"c
                                            Me.fy = True
                                        Case "Z"c, "z"c
                                            Me.fz = True
                                    End Select
                                Next
                        End Select
                    Next
                    ' Stopping after the first RPS line keeps RPSAlignmentComment and the flags
                    ' consistent with one single line.
                    Return True
                End If
            Next
        Catch ex As Exception
            ' The text built here is neither shown nor returned. Execution continues to the final
            ' Return, which gives False, and any flags set before the exception stay set.
            Dim msg As String = String.Format(Globalization.CultureInfo.CurrentCulture, "{0} - {1}", _
                                  "PMPAlnInfo", _
                                  "ReadRPSInformationsFromCommentLines")
        End Try

        Return retVal
    End Function

    ''' <summary>
    ''' Builds "RPS" or "ESP", an optional "(number)", and the bracketed axis list joined by "|".
    ''' For contour-point features it then appends the names of matching features. Example: X and fz
    ''' set, number "3", not an Einstellpunkt gives "RPS(3)[Fx|fz]". With no axis flags the result
    ''' is an empty string and _CSVFeature is never touched. Any exception shows a message box and
    ''' returns an empty string, because retValue is assigned only after every step has succeeded.
    ''' </summary>
    Public Function CreateFeatureRPSAlignmentComment(ByVal _CSVFeature As ClsCSVFeature) As String
        Dim retValue As String = String.Empty

        ' Used only as the message box caption in the Catch.
        Dim msg As String = String.Format(Globalization.CultureInfo.CurrentCulture, "{0} - {1}", _
                                          "PMPAlnInfo", _
                                          "ReadRPSInformationsFromCommentLines")

        Try
            Dim RPSFeatureInspAnweisung As String = String.Empty
            Dim sRPSFXYZAxis As New List(Of String)

            ' The axis tokens are always added in the fixed order Fx, Fy, Fz, fx, fy, fz, whatever
            ' order they had in the parsed line.
            If Me.X OrElse Me.Y OrElse Me.Z OrElse Me.fx OrElse Me.fy OrElse Me.fz Then
                If Me.X Then
                    sRPSFXYZAxis.Add("Fx")
                End If
                If Me.Y Then
                    sRPSFXYZAxis.Add("Fy")
                End If
                If Me.Z Then
                    sRPSFXYZAxis.Add("Fz")
                End If
                If Me.fx Then
                    sRPSFXYZAxis.Add("fx")
                End If
                If Me.fy Then
                    sRPSFXYZAxis.Add("fy")
                End If
                If Me.fz Then
                    sRPSFXYZAxis.Add("fz")
                End If
            End If
            If (sRPSFXYZAxis.Count > 0) Then
                RPSFeatureInspAnweisung = "RPS"
                ' ESP replaces the RPS prefix when the feature is an Einstellpunkt. The number and
                ' axis parts are added the same way in both cases.
                If _CSVFeature.IsEinstellpunkt Then
                    RPSFeatureInspAnweisung = "ESP"
                End If

                If Not String.IsNullOrEmpty(sRPSFeatureNummer) Then
                    RPSFeatureInspAnweisung += "(" & sRPSFeatureNummer & ")"
                End If
                Dim sAllRPSAxis As String = String.Join("|", sRPSFXYZAxis)
                RPSFeatureInspAnweisung += "[" & sAllRPSAxis & "]"
                ' Each feature in OPR's execution order whose TXT lines contain "RPS" and one of
                ' the selected axis tokens gets its name appended after a space. A name is
                ' appended once for every matching line-and-token pair, so it can repeat. Example:
                ' with Fx and fz selected, a line containing both tokens adds that feature's name
                ' twice. The token match is case-sensitive, so "FX" does not match "Fx".
                If _CSVFeature.IsMeasuredAsFeatureInsideAContourPoint Then
                    If _CSVFeature.OPR IsNot Nothing Then
                        For Each FeatureInExecutionOrder As ClsCSVFeature In _CSVFeature.OPR.FeatureInExecutionOrder
                            If FeatureInExecutionOrder.TXT IsNot Nothing Then
                                For Each TXTLine As String In FeatureInExecutionOrder.TXT.AllItems
                                    If TXTLine.Contains("RPS") Then
                                        For Each RPSAXIS As String In sRPSFXYZAxis
                                            If TXTLine.Contains(RPSAXIS) Then
                                                RPSFeatureInspAnweisung += " " & FeatureInExecutionOrder.CSVFeatureName
                                            End If
                                        Next
                                    End If
                                Next
                            End If
                        Next
                    End If
                End If
            End If
            retValue = RPSFeatureInspAnweisung
        Catch ex As Exception
            ' Shows a modal WPF message box, so the call blocks until the user dismisses it.
            MessageBox.Show(ex.Message, msg, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return retValue
    End Function
#End Region

End Class

''' <summary>
''' Groups alignment switches with four PMPAlnAxis slots. No constructor creates the PMPAlnAxis
''' objects, so all four are Nothing until a caller assigns them, and AlnString is Nothing rather
''' than empty until set.
''' </summary>
<Serializable()> _
Public Class PMPAlnInfo

#Region "variables"

    Private bIsHauptaufnahmepunkt As Boolean
    Private bIsLevel As Boolean
    Private bIsRotate As Boolean
    Private bIsOrigin As Boolean
    Private bIsSmallh As Boolean
    Private bIsSmallf As Boolean
    ''' <summary>
    ''' The Big fields back AlnFeature_H and AlnFeature_F, and the Small fields back AdjustFeature_h
    ''' and AdjustFeature_f. Each property stores and returns the same object reference.
    ''' </summary>
    Private oBigH As PMPAlnAxis
    Private oBigF As PMPAlnAxis
    Private oSmallh As PMPAlnAxis
    Private oSmallf As PMPAlnAxis
    Private sAlnInfoString As String
#End Region

#Region "properties"
    Public Property IsHauptaufnahmepunkt() As Boolean
        Get
            Return Me.bIsHauptaufnahmepunkt
        End Get
        Set(ByVal value As Boolean)
            Me.bIsHauptaufnahmepunkt = value
        End Set
    End Property
    Public Property IsLevel() As Boolean
        Get
            Return Me.bIsLevel
        End Get
        Set(ByVal value As Boolean)
            Me.bIsLevel = value
        End Set
    End Property
    Public Property IsRotate() As Boolean
        Get
            Return Me.bIsRotate
        End Get
        Set(ByVal value As Boolean)
            Me.bIsRotate = value
        End Set
    End Property
    Public Property IsOrigin() As Boolean
        Get
            Return Me.bIsOrigin
        End Get
        Set(ByVal value As Boolean)
            Me.bIsOrigin = value
        End Set
    End Property
    Public Property IsSmallh() As Boolean
        Get
            Return Me.bIsSmallh
        End Get
        Set(ByVal value As Boolean)
            Me.bIsSmallh = value
        End Set
    End Property
    Public Property IsSmallf() As Boolean
        Get
            Return Me.bIsSmallf
        End Get
        Set(ByVal value As Boolean)
            Me.bIsSmallf = value
        End Set
    End Property

    Public Property AlnFeature_H() As PMPAlnAxis
        Get
            Return Me.oBigH
        End Get
        Set(ByVal value As PMPAlnAxis)
            Me.oBigH = value
        End Set
    End Property
    Public Property AlnFeature_F() As PMPAlnAxis
        Get
            Return Me.oBigF
        End Get
        Set(ByVal value As PMPAlnAxis)
            Me.oBigF = value
        End Set
    End Property
    Public Property AdjustFeature_h() As PMPAlnAxis
        Get
            Return Me.oSmallh
        End Get
        Set(ByVal value As PMPAlnAxis)
            Me.oSmallh = value
        End Set
    End Property
    Public Property AdjustFeature_f() As PMPAlnAxis
        Get
            Return Me.oSmallf
        End Get
        Set(ByVal value As PMPAlnAxis)
            Me.oSmallf = value
        End Set
    End Property
    Public Property AlnString() As String
        Get
            Return Me.sAlnInfoString
        End Get
        Set(ByVal value As String)
            Me.sAlnInfoString = value
        End Set
    End Property

#End Region

End Class

''' <summary>
''' Serializable record for one feature, with protected fields so derived classes can read and write
''' the backing values directly. Apart from DisplayData and the read-only UIDDimension, every
''' property is a plain pass-through to its field. None of them validates or converts anything.
''' </summary>
<Serializable()> _
Public Class PMPFeature

#Region "InnerClasses and -Enums"
    ''' <summary>
    ''' NONE is the zero value, so a freshly created instance and the explicit initializer of
    ''' _ContourPoint agree.
    ''' </summary>
    Public Enum POINT_TYPE
        NONE
        PPP1
        PPP2
        DP1
        DP2
        DP3
        DP4
    End Enum
    ''' <summary>
    ''' The members start at 1, so a new instance whose status has not been assigned holds 0, which
    ''' matches none of the named members.
    ''' </summary>
    Public Enum UpdateStatus
        DeleteFeature = 1
        NewFeatureToAdd = 2
        UpdateFeature = 3
        FeatureNothingToDo = 4
    End Enum


#End Region

#Region "Variables"

    Protected Kommentar1 As String
    Protected Kommentar2 As String
    Protected Kommentar3 As String
    Protected sHVec As String
    Protected sFeatID As String
    Protected bOffset As Boolean
    Protected dOffset As Double
    Protected bRef As Boolean
    Protected sRef1 As String
    Protected sRef2 As String
    Protected sErule As String
    Protected bFeatureError As Boolean
    Protected sFeatureTyp As String
    Protected iFeatureTyp As Integer     'PCD Featuretyp to work with PCDLib without converting so often
    Protected bKreis As Boolean
    Protected bFunktionsmass As Boolean
    Protected bRMEASFeature As Boolean
    Protected bCornerpunktFeature As Boolean
    Protected bBAPunktFeature As Boolean
    'Rettungspunkte (RPS)
    Protected bRMEASWasAlreadyCopied As Boolean
    Protected bRMEASIsVerified As Boolean
    Protected sRMEASFeatureID As String
    ''' <summary>
    ''' The second constructor stores the caller's array reference, so later changes the caller
    ''' makes to that array are visible through RMEASFeatureIDs.
    ''' </summary>
    Protected sRMEASFeatureIDs() As String
    Protected sRMEASType As String
    Protected sKreistyp As String
    Protected iFeatureColor As Integer                          'Farbe des Features festlegen
    Protected iFeatureLayer As Integer                          'Um z.B. Rettungspunkte etc auf einen eigenen Layer legen zu können
    Protected iToleranzlänge As Integer
    Protected iToleranzart As Integer
    Protected MyListOfINSLines As PMPINSInputLines
    Protected myPMPAlnInfo As PMPAlnInfo
    Protected dXVal As Double
    Protected dYVal As Double
    Protected dZVal As Double
    Protected dXVec As Double
    Protected dYVec As Double
    Protected dZVec As Double
    Protected dDVal As Double
    Protected dLVal As Double
    Protected dXTolLo As Double
    Protected dXTolUp As Double
    Protected dYTolLo As Double
    Protected dYTolUp As Double
    Protected dZTolLo As Double
    Protected dZTolUp As Double
    Protected dDTolLo As Double
    Protected dDTolUp As Double
    Protected dLTolLo As Double
    Protected dLTolUp As Double
    Protected dPTol As Double

    Protected dXHauptVec As Double
    Protected dYHauptVec As Double
    Protected dZHauptVec As Double

    Protected dXNebenachseVec As Double
    Protected dYNebenachseVec As Double
    Protected dZNebenachseVec As Double

    Protected typeBmp As System.Drawing.Bitmap
    Protected iRowIndex As Integer

    Protected sCALCFeatureIDs() As String

    Protected _PCD_DimensionID As String  'Liegt sie in der Regel (CC-Fall) so kann hier die Dimensions ID gespeichert werden, um später den Feature-Type von der Dimension erfragen zu können

    Protected _InspectionFullFileName As String
    Protected _InspectionFileName As String

    ''' <summary>
    ''' New DateTime() equals DateTime.MinValue, which can be compared against to tell that a time
    ''' was never assigned.
    ''' </summary>
    Protected _CreationTime As DateTime = New DateTime()
    Protected _CreationTimeOfNeverFeature As DateTime = New DateTime()

    Protected _cERule As Char

    Private _IsMarkedForMeasurement As Boolean
    Private _IsAlignmentFeature As Boolean

    Protected _PTolLo As Double
    Protected _PTolUp As Double
    Protected _ContourPoint As POINT_TYPE = POINT_TYPE.NONE

    ''' <summary>
    ''' Each instance gets its own UID objects and its own dimension list, so these are not Nothing
    ''' after either constructor.
    ''' </summary>
    Protected _UID As New ClsUID()
    Protected _UIDComment As New ClsUID()
    Protected _UIDDimension As New List(Of ClsUID)

    Protected _IsPresentInPP As Boolean = False

    Protected _IsNewFeatureToAdd As Boolean
    Protected _HowToUpdateTheFeature As UpdateStatus
    Protected _HasMirroredCorrespondingFeature As Boolean
    Protected _HasBeenMirroredFromAnotherFeature As Boolean
    ''' <summary>
    ''' -1 stands for no known index of a mirrored counterpart until one is assigned.
    ''' </summary>
    Protected _IndexOfMirroredCorrespondingFeature As Integer = -1

    Protected _Qualitätskriterium As String
#End Region

#Region "Contructor"
    ''' <summary>
    ''' Leaves every field that has no initializer at its default: strings and arrays are Nothing
    ''' and numbers are 0.
    ''' </summary>
    Sub New()
    End Sub

    ''' <summary>
    ''' Sets both point flags to False explicitly. This matches the default they would have anyway.
    ''' </summary>
    Sub New(ByVal sRMEASFeatureIDs() As String)
        Me.sRMEASFeatureIDs = sRMEASFeatureIDs
        Me.bCornerpunktFeature = False
        Me.bBAPunktFeature = False
    End Sub
#End Region

#Region "Properties"
    Public Property InspectionFullFileName() As String
        Get
            Return _InspectionFullFileName
        End Get
        Set(ByVal Value As String)
            _InspectionFullFileName = Value
        End Set
    End Property
    Public Property InspectionFileName() As String
        Get
            Return _InspectionFileName
        End Get
        Set(ByVal Value As String)
            _InspectionFileName = Value
        End Set
    End Property
    Public Property CreationTime() As DateTime
        Get
            Return _CreationTime
        End Get
        Set(ByVal Value As DateTime)
            _CreationTime = Value
        End Set
    End Property
    Public Property CreationTimeOfNeverFeature() As DateTime
        Get
            Return _CreationTimeOfNeverFeature
        End Get
        Set(ByVal Value As DateTime)
            _CreationTimeOfNeverFeature = Value
        End Set
    End Property
    ''' <summary>
    ''' Concatenating Nothing in Visual Basic yields an empty string, so unset parts drop out.
    ''' Example: T1 = "A", T2 = "B", T3 = "C" gives "A: B C"; with all three unset the result is ":
    ''' ".
    ''' </summary>
    Public ReadOnly Property DisplayData() As String
        Get
            Return Kommentar1 & ": " & _
                   Kommentar2 & " " & _
                   Kommentar3
        End Get
    End Property
    Public Property RowIndexInGrid() As Integer
        Get
            Return iRowIndex
        End Get
        Set(ByVal Value As Integer)
            iRowIndex = Value
        End Set
    End Property
    Public Property BMP() As System.Drawing.Bitmap
        Get
            Return typeBmp
        End Get
        Set(ByVal Value As System.Drawing.Bitmap)
            typeBmp = Value
        End Set
    End Property
    Public Property ID() As String
        Get
            Return sFeatID
        End Get
        Set(ByVal Value As String)
            sFeatID = Value
        End Set
    End Property
    ''' <summary>
    ''' T1, T2 and T3 are the three comment texts that DisplayData joins together.
    ''' </summary>
    Public Property T1() As String         ' TeilID
        Get
            Return Kommentar1
        End Get
        Set(ByVal Value As String)
            Kommentar1 = Value
        End Set
    End Property
    Public Property T2() As String         'Thema
        Get
            Return Kommentar2
        End Get
        Set(ByVal Value As String)
            Kommentar2 = Value
        End Set
    End Property
    Public Property T3() As String         'Name
        Get
            Return Kommentar3
        End Get
        Set(ByVal Value As String)
            Kommentar3 = Value
        End Set
    End Property
    ''' <summary>
    ''' The string vector is stored independently of the X/Y/ZHauptVec doubles, and neither is
    ''' updated from the other.
    ''' </summary>
    Public Property HVec() As String       'Heuptvektor
        Get
            Return sHVec
        End Get
        Set(ByVal Value As String)
            sHVec = Value
        End Set
    End Property
    Public Property Offset() As Boolean
        Get
            Return bOffset
        End Get
        Set(ByVal Value As Boolean)
            bOffset = Value
        End Set
    End Property
    Public Property Offsetwert() As Double
        Get
            Return dOffset
        End Get
        Set(ByVal Value As Double)
            dOffset = Value
        End Set
    End Property
    Public Property Ref() As Boolean                    'Referenziert ?
        Get
            Return bRef
        End Get
        Set(ByVal Value As Boolean)
            bRef = Value
        End Set
    End Property
    Public Property Ref1() As String
        Get
            Return sRef1
        End Get
        Set(ByVal Value As String)
            sRef1 = Value
        End Set
    End Property
    Public Property Ref2() As String
        Get
            Return sRef2
        End Get
        Set(ByVal Value As String)
            sRef2 = Value
        End Set
    End Property
    Public Property Erule() As String
        Get
            Return sErule
        End Get
        Set(ByVal Value As String)
            sErule = Value
        End Set
    End Property
    ''' <summary>
    ''' Kept separately from the string Erule; setting one does not change the other.
    ''' </summary>
    Public Property cERule() As Char
        Get
            Return _cERule
        End Get
        Set(ByVal Value As Char)
            _cERule = Value
        End Set
    End Property
    Public Property FeatureError() As Boolean
        Get
            Return bFeatureError
        End Get
        Set(ByVal Value As Boolean)
            bFeatureError = Value
        End Set
    End Property
    Public Property Featuretyp() As String          'Que Feature typ
        Get
            Return sFeatureTyp
        End Get
        Set(ByVal Value As String)
            sFeatureTyp = Value
        End Set
    End Property
    ''' <summary>
    ''' Stored independently of Featuretyp, so a caller changing one of the two must update the
    ''' other itself.
    ''' </summary>
    Public Property PCDFeaturetyp() As Integer      'PCD Feature typ
        Get
            Return iFeatureTyp
        End Get
        Set(ByVal Value As Integer)
            iFeatureTyp = Value
        End Set
    End Property
    Public Property Kreis() As Boolean
        Get
            Return bKreis
        End Get
        Set(ByVal Value As Boolean)
            bKreis = Value
        End Set
    End Property
    Public Property IsMarkedForMeasurement() As Boolean
        Get
            Return _IsMarkedForMeasurement
        End Get
        Set(ByVal Value As Boolean)
            _IsMarkedForMeasurement = Value
        End Set
    End Property
    Public Property IsAlignmentFeature() As Boolean
        Get
            Return _IsAlignmentFeature
        End Get
        Set(ByVal Value As Boolean)
            _IsAlignmentFeature = Value
        End Set
    End Property
    Public Property IsFunktionsmass() As Boolean
        Get
            Return bFunktionsmass
        End Get
        Set(ByVal Value As Boolean)
            bFunktionsmass = Value
        End Set
    End Property
    Public Property IsRMEASFeature() As Boolean
        Get
            Return bRMEASFeature
        End Get
        Set(ByVal Value As Boolean)
            bRMEASFeature = Value
        End Set
    End Property
    Public Property IsBAPunktFeature() As Boolean
        Get
            Return bBAPunktFeature
        End Get
        Set(ByVal Value As Boolean)
            bBAPunktFeature = Value
        End Set
    End Property
    Public Property IsCornerpunktFeature() As Boolean
        Get
            Return bCornerpunktFeature
        End Get
        Set(ByVal Value As Boolean)
            bCornerpunktFeature = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns and stores the array reference itself, not a copy.
    ''' </summary>
    Public Property CALCFeatureIDs() As String()
        Get
            Return sCALCFeatureIDs
        End Get
        Set(ByVal Value As String())
            sCALCFeatureIDs = Value
        End Set
    End Property
    Public Property RMEASFeatureIDs() As String()        'Festgelegte Rettungspunkte
        Get
            Return sRMEASFeatureIDs
        End Get
        Set(ByVal Value As String())
            sRMEASFeatureIDs = Value
        End Set
    End Property
    Public Property RMEASType() As String
        Get
            Return sRMEASType
        End Get
        Set(ByVal Value As String)
            sRMEASType = Value
        End Set
    End Property
    ''' <summary>
    ''' Backed by bRMEASWasAlreadyCopied. Both names refer to the same single flag.
    ''' </summary>
    Public Property RMEASFeatureIsWritten() As Boolean  'Kann keinen anderen Rettungspunkt mehr aufnehmen
        Get
            Return bRMEASWasAlreadyCopied
        End Get
        Set(ByVal Value As Boolean)
            bRMEASWasAlreadyCopied = Value
        End Set
    End Property
    Public Property RMEASIsVerified() As Boolean
        Get
            Return bRMEASIsVerified
        End Get
        Set(ByVal Value As Boolean)
            bRMEASIsVerified = Value
        End Set
    End Property
    Public Property Kreistyp() As String
        Get
            Return sKreistyp
        End Get
        Set(ByVal Value As String)
            sKreistyp = Value
        End Set
    End Property
    Public Property FeatureColor() As Integer
        Get
            Return iFeatureColor
        End Get
        Set(ByVal Value As Integer)
            iFeatureColor = Value
        End Set
    End Property
    Public Property FeatureLayer() As Integer
        Get
            Return iFeatureLayer
        End Get
        Set(ByVal Value As Integer)
            iFeatureLayer = Value
        End Set
    End Property
    Public Property Toleranzlänge() As Integer
        Get
            Return iToleranzlänge
        End Get
        Set(ByVal Value As Integer)
            iToleranzlänge = Value
        End Set
    End Property
    Public Property Toleranzart() As Integer
        Get
            Return iToleranzart
        End Get
        Set(ByVal Value As Integer)
            iToleranzart = Value
        End Set
    End Property
    ''' <summary>
    ''' Despite its name this is a plain get/set of the input-lines object; it neither appends nor
    ''' copies.
    ''' </summary>
    Public Property AddINSLines() As PMPINSInputLines
        Get
            Return MyListOfINSLines
        End Get
        Set(ByVal Value As PMPINSInputLines)
            MyListOfINSLines = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing until assigned, so callers must check before reading its PMPAlnAxis slots.
    ''' </summary>
    Public Property AlnInfo() As PMPAlnInfo
        Get
            Return Me.myPMPAlnInfo
        End Get
        Set(ByVal value As PMPAlnInfo)
            Me.myPMPAlnInfo = value
        End Set
    End Property


    Public Property XVal() As Double
        Get
            Return dXVal
        End Get
        Set(ByVal Value As Double)
            dXVal = Value
        End Set
    End Property
    Public Property YVal() As Double
        Get
            Return dYVal
        End Get
        Set(ByVal Value As Double)
            dYVal = Value
        End Set
    End Property
    Public Property ZVal() As Double
        Get
            Return dZVal
        End Get
        Set(ByVal Value As Double)
            dZVal = Value
        End Set
    End Property
    Public Property DVal() As Double
        Get
            Return dDVal
        End Get
        Set(ByVal Value As Double)
            dDVal = Value
        End Set
    End Property
    Public Property LVal() As Double
        Get
            Return dLVal
        End Get
        Set(ByVal Value As Double)
            dLVal = Value
        End Set
    End Property
    Public Property XVec() As Double
        Get
            Return dXVec
        End Get
        Set(ByVal Value As Double)
            dXVec = Value
        End Set
    End Property
    Public Property YVec() As Double
        Get
            Return dYVec
        End Get
        Set(ByVal Value As Double)
            dYVec = Value
        End Set
    End Property
    Public Property ZVec() As Double
        Get
            Return dZVec
        End Get
        Set(ByVal Value As Double)
            dZVec = Value
        End Set
    End Property
    Public Property XHauptVec() As Double           'Wichtig für die Berechnung work32 "WorkpeaceInspectionPlan.cs"
        Get
            Return dXHauptVec
        End Get
        Set(ByVal Value As Double)
            dXHauptVec = Value
        End Set
    End Property
    Public Property YHauptVec() As Double
        Get
            Return dYHauptVec
        End Get
        Set(ByVal Value As Double)
            dYHauptVec = Value
        End Set
    End Property
    Public Property ZHauptVec() As Double
        Get
            Return dZHauptVec
        End Get
        Set(ByVal Value As Double)
            dZHauptVec = Value
        End Set
    End Property
    Public Property XNebenachseVec() As Double      'Wichtig für die Berechnung work32 "WorkpeaceInspectionPlan.cs"
        Get
            Return dXNebenachseVec
        End Get
        Set(ByVal Value As Double)
            dXNebenachseVec = Value
        End Set
    End Property
    Public Property YNebenachseVec() As Double
        Get
            Return dYNebenachseVec
        End Get
        Set(ByVal Value As Double)
            dYNebenachseVec = Value
        End Set
    End Property
    Public Property ZNebenachseVec() As Double
        Get
            Return dZNebenachseVec
        End Get
        Set(ByVal Value As Double)
            dZNebenachseVec = Value
        End Set
    End Property
    Public Property XTolUp() As Double
        Get
            Return dXTolUp
        End Get
        Set(ByVal Value As Double)
            dXTolUp = Value
        End Set
    End Property
    Public Property XTolLo() As Double
        Get
            Return dXTolLo
        End Get
        Set(ByVal Value As Double)
            dXTolLo = Value
        End Set
    End Property
    Public Property YTolUp() As Double
        Get
            Return dYTolUp
        End Get
        Set(ByVal Value As Double)
            dYTolUp = Value
        End Set
    End Property
    Public Property YTolLo() As Double
        Get
            Return dYTolLo
        End Get
        Set(ByVal Value As Double)
            dYTolLo = Value
        End Set
    End Property
    Public Property ZTolUp() As Double
        Get
            Return dZTolUp
        End Get
        Set(ByVal Value As Double)
            dZTolUp = Value
        End Set
    End Property
    Public Property ZTolLo() As Double
        Get
            Return dZTolLo
        End Get
        Set(ByVal Value As Double)
            dZTolLo = Value
        End Set
    End Property
    Public Property DTolUp() As Double
        Get
            Return dDTolUp
        End Get
        Set(ByVal Value As Double)
            dDTolUp = Value
        End Set
    End Property
    Public Property DTolLo() As Double
        Get
            Return dDTolLo
        End Get
        Set(ByVal Value As Double)
            dDTolLo = Value
        End Set
    End Property
    Public Property LTolUp() As Double
        Get
            Return dLTolUp
        End Get
        Set(ByVal Value As Double)
            dLTolUp = Value
        End Set
    End Property
    Public Property LTolLo() As Double
        Get
            Return dLTolLo
        End Get
        Set(ByVal Value As Double)
            dLTolLo = Value
        End Set
    End Property
    ''' <summary>
    ''' PTolLo, PTolUp and PTol are three separate fields. No relation between them is enforced
    ''' here.
    ''' </summary>
    Public Property PTolLo() As Double
        Get
            Return _PTolLo
        End Get
        Set(ByVal Value As Double)
            _PTolLo = Value
        End Set
    End Property
    Public Property PTolUp() As Double
        Get
            Return _PTolUp
        End Get
        Set(ByVal Value As Double)
            _PTolUp = Value
        End Set
    End Property
    Public Property PTol() As Double
        Get
            Return dPTol
        End Get
        Set(ByVal Value As Double)
            dPTol = Value
        End Set
    End Property
    Public Property PCD_DimensionID() As String
        Get
            Return _PCD_DimensionID
        End Get
        Set(ByVal Value As String)
            _PCD_DimensionID = Value
        End Set
    End Property

    Public Property ContourPoint() As POINT_TYPE
        Get
            Return _ContourPoint
        End Get
        Set(ByVal Value As POINT_TYPE)
            _ContourPoint = Value
        End Set
    End Property
    Public Property UID() As ClsUID
        Get
            Return _UID
        End Get
        Set(ByVal Value As ClsUID)
            _UID = Value
        End Set
    End Property
    Public Property UIDComment() As ClsUID
        Get
            Return _UIDComment
        End Get
        Set(ByVal Value As ClsUID)
            _UIDComment = Value
        End Set
    End Property
    ''' <summary>
    ''' Only the list reference is read-only. Callers can still add and remove entries, but cannot
    ''' replace the list with a different one.
    ''' </summary>
    Public ReadOnly Property UIDDimension() As List(Of ClsUID)
        Get
            Return Me._UIDDimension
        End Get
    End Property
    Public Property IsPresentInPP() As Boolean
        Get
            Return Me._IsPresentInPP
        End Get
        Set(ByVal Value As Boolean)
            Me._IsPresentInPP = Value
        End Set
    End Property
    Public Property IsNewFeatureToAdd() As Boolean
        Get
            Return Me._IsNewFeatureToAdd
        End Get
        Set(ByVal Value As Boolean)
            Me._IsNewFeatureToAdd = Value
        End Set
    End Property
    ''' <summary>
    ''' Holds 0 until assigned, because UpdateStatus has no zero-valued member.
    ''' </summary>
    Public Property HowToUpdateTheFeature() As UpdateStatus
        Get
            Return Me._HowToUpdateTheFeature
        End Get
        Set(ByVal Value As UpdateStatus)
            Me._HowToUpdateTheFeature = Value
        End Set
    End Property
    Public Property HasMirroredCorrespondingFeature() As Boolean
        Get
            Return Me._HasMirroredCorrespondingFeature
        End Get
        Set(ByVal Value As Boolean)
            Me._HasMirroredCorrespondingFeature = Value
        End Set
    End Property
    Public Property HasBeenMirroredFromAnotherFeature() As Boolean
        Get
            Return Me._HasBeenMirroredFromAnotherFeature
        End Get
        Set(ByVal Value As Boolean)
            Me._HasBeenMirroredFromAnotherFeature = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns -1 until an index is assigned.
    ''' </summary>
    Public Property IndexOfMirroredCorrespondingFeature() As Integer
        Get
            Return Me._IndexOfMirroredCorrespondingFeature
        End Get
        Set(ByVal Value As Integer)
            Me._IndexOfMirroredCorrespondingFeature = Value
        End Set
    End Property
    Public Property Qualitätskriterium() As String
        Get
            Return Me._Qualitätskriterium
        End Get
        Set(ByVal Value As String)
            Me._Qualitätskriterium = Value
        End Set
    End Property


#End Region

End Class
End Namespace
