' Turns a delimited text file, already read into a list of lines, into feature objects, detecting
' the delimiter from the header line. The header is split on a semicolon, or on a comma when the
' semicolon yields one column. A header matching neither records an error status in
' AllCSVFeatures.StatusCSVImport and stops the import. Each later non-blank line is split with the
' same delimiter and paired with the header by Fill_Dictionary. The resulting feature gets the
' file names, reads its dictionary data, is passed to FindPCDTypeAndAssignAssociatedImage and is
' appended to AllCSVFeaturesAndOperations.
Option Explicit On
Option Strict Off

Imports Common.Resources.StringConverter
Imports Common.BasisKlassen
Imports Common.ProcessThePPCommands
Imports Common.CommonEnumerations
Imports Common.ProcessINSFile.ProcessINSFile
Imports IppDMSServiceLibraryNS.IppDmsNS
Imports System.ComponentModel
Imports System.Windows

Module Generic_CSV

    ''' <summary>
    ''' Returns False in two ways: a rejected header adds a status entry without any message box,
    ''' while an exception shows a message box. Features added before an exception remain in the
    ''' collection.
    ''' </summary>
    Public Function Einlesen(ByVal FI As IO.FileInfo,
                             ByVal al As List(Of String),
                             sLanguage As String,
                             ByRef AllCSVFeatures As ProcessINSFile.ClsCSVFeatures,
                             Optional ByVal i_AsyncWorker As BackgroundWorker = Nothing) As Boolean
        Einlesen = False
        Try

            Dim CSVSettings = AllCSVFeatures.CSVSettings

            Dim cTrennzeichen As Char
            Dim Localize = AllCSVFeatures.Localize

            Dim StatusBarInfo = New ClsStatusBarInfo
            StatusBarInfo.Message = String.Format("{0} {1}", Localize.Message.Activity_Read, FI.Name)
            StatusBarInfo.PGBMaximum = al.Count
            Dim i4ProgressBar As Integer

            If al.Count > 200 Then
                i4ProgressBar = CInt(al.Count / 100)
            End If

            Dim straher() As String = New String() {}
            Dim straus() As String
            Dim CSVFeature As ClsCSVFeature = Nothing

            For iZeile As Integer = 0 To al.Count - 1
                Trace.WriteLine("Einlesen_CSVDatei - Line: " & iZeile & " " & al.Item(iZeile))
                Trace.Flush()

                If Not i_AsyncWorker Is Nothing AndAlso i_AsyncWorker.IsBusy Then
                    StatusBarInfo.ProgressMessage = String.Format("{0} {1} {2}", iZeile + 1, Localize.Activity.Activity_Of, al.Count)
                    StatusBarInfo.ReportProgressAbsoluteInUpdateInterval(i_AsyncWorker, iZeile + 1, al.Count)
                End If

                If iZeile = 0 Then
                    ' Kopfzeile
                    cTrennzeichen = ";"
                    straher = al.Item(0).Split(cTrennzeichen)

                    If straher.Length = 1 Then
                        cTrennzeichen = ","
                        straher = al.Item(0).Split(cTrennzeichen)
                    End If

                    ' With neither delimiter the header stays a single column. A placeholder
                    ' feature named "Import", carrying line number 1, the file name and the raw
                    ' line, lets the status entry show what was rejected; it is not added to
                    ' AllCSVFeaturesAndOperations.
                    If straher.Length = 1 Then
                        CSVFeature = New ClsCSVFeature
                        CSVFeature.CSVFeatureName = "Import"
                        CSVFeature.LineNumberInCSVFile = iZeile + 1
                        CSVFeature.CSVFileName = FI.Name
                        CSVFeature.CSVInputLine = al.Item(0)

                        With AllCSVFeatures.StatusCSVImport
                            .Add(New clsStatusFeature(CSVFeature, ProcessINSFile.ENUM_STATUS.STATUS_ERROR,
                                                      ProcessINSFile.ENUM_STATUS_TYPE.STATUS_SELECTED_CSVFILE_DOESNOTMATCHSPECS,
                                                      "The selected File doesn't match with the specifications for GENERIC CSV files", "Generic_CSV - Einlesen()"))
                        End With

                        Return False
                    End If
                Else

                    ' Blank lines produce no feature but still count toward the progress total.
                    If Not String.IsNullOrWhiteSpace(al(iZeile)) Then
                        straus = al(iZeile).Split(cTrennzeichen)

                        CSVFeature = Fill_Dictionary(straher, straus, AllCSVFeatures)

                        ' hier wird das Feature in die ProcessFile Klasse eingetragen
                        If CSVFeature IsNot Nothing Then
                            CSVFeature.CSVFullFileName = FI.FullName
                            CSVFeature.CSVFileName = FI.Name
                            CSVFeature.Read_DataFromDictionary()
                            ' Called after the feature has read its dictionary data and before it
                            ' joins the shared collection.
                            AllCSVFeatures.FindPCDTypeAndAssignAssociatedImage(CSVFeature)

                            AllCSVFeatures.AllCSVFeaturesAndOperations.Add(CSVFeature)
                        End If
                    End If
                End If
            Next
            Einlesen = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module Generic_CSV - Einlesen()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Function

    ''' <summary>
    ''' Pairs each header column with the field at the same position. Example: headers ID;X;Y with
    ''' fields P1;10 give ID=P1 and X=10, while Y is left out because there is no third field. Empty
    ''' or repeated header names are skipped, and the first occurrence wins.
    ''' </summary>
    Private Function Fill_Dictionary(ByVal HeaderFields() As String,
                                     ByVal FeatureFields() As String,
                                     ByVal AllCSVFeatures As ProcessINSFile.ClsCSVFeatures) As ClsCSVFeature
        Fill_Dictionary = Nothing
        Dim sHeaderField As String
        Dim iA As Integer = -1

        Try
            Dim CSVFeature = New ClsCSVFeature(AllCSVFeatures)

            For Each sHeaderField In HeaderFields
                iA = iA + 1

                If Not String.IsNullOrEmpty(sHeaderField) AndAlso
                    Not CSVFeature.ImportDictionary.ContainsKey(sHeaderField) AndAlso
                    FeatureFields.Length > iA Then
                    CSVFeature.ImportDictionary.Add(sHeaderField, FeatureFields(iA))
                End If
            Next

            Fill_Dictionary = CSVFeature

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Fill_Dictionary - Einlesen()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

    End Function

End Module
