' Reads a measurement text file and builds a list of output lines: selected input lines copied as
' they are, plus extra lines for features and pitch OPR records. The caller provides the list.
' CreateFile_WithAlsoTheLeftCSVFeaturesNew loads the file into memory and copies the first ten
' lines without checking them. Each later line is handled by its first field: it is copied,
' rewritten, recorded in MyNotSupportedCommands, or parsed with Einlesen_CSVZeile using
' Me.CSVSettings. A parsed feature whose name starts with L stops the run with
' LEFT_FEATURES_FOUND. The private helpers split RPT and RSY lines into fields, gather
' standard-part IDs from MST parameters, and parse single TXT-file lines.
Option Explicit On
Option Strict On
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows
Imports Common.BasisKlassen.ClsStatusBarInfo
Imports Common.CommonEnumerations
Imports Common.Helper
Imports Common.Localization.BohrungsBlattView.ViewModel
Imports Common.Localization.CSVConverterView.ViewModel
Imports Common.Localization.Enumerations
Imports Common.Math.Geometry.Bogenmass

Namespace ProcessINSFile
Partial Public Class ClsCSVFeatures
    Inherits ObservableCollection(Of ClsCSVFeature)

#Region "Private Variables"
#End Region ' Private Variables

#Region "Public Variables"
#End Region ' Public Variables

