' Holds the parsed pieces of a CSV input: tolerance rows (CSV_TOL) collected in CSV_TOLS by Type,
' text rows (CSV_TXT) whose items can be mirrored left to right, role/feature pairs (oPair,
' oPairs) whose feature vectors can be flipped, and name/value parameter pairs. A CSV_TOL is built
' from one comma-separated line, and when settings are passed it can fill empty limit columns from
' a default dimension tolerance. Mirroring works either by a regex replace of a feature name or by
' swapping L and R at fixed offsets inside regex matches. Several methods catch errors, show them
' in a WPF message box and then return their default result instead of throwing.
Option Explicit On

Imports Common.CommonEnumerations
Imports Common.ProcessThePPCommands
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Windows

Namespace ProcessINSFile
	''' <summary>
	''' One tolerance row; the parameterless constructor gives an empty row, the other constructor
	''' fills it from a CSV line.
	''' </summary>
	<Serializable()> _
	Public Class CSV_TOL
		Implements ICloneable
		Implements INotifyPropertyChanged

        ''' <summary>
        ''' Writes the auto-property backing field directly, so OutputFlag starts as "0" without
        ''' running an overriding setter in a derived class.
        ''' </summary>
        Sub New()

            _OutputFlag = "0"
        End Sub
		''' <summary>
		''' Column layout after the split: 0 is ignored, 1 Name, 2 Type, 3 Lower, 4 Upper, 5
		''' ReferenceSystem, 6 LinkedTolerance, 7 OutputFlag; columns past 7 are ignored.
		''' </summary>
		Sub New(ByVal sTolLine As String, ByVal _CSVSettings As oCSVSettings)

        _OutputFlag = "0"
        Try

            ' Must be set before parsing, because the empty-limit branches below read Firma and
            ' DimensionTolerance from it.
            Me.CSVSettings = _CSVSettings

            ' A plain split with no quote handling, so a comma inside a field shifts every later
            ' column; a Nothing line throws here and ends in the message box below.
            Dim arr As String() = sTolLine.Split(",")

            Me.CSVInputLine = sTolLine

            ' A missing or empty column leaves its property as it was (Nothing for strings),
            ' except the two limit columns, which may take a default.
            If arr.Length >= 2 Then
                If Not String.IsNullOrEmpty(arr(1)) Then
                    Me.Name = arr(1)
                End If
            End If

            If arr.Length >= 3 Then
                If Not String.IsNullOrEmpty(arr(2)) Then
                    Me.Type = arr(2)
                End If
            End If

            If arr.Length >= 4 Then
                If Not String.IsNullOrEmpty(arr(3)) Then
                    ' Removing only "+" turns "+-0.05" into "-0.05", so a symmetric entry gives a
                    ' negative lower limit before formatting with 3 as the second argument.
                    If arr(3).StartsWith("+-") Then
                        Me.Lower = ClsCSVFeatures.ToMTAFormattedString(arr(3).Replace("+", ""), 3)
                    Else
                        Me.Lower = ClsCSVFeatures.ToMTAFormattedString(arr(3), 3)
                    End If
                Else
                    ' Only TESTCOMPANY gets a default; with DimensionTolerance 0.1 Lower becomes
                    ' "-0.100" (current-culture separator) and the flag records that it was not
                    ' read from the file; other companies keep Lower as Nothing.
                    If Me.CSVSettings IsNot Nothing Then
                        Select Case Me.CSVSettings.Firma
                            Case ENUM_COMPANIES.TESTCOMPANY
                                Me.Lower = (-CSVSettings.DimensionTolerance).ToString("F3")
                                Me.IsLowerFromDefaultTolerance = True
                            Case Else
                        End Select
                    End If
                End If
            End If

            If arr.Length >= 5 Then
                If Not String.IsNullOrEmpty(arr(4)) Then
                    ' Here the whole "+-" is removed, so "+-0.05" gives "0.05", the positive
                    ' counterpart of the lower limit above.
                    If arr(4).StartsWith("+-") Then
                        Me.Upper = ClsCSVFeatures.ToMTAFormattedString(arr(4).Replace("+-", ""), 3)
                    Else
                        Me.Upper = ClsCSVFeatures.ToMTAFormattedString(arr(4), 3)
                    End If
                Else
                        ' Same default as for Lower but positive: DimensionTolerance 0.1 gives
                        ' "0.100".
                        If Me.CSVSettings IsNot Nothing Then
                            Select Case Me.CSVSettings.Firma
                                Case ENUM_COMPANIES.TESTCOMPANY
                                    Me.Upper = CSVSettings.DimensionTolerance.ToString("F3")
                                    Me.IsUpperFromDefaultTolerance = True
                                Case Else
                            End Select
                        End If
                End If
            End If

            If arr.Length >= 6 Then
                If Not String.IsNullOrEmpty(arr(5)) Then
                    Me.ReferenceSystem = arr(5)
                End If
            End If

            If arr.Length >= 7 Then
                If Not String.IsNullOrEmpty(arr(6)) Then
                    Me.LinkedTolerance = arr(6)
                End If
            End If

            If arr.Length >= 8 Then
                If Not String.IsNullOrEmpty(arr(7)) Then
                    Me.OutputFlag = arr(7)
                End If
            End If

        Catch ex As Exception
            ' Fields parsed before the failing step keep their values, so after an error the row
            ' can be partly filled.
            MessageBox.Show(ex.Message, "CSV_TOL - New(sTolLine)", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

		End Sub

        Private _CSVFeature As ClsCSVFeature
        Public Property CSVFeature As ClsCSVFeature
            Get
                Return Me._CSVFeature
            End Get
            Set(ByVal value As ClsCSVFeature)
                Me._CSVFeature = value
            End Set
        End Property

        Private _CSVSettings As oCSVSettings
        Public Property CSVSettings As oCSVSettings
            Get
                Return Me._CSVSettings
            End Get
            Set(ByVal value As oCSVSettings)
                Me._CSVSettings = value
            End Set
        End Property

        Public Property IsXYZOutputUnconditioned As Boolean

        Public Property CSVInputLine() As String ' Input (split by comma) line from CSV file for usage in RedeferDatum (Script 11)

        Public Overridable Property Name() As String ' DIN-Name

        Public Overridable Property AxisLetter() As String ' X,Y,Z für ProcessDMS; optional

        Public Overridable Property PossibleAxisLetters() As String()

        Public Overridable Property Nominal() As String ' 1.53 etc.

        Public Overridable Property IsPresentInPP() As Boolean

        Public Overridable Property IndexOfLineInCSVFile() As Integer

        Public Overridable Property Type() As String '/GR, /LR, /POS, /SYM

        Public Overridable Property Upper() As String

		Public Overridable Property Lower() As String

        Protected _IsUpperFromDefaultTolerance As Boolean
        ''' <summary>
        ''' This property and IsLowerFromDefaultTolerance are the only ones in this class whose
        ''' setters raise PropertyChanged; the auto-properties raise nothing.
        ''' </summary>
        Public Overridable Property IsUpperFromDefaultTolerance() As Boolean
            Get
                Return Me._IsUpperFromDefaultTolerance
            End Get
            Set(ByVal value As Boolean)
                Me._IsUpperFromDefaultTolerance = value
                OnPropertyChanged("IsUpperFromDefaultTolerance")
            End Set
        End Property

        Protected _IsLowerFromDefaultTolerance As Boolean
        Public Overridable Property IsLowerFromDefaultTolerance() As Boolean
            Get
                Return Me._IsLowerFromDefaultTolerance
            End Get
            Set(ByVal value As Boolean)
                Me._IsLowerFromDefaultTolerance = value
                OnPropertyChanged("IsLowerFromDefaultTolerance")
            End Set
        End Property

        Public Overridable Property ReferenceSystem() As String

        Public Overridable Property LinkedTolerance() As String

        Public Overridable Property OutputFlag() As String

        Public Property LanromexKFields As ClsKFieldsPerAxis

        Public Property LanromexLevelAttribute() As String

        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' This is a shallow copy. CSVFeature, CSVSettings, LanromexKFields and PossibleAxisLetters
            ' are shared with the original, and so are the PropertyChanged handlers.
            Return DirectCast(Me.MemberwiseClone(), CSV_TOL)
        End Function

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub

	End Class

    ''' <summary>
    ''' List of tolerance rows in which Add keeps at most one row per non-Nothing Type.
    ''' </summary>
    <Serializable()> _
    Public Class CSV_TOLS
        Inherits Collection(Of CSV_TOL)
        Implements ICloneable

        ''' <summary>
        ''' Returns the first row whose Type equals sType by ordinal, case-sensitive comparison, or
        ''' Nothing if there is none.
        ''' </summary>
        Public Function FindByType(ByVal sType As String) As CSV_TOL

            Dim oHit As CSV_TOL = Nothing

            Try

                For Each i As CSV_TOL In Me
                    If String.Equals(i.Type, sType) Then
                        oHit = i
                        Exit For
                    End If
                Next


            Catch ex As Exception
                MessageBox.Show(ex.Message, "CSV_TOLS - FindByType()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try

            Return oHit

        End Function

        ''' <summary>
        ''' A row whose Type already exists is dropped silently, so the first one added wins; rows
        ''' with a Nothing Type are always added. This Overloads method hides the base Add, so calls
        ''' made through a Collection(Of CSV_TOL) or IList reference skip the check.
        ''' </summary>
        Public Overloads Sub Add(ByVal value As CSV_TOL)

            Dim element As CSV_TOL = value

            If element.Type IsNot Nothing Then

                ' The VB = operator treats Nothing and "" as equal, while FindByType's
                ' String.Equals does not, so the two can disagree for rows with an empty Type.
                If Me.Where(Function(x) x.Type = element.Type).SingleOrDefault Is Nothing Then
                    MyBase.Add(element)
                End If

            Else
                MyBase.Add(element)
            End If

        End Sub

        ''' <summary>
        ''' MemberwiseClone is shallow: the clone and the original wrap the same inner item list and
        ''' share the same CSV_TOL objects.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return MemberwiseClone()
        End Function

    End Class


    ''' <summary>
    ''' One text row; Mirror and Mirror_Comments rewrite Items, while FindItemByString searches
    ''' AllItems.
    ''' </summary>
    <Serializable()> _
    Public Class CSV_TXT

        Public Overridable Property Name() As String

        Public Property CSVInputLine As String

        Public Overridable Property IndexOfLineInCSVFile() As Integer

        Public Overridable Property NumberOfItems() As Integer

        Public Overridable Property Items() As List(Of String) = New List(Of String)

        Public Overridable Property AllItems() As List(Of String) = New List(Of String)


        ''' <summary>
        ''' Shared guard for Mirror and Mirror_Comments: once either has run, both return True at
        ''' once, so the letters are not swapped back by a second call.
        ''' </summary>
        Public Property IsMirroredAlready As Boolean

        ''' <summary>
        ''' Mirrors Items list by substituting the FeatureName by flipping the appropriate left-right-id
        ''' </summary>
        ''' <param name="sMirroredID">The L or R or X</param>
        Public Function Mirror(ByVal CSVFeatureName As String, ByVal sMirroredID As String) As Boolean

            ' Returns True on success or when already mirrored; returns False after an error, with
            ' Items unchanged and the flag still unset.
            Dim bSuccess As Boolean = False

            Try

                If Me.IsMirroredAlready Then
                    Return True
                End If

                Dim l As List(Of String) = New List(Of String)
                Dim sItem As String
                For Each sItem In Me.Items
                    Dim ReplaceableText = CSVFeatureName
                    ' The feature name is used as a regex pattern without escaping, so characters
                    ' such as "." or "(" in it act as pattern syntax.
                    Dim oRegEx As Regex = New Regex(ReplaceableText)
                    If oRegEx.Matches(sItem).Count > 0 Then
                        ' Every match in the item is replaced; for example name "P_L1" with ID
                        ' "P_R1" turns "P_L1 bore" into "P_R1 bore". A "$" in the ID is read as a
                        ' substitution token by Regex.Replace.
                        Dim result As String = oRegEx.Replace(sItem, sMirroredID)
                        l.add(result)
                    Else
                        l.Add(sItem)
                    End If
                Next
                ' Items is swapped only after the whole loop succeeds, so an error part-way leaves
                ' the old list in place.
                Me.Items = l
                IsMirroredAlready = True
                bSuccess = True
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Public Class CSV_TXT - Mirror()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try

            Return bSuccess
        End Function

        ''' <summary>
        ''' Mirrors each item in place by swapping L and R at fixed positions inside matches of the
        ''' shared patterns, instead of replacing whole names.
        ''' </summary>
        Public Function Mirror_Comments() As Boolean

            Dim bSuccess As Boolean = False

            Try

                If Me.IsMirroredAlready Then
                    Return True
                End If

                Dim l As List(Of String) = New List(Of String)

                Dim sItem As String
                For Each sItem In Me.Items

                    ' CType builds a new char array, so edits below never change sItem itself.
                    Dim carr As Char() = CType(sItem, Char())
                        Dim ReplaceableText = SharedPattern.RegexPattern.PatternVWMP & "|" & SharedPattern.RegexPattern.PatternDistanz
                        Dim col As MatchCollection = Nothing
                        Dim oRegEx As Regex = New Regex(ReplaceableText)
                        col = oRegEx.Matches(sItem)

                        If col.Count > 0 Then

                        For Each m As Match In col

                            Dim s As String = m.Value

                            ' The characters checked are those 1 and 10 past the start of the
                            ' match; a match at index 4 checks indexes 5 and 14.
                            Dim idx As Int32() = New Int32() {1, 10}

                            For Each i As Int32 In idx

                                Dim x As Int32 = m.Index + i

                                Dim c As Char = carr(x)

                                ' Only an L or an R is swapped; any other character at those
                                ' positions is left as it is.
                                Select Case c
                                    Case "L"c
                                        carr(x) = "R"c
                                    Case "R"c
                                        carr(x) = "L"c
                                    Case Else
                                End Select

                            Next
                        Next

                        l.Add(New String(carr))

                    Else

                        l.Add(sItem)

                    End If

                Next

                Me.Items = l
                IsMirroredAlready = True
                bSuccess = True
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Public Class CSV_TXT - Mirror_Comments()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try

            Return bSuccess
        End Function

        ''' <summary>
        ''' Returns the first entry of AllItems that contains the text, or an empty string if none
        ''' does; an empty search text matches the first entry.
        ''' </summary>
        Public Function FindItemByString(ByVal sItemToFind) As String
            Dim sHit As String = String.Empty
            Try

                For Each s As String In Me.AllItems

                    If s.Contains(sItemToFind) Then
                        sHit = s
                        Exit For
                    End If

                Next

            Catch ex As Exception
                MessageBox.Show(ex.Message, "CSV_TXT - FindItemByString()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try

            Return sHit
        End Function

		''' <summary>
		''' Shared version for a raw input line that also matches the reference-plane pattern and
		''' checks offsets 1 and 9. It has no mirrored flag, so calling it again on its own output
		''' swaps the letters again.
		''' </summary>
		Shared Function Mirror_InputLine(ByVal Line As String) As String

			Dim sFinal As String = Line

			Try

                Dim carr As Char() = CType(Line, Char())
                Dim ReplaceableText = SharedPattern.RegexPattern.PatternVWMP & "|" & SharedPattern.RegexPattern.PatternDistanz & "|" & SharedPattern.RegexPattern.PatternVW_RefPlane
                Dim col As MatchCollection = Nothing
                Dim oRegEx As Regex = New Regex(ReplaceableText)
                col = oRegEx.Matches(Line)

                If col.Count > 0 Then

                    For Each m As Match In col

                        Dim s As String = m.Value

                        ' Offsets differ from Mirror_Comments (9 instead of 10): a match at index
                        ' 0 checks indexes 1 and 9.
                        Dim idx As Int32() = New Int32() {1, 9}

                        For Each i As Int32 In idx

                            Dim x As Int32 = m.Index + i

                            Dim c As Char = carr(x)

                            Select Case c
                                Case "L"c
                                    carr(x) = "R"c
                                Case "R"c
                                    carr(x) = "L"c
                                Case Else
                            End Select

                        Next
                    Next

                    ' The line is replaced only when something matched; after an error the
                    ' original Line is returned, as sFinal was initialised to it.
                    sFinal = New String(carr)

                End If

			Catch ex As Exception
                MessageBox.Show(ex.Message, "Public Class CSV_TXT - Mirror_InputLine()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try

            Return sFinal

        End Function

	End Class

	<Serializable()> _
	Public Class MissingReferenceFeatures

		Public Overridable Property IDs() As String

		Public Overridable Property StrategyName() As String

	End Class

    ''' <summary>
    ''' Pairs a role name with a feature name and a CSVFeature whose vector can be flipped and
    ''' reset.
    ''' </summary>
    <Serializable()> _
    Public Class oPair
        Implements ICloneable

        Sub New()

        End Sub

        ''' <summary>
        ''' Replaces the feature made by the property initialiser, which runs before this body;
        ''' passing Nothing leaves the pair without a feature.
        ''' </summary>
        Sub New(_CSVFeature As ClsCSVFeature)

            Try

                Me.CSVFeature = _CSVFeature


            Catch ex As Exception
                Dim sTitle As String = String.Format("{0} - {1}", "Sub New()", "oPair")
                MessageBox.Show(ex.Message)
            End Try

        End Sub

        Public Overridable Property RoleName() As String

        Public Overridable Property FeatureName() As String

        Public Overridable Property CSVFeature() As ClsCSVFeature = New ClsCSVFeature


        ''' <summary>
        ''' Has no null check or error handling, unlike UnFlip, and returns True whenever FlipVector
        ''' returns without throwing.
        ''' </summary>
        Public Function Flip() As Boolean

            Me.CSVFeature.FlipVector()

            Return True
        End Function

        ''' <summary>
        ''' Returns False when there is no feature or when the reset throws.
        ''' </summary>
        Public Function UnFlip() As Boolean

            Dim Result As Boolean = False

            Try

                If CSVFeature IsNot Nothing Then
                    CSVFeature.ResetToUnflippedVector()
                    Result = True
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, "oPair - UnFlip()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try

            Return Result
        End Function

        ''' <summary>
        ''' The shallow copy gets its own cloned CSVFeature, so flipping the clone does not flip the
        ''' original's vector.
        ''' </summary>
        Function Clone() As Object Implements ICloneable.Clone

            Dim oPair As oPair = New oPair()
            oPair = DirectCast(Me.MemberwiseClone(), oPair)
            oPair.CSVFeature = DirectCast(Me.CSVFeature.Clone(), ClsCSVFeature)

            Return oPair
        End Function

        Public Overrides Function ToString() As String
            Return String.Format("{0}, {1}", Me.RoleName, Me.FeatureName)
        End Function

    End Class

    <Serializable()>
    Public Class oPairs
        Inherits ObservableCollection(Of oPair)

        ''' <summary>
        ''' SingleOrDefault throws if two pairs share the role name, whereas FindPairByRoleName
        ''' returns the first; both compare ordinally and case-sensitively.
        ''' </summary>
        Public Function GetPairByRoleName(ByVal Rolename As String) As oPair
            Return Me.Where(Function(x) String.Equals(Rolename, x.RoleName)).SingleOrDefault()
        End Function

        Public Function FindPairByRoleName(ByVal Rolename As String) As oPair

            Dim oHit As oPair = Nothing

            For Each i As oPair In Me
                If String.Equals(i.RoleName, Rolename) Then
                    oHit = i
                    Exit For
                End If
            Next

            Return oHit

        End Function
        
        ''' <summary>
        ''' First pair whose FeatureName equals the argument exactly, or Nothing.
        ''' </summary>
        Public Function FindPairByFeatureName(ByVal Featurename As String) As oPair

            Dim oHit As oPair = Nothing

            For Each i As oPair In Me
                If String.Equals(i.FeatureName, Featurename) Then
                    oHit = i
                    Exit For
                End If
            Next

            Return oHit

        End Function

    End Class

    ''' <summary>
    ''' Helper class for storing Param=Value pairs in oInsFeaturePoint
    ''' </summary>
    <Serializable()> _
    Public Class oParamPair
        Implements ICloneable

        Sub New()
        End Sub

        ''' <summary>
        ''' Writes the backing fields directly, so overriding setters in a derived class are not run
        ''' here.
        ''' </summary>
        Sub New(ParamName As String, ParamValue As String)
            _ParamName = ParamName
            _ParamValue = ParamValue
        End Sub

        Public Overridable Property ParamName() As String

        Public Overridable Property ParamValue() As String

        ''' <summary>
        ''' CDbl uses the current culture, so "1.5" and "1,5" parse differently by locale; Nothing
        ''' or empty gives NaN, and non-numeric text throws.
        ''' </summary>
        Public ReadOnly Property dParamValue() As Double
            Get
                If (Not String.IsNullOrEmpty(Me.ParamValue)) Then Return CDbl(Me.ParamValue) Else Return Double.NaN
            End Get
        End Property

        Public Overridable Property ParamValueUnflipped() As String


        Public Overridable Property IsChangeOn_ParamValue() As Boolean

        Public Property IsChangeOn_ParamValue_Reason() As New List(Of String)


        ''' <summary>
        ''' Shallow: the clone shares the IsChangeOn_ParamValue_Reason list with the original, so
        ''' adding a reason to one shows in both.
        ''' </summary>
        Function Clone() As Object Implements System.ICloneable.Clone
            Return MemberwiseClone()
        End Function

        Public Overrides Function ToString() As String
            Return String.Format("{0}={1}", Me.ParamName, Me.ParamValue)
        End Function

    End Class

End Namespace
