' Splits a fixed-layout feature name into positional attributes and derives a section range from
' its three-digit feature number. It also turns a direction-of-check letter into per-axis X/Y/Z
' tests and stores a "|"-separated level string as one entry per axis. A second class parses a
' ";"-separated K-field string into three flag holders and gives the field an axis from the owning
' feature's direction of check and the field's 1-based position. Both classes read the feature's
' name and DirectionOfCheck through the ClsCSVFeature they are given. The attributes object also
' holds the feature's ClsKFieldsPerFeature.
Option Strict Off
Option Explicit On

Imports Common.CommonEnumerations
Imports Common.ProcessThePPCommands
Imports Common.BasisKlassen
Imports Common.SerializableCommentClass
Imports System.Text.RegularExpressions

Namespace ProcessINSFile
''' <summary>
''' Holds the attributes decoded from one CSV feature's name, plus level and K-field data attached
''' later. The parameterless constructor leaves every string empty and CSVFeature as Nothing, so the
''' name-derived values exist only when the ClsCSVFeature overload is used.
''' </summary>
<Serializable()>
<System.ComponentModel.DisplayName("")>
Public Class ClsLanromexIDAttributes

    Private Const ConstClassName As String = "ClsLanromexIDAttributes"
    ''' <summary>
    ''' Back-reference to the owning feature; IsRTForcedToApproachDirection walks from it to the
    ''' file header.
    ''' </summary>
    Protected _CSVFeature As ClsCSVFeature

    Protected _SideOfVehicle As String = String.Empty
    Protected _FuncArea As String = String.Empty
    Protected _PartName As String = String.Empty
    Protected _PartNumber As String = String.Empty
    Protected _PartRev As String = String.Empty
    Protected _Info As String = String.Empty
    Protected _Level As String = String.Empty
    Protected _Flags As String = String.Empty
    Protected _SectionID As String = String.Empty
    Protected _FeatureNumber As String = String.Empty
    Protected _FeatureSequenceLetter As String = String.Empty
    Protected _MeasuringTask As String = String.Empty
    Protected _DirectionOfCheck As String = String.Empty
    Protected _ModelType As String = String.Empty
    Protected _LastThreeDigitsOfThePartNumber As String = String.Empty
    Protected _IsTypeThree As Boolean
    Protected _IsTypeFour As Boolean
    ''' <summary>
    ''' Stays Nothing until AddLevelInformationFromLevelInputString accepts a level string whose
    ''' part count passes the feature's mismatch check.
    ''' </summary>
    Protected _AxisLevelAttributesPerFeature() As String
    ''' <summary>
    ''' Left out of XML serialization, so a deserialized instance gets a fresh empty
    ''' ClsKFieldsPerFeature from the field initializer instead of the saved K-fields.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()>
    Protected _KFieldsPerFeature As New ClsKFieldsPerFeature

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Stores the feature, then fills the positional fields only when the name matches the shared
    ''' pattern exactly once; otherwise every field keeps its empty default.
    ''' </summary>
    Public Sub New(ByVal _locCSVFeature As ClsCSVFeature)
        Const ConstSubName As String = "Sub New()"
        Try
            _CSVFeature = _locCSVFeature
            ' The pattern text lives in SharedPattern and is not defined here; the substring
            ' offsets below rely on names that pass it.
            Dim RegexPartNumber As New Regex(SharedPattern.RegexPattern.m_PatternLanromexID)
            If RegexPartNumber.Matches(CSVFeature.CSVFeatureName).Count = 1 Then
                ' Offsets are fixed: 0 is the side, 1–3 the feature number, 4 the sequence letter,
                ' 5 the measuring task and 6 the direction of check.
                _SideOfVehicle = CSVFeature.CSVFeatureName.Substring(0, 1)
                _FeatureNumber = CSVFeature.CSVFeatureName.Substring(1, 3)
                ' from R2.2020 the rule will be according to Feature number (e1) for example
                _FeatureSequenceLetter = CSVFeature.CSVFeatureName.Substring(4, 1)
                _MeasuringTask = CSVFeature.CSVFeatureName.Substring(5, 1)
                _DirectionOfCheck = CSVFeature.CSVFeatureName.Substring(6, 1)
                ' The model type (offsets 7–8) and the last three part-number digits (9–11) are
                ' read only for 12-character names; shorter matching names leave both empty.
                If CSVFeature.CSVFeatureName.Length = 12 Then
                    _ModelType = CSVFeature.CSVFeatureName.Substring(7, 2)
                    _LastThreeDigitsOfThePartNumber = CSVFeature.CSVFeatureName.Substring(9, 3)
                End If
                ' CInt throws on a non-numeric feature number, and the catch below reports it. A
                ' value outside 0–999 leaves SectionID empty. For example, a feature number of
                ' "250" gives 250, which falls in the 100 To 299 case and sets SectionID to
                ' "100-299".
                Select Case CInt(FeatureNumber)
                    Case 0 To 99
                        SectionID = "001-099"
                    Case 100 To 299
                        SectionID = "100-299"
                    Case 300 To 499
                        SectionID = "300-499"
                    Case 500 To 699
                        SectionID = "500-699"
                    Case 700 To 899
                        SectionID = "700-899"
                    Case 900 To 999
                        SectionID = "900-999"
                End Select

            End If
        Catch ex As Exception
            ' Any exception is only shown to the user, so the object is still built, with whatever
            ' fields were set before the failure.
            System.Windows.MessageBox.Show(ex.Message, String.Format("{0} {1}", ConstClassName, ConstSubName), System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
        End Try
    End Sub

#Region "Properties"
    <System.ComponentModel.Browsable(False)>
    Public Property CSVFeature As ClsCSVFeature
        Get
            Return _CSVFeature
        End Get
        Set(ByVal Value As ClsCSVFeature)
            _CSVFeature = Value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Side of Vehicle")>
    Public Property SideOfVehicle As String
        Get
            Return _SideOfVehicle
        End Get
        Set(ByVal Value As String)
            _SideOfVehicle = Value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Func.Area")>
    Public Property FuncArea As String
        Get
            Return _FuncArea
        End Get
        Set(ByVal Value As String)
            _FuncArea = Value
        End Set
    End Property


    <System.ComponentModel.DisplayName("Part Name")>
    Public Property PartName As String
        Get
            Return _PartName
        End Get
        Set(ByVal Value As String)
            _PartName = Value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Part Number")>
    Public Property PartNumber As String
        Get
            Return _PartNumber
        End Get
        Set(ByVal Value As String)
            _PartNumber = Value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Part Rev")>
    Public Property PartRev As String
        Get
            Return _PartRev
        End Get
        Set(ByVal Value As String)
            _PartRev = Value
        End Set
    End Property


    Public Property Info As String
        Get
            Return _Info
        End Get
        Set(ByVal Value As String)
            _Info = Value
        End Set
    End Property


    Public Property Level As String
        Get
            Return _Level
        End Get
        Set(ByVal Value As String)
            _Level = Value
        End Set
    End Property


    Public Property Flags As String
        Get
            Return _Flags
        End Get
        Set(ByVal Value As String)
            _Flags = Value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Section")>
    Public Property SectionID As String
        Get
            Return _SectionID
        End Get
        Set(ByVal Value As String)
            _SectionID = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)>
    Public ReadOnly Property IsRTForcedToApproachDirection As Boolean
        Get
            ' Each link is checked before use, so a missing feature, parent or header yields False
            ' rather than an exception. The result is True only when the header reports
            ' LanromexIsOldAssembly as False.
            If CSVFeature IsNot Nothing _
                AndAlso CSVFeature.Parent IsNot Nothing _
                AndAlso CSVFeature.Parent.CSVFileHeader IsNot Nothing _
                AndAlso Not CSVFeature.Parent.CSVFileHeader.LanromexIsOldAssembly Then
                Return True
            End If
            Return False
        End Get
    End Property

    <System.ComponentModel.DisplayName("Feature Number")>
    Public Property FeatureNumber As String
        Get
            Return _FeatureNumber
        End Get
        Set(ByVal Value As String)
            _FeatureNumber = Value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Feature sequence Letter")>
    Public Property FeatureSequenceLetter As String
        Get
            Return _FeatureSequenceLetter
        End Get
        Set(ByVal Value As String)
            _FeatureSequenceLetter = Value
        End Set
    End Property


    <System.ComponentModel.DisplayName("Measuring Task")>
    Public Property MeasuringTask As String
        Get
            Return _MeasuringTask
        End Get
        Set(ByVal Value As String)
            _MeasuringTask = Value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Direction of Check")>
    Public Property DirectionOfCheck As String
        Get
            Return _DirectionOfCheck
        End Get
        Set(ByVal Value As String)
            _DirectionOfCheck = Value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Model Type")>
    Public Property ModelType As String
        Get
            Return _ModelType
        End Get
        Set(ByVal Value As String)
            _ModelType = Value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Three digits Part Number")>
    Public Property LastThreeDigitsOfThePartNumber As String
        Get
            Return _LastThreeDigitsOfThePartNumber
        End Get
        Set(ByVal Value As String)
            _LastThreeDigitsOfThePartNumber = Value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Is Type 3")>
    Public Property IsTypeThree As Boolean
        Get
            Return _IsTypeThree
        End Get
        Set(ByVal Value As Boolean)
            _IsTypeThree = Value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Is Type 4")>
    Public Property IsTypeFour As Boolean
        Get
            Return _IsTypeFour
        End Get
        Set(ByVal Value As Boolean)
            _IsTypeFour = Value
        End Set
    End Property

    ''' <summary>
    ''' all level attributes related to Lanromex ID divided in array
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)>
    Public Property AxisLevelAttributesPerFeature As String()
        Get
            Return _AxisLevelAttributesPerFeature
        End Get
        Set(ByVal Value As String())
            _AxisLevelAttributesPerFeature = Value
        End Set
    End Property

    ''' <summary>
    ''' K-Fields assaigned to feature
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)>
    Public Property KFieldsPerFeature As ClsKFieldsPerFeature
        Get
            Return _KFieldsPerFeature
        End Get
        Set(ByVal Value As ClsKFieldsPerFeature)
            _KFieldsPerFeature = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Check if the rule of Lanromex ID(DirectionOfCheck) to check along with X-direction
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsXInDirectionOfCheck() As Boolean
        Const ConstSubName As String = "IsXInDirectionOfCheck"
        Dim retVal As Boolean = False
        Try
            ' The three axis functions share one letter table: X alone checks X, Y alone checks Y,
            ' Z alone checks Z, P checks X and Y, F checks Y and Z, S checks X and Z, and A checks
            ' all three. Any other letter, including an empty one, checks none.
            Select Case DirectionOfCheck
                Case "X", "P", "S", "A"
                    retVal = True
            End Select
        Catch ex As Exception

        End Try
        Return retVal
    End Function
    ''' <summary>
    ''' Check if the rule of Lanromex ID(DirectionOfCheck) to check along with Y-direction
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsYInDirectionOfCheck() As Boolean
        Const ConstSubName As String = "IsYInDirectionOfCheck"
        Dim retVal As Boolean = False
        Try
            ' Y is true for Y itself and for the combined letters P, F and A that include the Y
            ' axis.
            Select Case DirectionOfCheck
                Case "Y", "P", "F", "A"
                    retVal = True
            End Select
        Catch ex As Exception

        End Try
        Return retVal
    End Function
    ''' <summary>
    ''' Check if the rule of Lanromex ID(DirectionOfCheck) to check along with Z-direction
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsZInDirectionOfCheck() As Boolean
        Const ConstSubName As String = "IsZInDirectionOfCheck"
        Dim retVal As Boolean = False
        Try
            ' Z is true for Z itself and for the combined letters F, S and A that include the Z
            ' axis.
            Select Case DirectionOfCheck
                Case "Z", "F", "S", "A"
                    retVal = True
            End Select
        Catch ex As Exception

        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' Level input string may contains 3-left|4|3-right
    ''' we need to map it to the following attributes Lanromex ID level is a string splited by  symbol
    ''' 3-left->X 4->Y 3->Z   splis by |
    ''' </summary>
    ''' <param name="_CSVFeature"></param>
    ''' <param name="_LevelString"></param>
    ''' <returns></returns>
    Public Function AddLevelInformationFromLevelInputString(ByVal _CSVFeature As ClsCSVFeature,
                                                      ByVal _LevelString As String,
                                                      ByVal _Operation As ENUM_OPERATION) As Boolean
        ' The result is False only when an exception occurs. A count mismatch still returns True,
        ' even though nothing is stored then.
        Dim retVal As Boolean = False
        Const ConstSubName As String = "AddLevelInformationFromLevelInputString"
        ' Level contains of up to 3 attributes 3-left|4|3-right
        ' we need to assign the attributes orderly according to the rules 3-left->X 4->Y 3->Z
        ' feature is predefined as X Y-Z
        Try
            ' the value already contains X-left|Y|Z-right
            ' we need to convert it to array 
            Dim _locARRLevel() As String = _LevelString.Split("|"c)
            ' we need to check if number of attributes is matching to the Direction of Check
            ' Y-Z -> 4|3-right
            ' if the count is not matching then show warning message
            If _CSVFeature.Find_MismatchWithAxisNumber(_locARRLevel) Then
                ' In LATHEPROGMODE the mismatch is skipped silently; every other operation shows
                ' the warning.
                Select Case _Operation
                    Case ENUM_OPERATION.LATHEPROGMODE
                    Case Else
                        ' The message shows the Level property stored on the feature's own
                        ' attributes object, not the _LevelString argument being processed.
                        System.Windows.MessageBox.Show(String.Format("Mismatch between DirectionOfCheck and number of Level columns{0}{0}{1}         {2}-({3}) <-> {4}-({5})",
                                                        Environment.NewLine,
                                                        _CSVFeature.CSVFeatureName,
                                                        "DirectionOfCheck",
                                                        _CSVFeature.DirectionOfCheck,
                                                        "Level",
                                                        _CSVFeature.LanromexIDAttributes.Level),
                                        String.Format("{0} {1}", ConstClassName, ConstSubName), System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Information)
                End Select
            Else

                ' A "4" anywhere in the string takes priority: "3-left|4|3-right" sets only
                ' IsTypeFour, and "3-left|3-right" sets IsTypeThree. Neither flag is reset to
                ' False here, so flags set by an earlier call remain.
                If _LevelString.Contains("4") Then
                    IsTypeFour = True
                ElseIf _LevelString.Contains("3") Then
                    IsTypeThree = True
                End If

                ' we need to add it to AxisLevelAttributesPerFeature() array
                AxisLevelAttributesPerFeature = _locARRLevel
            End If
            retVal = True

        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, String.Format("{0} {1}", ConstClassName, ConstSubName), System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
        End Try
        Return retVal

    End Function

