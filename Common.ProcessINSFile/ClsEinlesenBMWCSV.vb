' Reads a list of CSV text lines into feature objects. The first line is the header and fixes the
' field separator. Fill_Dictionary turns each later non-blank line into a header-name-to-value
' dictionary on a new ClsCSVFeature, which then parses itself. Parsed features go into the shared
' ClsCSVFeatures collection, and the operation types are also wrapped in CSV_OPR objects. Repeated
' IDs among non-measured features are gathered in DuplicateFeaturesList, and errors are shown in
' message boxes instead of being thrown to the caller.
Option Strict On
Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports Common.BasisKlassen
Imports Common.ProcessINSFile.ProcessINSFile


Public Class ClsEinlesenBMWCSV

#Region "Properties"

    Const ConstClassName As String = "ClsEinlesenBMWCSV"

    ''' <summary>
    ''' Replaced by a new empty list at the start of every Einlesen call, so it only holds the
    ''' duplicates found in the most recent read.
    ''' </summary>
    Private _DuplicateFeaturesList As List(Of ProcessINSFile.ICSVFeature)
    Public Property DuplicateFeaturesList As List(Of ProcessINSFile.ICSVFeature)
        Get
            Return _DuplicateFeaturesList
        End Get
        Set(value As List(Of ProcessINSFile.ICSVFeature))
            _DuplicateFeaturesList = value
        End Set
    End Property


#End Region

