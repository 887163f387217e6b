Imports System.Text.RegularExpressions

Namespace SharedPattern
''' <summary>
''' Regular expressions for the IDs and comment texts the converter builds and tests.
''' A VW measuring point ID has 14 characters, e.g. "MRREF1200_RVBA": one of MFQBE, the side
''' L or R (index 1), three capitals, four digits, one of _ZAB, one of LRVHOU_ (index 10, the
''' second side letter that Get_MirroredFeatureID swaps), the evaluation rule (a capital or _,
''' index 11), then the measuring principle (e.g. BA).
''' An auxiliary point appends "_nn" ("MRREF1200_RVBA_01"); a slice plane is "E" + the characters
''' 1..4 of an ID + a 4-digit counter + "_____" ("ERREF0001_____").
''' </summary>
Public Class RegexPattern
    Public Const PatternVWMP As String = "[MFQBE][LR][A-Z]{3}\d{4}[_ZAB][LRVHOU_][A-Z_][A-Z][A-Z]"
    Public Const PatternVWMPFeature As String = PatternVWMP
    Public Const PatternVWMPHilfspunkt As String = PatternVWMP & "_\d\d"
    Public Const PatternVW_RefPlane As String = "E[LR][A-Z]{3}\d{4}_____"
    ''' <summary>A VW distance: "D", then the same side/number layout as a measuring point.</summary>
    Public Const PatternDistanz As String = "D[LR][A-Z]{3}\d{4}[_ZAB][LRVHOU_][A-Z_][A-Z][A-Z]"
    ''' <summary>Lanromex: side letter, 3-digit feature number, sequence letter, measuring task,
    ''' direction of check; optionally model type (2) and the last 3 digits of the part number.</summary>
    Public Const m_PatternLanromexID As String = "[A-Z]\d{3}[A-Z][A-Z0-9][A-Z0-9]([A-Z0-9]{2}\d{3})?"
    ' The callers only test for exactly one match at the start of an ID, and give no layout of
    ' these IDs: an ID of one piece (letters, digits, "_", "-"; "." too for IXVIVAN) passes,
    ' an ID with a blank or another separator does not. TorlaRia names are upper case.
    Public Const m_PatternTorlaRiaID As String = "[A-Z0-9][A-Z0-9_-]*"
    Public Const m_PatternDaimlerID As String = "[A-Za-z0-9][A-Za-z0-9_-]*"
    Public Const m_PatternBMWID As String = "[A-Za-z0-9][A-Za-z0-9_.-]*"
    ''' <summary>The RPS number in an alignment comment, e.g. "RPS(3)" in "RPS(3)[Fx|Fz|fy]".</summary>
    Public Const RPSIndentifier As String = "RPS\(\d+\)"
    ''' <summary>An axis token of an RPS comment: F, H, S, T or f and the axis letters, e.g. "Fxz".</summary>
    Public Const RPSMainAlignAxis As String = "[FHSTf][XYZxyz]+"

    ''' <summary>
    ''' True when the pattern matches the ID exactly once, at its start (as VerifyIf's tests do).
    ''' </summary>
    Public Shared Function IsIDMatchingPattern(ByVal sID As String, ByVal sPattern As String) As Boolean
        If String.IsNullOrEmpty(sID) Then Return False
        Dim m As MatchCollection = New Regex(sPattern).Matches(sID)
        Return m.Count = 1 AndAlso m(0).Index = 0
    End Function
End Class
End Namespace
