Imports System.Windows
Imports Common.CommonEnumerations

Namespace ProcessINSFile
  ''' <summary>
  ''' Reads the header information from the CSVfiles into the class ClsCSVFeatures.
  ''' </summary>

  Public Class ClsReadHeaderInformation

    Const ConstClassName As String = "ClsReadHeaderInformation"

    ''' <summary>
    ''' These references come from the ClsCSVFeatures given to the constructor; FordsOldAssemblyIDs
    ''' and CSVPlanName are reached through CSVFeatures.
    ''' </summary>
    ReadOnly CSVFeatures As ClsCSVFeatures
    ReadOnly CSVSettings As oCSVSettings
    ReadOnly CSVFileType As ClsExamineInspectionFileFormat
    ReadOnly CSVFileLineList As List(Of String)          ' Loaded lines from the CSV file
    ''' <summary>
    ''' Taken from CSVFeatures.CSVFileHeader in the constructor; the header values parsed below are
    ''' written to this field.
    ''' </summary>
    Private CSVFileHeader As oCSVFileHeader

    Public Sub New()

    End Sub

    Public Sub New(ByRef _CSVFeatures As ClsCSVFeatures,
                   _CSVFileLineList As List(Of String))
      Dim FunctionName As String = String.Format("{0} {1}",
                                                 ConstClassName, "Sub New()")
      Try
        CSVFeatures = _CSVFeatures
        CSVSettings = Me.CSVFeatures.CSVSettings
        CSVFileType = Me.CSVFeatures.CSVFileType
        CSVFileHeader = Me.CSVFeatures.CSVFileHeader
        CSVFileLineList = _CSVFileLineList
      Catch ex As Exception
        MessageBox.Show(ex.Message, FunctionName,
                        MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try

    End Sub

    ''' <summary>
    ''' Extracts the information from the text file. This measuring plan infought and features defined.
    ''' </summary>
    ''' <param name="locAllCSVFeatures">The NEW measuring features based on the CSVFiel ready to be merged into the AvailableCSVFeatures</param>
    ''' <param name="locListOfCSVFeat">All csvfeatures written to the INS file</param>
    ''' <returns>True - success</returns>
    Public Function ReadHeaderInformation(ByRef locAllCSVFeatures As ClsCSVFeatures,
                                          ByRef locListOfCSVFeat As List(Of ClsCSVFeature),
                                          ByRef AllCSVFeaturesAndOperations As ICSVFeatures,
                                          HeaderLinesCount As Integer,
                                          FI As IO.FileInfo) As Boolean
      ' The function-name value is only a flag for the line-0 data-row case. The value actually
      ' returned is ValidPlan, which is True unless an exception is caught.
      ReadHeaderInformation = Nothing
      Dim ValidPlan As Boolean = False
      Dim FunctionName As String = String.Format("{0} {1}", ConstClassName, "ReadHeaderInformation")
      Try
        ValidPlan = True
        ' With HeaderLinesCount 0 the loop does nothing and the result is True.
        For LineNr = 0 To HeaderLinesCount - 1
          Dim NewOneLine As String = CSVFileLineList(LineNr)

          If LineNr = 0 Then
            Dim SplitLine As String() = NewOneLine.Split(","c)
            Select Case SplitLine.Length
              Case 7 'Common
                ReadHeaderInformation = True
              Case 4 'Lanromex
                ReadHeaderInformation = True
            End Select
          End If
          If ReadHeaderInformation Then
            Dim locCurrentCSVFeature As New ClsCSVFeature
            locCurrentCSVFeature.CSVInputLine = NewOneLine
            ' For LANROMEX the raw line is replaced by the parsed feature, which may be Nothing;
            ' for other companies the feature keeps only the raw input line.
            Select Case CSVSettings.Firma

              Case ENUM_COMPANIES.LANROMEX
                locCurrentCSVFeature = ClsCSVFeatures.ProcessTheLanromexTXTFiles(locCurrentCSVFeature)
              Case Else ' Other Companies

            End Select
            If locCurrentCSVFeature IsNot Nothing Then
              locCurrentCSVFeature.CSVFileName = FI.Name
              locCurrentCSVFeature.CSVFullFileName = FI.FullName
              locAllCSVFeatures.Add(locCurrentCSVFeature)
              locListOfCSVFeat.Add(locCurrentCSVFeature)
              locCurrentCSVFeature.RowIndexInGrid = locAllCSVFeatures.Count

              locCurrentCSVFeature.LineNumberInCSVFile = LineNr + 1
              AllCSVFeaturesAndOperations.Add(locCurrentCSVFeature)
            End If
            ValidPlan = True
            ' Leaves the loop after the first data row, so no header values are read from such a
            ' file.
            Exit Try
          Else
            If LineNr < HeaderLinesCount Then
              ' Every header line is kept verbatim in CSVHeaderLinesList, whatever the company.
              locAllCSVFeatures.CSVHeaderLinesList.Add(NewOneLine)
              Select Case CSVSettings.Firma
                Case ENUM_COMPANIES.VW,
                     ENUM_COMPANIES.VW_JALNORA,
                     ENUM_COMPANIES.VW_VISION

                  ' For MELLETOR the plan name is the second space-separated token of line index
                  ' 7; "Plan ABC" gives "ABC". Nothing is set when the header has 7 or fewer
                  ' lines.
                  If LineNr = 7 Then
                    Dim locSplitLine() As String = NewOneLine.Split(" "c)
                    If locSplitLine.Length > 1 Then
                      CSVFileHeader.Inspectionplan = locSplitLine(1)
                    End If
                  End If

                Case ENUM_COMPANIES.LANROMEX

                  ' Each marker split takes the untrimmed text after the marker up to any repeat
                  ' of it; "Program-Model: X1" stores " X1". Contains guarantees that index 1
                  ' exists.
                  If NewOneLine.Contains("Program-Model:") Then
                    Dim locSplit() As String = {"Program-Model:"}
                    Dim locSplitlines() As String = NewOneLine.Split(locSplit, System.StringSplitOptions.None)
                    CSVFileHeader.LanromexProgramModel = locSplitlines(1)
                  End If

                  If NewOneLine.Contains("DATUM:") Then
                    Dim locSplit() As String = {"DATUM:"}
                    Dim locSplitlines() As String = NewOneLine.Split(locSplit, System.StringSplitOptions.None)
                    CSVFileHeader.DATUM = locSplitlines(1)
                  End If

                  ' By standard format
                  If NewOneLine.Contains("Date:") Then
                    ' A line holding both "DATUM:" and "Date:" ends with the "Date:" value,
                    ' because this check runs second.
                    Dim locSplit() As String = {"Date:"}
                    Dim locSplitlines() As String = NewOneLine.Split(locSplit, System.StringSplitOptions.None)
                    CSVFileHeader.DATUM = locSplitlines(1)
                  End If

                  If NewOneLine.Contains("Assy-No:") Then
                    Dim locSplit() As String = {"Assy-No:"}
                    Dim locSplitlines() As String = NewOneLine.Split(locSplit, System.StringSplitOptions.None)
                    ' Only this value is trimmed; "Assy-No:  123A " gives "123A", which is then
                    ' prefix-matched against each entry of FordsOldAssemblyIDs.
                    CSVFileHeader.LanromexAssemblyNo = locSplitlines(1).Trim()

                    Trace.WriteLine("Assy-No: " & CSVFileHeader.LanromexAssemblyNo)
                    ' Reset before the prefix search so the flag reflects only this assembly
                    ' number; the first matching prefix sets it to True.
                    CSVFileHeader.LanromexIsOldAssembly = False


                    ' Old assemblys ending with an 'A' or with numbers '000'
                    For j As Integer = 0 To CSVFeatures.FordsOldAssemblyIDs.Length - 1
                      Dim tmpID As String = CSVFeatures.FordsOldAssemblyIDs(j)
                      If CSVFileHeader.LanromexAssemblyNo.StartsWith(tmpID) Then
                        CSVFileHeader.LanromexIsOldAssembly = True
                        Exit For
                      End If
                    Next j
                    Trace.WriteLine("LanromexIsOldAssembly: " & CSVFileHeader.LanromexIsOldAssembly)
                  End If

                  If NewOneLine.Contains("Part-No:") Then
                    Dim locSplit() As String = {"Part-No:"}
                    Dim locSplitlines() As String = NewOneLine.Split(locSplit, System.StringSplitOptions.None)
                    CSVFileHeader.LanromexPartNo = locSplitlines(1)
                  End If

                  If NewOneLine.Contains("Part Name:") Then
                    Dim locSplit() As String = {"Part Name:"}
                    Dim locSplitlines() As String = NewOneLine.Split(locSplit, System.StringSplitOptions.None)
                    CSVFileHeader.LanromexPartName = locSplitlines(1)
                  End If

                Case Else
                  'Schauen ob das heir nicht besser aufgehoben wäre
                  If LineNr = 3 Then
                    Dim locSplit() As String = NewOneLine.Split("S"c)
                    ' For all other companies, reaching line index 3 sets CSVPlanName to a fixed
                    ' text.
                    CSVFeatures.CSVPlanName = "Test"
                  End If

              End Select
            End If
          End If


        Next LineNr

      Catch ex As Exception
        ValidPlan = False
        MessageBox.Show(ex.Message, FunctionName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try

      Return ValidPlan

    End Function

  End Class

End Namespace