#Region "Private Functions"

    ''' <summary>
    ''' Diese Funktion beschafft sich die Liste der benötigten Normteile.
    ''' </summary>
    ''' <returns>Eine Liste der Normteile.</returns>
    Private Function Get_DieBenoetigtenNormteile() As Normteile

        ' Used only as the caption of the error box.
        Const METHOD_NAME As String = "Get_BenoetigteNormTeile()"

        ' The list is created inside the Try, so the function returns Nothing only if that
        ' construction fails; any later exception returns the entries gathered so far.
        Dim liNormteile As Normteile = Nothing
        Try
            liNormteile = New Normteile

            For Each oItem As ClsCSVFeature In Me
                ' Only features marked for writing and carrying MST parameters count. Each
                ' TELRILIN_STANDARDPART pair adds one entry, so one feature may add several and
                ' duplicate IDs are kept.
                If oItem.IsMarkedForWriteIt AndAlso Not oItem.MST Is Nothing AndAlso Not oItem.MST.ParamPairs Is Nothing Then
                    For Each oParamPair As oParamPair In oItem.MST.ParamPairs
                        ' The match on the parameter name is exact and case-sensitive.
                        If oParamPair.ParamName = "TELRILIN_STANDARDPART" Then
                            ' Each entry stores the name of the owning feature and the raw
                            ' parameter value as its ID, so the caller can tell which feature
                            ' asked for which part.
                            Dim oNormteil As New Normteil With {.FuerCSVFeature = oItem.CSVFeatureName, .ID = oParamPair.ParamValue}
                            liNormteile.Add(oNormteil)
                        End If
                    Next
                End If
            Next

        Catch ex As Exception
            ' The exception is not rethrown, so the caller cannot tell a partial list from a
            ' complete one.
            MessageBox.Show(ex.Message, METHOD_NAME, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return liNormteile

    End Function


    ''' <summary>
    ''' This function processes a single INS file line into a CSVFeature for the TXT files.
    ''' </summary>
    Private Function ProcessTheWelbefenTXTFiles(ByVal curCSVFeature As ClsCSVFeature) As ClsCSVFeature
        Try
            ' A line that begins with # yields Nothing instead of a feature, so callers must check
            ' for Nothing.
            If curCSVFeature.CSVInputLine.StartsWith("#") Then
                Return Nothing
            Else
                ' The value returned by Einlesen_CSVZeile is discarded, so the result is whatever
                ' state curCSVFeature holds after the call.
                Einlesen_CSVZeile(curCSVFeature, Me.CSVSettings, ENUM_OPERATION.ENUM_OP_IMPORT_CSV, New DoWorkEventArgs(curCSVFeature))
                ' Runs only after parsing, so the image lookup works on fields that have already
                ' been filled.
                FindPCDTypeAndAssignAssociatedImage(curCSVFeature)
            End If

        Catch ex As Exception
            ' After an error the same, possibly half-filled, feature is still returned at the end,
            ' not Nothing.
            MessageBox.Show(ex.Message, NameOf(ProcessTheWelbefenTXTFiles), MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return curCSVFeature
    End Function


    ''' <summary>
    ''' Einlesen des RPT-Features
    ''' </summary>
    Private Function Einlesen_RPTFeature(ByRef curRPT As CSV_RPT) As Boolean
        Einlesen_RPTFeature = False
        Try
            ' Field 0 is the command word and is skipped. Each later field is assigned only if
            ' present, so a short line leaves the remaining properties unchanged. Example: "RPT,
            ' A.B ,1,2,3" sets NameOfReferencepoint "A_B", X "1", Y "2", Z "3" and leaves
            ' RPTFeatureType and FeatureName as they were.
            Dim oContents() As String = curRPT.CSVInputLine.Split(CChar(","))
            If oContents.Length > 1 Then
                ' Dots in the name become underscores before trimming.
                oContents(1) = oContents(1).Replace(CChar("."), CChar("_"))
                curRPT.NameOfReferencepoint = oContents(1).Trim
            End If
            If oContents.Length > 2 Then
                curRPT.X = oContents(2).Trim
            End If
            If oContents.Length > 3 Then
                curRPT.Y = oContents(3).Trim
            End If
            If oContents.Length > 4 Then
                curRPT.Z = oContents(4).Trim
            End If
            If oContents.Length > 5 Then
                curRPT.RPTFeatureType = oContents(5).Trim
            End If
            If oContents.Length > 6 Then
                curRPT.FeatureName = oContents(6).Trim
            End If
            ' True only after every present field is copied; an exception shows a warning and
            ' leaves the result False.
            Einlesen_RPTFeature = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, NameOf(Einlesen_RPTFeature), MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Function

    ''' <summary>
    ''' RSY Zeile anhand der Definitionen einlesen und \ oder
    ''' auf Korrektheit überprüfen.
    ''' </summary>
    ''' <param name="curRSY">Die aktuelle RSY Definition.</param>
    ''' <returns><c>True</c> im Erfolgsfall, andernfalls <c>False</c>.</returns>
    Private Function Einlesen_RSY(ByRef curRSY As CSV_RSY) As Boolean

        Einlesen_RSY = False
        Try

            ' Example: "RSY,R.1, 3" gives Name "R_1" and NumberOfFeatures 3.
            Dim oParts() As String = curRSY.CSVInputLine.Split(CChar(","))

            If oParts.Length > 1 Then
                oParts(1) = oParts(1).Replace(CChar("."), CChar("_"))
                curRSY.Name = oParts(1).Trim
            End If

            If oParts.Length > 2 Then
                ' CInt throws on non-numeric text. The catch then shows a warning and returns
                ' False, with Name already set.
                curRSY.NumberOfFeatures = CInt(oParts(2).Trim)
            End If

            Einlesen_RSY = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, NameOf(Einlesen_RSY), MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

    End Function


#End Region ' Private Functions

    ''' <summary>
    ''' Diese Funktion erstellt eine Liste mit allen CSV-Features links und rechts.
    ''' </summary>
    Public Function CreateFile_WithAlsoTheLeftCSVFeaturesNew(ByVal sLanromexTxtDatei As String, _
                                       ByRef List_WithAlsoTheLeftFeatures As List(Of String), _
                                       ByVal AsyncWorker As BackgroundWorker) As ENUM_IMPORT_ERRORS

        ' Caption of the error box shown by the catch block.
        Const METHOD_NAME As String = ConstClassName & " - " & NameOf(CreateFile_WithAlsoTheLeftCSVFeaturesNew)

        ' Declared outside the Try so the catch block can report the line where processing
        ' stopped.
        Dim iTraversal As Integer
        ' Only the catch block relies on this default; the normal path returns explicitly.
        CreateFile_WithAlsoTheLeftCSVFeaturesNew = ENUM_IMPORT_ERRORS.NO_ERRORS_FOUND
        Try
            ' Fileinfos sammeln
            Dim oLanromexFileInfo As New IO.FileInfo(sLanromexTxtDatei)
            ' Only the file name, without its directory, goes into the header.
            Me.CSVFileHeader.FileName = oLanromexFileInfo.Name

            Dim oStatusBarInfo As New Common.BasisKlassen.ClsStatusBarInfo
            oStatusBarInfo.Message = String.Format("{0} {1}", Localize.Activity.Activity_Read, oLanromexFileInfo.Name)

            Dim pdProgressbar As New System.Windows.Forms.ProgressBar()

            Dim OPRS As List(Of CSV_OPR) = New List(Of CSV_OPR)
            Dim MSTS As List(Of oCSV_MST) = New List(Of oCSV_MST)
            Dim TGS As List(Of CSV_TG) = New List(Of CSV_TG)
            Dim TOLS As List(Of CSV_TOL) = New List(Of CSV_TOL)
            Dim TXTS As List(Of CSV_TXT) = New List(Of CSV_TXT)

            Dim CSVFeatures As List(Of ClsCSVFeature) = New List(Of ClsCSVFeature)

            Dim oTmpList As New List(Of String)
            Dim sText As String
            Dim oLineByte As Int32 = 0

            ' All lines from file to list of strings
            Dim oFileStream As New System.IO.FileStream(sLanromexTxtDatei, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            ' The whole file is read with the system default encoding before any parsing, so the
            ' file is closed before the loop starts.
            Dim oStreamread As New System.IO.StreamReader(oFileStream, System.Text.Encoding.Default)
            Dim sEncoding As System.Text.Encoding = oStreamread.CurrentEncoding

            While oStreamread.Peek <> -1
                sText = oStreamread.ReadLine
                oLineByte += 1
                oTmpList.Add(sText)
            End While
            oStreamread.Close()
            oFileStream.Close()

            ' Lines at indexes 0 to 9 are copied to the output without inspection.
            Dim iSearchSettingsLine As Integer = 10
            Dim bHasRXTCSVMarker As Boolean = False

            Dim iReportProgessInteger As Integer = 1

            pdProgressbar.Maximum = oTmpList.Count
            pdProgressbar.Name = "Reading " & oLanromexFileInfo.Name

            oStatusBarInfo.PGBMaximum = oTmpList.Count

            ' For files over 200 lines, progress is reported about every 1%; otherwise on every
            ' line. Example: 1000 lines gives a step of 10, so reports come at indexes 0, 10, 20
            ' and so on.
            If oTmpList.Count > 200 Then
                '** das sind jeweils 1% 
                iReportProgessInteger = CInt(oTmpList.Count / 100)
            End If

            Dim iModu As Integer

            For iTraversal = 0 To oTmpList.Count - 1
                sText = oTmpList.Item(iTraversal)

                ' Progress is reported only when a worker is given and is running. The status text
                ' shows the 1-based line number and the total, for example "11 of 1000".
                If AsyncWorker IsNot Nothing Then
                    If AsyncWorker.IsBusy Then
                        iModu = iTraversal Mod iReportProgessInteger
                        If iTraversal Mod iReportProgessInteger = 0 Then
                            Dim curProcess As Integer = CInt(((iTraversal + 1) / oTmpList.Count) * 100)

                            oStatusBarInfo.ProgressbarOne.Text = String.Format("{0} {1} {2}", iTraversal + 1, Localize.Activity.Activity_Of, oTmpList.Count)
                            AsyncWorker.ReportProgress(iTraversal + 1, oStatusBarInfo)
                        End If
                    End If
                End If

                ' Only the first line is tested. Exactly 7 or 4 comma-separated fields set
                ' bHasRXTCSVMarker.
                If iTraversal = 0 Then
                    Dim arrParts() As String = sText.Split(","c)
                    If arrParts.Length = 7 Or arrParts.Length = 4 Then
                        bHasRXTCSVMarker = True
                    End If
                End If


                ' Once the marker is set, the loop ends before the first line is added, and the
                ' function returns NO_ERRORS_FOUND with nothing appended.
                If bHasRXTCSVMarker Then Exit For

                If iTraversal < iSearchSettingsLine Then
                    List_WithAlsoTheLeftFeatures.Add(sText)
                Else
                    ' ----------------------------------------------------------------------------------------
                    ' Wichtige CSV-Zeilen verarbeiten --> look for
                    '
                    ' SLT = SLT
                    ' SLT-C = SLT
                    ' CIR-C = CIR 
                    ' BPT-C = BPT 
                    ' SPH-C = SPH 
                    ' CYL-C = CYL 
                    ' CON-C = CON
                    ' PLN-C = PLN 
                    ' HEX-C = HEX 
                    ' ELL-C = ELL 
                    ' PT-C = PT  
                    ' ANG-C = ANG
                    ' LN-C = LN
                    '
                    ' MST = MST
                    ' OPR = OPR
                    ' TXT = TXT
                    ' TG  = TG
                    ' TOL = TOL
                    ' ----------------------------------------------------------------------------------------

                    '** Alle Features werden gleichermaßen bearbeitet 
                    If sText.StartsWith("$$") Then
                        ' Lines starting with $$ are copied as they are, and no command is read
                        ' from them.
                        List_WithAlsoTheLeftFeatures.Add(sText)
                    Else
                        ' oParts is trimmed and used for the tests. oOrigParts keeps the original
                        ' spacing, so rewritten lines keep the field layout of the input.
                        Dim oParts() As String = sText.Split(CChar(","))
                        Dim oOrigParts() As String = sText.Split(CChar(","))

                        For iIndex As Integer = 0 To oParts.Length - 1
                            oParts(iIndex) = oParts(iIndex).Trim
                        Next

                        ' The command word is matched exactly and case-sensitively; lowercase
                        ' words fall into Case Else.
                        Dim sTest As String = oParts(0)

                        Select Case sTest
                            ' SET, TXT and WIN lines are only recorded with their 0-based line
                            ' index and are not copied to the output.
                            Case "SET"
                                ' -------------------------------------------------------------------
                                ' SET wird bei Importvorgang nicht unterstützt
                                ' -------------------------------------------------------------------
                                MyNotSupportedCommands.Add(New oNotSupportedCommand(iTraversal, "WIN", sText))

                            ' TOL and TG lines pass through unchanged.
                            Case "TOL"
                                List_WithAlsoTheLeftFeatures.Add(sText)

                            Case "TG"
                                List_WithAlsoTheLeftFeatures.Add(sText)

                            Case "TXT"
                                MyNotSupportedCommands.Add(New oNotSupportedCommand(iTraversal, "WIN", sText))

                            Case "WIN"
                                MyNotSupportedCommands.Add(New oNotSupportedCommand(iTraversal, "WIN", sText))

                            Case "OPR"
                                Dim oNewCSVInputLine As String
                                Dim sSymPit As String
                                Dim sOriginal3rdCSVColumn_RechteSeite As String
                                Dim sOriginal4thCSVColumn_RechteSeite As String
                                Dim sChanged5thCSVColumn_RechteSeite As String

                                Dim oOPR As New CSV_OPR() With {.CSVInputLine = sText}

                                ' If the OPR line cannot be parsed, it is recorded as not
                                ' supported and is not copied.
                                If Einlesen_OPRZeile(oOPR, Me.CSVSettings) Then
                                    '** Search in 4th column of OPR-Command for the words
                                    '** SYM / PIT with two points
                                    '** When my word is found then replace the value in the 5th column with the 
                                    '** opposite value. The Left scheme letter will be changed to R and the
                                    '** R will be changed to L.
                                    '***********************************
                                    '**  OPR,..RG_DNSIDESI_P09.PIT..,DIST,2,3,2   => OK
                                    '**  OPR,..RG_DNSIDE_P01.SYM..,DIST,2,R,L     => OK
                                    '**  OPR,..RG_DNSIDES_P01.SYM..,DIST,2,R,R    => NOK
                                    '**  OPR,..RG_DNSIDES_P01.PIT..,DIST,2,R,R    => NOK
                                    ''*********************************** 
                                    '** SYM / PIT is Counted from Zero -- ..RG_DNSIDES_P01.SYM..
                                    '**                                           1   2   3   4
                                    '**                               0         1
                                    If (oParts.Length = 6 AndAlso String.Equals(oParts(2), "DIST") AndAlso _
                                        String.Equals(oParts(3), "2")) OrElse _
                                        (oParts.Length = 7 AndAlso String.Equals(oParts(2), "PITCH3") AndAlso _
                                         String.Equals(oParts(3), "3")) OrElse _
                                        (oParts.Length = 8 AndAlso String.Equals(oParts(2), "PITCH4") AndAlso _
                                         String.Equals(oParts(3), "4")) Then
                                        ' Only OPR lines of shape DIST,2 with 6 fields, PITCH3,3
                                        ' with 7 fields or PITCH4,4 with 8 fields get here, and
                                        ' the last three characters of the name field decide the
                                        ' handling. An OPR that fails this shape, or whose name
                                        ' ends in neither SYM nor PIT, is copied unchanged. The
                                        ' tests use the trimmed fields.
                                        sSymPit = oParts(1).Substring(oParts(1).Length - 3, 3)
                                        ' Substring throws for a name field shorter than three
                                        ' characters. The outer catch then ends the run.
                                        Select Case sSymPit
                                            Case "SYM"
                                                oOrigParts = sText.Split(CChar(","))
                                                sOriginal3rdCSVColumn_RechteSeite = oParts(4)
                                                sOriginal4thCSVColumn_RechteSeite = oParts(5)
                                                ' Fields 4 and 5 are tested trimmed. An L with an R,
                                                ' in either order, leaves the line unchanged.
                                                If (sOriginal3rdCSVColumn_RechteSeite.StartsWith("L") And sOriginal4thCSVColumn_RechteSeite.StartsWith("R")) OrElse
                                                   (sOriginal3rdCSVColumn_RechteSeite.StartsWith("R") And sOriginal4thCSVColumn_RechteSeite.StartsWith("L")) Then
                                                    '** do not write anything
                                                    List_WithAlsoTheLeftFeatures.Add(sText)
                                                    '
                                                ElseIf sOriginal3rdCSVColumn_RechteSeite.StartsWith("R") AndAlso sOriginal4thCSVColumn_RechteSeite.StartsWith("R") Then
                                                    ' When both fields start with R, the R of field 5
                                                    ' becomes L inside the untrimmed field, so its
                                                    ' spacing is kept. Example:
                                                    ' "OPR,X.SYM,DIST,2,R12,R15" becomes
                                                    ' "OPR,X.SYM,DIST,2,R12,L15".
                                                    sChanged5thCSVColumn_RechteSeite = oOrigParts(5).Replace(sOriginal4thCSVColumn_RechteSeite, "L" & sOriginal4thCSVColumn_RechteSeite.Substring(1))
                                                    oOrigParts(5) = sChanged5thCSVColumn_RechteSeite
                                                    oNewCSVInputLine = String.Join(",", oOrigParts)
                                                    List_WithAlsoTheLeftFeatures.Add(oNewCSVInputLine)
                                                    '
                                                Else
                                                    ' Any other pair, such as L with L, is copied
                                                    ' unchanged.
                                                    List_WithAlsoTheLeftFeatures.Add(sText)
                                                End If

                                            ' PIT consumes the following line as well. Raising
                                            ' iTraversal inside the loop makes the For skip that
                                            ' line. If the OPR is the last line, the index read
                                            ' throws and the outer catch ends the run.
                                            Case "PIT"
                                                '** Active Line OF
                                                List_WithAlsoTheLeftFeatures.Add(sText)

                                                '** Read Next Line after Line OF
                                                Dim sPitchCSVValue As String = oTmpList(iTraversal + 1)

                                                '** Read Next Line after Line OF
                                                iTraversal += 1

                                                Dim oCSVStringArray() As String = sPitchCSVValue.Split(","c)

                                                For iIndex As Integer = 0 To oCSVStringArray.Length - 1
                                                    oCSVStringArray(iIndex) = oCSVStringArray(iIndex).Trim
                                                Next
                                                Dim oPitchCSVFeature As New ClsCSVFeature With {.CSVInputLine = sPitchCSVValue}

                                                ' The following line is copied before it is parsed,
                                                ' so it stays in the list even when the run stops
                                                ' just below.
                                                List_WithAlsoTheLeftFeatures.Add(sPitchCSVValue)

                                                ' A parse result of Nothing, or a feature name
                                                ' starting with L, ends the whole run with
                                                ' LEFT_FEATURES_FOUND. Lines already added stay in
                                                ' the caller's list.
                                                oPitchCSVFeature = Einlesen_CSVZeile(oPitchCSVFeature, Me.CSVSettings, ENUM_OPERATION.ENUM_OP_IMPORT_CSV, New DoWorkEventArgs(oPitchCSVFeature))
                                                If oPitchCSVFeature Is Nothing Then
                                                    Return ENUM_IMPORT_ERRORS.LEFT_FEATURES_FOUND
                                                Else
                                                    '** Arbeitet auf der rechten Seite oder auf der Mittelinie
                                                    If oPitchCSVFeature.CSVFeatureName.StartsWith("L") Then
                                                        Return ENUM_IMPORT_ERRORS.LEFT_FEATURES_FOUND
                                                    End If
                                                End If

                                                ' For names starting with C or U, nothing beyond the
                                                ' two copied lines is added.
                                                If oPitchCSVFeature.CSVFeatureName.StartsWith("C") OrElse oPitchCSVFeature.CSVFeatureName.StartsWith("U") Then
                                                    '** Der CSV Feature OF Eintrag bezieht sich auf einen Kreis
                                                    '** Beim Spiegeln über die X-Achse ergeben sich keine Änderungen, da sich der
                                                    '** Ursprung über X=0 spiegelt => X_URSPRUNG=0

                                                Else

                                                    '** Der Feataureistpunkt hat bereits rechtshändige Koordinaten und muss
                                                    '** nur an der X-Achse gespiegelt werden

                                                    '** OF Feature is a pitch pattern 
                                                    oOrigParts = sText.Split(","c)
                                                    ' This marker line, the rewritten OPR and the extra
                                                    ' feature line are appended in this order, after the
                                                    ' copied OPR and its following line.
                                                    List_WithAlsoTheLeftFeatures.Add("$$ Next Record is Pitch Point !!!!")
                                                    ' Fields 1, 4 and 5 are passed untrimmed, with their
                                                    ' original spacing, to
                                                    ' Get_MirroredCSVFeatureNameForLanromex.
                                                    Dim sOR_Parts As String = Get_MirroredCSVFeatureNameForLanromex(oOrigParts(1))
                                                    Dim sZD1_Parts As String = Get_MirroredCSVFeatureNameForLanromex(oOrigParts(4))
                                                    Dim sZD2_Parts As String = Get_MirroredCSVFeatureNameForLanromex(oOrigParts(5))

                                                    oOrigParts(1) = sOR_Parts
                                                    oOrigParts(4) = sZD1_Parts
                                                    oOrigParts(5) = sZD2_Parts

                                                    ' Field 6 exists for the 7-field PITCH3 shape, and
                                                    ' fields 6 and 7 exist for the 8-field PITCH4 shape;
                                                    ' DIST lines have neither.
                                                    If oOrigParts.Length >= 7 Then
                                                        Dim sZD3_Parts As String = Get_MirroredCSVFeatureNameForLanromex(oOrigParts(6))
                                                        oOrigParts(6) = sZD3_Parts
                                                    End If
                                                    If oOrigParts.Length >= 8 Then
                                                        Dim sZD4_Parts As String = Get_MirroredCSVFeatureNameForLanromex(oOrigParts(7))
                                                        oOrigParts(7) = sZD4_Parts
                                                    End If

                                                    Dim sNewChangedCSVLine As String = String.Join(",", oOrigParts)
                                                    List_WithAlsoTheLeftFeatures.Add(sNewChangedCSVLine)

                                                    '** read original CSV line for the additional column Messpunkt properties
                                                    oOrigParts = sPitchCSVValue.Split(","c)
                                                    ' Receives the untrimmed fields of the following
                                                    ' line together with its parsed feature. An empty or
                                                    ' Nothing result adds no line.
                                                    Dim sOF_MirroredCSVLine As String = Get_MirroredCSVLine(oPitchCSVFeature, oOrigParts)

                                                    If Not String.IsNullOrEmpty(sOF_MirroredCSVLine) Then

                                                        List_WithAlsoTheLeftFeatures.Add(sOF_MirroredCSVLine)

                                                    End If

                                                End If
                                            Case Else
                                                ' An OPR of the accepted shape whose name ends in
                                                ' neither SYM nor PIT is copied unchanged.
                                                List_WithAlsoTheLeftFeatures.Add(sText)
                                        End Select
                                    Else
                                        List_WithAlsoTheLeftFeatures.Add(sText)
                                    End If
                                Else
                                    MyNotSupportedCommands.Add(New oNotSupportedCommand(iTraversal, oParts(0).Trim, sText))
                                End If

                            ' MST, RFT and ALG lines are recorded as not supported and are not
                            ' copied.
                            Case "MST"
                                '*** We will write it out ist defined on the upper level and part of the general BKTs
                                '*** should not be a Problem
                                MyNotSupportedCommands.Add(New oNotSupportedCommand(iTraversal, oParts(0).Trim, sText))

                            Case "RFT"
                                MyNotSupportedCommands.Add(New oNotSupportedCommand(iTraversal, oParts(0).Trim, sText))

                            Case "ALG"
                                MyNotSupportedCommands.Add(New oNotSupportedCommand(iTraversal, oParts(0).Trim, sText))

                            Case "BPT-C", "SLT-C", "CIR-C", "SPH-C", "CYL-C", "CON-C", "PLN-C", "HEX-C", _
                                 "ELL-C", "UDF-C", "ANG-C", "PT-C", "LN-C", "DIST", "DIST-C", "BPT", "SLT", _
                                 "CIR", "SPH", "CYL", "CON", "PLN", "HEX", "ELL", "UDF", "ANG", "LTT", "SEC", _
                                 "PT", "LN"
                                ' The feature line is copied first. Parsing then decides whether
                                ' the run goes on: Nothing or a name starting with L returns
                                ' LEFT_FEATURES_FOUND at once.
                                List_WithAlsoTheLeftFeatures.Add(sText)
                                Dim oConstCSVFeature As New ClsCSVFeature With {.CSVInputLine = sText}
                                oConstCSVFeature = Einlesen_CSVZeile(oConstCSVFeature, Me.CSVSettings, ENUM_OPERATION.ENUM_OP_IMPORT_CSV, New DoWorkEventArgs(oConstCSVFeature))
                                If oConstCSVFeature Is Nothing Then
                                    Return ENUM_IMPORT_ERRORS.LEFT_FEATURES_FOUND
                                Else
                                    '** Arbeitet auf der rechten Seite oder auf der Mittelinie
                                    If oConstCSVFeature.CSVFeatureName.StartsWith("L") Then
                                        Return ENUM_IMPORT_ERRORS.LEFT_FEATURES_FOUND
                                    End If
                                End If

                                ' Uses the untrimmed fields of the current line. A non-empty
                                ' result is placed directly after the original line.
                                Dim sMirroredCSVLine As String = Get_MirroredCSVLine(oConstCSVFeature, oOrigParts)

                                If Not String.IsNullOrEmpty(sMirroredCSVLine) Then

                                    List_WithAlsoTheLeftFeatures.Add(sMirroredCSVLine)

                                End If

                            ' VER, RSY and RPT lines are recorded as not supported and are not
                            ' copied.
                            Case "VER"
                                MyNotSupportedCommands.Add(New oNotSupportedCommand(iTraversal, oParts(0).Trim, sText))

                            Case "RSY"
                                MyNotSupportedCommands.Add(New oNotSupportedCommand(iTraversal, oParts(0).Trim, sText))

                            Case "RPT"
                                MyNotSupportedCommands.Add(New oNotSupportedCommand(iTraversal, oParts(0).Trim, sText))

                            Case Else

                                ' A line whose first field is empty after trimming, such as a
                                ' blank line, is copied. Any other unknown command word is
                                ' recorded instead.
                                If Not oParts(0).Trim = "" Then
                                    MyNotSupportedCommands.Add(New oNotSupportedCommand(iTraversal, oParts(0).Trim, sText))
                                Else
                                    List_WithAlsoTheLeftFeatures.Add(sText)
                                End If

                        End Select
                    End If

                End If

            Next iTraversal

            ' Reached when every line has been handled, or when the first-line marker ended the
            ' loop.
            Return ENUM_IMPORT_ERRORS.NO_ERRORS_FOUND

        Catch ex As Exception
            ' Any exception shows the 1-based line number and ends the run. The function then
            ' returns LEFT_FEATURES_FOUND, so the lines gathered so far are not taken for a
            ' complete list.
            MessageBox.Show(ex.Message & vbNewLine & vbNewLine & "Zeile " & (iTraversal + 1), METHOD_NAME, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            ' Any exception, including the index and Substring cases above, ends the run here with
            ' LEFT_FEATURES_FOUND.
            CreateFile_WithAlsoTheLeftCSVFeaturesNew = ENUM_IMPORT_ERRORS.LEFT_FEATURES_FOUND
        End Try

    End Function

End Class
End Namespace
