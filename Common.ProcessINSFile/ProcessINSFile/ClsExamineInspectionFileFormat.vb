' Classifies a loaded inspection text file as one of the ENUM_CSVFILE_TYPE formats by looking for
' marker text in its first lines, and returns the number of leading header lines through a ByRef
' argument. The parameterised constructor keeps the caller's line list and runs the detection
' once, so InspectionFileType is fixed at construction. The parameterless constructor leaves the
' type at the enum's default value. Errors during detection are shown in a message box and are not
' rethrown.
Imports System.Windows
Imports Common.CommonEnumerations

Namespace ProcessINSFile
  ''' <summary>
  ''' Determines which input file is imported.
  ''' </summary>

  Public Class ClsExamineInspectionFileFormat

    Const ConstClassName As String = "ClsExamineInspectionFileFormat"

    ''' <summary>
    ''' Holds the same list instance the caller passed in; this class only reads it.
    ''' </summary>
    Private CSVFileLineList As List(Of String)
    Private _InspectionFileType As ENUM_CSVFILE_TYPE

    Public ReadOnly Property InspectionFileType As ENUM_CSVFILE_TYPE
      Get
        Return _InspectionFileType
      End Get
    End Property

    Public Sub New()

    End Sub

    ''' <summary>
    ''' _HeaderLinesCount is written only when a format is recognised; otherwise it keeps the value
    ''' the caller passed in.
    ''' </summary>
    Public Sub New(_CSVFileLineList As List(Of String), ByRef _HeaderLinesCount As Integer)
      Dim FunctionName As String = String.Format("{0} {1}", ConstClassName, "Sub New()")
      Try
        CSVFileLineList = _CSVFileLineList
        _InspectionFileType = FindInspectionFileType(_HeaderLinesCount)
      Catch ex As Exception
        MessageBox.Show(ex.Message, FunctionName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try

    End Sub

    ''' <summary>
    ''' There are at the moment four different CSV file formats. This function determines which one is openend and imported
    ''' and it determines the number of Header lines.
    ''' </summary>
    ''' <returns>ENUM_CSVFILE_TYPE</returns>
    Private Function FindInspectionFileType(ByRef _HeaderLinesCount As Integer) As ENUM_CSVFILE_TYPE
      ' Nothing gives the enum's zero value, and that value is returned when no rule below
      ' matches.
      Dim CSVFileType As ENUM_CSVFILE_TYPE = Nothing
      Dim FunctionName As String = String.Format("{0} {1}", ConstClassName, "FindInspectionFileType")
      Try
        ' An empty list makes Item(0) throw; the exception is caught below and the default type is
        ' returned.
        If CSVFileLineList.Item(0).StartsWith("MAP") Then
          'Felix-CSV
          _HeaderLinesCount = 10
          ' Count > 13 guards Item(13), so a MAP file with 13 or fewer lines goes straight to the
          ' GEO_PMP test; the header count of 10 applies to all three results of this branch.
          If CSVFileLineList.Count > 13 Then
            If CSVFileLineList.Item(13).StartsWith("VER") Then
              If CSVFileLineList.Item(13).Contains("MTA") Then
                CSVFileType = ENUM_CSVFILE_TYPE.LANROMEX_MTA
                Exit Try
              End If
            End If
          End If
          If CSVFileLineList.Item(0).Contains("GEO_PMP") Then
            CSVFileType = ENUM_CSVFILE_TYPE.LANROMEX_MTA
            Exit Try
          End If
          CSVFileType = ENUM_CSVFILE_TYPE.VDA_Felix 'Mit Trennung durch Tab & Komma //PMPa1mogl     8upper OkZyl     3   G37  Zyl(28)l;7,8;
        Else 'CSV vom Vision / NEON
          Dim Vision As Boolean = False
          Dim Katietype As Boolean = False
          If CSVFileLineList.Item(0).StartsWith("Program-Model:") Then
            Vision = True
          End If
          If CSVFileLineList.Item(0).StartsWith("Data of Measuring Points") Then
            Vision = True
            Katietype = True
          End If
          If Vision Then
            ' Check line 1 - 10
            For i = 1 To 10
              Dim LineText As String = CSVFileLineList.Item(i)

              If LineText.Contains("Part-No:") Then
                If Katietype Then
                  _HeaderLinesCount = 11
                  CSVFileType = ENUM_CSVFILE_TYPE.VISION_TEXT_FORDKATTIE
                Else
                  _HeaderLinesCount = 9
                  CSVFileType = ENUM_CSVFILE_TYPE.VISION_TEXT_FORDJUNIOR
                End If
                Exit Try
              ElseIf LineText.Contains("Assy No:") Then
                If Katietype Then
                  _HeaderLinesCount = 10
                  CSVFileType = ENUM_CSVFILE_TYPE.VISION_TEXT_VWKATTI 'VW-KATIE type
                Else
                  _HeaderLinesCount = 8
                  CSVFileType = ENUM_CSVFILE_TYPE.VISION_TEXT_VWJUNIOR 'VW-Junior type
                End If
                Exit Try
              End If
            Next i
          End If
        End If
      Catch ex As Exception
        MessageBox.Show(ex.Message, FunctionName, MessageBoxButton.OK, MessageBoxImage.Exclamation)

      End Try
      Return CSVFileType

    End Function

  End Class

End Namespace
