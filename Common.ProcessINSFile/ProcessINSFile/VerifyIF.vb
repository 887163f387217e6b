' Static yes/no checks used while turning imported CSV features into part-program commands: they
' classify measurement-principle codes, feature-type strings, command type codes and feature IDs,
' and they look up commands in the part-program command collections. Every method does its work
' inside Try/Catch. An exception that reaches the outer catch shows a WPF exclamation box,
' captioned with the class name and the method, and the method then returns its default value. The
' ID checks build a pattern from SharedPattern.RegexPattern and accept an ID only when there is
' exactly one match and it starts at index 0. Some checks also write flags onto the CSV feature
' passed in: IsFeatureNebenRPSOrEinstellpunkt calls IsPOPunktNebenRPS and then
' IsFeatureInAlignmentLoop, and that last one, like IsCopCommandPresent, moves the collection's
' insertion point.
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices
Imports System.Globalization
Imports System.IO.StreamReader
Imports Common.PCDWrapper
Imports Common.PCDWrapper.SharedClasses
Imports Common.CommonEnumerations
Imports Common.BasisKlassen
Imports Common.ProcessThePPCommands.SharedPattern
Imports System.Windows
Imports Common.Math.WAI

Namespace ProcessINSFile
Public Class VerifyIf

    ''' <summary>
    ''' Forms the first half of the message-box captions, joined to the method name with " - ".
    ''' </summary>
    Private Const ConstClassName As String = "VerifyIf"

#Region " IPE CSV -> PCD3: Mapping"

    ''' <summary>
    ''' Wraps the service vector in a Vektor3 and rejects it only when its length is exactly zero.
    ''' For example, (0,0,0) gives False and (0,0,1) gives True. A vector of tiny but nonzero length
    ''' still passes, because the comparison is exact equality with 0.
    ''' </summary>
    Public Shared Function IsValidVector3D(ByVal _Vector3D As IppDMSServiceLibraryNS.IppDmsNS.Vector3D) As Boolean
        Dim bResult As Boolean = False
        Try
            Dim myVector3D As New Common.Math.WAI.Vektor3(_Vector3D.x, _Vector3D.y, _Vector3D.z)
            If myVector3D.Lenght = 0 Then
                bResult = False
                Exit Try
            End If
            bResult = True
        Catch ex As Exception
            Dim sCaption = String.Format("{0} - {1}", ConstClassName, "IsValidVector3D")
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Three tests must all pass for True: the command is not Nothing, its type code is 32000, and
    ''' its "VWMP" toolkit string starts with the two-character prefix tested below. If the toolkit
    ''' value comes back as Nothing, the StartsWith call throws, and the catch shows a box and
    ''' returns False.
    ''' </summary>
    Public Shared Function IsESFMatchCadSupported(ByVal Cmd As PcdLrn.ICommand) As Boolean
        Dim bResult As Boolean = False
        Try
            If Cmd IsNot Nothing Then
                If CInt(Cmd.Type) = 32000 Then
                    If CType(Cmd.GetToolkitData("VWMP"), String).StartsWith("VW") = True Then
                        bResult = True
                    End If
                End If
            End If
        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsESFMatchCadSupported"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Applies exactly the same three tests as IsESFMatchCadSupported: a non-null command, type
    ''' code 32000, and the toolkit-string prefix. Only the caption shown on an exception is
    ''' different.
    ''' </summary>
    Public Shared Function IsESFeatureForVW(ByVal Cmd As PcdLrn.ICommand) As Boolean
        Dim bResult As Boolean = False
        Try
            If Cmd IsNot Nothing Then
                If CInt(Cmd.Type) = 32000 Then
                    If CType(Cmd.GetToolkitData("VWMP"), String).StartsWith("VW") = True Then
                        bResult = True
                    End If
                End If
            End If
        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsESFeatureForVW"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Evaluates the PROBEDATA("TDIAM") expression in the context of the given command and reads it
    ''' as an IVariable double. Only a value of exactly 0 yields True; any other diameter, or a
    ''' Nothing command (which is traced), yields False.
    ''' </summary>
    Public Shared Function IsLaserProbeActive(ByVal Cmd As PcdLrn.ICommand) As Boolean
        Dim bResult As Boolean = False
        Try
            If Cmd Is Nothing Then
                System.Diagnostics.Trace.WriteLine("VerifyIf - IsLaserProbeActive()  Cmd Is Nothing")
                bResult = False
                Exit Try
            End If
            Dim sDiameterProbeValue As Double
            ' If SolveExpression returns something that is not an IVariable, the CType throws and
            ' the outer catch reports it.
            sDiameterProbeValue = CType(Cmd.SolveExpression("PROBEDATA(""TDIAM"")"), PcdLrn.IVariable).DoubleValue
            If sDiameterProbeValue = 0 Then
                bResult = True
                Exit Try
            Else
                System.Diagnostics.Trace.Flush()
            End If
        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsLaserProbeActive"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Accepts any command whose numeric type lies in the inclusive range 270 to 281. For example,
    ''' 275 gives True, and 269 or 282 gives False. A Nothing command returns False without a
    ''' message.
    ''' </summary>
    Public Shared Function IsLaserFeature(ByVal Cmd As PcdLrn.ICommand) As Boolean
        Dim bResult As Boolean = False
        Try
            If Cmd Is Nothing Then
                bResult = False
                Exit Try
            End If
            Dim oType As PcdLrn.OBTYPE = Cmd.Type
            Select Case CInt(oType)
                Case 270 To 281
                    bResult = True
            End Select
        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsLaserFeature"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Inserts a temporary command of type 277 into Cmd's own collection so that the application
    ''' assigns it an ID. It copies that ID into sCopID, deletes the temporary command, and reports
    ''' whether the collection still resolves an item under that ID. sCopID is an output parameter:
    ''' the caller gets the generated ID even when the result is False.
    ''' </summary>
    Public Shared Function IsCopCommandPresent(ByVal Cmd As PcdLrn.ICommand, ByRef sCopID As String) As Boolean
        Dim bResult As Boolean = False

        Try
            If Cmd Is Nothing Then
                bResult = False
                Exit Try
            End If

            ' Cmd.Parent is the commands collection that holds Cmd; both the temporary insert and
            ' the later lookup happen there.
            Dim Cmds As PcdLrn.Commands = Cmd.Parent
            Dim CWCmd As New ClsCommandWrapper(CType(Cmd, PcdLrn.Command), Nothing)
            Dim TmpCmd As PcdLrn.Command = Nothing

            'Temporär eine Kopie einfügen, um den ID zu bekommen
            Try
                ' If the insert fails, the method returns False at once and leaves sCopID with
                ' whatever value the caller passed in.
                TmpCmd = Cmds.Add(CType(277, PcdLrn.OBTYPE), True)
            Catch ex As Exception
                bResult = False
                Return bResult
            End Try
            ' Field type 3, index 0, of the new command is read as its ID text. This must happen
            ' before Remove, while the command still exists.
            sCopID = TmpCmd.GetText(CType(3, PcdLrn.ENUM_FIELD_TYPES), 0)

            ' After the temporary command is removed, the insertion point is moved back to just
            ' after Cmd. Later inserts by other code therefore land after Cmd rather than wherever
            ' the temporary add left the insertion point.
            TmpCmd.Remove()
            Cmds.InsertionPointAfter(CType(Cmd, PcdLrn.Command))
            ' The final result depends only on whether Item resolves the generated ID in this
            ' collection.
            If Cmds.Item(sCopID) IsNot Nothing Then
                bResult = True
            End If

        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsCopCommandPresent"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return bResult
    End Function

    ''' <summary>
    ''' Tests Cmd.ID against the PatternVWMPFeature regex. It needs exactly one match, starting at
    ''' index 0. Two matches give False even if the first starts at 0, and a single match that
    ''' starts at index 3 also gives False. A Nothing command throws on Cmd.ID and is reported by
    ''' the catch.
    ''' </summary>
    Public Shared Function IsFeatureWithVWName(ByVal Cmd As PcdLrn.ICommand) As Boolean
        Dim bResult As Boolean = False
        Try
            Dim RegexMP_VW As Regex
            Dim mtcmp_VW As MatchCollection = Nothing
            RegexMP_VW = New Regex(Common.ProcessThePPCommands.SharedPattern.RegexPattern.PatternVWMPFeature)
            mtcmp_VW = RegexMP_VW.Matches(Cmd.ID)
            ' The nested single-line If needs both conditions; the Index check runs only when the
            ' count is 1, so it never indexes an empty collection.
            If mtcmp_VW.Count = 1 Then If mtcmp_VW(0).Index = 0 Then bResult = True
        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsFeatureWithVWName"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' The default here is True, unlike most checks in this class. Only "DIST", "SYM", "FRM" and
    ''' "SPT" return False, so any other string, including an unknown one, counts as exportable. All
    ''' four excluded types are accepted by IsSupportedFeatureForIXVIVAN.
    ''' </summary>
    Public Shared Function IsXYZExportFeature(ByVal sFeatureType As String) As Boolean
        Dim bResult As Boolean = True
        Try

            Select Case sFeatureType
                Case "DIST", "SYM", "FRM", "SPT"
                    bResult = False
            End Select
        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsXYZExportFeature"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Command overload: runs the m_PatternLanromexID rule (one match, at index 0) on Cmd.ID. It
    ''' has its own copy of the regex code instead of calling the string overload.
    ''' </summary>
    Public Shared Function IsFeatureWithLanromexName(ByVal Cmd As PcdLrn.ICommand) As Boolean
        Dim bResult As Boolean = False
        Try
            Dim RegexMP_Lanromex As Regex
            Dim mtcmp_Lanromex As MatchCollection = Nothing
            RegexMP_Lanromex = New Regex(Common.ProcessThePPCommands.SharedPattern.RegexPattern.m_PatternLanromexID)
            mtcmp_Lanromex = RegexMP_Lanromex.Matches(Cmd.ID)
            If mtcmp_Lanromex.Count = 1 Then If mtcmp_Lanromex(0).Index = 0 Then bResult = True
        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsFeatureWithLanromexName"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' String overload of the same pattern rule. IsLanromexTracefieldCmd calls it once for each
    ''' word of a comment line until one word passes.
    ''' </summary>
    Public Shared Function IsFeatureWithLanromexName(ByVal sID As String) As Boolean
        Dim bResult As Boolean = False
        Try
            Dim RegexMP_Lanromex As Regex
            Dim mtcmp_Lanromex As MatchCollection = Nothing
            RegexMP_Lanromex = New Regex(Common.ProcessThePPCommands.SharedPattern.RegexPattern.m_PatternLanromexID)
            mtcmp_Lanromex = RegexMP_Lanromex.Matches(sID)
            If mtcmp_Lanromex.Count = 1 Then If mtcmp_Lanromex(0).Index = 0 Then bResult = True
        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsFeatureWithLanromexName" & "()"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Searches every part program in the parent PartPrograms collection, going by index from 1 to
    ''' Count. In each one it tries four names in turn, for example "A1", "A1_PO", "A1_PO_N" and
    ''' then "_A1" for sID "A1". The first hit fills cmdFeature and returns True. If nothing is
    ''' found, cmdFeature keeps the value the caller passed.
    ''' </summary>
    Public Shared Function IsFeaturePresentInPP( _
                                            ByVal Cmds As PcdLrn.Commands _
                                            , ByVal sID As String _
                                            , Optional ByRef cmdFeature As PcdLrn.Command = Nothing _
                                        ) As Boolean
        Dim bResult As Boolean = False

        Try
            'Suchen nach Merkmal mit der ID unabhängig vom KO-System

            Dim PartProgs As PcdLrn.PartPrograms = CType(Cmds.Parent, PcdLrn.IPartProgram).Parent
            Dim Cmd As PcdLrn.Command

            'It's cleaner to start with the most current Part Programm and exit with the first match, because many Management systems deletes the measured feature in the head Part Programm while the other PartProgramms keep the measured features regardless the measurement fails or succeeds

            For i As Integer = 1 To PartProgs.Count
                ' Each collection item is cast to IPartProgram so that its own Commands collection
                ' can be searched. The PartPrograms collection is indexed from 1 here.
                Dim PPCmds As PcdLrn.Commands = CType(PartProgs.Item(i), PcdLrn.IPartProgram).Commands

                '1. Check if the feauture occurrence in the actual PP neutral to the KOS
                Cmd = PPCmds.Item(sID)
                ' The suffixed and prefixed variants are tried only when the plain ID is not
                ' found, so an exact match always takes priority within one program.
                If Cmd Is Nothing Then
                    Cmd = PPCmds.Item(sID + "_PO")
                    If Cmd Is Nothing Then Cmd = PPCmds.Item(sID + "_PO_N")
                    If Cmd Is Nothing Then Cmd = PPCmds.Item("_" + sID)
                End If
                'If Cmd is not nothing then no need to search more PP's
                If Not Cmd Is Nothing Then
                    cmdFeature = Cmd
                    bResult = True
                    Exit Try
                End If
            Next

        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsFeaturePresentInPP"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return bResult
    End Function

    ''' <summary>
    ''' Searches only the given collection, not the other open programs. The suffixed names come
    ''' from GiveMe.PO_PointIDBasedOnCompanyName, first with False and then with True, so which
    ''' suffixes are tried depends on _Firma. Unlike IsFeaturePresentInPP, there is no
    ''' underscore-prefixed variant.
    ''' </summary>
    Public Shared Function IsFeaturePresentInActivePP( _
                                            ByVal _Firma As ENUM_COMPANIES _
                                            , ByVal _Cmds As PcdLrn.Commands _
                                            , ByVal sID As String _
                                            , Optional ByRef cmdFeature As PcdLrn.Command = Nothing _
                                        ) As Boolean
        Dim bResult As Boolean = False
        ' The caption is built before the Try so that the outer catch can use it without building
        ' it again.
        Dim sCaption = String.Format("{0} - {1}", ConstClassName, "IsFeaturePresentInActivePP")

        Try
            If _Cmds Is Nothing Then
                bResult = False
                Exit Try
            End If

            Dim Cmds As PcdLrn.Commands = _Cmds
            Dim Cmd As PcdLrn.Command
            Dim sID_PO As String
            Dim SID_PO_N As String

            'Suchen nach Merkmal mit der ID unabhängig vom KO-System

            Try
                ' An exception from the exact-ID lookup counts as "not present": the method
                ' returns False at once and never tries the suffixed names.
                Cmd = Cmds.Item(sID)
            Catch ex As Exception
                bResult = False 'No feature 
                Return bResult
            End Try

            ' Both variant names are computed even when the exact lookup already succeeded; they
            ' are only used when Cmd is Nothing.
            sID_PO = GiveMe.PO_PointIDBasedOnCompanyName(_Firma, sID, False)
            SID_PO_N = GiveMe.PO_PointIDBasedOnCompanyName(_Firma, sID, True)

            'Check if the feauture is meassured as counter part
            If Cmd Is Nothing Then

                '1. Check if exists feature occurrence neutral to the KOS
                Cmd = Cmds.Item(sID_PO)
                If Cmd Is Nothing Then Cmd = Cmds.Item(SID_PO_N)

            End If

            If Not Cmd Is Nothing Then
                cmdFeature = Cmd
                bResult = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Decides whether a CSV feature's measured point counts as a secondary RPS point, and records
    ''' what it finds on the feature. It stores the point command in WrappedPOPunkt. It then checks
    ''' whether that command lies between WKS_HRPS and WKS_HRPS_CHK. After that it parses the
    ''' command's comment text for ESP and RPS tokens, setting IsEinstellpunkt, IsNebenRPS and
    ''' AlnAxis flags. The returned value is the feature's IsNebenRPS flag.
    ''' </summary>
    Public Shared Function IsPOPunktNebenRPS(ByRef _ICSVFeature As ICSVFeature, ByVal Cmds As PcdLrn.Commands) As Boolean
        Dim bResult As Boolean = False
        ' The caption reads _ICSVFeature.ID before the Try, so the argument must not be Nothing;
        ' otherwise the exception goes to the caller instead of to the message box.
        Dim sCaption As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1} ({2})", ConstClassName, "IsPOPunktNebenRPS", _ICSVFeature.ID)

        Try
            ' Operation entries (CSV_OPR) are never secondary RPS points, so they return False
            ' before any lookup is made.
            If TypeOf _ICSVFeature Is CSV_OPR Then Return False
            With _ICSVFeature

                Dim Firma As ENUM_COMPANIES

                ' When GetCSVFeature is Nothing, Firma keeps the enum's default value, and that
                ' value is used for the point lookup.
                If Not (.GetCSVFeature Is Nothing) Then Firma = .GetCSVFeature.CSVSettings.Firma

                'Exit sub in case of operation
                .WrappedPOPunkt = ClsGiveMe.VectorPointCommandFromPP(Cmds, .ID, Firma)
                ' WrappedPOPunkt has already been overwritten at this point, so a feature whose
                ' point is missing ends up with WrappedPOPunkt set to Nothing.
                If .WrappedPOPunkt Is Nothing Then Return False
                Dim cmdPOPunkt As PcdLrn.Command = .WrappedPOPunkt.Command

                'If feature (ICSVFeature)is measured as feature at a contour point then segenerate the new ID
                Dim _ClsCSVFeature As ClsCSVFeature = CType(_ICSVFeature, ClsCSVFeature)
                Dim sFeatureIDRPS As String
                If _ClsCSVFeature.IsMeasuredAsFeatureInsideAContourPoint Then
                    sFeatureIDRPS = _ClsCSVFeature.OPR.GetCSVFeatureForAlignment.GetCSVFeature.CSVFeatureName
                Else
                    sFeatureIDRPS = .ID
                End If

                'Prüfen ob der Punkt mit einem RPS Kommentar im Ausrichteloop gemessen ist
                Dim _WKS_HRPS_Index As Integer = -1
                ' The value -1 means "position unknown". The window test below can only pass when
                ' all three indices were actually found.
                Dim _WKS_HRPS_CHK_Index As Integer = -1
                Dim _PO_IntermediateResult_index As Integer = -1

                ' Both marker commands are looked up by their fixed IDs in the same collection as
                ' the point.
                Dim _WKS_HRPS_CMD As PcdLrn.Command = Cmds.Item("WKS_HRPS")
                Dim _WKS_HRPS_CHK_CMD As PcdLrn.Command = Cmds.Item("WKS_HRPS_CHK")

                'Try to get the poition of commands as indices in the PP
                If Not _WKS_HRPS_CMD Is Nothing Then
                    If Not _WKS_HRPS_CHK_CMD Is Nothing Then
                        Try
                            ' Indices are read only when both markers exist. If either one is
                            ' missing, all three stay at -1, the test -1 > -1 fails, and only the
                            ' comment-text path below is used.
                            _PO_IntermediateResult_index = Cmds.IndexOf(cmdPOPunkt)
                            _WKS_HRPS_Index = Cmds.IndexOf(_WKS_HRPS_CMD)
                            _WKS_HRPS_CHK_Index = Cmds.IndexOf(_WKS_HRPS_CHK_CMD)
                        Catch ex As Exception
                            ' If IndexOf throws, execution breaks into the debugger, and any index
                            ' not yet assigned stays at -1.
                            Debugger.Break()
                        End Try
                    End If
                End If

                ' Strictly between the two markers. For example, with WKS_HRPS at 10 and
                ' WKS_HRPS_CHK at 20, a point at 12 qualifies, while a point at 10 or 20 does not.
                If _PO_IntermediateResult_index > _WKS_HRPS_Index AndAlso _PO_IntermediateResult_index < _WKS_HRPS_CHK_Index Then
                    'Feature is measured directly after the command WKS_HRPS and before WKS_HRPS_CHK. Check also the RPS info
                    'WKS_HRPS and WKS_HRPS_CHK command is not present if you add a FRM common point measurment before WKS
                    .IsNebenRPS = True
                    ' Once the point lies in the window, IsNebenRPS is already True and no later
                    ' step clears it. So even when reading the RPS details from TXT fails, the
                    ' method still returns True at the end, unless a later step throws.
                    If .AlnAxis.ReadRPSInformationsFromCommentLines(.TXT) = True Then
                        Return True
                    End If

                End If

                'Text Kommentarzeile in Feature lesen
                Dim sCommandCommentText As String = cmdPOPunkt.GetText(CType(189, PcdLrn.ENUM_FIELD_TYPES), 0)

                'Bestimmen von Einstellpunkten
                If sCommandCommentText.Contains("ESP") Then
                    ' This is a substring test, so "ESP" anywhere in the comment counts. The flag
                    ' is only ever set here, never cleared, so a value that was True before this
                    ' call stays True.
                    .IsEinstellpunkt = True
                End If

                'Einlesen von Nebenrpsmerkmalen
                If sCommandCommentText.Contains("RPS") OrElse .IsEinstellpunkt = True Then

                    ' Only the first space-separated word is parsed further. Split always returns
                    ' at least one element, so the length guard below holds for any comment text
                    ' that is not Nothing.
                    Dim sSplitCommentTexte() As String = sCommandCommentText.Split(CChar(" "))
                    Dim iSplitCommentTexteLength As Integer = sSplitCommentTexte.Length
                    If sSplitCommentTexte.Length > 0 Then
                        'Nummer extrahieren (beispiel: (NRPS_67_fXfYfZ)
                        'Nebenrps Token
                        Dim sSplitCommentTexte2() As String = sSplitCommentTexte(0).Replace("("c, "_"c).Replace(")"c, "_"c).Replace("["c, "_"c).Replace("]", "").Replace("__", "_").Split(CChar("_"))
                        'Eigenschaften des Merkmals
                        Dim sSplitCommentTexte3() As String = sSplitCommentTexte2(sSplitCommentTexte2.Length - 1).Split(CChar("|"))

                        ' Brackets and parentheses are turned into underscores before the split,
                        ' which changes how many parts there are. "NRPS_67_Fx|fy" splits into
                        ' three parts, giving number "67" and flags "Fx" and "fy". "[NRPS_67_Fx]"
                        ' gives an empty first part, so there are four parts: the flag is still
                        ' read, but the number is not.
                        Dim iSplitCommentTexte2Length As Integer = sSplitCommentTexte2.Length


                        If iSplitCommentTexte2Length = 3 Then
                            ' With exactly three parts, the middle part is taken as the RPS
                            ' feature number and stored as text.
                            .AlnAxis.sRPSFeatureNummer = sSplitCommentTexte2(1)

                            'In case of SYM feature for symmetry feature
                            Try
                                Dim iRPSFeatureNr As Integer
                                ' CInt throws on non-numeric text, and the empty catch then skips
                                ' the symmetry check without a message. Numbers from 21 to 49
                                ' inclusive mark a symmetry point: "21" and "49" qualify, "50"
                                ' does not.
                                iRPSFeatureNr = CInt(.AlnAxis.sRPSFeatureNummer)
                                If iRPSFeatureNr >= 21 AndAlso iRPSFeatureNr < 50 Then
                                    .AlnAxis.IsNebenRPSFeatureInSymmetriepunkt = True
                                End If
                            Catch ex As Exception

                            End Try

                        End If

                        'Sonstige Eigenschaften
                        For Each Item As String In sSplitCommentTexte3
                            ' Flags are read from the last underscore part, split on "|". The
                            ' upper-case branches mark the axis as an RPS axis. The lower-case
                            ' branches set fx, fy or fz and mark the feature as secondary RPS,
                            ' unless it is a setting point (Einstellpunkt). Unknown tokens are
                            ' ignored.
                            Select Case Item
                                Case "Fx"
                                    .AlnAxis.IsRPSFeature = True
                                    .AlnAxis.X = True
                                Case "Fy"
                                    .AlnAxis.IsRPSFeature = True
                                    .AlnAxis.Y = True
                                Case "Fz"
                                    .AlnAxis.IsRPSFeature = True
                                    .AlnAxis.Z = True
                                Case "fx"
                                    .AlnAxis.fx = True
                                    If Not .IsEinstellpunkt Then
                                        .IsNebenRPS = True
                                    End If
                                Case "fy"
                                    .AlnAxis.fy = True
                                    If Not .IsEinstellpunkt Then
                                        .IsNebenRPS = True
                                    End If
                                Case "fz"
                                    .AlnAxis.fz = True
                                    If Not .IsEinstellpunkt Then
                                        .IsNebenRPS = True
                                    End If
                            End Select
                        Next
                    End If
                End If

                ' Returns the flag rather than bResult, so a flag that was already True on entry
                ' also leads to True.
                Return .IsNebenRPS
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Classifies a CSV feature as a setting point or a secondary RPS point, using its point
    ''' command in the given collection. If no command is found, it returns False. For
    ''' FitFeatureComponent operations it only sets IsEinstellpunkt and still returns False. In all
    ''' other cases it delegates to IsPOPunktNebenRPS and, if that is True, also records whether the
    ''' point lies in the "WKS" alignment loop. The return value reflects only the secondary RPS
    ''' status, never the setting-point status.
    ''' </summary>
    Public Shared Function IsFeatureNebenRPSOrEinstellpunkt(ByRef _CSVFeature As ClsCSVFeature, ByVal Cmds As PcdLrn.Commands) As Boolean
        Dim bResult As Boolean = False
        Try
            Dim cmdPOPunkt As PcdLrn.Command = Nothing

            Dim CWCmdPOPunkt As ClsCommandWrapper
            'Suchen nach Komponentenmerkmal, das in Ausrichtung kalkuliert wird
            CWCmdPOPunkt = ClsGiveMe.VectorPointCommandFromPP(Cmds, _CSVFeature.CSVFeatureName, _CSVFeature.CSVSettings.Firma)
            ' There is no command to inspect, so the feature's flags are left unchanged and the
            ' result is False.
            If CWCmdPOPunkt Is Nothing Then
                'Command is not present in the active PP
                Exit Try
            End If

            cmdPOPunkt = CWCmdPOPunkt.Command
            ' The FitFeatureComponent branch never calls IsPOPunktNebenRPS, so its WrappedPOPunkt
            ' and AlnAxis are not updated on this path.
            Select Case _CSVFeature.Operation
                Case ENUM_OPERATION.FitFeatureComponent
                    _CSVFeature.IsEinstellpunkt = True
                Case Else
                    'Prüfen ob Neben-rps
                    _CSVFeature.IsNebenRPS = IsPOPunktNebenRPS(_CSVFeature, Cmds)
                    If _CSVFeature.IsNebenRPS Then
                        ' IsFeatureInAlignmentLoop moves the collection's insertion point to just
                        ' after this point command, and it stays there after this method returns.
                        _CSVFeature.IsNebenRPSInWKSAlignmentLoop = IsFeatureInAlignmentLoop(cmdPOPunkt, "WKS")
                        Return _CSVFeature.IsNebenRPS
                    End If

            End Select

        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsFeatureNebenRPSOrEinstellpunkt"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Marks the feature as an RPS alignment element when its point command, looked up by CSV name
    ''' and company, appears in the feature's 3-2-1 alignment iteration. The match uses the
    ''' command's ID, which may differ from CSVFeatureName. The same feature object is returned
    ''' whether IsRPS ends up True or False; Nothing is returned only when an exception reaches the
    ''' catch.
    ''' </summary>
    Public Shared Function IsRPSAusrichtelement( _
                                            ByRef _CSVFeature As ClsCSVFeature _
                                            , ByVal _Cmds As PcdLrn.Commands _
                                        ) As ClsCSVFeature
        Dim sCaption As String = String.Format("{0} - {1}", ConstClassName, "IsRPSAusrichtelement")
        Dim oRPS1 As ClsCSVFeature = Nothing

        Try
            Dim iterat As o321Alignment = _CSVFeature.Iterat321Alignment
            Dim rpsFeature321Alignment As o321AlignmentFeature = Nothing

            Dim cmdFeature As PcdLrn.ICommand = ClsGiveMe.VectorPointCommandFromPP(_Cmds, _CSVFeature.CSVFeatureName, _CSVFeature.CSVSettings.Firma)

            ' If there is no 321 alignment or no point command, the search is skipped and the else
            ' branch sets IsRPS to False.
            If Not iterat Is Nothing AndAlso Not cmdFeature Is Nothing Then

                rpsFeature321Alignment = iterat.FindFeatureIn321AlignmentByName(cmdFeature.ID, iterat.FeaturesIn321Alignment)

            End If

            If Not rpsFeature321Alignment Is Nothing Then

                _CSVFeature.IsRPS = True
                _CSVFeature.RPSAlignmentFeature = rpsFeature321Alignment
                If _CSVFeature.CSVSettings.IsAskedForFixtureAdjustmentDuringMainAlignmentLoop Then
                    ' This flag is written on the alignment feature object, not on the CSV
                    ' feature, and only when the settings ask for fixture adjustment during the
                    ' main alignment loop.
                    _CSVFeature.RPSAlignmentFeature.IsCommentInRPSAlignment = True
                End If

            Else

                ' RPSAlignmentFeature is not reset here, so a value set by an earlier call stays
                ' on the feature.
                _CSVFeature.IsRPS = False

            End If

            Return _CSVFeature

        Catch ex As Exception
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return oRPS1
    End Function

    ''' <summary>
    ''' Moves the collection's insertion point to just after Cmd, then reads the alignment that is
    ''' current at that position. It returns True when that alignment's ID equals sAlignemntID
    ''' exactly (an ordinal, case-sensitive comparison) or equals "WKS_". The insertion point stays
    ''' after Cmd when the method returns.
    ''' </summary>
    Public Shared Function IsFeatureInAlignmentLoop(ByVal Cmd As PcdLrn.Command, ByVal sAlignemntID As String) As Boolean
        Dim bResult As Boolean = False
        Try
            Dim Cmds As PcdLrn.Commands = Cmd.Parent
            Dim PartProgs As PcdLrn.PartPrograms = CType(Cmds.Parent, PcdLrn.IPartProgram).Parent

            Cmds.InsertionPointAfter(Cmd)
            ' CurrentAlignment depends on the insertion point set on the line above, so these two
            ' steps must stay in this order. A Nothing alignment throws when its ID is read, and
            ' the catch reports it.
            Dim CurrentCmd As PcdLrn.Command = Cmds.CurrentAlignment

            If String.Equals(CurrentCmd.ID, sAlignemntID) = True Then
                bResult = True
                Exit Try
            End If
            If String.Equals(CurrentCmd.ID, "WKS_") Then
                bResult = True
            End If
        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsFeatureInAlignmentLoop"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

