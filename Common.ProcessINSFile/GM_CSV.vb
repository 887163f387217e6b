' Turns a comma-separated file, already read into a list of lines, into feature objects. The first
' line is the header, and each later non-blank line is split on commas and handed with the header
' to Fill_Dictionary. Fill_Dictionary maps header names to values by column position in a new
' ClsCSVFeature. Einlesen then stamps the file names on that feature, has it read its dictionary
' data and appends it to AllCSVFeatures.AllCSVFeaturesAndOperations, reporting progress per line
' to an optional BackgroundWorker.
Option Explicit On
Option Strict Off

Imports Common.Resources.StringConverter
Imports Common.BasisKlassen
Imports Common.ProcessThePPCommands
Imports Common.CommonEnumerations
Imports Common.ProcessINSFile.ProcessINSFile
Imports IppDMSServiceLibraryNS.IppDmsNS
Imports IppDMSServiceLibraryNS.Interfaces
Imports System.ComponentModel
Imports System.Windows

Module GM_CSV

    ''' <summary>
    ''' Returns True only when every line has been processed. A header without a comma, or any
    ''' exception, lands in the Catch, which shows a message box and leaves the result False;
    ''' features added before the failure stay in the collection.
    ''' </summary>
    Public Function Einlesen(ByVal FI As IO.FileInfo,
                             ByVal al As List(Of String),
                             sLanguage As String,
                             ByRef AllCSVFeatures As ProcessINSFile.ClsCSVFeatures,
                             Optional ByVal i_AsyncWorker As BackgroundWorker = Nothing) As Boolean
        Einlesen = False
        Try

            Dim CSVSettings = AllCSVFeatures.CSVSettings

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
            Dim CSVFeature As ClsCSVFeature

            For iZeile As Integer = 0 To al.Count - 1
                Trace.WriteLine("Einlesen_CSVDatei - Line: " & iZeile & " " & al.Item(iZeile))
                Trace.Flush()

                If Not i_AsyncWorker Is Nothing AndAlso i_AsyncWorker.IsBusy Then
                    StatusBarInfo.ProgressMessage = String.Format("{0} {1} {2}", iZeile + 1, Localize.Activity.Activity_Of, al.Count)
                    StatusBarInfo.ReportProgressAbsoluteInUpdateInterval(i_AsyncWorker, iZeile + 1, al.Count)
                End If

                If iZeile = 0 Then
                    ' The header array is kept for all later lines, so every data line is
                    ' interpreted against these column names.
                    straher = al.Item(0).Split(",")

                    ' A header containing no comma splits into a single element, so the file is
                    ' rejected before any feature is built.
                    If straher.Length = 1 Then
                        Throw New Exception("The selected CSV File doesn't match with the CM specifications")
                    End If
                Else
                    ' Blank lines produce no feature but still count toward the progress total.
                    If Not String.IsNullOrWhiteSpace(al(iZeile)) Then
                        ' Split does not honour quotes, so values are paired with headers purely
                        ' by comma position.
                        straus = al(iZeile).Split(",")
                        CSVFeature = Fill_Dictionary(straher, straus, AllCSVFeatures)

                        ' hier wird das Feature in die ProcessFile Klasse eingetragen
                        If CSVFeature IsNot Nothing Then
                            CSVFeature.CSVFullFileName = FI.FullName
                            CSVFeature.CSVFileName = FI.Name
                            ' Runs only after the dictionary is filled and the file names are set
                            ' on the feature.
                            CSVFeature.Read_DataFromDictionary()

                            AllCSVFeatures.AllCSVFeaturesAndOperations.Add(CSVFeature)

                            If CSVFeature.TorlaRiaIDAttributes IsNot Nothing Then

                                Dim eStatus = CSVFeature.TorlaRiaIDAttributes.FeatureStatus

                            End If
                        End If
                    End If
                End If
            Next
            Einlesen = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module GM_CSV - Einlesen()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Function

    ''' <summary>
    ''' Pairs header column i with field i. Example: headers A,B,,A,C with fields 1,2,3,4 give A=1
    ''' and B=2, because the empty header is skipped, the second A is ignored so the first wins, and
    ''' C has no field at index 4. Returns Nothing only when an exception occurs, after showing it.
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