#Region "Einlesen"

    ''' <summary>
    ''' Einlesen der IXVIVAN CSV Datei
    ''' </summary>
    ''' <param name="i_AsyncWorker">Optional: für Progress</param>
    Public Function Einlesen(ByVal FI As FileInfo, ByVal al As List(Of String), ByRef AllCSVFeatures As ClsCSVFeatures, Optional ByVal i_AsyncWorker As BackgroundWorker = Nothing) As Boolean

        Dim erg As Boolean = False

        Dim MsgboxTitle As String = $"{ConstClassName} - {NameOf(Einlesen)}"


        Try
            ' Laden der Einstellungen
            Dim settings As oCSVSettings = AllCSVFeatures.CSVSettings

            Dim fsep As Char
            Dim Fields As String()

            Dim Loc As Common.Localization.CSVConverterView.ViewModel.Localize = AllCSVFeatures.Localize

            ' Statusbarinfo an Main senden
            Dim ASyncInfoMain As New ClsStatusBarInfo With {.Message = $"{Loc.Message.Activity_Read} {FI.Name}", .PGBMaximum = al.Count, .HasAllDefined = True, .IsIndeterminate = False}

            Dim UpdateInterval As Integer
            If al.Count > 200 Then UpdateInterval = CInt(al.Count / 100.0)
            Dim HeaderFields As String() = {}

            ' Keyed by feature ID and used only to detect repeats: Add on an existing key throws,
            ' and the catch below moves that feature into DuplicateFeaturesList.
            Dim TempCSVFeatureDict As Dictionary(Of String, ICSVFeature) = New Dictionary(Of String, ICSVFeature)

            DuplicateFeaturesList = New List(Of ProcessINSFile.ICSVFeature)

            Dim i As Integer
            ' With an empty list the loop does not run and the method returns True with nothing
            ' added.
            For i = 0 To al.Count - 1

                Trace.WriteLine("Einlesen_CSVDatei - Line: " & i & " " & al(i))
                Trace.Flush()

                'Verarbeiten der einzelnen Felder in der Detailbeschreibung:
                If Not i_AsyncWorker Is Nothing Then
                    ' Progress is reported only when a worker is passed and still busy; the count
                    ' starts at 1, e.g. index 4 of 50 lines reports 5 of 50 in the localized
                    ' wording.
                    If i_AsyncWorker.IsBusy = True Then
                        ASyncInfoMain.ProgressMessage = $"{(i + 1)} {Loc.Activity.Activity_Of} {al.Count}"
                        ASyncInfoMain.ReportProgressAbsoluteInUpdateInterval(i_AsyncWorker, i + 1, al.Count)
                    End If
                End If

                'add fields to header
                'dann fields zur mappingtabelle
                If i = 0 Then

                    ' Separator detection on the header: semicolon first, e.g. "ID;X;Y" gives
                    ' three fields; a header without semicolons is retried with commas, and one
                    ' with neither, including an empty first line, is rejected. The chosen
                    ' separator stays in fsep for every data line.
                    Dim an As String() = al.Item(0).Split(";"c)
                    fsep = ";"c

                    If an.Length = 1 Then
                        fsep = ","c
                        an = al.Item(0).Split(fsep)
                        If an.Length = 1 Then
                            Throw New Exception("The selected CSV File doesn't match with the IXVIVAN specifications")
                        End If
                    End If
                    HeaderFields = an
                Else
                    ' Blank data lines are skipped; the line number stored later is the list
                    ' index, so skipping does not shift the numbers of the lines after them.
                    If String.IsNullOrWhiteSpace(al.Item(i)) Then Continue For
                    Fields = al.Item(i).Split(fsep)

                    Dim f1 As ClsCSVFeature
                    ' Fill_Dictionary returns Nothing when it fails, e.g. when a row has fewer
                    ' fields than the header, and the throw below then aborts the whole read.
                    f1 = Fill_Dictionary(HeaderFields, Fields, AllCSVFeatures)

                    If f1 Is Nothing Then
                        Throw New Exception("CSVFeature IsNot Nothing")
                    End If

                    ' The feature gets the header line appended first and its own row second, so
                    ' both travel with it.
                    f1.CSVInputLines.Add(al(0))                            ' Abspeichern der Zeile in der CSV Datei
                    f1.CSVInputLines.Add(al(i))                            ' Abspeichern der Zeile in der CSV Datei

                    f1.ImportType = ENUM_IMPORT_FROM.BMWIPP

                    ' Nennelemente in der CSV Datei, die im IFR nicht gemessen werden - kein C-Nummer vergeben:
                    Dim AddFeature As ICSVFeature = Nothing
                    f1.CSVFullFileName = FI.FullName
                    f1.CSVFileName = FI.Name
                    f1.LineNumberInCSVFile = i
                    ' Features whose Read_DataFromDictionary returns False are dropped: they enter
                    ' no collection and are not checked for repeated IDs.
                    If f1.Read_DataFromDictionary = True Then
                        AllCSVFeatures.Add(f1)

                        'Für die einzelnen Feldarten werden hier die entsprechenden Operation Dictionary - Objekte "CSV_OPR befüllt:
                        Select Case f1.CSVFeatureType
                            ' These type codes are handled as operations: the feature is wrapped
                            ' in a CSV_OPR added to both allOPRCommands and
                            ' AllCSVFeaturesAndOperations, while every other type goes into
                            ' AllCSVFeaturesAndOperations itself; either way the feature is
                            ' already in AllCSVFeatures.
                            Case "SYM", "ABS", "SYP", "DIST", "SPT", "FRM"
                                Dim set1 As New CSV_OPR With {.CSVFeature = f1, .Name = f1.CSVFeatureName, .OperationType = f1.CSVFeatureType, .CSVFileName = f1.CSVFileName, .CSVFullFileName = f1.CSVFullFileName}
                                Dim TextpartsFromImportDict As Dictionary(Of String, String)
                                If Not f1.CSVFeatureType = "SYM" Then
                                    f1.Read_DataFromDictionary()
                                End If

                                ' The operation's operand list is built from the non-empty values
                                ' of all import fields whose names start with
                                ' CalculationNominalElement.Operand, upper-cased.
                                TextpartsFromImportDict = (From x In f1.ImportDictionary
                                                           Where x.Key.StartsWith("CalculationNominalElement.Operand") AndAlso
                                                       (Not String.IsNullOrEmpty(x.Value))).ToDictionary(Function(t) t.Key, Function(g) g.Value.ToUpper)

                                set1.Features = TextpartsFromImportDict.Values.ToList
                                set1.PCDFeatureTypePicture = f1.PCDFeatureTypePicture
                                AllCSVFeatures.allOPRCommands.Add(set1)
                                AllCSVFeatures.AllCSVFeaturesAndOperations.Add(set1)
                                AddFeature = set1
                            Case Else
                                AllCSVFeatures.AllCSVFeaturesAndOperations.Add(f1)
                                AddFeature = f1
                        End Select

                        Try
                            ' Only non-measured features are checked; a repeated ID is recorded
                            ' once in DuplicateFeaturesList, yet the feature remains in the
                            ' collections it was added to above.
                            If AddFeature.IsMeasuredFeature = False Then
                                TempCSVFeatureDict.Add(AddFeature.ID, AddFeature)
                            End If

                        Catch ex As Exception
                            If DuplicateFeaturesList.IndexOf(AddFeature) = -1 Then
                                DuplicateFeaturesList.Add(AddFeature)
                            End If
                        End Try
                    End If
                End If

            Next i
            ' Reached only when every line was processed; any exception skips this, shows a
            ' message and returns False, and features added before the failure stay in
            ' AllCSVFeatures.
            erg = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, MsgboxTitle, System.Windows.MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return erg

    End Function

    ''' <summary>
    ''' Pairs each header name with the value at the same column index of one row. Empty header
    ''' cells are skipped but still advance the index, values are trimmed and blank ones stored as
    ''' empty strings, and a repeated header name keeps only its first column. A non-empty
    ''' Component.ID value marks the feature as measured. On any error a message box is shown and
    ''' Nothing is returned.
    ''' </summary>
    Private Function Fill_Dictionary(ByVal HeaderFields() As String, ByVal FeatureFields() As String, ByVal AllCSVFeatures As ClsCSVFeatures) As ClsCSVFeature
        Dim f1 As ClsCSVFeature = Nothing
        Dim fields As String
        Dim i As Integer = -1

        'Zuordnung Name zu Feld:
        'Spalte, Zeile zu Name und Feld wird genommen, um daraus einen dict zu erzeugen
        Try

            Dim CF As New ClsCSVFeature(AllCSVFeatures)
            For Each fields In HeaderFields
                i += 1
                If Not String.IsNullOrEmpty(fields) Then
                    fields = fields.Trim
                    If Not CF.ImportDictionary.ContainsKey(fields) Then
                        Dim value As String = FeatureFields(i).Trim
                        If String.IsNullOrWhiteSpace(value) Then
                            value = String.Empty
                        End If

                        CF.ImportDictionary.Add(fields, value)
                        If String.Equals(fields, "Component.ID") Then
                            If Not String.IsNullOrEmpty(value) Then
                                CF.IsIXVIVANMeasuredFeature = True
                            End If
                        End If
                    End If
                End If
            Next fields

            f1 = CF

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module IXVIVAN_CSV - Fill_Dictionary()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return f1

    End Function

#End Region

End Class