#End Region

#Region " IPE CSV -> PCD3: Daimler/GM/IXVIVAN "

    ''' <summary>
    ''' Delegates to the string overload. A Nothing command throws while reading ID and is reported
    ''' under this overload's caption.
    ''' </summary>
    Public Shared Function IsFeatureWithDaimlerName(ByVal Cmd As PcdLrn.ICommand) As Boolean
        Dim bResult As Boolean = False
        Try
            bResult = IsFeatureWithDaimlerName(Cmd.ID)
        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsFeatureWithDaimlerName"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Same rule as the other ID checks: one regex match, starting at index 0, using the
    ''' m_PatternDaimlerID pattern.
    ''' </summary>
    Public Shared Function IsFeatureWithDaimlerName(ByVal sID As String) As Boolean
        Dim bResult As Boolean = False
        Try
            Dim RegexDaimler As Regex
            Dim mtcmp_Daimler As MatchCollection = Nothing
            RegexDaimler = New Regex(Common.ProcessThePPCommands.SharedPattern.RegexPattern.m_PatternDaimlerID)
            mtcmp_Daimler = RegexDaimler.Matches(sID)
            If mtcmp_Daimler.Count = 1 Then If mtcmp_Daimler(0).Index = 0 Then bResult = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "VerifyIf - IsFeatureWithDaimlerName(ByVal sID As String)", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Delegates to the string overload on Cmd.ID.
    ''' </summary>
    Public Shared Function IsFeatureWithTorlaRiaName(ByVal Cmd As PcdLrn.ICommand) As Boolean
        Dim bResult As Boolean = False
        Try
            bResult = IsFeatureWithTorlaRiaName(Cmd.ID)
        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsFeatureWithTorlaRiaName"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Accepts the ID only when the m_PatternTorlaRiaID pattern matches exactly once, at index 0.
    ''' </summary>
    Public Shared Function IsFeatureWithTorlaRiaName(ByVal sID As String) As Boolean
        Dim bResult As Boolean = False
        Try
            Dim RegexTorlaRia As Regex
            Dim mtcmp_TorlaRia As MatchCollection = Nothing
            RegexTorlaRia = New Regex(Common.ProcessThePPCommands.SharedPattern.RegexPattern.m_PatternTorlaRiaID)
            mtcmp_TorlaRia = RegexTorlaRia.Matches(sID)
            If mtcmp_TorlaRia.Count = 1 Then If mtcmp_TorlaRia(0).Index = 0 Then bResult = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "VerifyIf - IsFeatureWithTorlaRiaName(ByVal sID As String)", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Delegates to the string overload on Cmd.ID.
    ''' </summary>
    Public Shared Function IsFeatureWithIXVIVANName(ByVal Cmd As PcdLrn.ICommand) As Boolean
        Dim bResult As Boolean = False
        Try
            bResult = IsFeatureWithIXVIVANName(Cmd.ID)
        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsFeatureWithIXVIVANName"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Uses the m_PatternBMWID pattern with the same one-match-at-index-0 rule.
    ''' </summary>
    Public Shared Function IsFeatureWithIXVIVANName(ByVal sID As String) As Boolean
        '! only for Distance dimensions and feature and operation
        Dim bResult As Boolean = False
        Try
            Dim RegexIXVIVAN As Regex
            Dim mtcmp_IXVIVAN As MatchCollection = Nothing
            RegexIXVIVAN = New Regex(Common.ProcessThePPCommands.SharedPattern.RegexPattern.m_PatternBMWID)
            mtcmp_IXVIVAN = RegexIXVIVAN.Matches(sID)
            If mtcmp_IXVIVAN.Count = 1 Then If mtcmp_IXVIVAN(0).Index = 0 Then bResult = True
        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsFeatureWithIXVIVANName" & "(ID)"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Builds one candidate label for each entry in SharedStrings.IXVIVANIppDimensionPrefix and
    ''' returns True on the first label found in the collection. For example, with prefixes "A" and
    ''' "B", feature "F1" and no label prefix, it tries "AF1" and then "BF1". If nothing matches,
    ''' bResult is still False and is returned.
    ''' </summary>
    Public Shared Function IsDistanceDimensionWithIXVIVANNamePresentInPP(ByVal Cmds As PcdLrn.Commands, ByVal CSVFeature As ClsCSVFeature) As Boolean

        Dim bResult As Boolean = False

        Try
            ' The label prefix is used only for IXVIVAN. Other companies look up prefix + name without
            ' it.
            Dim sIXVIVANLabelStart As String = String.Empty
            Select Case CSVFeature.CSVSettings.Firma
                Case ENUM_COMPANIES.IXVIVAN
                    sIXVIVANLabelStart = SharedStrings.IXVIVANIppFeatureLabelIndicator
            End Select

            For Each item As String In SharedStrings.IXVIVANIppDimensionPrefix
                If Cmds.Item(sIXVIVANLabelStart & item & CSVFeature.CSVFeatureName) IsNot Nothing Then
                    Return True
                End If
            Next

        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsDistanceDimensionWithIXVIVANNamePresentInPP"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return bResult
    End Function