End Class

''' <summary>
''' Describes one K-field entry of a feature: its raw CSV text, the three flag holders parsed from
''' it, and the axis it is assigned to.
''' </summary>
<Serializable()>
Public Class ClsKFieldsPerAxis
    Private Const ConstClassName As String = "ClsKFieldsPerAxis"
    Protected _DefinitionInCSVFile As String
    Public Property DefinitionInCSVFile As String
        Get
            Return _DefinitionInCSVFile
        End Get
        Set(ByVal Value As String)
            _DefinitionInCSVFile = Value
        End Set
    End Property


    ''' <summary>
    ''' based on K-Field and Direction of Check Tol will be given as Minus, Plus, Nominal
    ''' </summary>
    ''' <remarks></remarks>
    Protected _Tol As CSV_TOL
    Public Property Tol As CSV_TOL
        Get
            Return _Tol
        End Get
        Set(ByVal Value As CSV_TOL)
            _Tol = Value
        End Set
    End Property
    ''' <summary>
    ''' based on order of K-Field per feature assigned to Axis
    ''' </summary>
    ''' <remarks></remarks>
    Protected _AssignedToAxis As String
    Public Property AssignedToAxis As String
        Get
            Return _AssignedToAxis
        End Get
        Set(ByVal Value As String)
            _AssignedToAxis = Value
        End Set
    End Property

