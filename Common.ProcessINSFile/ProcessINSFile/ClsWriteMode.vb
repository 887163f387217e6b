' Decides how a CSV feature is written, as an EINZELSCHRITT or ESF variant in optical or tactile
' form. The choice depends on the PCDLRN command and on whether a matching AvailableESF exists and
' is marked. The feature-based constructor does the evaluation and links the found AvailableESF to
' the feature. The OPR-based constructor and Read_WriteMode reuse that constructor and give one
' shared ClsWriteMode instance to the OPR's first feature and to the feature of every pair. The
' Is* properties only interpret IsWrittenAS.
Imports System.Windows
Imports PCDLRN

Namespace ProcessINSFile


  Public Class ClsWriteMode

#Region "Regionrs"
    ''' <summary>
    ''' Of these values, only ESF_TACTILE, ESF_OPTICAL, EINZELSCHRITT_TACTILE and
    ''' EINZELSCHRITT_OPTICAL are assigned in this class.
    ''' </summary>
    Public Enum ENUM_WRITTEN_AS
      ESF_TACTILE
      ESF_OPTICAL
      EINZELSCHRITT_TACTILE
      EINZELSCHRITT_OPTICAL
        EINZELSCHRITT_LASER
        Verzweigung
        PROFILE
        PCDAutoFEATURE
        PCDConstruction
        PCDFeature
        CSVType
        FDATAOrRMESSFormat
        POP_GridReturnPlaneList
        VCFilz_PublicStructure
    End Enum

#End Region ' Regions ================================================================================

