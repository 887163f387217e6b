' Reads an IPP DMS plan file into a feature collection and can split measured features from the
' rest. Einlesen_FromIppDmsPlan records the file info and CSV settings on this instance and on the
' target collection. It then hands the parsing to ClsEinlesenIppDMS and returns that reader's
' result. FilterTheMeasuredFeatures decides whether to split by the company in CSVSettings, which
' the reading method assigns. Errors in either method are shown in a message box rather than
' rethrown.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports Common
Imports Common.BasisKlassen
Imports Common.CommonEnumerations
Imports Common.Localization.CSVConverterView.ViewModel
Imports Common.SerializableCommentClasses


Namespace ProcessINSFile
    Partial Public Class ClsCSVFeatures
        Inherits ObservableCollection(Of ClsCSVFeature)

#Region "Einlesen"

        Public Function Einlesen_FromIppDmsPlan(ByVal sInsDatei As String,
                                                ByRef locAllCSVFeatures As ClsCSVFeatures,
                                                ByVal CurrentCSVSettings As oCSVSettings,
                                                ByVal Operation As ENUM_OPERATION,
                                                Optional ByVal _AsyncWorker As BackgroundWorker = Nothing) As Boolean

            Dim sMethodeName As String = $"{ConstClassName} {NameOf(Einlesen_FromIppDmsPlan)}"


            ' Starts as False, so an exception caught below leaves the function reporting failure.
            Einlesen_FromIppDmsPlan = False

            Dim iCount As Integer

            Try
                ' The worker is kept on this instance and is also passed to the reader below.
                AsyncWorker = _AsyncWorker


                Dim FInfo = New IO.FileInfo(sInsDatei)

                ImportFileInfo = FInfo

                CSVFileHeader.FileName = FInfo.Name
                CSVSettings = CurrentCSVSettings
                ' Settings go onto both this instance and the target collection, because the
                ' reader receives locAllCSVFeatures, not this instance.
                locAllCSVFeatures.CSVSettings = CurrentCSVSettings

                Dim oClsStatusBarInfo As New ClsStatusBarInfo()
                oClsStatusBarInfo.Operation = Operation
                oClsStatusBarInfo.Message = $"{Localize.Activity.Activity_Read} {FInfo.Name}"
                oClsStatusBarInfo.HasAllDefined = True
                oClsStatusBarInfo.IsIndeterminate = False

                Trace.WriteLine("Einlesen_IppDmsPlan - Entry ----------------------------------------------------------")
                Trace.Flush()

                ' Lesen
                With New ClsEinlesenIppDMS(FInfo, locAllCSVFeatures, _AsyncWorker)
                    ' The reader's Boolean result is returned unchanged, and the Trace lines
                    ' before and after bracket this call.
                    Einlesen_FromIppDmsPlan = .Einlesen()
                End With

                Trace.WriteLine("Einlesen_FromIppDmsPlan Exit ----------------------------------------------------------")
                Trace.Flush()

            Catch ex As Exception
                MessageBox.Show(ex.Message & vbCrLf & vbCrLf & "Zeile " & iCount + 1, sMethodeName,
                MessageBoxButton.OK, MessageBoxImage.Exclamation)

            End Try

        End Function

        ''' <summary>
        ''' For IXMETRA, the features of AllCSVFeaturesAndOperations are split: measured ones are
        ''' appended to AllMeasuredFeatures without clearing it, and the rest are returned. For any
        ''' other company the argument is returned unchanged.
        ''' </summary>
        Public Function FilterTheMeasuredFeatures(allFeaturesAndOperations As ICSVFeatures) As ICSVFeatures

            Dim returnValue As ICSVFeatures = allFeaturesAndOperations

            Try
                ' Filled only in the IXMETRA branch; for other companies it stays unused.
                Dim nonMeasurableFeaturesAndOperations As New ICSVFeatures

                ' Any company other than IXMETRA falls through, with returnValue still holding the
                ' argument.
                Select Case Me.CSVSettings.Firma

                    Case ENUM_COMPANIES.IXMETRA

                        ' Teilen 
                        For Each oFeature As ICSVFeature In Me.AllCSVFeaturesAndOperations

                            If oFeature.IsMeasuredFeature Then
                                Me.AllMeasuredFeatures.Add(oFeature)
                            Else
                                nonMeasurableFeaturesAndOperations.Add(oFeature)
                            End If

                        Next oFeature

                        returnValue = nonMeasurableFeaturesAndOperations

                End Select


            Catch ex As Exception
                ' If an exception interrupts the loop, features already added to
                ' AllMeasuredFeatures stay there, and the original argument is returned because
                ' returnValue was never reassigned.
                MessageBox.Show(ex.Message, $"{NameOf(ClsCSVFeatures)} - {NameOf(FilterTheMeasuredFeatures)}()",
                  MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return returnValue

        End Function


#End Region

    End Class

End Namespace
