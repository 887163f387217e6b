' Reads an inspection file that has already been split into lines and turns it into feature
' objects and command objects. CSVSettings.Firma decides whether one of the dedicated readers
' handles the lines or the generic command parser does. The generic path first rejects unsupported
' file types and reads the header. It then makes one pass over the lines, sorting each line by its
' first comma field into class-level lists (all*, allNONFeatures, AllCSVFeaturesAndOperations) and
' into per-call lists (al*). After that pass, linking passes resolve names: tolerance groups to
' tolerances, features to TOL/TG/MST/TXT, and ALG commands to the RFT commands that follow in
' order. Progress and cancellation go through the optional BackgroundWorker, and any exception
' ends in a message box and a False result.
Imports System.Collections.ObjectModel
Imports System.Text.RegularExpressions
Imports System.Windows
Imports Common.BasisKlassen
Imports Common.CommonEnumerations
Imports Common.Helper
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.Resources

Namespace ProcessINSFile
Partial Public Class ClsCSVFeatures
    Inherits ObservableCollection(Of ClsCSVFeature)

#Region "Funktionen"

    ''' <summary>
    ''' Returns True only when the generic parser reaches the end of every linking pass; dedicated
    ''' readers return their own result unchanged. Features are added to locAllCSVFeatures and, for
    ''' plane features, to this collection itself, while commands go into the class-level lists, so
    ''' those lists keep whatever earlier calls put into them. On cancellation, e.Cancel is set
    ''' where e is given and the result is False. Features and commands added before a failure stay
    ''' in the lists.
    ''' </summary>
    Public Function Einlesen_VonStringList(ByVal FI As IO.FileInfo, ByVal al As List(Of String), ByRef locAllCSVFeatures As ClsCSVFeatures, ByVal Operation As ENUM_OPERATION, ByVal i_AsyncWorker As System.ComponentModel.BackgroundWorker, ByVal e As System.ComponentModel.DoWorkEventArgs) As Boolean
        ' Declared outside the Try so that the Catch block can put the current line into its
        ' message. The TXT branch also advances it to skip the lines it consumes.
        Dim I As Integer
        Dim b_ReturnValue As Boolean = False
        ' Used as the caption of the message boxes this method shows or requests.
        Dim strMethodeName As String = String.Format("{0} - {1}", ConstClassName, "Einlesen_VonStringList")
        Try
            Dim _Firma As ENUM_COMPANIES = CSVSettings.Firma
            ' Only the Case Else branch uses the command parser and the linking passes below.
            ' Every other branch returns straight after its reader finishes.
            Select Case CSVSettings.Firma
                Case ENUM_COMPANIES.GM
                    ' These Firma values go to their own readers, and all others go through
                    ' the command parser below. The readers' results are returned as is.
                    b_ReturnValue = GM_CSV.Einlesen(FI, al, CSVSettings.SelectedLanguage, locAllCSVFeatures, i_AsyncWorker)
                ' A new reader object is stored in the class field on each call before it is used,
                ' so the field always refers to the reader of the most recent file with this Firma
                ' value.
                Case ENUM_COMPANIES.IXVIVAN
                    EinlesenBMWCSV = New ClsEinlesenBMWCSV
                    b_ReturnValue = EinlesenBMWCSV.Einlesen(FI, al, locAllCSVFeatures, i_AsyncWorker)
                Case ENUM_COMPANIES.Generisch
                    b_ReturnValue = Generic_CSV.Einlesen(FI, al, CSVSettings.SelectedLanguage, locAllCSVFeatures, i_AsyncWorker)
                Case ENUM_COMPANIES.ENUM_NORRALOR
                    b_ReturnValue = NORRALOR_CSV.Einlesen(FI, al, CSVSettings.SelectedLanguage, locAllCSVFeatures, i_AsyncWorker)
                Case Else
                    Dim strLanguage As String = CSVSettings.SelectedLanguage
                    ' GMT_XL1
                    Dim StatusBarInfo = New ClsStatusBarInfo With {
                        .Operation = Operation,
                        .Message = String.Format("{0} {1}", Localize.Activity.Activity_Read, FI.Name),
                        .HasAllDefined = True,
                        .IsIndeterminate = False
                    }

                    ' These per-call lists hold only the commands of this file, and the linking
                    ' passes search only them. The class-level all* lists also collect the same
                    ' objects, but they can span several calls.
                    Dim alOPRCommands As New List(Of CSV_OPR)
                    Dim alMSTCommands As New List(Of oCSV_MST)
                    Dim alTGCommands As New List(Of CSV_TG)
                    Dim alTOLCommands As New List(Of CSV_TOL)
                    Dim alTXTCommands As New List(Of CSV_TXT)
                    Dim alFeatureCSVFeatures As New List(Of ClsCSVFeature)
                    ' After the examination below, this value serves both as the index of the
                    ' first line the main loop reads and as the bound of the header-line branch.
                    Dim InspectioFileType As Integer
                    ' The result is kept in the class field CSVFileType. Feature reading later
                    ' checks InspectionFileType on it to choose the DCA3_Plus reader.
                    CSVFileType = New ClsExamineInspectionFileFormat(al, InspectioFileType)
                    Select Case CSVFileType.InspectionFileType
                        ' These file types are refused before any header or line is read, so no
                        ' feature or command is created for them.
                        Case ENUM_CSVFILE_TYPE.Unknown, ENUM_CSVFILE_TYPE.TELRILIN_File, ENUM_CSVFILE_TYPE.Fanuc113_File
                            If i_AsyncWorker.WorkerSupportsCancellation Then
                                ' Cancel the asynchronous operation.
                                i_AsyncWorker.CancelAsync()
                                Dim strError = String.Format("This file tpye is not yet supported:{0}{0}{1}",
                                                                System.Environment.NewLine,
                                                                CSVFileType.InspectionFileType)
                                Dim messageBoxMessage As New Common.Localization.Messages.SentMessagboxMessage(strError, strMethodeName, MessageBoxButton.OK, MessageBoxImage.Information)
                                ' ReportProgress carries the message object as its UserState with
                                ' a progress of 0, so the worker's ProgressChanged handler shows
                                ' the box on the UI side.
                                i_AsyncWorker.ReportProgress(0, messageBoxMessage)
                                e.Cancel = True
                            End If
                            ' Without cancellation support the file is still refused, but no
                            ' message is sent and e is left untouched.
                            b_ReturnValue = False
                            Exit Function
                        Case Else

                    End Select

                    ' Header lines are collected into locAllCSVFeatures.CSVHeaderLinesList by this
                    ' reader; it gets the feature lists too, so it can add entries before the main
                    ' loop starts.
                    Dim s_ReadHeaderInformation As New ClsReadHeaderInformation(locAllCSVFeatures, al)
                    s_ReadHeaderInformation.ReadHeaderInformation(locAllCSVFeatures, alFeatureCSVFeatures, AllCSVFeaturesAndOperations, InspectioFileType, FI)
                    Dim HeaderCSVLines As ArrayList = locAllCSVFeatures.CSVHeaderLinesList

                    ' Dimension-list mode. When it is on, every line becomes a plain feature
                    ' holding only its raw text, and the command keywords below are never looked
                    ' at.
                    Dim bAssignDimensions As Boolean = False
                    ' True between a SET command and the feature that fills its count. While it is
                    ' True, each feature read is attached to the newest SET.
                    Dim bInSetCommandFound As Boolean = False
                    ' Set to True when a SET has received all its features and has already been
                    ' handed to Add_LastFeatureSetToAllNonFeatures. The next SET checks it so that
                    ' the same set is not added twice.
                    Dim bSet_IsCurrentlyProcessed As Boolean = False
                    ' Set by RSY and cleared by the first line that is not RPT, or when the latest
                    ' RSY has as many references as it declares.
                    Dim bProcessing_RPT_Commands As Boolean = False

                    ' Add ProgressBar Value and Maximum
                    StatusBarInfo.PGBMaximum = al.Count
                    ' Holds the latest SET seen in this call. It is not reset when a set is
                    ' complete, so OPR commands and features after a finished set still get it as
                    ' ParentCSV_SET, while IsSetMember stays False for them.
                    Dim CurrentSet As CSV_SET = Nothing
                    For I = CInt(IIf(InspectioFileType = 0, 0, InspectioFileType)) To al.Count - 1
                        Dim SingleLine As String = al(I)

                        ' Each line is written and flushed before it is parsed, so the trace shows
                        ' the last line reached even when parsing throws.
                        Trace.WriteLine($"Einlesen_CSVDatei - Line: {I} {SingleLine}")
                        Trace.Flush()

                        ' Progress is reported with I + 1 against PGBMaximum = al.Count, and
                        ' cancellation is checked only while the worker reports that it is busy.
                        If (Not i_AsyncWorker Is Nothing) Then
                            If i_AsyncWorker.IsBusy Then
                                i_AsyncWorker.ReportProgress(I + 1, StatusBarInfo)
                                ' Cancelling returns at once; features and commands read so far
                                ' stay in the lists, and no linking pass runs.
                                If i_AsyncWorker.CancellationPending Then
                                    If (Not e Is Nothing) Then
                                        Trace.WriteLine($"ClsCSVFeatures - Einlesen_CSVDatei() - e.Cancel = True")
                                        e.Cancel = True
                                    End If
                                    b_ReturnValue = False
                                    Exit Function
                                End If
                            End If
                        End If

                        ' Only the line at index 0 can switch on dimension-list mode, so a file
                        ' whose loop starts after index 0 is always parsed as commands.
                        If I = 0 Then
                            Dim arrFields() As String = SingleLine.Split(","c)
                            ' A first line such as "A,B,C,D" splits into 4 fields and one with six
                            ' commas into 7. Both switch the mode on for the whole file, including
                            ' that first line.
                            If (arrFields.Length = 7) Or (arrFields.Length = 4) Then
                                ' Bei manchen Toleranzlisten dürfen die Felder ROUND und ENTITIES
                                ' nicht vorkommen (Datei ist im falschen Format)
                                bAssignDimensions = True
                            End If
                        End If
                        ' In this mode, each line from the start index on, header lines included,
                        ' is turned into a feature.
                        If bAssignDimensions = True Then
                            Dim NewFeature As New ClsCSVFeature With {
                                    .CSVInputLine = SingleLine
                                }
                            ' For LANROMEX the line is handed to ProcessTheLanromexTXTFiles, which
                            ' may replace the feature or return Nothing. Nothing drops the line
                            ' without an error.
                            Select Case CSVSettings.Firma
                                Case ENUM_COMPANIES.LANROMEX
                                    NewFeature = ProcessTheLanromexTXTFiles(NewFeature)
                            End Select
                            ' Each kept feature goes into locAllCSVFeatures, into the per-call
                            ' feature list used by the linking passes, and into
                            ' AllCSVFeaturesAndOperations.
                            If Not NewFeature Is Nothing Then
                                NewFeature.CSVFileName = FI.Name
                                NewFeature.CSVFullFileName = FI.FullName
                                locAllCSVFeatures.Add(NewFeature)
                                ' 20190619
                                alFeatureCSVFeatures.Add(NewFeature)
                                ' RowIndexInGrid is the 1-based position in locAllCSVFeatures
                                ' right after the add; LineNumberInCSVFile is the 1-based line
                                ' number.
                                NewFeature.RowIndexInGrid = locAllCSVFeatures.Count
                                NewFeature.LineNumberInCSVFile = I + 1
                                AllCSVFeaturesAndOperations.Add(NewFeature)
                            End If
                        ElseIf I < InspectioFileType Then
                            Stop
                            locAllCSVFeatures.CSVHeaderLinesList.Add(SingleLine)
                            Select Case CSVSettings.Firma
                                Case ENUM_COMPANIES.CATIA, ENUM_COMPANIES.Haas, ENUM_COMPANIES.GMT_DCA_XL3
                                    If I = 7 Then
                                        Dim arrZeile As String() = SingleLine.Split(" ")
                                        If (arrZeile.Length > 1) Then
                                            CSVFileHeader.Inspectionplan = arrZeile(1)
                                        End If
                                    End If
                                Case ENUM_COMPANIES.LANROMEX
                                    ' 20220124 Lanromex: Get infos from the first line(s) in the CSV-file
                                    ' DATUM:	Part No:	457870	Assy-No:	008089586-1112 	Cust-No:	XT JFH 	Plant:	RTP
                                    ' ~~~~~~>~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
                                    If SingleLine.Contains("DATUM:") Then
                                        Dim arrSplitCriteria = {"DATUM:"}
                                        Dim arrHeadline = SingleLine.Split(arrSplitCriteria, StringSplitOptions.None)
                                        ' Splitting on the marker text leaves everything after
                                        ' "DATUM:" in element 1, untrimmed, tabs and later fields
                                        ' included.
                                        CSVFileHeader.DATUM = arrHeadline(1)
                                    End If
                                    If SingleLine.Contains("Assy-No:") Then
                                        ' Assy-No:	008089586-1112 	Cust-No:	XT JFH 	Plant:	RTP
                                        ' ~~~~~~~~>~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
                                        Dim arrSplitCriteria = {"Assy-No:"}
                                        Dim arrLanromexAssemblyNo = SingleLine.Split(arrSplitCriteria, StringSplitOptions.None)
                                        ' Element 1 is the rest of the line after "Assy-No:",
                                        ' trimmed at both ends, so any later fields on the same
                                        ' line stay in the value.
                                        CSVFileHeader.LanromexAssemblyNo = arrLanromexAssemblyNo(1).Trim
                                        ' Now check if this is one of the Lanromex brakepedal Assemblies which are still use the old format
                                        Trace.WriteLine($"Assy-No: {CSVFileHeader.LanromexAssemblyNo}")
                                        CSVFileHeader.LanromexIsOldAssembly = False
                                        ' A prefix match against the old-assembly ID list: the
                                        ' first ID that the assembly number starts with sets the
                                        ' flag and ends the search; without a match it stays
                                        ' False.
                                        For iID As Integer = 0 To FordsOldAssemblyIDs.Length - 1
                                            Dim strFordsOldAssemblyID As String = FordsOldAssemblyIDs(iID)
                                            Dim bStartsWith = CSVFileHeader.LanromexAssemblyNo.StartsWith(strFordsOldAssemblyID)
                                            If bStartsWith Then
                                                CSVFileHeader.LanromexIsOldAssembly = True
                                                Exit For
                                            End If
                                        Next
                                        Trace.WriteLine($"LanromexIsOldAssembly: {CSVFileHeader.LanromexIsOldAssembly}")
                                    End If
                                Case Else
                                    Select Case I
                                        Case 3
                                            Dim arrZeile As String() = SingleLine.Split("S")
                                            CSVPlanName = "Test"
                                    End Select
                            End Select
                        ElseIf SingleLine.StartsWith("$$") Then
                        Else
                            ' Lines that begin with "$$" go to the empty branch above and are
                            ' ignored. Every other line is split on plain commas, with no quote
                            ' handling, and each field is trimmed, so " SET , S1 " reads as "SET"
                            ' and "S1".
                            Dim aInputLine As String() = SingleLine.Split(","c)
                            ' Before doing any exceptional fixes, first trim each handled value
                            For inner As Integer = 0 To aInputLine.Length - 1
                                ' If element has extra spaces trim!
                                aInputLine(inner) = aInputLine(inner).Trim()
                            Next
                            ' RPT mode ends at the first line whose keyword is not RPT, before
                            ' that line is handled.
                            If bProcessing_RPT_Commands = True Then
                                If (aInputLine(0).Trim <> "RPT") Then
                                    bProcessing_RPT_Commands = False
                                End If
                            End If

                            ' The keyword match is case-sensitive; a line such as "set,..." ends
                            ' up in Case Else as an unsupported command.
                            Select Case aInputLine(0).Trim

                                Case "SET"
                                    ' der Befehl "SET" wird auf unterschiedliche Art und Weise verwendet:

                                    ' 1) Wird, wenn es neu auftaucht, bedeuted es, dass: 
                                    ' a) Entweder, es gab einen alten Satz der Features von dem EIN
                                    ' oder mehrere VOR dem neuem Satz stehen, oder:
                                    ' b) Das letzte Feature eines Messages-Satzes sowie die
                                    '    Messstrategie-Zeile (alFeaturesCSVFeatures(alFeaturesCSVFeatures.Count - 1)) so ist als
                                    '    zum momentanten Satz gehörend zu interpretieren.
                                    '    Es ist also KEIN neuer gestarteter Satz

                                    ' Trenne die Features, die vorher kamen
                                    If (Not bSet_IsCurrentlyProcessed) AndAlso (allSETCommands.Count > 0) Then
                                        ' Reached when the previous set never received its
                                        ' declared count. Example: "SET,S1,3" followed by only two
                                        ' features and then "SET,S2,2" hands S1 to
                                        ' Add_LastFeatureSetToAllNonFeatures here. A full S1 was
                                        ' already handed over when its third feature was read.
                                        Dim LastSet = allSETCommands(allSETCommands.Count - 1)
                                        Add_LastFeatureSetToAllNonFeatures(LastSet)
                                        bInSetCommandFound = False
                                    End If

                                    ' 2) Egal wie die obige Frage entschieden wird, ist es die Anfang eines neuen Satzes.
                                    '    Es schadet aber nicht zu prüfen, ob nicht evtl. nach dem Kommando "SET",x,y,z eins
                                    '    oder mehr leere Kommandos kamen
                                    CurrentSet = New CSV_SET
                                    ' The new set is appended before its fields are read, so a SET
                                    ' line that throws in CInt is still in allSETCommands.
                                    allSETCommands.Add(CurrentSet)
                                    CurrentSet = allSETCommands(allSETCommands.Count - 1)
                                    CurrentSet.CSVInputLine = SingleLine
                                    ' A SET line without an ID field leaves ID at its default; a
                                    ' non-numeric count field throws and ends the read through the
                                    ' outer Catch.
                                    If aInputLine.Length > 1 Then
                                        CurrentSet.ID = (aInputLine(1)).Trim
                                    End If
                                    If aInputLine.Length > 2 Then
                                        ' With no count field, NumberOfFeatures stays at its
                                        ' default. A count of 0 is never matched after an
                                        ' increment, so that set stays open until the next SET.
                                        CurrentSet.NumberOfFeatures = CInt(aInputLine(2).Trim)
                                    End If
                                    ' Now set the flag to indicate that we are inspecting a set of PCD features,
                                    ' NOT non-PCD features such as OPR, TOL, etc.
                                    bInSetCommandFound = True
                                    bSet_IsCurrentlyProcessed = False
                                    Continue For
                                Case "TOL"
                                    ' CSV_TOL parses the line itself using the settings.
                                    ' IndexOfLineInCSVFile is the 0-based index, unlike the
                                    ' 1-based LineNumberInCSVFile on features.
                                    Dim TOL = New CSV_TOL(SingleLine, CSVSettings) With {
                                        .IndexOfLineInCSVFile = I
                                    }
                                    ' The same object goes into the class-level list, into
                                    ' allNONFeatures (which keeps file order for output), and into
                                    ' the per-call list used for linking.
                                    allTOLCommands.Add(TOL)
                                    allNONFeatures.Add(TOL)
                                    alTOLCommands.Add(TOL)

                                Case "TG"
                                    ' Hier wird die Toleranzgruppe eingelesen
                                    Dim TG As New CSV_TG With {
                                        .CSVInputLine = SingleLine
                                    }
                                    ' Field 1 is the group name; an empty name field leaves Name
                                    ' unset.
                                    If (aInputLine.Length >= 2) Then
                                        If Not String.IsNullOrEmpty(aInputLine(1)) Then
                                            TG.Name = aInputLine(1)
                                        End If
                                    End If
                                    Dim InvalidNumberOfItems As Boolean = False
                                    ' Field 2 is normally the item count; CInt failing on text
                                    ' marks the count field as missing.
                                    If (aInputLine.Length >= 3) Then
                                        If Not String.IsNullOrEmpty(aInputLine(2)) Then
                                            Try
                                                TG.NumberOfItems = CInt(aInputLine(2))
                                            Catch ex As Exception

                                                InvalidNumberOfItems = True
                                            End Try
                                        End If
                                    End If
                                    ' Example: "TG,G1,2,T1,T2" gives count 2 and items from field
                                    ' 3 (T1, T2). "TG,G1,T1,T2" fails on "T1", so items start at
                                    ' field 2 and the count becomes 4 − 2 = 2.
                                    Dim iIndexFirstTG_Item As Integer = 3
                                    If InvalidNumberOfItems Then
                                        TG.NumberOfItems = aInputLine.Length - 2
                                        iIndexFirstTG_Item = 2
                                    End If
                                    ' Empty fields are skipped, so Items can hold fewer entries
                                    ' than NumberOfItems says.
                                    For Owe As Integer = iIndexFirstTG_Item To aInputLine.Length - 1
                                        If Not String.IsNullOrEmpty(aInputLine(Owe)) Then
                                            TG.Items.Add(aInputLine(Owe))
                                        End If
                                    Next
                                    TG.IndexOfLineInCSVFile = I
                                    allTGCommands.Add(TG)
                                    allNONFeatures.Add(TG)
                                    alTGCommands.Add(TG)

                                Case "TXT"
                                    Dim actTXT_Command = New CSV_TXT With {
                                        .CSVInputLine = SingleLine
                                    }
                                    ' Field 1 is the name and field 9 the count of item lines, so
                                    ' a TXT line needs at least ten fields to carry items.
                                    If (aInputLine.Length >= 2) Then
                                        If Not String.IsNullOrEmpty(aInputLine(1)) Then
                                            actTXT_Command.Name = aInputLine(1)
                                        End If
                                    End If
                                    ' CInt throws on a non-numeric count, which ends the read
                                    ' through the outer Catch.
                                    If (aInputLine.Length >= 10) Then
                                        If Not String.IsNullOrEmpty(aInputLine(9)) Then
                                            actTXT_Command.NumberOfItems = CInt(aInputLine(9))
                                        End If
                                    End If
                                    ' For an Integer, Nothing compares as 0, so item lines are
                                    ' read only when the count is not zero.
                                    If (Not actTXT_Command.NumberOfItems = Nothing) Then
                                        For O As Integer = 1 To actTXT_Command.NumberOfItems
                                            I += 1
                                            actTXT_Command.Items.Add(al(I).Trim(" "c))
                                            actTXT_Command.AllItems.Add(al(I).Trim(" "c))
                                        Next
                                    End If
                                    actTXT_Command.IndexOfLineInCSVFile = I

                                    ' Der TXT-Command muß aus zwei Gründen gespeichert werden:
                                    '   1) Der OUTPUT als .txt-File soll erstellt werden
                                    '   2) Die Messstrategie hängt am Ende des TXT-Commands mit den letzten 3 TXT_Items zusammen
                                    allTXTCommands.Add(actTXT_Command)
                                    allNONFeatures.Add(actTXT_Command)
                                    alTXTCommands.Add(actTXT_Command)

                                Case "WIN"
                                    ' 20170913 Noch keine Auswertung dieses Commands (vorkommen?)
                                    Me.MyNotSupportedCommands.Add(New oNotSupportedCommand(I, "WIN", SingleLine))
                                Case "OPR"
                                    ' ParentCSV_SET is the latest SET read so far, or Nothing
                                    ' before the first SET.
                                    Dim actOpr As New CSV_OPR With {
                                        .CSVFileName = FI.Name,
                                        .CSVFullFileName = FI.FullName,
                                        .CSVInputLine = SingleLine,
                                        .LineNumberInCSVFile = I + 1,
                                        .ParentCSV_SET = CurrentSet
                                    }
                                    ' Only OPR lines that Einlesen_OPRZeile accepts are stored.
                                    ' Features read later look up allOPRCommands by name, so an
                                    ' OPR has to come before its feature in the file to be linked.
                                    If Einlesen_OPRZeile(actOpr, CSVSettings) Then
                                        allNONFeatures.Add(actOpr)
                                        allOPRCommands.Add(actOpr)
                                        AllCSVFeaturesAndOperations.Add(actOpr)
                                    Else
                                        ' A rejected OPR is kept only in the unsupported list, so
                                        ' later features with its name are treated as having no
                                        ' operation.
                                        Me.MyNotSupportedCommands.Add(New oNotSupportedCommand(I, "OPR", SingleLine))
                                    End If
                                Case "MST"
                                    ' Zur Info:
                                    ' CSVSettings.Firma = Else
                                    ' werden alle bisher zur Zeit noch unterstützten Firmen an dieser Stelle eingelesen
                                    Dim newMST As oCSV_MST = Nothing
                                    Select Case CSVSettings.Firma
                                        Case ENUM_COMPANIES.CATIA, ENUM_COMPANIES.Haas, ENUM_COMPANIES.GMT_DCA_XL3
                                            ' Field layout for this Firma group: 1 name, 2
                                            ' parameter count, 3 strategy name, then name/value
                                            ' fields from index 4.
                                            newMST = New oCSV_MST() With {
                                                .CSVInputLine = SingleLine
                                            }

                                            If (aInputLine.Length >= 2) Then
                                                If Not String.IsNullOrEmpty(aInputLine(1)) Then
                                                    newMST.MSTName = aInputLine(1)
                                                End If
                                            End If
                                            ' The parameter count also sets how many fields the
                                            ' pair loop below reads.
                                            If aInputLine.Length >= 3 Then
                                                If Not String.IsNullOrEmpty(aInputLine(2)) Then
                                                    newMST.NumberOfParameters = CInt(aInputLine(2))
                                                End If
                                            End If
                                            If (aInputLine.Length >= 4) Then
                                                If Not String.IsNullOrEmpty(aInputLine(3)) Then
                                                    newMST.StrategyName = aInputLine(3).Trim()
                                                    newMST.StrategyNameInCSVFile = newMST.StrategyName
                                                End If
                                            End If

                                            Dim Zeilepart As String() = SingleLine.Split(","c)
                                            Dim InputLineElements As Integer = 0
                                            Dim Zeilenteil As String
                                            For Each Zeilenteil In Zeilepart
                                                If Zeilenteil <> String.Empty Then
                                                    InputLineElements += 1
                                                End If
                                            Next
                                            ' Pairs are read only when the count is above 1, so a
                                            ' count of 0 or 1 leaves ParamPairs empty.
                                            If newMST.NumberOfParameters > 1 Then
                                                ' Some Inspection files DO NOT split the Parametername and the Value by COMMA, but
                                                ' by Period! 20160609
                                                ' Ex.: GMT_XL2 or Haas without the ",": "NOM.1"
                                                Dim Split_ParamName As String = String.Empty

                                                Dim Split_ParamValue As String = String.Empty

                                                ' Field2 runs from index 4: even steps hold a
                                                ' parameter name, odd steps the value that closes a
                                                ' pair. Example: count 5 on "MST,M1,5,S,NOM,1,TOL,2"
                                                ' reads NOM at 4, 1 at 5, TOL at 6 and 2 at 7,
                                                ' giving the pairs NOM=1 and TOL=2. The strategy
                                                ' counts as one parameter, so an even count leaves
                                                ' the last name without a pair.
                                                For II2 As Integer = 2 To newMST.NumberOfParameters
                                                    Dim Field = 3 + II2
                                                    Dim Field2 = 2 + II2
                                                    ' Field is one more than Field2, so the length check
                                                    ' only confirms that index Field2 exists. When it
                                                    ' fails, the name or value from the previous step is
                                                    ' kept.
                                                    If (II2 Mod 2) = 0 Then
                                                        If aInputLine.Length >= Field Then
                                                            If Not String.IsNullOrEmpty(aInputLine(Field2)) Then
                                                                Split_ParamName = aInputLine(Field2).Trim()
                                                            End If
                                                        End If
                                                    Else
                                                        If aInputLine.Length >= Field Then
                                                            If Not String.IsNullOrEmpty(aInputLine(Field2)) Then
                                                                Split_ParamValue = aInputLine(Field2).Trim()
                                                            Else
                                                                Split_ParamValue = ""
                                                            End If
                                                        End If
                                                        ' ParamValueUnflipped gets the same text as
                                                        ' ParamValue at this point.
                                                        Dim mstParamPair = New oParamPair With {
                                                            .ParamName = Split_ParamName,
                                                            .ParamValue = Split_ParamValue,
                                                            .ParamValueUnflipped = Split_ParamValue
                                                        }
                                                        newMST.ParamPairs.Add(mstParamPair)
                                                    End If
                                                Next
                                            End If
                                            newMST.IndexOfLineInCSVFile = I
                                            allMSTCommands.Add(newMST)
                                            allNONFeatures.Add(newMST)
                                            alMSTCommands.Add(newMST)

                                        Case ENUM_COMPANIES.GMT_DCA_XL1

                                            newMST = New oCSV_MST() With {
                                                .CSVInputLine = SingleLine
                                            }
                                            Dim aMST_NameElements As String() = Nothing

                                            If (aInputLine.Length >= 2) Then
                                                If Not String.IsNullOrEmpty(aInputLine(1)) Then
                                                    newMST.MSTName = aInputLine(1)

                                                    '{S1604.TI 1}
                                                    Dim aMST_FullElements = aInputLine(1).Split("."c)
                                                    ' The name field is expected as "names.suffix" with
                                                    ' the names joined by "|". A name field with a
                                                    ' second "." gives three parts and yields no
                                                    ' parameter names.
                                                    If aMST_FullElements.Length = 2 Then
                                                        aMST_NameElements = aMST_FullElements(0).Split("|")
                                                    End If
                                                End If
                                            End If

                                            If aInputLine.Length >= 3 Then
                                                If Not String.IsNullOrEmpty(aInputLine(2)) Then
                                                    newMST.NumberOfParameters = CInt(aInputLine(2))
                                                End If
                                            End If

                                            ' Pairs are built only when the name count,
                                            ' NumberOfParameters and the field count all agree.
                                            ' Example: "MST,A|B.X,2,1.5,2.0" has 2 names, count 2
                                            ' and 5 = 2 + 3 fields, giving A=1.5 and B=2.0. Any
                                            ' mismatch leaves ParamPairs empty, but the MST is
                                            ' still stored below.
                                            If Not aMST_NameElements Is Nothing Then
                                                If aMST_NameElements.Length = newMST.NumberOfParameters Then
                                                    ' Values start at field 3 here, because this format
                                                    ' has no strategy-name field.
                                                    If aInputLine.Length = newMST.NumberOfParameters + 3 Then
                                                        Dim ParamIndex As Integer = 0
                                                        For Each MST_ParamName In aMST_NameElements
                                                            Dim mstParamPair = New oParamPair With {
                                                                .ParamName = MST_ParamName,
                                                                .ParamValue = aInputLine(3 + ParamIndex)
                                                                    }
                                                            newMST.ParamPairs.Add(mstParamPair)
                                                            ParamIndex += 1
                                                        Next

                                                    End If
                                                End If
                                            End If
                                            newMST.IndexOfLineInCSVFile = I
                                            allMSTCommands.Add(newMST)
                                            allNONFeatures.Add(newMST)
                                            alMSTCommands.Add(newMST)
                                        Case Else
                                            Me.MyNotSupportedCommands.Add(New oNotSupportedCommand(I, "MST", SingleLine))
                                    End Select

                                Case "RFT"
                                    ' Field 1 is the referenced feature. Every later field, empty
                                    ' ones included, is added as a parameter.
                                    Dim actRFT As New CSV_RFT With {
                                        .CSVInputLine = SingleLine
                                    }
                                    If (aInputLine.Length >= 2) Then
                                        If Not String.IsNullOrEmpty(aInputLine(1)) Then
                                            actRFT.ReferenceFeature = aInputLine(1)
                                        End If
                                    End If
                                    ' Only a field count of three or more adds parameters.
                                    If (aInputLine.Length >= 3) Then
                                        For Owe As Integer = 2 To aInputLine.Length - 1
                                            actRFT.Parameters.Add(aInputLine(Owe))
                                        Next
                                    End If
                                    ' RFT commands are stored in file order. The ALG pass at the
                                    ' end takes them from the front of allRFTCommands, so their
                                    ' order must match the ALG commands they belong to.
                                    allNONFeatures.Add(actRFT)
                                    allRFTCommands.Add(actRFT)

                                Case "ALG"
                                    Dim actALG As New CSV_ALG With {
                                        .CSVInputLine = SingleLine
                                    }
                                    If (aInputLine.Length >= 2) Then
                                        If Not String.IsNullOrEmpty(aInputLine(1)) Then
                                            ' "-" in the reference system name is replaced by "_",
                                            ' so "A-1" is stored as "A_1".
                                            actALG.ReferenceSystenName = (aInputLine(1)).Replace("-"c, "_"c)
                                        End If
                                    End If
                                    If (aInputLine.Length >= 3) Then
                                        If Not String.IsNullOrEmpty(aInputLine(2)) Then
                                            actALG.Type = aInputLine(2)
                                        End If
                                    End If
                                    If (aInputLine.Length >= 4) Then
                                        If Not String.IsNullOrEmpty(aInputLine(3)) Then
                                            ' This count is later turned into an Integer by CInt
                                            ' to decide how many RFT commands this ALG takes; a
                                            ' non-numeric field ends the read at that point.
                                            actALG.NumberOfReferenceFeatures = aInputLine(3)
                                        End If
                                    End If
                                    ' Field 4 is the iteration count for the first Firma group.
                                    ' Other values take every non-empty field from index 4 on as a
                                    ' parameter, so field 5 is then both a parameter and the
                                    ' terminating condition.
                                    If (aInputLine.Length >= 5) Then
                                        Select Case CSVSettings.Firma
                                            Case ENUM_COMPANIES.CATIA, ENUM_COMPANIES.Haas, ENUM_COMPANIES.GMT_DCA_XL3
                                                actALG.NumberOfIterations = aInputLine(4)
                                            Case Else
                                                For Owe As Integer = 4 To aInputLine.Length - 1
                                                    ' Example of a case of an ALG command without
                                                    ' Parameters (Ball Bar) in CSV-file
                                                    ' ALG,BBC1,43,11,20
                                                    If Not String.IsNullOrEmpty(aInputLine(Owe)) Then
                                                        actALG.Parameters.Add(aInputLine(Owe))
                                                    End If
                                                Next
                                        End Select

                                    End If
                                    ' Field 5 is read for every Firma value. The example
                                    ' "ALG,BBC1,43,11,20" has five fields, so it gets parameter
                                    ' "20" and no terminating condition.
                                    If (aInputLine.Length >= 6) Then
                                        actALG.TerminatingConditions = aInputLine(5)
                                    End If
                                    ' The ALG is stored even when fields are missing; its RFT list
                                    ' is filled only in the last pass.
                                    allNONFeatures.Add(actALG)
                                    allALGCommands.Add(actALG)
                                Case "BPT-C", "SLT-C", "CIR-C", "SPH-C", "CYL-C", "CON-C", "PLN-C", "HEX-C", "ELL-C", "UDF-C", "ANG-C", "PT-C", "LN-C", "DIST", "DIST-C", 'Gauge dimension
                                                                                                                                     "BPT", "SLT", "CIR", "SPH", "CYL", "CON", "PLN", "HEX", "ELL", "UDF", "ANG", "LTT", "SEC", "PT", "LN", 'Auto dimension
                                                                                                                                     "ADIS-C",
                                                                                                                                     "TELRILIN_REF",
                                                                                                                                     "TELRILIN_PROFILE"
                                    Dim NewFeature As ClsCSVFeature
                                    Select Case CSVSettings.Firma
                                        ' For this Firma group, PLN lines are plane features. They
                                        ' go into this collection and AllPlaneFeatures but not
                                        ' into locAllCSVFeatures, so no TOL, MST or TXT linking is
                                        ' done for them.
                                        Case ENUM_COMPANIES.CATIA, ENUM_COMPANIES.Haas, ENUM_COMPANIES.GMT_DCA_XL3
                                            If aInputLine(0).Trim = "PLN" Then
                                                NewFeature = New ClsCSVFeature(Me, FI) With {
                                                    .ParentCSV_SET = CurrentSet,
                                                    .CSVInputLine = SingleLine,
                                                    .LineNumberInCSVFile = I + 1
                                                }
                                                ' A fresh DoWorkEventArgs is passed here, so a
                                                ' cancel flag set inside the line reader does not
                                                ' reach the caller's e. A Nothing result ends the
                                                ' whole read with False.
                                                Dim readFeature = Einlesen_CSVZeile(NewFeature, CSVSettings, ENUM_OPERATION.Read, New System.ComponentModel.DoWorkEventArgs(NewFeature))
                                                If readFeature Is Nothing Then
                                                    b_ReturnValue = False
                                                    Exit Function
                                                End If
                                                FindPCDTypeAndAssignAssociatedImage(NewFeature)
                                                ' Evtl Workaround for srt scenario: A data-matrix (planning & check) is read twice (plan ID=7)
                                                Dim bIgnoreDubbletPlaneFeature = False
                                                ' Dictionary.Add throws on a duplicate
                                                ' CSVFeatureName; the Catch turns that into skipping
                                                ' the second plane, so only the first plane with a
                                                ' name is kept.
                                                Try
                                                    PlaneFeatureDictionary.Add(NewFeature.CSVFeatureName, NewFeature)
                                                Catch ex As Exception
                                                    bIgnoreDubbletPlaneFeature = True
                                                End Try
                                                If bIgnoreDubbletPlaneFeature Then Continue For
                                                ' Die Plane-Feature werden zu Beginn der Xml in der Section
                                                ' <PlaningSection> gespeichert
                                                Add(NewFeature)
                                                ' Continue For stops a plane from also going through
                                                ' the general feature handling below.
                                                AllPlaneFeatures.Add(NewFeature)
                                                Continue For
                                            End If
                                    End Select
                                    ' Every other feature keyword comes here; XMLPostFix is copied
                                    ' from the settings onto each feature.
                                    NewFeature = New ClsCSVFeature(Me, FI) With {
                                        .ParentCSV_SET = CurrentSet,
                                        .XMLPostFix = CSVSettings.XMLPostFix,
                                        .CSVInputLine = SingleLine,
                                        .LineNumberInCSVFile = I + 1
                                    }
                                    Dim EinlesenZeile As New ClsEinlesenZeile(i_AsyncWorker, e)
                                    Dim locCSVFeature As ClsCSVFeature
                                    ' The file type examined at the start decides the reader:
                                    ' REVO-style and DCA3_Umlaufend files go through
                                    ' ClsEinlesenZeile.DCA3_Plus, which gets the worker and e for
                                    ' cancellation, and all other types go through
                                    ' Einlesen_CSVZeile.
                                    If ((NewFeature.Parent.CSVFileType.InspectionFileType = ENUM_CSVFILE_TYPE.REVO_Style_File) OrElse
                                        (NewFeature.Parent.CSVFileType.InspectionFileType = ENUM_CSVFILE_TYPE.DCA3_Umlaufend_File)) Then
                                        locCSVFeature = EinlesenZeile.DCA3_Plus(NewFeature, CSVSettings, Operation, e)
                                        If i_AsyncWorker.CancellationPending Then
                                            b_ReturnValue = False
                                            Exit Function
                                        End If
                                    Else
                                        ' Hier werden die übrigen normalen Prüfdateien eingelesen
                                        locCSVFeature = Einlesen_CSVZeile(NewFeature, CSVSettings, ENUM_OPERATION.Read, e)
                                    End If
                                    ' A line that cannot be read ends the whole read with False.
                                    ' Features and commands stored before it stay in the lists,
                                    ' and no linking pass runs.
                                    If locCSVFeature Is Nothing Then
                                        b_ReturnValue = False
                                        Exit Function
                                    End If

                                    ' The PCD type and image are set here from the line; the MST
                                    ' pass below can overwrite them for known strategy names.
                                    FindPCDTypeAndAssignAssociatedImage(locCSVFeature)
                                    locAllCSVFeatures.Add(locCSVFeature)
                                    ' 20190619
                                    alFeatureCSVFeatures.Add(locCSVFeature)
                                    locCSVFeature.LineNumberInCSVFile = I + 1
                                    ' LineNumberInCSVFile is set again on the returned object,
                                    ' which may differ from the one built above.
                                    locCSVFeature.RowIndexInGrid = locAllCSVFeatures.Count
                                    ' When an OPR with the feature's name has already been read,
                                    ' the feature is attached to it and not added to
                                    ' AllCSVFeaturesAndOperations, because the OPR is already
                                    ' there. A name therefore appears once in that list.
                                    Dim FoundOperation_x As ICSVFeature = FindOPRByName(locCSVFeature.CSVFeatureName, allOPRCommands)
                                    If (FoundOperation_x Is Nothing) Then
                                        AllCSVFeaturesAndOperations.Add(locCSVFeature)
                                    Else
                                        Dim FoundOperation As CSV_OPR = TryCast(FoundOperation_x, CSV_OPR)
                                        If (Not FoundOperation Is Nothing) Then
                                            locCSVFeature.OPR = FoundOperation
                                        End If
                                    End If

                                    ' If the current PCD feature is part of a SET-command and not already allocated,
                                    ' then add this particular CSV_FEATURE to the CSV_SET.Features-list
                                    '
                                    ' Important: If any non-PCD commands (ALG, OPR, MST, TXT, TG, TOL, ...) come
                                    '   between the features AND these features belong to this SET command,
                                    '   then these non-PCD commands are at the end of the file(!):
                                    '   the FEATURE-SET is separated into two SUB-SETs: The first PART contains
                                    '   the PCD-features which appear in the file - the second one, the non-PCD
                                    '   part is after the non-PCD commands are written.
                                    '   The algorithm is:
                                    '   When the first set is written the complete Feature-SET is written
                                    '   which contains all the PCD-feature descriptions
                                    If (bInSetCommandFound) Then
                                        ' mark that the feature belongs to a SET command
                                        locCSVFeature.IsSetMember = True
                                        ' Now add only the SET-command data to the current (Feature) of the
                                        ' CSV_FEATURE list (locAllCSVFeaturesList) and check if we have reached the
                                        ' number of features which belong to this SET-command.
                                        ' If yes, then read next line as these lines doesn´t belong to the current SET-command
                                        Dim ActualSet As CSV_SET = allSETCommands(allSETCommands.Count - 1)
                                        ' then add this particular CSV_FEATURE to the CSV_SET.Features-list
                                        locCSVFeature.ParentCSV_SET = ActualSet
                                        ' Only features count toward the set; commands between
                                        ' members neither count nor end it.
                                        ActualSet.Features.Add(locCSVFeature)
                                        ActualSet.CurrentFeatureNumber += 1
                                        ' Example: "SET,S1,3" followed by F1, F2 and F3 builds
                                        ' AllFeaturesInOneLine as "F1", then "F1,F2", then
                                        ' "F1,F2,F3".
                                        If ActualSet.CurrentFeatureNumber = 1 Then
                                            ActualSet.AllFeaturesInOneLine &= locCSVFeature.CSVFeatureName
                                        Else
                                            ActualSet.AllFeaturesInOneLine &= "," & locCSVFeature.CSVFeatureName
                                        End If
                                        ' On the last member, the set is handed over at once, and
                                        ' the flag below stops the next SET from handing it over
                                        ' again.
                                        If ActualSet.CurrentFeatureNumber = ActualSet.NumberOfFeatures Then
                                            ' Now we have reached the Number of Features belonging
                                            ' to this SET-Command, so we can stop incrementing
                                            ' the CurrentFeatureNumber and may start
                                            ' adding new Set-Commands if the are in the CSV-file
                                            Add_LastFeatureSetToAllNonFeatures(ActualSet)
                                            bInSetCommandFound = False
                                            ' now add the STATISTIK-Command (if part of file)  later to the non-measured
                                            ' features.
                                            bSet_IsCurrentlyProcessed = True
                                        End If
                                    End If

                                Case "VER"
                                    Select Case CSVSettings.Firma
                                        Case ENUM_COMPANIES.CATIA, ENUM_COMPANIES.Haas, ENUM_COMPANIES.GMT_DCA_XL3
                                            ' VER is read only for the first Firma group; other
                                            ' values ignore VER lines without recording them.
                                            VER_CSVLine = SingleLine
                                            ' Parameters:
                                            ' ------------
                                            ' VERSION-VOID
                                            ' VERSION-WZGDATA
                                            ' VERSION-LAN-SOFTWARE
                                            ' VERSION-DOCMA-INSPECTION
                                            ' VERSION-DOCMA-DOCUMENT
                                            If (aInputLine.Length >= 2) Then
                                                If Not String.IsNullOrEmpty(aInputLine(1)) Then
                                                    VersionOfInterface = aInputLine(1)
                                                End If
                                            End If
                                            If (aInputLine.Length >= 3) Then
                                                If Not String.IsNullOrEmpty(aInputLine(2)) Then
                                                    VersionOfVALVIVIAExtensions = aInputLine(2)
                                                End If
                                            End If
                                            If (aInputLine.Length >= 4) Then
                                                If Not String.IsNullOrEmpty(aInputLine(3)) Then
                                                    GeneratingSystem = aInputLine(3)
                                                End If
                                            End If
                                            If (aInputLine.Length >= 5) Then
                                                If Not String.IsNullOrEmpty(aInputLine(4)) Then
                                                    VersionOfGeneratingSystem = aInputLine(4)
                                                    ' The version is split only for this generating
                                                    ' system; others keep VersionOfGeneratingSystem as
                                                    ' text only.
                                                    If GeneratingSystem = "MTA" Then
                                                        ' Example: "3.2.1" gives MTAMayorBuild 3 and
                                                        ' MTAMinorBuild 2, and the rest is ignored. A part
                                                        ' that is not a number throws in CDbl and ends the
                                                        ' read.
                                                        Dim aMTA_Version As String() = VersionOfGeneratingSystem.Split(".")
                                                        If aMTA_Version.Length >= 1 Then
                                                            MTAMayorBuild = CInt(CDbl(aMTA_Version(0)))
                                                        End If
                                                        If aMTA_Version.Length >= 2 Then
                                                            MTAMinorBuild = CInt(CDbl(aMTA_Version(1)))
                                                        End If
                                                    End If
                                                End If
                                            End If
                                    End Select

                                Case "RSY"
                                    ' Evtl direkt nach QSS ALG-Command folgen in Statistik RSY-Commands
                                    bProcessing_RPT_Commands = True
                                    ' RPT lines that follow are attached to the latest RSY stored;
                                    ' an RSY that Einlesen_RSY rejects is not stored, so they
                                    ' attach to an earlier one.
                                    Dim NewCSV_RSY_Command As New CSV_RSY With {
                                        .CSVInputLine = SingleLine
                                    }
                                    ' Only RSY lines that Einlesen_RSY accepts are stored.
                                    Dim ResultOfRSY_Command As Boolean = Einlesen_RSY(NewCSV_RSY_Command)
                                    If ResultOfRSY_Command Then
                                        allNONFeatures.Add(NewCSV_RSY_Command)
                                        allRSYCommands.Add(NewCSV_RSY_Command)
                                    End If

                                Case "RPT"
                                    ' auf den letzten RSY-Command mit RPT-Commands folgen.
                                    ' Anzahl entspricht dem Parameter der letzten QSS-ALG
                                    Dim NewRPT_Command As New CSV_RPT With {
                                        .CSVInputLine = SingleLine
                                    }
                                    ' The latest RSY is taken from the class-level list. An RPT
                                    ' before any RSY makes this index −1, which throws and ends
                                    ' the read through the outer Catch.
                                    Dim latestRSY_Command = allRSYCommands(allRSYCommands.Count - 1)
                                    Dim ResultOfRPT_Command As Boolean = Einlesen_RPTFeature(NewRPT_Command)
                                    If ResultOfRPT_Command Then
                                        allNONFeatures.Add(NewRPT_Command)
                                        allRPTCommands.Add(NewRPT_Command)
                                        latestRSY_Command.ReferenceFeatures.Add(NewRPT_Command)
                                        ' Once the RSY holds as many references as its
                                        ' NumberOfFeatures, RPT mode ends. Further RPT lines are
                                        ' still attached to the same RSY.
                                        If latestRSY_Command.ReferenceFeatures.Count = latestRSY_Command.NumberOfFeatures Then
                                            ' In some cases the number of references found are fewer then
                                            ' the parameter "Number of referencefeatures" of the ALG-command,
                                            ' but that cannot be handled until the RSY-parameter "Number of current reference
                                            ' features" is evaluated at a later point.
                                            bProcessing_RPT_Commands = False
                                        End If
                                    End If
                                Case Else
                                    ' Learning-Schritt (Teilweise G.O.ST.), den wir erst später dazulernen
                                    ' Evtl Zeichenketten
                                    If Not aInputLine(0).Trim = "" Then
                                        ' A line with an empty first field, such as a blank line
                                        ' or one that starts with a comma, is dropped silently;
                                        ' any other unknown keyword is recorded with its 0-based
                                        ' index.
                                        Me.MyNotSupportedCommands.Add(New oNotSupportedCommand(I, aInputLine(0).Trim(), SingleLine))
                                    End If
                            End Select
                        End If
                    Next

                    ' Parent is set on each item held by this collection, plane features included;
                    ' features added only to locAllCSVFeatures are reached only when it is this
                    ' same collection.
                    For Each act As ClsCSVFeature In Me
                        act.Parent = Me
                    Next

                    Dim index As Integer = 0
                    ' The progress bar is reused with a new maximum for each linking pass.
                    StatusBarInfo.PGBMaximum = alTGCommands.Count
                    StatusBarInfo.Message = "Processing TOL items"
                    For Each ActTG In alTGCommands
                        ' IndexOf finds the first equal entry, so the reported position is a
                        ' linear search on every step.
                        index = alTGCommands.IndexOf(ActTG)
                        'TOL items
                        If Not i_AsyncWorker Is Nothing AndAlso i_AsyncWorker.IsBusy Then
                            i_AsyncWorker.ReportProgress(index + 1, StatusBarInfo)
                        End If
                        ' TolItems is built in the order of the TG's item names, which keeps the
                        ' item order asked for in the XML.
                        For Each strTOL As String In ActTG.Items
                            Dim TOL As CSV_TOL = FindTOLByName(strTOL, alTOLCommands)
                            If Not TOL Is Nothing Then
                                ' The name check keeps a TOL only when its Name equals the item
                                ' text exactly, whatever FindTOLByName matched.
                                If strTOL = TOL.Name Then
                                    ActTG.TolItems.Add(TOL)
                                End If
                            End If
                        Next
                    Next

                    ' Wichtig 20150105: die Reihenfolge der Items ist wichtig in der XML.
                    ' bearbeitungsstand: 20150105, ein Set MTA 12556/0010 KM01 angefangen zu prüfen
                    ' Sowie auch die Programmierfehler: der eigentliche Programmierfehler liegt daran,
                    ' dass zwar die richtigen Items getested wird, aber NICHT in der richtigen Reihenfolge
                    ' 
                    ' Hier nun die TG (Toleranzgruppen) lesen
                    index = 0
                    StatusBarInfo.PGBMaximum = alFeatureCSVFeatures.Count
                    StatusBarInfo.Message = "Assigning TG and TOL items"
                    For Each FeatureCSVFeature In alFeatureCSVFeatures
                        index = alFeatureCSVFeatures.IndexOf(FeatureCSVFeature)
                        If Not i_AsyncWorker Is Nothing AndAlso i_AsyncWorker.IsBusy Then
                            i_AsyncWorker.ReportProgress(index + 1, StatusBarInfo)
                        End If
                        ' IsValid is never changed, so the TG lookup below runs for every feature,
                        ' even when a TOL was found.
                        Dim IsValid As Integer = 0
                        Dim TOL As New CSV_TOL
                        ' TOLName is looked up among the TOL commands and then among the TG
                        ' commands. A feature can end up with both, and InitializeERuleDimensions
                        ' then runs once for each.
                        TOL = FindTOLByName(FeatureCSVFeature.TOLName, alTOLCommands)
                        If Not TOL Is Nothing Then
                            FeatureCSVFeature.TOL = TOL
                            FeatureCSVFeature.InitializeERuleDimensions()
                        End If
                        If IsValid = 0 Then
                            Dim TG As CSV_TG = FindTGByName(FeatureCSVFeature.TOLName, alTGCommands)
                            If Not TG Is Nothing Then
                                FeatureCSVFeature.TG = TG
                                FeatureCSVFeature.InitializeERuleDimensions()
                            End If
                        End If
                        ' For GMT_DCA_XL1, dimensions are initialised even when neither a TOL nor
                        ' a TG matched the name.
                        If (FeatureCSVFeature.TOL Is Nothing) AndAlso (FeatureCSVFeature.TG Is Nothing) Then
                            Select Case CSVSettings.Firma
                                Case ENUM_COMPANIES.GMT_DCA_XL1
                                    FeatureCSVFeature.InitializeERuleDimensions()
                            End Select
                        End If
                        index += 1
                    Next

                    ' Nun wird dem Feature der gefundene MST (Messstrategie) zugewiesen
                    index = 0
                    StatusBarInfo.PGBMaximum = alFeatureCSVFeatures.Count
                    StatusBarInfo.Message = "Assigning MST items"
                    For Each FeatureCSVFeature In alFeatureCSVFeatures
                        index = alFeatureCSVFeatures.IndexOf(FeatureCSVFeature)
                        If Not i_AsyncWorker Is Nothing AndAlso i_AsyncWorker.IsBusy Then
                            i_AsyncWorker.ReportProgress(index + 1, StatusBarInfo)
                        End If
                        ' Only MST commands of this file are searched; a feature whose MSTName has
                        ' no match keeps no MST and skips the rest of this step.
                        Dim MST As oCSV_MST = FindMSTByName(FeatureCSVFeature.MSTName, alMSTCommands)
                        If (Not MST Is Nothing) Then
                            FeatureCSVFeature.MST = MST
                            ' Messabstand
                            Dim str_ParamValue As String = MST.FindParamValueByRolename("TELRILIN_OFFSET_PROBING_PT")
                            If Not String.IsNullOrEmpty(str_ParamValue) Then
                                FeatureCSVFeature.MeasureDepth = ToDouble(str_ParamValue)
                            End If

                            str_ParamValue = MST.FindParamValueByRolename("TELRILIN_DIST_PLANE_PT")
                            If Not String.IsNullOrEmpty(str_ParamValue) Then
                                FeatureCSVFeature.MeasureSpacer = ToDouble(str_ParamValue)
                            End If
                            Select Case CSVSettings.Firma
                                Case ENUM_COMPANIES.CATIA, ENUM_COMPANIES.Haas, ENUM_COMPANIES.GMT_DCA_XL3
                                    ' For this Firma group, the MST keeps a link back to its
                                    ' feature. When several features share one MST, the last
                                    ' feature in file order wins.
                                    MST.CSVFeature = FeatureCSVFeature
                            End Select

                            ' A TELRILIN_STANDARDPART parameter creates a Normteil from its value;
                            ' without one the feature's Normteil is left as it is.
                            Dim NormteilParameter As oParamPair = MST.FindParamPairByRolename("TELRILIN_STANDARDPART")
                            If Not NormteilParameter Is Nothing Then
                                FeatureCSVFeature.Normteil = New Normteil(NormteilParameter.ParamValue)
                            End If

                            ' Now assign the right Feature-image by its name
                            Dim FeatureClassName As String = FeatureCSVFeature.GetOriginalMessStrategyName
                            ' Known strategy names override the type and image set by
                            ' FindPCDTypeAndAssignAssociatedImage; any other name keeps them.
                            Select Case FeatureClassName
                                Case Is = "TELRILIN_ZZ"
                                    FeatureCSVFeature.PCDFeatureFeatureType = PCDLRN.OBTYPE.OB_APT_POINT ' -> 9235
                                    FeatureCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.const_point
                                Case Is = "TELRILIN_VE"
                                    FeatureCSVFeature.PCDFeatureFeatureType = PCDLRN.OBTYPE.OB_PT ' -> 517
                                    FeatureCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.const_point
                                Case Is = "TELRILIN_VH"
                                    FeatureCSVFeature.PCDFeatureFeatureType = PCDLRN.OBTYPE.OB_SPHERE ' -> 512
                                    FeatureCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.const_point
                                Case Is = "TELRILIN_VI"
                                    FeatureCSVFeature.PCDFeatureFeatureType = PCDLRN.OBTYPE.OB_CYLINDER ' -> 516
                                    FeatureCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.const_point
                                Case Is = "TELRILIN_VK"
                                    FeatureCSVFeature.PCDFeatureFeatureType = PCDLRN.OBTYPE.OB_CYLINDER ' -> 516
                                    FeatureCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.const_point

                                Case Is = "TELRILIN_LA", "TELRILIN_LF"
                                    FeatureCSVFeature.PCDFeatureFeatureType = PCDLRN.OBTYPE.OB_CONE ' -> 655
                                    FeatureCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_cone_feature
                                Case Is = "TELRILIN_LC"
                                    FeatureCSVFeature.PCDFeatureFeatureType = PCDLRN.OBTYPE.AUTO_SPHERE ' -> 657
                                    FeatureCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_sphere_feature
                                Case Is = "TELRILIN_LB", "TELRILIN_LD", "TELRILIN_LG"
                                    FeatureCSVFeature.PCDFeatureFeatureType = PCDLRN.OBTYPE.AUTO_CYLINDER ' -> 656
                                    FeatureCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_cylinder_feature
                                Case Is = "TELRILIN_LE", "TELRILIN_CK", "TELRILIN_HK" 'TELRILIN_HK, 20170222
                                    FeatureCSVFeature.PCDFeatureFeatureType = PCDLRN.OBTYPE.OB_BC_FEATURE ' 648 OB_BC_FEATURE
                                    FeatureCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_circle_feature
                                Case Is = "TELRILIN_DK", "TELRILIN_IK"
                                    FeatureCSVFeature.PCDFeatureFeatureType = PCDLRN.OBTYPE.OB_ROUND_SLOT ' 650 OB_ROUND_SLOT
                                    FeatureCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_roundslot_feature
                                Case Is = "TELRILIN_EK" ' Alle anderen Bohrungen
                                    FeatureCSVFeature.PCDFeatureFeatureType = PCDLRN.OBTYPE.OB_SQUARESLOT ' 651 OB_SQUARE_SLOT
                                    FeatureCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_squareslot_feature
                            End Select
                        End If
                        index += 1
                    Next

                    index = 0
                    StatusBarInfo.PGBMaximum = alFeatureCSVFeatures.Count
                    StatusBarInfo.Message = "Assigning TXT items"
                    For Each FeatureCSVFeature In alFeatureCSVFeatures
                        index = alFeatureCSVFeatures.IndexOf(FeatureCSVFeature)
                        If Not i_AsyncWorker Is Nothing AndAlso i_AsyncWorker.IsBusy Then
                            i_AsyncWorker.ReportProgress(index + 1, StatusBarInfo)
                        End If
                        ' Only TXT commands of this file are searched, by the feature's TXTName.
                        Dim sr_ActualTXTText As CSV_TXT = FindTXTByName(FeatureCSVFeature.TXTName, alTXTCommands)
                        If sr_ActualTXTText Is Nothing Then
                            If CSVSettings.Firma = ENUM_COMPANIES.GMT_DCA_XL3 Then
                                Dim DateIsFound As Boolean = False
                                If FeatureCSVFeature.TG Is Nothing Then Continue For
                                For Each aTOL In FeatureCSVFeature.TG.TolItems
                                    ' The flag is compared as the exact text "1"; other values,
                                    ' such as "01", do not count.
                                    If String.Equals(aTOL.OutputFlag, "1") Then
                                        DateIsFound = True
                                        Exit For
                                    End If
                                Next
                                If DateIsFound Then
                                    sr_ActualTXTText = New CSV_TXT
                                    sr_ActualTXTText.Items.Add("MP " & FeatureCSVFeature.CSVFeatureName)
                                Else
                                    Continue For
                                End If
                            Else
                                Continue For
                            End If
                        End If
                        Dim sr_RevertedTXTText As CSV_TXT
                        ' The prefix check below runs only when the TXT has items and only for
                        ' GMT_DCA_XL3.
                        If sr_ActualTXTText.Items.Count > 0 Then
                            ' Vermutung, warum die Einleitung fehlt.
                            ' 20220412, BZ 21584
                            If CSVSettings.Firma = ENUM_COMPANIES.GMT_DCA_XL3 Then
                                ' Example: for feature "F1" the text searched for is "MP F1".
                                Dim DateTime1 As String = "MP " & FeatureCSVFeature.CSVFeatureName
                                ' Regex.Escape makes the pattern match the text literally, so dots
                                ' or brackets in a feature name have no special meaning. A match
                                ' anywhere inside an item counts.
                                Dim RegEx1 As New Regex(Regex.Escape(DateTime1))
                                Dim DateTimeIsFound As Boolean = False
                                For Each aAlTXT In sr_ActualTXTText.Items
                                    If RegEx1.Matches(aAlTXT).Count > 0 Then
                                        DateTimeIsFound = True
                                        Exit For
                                    End If
                                Next

                                If DateTimeIsFound = False Then
                                    ' The found TXT object itself is changed. Another feature that
                                    ' uses the same TXT later sees the prefixed first item, and if
                                    ' its own name is missing, a second prefix is added in front.
                                    sr_ActualTXTText.Items(0) = "MP " & FeatureCSVFeature.CSVFeatureName & " " & sr_ActualTXTText.Items(0)
                                End If

                            End If
                        End If

                        ' Revert the result
                        sr_RevertedTXTText = New CSV_TXT With {
                            .CSVInputLine = sr_ActualTXTText.CSVInputLine,
                            .IndexOfLineInCSVFile = sr_ActualTXTText.IndexOfLineInCSVFile,
                            .Name = sr_ActualTXTText.Name,
                            .NumberOfItems = sr_ActualTXTText.NumberOfItems,
                            .AllItems = sr_ActualTXTText.AllItems
                        }
                        Try
                            Dim UpperLimit As Integer = 0
                            ' UpperLimit is the index of the first item copied: 5 items give 2
                            ' (indices 4, 3, 2), and 3 or fewer give 0, so every item is copied.
                            If sr_ActualTXTText.Items.Count > 3 Then
                                UpperLimit = sr_ActualTXTText.Items.Count - 3
                            End If
                            ' Copies the last three items (the measuring strategy) in reverse
                            ' order: items a,b,c,d,e yield e,d,c, and items a,b yield b,a. With no
                            ' items nothing is added.
                            For Iii As Integer = sr_ActualTXTText.Items.Count - 1 To UpperLimit Step -1
                                sr_RevertedTXTText.Items.Add(sr_ActualTXTText.Items(Iii))
                            Next

                            ' The feature gets the reversed copy and not the original, which stays
                            ' in alTXTCommands unchanged except for any prefix added above.
                            If Not sr_ActualTXTText Is Nothing Then
                                sr_RevertedTXTText.NumberOfItems = 3
                                FeatureCSVFeature.TXT = sr_RevertedTXTText
                            End If
                        Catch ex As Exception
                            ' A failure here is shown and the loop goes on with the next feature,
                            ' so only this feature's TXT is lost.
                            MessageBox.Show(ex.Message, "Einlesen_CSVDatei() - RevertedTXT", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                        End Try
                        index += 1
                    Next

                    ' Each ALG takes the next NumberOfReferenceFeatures RFT commands from the
                    ' front of the list, which are then removed. Example: ALG A needs 2 and ALG B
                    ' needs 3 with r1 to r5 stored, so A gets r1 and r2, and B gets r3 to r5.
                    For Each actALG As CSV_ALG In allALGCommands
                        Dim NumberOfReferenceFeatures As String = actALG.NumberOfReferenceFeatures
                        ' ToList copies the range into the ALG's own list before the same range is
                        ' removed from allRFTCommands. Fewer RFTs than needed makes GetRange
                        ' throw, and the read ends in the outer Catch.
                        actALG.RFTFeatureCommandList = allRFTCommands.GetRange(0, CInt(NumberOfReferenceFeatures)).ToList()
                        ' Removing the taken entries is what moves the next ALG on to the
                        ' following RFT commands; leftovers stay in allRFTCommands for later
                        ' calls.
                        allRFTCommands.RemoveRange(0, CInt(NumberOfReferenceFeatures))
                    Next
                    ' This is the only point where the generic path returns True.
                    b_ReturnValue = True
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & vbNewLine & "Zeile " & (I + 1), strMethodeName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        ' False after any exception, refused file type, cancellation or unreadable feature line.
        Return b_ReturnValue

    End Function
#End Region

End Class

End Namespace
