' Turns a right-side measurement CSV file into a line list that also carries mirrored left-side
' features. CreateFile_WithAlsoTheLeftCSVFeatures reads the whole file into memory and then walks
' it line by line. Header lines and $$ lines are copied, and each command word is dispatched.
' Feature and pitch lines are parsed with Einlesen_CSVZeile or Einlesen_OPRZeile, and for names
' starting with R a left copy is built by Get_MirroredCSVLine and
' Get_MirroredCSVFeatureNameForLanromex. The output list and MyNotSupportedCommands are filled as
' side effects, and the enum result tells the caller whether the list is usable.
' Sub_SaveSetAndCreateNewSetIfNotYetPresent and FindSetByID group features into CSV_SET objects by
' the ID of each feature's parent set.
Imports Common.BasisKlassen
Imports DMS_Service_Library
Imports DMS_Service_Library.HelperClasses
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Xml.Serialization
Imports Common.PCDWrapper.ProgrammiereUtil
Imports Common.PCDWrapper
Imports System.Globalization
Imports Common.ProcessThePPCommands.ProcessThePPCommands
Imports System.ComponentModel.Design
Imports System.Collections.ObjectModel
Imports System.Security.Cryptography
Imports System.Windows
Imports Common.Helper
Imports Common.ProcessIPDFile.ProcessIPDFile
Imports Common.Localization.CSVConverterView.ViewModel
Imports Common.PCDWrapper.PCDCommunication
Imports Common.SerializableCommentClasses.Comments
Imports Common.CommonEnumerations
Imports System.Runtime.Serialization.Formatters.Soap



Namespace ProcessINSFile

    Partial Public Class ClsCSVFeatures : Inherits ObservableCollection(Of ClsCSVFeature)

#Region "Private Fields"

#End Region

#Region "Public Properties and Fields"

#End Region

#Region "Constructor"

#End Region

#Region "Public Methods"

#Region "Public GET-Methods"

#End Region