#Region "Konstruktor"

    Public Sub New()

    End Sub

    ''' <summary>
    ''' The ESF lookup runs before the cmd check. So even when cmd is Nothing, the feature gets its
    ''' AvailableESFOptical link and IsWrittenAS keeps its EINZELSCHRITT_TACTILE default.
    ''' CSVFeature.Parent must be set, or the lookup throws and the error is shown.
    ''' </summary>
    Public Sub New(ByRef CSVFeature As ClsCSVFeature, ByVal cmd As Command)
      Try
        Dim CSVFeatures As ClsCSVFeatures = CSVFeature.Parent
        Dim MStrgName As String = CSVFeature.GetOriginalMessStrategyName


        ''do the optical and the tactile feture follow in calypso one after an other?
        If CSVFeatures.AvailableESFsOptical IsNot Nothing Then
          'set object reference
          Me.AvailableESFOpticalItem = CSVFeatures.AvailableESFsOptical.FindByMP(MStrgName)
          'set object reference
          CSVFeature.AvailableESFOptical = Me.AvailableESFOpticalItem
        End If

        If cmd Is Nothing Then Exit Sub

        'Opticalmodus gewählt?
        If VerifyIf.IsLaserFeature(cmd) OrElse VerifyIf.IsLaserProbeActive(cmd) Then

          ' A laser feature or an active laser probe starts as EINZELSCHRITT_OPTICAL. It becomes
          ' ESF_OPTICAL only if the found ESF is both available and marked optical.
          Me._IsWrittenAS = ENUM_WRITTEN_AS.EINZELSCHRITT_OPTICAL

          ' is the feature available as optical esf in calypso?
          If Me.AvailableESFOpticalItem IsNot Nothing AndAlso
           Me.AvailableESFOpticalItem.IsAvailableOptical AndAlso
           Me.AvailableESFOpticalItem.IsMarkedOptical Then
            Me._IsWrittenAS = ENUM_WRITTEN_AS.ESF_OPTICAL
          End If

        Else
          'Tasterbetrieb
          Me.IsWrittenAS = ENUM_WRITTEN_AS.EINZELSCHRITT_TACTILE

          ''is the feature available as taktile esf in calypso
          If Me.AvailableESFOpticalItem IsNot Nothing AndAlso
           Me.AvailableESFOpticalItem.IsAvailableTactile AndAlso
           Me.AvailableESFOpticalItem.IsMarkedTactile Then
            ' This mirrors the optical case: ESF_TACTILE needs the found ESF to be both available
            ' and marked tactile, otherwise EINZELSCHRITT_TACTILE stays.
            Me.IsWrittenAS = ENUM_WRITTEN_AS.ESF_TACTILE
          End If

        End If

        Dim tmp = CSVFeature.AvailableESFOptical

      Catch ex As Exception
        MessageBox.Show(ex.Message, "ClsWriteMode - New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try

    End Sub

    ''' <summary>
    ''' Copies the evaluated mode into this instance, then assigns this same object to the first
    ''' feature, to each pair's feature and to the OPR, so a later change to it is seen by all of
    ''' them.
    ''' </summary>
    Public Sub New(ByRef OPR As CSV_OPR, ByVal cmd As Command)
      Try
        ' Ersten CSVFeature holen, und als OPR aufsetzen
        Dim CSVFeature As ClsCSVFeature = OPR.CSVFeature
        ' Ausgewerteten Write-Mode in das OPR schreiben
        Dim evaluated As New ClsWriteMode(CSVFeature, cmd)
        Me.IsWrittenAS = evaluated.IsWrittenAS
        Me.AvailableESFOpticalItem = evaluated.AvailableESFOpticalItem
        CSVFeature.IsWrittenAs = Me
        ' und auf die weiteren Ansichten übertragen
        For Each pair In OPR.Pairs
          pair.CSVFeature.IsWrittenAs = CSVFeature.IsWrittenAs
        Next pair

        ' Write-Mode ins OPR schreiben
        OPR.IsWrittenAs = CSVFeature.IsWrittenAs
      Catch ex As Exception
        MessageBox.Show(ex.Message, "ClsWriteMode - New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try

    End Sub

#End Region ' Konstruktor ===============================================================================

#Region "Felder"

    ''' <summary>
    ''' Wenn neue verknüpfte optische ESF ist, hier das Element hinterlegt.
    ''' </summary>
    Public Property AvailableESFOpticalItem As AvailableESF = Nothing


    ''' <summary>
    ''' True for either ESF mode, optical or tactile.
    ''' </summary>
    Public ReadOnly Property IsESF As Boolean
      Get
        Dim lb As Boolean = False
        Select Case Me.IsWrittenAS
          Case ENUM_WRITTEN_AS.ESF_OPTICAL, ENUM_WRITTEN_AS.ESF_TACTILE
            lb = True
        End Select
        Return lb
      End Get
    End Property

    Public ReadOnly Property IsESFOptical As Boolean
      Get
        Dim lb As Boolean = False
        Select Case Me.IsWrittenAS
          Case ENUM_WRITTEN_AS.ESF_OPTICAL
            lb = True
        End Select
        Return lb
      End Get
    End Property

    Public ReadOnly Property IsESFTactile As Boolean
      Get
        Dim lb As Boolean = False
        Select Case Me.IsWrittenAS
          Case ENUM_WRITTEN_AS.ESF_TACTILE
            lb = True
        End Select
        Return lb
      End Get
    End Property

    ''' <summary>
    ''' Covers only the two EINZELSCHRITT values that the constructor sets, not EINZELSCHRITT_LASER.
    ''' </summary>
    Public ReadOnly Property IsEinzelschritte As Boolean
      Get
        Dim lb As Boolean = False
        Select Case Me.IsWrittenAS
          Case ENUM_WRITTEN_AS.EINZELSCHRITT_OPTICAL,
               ENUM_WRITTEN_AS.EINZELSCHRITT_TACTILE
            lb = True
        End Select
        Return lb
      End Get
    End Property

    ''' <summary>
    ''' This default remains whenever no command is given or the evaluation fails before a mode is
    ''' set.
    ''' </summary>
    Public Property IsWrittenAS As ENUM_WRITTEN_AS = ENUM_WRITTEN_AS.EINZELSCHRITT_TACTILE

#End Region ' Felder ================================================================================

#Region "Shared Methoden"

    ''' <summary>
    ''' Unlike the OPR constructor, this shares and returns the evaluated instance itself and leaves
    ''' OPR.IsWrittenAs as it was; on an exception it returns Nothing.
    ''' </summary>
    Public Shared Function Read_WriteMode(ByRef OPR As CSV_OPR, ByVal cmd As Command) As ClsWriteMode
      Try
        Dim result As ClsWriteMode = Nothing

        ' Ersten CSVFeature holen, und als OPR aufsetzen
        Dim CSVFeature As ClsCSVFeature = OPR.CSVFeature

        ' Ausgewerteten Write-Mode in das OPR schreiben
        CSVFeature.IsWrittenAs = New ClsWriteMode(CSVFeature, cmd)

        ' und auf die weiteren Ansichten übertragen
        For Each pair As oPair In OPR.Pairs
          pair.CSVFeature.IsWrittenAs = CSVFeature.IsWrittenAs
        Next pair

        result = CSVFeature.IsWrittenAs
        ' Ergebnis zurück
        Return result
      Catch ex As Exception
        MessageBox.Show(ex.Message, "ClsWriteMode - Read_WriteMode()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        Return Nothing
      End Try
    End Function

#End Region ' Shared Methoden ===========================================================================

  End Class

End Namespace