#End Region

#Region " Lanromex"

    ''' <summary>
    ''' Reads a trace-field command's comment, field type 257, and extracts the first word that
    ''' passes the string overload of IsFeatureWithLanromexName. Commands that are not trace fields,
    ''' and text without the "QDAS_FLAG" marker, return False at once. A Nothing command throws on
    ''' IsTraceField and is reported by the catch.
    ''' </summary>
    Public Shared Function IsLanromexTracefieldCmd(ByVal cmdTraceField As PcdLrn.ICommand, ByRef FeatureID As String) As Boolean
        Dim bResult As Boolean = False

        Try
            If cmdTraceField.IsTraceField = False Then
                bResult = False
                Exit Try
            End If

            Dim sCommentLine As String = cmdTraceField.GetText(CType(257, PcdLrn.ENUM_FIELD_TYPES), 0)

            If Not sCommentLine.Contains("QDAS_FLAG") Then
                bResult = False
                Exit Try
            End If

            ' The split is on single spaces, so runs of spaces produce empty words; each of these
            ' is still tested against the pattern.
            Dim sSplitComment() As String = sCommentLine.Split(CChar(" "))

            ' The first space-separated word matching the Lanromex ID pattern is returned. FeatureID
            ' is left unchanged when the result is False.
            For Each item As String In sSplitComment

                If IsFeatureWithLanromexName(item) = True Then
                    FeatureID = item
                    bResult = True
                    Exit Try
                End If

            Next

        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsLanromexTracefieldCmd"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function


