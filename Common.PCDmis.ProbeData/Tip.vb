' Parses one tip from its text lines. The tip number comes from a separate name string, the item
' name, tip name and type from the ITEM line, and the point, vector, diameter and type from a
' hotspot line. It also links the tip to its parent item and copies that item's connection address
' under the same rule ProbedatItem uses. Failures are shown in a message box and rethrown.
Imports System.Text.RegularExpressions
Imports Common.Math.SOLLETIX

Public Class Tip
#Region "Declarations"
    Private _iConnectionAddress As Integer

    Private _ParentProbedatItem As ProbedatItem
    Private _Diameter As Double
    Private _Type As String
    Private _ItemName As String
    Private _TipName As String
    Private _Tipnummer As Integer

    Private _OffsetZumTaster As Point
    Private _Point As Point
    Private _Vector As Vektor3

#End Region
#Region "New & Shared"
    Public Sub New(ListOfLinesPerItem As List(Of String), ByRef ConnectedProbedatItem As ProbedatItem, TipnameInProbeFile As String)
        Dim sMsg As String = $"Class { NameOf(Tip)} - Sub New()"
        Dim Flds() As String
        Dim sPattern As String
        Dim matchResult As Match

        Try
            ' Returning here skips everything, so the tip keeps Tipnummer 0, no parent and default
            ' values for its names and geometry.
            If ListOfLinesPerItem Is Nothing Then Exit Sub

            ' The pattern is one or more digits, a colon, a space, then letters, digits, '_' or '-'.
            ' All digits directly before the colon are read, so "12: T1" gives Tipnummer 12.
            ' Without a match Tipnummer stays 0.
            sPattern = "[0-9]+[:][ ][A-Z0-9_-]*"
            ' A Nothing name string makes Regex.Match throw, which goes through the message box
            ' and the rethrow.
            matchResult = Regex.Match(TipnameInProbeFile, sPattern, RegexOptions.IgnoreCase)
            If matchResult.Success Then
                Dim sVal As String = matchResult.Value
                ' The matched text holds exactly one colon, so this split gives two parts whenever
                ' the match succeeds.
                Flds = matchResult.Value.Split(":"c)
                If Flds.Length = 2 Then
                    If Integer.TryParse(Flds(0), _Tipnummer) = False Then
                        _Tipnummer = 0
                    End If
                End If
            End If

            _ParentProbedatItem = ConnectedProbedatItem

            ' Lines are read in order, so a hotspot line after the ITEM line overwrites the Type
            ' taken from the ITEM line. Of two lines of the same kind, the later one wins.
            For Each sZeile As String In ListOfLinesPerItem
                ' The prefix test is case-sensitive. A line with more or fewer than one colon
                ' leaves ItemName unchanged.
                If sZeile.StartsWith("ITEM", StringComparison.CurrentCulture) Then
                    Flds = sZeile.Split(":"c)
                    If Flds.Length() = 2 Then
                        _ItemName = Flds(1)
                    End If
                    Flds = If(ItemName, String.Empty).Split(" "c)
                    ' Tracing "ITEM:T1 BALL": ItemName is "T1 BALL", TipName "T1" and Type "BALL".
                    ' With a space after the colon the split gives three fields, and TipName and
                    ' Type stay unset.
                    If Flds.Length = 2 Then
                        _TipName = Flds(0)
                        _Type = Flds(1)
                    End If
                ElseIf sZeile.StartsWith("hotspot", StringComparison.CurrentCulture) Then
                    ' The trimmed line needs exactly 10 fields. Fields 1-3 are the point, 4-6
                    ' the vector, 8 the diameter and 9 the type, and field 7 is not read. The
                    ' numbers are read with the file's decimal point whatever the culture, and a
                    ' non-numeric field throws.
                    Flds = sZeile.Trim.Split(" "c)
                    ' For example "hotspot 1 2 3 0 0 1 0 4 RUBY" gives Point (1, 2, 3), Vector (0,
                    ' 0, 1), Diameter 4 and Type RUBY. Any other field count leaves these unset.
                    If Flds.Length = 10 Then
                        Dim inv = Globalization.CultureInfo.InvariantCulture
                        _Point = New Point(Double.Parse(Flds(1), inv), Double.Parse(Flds(2), inv), Double.Parse(Flds(3), inv))
                        _Vector = New Vektor3(Double.Parse(Flds(4), inv), Double.Parse(Flds(5), inv), Double.Parse(Flds(6), inv))
                        _Diameter = Double.Parse(Flds(8), inv)
                        _Type = Flds(9)
                    End If
                End If
            Next

            ' OffsetZumTaster is set to a parameterless Point here. It is the one geometric value
            ' the caller may replace later through its setter.
            OffsetZumTaster = New Point

            ' The same address inheritance as in ProbedatItem. The parent may have no
            ' ConnectDictionary here.
            If ConnectedProbedatItem IsNot Nothing AndAlso
                ConnectedProbedatItem.ConnectDictionary IsNot Nothing AndAlso
                ConnectedProbedatItem.ConnectDictionary.Count > 0 AndAlso
                ConnectedProbedatItem.iConnectionAddress > 0 Then
                Me.iConnectionAddress = ConnectedProbedatItem.iConnectionAddress
            End If

        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, sMsg, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
            Throw
        End Try
    End Sub

    Public Property iConnectionAddress As Integer
        Get
            Return _iConnectionAddress
        End Get
        Set(value As Integer)
            _iConnectionAddress = value
        End Set
    End Property
    Public ReadOnly Property ParentProbedatItem As ProbedatItem
        Get
            Return _ParentProbedatItem
        End Get
    End Property
    Public ReadOnly Property Diameter As Double
        Get
            Return _Diameter
        End Get
    End Property
    Public ReadOnly Property Type As String
        Get
            Return _Type
        End Get
    End Property
    Public ReadOnly Property ItemName As String
        Get
            Return _ItemName
        End Get
    End Property
    Public ReadOnly Property TipName As String
        Get
            Return _TipName
        End Get
    End Property
    Public ReadOnly Property Tipnummer As Integer
        Get
            Return _Tipnummer
        End Get
    End Property
    Public Property OffsetZumTaster As Point
        Get
            Return _OffsetZumTaster
        End Get
        Set(value As Point)
            _OffsetZumTaster = value
        End Set
    End Property
    Public ReadOnly Property Point As Point
        Get
            Return _Point
        End Get
    End Property
    Public ReadOnly Property Vector As Vektor3
        Get
            Return _Vector
        End Get
    End Property
#End Region

    Public Overrides Function ToString() As String
        ' For example Tipnummer 12 and ItemName "T1 BALL" give "#12 T1 BALL".
        Return $"#{ Tipnummer} { ItemName}"
    End Function

End Class
