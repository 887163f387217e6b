' Loads a semicolon- or comma-separated feature table from one of three sources: a chain of
' comment commands in a PCDLRN part program, a file on disk, or an inspection file's lines. It can
' also write the collected lines back out as a CSV file, and a second class holds export settings
' stored as XML. Each constructor resets the collections and then passes its list of lines to
' Process_TheIXVIVANIppImportComment, which splits the header, picks the delimiter and number
' culture, and fills FeatureList and CSVFileLines. In comment mode the first two lines carry a
' key/value info record (FullName, Ticks, LineCount, FeatureCount) ahead of the table.
' CreateCSVFileFromComment writes CSVFileLines and stamps the file with Ticks, so it needs a prior
' ALL read to have anything to write. The constructors and the processing method catch exceptions
' and show them in message boxes instead of passing them to the caller.
Imports PCDLRN
Imports System.IO
Imports Common.BasisKlassen
Imports System.ComponentModel
Imports Common.SerializableCommentClasses
Imports Common.SerializableCommentClasses.IPP_DMS
Imports System.Windows


''' <summary>
''' Holds the result of one import, and the constructor used decides where the lines come from. If
''' processing stops on an error, the collections keep whatever was filled up to that point.
''' </summary>
Public Class ClsImportIXVIVANIppCSVFileFromComment

    Const ConstClassName = "ClsImportIXVIVANIppCSVFileFromComment"
    ''' <summary>
    ''' CSV_FILE_INFO limits the comment constructor to the two info lines and the file constructor
    ''' to counting lines. ALL also parses every table row into features.
    ''' </summary>
    Public Enum ENUM_READ_WHAT
        CSV_FILE_INFO
        ALL
    End Enum
    ''' <summary>
    ''' Tells the processing method whether the first two lines are the info record (COMMENT) or
    ''' whether the list starts directly with the table header (FILE).
    ''' </summary>
    Public Enum ENUM_READ_FROM
        COMMENT
        FILE
    End Enum

    ''' <summary>
    ''' Reads from the part program: finds the command whose ID is the indicator followed by
    ''' "IMPORT" and reads the info record from the command after it. For ALL it also collects the
    ''' first line of each following comment command until a non-comment command is met.
    ''' </summary>
    Public Sub New(PP As PartProgram, _ReadWhat As ENUM_READ_WHAT, _BackgroundWorker As BackgroundWorker)

        Dim meth As String = String.Format("{0} - {1}", ConstClassName, "Sub New()")

        Try

            ' Each constructor creates these collections before anything else, so callers find
            ' them non-Nothing even after an early exit.
            _CSVFileDictionary = New Dictionary(Of String, String)
            _ErrorList = New List(Of IXVIVANIppExport.ENUM_ERROR)

            _HeaderFieldsTrimmedList = New List(Of String)
            _FeatureList = New Dictionary(Of String, ClsFeature)
            _CSVFileLines = New List(Of String)

            If (_BackgroundWorker IsNot Nothing) Then
                _AsyncWorker = _BackgroundWorker
            End If

            Dim COMs As Commands = PP.Commands
            Dim CMD As PCDLRN.Command = Nothing

            Dim StatusBarInfo As New ClsStatusBarInfo(0, False, True)

            ' The code treats Nothing as "not found"; ErrorList then records the reason and the
            ' object keeps its empty collections.
            Dim COMImport As PCDLRN.Command = COMs.Item(IXVIVANIppExport.IXVIVANIppFeatureLabelIndicator & "IMPORT")
            If (COMImport Is Nothing) Then
                ErrorList.Add(IXVIVANIppExport.ENUM_ERROR.HEADER_COMMENT_NOT_FOUND)
                Exit Sub
            End If

            If (COMImport.Type <> CType(72, OBTYPE)) Then
                ErrorList.Add(IXVIVANIppExport.ENUM_ERROR.COMMAND_OF_WRONG_COMMANDTYPE)
                Exit Sub
            End If

            Dim OpenGroupText As String = Nothing
            ' A command with ID "<import ID>_GROUP" is optional. When it exists, its toggle field
            ' 136 is saved and changed before the comments are walked, and restored afterwards.
            Dim ImportGroup As PCDLRN.Command = COMs.Item(COMImport.ID & "_GROUP")
            Dim GroupStateOpenClose As Integer

            If (ImportGroup IsNot Nothing) Then


                ' OpenGroupText was set to Nothing just above, so this message is sent every time
                ' the group exists.
                If String.IsNullOrEmpty(OpenGroupText) Then
                    OpenGroupText = My.Resources.Resources.ResourceManager.GetString("ReportProgress_OpenGroup")

                    StatusBarInfo.Message = OpenGroupText & " " & COMImport.ID & "_GROUP...."
                    AsyncWorker.ReportProgress(0, StatusBarInfo)
                End If


                ' GroupStateOpenClose keeps the toggle value as it was before being set to 2. Only
                ' a saved value of 1 is written back later, both on the wrong-type exit and after
                ' processing.
                GroupStateOpenClose = ImportGroup.GetToggleValue(CType(136, ENUM_FIELD_TYPES), 1)
                ImportGroup.SetToggleString(2, CType(136, ENUM_FIELD_TYPES), 0)

            End If

            CMD = COMImport

            ' CMD holds the same reference as COMImport, so Next() moves the object both names
            ' refer to, and the type test that follows expects 170 before CommentCommand is used.
            CMD.Next()
            If (COMImport.Type <> 170) Then
                ErrorList.Add(IXVIVANIppExport.ENUM_ERROR.COMMAND_OF_WRONG_COMMANDTYPE)
                If (ImportGroup IsNot Nothing AndAlso GroupStateOpenClose = 1) Then
                    ImportGroup.SetToggleString(1, CType(136, ENUM_FIELD_TYPES), 0)
                End If
                Exit Sub
            End If

            Dim Comment As PCDLRN.Comment = CMD.CommentCommand
            Dim LineList As New List(Of String)
            ' Upper bound for the ALL loop; following comment commands beyond this count are not
            ' read.
            Dim MaxKommentarZeilen As Integer = 10000


            ' Nur Header lesen

            Select Case _ReadWhat


                Case ENUM_READ_WHAT.CSV_FILE_INFO, ENUM_READ_WHAT.ALL

                    ' 1. Zeile --> der Info 

                    For LineNumber As Integer = 1 To 2

                        Dim Line As String = Comment.GetLine(LineNumber)
                        If String.IsNullOrEmpty(Line) Then
                            Exit For
                        End If
                        LineList.Add(Line)

                    Next

            End Select


            Select Case _ReadWhat

                Case ENUM_READ_WHAT.CSV_FILE_INFO
                ' Each further comment contributes only its first line, so every table row is
                ' expected in its own comment command. The first non-comment command ends the
                ' table.
                Case ENUM_READ_WHAT.ALL


                    ' Header + alle Merkmale lesen. Kann ein Weile dauern
                    For Zeile As Integer = 1 To MaxKommentarZeilen

                        StatusBarInfo.Message = "Reading IXVIVANIpp Header... Line - " & Zeile
                        ' The progress value stays at 1 here; only the message text changes from
                        ' line to line.
                        _AsyncWorker.ReportProgress(1, StatusBarInfo)

                        CMD.Next()
                        If (CMD.IsComment) Then

                            Comment = CMD.CommentCommand
                            LineList.Add(Comment.GetLine(1))

                        Else
                            Exit For
                        End If
                    Next

            End Select


            ' Processing treats LineList(0) and LineList(1) as the info record and everything
            ' after them as header plus rows. With CSV_FILE_INFO only the info record is present,
            ' so FeatureList and CSVFileLines stay empty.
            Call Process_TheIXVIVANIppImportComment(LineList, ENUM_READ_FROM.COMMENT, AsyncWorker)

            If (ImportGroup IsNot Nothing) Then
                If (GroupStateOpenClose = 1) Then

                    OpenGroupText = My.Resources.Resources.ResourceManager.GetString("ReportProgress_OpenGroup")

                    StatusBarInfo.Message = OpenGroupText & " " & ImportGroup.ID & "...."
                    _AsyncWorker.ReportProgress(0, StatusBarInfo)

                    ImportGroup.SetToggleString(1, CType(136, ENUM_FIELD_TYPES), 0)
                End If
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, meth, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

    End Sub

    ''' <summary>
    ''' Reads a CSV file from disk. With CSV_FILE_INFO it only counts lines, and with ALL it parses
    ''' the table; in both cases Ticks is taken from the file's last write time.
    ''' </summary>
    Sub New(_FullFileName As String,
            _ReadWhat As ENUM_READ_WHAT,
            Optional _BackgroundWorker As BackgroundWorker = Nothing)

        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing

        Try

            _CSVFileDictionary = New Dictionary(Of String, String)
            _ErrorList = New List(Of IXVIVANIppExport.ENUM_ERROR)

            _HeaderFieldsTrimmedList = New List(Of String)
            _FeatureList = New Dictionary(Of String, ClsFeature)
            _CSVFileLines = New List(Of String)

            Dim StatusbarInfo As New ClsStatusBarInfo(0, True, True)
            StatusbarInfo.ProgressMessage = "Reading from File " & _FullFileName

            ' The worker may be Nothing here, and the ?. calls below then skip reporting.
            _AsyncWorker = _BackgroundWorker

            Dim LineList As New List(Of String)

            fs = New FileStream(_FullFileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs)
            ' Disposing the reader also closes fs, so the later Close calls act on streams that
            ' are already closed and have no effect.
            Using (sr)
                Do Until sr.EndOfStream
                    LineList.Add(sr.ReadLine)
                    AsyncWorker?.ReportProgress(0, StatusbarInfo)
                Loop
            End Using

            sr.Close()
            fs.Close()

            Me.LineCount = LineList.Count

            Select Case _ReadWhat


                Case ENUM_READ_WHAT.CSV_FILE_INFO
                    ' Counts every line after the first as a feature, so a 101-line file gives
                    ' FeatureCount 100. Rows carrying a Component.ID are counted too, unlike in
                    ' ALL mode.
                    Me.FeatureCount = Me.LineCount - 1
                Case ENUM_READ_WHAT.ALL

                    ' In ALL mode the processing method overwrites LineCount and FeatureCount with
                    ' the number of kept lines and the number of created features.
                    If (Process_TheIXVIVANIppImportComment(LineList, ENUM_READ_FROM.FILE, AsyncWorker)) Then

                    End If
            End Select

            Dim CSVFileInfo As New FileInfo(_FullFileName)
            ' LastWriteTimeUtc is already UTC, so ToUniversalTime leaves it unchanged. Ticks is
            ' the value CreateCSVFileFromComment later stamps onto a written file.
            Me.Ticks = CSVFileInfo.LastWriteTimeUtc.ToUniversalTime.Ticks


            Exit Sub

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ClsImportIXVIVANIppCSVFileFromComment - Sub New(FromRoamingfile)", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        Finally
            If (sr IsNot Nothing) Then
                sr.Close()
            End If

            If (fs IsNot Nothing) Then
                fs.Close()
            End If
        End Try


    End Sub

    ''' <summary>
    ''' Parses the lines already held by an inspection file in FILE mode, so the first line must be
    ''' the table header. The LineCount set here is replaced by the processing result.
    ''' </summary>
    Sub New(_InspectionFile As ClsInspectionFile,
            _AsynWorker As BackgroundWorker,
            _e As DoWorkEventArgs)

        Dim meth As String = String.Format("{0} - {1}", ConstClassName, "Sub New(InspectionFile)")

        Try

            _CSVFileDictionary = New Dictionary(Of String, String)
            _ErrorList = New List(Of IXVIVANIppExport.ENUM_ERROR)

            _HeaderFieldsTrimmedList = New List(Of String)
            _FeatureList = New Dictionary(Of String, ClsFeature)
            _CSVFileLines = New List(Of String)

            Me.AsyncWorker = _AsynWorker

            Dim StatusbarInfo As New ClsStatusBarInfo(0, True, True)
            StatusbarInfo.ProgressMessage = "Reading from File " & _FullFileName

            Dim LineList As List(Of String) = _InspectionFile.Content

            Me.LineCount = LineList.Count
            Call Process_TheIXVIVANIppImportComment(LineList, ENUM_READ_FROM.FILE, _AsynWorker)

            Exit Sub

        Catch ex As Exception
            MessageBox.Show(ex.Message, meth, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

    End Sub


    ''' <summary>
    ''' Writes CSVFileLines to the given path, replacing any existing file, then sets its last write
    ''' time from Ticks and reads the stored time back into Ticks. Returns True only when all of
    ''' this finishes without an exception.
    ''' </summary>
    Public Function CreateCSVFileFromComment(_FullFileName As String) As Boolean

        Dim meth As String = String.Format("{0} - {1}", ConstClassName, "CreateCSVFileFromComment")

        CreateCSVFileFromComment = False

        Dim fs As FileStream = Nothing
        Dim sw As StreamWriter = Nothing

        Try

            fs = New FileStream(_FullFileName, FileMode.Create, FileAccess.Write)
            sw = New StreamWriter(fs)

            For Each Line As String In CSVFileLines
                sw.WriteLine(Line)
            Next

            ' The writer is closed before the timestamp is set; a flush happening afterwards would
            ' write to the file and change its last write time again.
            sw.Close()
            fs.Close()

            ' New DateTime(Ticks) has an unspecified kind, and SetLastWriteTimeUtc takes those
            ' ticks as UTC. This matches how Ticks was produced from LastWriteTimeUtc.
            Dim dt As New DateTime(Me.Ticks)
            File.SetLastWriteTimeUtc(_FullFileName, dt)


            ' Reading the time back stores the value the file system actually kept, which can be
            ' coarser than the requested ticks on some file systems.
            Dim CSVFile As New FileInfo(_FullFileName)
            CSVFile.LastWriteTimeUtc = dt
            Me.Ticks = CSVFile.LastWriteTimeUtc.ToUniversalTime.Ticks


            CreateCSVFileFromComment = True


        Catch ex As Exception
            MessageBox.Show(ex.Message, meth, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        Finally
            If (sw IsNot Nothing) Then
                sw.Close()
            End If
            If (fs IsNot Nothing) Then
                fs.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Filled only by the part-program constructor, when the import command is missing or a command
    ''' has the wrong type.
    ''' </summary>
    Public Property ErrorList As List(Of IXVIVANIppExport.ENUM_ERROR)

    Protected _FileName As String
    Public Property FileName As String
        Get
            Return _FileName
        End Get
        Set(value As String)
            _FileName = value
        End Set
    End Property

    Protected _FullFileName As String
    Public Property FullFileName As String
        Get
            Return _FullFileName
        End Get
        Set(value As String)
            _FullFileName = value
        End Set
    End Property

    Protected _Ticks As Long
    ''' <summary>
    ''' UTC tick count, taken either from the info record's "Ticks" value or from a source file's
    ''' last write time.
    ''' </summary>
    Public Property Ticks As Long
        Get
            Return _Ticks
        End Get
        Set(value As Long)
            _Ticks = value
        End Set
    End Property

    Protected _LineCount As Integer
    ''' <summary>
    ''' Set to -1 at the start of processing. In comment mode it then comes only from the info
    ''' record's "LineCount" value; in file mode it comes from the number of kept CSV lines (header
    ''' plus rows).
    ''' </summary>
    Public Property LineCount As Integer
        Get
            Return _LineCount
        End Get
        Set(value As Integer)
            _LineCount = value
        End Set
    End Property

    <Browsable(False)>
    Protected _IsPropertyMissingOnInfoComment As Boolean
    ''' <summary>
    ''' True when the info values were parsed but FullName, Ticks, LineCount or FeatureCount was
    ''' absent. It stays False if the values line did not match the header in field count.
    ''' </summary>
    Public Property IsPropertyMissingOnInfoComment As Boolean
        Get
            Return _IsPropertyMissingOnInfoComment
        End Get
        Set(value As Boolean)
            _IsPropertyMissingOnInfoComment = value
        End Set
    End Property

    Protected _FeatureCount As Integer
    Public Property FeatureCount As Integer
        Get
            Return _FeatureCount
        End Get
        Set(value As Integer)
            _FeatureCount = value
        End Set
    End Property


    Protected _HeaderFieldsLine As String
    Public Property HeaderFieldsLine As String
        Get
            Return _HeaderFieldsLine
        End Get
        Set(value As String)
            _HeaderFieldsLine = value
        End Set
    End Property


    Protected _HeaderField() As String
    ''' <summary>
    ''' Raw header columns split with the detected delimiter; row values are matched to keys by
    ''' their position in this array.
    ''' </summary>
    Public Property HeaderFields As String()
        Get
            Return _HeaderField
        End Get
        Set(value As String())
            _HeaderField = value
        End Set
    End Property

    Protected _HeaderFieldsTrimmedList As List(Of String)
    ''' <summary>
    ''' Trimmed copy of HeaderFields, used to find the column index of each number column during
    ''' culture detection.
    ''' </summary>
    Public Property HeaderFieldsTrimmedList As List(Of String)
        Get
            Return _HeaderFieldsTrimmedList
        End Get
        Set(value As List(Of String))
            _HeaderFieldsTrimmedList = value
        End Set
    End Property

    Protected _FeatureList As Dictionary(Of String, ClsFeature)
    ''' <summary>
    ''' Features keyed by their IPE.Name value; only rows with an empty Component.ID are added.
    ''' </summary>
    Public Property FeatureList As Dictionary(Of String, ClsFeature)
        Get
            Return _FeatureList
        End Get
        Set(value As Dictionary(Of String, ClsFeature))
            _FeatureList = value
        End Set
    End Property

    Protected _CSVFileDictionary As Dictionary(Of String, String)
    ''' <summary>
    ''' Info record from the first two comment lines: header names mapped to values, both trimmed.
    ''' </summary>
    Public Property CSVFileDictionary As Dictionary(Of String, String)
        Get
            Return _CSVFileDictionary
        End Get
        Set(value As Dictionary(Of String, String))
            _CSVFileDictionary = value
        End Set
    End Property

    Protected _CSVFileLines As List(Of String)
    ''' <summary>
    ''' Table header plus every data row in input order, including rows that were not added as
    ''' features; info lines are not included. This is the content CreateCSVFileFromComment writes.
    ''' </summary>
    Public Property CSVFileLines As List(Of String)
        Get
            Return _CSVFileLines
        End Get
        Set(value As List(Of String))
            _CSVFileLines = value
        End Set
    End Property

    <Browsable(False)>
    Protected _AsyncWorker As BackgroundWorker
    Public Property AsyncWorker As BackgroundWorker
        Get
            Return _AsyncWorker
        End Get
        Set(value As BackgroundWorker)
            _AsyncWorker = value
        End Set
    End Property


    ''' <summary>
    ''' Walks the lines once. In COMMENT mode the first two lines become the info record, the next
    ''' one is the table header and the rest are data rows; in FILE mode the first line is the
    ''' header. Returns True only if no exception reached the outer catch.
    ''' </summary>
    Private Function Process_TheIXVIVANIppImportComment(CommentLinesList As List(Of String),
                                                    EnumReadFrom As ENUM_READ_FROM,
                                                    _AsyncWorker As BackgroundWorker) As Boolean

        Dim meth As String = String.Format("{0} - {1}", ConstClassName, "Process_TheIXVIVANIppImportComment")
        Process_TheIXVIVANIppImportComment = False
        Dim KommentarZeile As String = String.Empty

        Try

            Dim Begin As Boolean = True
            Dim HeaderLine() As String = {}
            Dim PropertyLine() As String = {}
            Dim Delimiter As Char = ";"c
            Dim ProcessingLinesText As String

            ProcessingLinesText = My.Resources.Resources.ResourceManager.GetString("ReportProgress_ProcessingCommentLines")
            If String.IsNullOrEmpty(ProcessingLinesText) Then
                ProcessingLinesText = "Processing the comment lines"
            End If

            Dim StatusBarInfo As New ClsStatusBarInfo(CommentLinesList.Count, True, False)
            StatusBarInfo.Message = ProcessingLinesText & "..."
            StatusBarInfo.PGBMaximum = CommentLinesList.Count

            ' Reset so that a missing LineCount in the info record, or an error before the end in
            ' FILE mode, leaves -1.
            Me.LineCount = -1

            ' Einstellung treffen: normale oder amerikanischer Zahlen --> , oder .
            Dim ValueIsKnown As Boolean = False

            For Each KommentarZeile In CommentLinesList

                ' IndexOf returns the first matching index, so a line whose text repeats an
                ' earlier line gets that earlier index. In COMMENT mode a later copy of an info
                ' line is therefore handled as info again.
                Dim LineNumber As Integer = CommentLinesList.IndexOf(KommentarZeile)
                _AsyncWorker?.ReportProgress(LineNumber + 1, StatusBarInfo)

                Select Case _
                       EnumReadFrom


                    Case ENUM_READ_FROM.COMMENT

                        Select Case LineNumber

                            Case 0
                                HeaderLine = KommentarZeile.Split(";"c)
                                Continue For

                            Case 1
                                ' Dies sind die Werte
                                PropertyLine = KommentarZeile.Split(";"c)

                                ' On a field count mismatch, such as 4 header names but 3 values,
                                ' the info record is skipped entirely: CSVFileDictionary stays
                                ' empty and the info properties are not set.
                                If PropertyLine.Length <> HeaderLine.Length Then
                                    Continue For
                                End If

                                For HeaderIndex As Integer = 0 To HeaderLine.Length - 1

                                    ' A duplicate header name makes Add throw, which ends
                                    ' processing through the outer catch.
                                    CSVFileDictionary.Add(HeaderLine(HeaderIndex).Trim, PropertyLine(HeaderIndex).Trim)
                                Next

                                Me.IsPropertyMissingOnInfoComment = False

                                If (Me.CSVFileDictionary.ContainsKey("FullName")) Then
                                    Me.FullFileName = Me.CSVFileDictionary("FullName")
                                Else
                                    Me.IsPropertyMissingOnInfoComment = True
                                End If

                                If (Me.CSVFileDictionary.ContainsKey("Ticks")) Then
                                    ' CLng and CInt throw on non-numeric text, which also ends
                                    ' processing in the outer catch.
                                    Me.Ticks = CLng(CSVFileDictionary("Ticks"))
                                Else
                                    Me.IsPropertyMissingOnInfoComment = True
                                End If

                                If (Me.CSVFileDictionary.ContainsKey("LineCount")) Then
                                    Me.LineCount = CInt(CSVFileDictionary("LineCount"))
                                Else
                                    Me.IsPropertyMissingOnInfoComment = True
                                End If

                                If (Me.CSVFileDictionary.ContainsKey("FeatureCount")) Then
                                    Me.FeatureCount = CInt(CSVFileDictionary("FeatureCount"))
                                Else
                                    Me.IsPropertyMissingOnInfoComment = True
                                End If


                                Continue For

                        End Select
                    ' FILE mode lines, and COMMENT lines from index 2 on, fall through to the
                    ' table handling below.
                    Case Else

                End Select


                ' The first table line is the header and fixes the delimiter for all rows: ',' if
                ' a comma occurs before "PartSingle", otherwise ';'. For example,
                ' "IPE.Name,PartSingle" gives ',' while "IPE.Name;PartSingle" keeps ';'.
                If (Begin) Then

                    Begin = False
                    ' Zuerst trennen, welches Zeichen getrennt wurde
                    Dim PartSingleIndex As Integer

                    If KommentarZeile.Contains("PartSingle") Then
                        PartSingleIndex = KommentarZeile.IndexOf("PartSingle")
                        If (KommentarZeile.Substring(0, PartSingleIndex).Contains(",")) Then
                            Delimiter = ","c
                        End If
                    Else
                        ' A header without "PartSingle" stops processing, and the error message
                        ' then shows this line.
                        Throw New Exception("Can't examine separator from header line")
                    End If

                    _HeaderFieldsLine = KommentarZeile
                    _HeaderField = KommentarZeile.Split(Delimiter)

                    For ColumnIndex As Integer = 0 To HeaderFields.Count - 1

                        Me.HeaderFieldsTrimmedList.Add(HeaderFields(ColumnIndex).Trim)

                    Next

                    CSVFileLines.Add(KommentarZeile)

                    Continue For
                End If

                Dim ValueFieldsArrayString() As String = KommentarZeile.Split(Delimiter)

                Dim HeaderFieldsArrayLength As Integer = HeaderFields.Length
                Dim ValueFieldsArrayStringLength As Integer = ValueFieldsArrayString.Length

                ' Feststellen, welche KOmma- oder Punktseperator benutzt wird
                ' Muss nur einmal geprüft werden !

                If (ValueIsKnown = False) Then

                    Dim ListNumberValues As List(Of String) = New String() _
                        {
                            "IPE.Origin.X",
                            "IPE.Origin.Y",
                            "IPE.Origin.Z",
                            "IPE.MainAxis.X",
                            "IPE.MainAxis.Y",
                            "IPE.MainAxis.Z",
                            "IPE.AdditionalAxis.1",
                            "IPE.AdditionalAxis.2",
                            "IPE.AdditionalAxis.3",
                            "IPE.AdditionalAxis.4",
                            "IPE.AdditionalAxis.5",
                            "IPE.AdditionalAxis.6",
                            "IPE.Characteristic.1",
                            "IPE.Characteristic.2",
                            "IPE.Characteristic.3",
                            "IPE.Characteristic.4",
                            "IPE.Characteristic.5",
                            "IPE.Characteristic.6",
                            "IPE.Characteristic.7",
                            "TolAxisPosX.LowerToleranceValue",
                            "TolAxisPosY.LowerToleranceValue",
                            "TolAxisPosZ.LowerToleranceValue",
                            "TolAxisPosX.UpperToleranceValue",
                            "TolAxisPosY.UpperToleranceValue",
                            "TolAxisPosZ.UpperToleranceValue",
                            "TolCharacteristic1.LowerToleranceValue",
                            "TolCharacteristic2.LowerToleranceValue",
                            "TolCharacteristic3.LowerToleranceValue",
                            "TolCharacteristic4.LowerToleranceValue",
                            "TolCharacteristic5.LowerToleranceValue",
                            "TolCharacteristic6.LowerToleranceValue",
                            "TolCharacteristic1.UpperToleranceValue",
                            "TolCharacteristic2.UpperToleranceValue",
                            "TolCharacteristic3.UpperToleranceValue",
                            "TolCharacteristic4.UpperToleranceValue",
                            "TolCharacteristic5.UpperToleranceValue",
                            "TolCharacteristic6.UpperToleranceValue"
                        }.ToList
                    Dim ListNumberStringValues As List(Of String) = ValueFieldsArrayString.ToList
                    Dim ValueFieldToConvert As String = String.Empty

                    For Each ValueString As String In ListNumberValues

                        ValueString = ValueString.Trim
                        ' A listed column missing from the header gives index -1 and the array
                        ' access throws. Every column checked before a match is found must
                        ' therefore exist in the header and in the row.
                        Dim PropertyIndex As Integer = HeaderFieldsTrimmedList.IndexOf(ValueString)
                        ValueFieldToConvert = ValueFieldsArrayString(PropertyIndex)

                        If (String.IsNullOrEmpty(ValueFieldToConvert) = False) Then

                            If (ValueFieldToConvert.Contains(".")) Then
                                Trace.WriteLine("Process_TheIXVIVANIppImportComment - sValueFieldToConvert.Contains('.') " & ValueFieldToConvert & " in Field " & ValueString)
                                ' This sets a shared setting on IXVIVANIppExport, so every later
                                ' conversion that reads IXVIVANIppExport.CultureInfo uses this
                                ' culture, not only this import.
                                IXVIVANIppExport.CultureInfo = IXVIVANIppExport.CultureInfoEn
                                ValueIsKnown = True
                                Exit For
                            End If

                            If (ValueFieldToConvert.Contains(",")) Then
                                Trace.WriteLine("Process_TheIXVIVANIppImportComment - sValueFieldToConvert.Contains(',') " & ValueFieldToConvert & " in Field " & ValueString)
                                IXVIVANIppExport.CultureInfo = IXVIVANIppExport.CultureInfoDe
                                ValueIsKnown = True
                                Exit For
                            End If

                        End If

                    Next

                    If (ValueIsKnown) Then
                        Trace.WriteLine("Process_TheIXVIVANIppImportComment - CultureInfo : " & IXVIVANIppExport.CultureInfo.Name)
                    Else
                        Throw New Exception("Unkown separator on value: " & ValueFieldToConvert)
                    End If

                End If

                Dim CSVFileValues As New Dictionary(Of String, String)

                Dim sCSVFileProperty As String = String.Empty
                Dim sCSVFileValue As String = String.Empty
                ' Values are paired with header names by position. A row with fewer fields than
                ' the header throws and stops processing, while extra trailing fields are ignored.
                For PropertyIndex As Integer = 0 To HeaderFields.Length - 1

                    sCSVFileProperty = HeaderFields(PropertyIndex).Trim
                    sCSVFileValue = ValueFieldsArrayString(PropertyIndex).Trim
                    CSVFileValues.Add(sCSVFileProperty, sCSVFileValue)
                Next

                ' IPE.Name and Component.ID must be header columns; a missing one throws
                ' KeyNotFoundException and ends processing.
                sCSVFileValue = CSVFileValues("IPE.Name")

                ' Ein normales Merkmal ohne Component.ID
                If String.IsNullOrEmpty(CSVFileValues("Component.ID")) Then

                    'Hier wird das Merkmal angelegt:
                    Dim Ipp As New ClsFeature(CSVFileValues, KommentarZeile, Delimiter)

                    ' A repeated IPE.Name is reported here and the row is not added as a feature.
                    ' Processing continues, and the row still goes into CSVFileLines.
                    Try

                        ' Hier wird das Merkmal in die Liste eingetragen:
                        FeatureList.Add(sCSVFileValue, Ipp)
                    Catch ex As Exception
                        System.Windows.MessageBox.Show($"{ex.Message}{Environment.NewLine}{Environment.NewLine}{sCSVFileValue}", meth, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    End Try


                End If

                CSVFileLines.Add(KommentarZeile)

            Next

            ' Only FILE mode derives the counts from the parsed data: a header and three rows, one
            ' of them with a Component.ID, give LineCount 4 and FeatureCount 2. COMMENT mode keeps
            ' the counts from the info record.
            Select Case EnumReadFrom


                Case ENUM_READ_FROM.COMMENT
                Case ENUM_READ_FROM.FILE
                    Me.LineCount = CSVFileLines.Count
                    Me.FeatureCount = FeatureList.Count
            End Select


            Process_TheIXVIVANIppImportComment = True


        Catch ex As Exception
            ' The message shows the line that was being processed when the error occurred, and the
            ' function then returns False.
            MessageBox.Show($"{ex.Message}{Environment.NewLine}{Environment.NewLine}{KommentarZeile}", meth, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

    End Function

End Class

''' <summary>
''' Export settings stored with XmlSerializer; only public read/write properties take part.
''' </summary>
<Serializable>
Public Class IXVIVANIppSettings

    ''' <summary>
    ''' Field initializers run before this body, so the default name is already set and the path
    ''' becomes &lt;MyDocuments&gt;\IXVIVANIppExportFile.csv. When XmlSerializer deserializes, this
    ''' constructor runs first and the stored values then replace these defaults.
    ''' </summary>
    Public Sub New()
        _LastSelectedIXVIVANIppExportFile = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\" & DefaultIXVIVANIppExportFileName
    End Sub

    ''' <summary>
    ''' NonSerialized only affects formatter serialization. XmlSerializer still writes and reads the
    ''' public property DefaultIXVIVANIppExportFileName.
    ''' </summary>
    <NonSerialized>
    Protected _DefaultIXVIVANIppExportFileName As String = "IXVIVANIppExportFile.csv"
    Public Property DefaultIXVIVANIppExportFileName As String
        Get
            Return _DefaultIXVIVANIppExportFileName
        End Get
        Set(value As String)
            _DefaultIXVIVANIppExportFileName = value
        End Set
    End Property

    Protected _IsSilentExportFromDialog As Boolean
    Public Property IsSilentExportFromDialog As Boolean
        Get
            Return _IsSilentExportFromDialog
        End Get
        Set(value As Boolean)
            _IsSilentExportFromDialog = value
        End Set
    End Property

    Protected _LastSelectedIXVIVANIppExportFile As String
    Public Property LastSelectedIXVIVANIppExportFile As String
        Get
            Return _LastSelectedIXVIVANIppExportFile
        End Get
        Set(value As String)
            _LastSelectedIXVIVANIppExportFile = value
        End Set
    End Property

    Public Sub Save()
        Dim meth As String = "IXVIVANIppSettings - Save()"

        Try
            ' The target path comes from IXVIVANIppExport.SettingsFile, and a write failure is
            ' shown in a message box instead of being passed on.
            Me.XMLSerialize(IXVIVANIppExport.SettingsFile)

        Catch ex As Exception
            MessageBox.Show(ex.Message, meth, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Overwrites the given file. This method does not catch exceptions itself; called through
    ''' Save, they are reported there.
    ''' </summary>
    Sub XMLSerialize(Dateiname As String)
        Dim xmlserializer As New System.Xml.Serialization.XmlSerializer(GetType(IXVIVANIppSettings))
        Dim writer As New StreamWriter(Dateiname)

        xmlserializer.Serialize(writer, Me)
        writer.Flush()
        writer.Close()
    End Sub

    ''' <summary>
    ''' Returns a default-constructed instance when the name is empty, the file does not exist, or
    ''' deserialization throws.
    ''' </summary>
    Public Shared Function XmlDeserialize(Dateiname As String) As IXVIVANIppSettings
        XmlDeserialize = New IXVIVANIppSettings

        Dim xmlserializer As System.Xml.Serialization.XmlSerializer = Nothing
        Dim reader As StreamReader = Nothing

        Try

            If String.IsNullOrEmpty(Dateiname) Then
                Exit Function
            End If

            Dim mytype As Type = GetType(IXVIVANIppSettings)
            Dim kk = mytype.FullName

            xmlserializer = New System.Xml.Serialization.XmlSerializer(mytype)

            Dim fi As New FileInfo(Dateiname)

            If (fi.Exists) Then
                reader = New StreamReader(Dateiname)
                ' The Finally block runs after the return value is computed, so the reader is
                ' closed only after deserialization has finished.
                Return TryCast(xmlserializer.Deserialize(reader), IXVIVANIppSettings)
            End If

            Exit Function

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & Dateiname, "IXVIVANIppSettings  - XmlDeserialize()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        Finally
            xmlserializer = Nothing
            If (reader IsNot Nothing) Then
                reader.Close()
            End If

        End Try

    End Function



End Class