#End Region

#Region " Sonstige Verifikationen "

    ''' <summary>
    ''' Accepts the eleven axis codes listed, including the two-character "RT". Any other value
    ''' throws inside the Try, so the caller gets False and the user always sees a "Not supported
    ''' AxisLetter" box; for example, "Q" gives False and shows that box.
    ''' </summary>
    Public Shared Function IsPCDAxisLetter(ByVal sType As String) As Boolean
        Dim bResult As Boolean = False
        Try

            Select Case sType
                Case "X", "Y", "Z", "D", "L", "W", "M", "A", "S", "T", "RT"
                    bResult = True
                Case Else
                    Throw New Exception("Not supported AxisLetter : " & sType)
            End Select

        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsPCDAxisLetter"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Six type codes count as slots: 273, 278, 618, 619, 650 and 651. The last four are also
    ''' accepted by the OBTYPE overload of IsSupportedFeatureForGM.
    ''' </summary>
    Public Shared Function IsPCDSlotFeature(ByVal intFeatType As PcdLrn.OBTYPE) As Boolean

        Dim bResult As Boolean = False
        Try
            Select Case CInt(intFeatType)
                Case 273, 278 _
                 , 618, 619, 650, 651
                    bResult = True
            End Select
        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsPCDSlotFeature"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult


    End Function

    ''' <summary>
    ''' Only "X", "Y" and "Z" return True. Every other value raises and catches an exception here,
    ''' so it always shows a "Not supported PAR Case" box and returns False.
    ''' </summary>
    Public Shared Function IsSupportedPARCase(ByVal sType As String) As Boolean
        Dim bResult As Boolean = False
        Try

            Select Case sType
                Case "X", "Y", "Z"
                    bResult = True
                Case Else
                    Throw New Exception("Not supported PAR Case  : " & sType)
            End Select

        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsSupportedPARCase"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

#End Region

#Region "Support Check by Feature/Operation Type"

    ''' <summary>
    ''' The listed codes are accepted for any entry. "AC", "LD" and "LC" need the entry to be a
    ''' ClsCSVFeature, so an operation with one of these codes gives False. For "AC", the feature's
    ''' IsWrittenAs is replaced with a new ClsWriteMode each time before its optical marking is
    ''' read. For "LD" and "LC", the feature needs either no Normteil or one of type PLANE, ACTILENO
    ''' or NEBENRPS.
    ''' </summary>
    Public Shared Function IsMessPrinzipSupportedAsLaserFeature(ByVal FeatureOrOperation As ICSVFeature) As Boolean
        Dim bResult As Boolean = False
        Try
            Dim ClsCSVFeature As ClsCSVFeature = TryCast(FeatureOrOperation, ClsCSVFeature)

            Select Case FeatureOrOperation.VWMP
                Case "AA", "CA", "CB", "DG", "DH", "EG", "EH", "GA", "GB", "HA", "IG" _
                    , "BA", "BD", "BF", "BH", "BK", "BM", "BN", "BP" _
                    , "VA", "VC"
                    bResult = True
                Case "AC"
                    ' Ac is for NC Laser
                    If ClsCSVFeature IsNot Nothing Then
                        ClsCSVFeature.IsWrittenAs = New ClsWriteMode(ClsCSVFeature, Nothing)
                        If ClsCSVFeature.AvailableESFOptical.IsMarkedOptical Then bResult = True
                    End If
                Case "LD", "LC"
                    'Nur Normteile mit Lasersensor unterstüzt
                    If ClsCSVFeature IsNot Nothing Then
                        If ClsCSVFeature.Normteil Is Nothing Then
                            bResult = True
                        Else
                            Select Case ClsCSVFeature.Normteil.Typ
                                Case NORMTEILTYP.PLANE, NORMTEILTYP.ACTILENO, NORMTEILTYP.NEBENRPS
                                    bResult = True
                            End Select
                        End If
                    End If
            End Select

        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsMessPrinzipSupportedAsLaserFeature"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return bResult
    End Function

    ''' <summary>
    ''' A fixed list of principle codes. Compared with the laser list it adds the "LA" to "LG"
    ''' family and the third-row codes, and it leaves out "BD", "VA" and "VC".
    ''' </summary>
    Public Shared Function IsMessPrinzipSupportedAsESFFeature(ByVal sType As String) As Boolean
        Dim bResult As Boolean = False
        Try

            Select Case sType
                Case "AA", "AC", "BA", "BF", "BH", "BK", "BM", "BN", "BP", "CA" _
                    , "DG", "EG", "GA", "HA", "IG", "CB", "DH", "EH", "GB", "HB", "IH" _
                    , "CD", "DI", "EI", "GD", "HD", "II" _
                    , "LA", "LB", "LC", "LD", "LE", "LF", "LG"
                    bResult = True
            End Select

        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsMessPrinzipSupportedAsESFFeature"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' One "TELRILIN_" prefix form is reduced to its bare two-letter code before the lookup, so
    ''' "TELRILIN_CA" and "CA" both give True. A four-letter code with the other prefix is not
    ''' stripped, so it does not match any case and gives False.
    ''' </summary>
    Public Shared Function IsMessPrinzipSupportedAsTaktileSpaghettiCodedFeature(ByVal sType As String) As Boolean
        Dim bResult As Boolean = False

        Try
            Dim sMP As String = sType
            'CMMWeg Frage:
            'Die Frage war ob man TELRILIN_XX anstatt VWXX als eigentlicher Messprinzip nehmen sollte???
            'Antwort:
            'Damit dieser Messprinzip funktioniert, muss er nur als TELRILIN_XX (2D) nicht als VWXX sein. Jedoch müssen alle Messprinzipe funktionieren.
            If sMP.StartsWith("TELRILIN_") Then sMP = sType.Replace("TELRILIN_", "")
            ' The Replace works on the original sType and removes every occurrence of the prefix,
            ' not only the leading one.
            Select Case sMP
                '2D
                Case "AA", "AC", "BA", "BD", "BF", "BK", "BH", "BM", "BN" _
                   , "BP", "CA", "DG", "EG", "GA", "HA", "IG", "CB", "DH", "EH", "GB" _
                   , "HB", "IH", "CD", "DI", "EI", "GD", "HD", "II" _
                   , "LA", "LB", "LC", "LD", "LE", "LF", "LG" _
                   , "HM" _
                   , "ZZ", "VA", "VB", "VC", "VE", "VH", "VK", "VP" _
                   , "CO", "CK", "DK", "EK", "GK", "HK", "IK"
                    'Darunter sind auch die Messprinzipe die nur in Spaghetticode vorkommen und eigentlich nie benutzt werden
                    bResult = True
            End Select

        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsMessPrinzipSupportedAsTaktileSpaghettiCodedFeature"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function


#End Region

#Region "Supported Features by Customer"

    ''' <summary>
    ''' Four type strings are accepted: "PT", "CIR", "SLT" and "BPT"; anything else gives False
    ''' without a message.
    ''' </summary>
    Public Shared Function IsSupportedFeatureForDAIMLER(ByVal sType As String) As Boolean
        Dim bResult As Boolean = False
        Try
            Select Case sType
                Case "PT", "CIR", "SLT", "BPT"
                    bResult = True
            End Select
        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsSupportedFeatureForDAIMLER"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' String overload: the same list as IsSupportedFeatureForDAIMLER without "BPT".
    ''' </summary>
    Public Shared Function IsSupportedFeatureForGM(ByVal sType As String) As Boolean
        Dim bResult As Boolean = False
        Try
            Select Case sType
                Case "PT", "CIR", "SLT"
                    bResult = True
            End Select
        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsSupportedFeatureForGM"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Type-code overload: it accepts twelve codes, namely 602 to 604, 612, 618, 619, 640 to 642,
    ''' 648, 650 and 651. Ranges written with To include both ends.
    ''' </summary>
    Public Shared Function IsSupportedFeatureForGM(ByVal PcdObtype As PcdLrn.OBTYPE) As Boolean
        Dim bResult As Boolean = False
        Try
            Select Case CInt(PcdObtype)
                Case 602 To 604 _
                    , 612 _
                    , 618, 619 _
                    , 640 To 642 _
                    , 648 _
                    , 650, 651
                    bResult = True
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "VerifyIf - IsSupportedFeatureForGM()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Seventeen type strings are accepted: sixteen in the first case, plus "SYM" in its own case
    ''' with the same result.
    ''' </summary>
    Public Shared Function IsSupportedFeatureForIXVIVAN(ByVal sType As String) As Boolean
        Dim bResult As Boolean = False
        Try
            Select Case sType
                Case "FPT", "LLO", "RLO", "WIN", "KRE", "BPT" _
                    , "SYP", "CIR", "PT", "SLT", "KPT", "ABS", "DIST" _
                    , "PLN", "FRM", "SPT"
                    bResult = True
                Case "SYM"
                    bResult = True
            End Select
        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsSupportedFeatureForIXVIVAN"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Looks only at the EWI feature name in NorralorAttributes: five hole and countersink names
    ''' give True. Missing attributes give False, and a Nothing feature throws and is reported.
    ''' </summary>
    Public Shared Function IsSupportedFeatureForNORRALOR(ByVal _CSVFeature As ClsCSVFeature) As Boolean
        Dim bResult As Boolean = False
        Try
            If _CSVFeature.NorralorAttributes IsNot Nothing Then
                Select Case _CSVFeature.NorralorAttributes.EwiFeatureName
                    Case oNORRALORAttributes.ENUM_EWI_FEATURE_NAME.MESSBARETIEFSENKUNG, oNORRALORAttributes.ENUM_EWI_FEATURE_NAME.MESSBAREDURCHGANGSBOHRUNG, oNORRALORAttributes.ENUM_EWI_FEATURE_NAME.MESSBAREBLINDLOCHBOHRUNG, oNORRALORAttributes.ENUM_EWI_FEATURE_NAME.MESSBARESENKUNG, oNORRALORAttributes.ENUM_EWI_FEATURE_NAME.MESSBARETIEFLOCHBOHRUNG
                        bResult = True
                End Select

            End If
        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsSupportedFeatureForNORRALOR"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Eleven type names give True. "IPE_Group" is listed explicitly as False, which is also what
    ''' any unlisted name gets.
    ''' </summary>
    Public Shared Function IsSupportedIppDMS(ByVal sType As String) As Boolean
        Dim bResult As Boolean = False
        Try
            Select Case sType

                Case "IPE_Plane" : bResult = True
                Case "IPE_RoundHole" : bResult = True
                Case "IPE_RectangularHole" : bResult = True
                Case "IPE_SurfacePoint" : bResult = True
                Case "IPE_OblongHole" : bResult = True
                Case "IPE_CutPoint" : bResult = True
                Case "IPE_Form" : bResult = True
                Case "IPE_HighestPoint" : bResult = True
                Case "IPE_Line" : bResult = True
                Case "IPE_Angle" : bResult = True
                Case "IPE_Group" : bResult = False
                Case "IPE_SymmetricPoint" : bResult = True

            End Select
        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsSupportedIppDMS"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' This is a wider set than IsSupportedIppDMS. It accepts fifteen names, adding "IPE_Generic",
    ''' "IPE_EdgePoint" and "IPE_Distance" and returning True for "IPE_Group".
    ''' </summary>
    Public Shared Function IsSupportedFeatureForIppDms(ByVal sType As String) As Boolean

        Dim bResult As Boolean = False

        Try
            Select Case sType

                Case "IPE_Generic" : bResult = True
                Case "IPE_RoundHole" : bResult = True
                Case "IPE_EdgePoint" : bResult = True
                Case "IPE_RectangularHole" : bResult = True
                Case "IPE_SurfacePoint" : bResult = True
                Case "IPE_OblongHole" : bResult = True
                Case "IPE_CutPoint" : bResult = True
                Case "IPE_Form" : bResult = True
                Case "IPE_HighestPoint" : bResult = True
                Case "IPE_Distance" : bResult = True
                Case "IPE_Line" : bResult = True
                Case "IPE_Angle" : bResult = True
                Case "IPE_Plane" : bResult = True
                Case "IPE_SymmetricPoint" : bResult = True
                Case "IPE_Group" : bResult = True


                Case Else : bResult = False
            End Select
        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsSupportedFeatureForIppDms"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return bResult

    End Function