#Region "Public CREATE-Methods"

        ''' <summary>
        ''' Copies the file into List_WithAlsoTheMirroredFeatures. Each right-side feature is
        ''' followed by its mirrored left-side line, and unsupported commands are collected in
        ''' MyNotSupportedCommands. A feature starting with L, or one that cannot be parsed, returns
        ''' LEFT_FEATURES_FOUND at once, and so does any exception. CSVFileHeader and
        ''' MyNotSupportedCommands must be assigned before the call.
        ''' </summary>
        Public Function CreateFile_WithAlsoTheLeftCSVFeatures(sLanromexTxtDatei As String, ByRef locAllCSVFeatures As ClsCSVFeatures,
                                                              CurrentCSVSettings As oCSVSettings,
                                                              ByRef List_WithAlsoTheMirroredFeatures As List(Of String),
                                                              Localize As Localize,
                                                              AsyncWorker As BackgroundWorker) As ENUM_IMPORT_ERRORS

            ' The catch block sets LEFT_FEATURES_FOUND, so the partial list of an aborted run is
            ' not taken for a complete one.
            CreateFile_WithAlsoTheLeftCSVFeatures = ENUM_IMPORT_ERRORS.NO_ERRORS_FOUND

            ' Used as the caption of the message box shown by the catch block.
            Dim Sub_Name As String = String.Format("{0} - {1}", ConstClassName, "CreateFile_WithAlsoTheLeftCSVFeatures")
            ' Declared outside the Try so the catch block can report where processing stopped; the
            ' PIT branch also advances it by hand to skip the confirm line.
            Dim loopCounter As Integer
            Try

                Dim FileInfo As System.IO.FileInfo = New FileInfo(sLanromexTxtDatei)
                ' Only the file name without its folder is stored in the header and shown in the
                ' progress texts.
                Me.CSVFileHeader.FileName = FileInfo.Name

                ' The same settings object is handed to this collection and to the target
                ' collection; the parsers below read it through CSVSettings.
                Me.CSVSettings = CurrentCSVSettings

                locAllCSVFeatures.CSVSettings = CurrentCSVSettings

                ' One status object is reused for every progress report, so a listener receives
                ' the same instance each time with updated text.
                Dim locStatusBarInfo As New ClsStatusBarInfo With {.Message = $"{Localize.Activity.Activity_Read} {FileInfo.Name}"}
                Dim ProgressBar As New System.Windows.Forms.ProgressBar

                Dim Loc_Ord As CSV_OPR
                Dim Loc_CSVFeature As ClsCSVFeature

                Dim ArrayList_OPS As New List(Of CSV_OPR)
                Dim ArrayList_MST As New List(Of oCSV_MST)
                Dim ArrayList_TG As New List(Of CSV_TG)
                Dim ArrayList_TOL As New List(Of CSV_TOL)
                Dim ArrayList_CSVTXT As New List(Of CSV_TXT)

                Dim ArrayLIstAllLines As New List(Of ClsCSVFeature)
                'auslesen der CSV-Datei und in das strAllLines-Objekt schreiben...
                Dim strAllLines As New List(Of String)
                Dim CSVLine As String

                'File Stream Instance
                Dim FileStream As New System.IO.FileStream(sLanromexTxtDatei,
                                                           System.IO.FileMode.Open,
                                                           System.IO.FileAccess.Read)

                'Read Stream Instance
                Dim ReadStream As System.IO.StreamReader = New System.IO.StreamReader(FileStream, System.Text.Encoding.Default)

                'Get Encoding
                Dim StreamEncoding As System.Text.Encoding = ReadStream.CurrentEncoding

                Dim LastMirroredPointNumber As Integer = 0

                ' The whole file is buffered before processing, so the PIT case can look one line
                ' ahead and the progress maximum is known in advance.
                While (ReadStream.Peek() <> -1)
                    CSVLine = ReadStream.ReadLine()
                    LastMirroredPointNumber = LastMirroredPointNumber + 1
                    strAllLines.Add(CSVLine)
                End While

                ' Both streams are closed before the loop; from here on only strAllLines is used.
                ReadStream.Close()
                FileStream.Close()

                ' The first ten lines, indices 0 to 9, are copied unchanged without parsing,
                ' whatever their content.
                Dim PointsInMirroredSection As Integer = 10

                Dim PflagReached As Boolean = False
                Dim progressbarStatus As Integer
                Dim ProgreesBarDisplayIterationSteps As Integer = 1
                ProgressBar.Maximum = strAllLines.Count
                ProgressBar.Name = "Reading " + FileInfo.Name
                locStatusBarInfo.PGBMaximum = strAllLines.Count
                ' Above 200 lines, progress is reported about a hundred times: for 1000 lines the
                ' step is 10, and for 450 lines CInt(4.5) rounds to even and gives 4. At 200 lines
                ' or fewer, every line is reported.
                If strAllLines.Count > 200 Then
                    ProgreesBarDisplayIterationSteps = CInt(strAllLines.Count / 100)
                End If

                For loopCounter = 0 To strAllLines.Count - 1

                    CSVLine = strAllLines.Item(loopCounter)

                    ' Progress is reported only when a worker is passed and running; with Nothing
                    ' the loop runs without reports.
                    If AsyncWorker IsNot Nothing AndAlso AsyncWorker.IsBusy = True Then
                        progressbarStatus = loopCounter Mod ProgreesBarDisplayIterationSteps

                        If loopCounter Mod ProgreesBarDisplayIterationSteps = 0 Then
                            progressbarStatus = CInt((loopCounter + 1) / strAllLines.Count * 100)
                            locStatusBarInfo.ProgressbarOne.Text = $"{loopCounter + 1} {Localize.Activity.Activity_Of} {strAllLines.Count}"
                            AsyncWorker.ReportProgress(loopCounter + 1, locStatusBarInfo)
                        End If

                    End If

                    ' Only the first line decides the format. If it splits into exactly 7 or 4
                    ' comma fields, the loop ends before anything is added, and the method returns
                    ' NO_ERRORS_FOUND with the output list unchanged.
                    If loopCounter = 0 Then
                        Dim strArrFirstLine() As String = CSVLine.Split(","c)
                        'Ist es eine Legacy-Datei oder eine PDM-Datei?
                        If strArrFirstLine.Length = 7 Or strArrFirstLine.Length = 4 Then
                            PflagReached = True
                        End If
                    End If

                    If PflagReached = True Then
                        Exit For
                    Else
                        ' Lines before index 10 skip the command dispatch, so a file of up to ten
                        ' lines is copied whole.
                        If loopCounter < PointsInMirroredSection Then
                            'Alle Zeilen in Liste schreiben
                            List_WithAlsoTheMirroredFeatures.Add(CSVLine)
                        Else
                            ' Lines starting with $$ are copied verbatim and never parsed.
                            If CSVLine.StartsWith("$$") Then
                                List_WithAlsoTheMirroredFeatures.Add(CSVLine)
                            Else
                                Dim CSVCommand As String
                                ' Two splits on purpose. sCSVRowOUT is trimmed to find the command
                                ' word. strArrIN keeps the original spacing, so rejoined lines
                                ' keep their column layout. The operation checks below use the
                                ' trimmed fields.
                                Dim sCSVRowOUT() As String = CSVLine.Split(","c)
                                Dim strArrIN() As String = CSVLine.Split(","c)
                                Dim cmdIndex As Integer

                                For cmdIndex = 0 To sCSVRowOUT.Length - 1
                                    sCSVRowOUT(cmdIndex) = sCSVRowOUT(cmdIndex).Trim()
                                Next

                                ' A blank line yields a single empty field, so CSVCommand is an
                                ' empty string and lands in Case Else.
                                CSVCommand = sCSVRowOUT(0) 'Das Befehlswort 

                                Select Case CSVCommand
                                    'Set
                                    Case "SET"

                                        ' SET, TXT and WIN are recorded under the label WIN with
                                        ' the 0-based line index; the other unsupported commands
                                        ' use their own trimmed command word.
                                        MyNotSupportedCommands.Add(New oNotSupportedCommand(loopCounter, "WIN", CSVLine))

                                    Case "TOL"

                                        ' TOL and TG lines are kept unchanged and produce no
                                        ' mirrored copy.
                                        List_WithAlsoTheMirroredFeatures.Add(CSVLine)

                                    Case "TG"

                                        List_WithAlsoTheMirroredFeatures.Add(CSVLine)

                                    Case "TXT"

                                        MyNotSupportedCommands.Add(New oNotSupportedCommand(loopCounter, "WIN", CSVLine))

                                    Case "WIN" 'Windowed FCF

                                        MyNotSupportedCommands.Add(New oNotSupportedCommand(loopCounter, "WIN", CSVLine))

                                    Case "OPR"

                                        ' OPR lines are parsed first. Only a successful parse
                                        ' keeps the line in the output; a failed one goes to
                                        ' MyNotSupportedCommands instead.
                                        Loc_Ord = New CSV_OPR
                                        Loc_Ord.CSVInputLine = CSVLine

                                        ' The pitch test needs the field count to match the
                                        ' reference count in field 3: DIST with 2 uses fields 4-5,
                                        ' PITCH3 with 3 uses fields 4-6, and PITCH4 with 4 uses
                                        ' fields 4-7. Any other OPR line is copied unchanged in
                                        ' the Else branch.
                                        If Einlesen_OPRZeile(Loc_Ord, CSVSettings) = True Then
                                            'if it is a Dowel Pitch-Up Confirm the X-Value has to be changed
                                            If (sCSVRowOUT.Length = 6 AndAlso String.Equals(sCSVRowOUT(2), "DIST") AndAlso String.Equals(sCSVRowOUT(3), "2")) OrElse
                                               (sCSVRowOUT.Length = 7 AndAlso String.Equals(sCSVRowOUT(2), "PITCH3") AndAlso String.Equals(sCSVRowOUT(3), "3")) OrElse
                                               (sCSVRowOUT.Length = 8 AndAlso String.Equals(sCSVRowOUT(2), "PITCH4") AndAlso String.Equals(sCSVRowOUT(3), "4")) Then

                                                ' The last three characters of the operation name in
                                                ' field 1 choose the handling. A name shorter than
                                                ' three characters makes Substring throw, which ends
                                                ' the run through the catch block.
                                                Select Case sCSVRowOUT(1).Substring(sCSVRowOUT(1).Length - 3, 3)

                                                    Case "SYM"
                                                        'find pitch-value in Line nor now we have to change the pich-name because of the layout in s7
                                                        strArrIN = CSVLine.Split(","c)

                                                        ' The reference fields are taken trimmed, so
                                                        ' StartsWith sees the first real character.
                                                        Dim EinFlag1 As String = sCSVRowOUT(4)
                                                        Dim EinFlag2 As String = sCSVRowOUT(5)

                                                        ' A pair that already mixes L and R needs no left
                                                        ' copy and is kept as it is.
                                                        If (EinFlag1.StartsWith("L") And EinFlag2.StartsWith("R")) OrElse (EinFlag1.StartsWith("R") And EinFlag2.StartsWith("L")) Then
                                                            List_WithAlsoTheMirroredFeatures.Add(CSVLine)
                                                        Else
                                                            ' Both references must start with R. Only field 5
                                                            ' gets the L prefix; for example "R12" becomes
                                                            ' "L12". The renamed line replaces the original line
                                                            ' rather than following it.
                                                            If (EinFlag1.StartsWith("R") AndAlso EinFlag2.StartsWith("R")) Then
                                                                Dim newFeaturName As String = strArrIN(5).Replace(EinFlag2, "L" + EinFlag2.Substring(1))
                                                                strArrIN(5) = newFeaturName
                                                                Dim NewCSVLine As String = String.Join(",", strArrIN)
                                                                List_WithAlsoTheMirroredFeatures.Add(NewCSVLine)
                                                            Else
                                                                ' Pairs of two L references, or references starting
                                                                ' with other letters, are copied unchanged.
                                                                List_WithAlsoTheMirroredFeatures.Add(CSVLine)
                                                            End If

                                                        End If

                                                    Case "PIT"

                                                        ' The PIT line is written first, and the next line
                                                        ' is taken as its confirm line. Incrementing
                                                        ' loopCounter makes the For loop skip that confirm
                                                        ' line on the next pass. A PIT line at the end of
                                                        ' the file has no successor, so Item throws and the
                                                        ' catch block ends the run.
                                                        List_WithAlsoTheMirroredFeatures.Add(CSVLine)

                                                        Dim CSVLine_PitchConfirm As String = strAllLines.Item(loopCounter + 1)

                                                        'Konfirm-String in Operatione zerlegen
                                                        loopCounter += 1
                                                        sCSVRowOUT = CSVLine_PitchConfirm.Split(","c)

                                                        For CommandIndex As Integer = 0 To sCSVRowOUT.Length - 1
                                                            sCSVRowOUT(CommandIndex) = sCSVRowOUT(CommandIndex).Trim()
                                                        Next

                                                        Loc_CSVFeature = New ClsCSVFeature With {.CSVInputLine = CSVLine_PitchConfirm}

                                                        List_WithAlsoTheMirroredFeatures.Add(CSVLine_PitchConfirm)

                                                        ' The confirm line, not the PIT line, is parsed; its
                                                        ' feature name decides whether a mirrored pair is
                                                        ' produced.
                                                        Loc_CSVFeature = Einlesen_CSVZeile(Loc_CSVFeature, CSVSettings, ENUM_OPERATION.NONE, New DoWorkEventArgs(Loc_CSVFeature))

                                                        'First is only Importan for drilling
                                                        If Loc_CSVFeature Is Nothing Then
                                                            Return ENUM_IMPORT_ERRORS.LEFT_FEATURES_FOUND
                                                        Else
                                                            If Loc_CSVFeature.CSVFeatureName.StartsWith("L") Then

                                                                Return ENUM_IMPORT_ERRORS.LEFT_FEATURES_FOUND

                                                            Else

                                                                ' Names starting with C or U get no mirrored copy.
                                                                ' The original PIT and confirm lines are already in
                                                                ' the list, so processing goes on with the line
                                                                ' after the confirm.
                                                                If Loc_CSVFeature.CSVFeatureName.StartsWith("C") OrElse Loc_CSVFeature.CSVFeatureName.StartsWith("U") Then

                                                                    Continue For

                                                                Else
                                                                    strArrIN = CSVLine.Split(","c)
                                                                    ' For a mirrored pitch the output order is: original
                                                                    ' PIT line, original confirm line, this marker,
                                                                    ' mirrored PIT line, mirrored confirm line.
                                                                    List_WithAlsoTheMirroredFeatures.Add("$$ Next Record is Pitch Point !!!!")

                                                                    ' Each field is mapped by its first character of the
                                                                    ' untrimmed text. R becomes L, C stays, and any
                                                                    ' other first character, a leading blank included,
                                                                    ' gives an empty field. Fields 1, 4 and 5 are mapped
                                                                    ' for every pitch type.
                                                                    Dim NewFeatureName As String = Get_MirroredCSVFeatureNameForLanromex(strArrIN(1))
                                                                    Dim NewFeatureNameFlag1 As String = Get_MirroredCSVFeatureNameForLanromex(strArrIN(4))
                                                                    Dim NewFeatureNameFlag2 As String = Get_MirroredCSVFeatureNameForLanromex(strArrIN(5))

                                                                    strArrIN(1) = NewFeatureName
                                                                    strArrIN(4) = NewFeatureNameFlag1
                                                                    strArrIN(5) = NewFeatureNameFlag2

                                                                    ' PITCH3 and PITCH4 lines carry a third reference in
                                                                    ' field 6, and PITCH4 lines a fourth in field 7;
                                                                    ' DIST lines keep their six fields.
                                                                    If strArrIN.Length >= 7 Then
                                                                        Dim NewFeatureNameFlag3 As String = Get_MirroredCSVFeatureNameForLanromex(strArrIN(6))
                                                                        strArrIN(6) = NewFeatureNameFlag3
                                                                    End If
                                                                    If strArrIN.Length >= 8 Then
                                                                        Dim NewFeatureNameFlag4 As String = Get_MirroredCSVFeatureNameForLanromex(strArrIN(7))
                                                                        strArrIN(7) = NewFeatureNameFlag4
                                                                    End If

                                                                    ' Rejoining with a bare comma restores the original
                                                                    ' column layout of the fields that were not
                                                                    ' remapped.
                                                                    Dim NewCSVLine As String = String.Join(",", strArrIN)

                                                                    List_WithAlsoTheMirroredFeatures.Add(NewCSVLine)

                                                                    ' The confirm line is re-split untrimmed, so
                                                                    ' Get_MirroredCSVLine can pad the negated values to
                                                                    ' the original field widths.
                                                                    strArrIN = CSVLine_PitchConfirm.Split(","c)

                                                                    Dim NewCSVLineConfirmMirrored As String = Get_MirroredCSVLine(Loc_CSVFeature, strArrIN)

                                                                    ' An empty result means the confirm feature's name
                                                                    ' did not start with R or the mirroring failed. Then
                                                                    ' only the marker and the mirrored PIT line are
                                                                    ' added.
                                                                    If Not String.IsNullOrEmpty(NewCSVLineConfirmMirrored) Then

                                                                        List_WithAlsoTheMirroredFeatures.Add(NewCSVLineConfirmMirrored)

                                                                    End If

                                                                End If

                                                            End If
                                                        End If

                                                    ' Dowel OPR lines whose name ends in anything other
                                                    ' than SYM or PIT are copied unchanged.
                                                    Case Else

                                                        List_WithAlsoTheMirroredFeatures.Add(CSVLine)

                                                End Select

                                            Else

                                                List_WithAlsoTheMirroredFeatures.Add(CSVLine)

                                            End If

                                        Else

                                            ' An OPR line that Einlesen_OPRZeile rejects is left
                                            ' out of the output and only recorded here.
                                            MyNotSupportedCommands.Add(New oNotSupportedCommand(loopCounter, sCSVRowOUT(0).Trim, CSVLine))

                                        End If

                                    ' MST, RFT, ALG, VER, RSY and RPT lines are left out of the
                                    ' output and only listed as not supported.
                                    Case "MST"

                                        MyNotSupportedCommands.Add(New oNotSupportedCommand(loopCounter, sCSVRowOUT(0).Trim, CSVLine))


                                    Case "RFT"

                                        MyNotSupportedCommands.Add(New oNotSupportedCommand(loopCounter, sCSVRowOUT(0).Trim, CSVLine))

                                    Case "ALG"

                                        MyNotSupportedCommands.Add(New oNotSupportedCommand(loopCounter, sCSVRowOUT(0).Trim, CSVLine))

                                    ' For feature and construction commands, the original line is
                                    ' written first. For names starting with R, its mirrored copy
                                    ' follows directly after it, so each left feature follows its
                                    ' right counterpart.
                                    Case "BPT-C", "SLT-C", "CIR-C", "SPH-C", "CYL-C", "CON-C", "PLN-C", "HEX-C", "ELL-C", "UDF-C", "ANG-C", "PT-C", "LN-C", "DIST", "DIST-C", "BPT", "SLT", "CIR", "SPH", "CYL", "CON", "PLN", "HEX", "ELL", "UDF", "ANG", "LTT", "SEC", "PT", "LN"

                                        List_WithAlsoTheMirroredFeatures.Add(CSVLine)

                                        Loc_CSVFeature = New ClsCSVFeature With {.CSVInputLine = CSVLine}
                                        ' Einlesen_CSVZeile returns the parsed feature or Nothing;
                                        ' the DoWorkEventArgs wraps the same feature object as its
                                        ' argument.
                                        Loc_CSVFeature = Einlesen_CSVZeile(Loc_CSVFeature, CSVSettings, ENUM_OPERATION.NONE, New DoWorkEventArgs(Loc_CSVFeature))

                                        'First is only Importan for drilling
                                        If Loc_CSVFeature Is Nothing Then
                                            Return ENUM_IMPORT_ERRORS.LEFT_FEATURES_FOUND
                                        Else
                                            If Loc_CSVFeature.CSVFeatureName.StartsWith("L") Then

                                                Return ENUM_IMPORT_ERRORS.LEFT_FEATURES_FOUND

                                            Else
                                                ' strArrIN is the untrimmed split of this line, and
                                                ' Get_MirroredCSVLine writes the mirrored fields
                                                ' into that array. Names that do not start with R
                                                ' give an empty string and no extra line.
                                                Dim NewCSVLine As String = Get_MirroredCSVLine(Loc_CSVFeature, strArrIN)

                                                If Not String.IsNullOrEmpty(NewCSVLine) Then

                                                    List_WithAlsoTheMirroredFeatures.Add(NewCSVLine)

                                                End If

                                            End If
                                        End If

                                    Case "VER"

                                        MyNotSupportedCommands.Add(New oNotSupportedCommand(loopCounter, sCSVRowOUT(0).Trim, CSVLine))

                                    Case "RSY"

                                        MyNotSupportedCommands.Add(New oNotSupportedCommand(loopCounter, sCSVRowOUT(0).Trim, CSVLine))

                                    Case "RPT"

                                        MyNotSupportedCommands.Add(New oNotSupportedCommand(loopCounter, sCSVRowOUT(0).Trim, CSVLine))

                                    Case Else
                                        ' Unknown non-empty command words are listed as not
                                        ' supported. Lines whose first field is empty after
                                        ' trimming, such as blank lines, are copied.
                                        If sCSVRowOUT(0).Trim <> "" Then
                                            MyNotSupportedCommands.Add(New oNotSupportedCommand(loopCounter, sCSVRowOUT(0).Trim, CSVLine))
                                        Else
                                            List_WithAlsoTheMirroredFeatures.Add(CSVLine)
                                        End If

                                End Select

                            End If
                        End If
                    End If

                Next

                ' Reached when the loop runs to the end or stops at the first-line format check.
                CreateFile_WithAlsoTheLeftCSVFeatures = ENUM_IMPORT_ERRORS.NO_ERRORS_FOUND

            Catch ex As Exception
                ' The reported line is 1-based; for errors after the PIT look-ahead, it points at
                ' the confirm line.
                MessageBox.Show($"{ex.Message}{vbCrLf}{vbCrLf}Zeile {loopCounter + 1}", Sub_Name, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                CreateFile_WithAlsoTheLeftCSVFeatures = ENUM_IMPORT_ERRORS.LEFT_FEATURES_FOUND
            End Try
        End Function


        ''' <summary>
        ''' Builds the left copy of a feature line whose parsed name starts with R. The name gets an
        ''' L prefix, and Y, J and field 12 are negated, formatted with invariant culture and
        ''' left-padded to the width of the raw field. For example, Y 12.5 in a field "  12.50"
        ''' becomes " -12.50". PadLeft never truncates, so a field "12.50" becomes "-12.50", one
        ''' character wider.
        ''' </summary>
        Private Function Get_MirroredCSVLine(ByRef locCSVFeature As ClsCSVFeature, ByRef sCSVRowOUT() As String) As String
            Get_MirroredCSVLine = String.Empty

            Dim Sub_Name As String = String.Format("{0} - {1}", ConstClassName, "Get_MirroredCSVLine")

            Try
                ' Any other first letter returns the empty string set above, which callers treat
                ' as no mirrored line.
                If locCSVFeature.CSVFeatureName.StartsWith("R") Then
                    Dim l_CSVFeature As New ClsCSVFeature
                    l_CSVFeature.CSVFeatureName = "L" + locCSVFeature.CSVFeatureName.Substring(1, locCSVFeature.CSVFeatureName.Length - 1)
                    l_CSVFeature.Y = (-1 * CDbl(locCSVFeature.Y)).ToString("0.00", CultureInfo.InvariantCulture).PadLeft(sCSVRowOUT(3).Length)
                    l_CSVFeature.J = (-1 * CDbl(locCSVFeature.J)).ToString("0.000", CultureInfo.InvariantCulture).PadLeft(sCSVRowOUT(6).Length)
                    ' Field 12 is negated only when it is not empty. A row with fewer than 13
                    ' fields throws here, and the catch shows the message and returns the empty
                    ' string.
                    If Not String.IsNullOrEmpty(sCSVRowOUT(12)) Then
                        l_CSVFeature.J1 = (-1 * CDbl(sCSVRowOUT(12))).ToString("0.000", CultureInfo.InvariantCulture).PadLeft(sCSVRowOUT(12).Length)
                    End If
                    ' Fields 1, 3, 6 and 12 are overwritten in the caller's array; all other
                    ' fields keep their raw text and spacing.
                    sCSVRowOUT(1) = l_CSVFeature.CSVFeatureName
                    sCSVRowOUT(3) = l_CSVFeature.Y
                    sCSVRowOUT(6) = l_CSVFeature.J
                    sCSVRowOUT(12) = l_CSVFeature.J1
                    l_CSVFeature.CSVInputLine = String.Join(",", sCSVRowOUT)
                    Get_MirroredCSVLine = l_CSVFeature.CSVInputLine
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, Sub_Name, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Function

        ''' <summary>
        ''' Maps one reference name by its first character: R is replaced by L, so R12 becomes L12,
        ''' and C names are returned unchanged. Every other start gives an empty string. An empty
        ''' input makes Substring throw, so the message box is shown and the empty string is
        ''' returned.
        ''' </summary>
        Private Function Get_MirroredCSVFeatureNameForLanromex(sCSVFeatureNameToMirror As String) As String

            Get_MirroredCSVFeatureNameForLanromex = String.Empty

            Try
                Dim NewFeatureName As String = String.Empty

                Select Case sCSVFeatureNameToMirror.Substring(0, 1)
                    Case "R"
                        NewFeatureName = "L" + sCSVFeatureNameToMirror.Substring(1, sCSVFeatureNameToMirror.Length - 1)
                    Case "C"
                        NewFeatureName = sCSVFeatureNameToMirror
                End Select

                Get_MirroredCSVFeatureNameForLanromex = NewFeatureName
            Catch ex As Exception

                MessageBox.Show(ex.Message, "ClsCSVFeatures - Get_MirroredCSVFeatureNameForLanromex()", MessageBoxButton.OK, MessageBoxImage.Exclamation)

            End Try
        End Function


        ''' <summary>
        ''' Groups features into sets across repeated calls, and the caller keeps Loc_Set and
        ''' PrevSetID between calls. The active set is added to ArrayListBySets only when it holds
        ''' features and no set with PrevSetID is listed yet. Then the set for the current feature's
        ''' parent ID is looked up or, if not listed, the parent set object itself is taken, and the
        ''' feature is appended to it.
        ''' </summary>
        Private Sub Sub_SaveSetAndCreateNewSetIfNotYetPresent(curCSVFeature As ClsCSVFeature,
                                                              ByRef PrevSetID As String,
                                                              ByRef Loc_Set As CSV_SET,
                                                              ArrayListBySets As ICSVFeatures)

            Try
                'Save the set which was before active
                If Loc_Set Is Nothing Then
                    ' With no active set nothing happens. The feature is not added and PrevSetID
                    ' is not updated, so the caller must pass a set for the first call.
                    Exit Sub
                Else

                    If Loc_Set.OperationsOrFeatures.Count <> 0 Then
                        If Me.FindSetByID(PrevSetID, ArrayListBySets) Is Nothing Then
                            ArrayListBySets.Add(Loc_Set)
                        End If
                    End If

                    'Search for the next Set
                    Loc_Set = Me.FindSetByID(curCSVFeature.ParentCSV_SET.ID, ArrayListBySets)

                    ' A newly taken parent set is not added to the list here. That happens on a
                    ' later call, when it is the previous set and contains features.
                    If Loc_Set Is Nothing Then
                        Loc_Set = New CSV_SET
                        Loc_Set = curCSVFeature.ParentCSV_SET 'letzes Set founden, wo der Feature eingefügt wird.
                    End If

                    Loc_Set.OperationsOrFeatures.Add(curCSVFeature) 'Feature in Set einfügen

                    'Set-Id speichern zur nächsten Iteration
                    PrevSetID = curCSVFeature.ParentCSV_SET.ID

                End If

            Catch ex As Exception

                ' Errors, such as a feature without ParentCSV_SET, are shown and swallowed;
                ' Loc_Set and PrevSetID keep whatever was assigned before the failure.
                MessageBox.Show(ex.Message, "Sub_SaveSetAndCreateNewSetIfNotYetPresent", MessageBoxButton.OK, MessageBoxImage.Exclamation)

            End Try
        End Sub

        ''' <summary>
        ''' A linear search returns the first CSV_SET in the list whose ID equals the given ID.
        ''' Other entries are skipped, and Nothing is returned when no set matches or the list is
        ''' empty.
        ''' </summary>
        Private Function FindSetByID(ID As String, ArrayList_Sets As ICSVFeatures) As CSV_SET
            Dim CSVFeature As ICSVFeature
            FindSetByID = Nothing
            Try

                For Each CSVFeature In ArrayList_Sets
                    If TypeOf CSVFeature Is CSV_SET Then

                        If CType(CSVFeature, CSV_SET).ID = ID Then
                            FindSetByID = CType(CSVFeature, CSV_SET)
                            Exit For
                        End If

                    End If
                Next

            Catch ex As Exception
                ' A failure during iteration is shown to the user, and Nothing is returned, so
                ' callers cannot tell it from not found.
                MessageBox.Show(ex.Message, "FindSetByID", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Function

#End Region

#Region "Public SET-Methods"

#End Region

#End Region

#Region "Private Methods"

#Region "Private GET-Methods"

#End Region

#Region "Private SET-Methods"

#End Region

#Region "private CREATE-Methods"

#End Region


#End Region


    End Class
End Namespace
