' Classifies CSV features by setting each one's PCDLRN object type and icon URI, strips control
' characters from a CSV file in place, and loads a CSV import into memory. Einlesen_CSVDatei
' records the file info and settings on this instance and on the target collection. It then takes
' its lines either from disk through Einlesen_DerStringListAusDatei or from the collection's
' ImportLinesFromCSVFileList, and passes them with the background worker to
' Einlesen_VonStringList. Both the classification and the line reader branch on CSVSettings.Firma,
' which Einlesen_CSVDatei assigns before reading. Errors are shown in message boxes instead of
' being rethrown, so callers see only a False result or unchanged feature properties.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Windows
Imports Common.BasisKlassen
Imports Common.CommonDatenTypen
Imports Common.CommonEnumerations
Imports Common.Helper
Imports Common.Localization.CSVConverterView.ViewModel
Imports Common.Math
Imports Common.ProcessIPDFile.ProcessIPDFile
Imports Common.ProcessThePPCommands
Imports Common.Resources
Imports Common.SerializableCommentClasses
Imports PCDLRN
Namespace ProcessINSFile
Partial Public Class ClsCSVFeatures
    Inherits ObservableCollection(Of ClsCSVFeature)

#Region "CSV Header zu einem File..."

#End Region

    ''' <summary>
    ''' Works in two passes. The first pass maps CSVFeatureType to an object type and a matching
    ''' icon. The second pass, only for Unknown, VW and Mercedes, can override that result from the
    ''' feature name's last two characters. A type code not listed in the first Select leaves both
    ''' properties unchanged. Only the second pass can then set them.
    ''' </summary>
    Public Sub FindPCDTypeAndAssignAssociatedImage(ByRef curCSVFeature As ClsCSVFeature)

        Try
            Select Case curCSVFeature.CSVFeatureType
                Case "PT"
                    ' Only IXVIVAN points are split by name suffix. For every other company a "PT"
                    ' is always a feature point, though the second pass below can still change it.
                    If CSVSettings.Firma = ENUM_COMPANIES.IXVIVAN Then
                        Select Case True
                            ' A name shorter than 3 characters matches neither suffix and falls
                            ' through to Case Else. A IXVIVAN
                            ' point whose name ends in "PIT" or "SYM" becomes a dimension location
                            ' rather than a measured point.
                            Case curCSVFeature.CSVFeatureName.EndsWith("PIT", StringComparison.Ordinal), curCSVFeature.CSVFeatureName.EndsWith("SYM", StringComparison.Ordinal)
                                ' Exit Sub returns at once. The company-specific override further
                                ' down does not include IXVIVAN in any case.
                                curCSVFeature.PCDFeatureFeatureType = OBTYPE.DIMENSION_POINT
                                curCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.dimension_location
                                Exit Sub
                            Case Else
                                curCSVFeature.PCDFeatureFeatureType = OBTYPE.FEATURE_POINT
                                curCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_vector_feature
                        End Select
                    Else
                        curCSVFeature.PCDFeatureFeatureType = OBTYPE.FEATURE_POINT
                        curCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_vector_feature
                    End If

                Case "BPT"
                    curCSVFeature.PCDFeatureFeatureType = OBTYPE.FEATURE_BASE_POINT
                    curCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_edge_feature

                Case "LN"
                    curCSVFeature.PCDFeatureFeatureType = OBTYPE.FEATURE_LINE
                    curCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_line_feature

                Case "CIR"
                    curCSVFeature.PCDFeatureFeatureType = OBTYPE.FEATURE_CIRCLE
                    curCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_circle_feature

                Case "SLT"
                    ' Only an Attr1 of exactly "FLAT" selects a flat slot. Any other value,
                    ' including Nothing, falls to the round slot.
                    Select Case curCSVFeature.Attr1
                        Case "FLAT"
                            curCSVFeature.PCDFeatureFeatureType = OBTYPE.FEATURE_FLAT_SLOT
                            curCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_squareslot_feature
                        Case Else
                            curCSVFeature.PCDFeatureFeatureType = OBTYPE.FEATURE_ROUND_SLOT
                            curCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_roundslot_feature
                    End Select

                Case "PLN"
                    curCSVFeature.PCDFeatureFeatureType = OBTYPE.FEATURE_PLANE
                    curCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_plane_feature

                Case "CYL"
                    curCSVFeature.PCDFeatureFeatureType = OBTYPE.FEATURE_CYLINDER
                    curCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_cylinder_feature

                Case "SPH"
                    curCSVFeature.PCDFeatureFeatureType = OBTYPE.FEATURE_SPHERE
                    curCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_sphere_feature

                Case "CON"
                    curCSVFeature.PCDFeatureFeatureType = OBTYPE.FEATURE_CONE
                    curCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_cone_feature

                Case "HEX"
                    curCSVFeature.PCDFeatureFeatureType = OBTYPE.FEATURE_N_B_POLY
                    curCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_polygon_feature

                Case "ELL"
                    curCSVFeature.PCDFeatureFeatureType = OBTYPE.FEATURE_ELLIPSE
                    curCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_ellipse_feature

                ' Codes ending in "-C" are separate Case labels from their base codes and map to
                ' construction types. For example, "SLT-C" never reaches the "SLT" branch or its
                ' Attr1 check.
                Case "SLT-C"
                    curCSVFeature.PCDFeatureFeatureType = OBTYPE.CONSTRUCTION_SLOT
                    curCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.Const_Slot

                Case "CIR-C"
                    curCSVFeature.PCDFeatureFeatureType = OBTYPE.CONSTRUCTION_CIRCLE
                    curCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.Const_Circle

                Case "PLN-C"
                    curCSVFeature.PCDFeatureFeatureType = OBTYPE.CONSTRUCTION_PLANE
                    curCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.const_plane

                Case "LN-C"
                    curCSVFeature.PCDFeatureFeatureType = OBTYPE.CONSTRUCTION_LINE
                    curCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.Const_Line

                Case "PT-C"
                    curCSVFeature.PCDFeatureFeatureType = OBTYPE.CONSTRUCTION_POINT
                    curCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.const_point

                ' "UDF" explicitly clears the type to NONE and uses the empty icon, unlike an
                ' unknown code, which keeps the earlier values.
                Case "UDF"
                    curCSVFeature.PCDFeatureFeatureType = OBTYPE.NONE
                    curCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.empty

                ' All five distance codes share one dimension type and icon, so later code can't
                ' tell them apart by PCDFeatureFeatureType alone.
                Case "DIST", "DIST-C", "ADIS-C", "TELRILIN_DIST_PT_2PT", "TELRILIN_DIST_PT_3PT"
                    curCSVFeature.PCDFeatureFeatureType = OBTYPE.DIMENSION_DISTANCE
                    curCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.dimension_distance

                Case "SEC"
                    curCSVFeature.PCDFeatureFeatureType = OBTYPE.FEATURE_SECTION
                    curCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.userdefined_feature

            End Select

            ' This override runs after the type-code mapping and wins over it. For example, a
            ' "CIR" feature whose 14-character name ends in "LB" ends up as a cylinder.
            Select Case CSVSettings.Firma
                Case ENUM_COMPANIES.Unknown, ENUM_COMPANIES.VW, ENUM_COMPANIES.Mercedes
                    Dim curCSVFeatureMSTNr As String = curCSVFeature.MSTName
                    Dim resultFeature = String.Empty
                    ' The override applies only to names exactly 14 characters long. Substring(12,
                    ' 2) then takes the final two characters, so shorter names can't throw here. A
                    ' name of any other length, or one with an unlisted suffix, keeps the
                    ' first-pass result.
                    If curCSVFeature.CSVFeatureName.Length = 14 Then
                        resultFeature = curCSVFeature.CSVFeatureName.Substring(12, 2)
                        Select Case resultFeature
                            Case "LA", "LF"
                                curCSVFeature.PCDFeatureFeatureType = OBTYPE.FEATURE_CONE
                                curCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_cone_feature

                            Case "LC"
                                curCSVFeature.PCDFeatureFeatureType = OBTYPE.FEATURE_SPHERE
                                curCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_sphere_feature

                            Case "LB", "LD", "LG"
                                curCSVFeature.PCDFeatureFeatureType = OBTYPE.FEATURE_CYLINDER
                                curCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_cylinder_feature

                            Case "HK", "LE", "CK"
                                curCSVFeature.PCDFeatureFeatureType = OBTYPE.FEATURE_CIRCLE
                                curCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_circle_feature

                            Case "DK", "IK"
                                curCSVFeature.PCDFeatureFeatureType = OBTYPE.FEATURE_ROUND_SLOT
                                curCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_roundslot_feature

                            Case "EK"
                                curCSVFeature.PCDFeatureFeatureType = OBTYPE.FEATURE_FLAT_SLOT
                                curCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_squareslot_feature

                        End Select
                    End If
            End Select

        Catch ex As Exception
            ' The caption combines the class constant and the method name. After the message the
            ' Sub returns normally, so the caller continues with whatever properties were already
            ' set.
            Dim strMessage = String.Format("{0} - {1}", ConstClassName, NameOf(FindPCDTypeAndAssignAssociatedImage))
            MessageBox.Show(ex.Message, strMessage, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

    End Sub

#Region "CleanCSV und InternerSpeicher löschen"

    ''' <summary>
    '''     CSV-Datei steht jetzt in der Datei
    ''' </summary>
    ''' <param name="sFile"></param>
    Public Sub SubCleanCSVDatei(ByVal sFile As String)

        ' Rewrites sFile line by line without control characters, through a sibling temp file that
        ' then replaces the original. This Sub has no Try block, so a missing or locked input file
        ' throws to the caller before any temp file is created.
        Dim OutStream As FileStream = Nothing
        Dim myFileStream As FileStream
        myFileStream = New FileStream(sFile, FileMode.Open, FileAccess.Read)

        ' Encoding.Default here and on the writer keeps the byte encoding the same on both sides
        ' of the rewrite.
        Dim srReader As New StreamReader(myFileStream, Encoding.Default)

        'Datei öffnen oder neu anlegen

        Dim sFileTemp As String
        ' The temp name appends "_tmp" to the full path, e.g. "parts.csv" becomes "parts.csv_tmp"
        ' in the same folder, so the later Move stays on one volume.
        sFileTemp = sFile & "_tmp"

        ' Clears a temp file left over from an earlier run. Any error is ignored here, but if the
        ' file still exists, CreateNew on the next line throws an IOException.
        Try
            System.IO.File.Delete(sFileTemp)
        Catch 'tu nix fehler/datei gibs nicht

        End Try
        OutStream = New FileStream(sFileTemp, FileMode.CreateNew, FileAccess.Write)
        ' StreamWriter writes the system ANSI code page, the same encoding the importer reads.
        Dim MyStreamWriter As New StreamWriter(OutStream, Encoding.Default)
        'mit OutStream weiterarbeiten
        'einmal die CSV-Datei neu schreiben

        Do While Not srReader.EndOfStream
            Dim tmpstr As String
            tmpstr = srReader.ReadLine()
            Dim cleanedLine As String
            cleanedLine = ""
            ' Char.IsControl also matches tab, so tab characters inside a line are dropped too.
            ' For example, "A<TAB>B" is written as "AB". Line breaks survive only because each
            ' cleaned line is written with WriteLine.
            For Each c As Char In tmpstr
                If Not Char.IsControl(c) Then
                    cleanedLine = cleanedLine & c
                End If
            Next
            MyStreamWriter.WriteLine(cleanedLine)
        Loop
        ' stream Writer safe speichern
        srReader.Close()
        ' Both input handles are released before the swap below. A handle still open on sFile
        ' would make File.Delete fail.
        myFileStream.Close()

        ' Closing the writer flushes its buffer to OutStream. Without this the temp file could be
        ' missing its last lines when it is moved.
        MyStreamWriter.Close()

        OutStream.Close()

        ' The cleaned temp file takes over the original name, so callers keep using the same path
        ' afterwards.
        System.IO.File.Delete(sFile)
        System.IO.File.Move(sFileTemp, sFile)

    End Sub

#End Region

#Region "Einlesen_CSVDatei"

    Public Property EinlesenBMWCSV() As ClsEinlesenBMWCSV
        Get
            Return _EinlesenBMWCSV
        End Get
        Set
            _EinlesenBMWCSV = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns True only when the lines were obtained and Einlesen_VonStringList also returned
    ''' True. Besides filling locAllCSVFeatures, it overwrites this instance's FileInfoCSVFile,
    ''' ImportFileInfo, CSVFileHeader.FileName, CSVSettings and ImportLinesFromCSVFileList.
    ''' </summary>
    Public Function Einlesen_CSVDatei(ByVal sInsDatei As String, ByRef locAllCSVFeatures As ClsCSVFeatures,
                                      ByVal CurrentCSVSettings As oCSVSettings,
                                      ByVal Operation As ENUM_OPERATION,
                                      ByVal i_AsyncWorker As BackgroundWorker,
                                      ByVal e As DoWorkEventArgs) As Boolean

        Dim Status As Boolean = False

        Dim CurrentLine As Integer
        Dim strMessage = String.Format("{0} - {1}", ConstClassName, NameOf(Einlesen_CSVDatei))
        Try
            Dim insFileInfo As New FileInfo(sInsDatei)
            FileInfoCSVFile = insFileInfo
            ImportFileInfo = insFileInfo

            CSVFileHeader.FileName = insFileInfo.Name

            ' The settings are assigned before any line is read because
            ' Einlesen_DerStringListAusDatei reads CSVSettings.Firma to decide whether to strip
            ' quotes. The collection gets the same settings object so its own methods see the same
            ' company.
            CSVSettings = CurrentCSVSettings
            locAllCSVFeatures.CSVSettings = CurrentCSVSettings

            Dim language = CurrentCSVSettings.SelectedLanguage

            Dim ActivityReadingCSVInfo As New ClsStatusBarInfo With {.Operation = Operation,
                                                                     .Message = $"{Localize.Activity.Activity_Read} {insFileInfo.Name}",
                                                                     .HasAllDefined = True,
                                                                     .IsIndeterminate = False}

            'Local Vars
            Dim OPR_List As New List(Of CSV_OPR)
            Dim MST_List As New List(Of oCSV_MST)
            Dim TG_List As New List(Of CSV_TG)
            Dim TOL_List As New List(Of CSV_TOL)
            Dim TXT_List As New List(Of CSV_TXT)

            Dim LocAllCSVFeatureList As New List(Of ClsCSVFeature)

            Trace.WriteLine("Einlesen_CSVDatei - Entry ----------------------------------------------------------")
            Trace.Flush()

            ' Starts with an empty list, which stays in place if reading from disk fails, because
            ' the reader replaces the ByRef list only on success.
            ImportLinesFromCSVFileList = New List(Of String)

            ' Native and changed imports are read from disk. An IPD code file reuses the lines
            ' already held by locAllCSVFeatures. Any other operation throws, is caught below, and
            ' makes the method return False.
            Select Case Operation
                Case ENUM_OPERATION.ViewFromNativeImportFile, ENUM_OPERATION.ViewFromChangedImportFile
                    If Einlesen_DerStringListAusDatei(sInsDatei, ImportLinesFromCSVFileList) = False Then Throw New _
                    Exception("Could NOT read from file")
                Case ENUM_OPERATION.ViewFromIPDCodeFile
                    ' This assigns the same List object, not a copy, so both collections share it
                    ' from here on.
                    ImportLinesFromCSVFileList = locAllCSVFeatures.ImportLinesFromCSVFileList
                Case Else
                    ' Enum.GetName gives the member's name, so the message reads like "Unsupported
                    ' Operation: <name>" rather than a number.
                    Dim operationName = [Enum].GetName(Operation.GetType, Operation)
                    Throw New Exception($"Unsupported Operation: {operationName}")
            End Select

            'hier gehts auf dem Thread los; nachdem der String aufgebaut ist
            If Not Einlesen_VonStringList(insFileInfo, ImportLinesFromCSVFileList, locAllCSVFeatures, Operation, i_AsyncWorker, e) Then Return False

            ' Reached only when the lines were read and nothing threw into this method's Catch.
            ' Otherwise the method returns False.
            Status = True
        Catch ex As Exception
            ' The caption names this class and method. The shown line number is CurrentLine plus
            ' one.
            MessageBox.Show(ex.Message & ControlChars.NewLine & ControlChars.NewLine & "Zeile " & (CurrentLine + 1).ToString, strMessage, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Status
    End Function


    ''' <summary>
    ''' Reads every line of sInsDatei into a new list. For Unknown, VW and Mercedes it removes all
    ''' double quotes from each line first. The caller's list is replaced only after the whole file
    ''' has been read. On an exception the list keeps its previous value and False is returned.
    ''' </summary>
    Private Function Einlesen_DerStringListAusDatei(ByVal sInsDatei As String, ByRef _LinesFromCSVFile As List(Of String)) As Boolean
        'Datei lesen im Stream
        Dim Status As Boolean = False
        Dim NewString As String
        Dim strMessage = String.Format("{0} - {1}", ConstClassName, NameOf(Einlesen_DerStringListAusDatei))
        Try
            Dim Counter As Integer = 0
            Dim FileStrings As New List(Of String)
            Dim FileStream As New FileStream(sInsDatei, FileMode.Open, FileAccess.Read)
            ' Reads with Encoding.Default, the same encoding SubCleanCSVDatei writes, so a cleaned
            ' file decodes the same way.
            Dim StreamReader As New StreamReader(FileStream, Encoding.Default)

            Do While Not IsNothing(StreamReader.ReadLine())
                Counter += 1
            Loop

            StreamReader.Close()
            FileStream.Close()

            ' The file is opened a second time because the reader from the counting pass has
            ' already reached the end and been closed.
            FileStream = New FileStream(sInsDatei, FileMode.Open, FileAccess.Read)
            StreamReader = New StreamReader(FileStream, Encoding.Default)

            Dim lineCount = 0
            ' Peek returning -1 marks the end of the stream. A final line break adds no empty
            ' entry, e.g. "a", newline, "b", newline gives two strings.
            Do While StreamReader.Peek() <> -1
                NewString = StreamReader.ReadLine
                lineCount += 1

                ' Firma comes from this instance's CSVSettings, which Einlesen_CSVDatei sets
                ' before calling this function.
                Select Case CSVSettings.Firma
                    Case ENUM_COMPANIES.Unknown, ENUM_COMPANIES.VW, ENUM_COMPANIES.Mercedes
                        ' For these companies every double quote is removed, including any inside
                        ' field values. IXVIVAN files keep their quotes.
                        NewString = NewString.Replace("""", "")
                End Select

                FileStrings.Add(NewString)
            Loop

            StreamReader.Close()
            FileStream.Close()

            ' Replacing the ByRef argument here, rather than adding to it, discards any lines the
            ' caller's list held before.
            _LinesFromCSVFile = FileStrings
            Status = True
        Catch ex As Exception
            ' After this message the function returns False. Einlesen_CSVDatei then throws "Could
            ' NOT read from file" and shows a second message box for the same failure.
            MessageBox.Show(ex.Message, strMessage, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return Status
    End Function

#End Region


End Class
End Namespace
