' Moves the insertion point of a part program's command list according to CSV settings and returns
' the command that is then current. The caller states whether a feature or a dimension is being
' inserted. That choice selects which mode and anchor label are read from the settings. Errors are
' shown in a message box and give Nothing.
Imports System.Windows
Imports System.Windows.Interop

Imports PCDLRN

Imports Common.CommonEnumerations
Namespace ProcessINSFile
Public Class PositionCursor

    Public Shared Function BasedOnSettings(ByRef cmds As Commands, CSVSettings As oCSVSettings, ForCommandType As ENUM_FOR) As Command
        Dim r As Command = Nothing
        Try

            Dim cmdCurrentCommand As Command = cmds.CurrentCommand
            Dim cmdLastCommand As Command = cmds.LastCommand
            Dim mode As oCSVSettings.ENUM_INSERTATMODE
            Dim cmdAfterCmd As Command = Nothing
            ' Every company branch assigns the same InsertAtMode, so feature placement does not
            ' depend on the company. Other ENUM_FOR values leave mode at its default and no anchor
            ' command.
            Select Case ForCommandType
                Case ENUM_FOR.FEATURE
                    Select Case CSVSettings.Firma
                        Case ENUM_COMPANIES.IXVIVAN
                            mode = CSVSettings.InsertAtMode
                        Case ENUM_COMPANIES.VALVIVIA, ENUM_COMPANIES.VW, ENUM_COMPANIES.VALVIVIA_IAM
                            mode = CSVSettings.InsertAtMode
                        Case ENUM_COMPANIES.BEARBEITUNG_SOLVANO, ENUM_COMPANIES.IXTENEX, ENUM_COMPANIES.MIRABEX
                            mode = CSVSettings.InsertAtMode
                        Case Else
                            mode = CSVSettings.InsertAtMode
                    End Select
                    cmdAfterCmd = cmds.Item(CSVSettings.InsertAtLabel)
                Case ENUM_FOR.DIMENSION
                    mode = CSVSettings.DimensionWriteAtMode
                    cmdAfterCmd = cmds.Item(CSVSettings.DimensionsInsertAtLabel)
            End Select
            Select Case mode
                Case oCSVSettings.ENUM_INSERTATMODE.CURSOR
                    cmds.InsertionPointAfter(cmdCurrentCommand)
                Case oCSVSettings.ENUM_INSERTATMODE.END_OF_PARTPROGRAM
                    cmds.InsertionPointAfter(cmdLastCommand)
                Case oCSVSettings.ENUM_INSERTATMODE.ID
                    ' In ID mode, Prev() is called on the labelled command before it is passed as
                    ' the anchor. If the label isn't found, insertion falls back to after the last
                    ' command.
                    If cmdAfterCmd Is Nothing = False Then
                        cmdAfterCmd.Prev()
                        cmds.InsertionPointAfter(cmdAfterCmd)
                    Else
                        cmds.InsertionPointAfter(cmdLastCommand)
                    End If
            End Select
            ' Read after repositioning, so the caller gets the current command as it stands after
            ' the move.
            r = cmds.CurrentCommand
        Catch ex As Exception
            MessageBox.Show(ex.Message, "PositionCursor - BasedOnSettings()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return r
    End Function

    Public Enum ENUM_FOR
        FEATURE
        DIMENSION
        CosmeticAlloutputCommands
        FRMFeatureForProfileDimension_IXVIVAN
        GeoMeasFeatureFor_PIT
        LABEL
        TraceField
        VALUE
    End Enum
End Class
End Namespace
