Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports Common.BasisKlassen
Imports Common.CommonEnumerations
Imports Common.ProcessINSFile.ProcessINSFile
Imports ZalviRio.Feature

''' <summary>
''' The conversion the command line asks for: the input files are read with the CSV reader for
''' SelectedFirma into FeaturesInExecutionOrder, each CSV feature becomes an SDK feature in
''' IMMFeatureList, the rows are marked converted, and the SDK features are saved to BFCFileName.
''' </summary>
Partial Public Class ViewModel_MainWindow

    ''' <summary>
    ''' Starts the conversion on a BackgroundWorker; its progress goes to the status bar.
    ''' </summary>
    Public Sub ConvertToBFC()
        Dim I_FncName As String = String.Format("{0} - {1}", ConstClassName, "ConvertToBFC")
        Try
            Dim I_AsyncWorker As New BackgroundWorker With {.WorkerReportsProgress = True, .WorkerSupportsCancellation = True}
            AddHandler I_AsyncWorker.DoWork, AddressOf ConvertToBFC_DoWork
            AddHandler I_AsyncWorker.ProgressChanged, AddressOf ConvertToBFC_ProgressChanged
            AddHandler I_AsyncWorker.RunWorkerCompleted, AddressOf ConvertToBFC_RunWorkerCompleted
            Me.Cursor = Cursors.Wait
            Me.VM_StatusBar.ProgressBar.Visibility = Visibility.Visible
            I_AsyncWorker.RunWorkerAsync()
        Catch ex As Exception
            MessageBox.Show(ex.Message, I_FncName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    Private Sub ConvertToBFC_DoWork(sender As Object, e As DoWorkEventArgs)
        Dim I_AsyncWorker As BackgroundWorker = CType(sender, BackgroundWorker)

        ' Read every input file into one feature list, for the company given on the command line.
        Dim I_CSVSettings As New oCSVSettings With {.Firma = Me.SelectedFirma}
        Dim I_AllCSVFeatures As New ClsCSVFeatures(I_CSVSettings)
        For Each S_File As String In Me.InputFileList
            If I_AllCSVFeatures.Einlesen_CSVDatei(S_File, I_AllCSVFeatures, I_CSVSettings, ENUM_OPERATION.ViewFromNativeImportFile, I_AsyncWorker, e) = False Then
                Me.ExceptionsList.Add("Could not read " & S_File)
            End If
            If e.Cancel Then Return
        Next
        ' The readers leave Operation unset; only FBHE_AW/FBHL_AW put a file's features in execution order.
        I_AllCSVFeatures.Operation = ENUM_OPERATION.FBHE_AW
        I_AllCSVFeatures.Create_TheExecutionOrderedLists(I_AsyncWorker, e)
        If e.Cancel Then Return
        Me.FeaturesInExecutionOrder = I_AllCSVFeatures.AllCSVFeaturesAndOperationsInExecutionOrder

        ' One SDK feature per CSV feature; operations are not features and are left out.
        Dim I_IMMFeatureList As New List(Of IMMFeature)
        For Each I_ICSVFeature As ICSVFeature In Me.FeaturesInExecutionOrder
            Dim I_CSVFeature As ClsCSVFeature = TryCast(I_ICSVFeature, ClsCSVFeature)
            If I_CSVFeature Is Nothing Then Continue For
            Try
                I_IMMFeatureList.Add(New MMFeature(I_CSVFeature.ID, I_CSVFeature.CSVFeatureType,
                                                   New ZalviRio.Point.MGPointT(Of Double)(I_CSVFeature.dX, I_CSVFeature.dY, I_CSVFeature.dZ),
                                                   New ZalviRio.Math.MGVectorT(Of Double)(I_CSVFeature.dI, I_CSVFeature.dJ, I_CSVFeature.dK)))
            Catch ex As Exception
                Me.ExceptionsList.Add(I_CSVFeature.ID & ": " & ex.Message)
            End Try
        Next
        Me.IMMFeatureList = I_IMMFeatureList

        I_AsyncWorker.ReportProgress(0, New ClsStatusBarInfo With {.Message = "Convert", .PGBMaximum = Me.IMMFeatureList.Count})
        Me.VM_MMFeatures = New ViewModel_MMFeatures(Me.IMMFeatureList, I_AsyncWorker)
        Me.VM_ICSVFeatures = New ViewModel_ICSVFeatures(Me.IMMFeatureList, Me.FeaturesInExecutionOrder)

        MMFeatureTable.Save(Me.IMMFeatureList, Me.BFCFileName)
    End Sub

    Private Sub ConvertToBFC_ProgressChanged(sender As Object, e As ProgressChangedEventArgs)
        Dim I_StatusBarInfo As ClsStatusBarInfo = TryCast(e.UserState, ClsStatusBarInfo)
        If I_StatusBarInfo IsNot Nothing Then
            Me.VM_StatusBar.Hauptaktivität.Text = I_StatusBarInfo.Message
            Me.VM_StatusBar.ProgressBar.Maximum = I_StatusBarInfo.PGBMaximum
        End If
        Me.VM_StatusBar.ProgressBar.Value = e.ProgressPercentage
        Me.VM_StatusBar.Progress.Text = e.ProgressPercentage & " / " & Me.VM_StatusBar.ProgressBar.Maximum
    End Sub

    Private Sub ConvertToBFC_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs)
        Dim I_FncName As String = String.Format("{0} - {1}", ConstClassName, "ConvertToBFC")
        Me.Cursor = Cursors.Arrow
        Me.VM_StatusBar.ProgressBar.Visibility = Visibility.Hidden
        If e.Error IsNot Nothing Then
            Me.VM_StatusBar.Hauptaktivität.Text = e.Error.Message
            MessageBox.Show(e.Error.Message, I_FncName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        ElseIf e.Cancelled Then
            Me.VM_StatusBar.Hauptaktivität.Text = "Cancelled"
        Else
            Me.VM_StatusBar.Hauptaktivität.Text = Me.IMMFeatureList.Count & " features saved to " & Me.BFCFileName
        End If
        For Each S_Exception As String In Me.ExceptionsList
            Trace.WriteLine(S_Exception)
        Next
    End Sub

End Class