#Region "ValueCanFail"
    
    ''' <summary>
    ''' Out of Tolerance
    ''' </summary>
    ''' <remarks></remarks>
    Protected _K2005 As New oK2005
    Public Property K2005 As oK2005
        Get
            Return _K2005
        End Get
        Set(ByVal Value As oK2005)
            _K2005 = Value
        End Set
    End Property

#End Region
    ''' <summary>
    ''' Classification of Tol
    ''' </summary>
    ''' <remarks></remarks>
    Protected _K2006 As New oK2006
    Public Property K2006 As oK2006
        Get
            Return _K2006
        End Get
        Set(ByVal Value As oK2006)
            _K2006 = Value
        End Set
    End Property


    ''' <summary>
    ''' Universal property Multi Points value (example IT or ET)
    ''' </summary>
    ''' <remarks></remarks>
    Protected _K2434 As New oK2434
    Public Property K2434 As oK2434
        Get
            Return _K2434
        End Get
        Set(ByVal Value As oK2434)
            _K2434 = Value
        End Set
    End Property

    Public Sub New()


    End Sub
    ''' <summary>
    ''' iCntIndex is the 1-based position of this K-field within the feature. It is used only to
    ''' pick the axis, together with the feature's DirectionOfCheck.
    ''' </summary>
    Public Sub New(ByVal _KFieldsItem As String,
                   ByVal _CSVFeature As ClsCSVFeature,
                   ByVal iCntIndex As Integer)
        Const ConstSubName As String = "Sub New()"
        Try
            ' An empty or Nothing item skips parsing and leaves DefinitionInCSVFile as Nothing.
            ' The axis assignment below still runs.
            If Not String.IsNullOrEmpty(_KFieldsItem) Then
                'STORE THE ORIGINAL CSV STRING FOR K FIELDS
                DefinitionInCSVFile = _KFieldsItem

                ' Splitting "IC;;CTQ" yields an empty middle token, which the loop skips.
                Dim _arrKFieldsItem() As String = _KFieldsItem.Split(";"c)

                For Each _item As String In _arrKFieldsItem
                    If String.IsNullOrEmpty(_item) Then
                        Continue For
                    End If
                    ' Matching is exact and case-sensitive, and unknown tokens are ignored. A
                    ' later token in the same group overwrites an earlier one, so "IC;SC" leaves
                    ' K2005 as SC.
                    Select Case _item
                        Case "IC"
                            K2005.Value = ENUM_K2005.IC
                        Case "SC"
                            K2005.Value = ENUM_K2005.SC
                        Case "CC"
                            K2005.Value = ENUM_K2005.CC
                        Case "CTQ"
                            K2006.Value = ENUM_K2006.CTQ
                        Case "BC"
                            K2434.Value = ENUM_K2434.BC
                    End Select
                Next
            End If
            ' defines AssignedToAxis property based on Direction of checj
            Select Case _CSVFeature.DirectionOfCheck
                Case "A" ' A-> X Y -> RT because if Assembly name convention defined the rule for Lanromex.
                    ' For A, positions 1, 2 and 3 map to X, Y and Z. Any other position leaves the
                    ' axis unset.
                    Select Case iCntIndex
                        Case 1
                            AssignedToAxis = "X"
                        Case 2
                            AssignedToAxis = "Y"
                        Case 3
                            AssignedToAxis = "Z"
                    End Select
                Case "P" ' P -> XYZ   Y -> RT
                    ' The two-axis letters assign only positions 1 and 2, following the same pairs
                    ' as the IsXInDirectionOfCheck family. For example, P gives X then Y, F gives
                    ' Y then Z, and S gives X then Z.
                    Select Case iCntIndex
                        Case 1
                            AssignedToAxis = "X"
                        Case 2
                            AssignedToAxis = "Y"
                    End Select
                Case "F" ' F -> YZS  Y -> RT
                    Select Case iCntIndex
                        Case 1
                            AssignedToAxis = "Y"
                        Case 2
                            AssignedToAxis = "Z"
                    End Select
                Case "S" ' S -> XYZ 
                    Select Case iCntIndex
                        Case 1
                            AssignedToAxis = "X"
                        Case 2
                            AssignedToAxis = "Z"
                    End Select
                ' V ignores the position, so every K-field of such a feature goes to "RT".
                Case "V" ' V -> everything -> RT
                    AssignedToAxis = "RT"

                ' Single-direction letters assign only the first K-field; positions 2 and higher
                ' stay unassigned.
                Case "X", "Y", "Z", "D", "W", "L", "N"
                    Select Case iCntIndex
                        Case 1
                            ' When the feature's point-label rule is active, the first field goes
                            ' to "RT". Otherwise it takes the direction letter itself; for
                            ' example, D yields "D".
                            If _CSVFeature.IsNewRTRuleForPointLabelActive Then ' point label
                                AssignedToAxis = "RT"
                            Else
                                AssignedToAxis = _CSVFeature.DirectionOfCheck
                            End If
                    End Select

            End Select

        Catch ex As Exception
            ' A failure is only displayed, so the object keeps any values set before the
            ' exception.
            System.Windows.MessageBox.Show(ex.Message, String.Format("{0} {1}", ConstClassName, ConstSubName), System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
        End Try

    End Sub

End Class
End Namespace
