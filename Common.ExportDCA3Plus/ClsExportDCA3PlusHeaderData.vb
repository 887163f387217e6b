' Reads the header lines of an inspection file, up to the first line that starts with twenty '='
' characters, and copies them into an export list while pulling out labelled values such as
' program model, date, part and assembly data. It then appends a comma-joined row of column
' headings and an '=' underline of the same length. The heading row gets three extra columns when
' an "Assy No:" line was found. All of this runs in the constructor. Errors are shown in a warning
' message box rather than thrown, so properties may be left only partly filled.
Option Strict On

Imports System.Windows

Public Class ClsExportDCA3PlusHeaderData
#Region "Declarations"
    Private Const ConstClassName As String = NameOf(ClsExportDCA3PlusHeaderData)

    ''' <summary>
    ''' Minimum widths for right-aligning each heading; PadLeft never shortens text longer than
    ''' these widths.
    ''' </summary>
    Private Const WidthLabelColumn = 12
    Private Const WidthTypeColumn = 16
    Private Const WidthPosColumn = 10
    Private Const WidthDirColumn = 7
    Private Const WidthLevelsColumn = 8
    Private Const WidthPartNumberColumn = 26
    Private Const WidthPartNameColumn = 36
    Private Const WidthFuncAreaColumn = 37
#End Region

#Region "Properties"
    Private ReadOnly InspectionFileContent As List(Of String)
    Public ReadOnly Property ProgrammModel As String
    Public ReadOnly Property DateAndTime As String
    Public ReadOnly Property PartNo As String
    Public ReadOnly Property PartName As String
    Public ReadOnly Property PartVersRev As String
    Public ReadOnly Property AssyName As String
    Public ReadOnly Property AssyVersRev As String
    Public ReadOnly Property HeaderLinesToExport As List(Of String)
    Public ReadOnly Property IsAssemblyPresent As Boolean

#End Region

#Region "Constructor"
    Public Sub New(_InspectionFileContent As List(Of String))
        Dim MethodName As String = $"{ConstClassName} - Sub New()"

        Try
            Me.InspectionFileContent = _InspectionFileContent
            ' The export list starts with a title line and a blank line, ahead of the copied
            ' header lines.
            _HeaderLinesToExport = New List(Of String) From {
                "Data of Measuring Points",
                String.Empty
                }
            For Each line As String In InspectionFileContent
                If line.StartsWith("====================") Then
                    ' Drops the line added just before the separator. If the separator is the very
                    ' first line, this drops the seeded blank line instead. Without a separator
                    ' nothing is dropped.
                    HeaderLinesToExport.RemoveAt(HeaderLinesToExport.Count - 1)
                    Exit For
                End If

                HeaderLinesToExport.Add(line)

                If line.StartsWith("Program-Model:") Then
                    ' Replace removes every occurrence of the label, not just the prefix, and Trim
                    ' strips the padding, so "Program-Model:  X1 " becomes "X1".
                    _ProgrammModel = line.Replace("Program-Model:", "").Trim
                End If

                If line.StartsWith("Date:") Then
                    _DateAndTime = line.Replace("Date:", "").Trim
                End If

                If line.StartsWith("Part-No:") Then
                    _PartNo = line.Replace("Part-No:", "").Trim
                End If

                If line.StartsWith("Part Vers/Rev:") Then
                    _PartVersRev = line.Replace("Part Vers/Rev:", "").Trim
                End If

                If line.StartsWith("Part Name:") Then
                    _PartName = line.Replace("Part Name:", "").Trim
                End If

                If line.StartsWith("Assy No:") Then
                    _AssyName = line.Replace("Assy No:", "").Trim
                    ' Only this label sets the flag that adds the three assembly columns below.
                    _IsAssemblyPresent = True
                End If

                If line.StartsWith("Assy Vers/Rev:") Then
                    _AssyVersRev = line.Replace("Assy Vers/Rev:", "").Trim
                End If
            Next

            Dim headerList As New List(Of String) From
                {
                "Label".PadLeft(WidthLabelColumn),
                "Type".PadLeft(WidthTypeColumn),
                "X-Pos".PadLeft(WidthPosColumn),
                "Y-Pos".PadLeft(WidthPosColumn),
                "Z-Pos".PadLeft(WidthPosColumn),
                "X-Dir".PadLeft(WidthDirColumn),
                "Y-Dir".PadLeft(WidthDirColumn),
                "Z-Dir".PadLeft(WidthDirColumn),
                "Levels".PadLeft(WidthLevelsColumn)
                }
            If IsAssemblyPresent Then
                headerList.Add("PartNumber".PadLeft(WidthPartNumberColumn))
                headerList.Add("PartName".PadLeft(WidthPartNameColumn))
                headerList.Add("Func.Area".PadLeft(WidthFuncAreaColumn))
            End If
            ' Without assembly the row is 12+16+3×10+3×7+8 = 87 characters plus 8 commas, giving
            ' 95; with assembly it adds 26+36+37 plus 3 commas, giving 197.
            Dim head As String = String.Join(",", headerList)
            HeaderLinesToExport.Add(head)

            Dim underline As String = String.Empty.PadLeft(head.Length, "="c)
            HeaderLinesToExport.Add(underline)

        Catch ex As Exception
            ' The exception is not rethrown, so the caller gets an object even after a failure.
            MessageBox.Show(ex.Message,
                            MethodName,
                            MessageBoxButton.OK,
                            MessageBoxImage.Warning)
        End Try
    End Sub

#End Region

End Class