#End Region

#Region "VW Check by Name and ID"

    ''' <summary>
    ''' Accepts the two point principles "AA" and "AC" in all three spellings: bare,
    ''' "TELRILIN_"-prefixed and four-letter prefixed.
    ''' </summary>
    Public Shared Function IsVWPoint(ByVal sType As String) As Boolean
        Dim bResult As Boolean = False
        Try
            Select Case sType
                Case "VWAA", "VWAC" _
                    , "TELRILIN_AA", "TELRILIN_AC" _
                    , "AA", "AC"
                    bResult = True
            End Select

        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsVWPoint"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' First the two full principle names are matched exactly. After that, only characters 12 and
    ''' 13 of a feature ID are checked. For example, "ABCDEFGHIJKLVA" (14 characters) gives True,
    ''' and so does a longer ID with "VA" at that position. A Nothing argument throws on Length and
    ''' is reported.
    ''' </summary>
    Public Shared Function IsVA(ByVal sFeatureIDOderMessprinzip As String) As Boolean
        Dim bResult As Boolean = False
        Try
            If String.Equals("TELRILIN_VA", sFeatureIDOderMessprinzip) OrElse String.Equals("VWVA", sFeatureIDOderMessprinzip) Then
                bResult = True
                Exit Try
            End If
            If sFeatureIDOderMessprinzip.Length >= 14 Then
                Dim sCharacter1 As String = sFeatureIDOderMessprinzip.Substring(12, 2)
                If sCharacter1 = "VA" Then bResult = True
            End If

        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsVA"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Checks only characters 12 and 13, which must read "VC". A prefixed principle such as
    ''' "TELRILIN_VC", which has 11 characters, is shorter than 14 and therefore gives False.
    ''' </summary>
    Public Shared Function IsVC(ByVal sFeatureID As String) As Boolean
        Dim bResult As Boolean = False
        Try
            If sFeatureID.Length < 14 Then
                bResult = False
                Exit Try
            End If
            Dim sCharacter1 As String = sFeatureID.Substring(12, 2)
            If sCharacter1 = "VC" Then bResult = True

        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsVC"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' True only for an operation with exactly two features that are both found in the list and
    ''' mirror each other across Y = 0: same X and Z, and opposite nonzero Y values. For example,
    ''' (100, 250, 30) and (100, -250, 30) qualify. Two points with Y = 0, or any difference in X or
    ''' Z, do not. The comparisons are exact and use no tolerance.
    ''' </summary>
    Public Shared Function IsVCBetweenSymmetricalFeatures(ByVal oprVC As CSV_OPR, ByVal allCSVFeatures As ClsCSVFeatures) As Boolean
        Dim bResult As Boolean = False

        Try
            If oprVC.Features.Count <> 2 Then
                bResult = False
                Exit Try
            End If

            Dim csvfeature1 As ClsCSVFeature = allCSVFeatures.Find(oprVC.Features(0))
            Dim csvfeature2 As ClsCSVFeature = allCSVFeatures.Find(oprVC.Features(1))

            If csvfeature1 Is Nothing OrElse csvfeature2 Is Nothing Then
                bResult = False
                Exit Try
            End If

            Dim pt1 As Common.Math.WAI.Point = New Common.Math.WAI.Point(csvfeature1.X, csvfeature1.Y, csvfeature1.Z)
            Dim pt2 As Common.Math.WAI.Point = New Common.Math.WAI.Point(csvfeature2.X, csvfeature2.Y, csvfeature2.Z)

            If pt1.X = pt2.X AndAlso pt1.Z = pt2.Z AndAlso pt1.Y <> 0 AndAlso pt2.Y <> 0 AndAlso pt1.Y + pt2.Y = 0 Then
                bResult = True
            End If

        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsVCBetweenSymmetricalFeatures"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Same position rule as IsVC: characters 12 and 13 must read "ZZ", and IDs shorter than 14
    ''' characters give False.
    ''' </summary>
    Public Shared Function IsZZ(ByVal sFeatureID As String) As Boolean
        Dim bResult As Boolean = False
        Try
            If sFeatureID.Length < 14 Then
                bResult = False
                Exit Try
            End If
            Dim sCharacter1 As String = sFeatureID.Substring(12, 2)
            If sCharacter1 = "ZZ" Then bResult = True

        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsZZ"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Follows the ZZ feature's reference parameter to another CSV feature and returns True only
    ''' when that feature's Y coordinate is exactly 0. A missing MST, an empty reference value, or a
    ''' reference name not found in the list gives False.
    ''' </summary>
    Public Shared Function IsZZFeatureOnCenterline(ByVal csvFeatureZZ As ClsCSVFeature, ByVal allCSVFeatures As ClsCSVFeatures) As Boolean
        Dim bResult As Boolean = False

        Try
            If csvFeatureZZ.MST Is Nothing Then
                bResult = False
                Exit Try
            End If

            ' The reference feature is named by the TELRILIN_MEASURE_REF parameter. If that parameter
            ' is missing, the result is False.
            Dim usedParam As oParamPair = csvFeatureZZ.MST.FindParamPairByRolename(oCSV_MST.ENUM_ROLE.TELRILIN_MEASURE_REF)
            If usedParam Is Nothing Then Exit Try

            Dim sFeatureIDOfUsedFeature As String = usedParam.ParamValue

            If String.IsNullOrEmpty(sFeatureIDOfUsedFeature) Then
                bResult = False
                Exit Try
            End If

            Dim csvFeatureOfUsedParam As ClsCSVFeature = allCSVFeatures.Find(sFeatureIDOfUsedFeature)

            If csvFeatureOfUsedParam Is Nothing Then
                bResult = False
                Exit Try
            End If

            Dim ptReferenceMeasurement As Common.Math.WAI.Point = New Common.Math.WAI.Point(csvFeatureOfUsedParam.X, _
                                                                    csvFeatureOfUsedParam.Y, _
                                                                    csvFeatureOfUsedParam.Z)

            If ptReferenceMeasurement.Y = 0 Then
                bResult = True
            End If

        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsZZFeatureOnCenterline"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    Public Shared Function IsVWHoleOrSlot(ByVal sType As String) As Boolean

        Dim bResult As Boolean = False
        Try
            ' This is the union of the three row checks, so polygon codes (GA/GB/GD) and the
            ' TELRILIN_-only K codes count too.
            If IsVWHoleOnFirstRow(sType) OrElse IsVWHoleOnSecondRow(sType) OrElse IsVWHoleOnThirdRow(sType) Then bResult = True
        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsVWHoleOrSlot"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult

    End Function

    ''' <summary>
    ''' Covers only the round-hole families C and H in all three rows. Slot and polygon codes are
    ''' excluded here, although IsVWHoleOrSlot accepts them.
    ''' </summary>
    Public Shared Function IsVWHole(ByVal sType As String) As Boolean
        Dim bResult As Boolean = False
        Try
            Select Case sType
            'Kreisbohrung
                Case "VWCA", "VWCB", "VWCD", "VWHA", "VWHB", "VWHD", _
                     "TELRILIN_CA", "TELRILIN_CB", "TELRILIN_CD", "TELRILIN_HA", "TELRILIN_HB", "TELRILIN_HD"
                    bResult = True
            End Select

        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsVWHole"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    Public Shared Function IsVWContourPoint(ByVal sType As String) As Boolean
        Dim bResult As Boolean = False
        Try
            If sType IsNot Nothing Then
                ' A prefixed code ("VWB…", "TELRILIN_B…") is enough. Otherwise a 14-character ID is
                ' tested at index 12, and a bare two-letter code on its first letter.
                If sType.StartsWith("VWB") OrElse sType.StartsWith("TELRILIN_B") Then
                    bResult = True
                ElseIf sType.Length = 14 Then    'Laser VW VW070090000000
                    ' Only a length of exactly 14 or exactly 2 is examined. For example, an ID
                    ' with "BK" at positions 12 and 13 gives True, while a 13- or 15-character ID
                    ' that lacks the prefix gives False.
                    If sType.Substring(12, 2).StartsWith("B") Then bResult = True
                ElseIf sType.Length = 2 Then      'Laser VW
                    If sType.StartsWith("B") Then bResult = True
                End If
            End If
        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsVWContourPoint"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Reads field type 3 at indices 1 and 2 of the command as two labels and resolves them in the
    ''' same collection. The result is True only when the first resolves to a command of type 541
    ''' and the second to one of type 207. A missing label target, a wrong type, or a Nothing
    ''' command gives False.
    ''' </summary>
    Public Shared Function IsPCDHutmutterMessung(ByVal cmd As PcdLrn.Command) As Boolean
        'Angabe ob in PCD Measure Trace TimeStamp Rotate Loop gemessen ist
        Dim bIsTimeStamp As Boolean
        Dim bIsRotateLoop As Boolean
        Dim bResult As Boolean = False
        Try
            If cmd IsNot Nothing Then
                Dim Cmds As PcdLrn.Commands = cmd.Parent
                Dim TimeStampLabel As String = cmd.GetText(CType(3, PcdLrn.ENUM_FIELD_TYPES), 1)
                Dim RotateLoopLabel As String = cmd.GetText(CType(3, PcdLrn.ENUM_FIELD_TYPES), 2)

                Dim TimeStamp As PcdLrn.Command = Cmds.Item(TimeStampLabel)
                Dim RotateLoop As PcdLrn.Command = Cmds.Item(RotateLoopLabel)

                If TimeStamp Is Nothing OrElse RotateLoop Is Nothing Then
                    bResult = False
                    Exit Try
                End If
                Select Case CInt(TimeStamp.Type)
                    Case 541
                        bIsTimeStamp = True
                End Select
                Select Case CInt(RotateLoop.Type)
                    Case 207
                        bIsRotateLoop = True
                End Select

                If bIsTimeStamp = True Then
                    If bIsRotateLoop = True Then
                        bResult = True
                    End If
                End If
            End If

        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsPCDHutmutterMessung"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    Public Shared Function IsVWSlot(ByVal sType As String) As Boolean
        Dim bResult As Boolean = False
        Try
            Select Case sType
            'Laserwisch/Kante1/Zylinder/Kante2/Laserwisch
                Case "VWDG", "VWDH", "VWDI", "VWEG", "VWEH", "VWEI", "VWIG", "VWIH", "VWII", _
                      "TELRILIN_DG", "TELRILIN_DH", "TELRILIN_DI", "TELRILIN_EG", "TELRILIN_EH", "TELRILIN_EI", "TELRILIN_IG", "TELRILIN_IH", "TELRILIN_II"
                    bResult = True
            End Select

        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsVWSlot"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    Public Shared Function IsVWRoundSlot(ByVal sType As String) As Boolean
        Dim bResult As Boolean = False
        Try
            Select Case sType
            'Laserwisch/Kante1/Zylinder/Kante2/Laserwisch
                Case "VWDG", "VWDH", "VWDI", "VWIG", "VWIH", "VWII", _
                      "TELRILIN_DG", "TELRILIN_DH", "TELRILIN_DI", "TELRILIN_IG", "TELRILIN_IH", "TELRILIN_II"
                    bResult = True
            End Select

        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsVWRoundSlot"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Only the E family, in its three rows.
    ''' </summary>
    Public Shared Function IsVWSquareSlot(ByVal sType As String) As Boolean
        Dim bResult As Boolean = False
        Try
            Select Case sType
            'Pkt1/Pkt2/Pkt3
                Case "VWEG", "VWEH", "VWEI", _
                      "TELRILIN_EG", "TELRILIN_EH", "TELRILIN_EI"
                    bResult = True
            End Select

        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsVWSquareSlot"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' The G family in rows A, B and D; none of the hole or slot checks other than the row checks
    ''' accept it.
    ''' </summary>
    Public Shared Function IsVWPolygon(ByVal sType As String) As Boolean
        Dim bResult As Boolean = False
        Try
            Select Case sType
            'Mehrfachpunkte als Polygon
                Case "VWGA", "VWGB", "VWGD", _
                    "TELRILIN_GA", "TELRILIN_GB", "TELRILIN_GD"
                    bResult = True
            End Select


        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsVWPolygon"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' First-row codes end in "A" or "G". For example, "TELRILIN_DG" is first row, while
    ''' "TELRILIN_DH" belongs to the second row.
    ''' </summary>
    Public Shared Function IsVWHoleOnFirstRow(ByVal sType As String) As Boolean
        Dim bResult As Boolean = False
        Try
            Select Case sType
            'Kreisbohrung erste Reihe
                Case "VWCA", "VWDG", "VWEG", "VWGA", "VWHA", "VWIG", _
                     "TELRILIN_CA", "TELRILIN_DG", "TELRILIN_EG", "TELRILIN_GA", "TELRILIN_HA", "TELRILIN_IG"
                    bResult = True
            End Select
        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsVWHoleOnFirstRow"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    Public Shared Function IsVWHoleOnSecondRow(ByVal sType As String) As Boolean
        Dim bResult As Boolean = False
        Try
            Select Case sType
            'Kreisbohrung zweite Reihe
                Case "VWCB", "VWDH", "VWEH", "VWGB", "VWHB", "VWIH", _
                     "TELRILIN_CB", "TELRILIN_DH", "TELRILIN_EH", "TELRILIN_GB", "TELRILIN_HB", "TELRILIN_IH"
                    bResult = True
            End Select
        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsVWHoleOnSecondRow"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Third-row codes end in "D" or "I". The "K" variants are accepted here as well, but only in
    ''' their "TELRILIN_" form.
    ''' </summary>
    Public Shared Function IsVWHoleOnThirdRow(ByVal sType As String) As Boolean
        Dim bResult As Boolean = False
        Try
            Select Case sType
            'Kreisbohrung dritte Reihe
                Case "VWCD", "VWDI", "VWEI", "VWGD", "VWHD", "VWII", _
                     "TELRILIN_CD", "TELRILIN_DI", "TELRILIN_EI", "TELRILIN_GD", "TELRILIN_HD", "TELRILIN_II", _
                    "TELRILIN_CK", "TELRILIN_DK", "TELRILIN_EK", "TELRILIN_GK", "TELRILIN_HK", "TELRILIN_IK"
                    bResult = True
            End Select
        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsVWHoleOnThirdRow"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' The L family from A to G in both spellings, plus "HM", which is accepted only in its
    ''' "TELRILIN_" form.
    ''' </summary>
    Public Shared Function IsVWStandardpart(ByVal sType As String) As Boolean
        Dim bResult As Boolean = False
        Try
            Select Case sType
                Case "VWLA", "VWLB", "VWLC", "VWLD", "VWLE", "VWLF", "VWLG" _
                    , "TELRILIN_LA", "TELRILIN_LB", "TELRILIN_LC", "TELRILIN_LD", "TELRILIN_LE", "TELRILIN_LF", "TELRILIN_LG" _
                    , "TELRILIN_HM"
                    bResult = True
            End Select
        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsVWStandardpart"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bResult
    End Function

#End Region

#Region "Check PCD Feature by Feature Type"

    ''' <summary>
    ''' Sixteen consecutive type codes, 1002 to 1017 inclusive, count as location-dimension axes.
    ''' </summary>
    Public Shared Function IsPCDLocationDimensionAxis(ByVal ObType As PcdLrn.OBTYPE) As Boolean
        Dim bResult As Boolean = False
        Try
            Select Case CInt(ObType)
                Case 1002 To 1017
                    bResult = True
            End Select
        Catch ex As Exception
            Dim sCaption = ConstClassName & " - " & "IsPCDLocationDimensionAxis"
            MessageBox.Show(ex.Message, sCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return bResult
    End Function

#End Region

End Class
End Namespace
