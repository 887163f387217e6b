' Builds the lines of a semicolon-separated export from the measured features of the active part
' program. The constructor loads settings from an XML file and records the output file, the part
' program and the application. ExportToIXVIVANIpp drives a run: for a silent export it first reads
' the header assignments through Process_IXVIVANIppHeader. It then takes the feature definitions
' from an embedded inspection-file comment, or from a CSV file described in a comment, using a
' cached copy in the roaming directory where one matches. Finally it hands each feature to
' Process_IXVIVANIppFeature, which measures it, fills its fields and appends a line to
' CSVLinesForExport. WriteIXVIVANIppHeader inserts the header block that the header check later
' walks.
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports Common.BasisKlassen
Imports Common.Math.WAI
Imports Common.PCDWrapper
Imports Common.SerializableCommentClasses.IPP_DMS
Imports Common.WPFMessageBox
Imports Common.Math
Imports System.Windows
Imports Common.Presentation
Imports PCDLRN

''' <summary>
''' Derives from ViewModelBase but declares its own PropertyChanged event, which is raised only
''' through the OnPropertyChanged at the end of this class; the property setters below depend on
''' that helper for bindings to update.
''' </summary>
Public Class IXVIVANIppExport

    Inherits ViewModelBase
    Implements INotifyPropertyChanged


    ''' <summary>
    ''' Used as the first part of every message-box title in this class, so error dialogs show which
    ''' class raised them.
    ''' </summary>
    Private Const ConstClassName As String = "IXVIVANIppExport"

    ''' <summary>
    ''' Filled by the instance constructor with the comment columns followed by the feature columns,
    ''' 5 + 3 = 8 entries from "InspectionTask" to "IPE.Origin.Z". Because it is shared, each new
    ''' instance overwrites it for all others.
    ''' </summary>
    Public Shared Property IXVIVANIppExportColumns As String()


    ''' <summary>
    ''' Column names that the constructor copies first into IXVIVANIppExportColumns; their order
    ''' here is the order they take there.
    ''' </summary>
    Public Shared Property IXVIVANIppExportColumnsFromComment As String() = New String() {"InspectionTask",
            "InspectionPlan",
            "PartSingle",
            "IPE.AxisLetter",
            "IPE.Type"}

    ''' <summary>
    ''' The three origin columns that the constructor appends after the comment columns.
    ''' </summary>
    Public Shared Property IXVIVANIppExportColumnsFromFeature As String() = New String() {"IPE.Origin.X",
            "IPE.Origin.Y",
            "IPE.Origin.Z"}
    Public Shared Property IXVIVANIppDimensionPrefix As String() = New String() {"X_",
            "Y_",
            "Z_",
            "XY_",
            "YZ_",
            "ZX_",
            "3D_"}

    Public Shared Property IXVIVANIppFeatureCommentIndicator As String = "BMWIPP:"
    ''' <summary>
    ''' Prefix for the header comment ID (prefix + "HEADER"), the import group label, the header
    ''' variable names that WriteIXVIVANIppHeader writes, and the filter in
    ''' ReadCommentCommandToListOfString. Process_IXVIVANIppHeader compares variable names against
    ''' literal strings that carry this same prefix, so changing this value alone makes written
    ''' headers unreadable to that check.
    ''' </summary>
    Public Shared Property IXVIVANIppFeatureLabelIndicator As String = "BMWIPP_"
    Public Shared Property IXVIVANImbeddedIppCSVFileLabel As String = "BMWIPP_IMPORT"
    Public Shared Property IXVIVANIppFileAttributesIndicator As String = "BMWIPP."

    ''' <summary>
    ''' Roaming folder that holds cached copies of the CSV files named in comments. The constructor
    ''' creates it if absent, and ExportToIXVIVANIpp copies CSV files into it by file name alone.
    ''' </summary>
    Public Shared Property DIApplicationDirectory As New DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) _
                            & "\Hexagon\IXVIVANIppExport")


    Public Shared Property SeperatorFromHeader As String


    ''' <summary>
    ''' Copied into every feature by Process_IXVIVANIppFeature before any value is formatted, so it
    ''' controls the number format of the exported coordinates. The constructor sets only
    ''' CultureInfoDe and CultureInfoEn, not this one.
    ''' </summary>
    Public Shared Property CultureInfo As CultureInfo
    ''' <summary>
    ''' Shared German and English cultures; the main constructor creates both again on each
    ''' construction.
    ''' </summary>
    Public Shared Property CultureInfoDe As New CultureInfo("de")
    Public Shared Property CultureInfoEn As New CultureInfo("en")
    ''' <summary>
    ''' Local (non-roaming) folder that holds the settings and log files.
    ''' </summary>
    Public Shared Property DIExportToIXVIVANIpp As New DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) _
                            & "\Hexagon\ExportToIXVIVANIpp")

    ''' <summary>
    ''' Built once, when the type is first used, from DIExportToIXVIVANIpp; later changes to that
    ''' folder property do not move this path.
    ''' </summary>
    Public Shared Property LogFile As String = DIExportToIXVIVANIpp.FullName _
                    & "\Logfile.txt"

    ''' <summary>
    ''' Same rule as LogFile: fixed at type initialisation. The constructor reads settings from
    ''' here, and IsSilentExportFromDialog writes them back here.
    ''' </summary>
    Public Shared Property SettingsFile As String = DIExportToIXVIVANIpp.FullName _
                    & "\Settings.txt"

    ''' <summary>
    ''' Loaded or created by the main constructor; IsSilentExportFromDialog reads and writes through
    ''' it, so it must be set before that property is used.
    ''' </summary>
    Public Property Settings As IXVIVANIppSettings

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _ConnectedApplication As System.Windows.Application
    Public Property ConnectedApplication As System.Windows.Application
        Get
            Return Me._ConnectedApplication
        End Get
        Set(ByVal value As System.Windows.Application)
            Me._ConnectedApplication = value
        End Set
    End Property

    ''' <summary>
    ''' Fixed once at construction in the form day.month.year hours:minutes:seconds with a 24-hour
    ''' clock. It is written into the "History.DateTime" column of every feature line, so all lines
    ''' from one instance carry the same time.
    ''' </summary>
    Public Property TimeStamp As String

    ''' <summary>
    ''' Leaves Settings, PP, PCD and the output file unset, so members that read them
    ''' (IsSilentExportFromDialog, ExportToIXVIVANIpp) need those assigned first.
    ''' </summary>
    Public Sub New()
        Dim MethodeName As String = String.Format("{0} - {1}",
                            ConstClassName,
                            "Sub New(0)")

    End Sub

    ''' <summary>
    ''' Prepares one export. The order is: worker, roaming folder, settings, output file, part
    ''' program, columns, cultures, timestamp. An empty file name falls back to the last file stored
    ''' in the settings. Any exception is shown in a message box rather than thrown, so the caller
    ''' may get an instance with only some of these members set.
    ''' </summary>
    Public Sub New(_FullFileName As String,
                   _PCDApplication As PCDLRN.Application,
                   _IsSilentExport As Boolean,
                   Optional _AsynWorker As BackgroundWorker = Nothing)

        Dim MethodeName As String = String.Format("{0} - {1}",
                            ConstClassName,
                            "Sub New(1)")

        Try


            ' AsynWorker is shared, so this replaces the progress target for every instance.
            ' ExportToIXVIVANIpp reports each feature through it.
            AsynWorker = _AsynWorker


            ' Created up front so that the later copy into the roaming folder, and the creation of
            ' the roaming file, find the folder in place.
            If Not DIApplicationDirectory.Exists Then
                DIApplicationDirectory.Create()

            End If

            Dim FI As New FileInfo(SettingsFile)

            ' A settings file that fails to deserialize is deleted and replaced by defaults; the
            ' next write through IsSilentExportFromDialog creates it again.
            If FI.Exists Then
                'es existiert schon eine alte Settingsdatei
                Try
                    Me.Settings = IXVIVANIppSettings.XmlDeserialize(FI.FullName)
                Catch ex As Exception
                    FI.Delete()
                    Me.Settings = New IXVIVANIppSettings
                End Try

            Else
                Me.Settings = New IXVIVANIppSettings
            End If

            ' Lets a caller pass Nothing or "" to reuse the file chosen last time.
            If String.IsNullOrEmpty(_FullFileName) Then
                _FullFileName = Me.Settings.LastSelectedIXVIVANIppExportFile
            End If


            ' The field is assigned directly, so no PropertyChanged is raised for FI here; the
            ' next two lines set the same path again through the output-file members.
            Me._FI = New FileInfo(_FullFileName)
            Me._OutputFileFullName = Me.FI.FullName
            ' Going through the property also fills OutputFileFullName and OutputFileName from
            ' this FileInfo.
            Me.FIOutputFileIXVIVANIpp = New FileInfo(_FullFileName)
            Me._PP = _PCDApplication.ActivePartProgram
            _PCD = _PCDApplication
            Me.IsSilentExport = _IsSilentExport

            ' Comment columns come first and feature columns after, so column positions in the
            ' combined array follow the order of the two source arrays.
            Dim attributeList As New List(Of String)


            For Each attr As String In IXVIVANIppExportColumnsFromComment
                attributeList.Add(attr)
            Next

            For Each attr As String In IXVIVANIppExportColumnsFromFeature
                attributeList.Add(attr)
            Next


            IXVIVANIppExportColumns = attributeList.ToArray


            CultureInfoDe = New CultureInfo("de")
            CultureInfoEn = New CultureInfo("en")

            ' Taken once here rather than per feature, so every line of the export gets the same
            ' value.
            TimeStamp = Date.Now.ToString("dd.MM.yyyy HH:mm:ss")

            Trace.WriteLine("IXVIVANIppExport - Sub New() - " & TimeStamp)

        Catch ex As Exception
            ' The constructor reports and swallows its own failures; callers cannot detect them
            ' from an exception.
            MessageBoxUtils.WPFMessageBox.Show(ex.Message,
                                            MethodeName,
                                            MessageBoxButton.OK,
                                            MessageBoxImage.Exclamation)

        End Try

    End Sub

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _FI As FileInfo
    ''' <summary>
    ''' The setter raises PropertyChanged so bound views pick up a new file.
    ''' </summary>
    Public Property FI As FileInfo
        Get
            Return Me._FI
        End Get
        Set(ByVal value As FileInfo)
            Me._FI = value
            OnPropertyChanged("FI")

        End Set
    End Property

    ''' <summary>
    ''' Within one export, Process_IXVIVANIppFeature adds each error kind at most once.
    ''' </summary>
    Public Shared Property ResultOfExportToIPP As List(Of ENUM_ERROR)

    ''' <summary>
    ''' Codes collected in error lists during an export. Process_IXVIVANIppHeader adds the header
    ''' codes, Process_IXVIVANIppFeature adds COMMAND_NOT_FOUND and UNSUPPORTED_FEATURETYPES_FOUND,
    ''' and the catch blocks of the header check and of ExportToIXVIVANIpp add EXCEPTION_FOUND.
    ''' </summary>
    Public Enum ENUM_ERROR
        UNKNOW

        NO_ERROR_FOUND

        HEADER_COMMENT_NOT_FOUND

        HEADER_PARTNUMBER_MISSING

        HEADER_INSPECTIONCATEGORY_MISSING

        HEADER_BMWIPPHEADERLABEL_MISSING


        IMPORTGROUPLABEL_MISSING

        UNSUPPORTED_FEATURETYPES_FOUND

        COMMAND_NOT_FOUND

        COMMAND_OF_WRONG_COMMANDTYPE

        READ_MEASPOINT_FROM_FEATURE_ERROR

        EXCEPTION_FOUND

    End Enum

    ''' <summary>
    ''' Set to True at the start of each header check and cleared when a mandatory value or the
    ''' label is missing, or when the check throws.
    ''' </summary>
    Public Property IsExportToIXVIVANIppPossible As Boolean

    ''' <summary>
    ''' Set from the constructor. When True, ExportToIXVIVANIpp runs the header check itself and
    ''' stops early if it fails.
    ''' </summary>
    Public Property IsSilentExport As Boolean

    Public Property IsExportFromCommandLine As Boolean = False

    ''' <summary>
    ''' Stored in Settings rather than in a field. Every assignment writes the whole settings file
    ''' at once, so the choice survives a restart.
    ''' </summary>
    Public Property IsSilentExportFromDialog As Boolean

        Get

            Return Settings.IsSilentExportFromDialog
        End Get
        Set(ByVal value As Boolean)
            Settings.IsSilentExportFromDialog = value
            ' Written on each set, including when the value has not changed.
            Settings.XMLSerialize(SettingsFile)
        End Set

    End Property


    ''' <summary>
    ''' True when either the constructor flag or the stored dialog choice asks for a silent export.
    ''' </summary>
    Public ReadOnly Property IsSilentFromCommandOrDialog As Boolean
        Get
            If IsSilentExport OrElse IsSilentExportFromDialog Then
                Return True
            Else
                Return False
            End If
        End Get

    End Property

    Private _IsHeaderLabelPresent As Boolean
    ''' <summary>
    ''' Set by the header check according to whether the header comment was found, and set to True
    ''' by WriteIXVIVANIppHeader after it inserts one.
    ''' </summary>
    Public Property IsHeaderLabelPresent As Boolean
        Get
            Return Me._IsHeaderLabelPresent
        End Get
        Set(ByVal value As Boolean)
            Me._IsHeaderLabelPresent = value
            OnPropertyChanged("IsHeaderLabelPresent")
        End Set
    End Property


    <Browsable(False)>
    Protected _FIOutputFileIXVIVANIpp As FileInfo

    ''' <summary>
    ''' The setter reads value.FullName and value.Name, so assigning Nothing throws; it keeps both
    ''' derived name properties in step with the FileInfo.
    ''' </summary>
    Public Property FIOutputFileIXVIVANIpp As FileInfo
        Get
            Return Me._FIOutputFileIXVIVANIpp
        End Get
        Set(ByVal value As FileInfo)
            Me._FIOutputFileIXVIVANIpp = value

            Me.OutputFileFullName = value.FullName
            Me.OutputFileName = value.Name
            OnPropertyChanged("FIOutputFileIXVIVANIpp")
        End Set
    End Property

    <Browsable(False)>
    Protected _OutputFileFullName As String
    Public Property OutputFileFullName As String
        Get
            Return Me._OutputFileFullName
        End Get
        Set(ByVal value As String)
            Me._OutputFileFullName = value
            OnPropertyChanged("OutputFileFullName")
        End Set
    End Property


    <Browsable(False)>
    Protected _OutputFileName As String
    Public Property OutputFileName As String
        Get
            Return Me._OutputFileName
        End Get
        Set(ByVal value As String)
            Me._OutputFileName = value
            OnPropertyChanged("OutputFileName")
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _PP As PartProgram
    ''' <summary>
    ''' Part program whose command list the header check, the feature lookup and the
    ''' embedded-comment search use; setting it raises no notification.
    ''' </summary>
    Public Property PP As PartProgram
        Get
            Return Me._PP
        End Get
        Set(ByVal value As PartProgram)
            Me._PP = value
        End Set
    End Property


    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _PCD As PCDLRN.Application
    ''' <summary>
    ''' Application passed to GetMeasuredFeature for ABS and point features; FRM operands are
    ''' measured with cmds.Application instead.
    ''' </summary>
    Public Property PCD As PCDLRN.Application
        Get
            Return Me._PCD
        End Get
        Set(ByVal value As PCDLRN.Application)
            Me._PCD = value
        End Set
    End Property

    <Browsable(False)>
    Protected _Partnumber As String

    ''' <summary>
    ''' Read from the header's part-number assignment and written into the "Component.ID" column of
    ''' every feature line.
    ''' </summary>
    Public Property Partnumber As String
        Get
            Return Me._Partnumber
        End Get
        Set(ByVal value As String)
            Me._Partnumber = value
            OnPropertyChanged("Partnumber")
        End Set
    End Property

    <Browsable(False)>
    Protected _InspectionCategory As String
    ''' <summary>
    ''' Read from the header and written into the "InspectionCategories" column of every feature
    ''' line; it is one of the two mandatory header values.
    ''' </summary>
    Public Property InspectionCategory As String
        Get
            Return Me._InspectionCategory
        End Get
        Set(ByVal value As String)
            Me._InspectionCategory = value
            OnPropertyChanged("InspectionCategory")
        End Set
    End Property

    <Browsable(False)>
    Protected _ComponentVariant As String
    ''' <summary>
    ''' Optional header value written into the "Component.Variant" column; an absent assignment
    ''' leaves it Nothing after the header check clears it.
    ''' </summary>
    Public Property ComponentVariant As String
        Get
            Return Me._ComponentVariant
        End Get
        Set(ByVal value As String)
            Me._ComponentVariant = value
            OnPropertyChanged("ComponentVariant")
        End Set
    End Property

    Protected _InspectionGroup As String
    ''' <summary>
    ''' Optional header value written into the "InspectionGroup" column of every feature line.
    ''' </summary>
    Public Property InspectionGroup As String
        Get
            Return Me._InspectionGroup
        End Get
        Set(ByVal value As String)
            Me._InspectionGroup = value
            OnPropertyChanged("InspectionGroup")
        End Set
    End Property


    <Browsable(False)>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _HeaderPresent As String
    Public Property HeaderPresent As String
        Get
            Return Me._HeaderPresent
        End Get
        Set(ByVal value As String)
            Me._HeaderPresent = value
            Me.OnPropertyChanged("HeaderPresent")
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _CSVLinesForExport As New List(Of String)
    ''' <summary>
    ''' Gets the header fields line first, then one line per feature that Process_IXVIVANIppFeature
    ''' completes, in FeatureList order. Nothing in this class clears it, so a second
    ''' ExportToIXVIVANIpp on the same instance appends after the first set.
    ''' </summary>
    Public Property CSVLinesForExport As List(Of String)
        Get
            Return Me._CSVLinesForExport
        End Get
        Set(ByVal value As List(Of String))
            Me._CSVLinesForExport = value
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _UnsupportedFeatureTypes As New List(Of String)
    ''' <summary>
    ''' Distinct type codes of features that could not be exported; each code is added once, however
    ''' many features share it.
    ''' </summary>
    Public Property UnsupportedFeatureTypes As List(Of String)
        Get
            Return Me._UnsupportedFeatureTypes
        End Get
        Set(ByVal value As List(Of String))
            Me._UnsupportedFeatureTypes = value
        End Set
    End Property


    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _CommandNotPresentInPPList As New List(Of String)
    ''' <summary>
    ''' IDs of operand commands that could not be found in the part program. Entries are added
    ''' without a duplicate check, so one missing operand used by several features appears once per
    ''' feature.
    ''' </summary>
    Public Property CommandNotPresentInPPList As List(Of String)
        Get
            Return Me._CommandNotPresentInPPList
        End Get
        Set(ByVal value As List(Of String))
            Me._CommandNotPresentInPPList = value
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _CommandPresentInPPButOfWrongCommandTypeList As New List(Of String)
    Public Property CommandPresentInPPButOfWrongCommandTypeList As List(Of String)
        Get
            Return Me._CommandPresentInPPButOfWrongCommandTypeList
        End Get
        Set(ByVal value As List(Of String))
            Me._CommandPresentInPPButOfWrongCommandTypeList = value
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _ReadMeasPointFromFeatureErrorList As New List(Of String)
    Public Property ReadMeasPointFromFeatureErrorList As List(Of String)
        Get
            Return Me._ReadMeasPointFromFeatureErrorList
        End Get
        Set(ByVal value As List(Of String))
            Me._ReadMeasPointFromFeatureErrorList = value
        End Set
    End Property


    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private Shared _AsynWorker As BackgroundWorker
    ''' <summary>
    ''' Shared backing for the progress worker, so every instance reports to the worker of the most
    ''' recent constructor call.
    ''' </summary>
    Public Shared Property AsynWorker As BackgroundWorker
        Get
            Return _AsynWorker
        End Get
        Set(ByVal value As BackgroundWorker)
            _AsynWorker = value
        End Set
    End Property


    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _ImportCSVFileFromComment As ClsImportIXVIVANIppCSVFileFromComment
    ''' <summary>
    ''' Replaced up to three times during one ExportToIXVIVANIpp call. The last instance supplies
    ''' the header line, the feature list and the error list that the export returns.
    ''' </summary>
    Public Property ImportCSVFileFromComment As ClsImportIXVIVANIppCSVFileFromComment
        Get
            Return Me._ImportCSVFileFromComment
        End Get
        Set(ByVal value As ClsImportIXVIVANIppCSVFileFromComment)
            Me._ImportCSVFileFromComment = value
        End Set
    End Property


    ''' <summary>
    ''' Runs one export and returns the collected error codes. Steps: an optional header check,
    ''' loading the feature definitions (from an embedded file, or from the CSV source with a
    ''' roaming cache), writing the header line, then processing each feature. sender and e are only
    ''' handed on when an embedded inspection file is found.
    ''' </summary>
    Public Function ExportToIXVIVANIpp(sender As Object, e As DoWorkEventArgs) As List(Of ENUM_ERROR)

        Dim result As New List(Of ENUM_ERROR)

        Dim MethodeName As String = String.Empty

        Dim message As String = String.Empty

        MethodeName = $"{ConstClassName} - {NameOf(ExportToIXVIVANIpp)}"

        Try

            ' Only the silent header check uses this command list; feature processing reads
            ' PP.Commands again.
            Dim cmds As PCDLRN.Commands = PP.Commands

            ' Outside a silent export the header check is not run here, so the header values used
            ' for the lines are whatever an earlier check left.
            If IsSilentExport Then

                Dim ExportioToIXVIVANIppErrorList As New List(Of ENUM_ERROR)

                ' A failed header check returns its own error list at once; no features are read
                ' and CSVLinesForExport is not touched.
                If Not Process_IXVIVANIppHeader(cmds, ExportioToIXVIVANIppErrorList) Then

                    result = ExportioToIXVIVANIppErrorList

                    Return result

                End If

            End If

            ' Hier einlesen der Infos vom Kommentar eines commandos, wo ein eingebettetes File steht

            Dim cmd As Common.PCDWrapper.ClsCommandWrapper = Nothing

            ' Returns a wrapper only when the command after the inspection-files marker is a
            ' comment; otherwise the CSV path below runs.
            cmd = GetImbeddedInspectionFileCommentCommand()

            If cmd IsNot Nothing Then

                ' The comment text holds serialized inspection-file data.
                Dim InspectionFiles As ClsInspectionFiles = ClsInspectionFiles.XmlDeserializeFromString(cmd.WComment.Comment)

                ' Only the first inspection file is used; with an empty list FirstOrDefault gives
                ' Nothing, and that is what the import object receives.
                Dim InspectionFile As ClsInspectionFile = InspectionFiles.InspectionFileList.FirstOrDefault

                ImportCSVFileFromComment = New ClsImportIXVIVANIppCSVFileFromComment(InspectionFile, sender, e)

            Else

                ' The first read takes only the file information (name, Ticks, LineCount) so that
                ' the roaming cache can be checked before the full content is loaded.
                ImportCSVFileFromComment = New ClsImportIXVIVANIppCSVFileFromComment(PP, ClsImportIXVIVANIppCSVFileFromComment.ENUM_READ_WHAT.CSV_FILE_INFO, AsynWorker)

                ' Any missing value in the info comment aborts the export through the catch block,
                ' which adds EXCEPTION_FOUND.
                If ImportCSVFileFromComment.IsPropertyMissingOnInfoComment Then

                    Throw New Exception("Missing properties on comment info")

                End If

                Dim UseDataFromRoaming As Boolean = False

                ' Without a file name there is nothing to compare or copy, so the export stops
                ' here.
                If String.IsNullOrEmpty(ImportCSVFileFromComment.FullFileName) Then
                    Throw New Exception("CSV filename in comment is empty")
                End If


                Dim FICSV As New FileInfo(ImportCSVFileFromComment.FullFileName)

                ' The roaming path keeps only the file name. CSV files with the same name in
                ' different folders therefore share one roaming copy.
                Dim RoamingFile As String = DIApplicationDirectory.FullName & "\" & FICSV.Name

                Trace.WriteLine("ExportToIXVIVANIpp() - RoamingFile : " & RoamingFile)

                Dim FIRoaming As New FileInfo(RoamingFile)

                ' wenn in der Kommentarinfo der gleiche Zeitstempel des LW-Files enthalten ist, wie im LW File selbst,
                ' und das roaming file nicht existiert, dann wird das LW-File ins Roaming kopiert

                If FICSV.Exists Then

                    ' The UTC write time is compared tick for tick with the Ticks stored in the
                    ' comment, so any later change to the file stops the copy.
                    Dim LastWriteTime As DateTime = FICSV.LastWriteTimeUtc

                    If LastWriteTime.Ticks = ImportCSVFileFromComment.Ticks Then

                        If Not FIRoaming.Exists Then

                            ' CopyTo without overwrite; the surrounding check makes sure the
                            ' target does not exist yet.
                            FICSV.CopyTo(FIRoaming.FullName)

                        End If
                    End If
                End If

                ' wenn Roaming File existiert, dann sollen die Infos der Roaming Datei mit denen in der Kommentarinfo
                ' verglichen werden

                If FIRoaming.Exists Then

                    ' FileInfo already returns a UTC time, so ToUniversalTime leaves the value
                    ' unchanged and the comparison is in UTC ticks like the one above.
                    Dim LastWriteTime As DateTime = FIRoaming.LastWriteTimeUtc.ToUniversalTime

                    If LastWriteTime.Ticks = ImportCSVFileFromComment.Ticks Then

                        ' wenn Roaming File Infos mit den Infos aus der Kommentarinfo übereinstimen, 
                        ' und es einmal eingelsen wurde, wird es beim 2. mal (für die Verarbeitung) aus einem Roaming
                        ' einglesen

                        Dim ImportCSVFileFromRoamingCommentInfo As New ClsImportIXVIVANIppCSVFileFromComment(RoamingFile, ClsImportIXVIVANIppCSVFileFromComment.ENUM_READ_WHAT.CSV_FILE_INFO, AsynWorker)

                        ' The roaming copy is trusted only if its own recorded Ticks and LineCount
                        ' both equal the comment's. For example, matching ticks but 119 lines
                        ' against 120 makes the export read from the part program again.
                        If ImportCSVFileFromRoamingCommentInfo.Ticks = ImportCSVFileFromComment.Ticks AndAlso
                       ImportCSVFileFromRoamingCommentInfo.LineCount = ImportCSVFileFromComment.LineCount Then

                            UseDataFromRoaming = True

                        End If

                    End If

                End If

                ' The full read from the part program also writes the roaming file, so that a
                ' later run can take the cached path.
                If UseDataFromRoaming = False Then

                    ' wenn aus dem LW-File gelsen werden soll, sollen im Roaming auch die dazugehörigen 
                    ' Commentinfo Roaming erstellt werden

                    ImportCSVFileFromComment = New ClsImportIXVIVANIppCSVFileFromComment(PP, ClsImportIXVIVANIppCSVFileFromComment.ENUM_READ_WHAT.ALL, AsynWorker)

                    ImportCSVFileFromComment.CreateCSVFileFromComment(RoamingFile)
                    Trace.WriteLine("ExportToIXVIVANIpp() -  CSV Datei aus Kommentar einlesen und Roamingdatei erstellen")

                Else
                    ' beim 2.mal Roaming Daten einlesen

                    ImportCSVFileFromComment = New ClsImportIXVIVANIppCSVFileFromComment(RoamingFile, ClsImportIXVIVANIppCSVFileFromComment.ENUM_READ_WHAT.ALL, AsynWorker)

                    Trace.WriteLine("ExportToIXVIVANIpp() - CSV Datei aus Roamingdatei einlesen")

                End If

            End If


            ' The header line goes in before any feature line, so it is always the first entry of
            ' the export.
            CSVLinesForExport.Add(ImportCSVFileFromComment.HeaderFieldsLine)

            ' Localized progress text; the feature ID is appended to it for each report.
            Dim ReadFeatureStr As String = My.Resources.ResourceManager.GetString("ReportProgress_ReadingFeature")

            Dim counter As Integer = 0

            For Each Kvp In ImportCSVFileFromComment.FeatureList

                Dim Key As String = Kvp.Key

                Dim IXVIVANIppFeature As ClsFeature = Kvp.Value

                Dim FeatureDictionary As Dictionary(Of String, String) = IXVIVANIppFeature.FeatureDictionary


                counter += 1

                Debug.WriteLine(MethodeName & $" Feature ID = {Key}")

                ' Built anew for each feature, using the total feature count.
                Dim StatusBarInfo As New ClsStatusBarInfo(ImportCSVFileFromComment.FeatureList.Count, True, False)

                StatusBarInfo.Message = ReadFeatureStr & " " & IXVIVANIppFeature.ID & "..."

                ' counter is 1-based and is passed as the progress value, so with 40 features the
                ' reports run 1 to 40 rather than as a percentage. The worker must allow progress
                ' reports, or BackgroundWorker throws here.
                AsynWorker.ReportProgress(counter, StatusBarInfo)

                ' The Boolean result is ignored. A feature that fails shows up only through
                ' ErrorList and the ID lists, and contributes no line.
                Process_IXVIVANIppFeature(Key, ImportCSVFileFromComment, IXVIVANIppFeature)

            Next

            ' The errors returned are those collected on the import object while processing
            ' features. EXCEPTION_FOUND is added here only when this method itself catches an
            ' exception; a silent export returns the header's list above, which may hold it too.
            result = ImportCSVFileFromComment.ErrorList

        Catch ex As Exception
            ' Added to the list built so far. That is the empty local list unless the failure came
            ' after result was assigned.
            result.Add(ENUM_ERROR.EXCEPTION_FOUND)

            MessageBox.Show(ex.Message, MethodeName, MessageBoxButton.OK, MessageBoxImage.Exclamation)

        End Try

        ' On success this is the import object's ErrorList itself, not a copy, so later changes to
        ' that list show through.
        Return result

    End Function


    ''' <summary>
    ''' Looks up the header label, then reads the header variables from the assignments that
    ''' follow it. Returns False and clears IsExportToIXVIVANIppPossible when the label or a
    ''' mandatory value is missing.
    ''' </summary>
    Public Function Process_IXVIVANIppHeader(cmds As PCDLRN.Commands, ByRef ExportToIXVIVANIppErrorList As List(Of ENUM_ERROR)) As Boolean

        Dim ReturnValue As Boolean = True

        Dim MethodeName As String = String.Format("{0} - {1}",
                                ConstClassName,
                                "Process_IXVIVANIppHeader")


        Try

            ' Reset on each call so that an earlier failure does not block a later check.
            Me.IsExportToIXVIVANIppPossible = True

            ' The caller's list is replaced rather than appended to, so each call reports only its
            ' own errors.
            ExportToIXVIVANIppErrorList = New List(Of ENUM_ERROR)

            Dim ReadMeasPointFromFeatureErrorList As New List(Of String)

            Dim ListOfVariables As List(Of String) = {"BMWIPP_PARTNUMBER",
                 "BMWIPP_INSPECTIONCATEGORY"}.ToList

            Dim IsErrorFound As Boolean = False

            Trace.WriteLine("Process_IXVIVANIppHeader")

            ' The header is found by its command ID, the same ID WriteIXVIVANIppHeader gives the
            ' comment it inserts.
            Dim headerCmd As PCDLRN.Command = cmds.Item($"{IXVIVANIppFeatureLabelIndicator}HEADER")

            If headerCmd Is Nothing Then
                ExportToIXVIVANIppErrorList.Add(ENUM_ERROR.HEADER_BMWIPPHEADERLABEL_MISSING)
                IsErrorFound = True
                Me.IsHeaderLabelPresent = False
                Trace.WriteLine(String.Format("{0} - {1}",
                                              "Process_IXVIVANIppHeader",
                                              ENUM_ERROR.HEADER_BMWIPPHEADERLABEL_MISSING.ToString))

            Else

                Me.IsHeaderLabelPresent = True

                ' Cleared before reading so that values from an earlier check or program cannot
                ' survive when an assignment is now absent.
                Me.Partnumber = Nothing
                Me.InspectionCategory = Nothing
                Me.ComponentVariant = Nothing
                Me.InspectionGroup = Nothing

                ' cmd and headerCmd refer to the same object, and Next() moves that object forward
                ' through the program.
                Dim cmd As Command = headerCmd

                Trace.WriteLine(String.Format("{0} - IsHeaderLabelPresent ({1})",
                                  "Process_IXVIVANIppHeader",
                                  Me.IsHeaderLabelPresent.ToString))

                ' Counts the assignments read; the loop ends after the tenth one even if more
                ' follow.
                Dim counter As Integer = 1


                Do

                    ' Each pass first steps to the next command, so the header comment itself is
                    ' never read as an assignment.
                    cmd.Next()

                    ' The first command that is not an assignment ends the block. A header
                    ' followed by four assignments and then a comment reads the four and stops on
                    ' the fifth step.
                    If cmd.Type <> OBTYPE.OBTYPE_ASSIGNMENT Then

                        Exit Do

                    End If

                    Trace.WriteLine(String.Format("{0} - cmd ({1})",
                                    "Process_IXVIVANIppHeader",
                                    cmd.Type.ToString))

                    Dim Assignment As PCDLRN.FlowControlCmd

                    Assignment = cmd.FlowControlCommand

                    Dim LeftSideOfExpression As String = Assignment.GetLeftSideOfExpression()

                    Dim RightSideOfExpression As String = Assignment.GetRightSideOfExpression()

                    Trace.WriteLine(String.Format("{0} - Assignment.GetLeftSideOfExpression ({1})",
                                    "Process_IXVIVANIppHeader",
                                    LeftSideOfExpression))

                    Trace.WriteLine(String.Format("{0} - Assignment.GetRightSideOfExpression ({1})",
                                    "Process_IXVIVANIppHeader",
                                    RightSideOfExpression))


                    ' Makes trace listeners flush after every write, so the trace file shows how
                    ' far the walk got.
                    System.Diagnostics.Trace.AutoFlush = True

                    ' hier die Werte aus der PP holen
                    If String.Equals(LeftSideOfExpression, "BMWIPP_PARTNUMBER") Then

                        ' The right side is solved in the context of this command, so an
                        ' expression or variable reference yields its value; the name match above
                        ' is exact and case-sensitive.
                        Me.Partnumber = GetVariableValueFromCmd(cmd, RightSideOfExpression)

                        Trace.WriteLine(String.Format("{0} - Me.Partnumber ({1})",
                                           "Process_IXVIVANIppHeader",
                                           Me.Partnumber))

                    ElseIf String.Equals(LeftSideOfExpression, "BMWIPP_INSPECTIONCATEGORY") Then

                        Me.InspectionCategory = GetVariableValueFromCmd(cmd, RightSideOfExpression)

                        Trace.WriteLine(String.Format("{0} - Me.InspectionCategory ({1})",
                                "Process_IXVIVANIppHeader",
                                Me.InspectionCategory))

                    ElseIf String.Equals(LeftSideOfExpression, "BMWIPP_COMPONENTVARIANT") Then

                        Me.ComponentVariant = GetVariableValueFromCmd(cmd, RightSideOfExpression)

                        Trace.WriteLine(String.Format("{0} - Me.InspectionCategory ({1})",
                                                      "Process_IXVIVANIppHeader",
                                                      Me.ComponentVariant))

                    ElseIf String.Equals(LeftSideOfExpression, "BMWIPP_INSPECTIONGROUP") Then

                        Me.InspectionGroup = GetVariableValueFromCmd(cmd, RightSideOfExpression)

                        Trace.WriteLine(String.Format("{0} - Me.InspectionCategory ({1})",
                                                      "Process_IXVIVANIppHeader",
                                                      Me.InspectionGroup))

                    End If

                    ' Assignments with other names still count towards the limit of ten.
                    counter += 1

                Loop Until counter > 10

                ' Part number and inspection category are mandatory; both can be reported in one
                ' call. Variant and group may stay empty.
                If String.IsNullOrEmpty(Me.Partnumber) Then
                    ExportToIXVIVANIppErrorList.Add(ENUM_ERROR.HEADER_PARTNUMBER_MISSING)

                    IsErrorFound = True

                End If

                If String.IsNullOrEmpty(Me.InspectionCategory) Then
                    ExportToIXVIVANIppErrorList.Add(ENUM_ERROR.HEADER_INSPECTIONCATEGORY_MISSING)

                    IsErrorFound = True

                End If

            End If

            ' A missing label or mandatory value makes the method return False and marks export as
            ' not possible.
            If IsErrorFound Then
                Me.IsExportToIXVIVANIppPossible = False
                ReturnValue = False

            End If

        Catch ex As Exception
            ' The error list was created at the start of the try block, so it exists here unless
            ' creating it was what failed.
            Me.IsExportToIXVIVANIppPossible = False
            ReturnValue = False
            ExportToIXVIVANIppErrorList.Add(ENUM_ERROR.EXCEPTION_FOUND)
            MessageBoxUtils.WPFMessageBox.Show(ex.Message,
                                               MethodeName,
                                               MessageBoxButton.OK,
                                               MessageBoxImage.Exclamation)

        End Try

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Inserts a header block: a comment labelled prefix + "HEADER", followed by four placeholder
    ''' assignments. It goes after the import group, else after the inspection-files group, else at
    ''' the end of the program. Returns True only when every step succeeds; the error list is
    ''' replaced by an empty one and nothing in this method adds to it.
    ''' </summary>
    Public Function WriteIXVIVANIppHeader(cmds As PCDLRN.Commands, ByRef ExportToIXVIVANIppErrorList As List(Of ENUM_ERROR)) As Boolean

        Dim ReturnValue As Boolean = False

        Dim MethodeName As String = String.Format(CultureInfo.CurrentCulture,
                                "{0} - {1}",
                                ConstClassName,
                                "WriteIXVIVANIppHeader")

        Try

            ExportToIXVIVANIppErrorList = New List(Of ENUM_ERROR)

            Dim IXVIVANIppImportGroupLabel As String = IXVIVANIppFeatureLabelIndicator & "IMPORT_GROUP"

            Dim ImbeddedInspectionFilesGroupLabel As String = "INSPECTIONFILES_GROUP"

            ' cmds.Item gives Nothing for an unknown label, which is what the checks below rely
            ' on.
            Dim IXVIVANIppImportGroupCmd As PCDLRN.Command = cmds.Item(IXVIVANIppImportGroupLabel)
            Dim ImbeddedInspectionFilesGroupCmd As PCDLRN.Command = cmds.Item(ImbeddedInspectionFilesGroupLabel)
            Dim NewCmd As PCDLRN.Command

            ' With neither group present, the block goes after the last command of the program.
            If IXVIVANIppImportGroupCmd Is Nothing AndAlso ImbeddedInspectionFilesGroupCmd Is Nothing Then
                cmds.InsertionPointAfter(cmds.LastCommand)
            Else

                Dim cmd As PCDLRN.Command = Nothing

                ' The import group takes precedence when both groups exist.
                If IXVIVANIppImportGroupCmd IsNot Nothing Then

                    cmd = IXVIVANIppImportGroupCmd

                ElseIf ImbeddedInspectionFilesGroupCmd IsNot Nothing Then

                    cmd = ImbeddedInspectionFilesGroupCmd

                End If


                If cmd IsNot Nothing Then
                    ' Walks forward from the group command to the first group end reached, so that
                    ' the header lands after the whole group rather than inside it.
                    Do Until cmd.Type = OBTYPE.OBTYPE_GROUPEND
                        cmd.Next()

                        ' Zur Sicherheit, falls kein Endcommand vorhanden ist
                        'wenn kein Command vorhanden ist bei Next(), ist das Cmd Nothing)
                        If cmd Is Nothing Then
                            Throw New Exception("cmd Is Nothing")
                        End If
                    Loop
                    ' The header is then inserted directly after that group end.
                    cmds.InsertionPointAfter(cmd)

                End If

            End If

            ' Assignment-Typ
            NewCmd = cmds.Add(OBTYPE.OBTYPE_ASSIGNMENT, True)
            ' The assignment is reached through the command's flow-control interface, which is the
            ' same interface the header check reads with GetLeftSideOfExpression.
            Dim Assignment As PCDLRN.FlowControlCmd = NewCmd.FlowControlCommand

            Assignment.SetLeftSideOfAssignment(IXVIVANIppFeatureLabelIndicator & "INSPECTIONGROUP")
            ' The placeholders are quoted string literals; GetVariableValueFromCmd strips quote
            ' characters when it reads them back.
            Assignment.SetRightSideOfAssignment("""Inspection group""")

            ' Prev() steps this command object back one, so the next Add lands in front of the
            ' assignment just added. The four assignments therefore end up in reverse order of
            ' writing, and the HEADER comment added last sits before all of them: HEADER,
            ' PARTNUMBER, INSPECTIONCATEGORY, COMPONENTVARIANT, INSPECTIONGROUP. This is the
            ' layout that Process_IXVIVANIppHeader walks forward from the header.
            NewCmd.Prev()

            ' With the insertion point set on the command before the new assignment, the next Add
            ' lands ahead of it.
            cmds.InsertionPointAfter(NewCmd)

            NewCmd = cmds.Add(OBTYPE.OBTYPE_ASSIGNMENT, True)
            Assignment = NewCmd.FlowControlCommand

            Assignment.SetLeftSideOfAssignment(IXVIVANIppFeatureLabelIndicator & "COMPONENTVARIANT")
            Assignment.SetRightSideOfAssignment("""Component variant""")

            NewCmd.Prev()

            cmds.InsertionPointAfter(NewCmd)



            NewCmd = cmds.Add(OBTYPE.OBTYPE_ASSIGNMENT, True)
            Assignment = NewCmd.FlowControlCommand

            Assignment.SetLeftSideOfAssignment(IXVIVANIppFeatureLabelIndicator & "INSPECTIONCATEGORY")
            Assignment.SetRightSideOfAssignment("""Inspection category""")

            NewCmd.Prev()

            cmds.InsertionPointAfter(NewCmd)

            NewCmd = cmds.Add(OBTYPE.OBTYPE_ASSIGNMENT, True)
            Assignment = NewCmd.FlowControlCommand

            Assignment.SetLeftSideOfAssignment(IXVIVANIppFeatureLabelIndicator & "PARTNUMBER")
            Assignment.SetRightSideOfAssignment("""Part number""")

            NewCmd.Prev()

            cmds.InsertionPointAfter(NewCmd)


            ' Only the ID of this comment is set here, not its text; the ID is what the header
            ' check looks up.
            NewCmd = cmds.Add(OBTYPE.OBTYPE_CMNT, True)

            ' Process_IXVIVANIppHeader looks up this ID to find the header, so the label must
            ' stay prefix plus "HEADER".
            NewCmd.ID = IXVIVANIppFeatureLabelIndicator & "HEADER"

            ' Refreshes the display of the new command.
            NewCmd.ReDraw()

            Me.IsHeaderLabelPresent = True

            ReturnValue = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, MethodeName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Joins the names with ";" and no trailing separator, so {"A", "B", "C"} becomes "A;B;C" and
    ''' an empty array gives "". A Nothing argument is caught, shown and returns "".
    ''' </summary>
    Public Function GetHeaderLine(MandatoryFeatureAttributes As String()) As String

        Dim result As String = ""

        Try
            For iCounter As Integer = 0 To MandatoryFeatureAttributes.Length - 1
                result &= MandatoryFeatureAttributes(iCounter)

                ' The separator is skipped after the last element only.
                If iCounter < MandatoryFeatureAttributes.Length - 1 Then
                    result &= ";"

                End If
            Next


        Catch ex As Exception
            MessageBoxUtils.WPFMessageBox.Show(ex.Message,
                                               "Class IXVIVANIppExport - GetHeaderLine()",
                                               MessageBoxButton.OK,
                                               MessageBoxImage.Information)
        End Try

        Return result

    End Function

    Public Function ReadCommentCommandToListOfString(ByRef Comment As PCDLRN.Comment) As List(Of String)

        Dim result As New List(Of String)

        Try
            Dim LineCounter As Integer = 1

            Dim Line As String

            Do

                ' Comment lines are numbered from 1.
                Line = Comment.GetLine(LineCounter)

                ' An empty or missing line ends the read, so lines after a blank line are never
                ' checked.
                If String.IsNullOrEmpty(Line) Then

                    Return result

                Else

                    ' The match is case-sensitive and prefix-only; lines without the prefix are
                    ' skipped but still count towards the 100.
                    If Line.StartsWith(IXVIVANIppFeatureLabelIndicator) Then
                        result.Add(Line)

                    End If


                End If

                LineCounter += 1

            Loop Until LineCounter > 100

        Catch ex As Exception
            MessageBoxUtils.WPFMessageBox.Show(ex.Message,
                                               "Class IXVIVANIppExport - ReadCommentCommandToListOfString()",
                                               MessageBoxButton.OK,
                                               MessageBoxImage.Information)

        End Try

        Return result

    End Function

    ''' <summary>
    ''' Reads a variable of the part program by name and returns it as text. Long and string values
    ''' lose their quote characters. Double values use ToString with the current culture, so 1.5
    ''' becomes "1,5" under a German culture. An unknown variable gives "".
    ''' </summary>
    Private Function GetVariableValueFromPP(sVariableName As String) As String

        Dim result As String = String.Empty

        Try
            Dim VariableValue As String = String.Empty

            ' A Nothing result leaves VariableValue empty, so a missing variable returns "".
            Dim variable As PCDLRN.Variable = PP.GetVariableValue(sVariableName)

            If variable IsNot Nothing Then
                Select Case variable.VariableType
                    Case VARIABLE_TYPE_TYPES.VARIABLE_TYPE_LONG
                        VariableValue = CStr(variable.LongValue).Replace("""", "")
                    Case VARIABLE_TYPE_TYPES.VARIABLE_TYPE_STRING
                        VariableValue = variable.StringValue.Replace("""", "")
                    Case VARIABLE_TYPE_TYPES.VARIABLE_TYPE_DOUBLE
                        VariableValue = variable.DoubleValue.ToString
                    Case Else
                        ' Other variable types are reported in a message box and give "".
                        Throw New Exception("Not yet supported VariableType - " & CInt(variable.VariableType))
                End Select

            End If

            result = VariableValue

        Catch ex As Exception

            Dim MethodeName As String = String.Format("{0} - {1}()",
                                            ConstClassName,
                                            NameOf(GetVariableValueFromPP))

            MessageBoxUtils.WPFMessageBox.Show(ex.Message,
                                               MethodeName,
                                               MessageBoxButton.OK,
                                               MessageBoxImage.Exclamation)

        End Try

        Return result

    End Function

    ''' <summary>
    ''' Same conversion as GetVariableValueFromPP, but the value comes from solving the expression
    ''' text in the context of the given command rather than from a plain name lookup. The header
    ''' check uses it with the right side of each assignment.
    ''' </summary>
    Private Function GetVariableValueFromCmd(_cmd As PCDLRN.Command, _VariableName As String) As String


        Dim result As String = String.Empty

        Try
            Dim VariableValue As String = String.Empty

            ' Solving at the command takes in whatever the expression refers to at that point of
            ' the program.
            Dim variable As PCDLRN.Variable = _cmd.OptimizedSolveExpression(_VariableName)

            If variable IsNot Nothing Then
                Select Case variable.VariableType
                    Case VARIABLE_TYPE_TYPES.VARIABLE_TYPE_LONG
                        VariableValue = CStr(variable.LongValue).Replace("""", "")
                    Case VARIABLE_TYPE_TYPES.VARIABLE_TYPE_STRING
                        VariableValue = variable.StringValue.Replace("""", "")
                    Case VARIABLE_TYPE_TYPES.VARIABLE_TYPE_DOUBLE
                        VariableValue = variable.DoubleValue.ToString
                    Case Else
                        Throw New Exception("Not yet supported VariableType - " & CInt(variable.VariableType))
                End Select

            End If

            result = VariableValue

        Catch ex As Exception

            Dim MethodeName As String = String.Format("{0} - {1}()",
                                            ConstClassName,
                                            NameOf(GetVariableValueFromCmd))

            MessageBoxUtils.WPFMessageBox.Show(ex.Message,
                                               MethodeName,
                                               MessageBoxButton.OK,
                                               MessageBoxImage.Exclamation)

        End Try

        Return result

    End Function

    ''' <summary>
    ''' Fills the CSV fields of one feature and appends its line to CSVLinesForExport. Returns True
    ''' only when a line was added. Missing operands, failed measurements, unsupported types and
    ''' exceptions return False and add no line; the first two kinds and unsupported types also
    ''' leave entries in ErrorList or the ID lists.
    ''' </summary>
    Public Function Process_IXVIVANIppFeature(sFeatureID As String,
                                          ImportCSVFileFromComment As ClsImportIXVIVANIppCSVFileFromComment,
                                          ByRef IXVIVANIppFeature As ClsFeature) As Boolean

        Dim ReturnValue As Boolean = False


        Dim MethodeName As String = String.Format("{0} - {1}",
                                ConstClassName,
                                "Process_IXVIVANIppFeature")

        Try

            Dim cmds As PCDLRN.Commands = PP.Commands


            Dim FeatureDictionary As Dictionary(Of String, String) = IXVIVANIppFeature.FeatureDictionary


            Dim IXVIVANIppFeatureType As String = IXVIVANIppFeature.Type

            ' Field positions are looked up by name in the trimmed header of the source CSV;
            ' IndexOf gives -1 for a name that is not there.
            Dim HeaderOfCsvFileTrimmedList As List(Of String) = ImportCSVFileFromComment.HeaderFieldsTrimmedList

            ' Done before any formatting, so every value of this feature uses the class-wide
            ' culture.
            IXVIVANIppFeature.CultureInfo = IXVIVANIppExport.CultureInfo

            Dim FeatureIndexOfInspectionCategory As Integer = HeaderOfCsvFileTrimmedList.IndexOf("InspectionCategories")

            Dim FeatureIndexOfComponentVariant As Integer = HeaderOfCsvFileTrimmedList.IndexOf("Component.ID")

            ' The five header values go into every feature before branching on its type, including
            ' features that end without a line.
            IXVIVANIppFeature.FeatureFields(HeaderOfCsvFileTrimmedList.IndexOf("InspectionCategories")) = Me.InspectionCategory
            IXVIVANIppFeature.FeatureFields(HeaderOfCsvFileTrimmedList.IndexOf("Component.ID")) = Me.Partnumber
            IXVIVANIppFeature.FeatureFields(HeaderOfCsvFileTrimmedList.IndexOf("History.DateTime")) = Me.TimeStamp
            IXVIVANIppFeature.FeatureFields(HeaderOfCsvFileTrimmedList.IndexOf("Component.Variant")) = Me.ComponentVariant
            IXVIVANIppFeature.FeatureFields(HeaderOfCsvFileTrimmedList.IndexOf("InspectionGroup")) = Me.InspectionGroup

            Select Case IXVIVANIppFeatureType


                ' PLN features fall through with no fields computed, no line and no error entry,
                ' so the method returns False for them.
                Case "PLN"

                ' An FRM feature combines up to four operand features named in its dictionary and
                ' exports the ranges of their deltas.
                Case "FRM"

                    Dim FeatureLineList As New clsFeatures

                    Dim ListOfCommands As New List(Of PCDLRN.Command)

                    Dim ListOfIXVIVANIppFeatures As New List(Of ClsFeature)

                    For index As Integer = 1 To 4

                        ' Operand keys that are absent or empty are skipped. A feature with
                        ' operands 1 and 3 set therefore combines just those two.
                        If FeatureDictionary.ContainsKey($"CalculationNominalElement.Operand{index.ToString}") Then

                            Dim FeatureID As String = FeatureDictionary($"CalculationNominalElement.Operand{index.ToString}")

                            If String.IsNullOrEmpty(FeatureID) Then

                                Continue For
                            Else

                                ' Prüfen, ob Feature vorhanden ist

                                Dim cmd As PCDLRN.Command = cmds.Item(FeatureID)

                                ' One missing operand abandons the whole feature. The error code
                                ' is added once per export, while the operand ID is added on every
                                ' occurrence.
                                If cmd Is Nothing Then

                                    If ImportCSVFileFromComment.ErrorList.IndexOf(ENUM_ERROR.COMMAND_NOT_FOUND) = -1 Then
                                        ImportCSVFileFromComment.ErrorList.Add(ENUM_ERROR.COMMAND_NOT_FOUND)
                                    End If

                                    Me.CommandNotPresentInPPList.Add(FeatureID)

                                    ReturnValue = False

                                    Exit Function

                                Else

                                    ' The operand must also be a key in FeatureList; if it is not,
                                    ' the indexer throws and the catch block reports it.
                                    Dim Feature As ClsFeature = ImportCSVFileFromComment.FeatureList(FeatureID)

                                    ' A failed measurement ends the feature here without an error
                                    ' entry from this method.
                                    If Not Feature.GetMeasuredFeature(Me, ImportCSVFileFromComment, cmds.Application) Then Exit Function
                                    ' Measuring resets the operand's Delta; the ranges below are taken over the deltas.
                                    Feature.Delta = Feature.MeasuredPoint - Feature.NominalPoint

                                    FeatureLineList.Add(Feature)

                                End If

                            End If

                        End If

                    Next

                    ' String.Format with "{0:F4}" uses the current culture, not the feature's
                    ' CultureInfo. A range of 0.01234 gives "0.0123" under English and "0,0123"
                    ' under German.
                    Dim DeltaX As String = String.Format("{0:F4}", FeatureLineList.RangeX)

                    Dim DeltaY As String = String.Format("{0:F4}", FeatureLineList.RangeY)

                    Dim DeltaZ As String = String.Format("{0:F4}", FeatureLineList.RangeZ)

                    Dim DeltaV As String = String.Format("{0:F4}", FeatureLineList.RangeV)

                    ' For FRM the range values go into the origin columns as well as the deviation
                    ' columns below.
                    IXVIVANIppFeature.FeatureFields(HeaderOfCsvFileTrimmedList.IndexOf("IPE.Origin.X")) = DeltaX

                    IXVIVANIppFeature.FeatureFields(HeaderOfCsvFileTrimmedList.IndexOf("IPE.Origin.Y")) = DeltaY

                    IXVIVANIppFeature.FeatureFields(HeaderOfCsvFileTrimmedList.IndexOf("IPE.Origin.Z")) = DeltaZ

                    IXVIVANIppFeature.FeatureFields(HeaderOfCsvFileTrimmedList.IndexOf("QC.DeviationPos.X")) = DeltaX
                    IXVIVANIppFeature.FeatureFields(HeaderOfCsvFileTrimmedList.IndexOf("QC.DeviationPos.Y")) = DeltaY
                    IXVIVANIppFeature.FeatureFields(HeaderOfCsvFileTrimmedList.IndexOf("QC.DeviationPos.Z")) = DeltaZ
                    ' RangeV goes into the first deviation characteristic.
                    IXVIVANIppFeature.FeatureFields(HeaderOfCsvFileTrimmedList.IndexOf("QC.DeviationCharacteristic.1")) = DeltaV

                    Me.CSVLinesForExport.Add(IXVIVANIppFeature.CreateFeatureLineForCSVExport)

                    ReturnValue = True


                ' An ABS feature measures the distance between two operand features and exports
                ' the components selected by Ausgabesteuerung.
                Case "ABS"
                    ' Both operand keys must be in the dictionary; a missing key throws and the
                    ' catch block reports it.
                    Dim Operand1 As String = FeatureDictionary("CalculationNominalElement.Operand1")
                    Dim Operand2 As String = FeatureDictionary("CalculationNominalElement.Operand2")

                    Dim Feature1 As Command = cmds.Item(Operand1)
                    Dim Feature2 As Command = cmds.Item(Operand2)

                    ' The first missing operand ends the feature, so a second missing one is not
                    ' recorded in that call.
                    If Feature1 Is Nothing Then
                        If ImportCSVFileFromComment.ErrorList.IndexOf(ENUM_ERROR.COMMAND_NOT_FOUND) = -1 Then
                            ImportCSVFileFromComment.ErrorList.Add(ENUM_ERROR.COMMAND_NOT_FOUND)
                        End If

                        Me.CommandNotPresentInPPList.Add(Operand1)

                        ReturnValue = False

                        Exit Function

                    End If


                    If Feature2 Is Nothing Then
                        If ImportCSVFileFromComment.ErrorList.IndexOf(ENUM_ERROR.COMMAND_NOT_FOUND) = -1 Then
                            ImportCSVFileFromComment.ErrorList.Add(ENUM_ERROR.COMMAND_NOT_FOUND)
                        End If

                        Me.CommandNotPresentInPPList.Add(Operand2)

                        ReturnValue = False

                        Exit Function

                    End If


                    If Feature1 Is Nothing OrElse Feature2 Is Nothing Then

                        Me.CommandNotPresentInPPList.Add(sFeatureID)

                        ReturnValue = False

                        Exit Function

                    End If

                    Dim OperandFeature1 As ClsFeature = ImportCSVFileFromComment.FeatureList(Operand1)
                    Dim OperandFeature2 As ClsFeature = ImportCSVFileFromComment.FeatureList(Operand2)

                    ' Both operands are measured before either result is checked, so the second is
                    ' measured even when the first fails.
                    Dim IsMeasured1 As Boolean = OperandFeature1.GetMeasuredFeature(Me, ImportCSVFileFromComment, PCD)
                    Dim IsMeasured2 As Boolean = OperandFeature2.GetMeasuredFeature(Me, ImportCSVFileFromComment, PCD)

                    ' A failed measurement ends the feature without adding an error code here.
                    If Not IsMeasured1 OrElse Not IsMeasured2 Then

                        ReturnValue = False

                        Exit Function

                    End If

                    ' auf die nach IXVIVAN Vogabe auszugebenden Werte rechnen

                    Dim IXVIVANIppDimension As New WAI.Distance(OperandFeature1.MeasuredPoint,
                            OperandFeature2.MeasuredPoint,
                            OperandFeature1.MeasuredDeltaAVector)


                    ' Export der Zahlen für das CSV File a) Type 
                    ' IPE.Characteristic.1 = direcht: entweder Type = direct oder 3D
                    ' IPE.Characteristic.2 = X
                    ' IPE.Characteristic.3 = Y 
                    ' IPE.Characteristic.4 = Z
                    ' IPE.Characteristic.5 = Angle

                    Dim Value As String
                    ' Each flag fills its own column on its own; a flag that is not set leaves
                    ' that column with its previous content.
                    If IXVIVANIppFeature.Ausgabesteuerung.Is_1 Then
                        Value = ClsFeature.GetFormattedCoordinate(IXVIVANIppDimension.Direct, IXVIVANIppFeature.CultureInfo)

                        IXVIVANIppFeature.FeatureFields(HeaderOfCsvFileTrimmedList.IndexOf("IPE.Characteristic.1")) = Value

                    End If
                    If IXVIVANIppFeature.Ausgabesteuerung.Is_2 Then
                        Value = ClsFeature.GetFormattedCoordinate(IXVIVANIppDimension.X, IXVIVANIppFeature.CultureInfo)

                        IXVIVANIppFeature.FeatureFields(HeaderOfCsvFileTrimmedList.IndexOf("IPE.Characteristic.2")) = Value
                    End If

                    If IXVIVANIppFeature.Ausgabesteuerung.Is_3 Then
                        Value = ClsFeature.GetFormattedCoordinate(IXVIVANIppDimension.Y, IXVIVANIppFeature.CultureInfo)

                        IXVIVANIppFeature.FeatureFields(HeaderOfCsvFileTrimmedList.IndexOf("IPE.Characteristic.3")) = Value
                    End If

                    If IXVIVANIppFeature.Ausgabesteuerung.Is_4 Then
                        Value = ClsFeature.GetFormattedCoordinate(IXVIVANIppDimension.Z, IXVIVANIppFeature.CultureInfo)

                        IXVIVANIppFeature.FeatureFields(HeaderOfCsvFileTrimmedList.IndexOf("IPE.Characteristic.4")) = Value
                    End If

                    If IXVIVANIppFeature.Ausgabesteuerung.Is_5 Then
                        Value = ClsFeature.GetFormattedCoordinate(IXVIVANIppDimension.dA, IXVIVANIppFeature.CultureInfo)

                        IXVIVANIppFeature.FeatureFields(HeaderOfCsvFileTrimmedList.IndexOf("IPE.Characteristic.5")) = Value
                    End If


                    ' Reached whatever the flags are, so an ABS feature with no flag set still
                    ' adds a line holding only the header and inherited fields.
                    Me.CSVLinesForExport.Add(IXVIVANIppFeature.CreateFeatureLineForCSVExport)

                    ReturnValue = True

                ' Point-like types: each is measured itself, gets its measured position and its
                ' deviation from nominal, and then some type-specific characteristics.
                Case "FPT",
                     "KPT",
                     "BPT",
                     "KRE",
                     "SYP",
                     "LLO",
                     "RLO",
                     "SPT"

                    ' A failed measurement ends the feature with False and no line.
                    If Not IXVIVANIppFeature.GetMeasuredFeature(Me, ImportCSVFileFromComment, PCD) Then

                        Exit Function


                    Else

                        Select Case IXVIVANIppFeatureType

                            Case "LLO",
                                 "RLO"
                                ' das Feature Strecke

                            Case Else

                        End Select


                        ' Delta bei Point
                        IXVIVANIppFeature.Delta = IXVIVANIppFeature.MeasuredPoint - IXVIVANIppFeature.NominalPoint

                        ' The origin columns get the measured coordinates, not the nominal ones.
                        ' For measured (10.2, 5, 3) and nominal (10, 5.1, 3), the delta used below
                        ' is (0.2, -0.1, 0).
                        Dim MeasuredPointX As String = ClsFeature.GetFormattedCoordinate(IXVIVANIppFeature.MeasuredPoint.X, IXVIVANIppFeature.CultureInfo)
                        Dim MeasuredPointY As String = ClsFeature.GetFormattedCoordinate(IXVIVANIppFeature.MeasuredPoint.Y, IXVIVANIppFeature.CultureInfo)
                        Dim MeasuredPointZ As String = ClsFeature.GetFormattedCoordinate(IXVIVANIppFeature.MeasuredPoint.Z, IXVIVANIppFeature.CultureInfo)

                        IXVIVANIppFeature.FeatureFields(HeaderOfCsvFileTrimmedList.IndexOf("IPE.Origin.X")) = MeasuredPointX
                        IXVIVANIppFeature.FeatureFields(HeaderOfCsvFileTrimmedList.IndexOf("IPE.Origin.Y")) = MeasuredPointY
                        IXVIVANIppFeature.FeatureFields(HeaderOfCsvFileTrimmedList.IndexOf("IPE.Origin.Z")) = MeasuredPointZ

                        ' Deviation columns take the delta just computed, formatted with the
                        ' feature's culture.
                        Dim DeltaMeasuredPointX As String = ClsFeature.GetFormattedCoordinate(IXVIVANIppFeature.Delta.X, IXVIVANIppFeature.CultureInfo)
                        Dim DeltaMeasuredPointY As String = ClsFeature.GetFormattedCoordinate(IXVIVANIppFeature.Delta.Y, IXVIVANIppFeature.CultureInfo)
                        Dim DeltaMeasuredPointZ As String = ClsFeature.GetFormattedCoordinate(IXVIVANIppFeature.Delta.Z, IXVIVANIppFeature.CultureInfo)

                        IXVIVANIppFeature.FeatureFields(HeaderOfCsvFileTrimmedList.IndexOf("QC.DeviationPos.X")) = DeltaMeasuredPointX
                        IXVIVANIppFeature.FeatureFields(HeaderOfCsvFileTrimmedList.IndexOf("QC.DeviationPos.Y")) = DeltaMeasuredPointY
                        IXVIVANIppFeature.FeatureFields(HeaderOfCsvFileTrimmedList.IndexOf("QC.DeviationPos.Z")) = DeltaMeasuredPointZ


                        Select Case IXVIVANIppFeatureType


                            ' For these three types the first deviation characteristic is
                            ' ComputeRT, and only when flag 1 is set.
                            Case "FPT", "KPT", "BPT"

                                If IXVIVANIppFeature.Ausgabesteuerung.Is_1 Then

                                    Dim DeviationCharacteristic1_Value As String

                                    ' ComputeRT is computed after Delta has been set above.
                                    DeviationCharacteristic1_Value = ClsFeature.GetFormattedCoordinate(IXVIVANIppFeature.ComputeRT, IXVIVANIppFeature.CultureInfo)

                                    IXVIVANIppFeature.FeatureFields(HeaderOfCsvFileTrimmedList.IndexOf("QC.DeviationCharacteristic.1")) = DeviationCharacteristic1_Value
                                End If


                            Case "SYP", "SPT"


                            ' KRE writes the measured diameter unconditionally and its difference
                            ' from nominal only under flag 1; 12.05 measured against 12.00 gives
                            ' 0.05.
                            Case "KRE"

                                Dim MeasuredDiameter As String
                                Dim DiameterDifference As String


                                ' GetFormattedString is used for the measured size,
                                ' GetFormattedCoordinate for the difference.
                                MeasuredDiameter = ClsFeature.GetFormattedString(IXVIVANIppFeature.MeasuredDiameter, IXVIVANIppFeature.CultureInfo)
                                IXVIVANIppFeature.FeatureFields(HeaderOfCsvFileTrimmedList.IndexOf("IPE.Characteristic.1")) = MeasuredDiameter

                                DiameterDifference = ClsFeature.GetFormattedCoordinate(IXVIVANIppFeature.MeasuredDiameter - IXVIVANIppFeature.NominalDiameter, IXVIVANIppFeature.CultureInfo)
                                If IXVIVANIppFeature.Ausgabesteuerung.Is_1 Then
                                    IXVIVANIppFeature.FeatureFields(HeaderOfCsvFileTrimmedList.IndexOf("QC.DeviationCharacteristic.1")) = DiameterDifference
                                End If


                            ' LLO and RLO export width and length as characteristics 1 and 2, each
                            ' with its difference from nominal.
                            Case "LLO", "RLO"

                                Dim MeasuredWidth As String
                                Dim WidthDifference As String

                                MeasuredWidth = ClsFeature.GetFormattedString(IXVIVANIppFeature.MeasuredWidth, IXVIVANIppFeature.CultureInfo)

                                IXVIVANIppFeature.FeatureFields(HeaderOfCsvFileTrimmedList.IndexOf("IPE.Characteristic.1")) = MeasuredWidth

                                WidthDifference = ClsFeature.GetFormattedCoordinate(IXVIVANIppFeature.MeasuredWidth - IXVIVANIppFeature.NominalWidth, IXVIVANIppFeature.CultureInfo)
                                ' Both difference columns for LLO and RLO are gated by flag 1, the
                                ' width one here and the length one below.
                                If IXVIVANIppFeature.Ausgabesteuerung.Is_1 Then
                                    IXVIVANIppFeature.FeatureFields(HeaderOfCsvFileTrimmedList.IndexOf("QC.DeviationCharacteristic.1")) = WidthDifference
                                End If

                                Dim MeasuredLength As String
                                Dim LengthDifference As String

                                MeasuredLength = ClsFeature.GetFormattedString(IXVIVANIppFeature.MeasuredLength, IXVIVANIppFeature.CultureInfo)

                                IXVIVANIppFeature.FeatureFields(HeaderOfCsvFileTrimmedList.IndexOf("IPE.Characteristic.2")) = MeasuredLength

                                LengthDifference = ClsFeature.GetFormattedCoordinate(IXVIVANIppFeature.MeasuredLength - IXVIVANIppFeature.NominalLength, IXVIVANIppFeature.CultureInfo)
                                ' Same flag as for the width, so flag 1 controls both deviation
                                ' characteristics of these types.
                                If IXVIVANIppFeature.Ausgabesteuerung.Is_1 Then
                                    IXVIVANIppFeature.FeatureFields(HeaderOfCsvFileTrimmedList.IndexOf("QC.DeviationCharacteristic.2")) = LengthDifference
                                End If


                            Case Else

                                If ImportCSVFileFromComment.ErrorList.IndexOf(ENUM_ERROR.UNSUPPORTED_FEATURETYPES_FOUND) = -1 Then
                                    ImportCSVFileFromComment.ErrorList.Add(ENUM_ERROR.UNSUPPORTED_FEATURETYPES_FOUND)
                                End If

                                If UnsupportedFeatureTypes.IndexOf(IXVIVANIppFeatureType) = -1 Then
                                    UnsupportedFeatureTypes.Add(IXVIVANIppFeatureType)
                                End If


                        End Select

                        Dim IXVIVANIppFeatureLineForExport3 As String

                        IXVIVANIppFeatureLineForExport3 = IXVIVANIppFeature.CreateFeatureLineForCSVExport

                        Trace.WriteLine(IXVIVANIppFeatureLineForExport3)


                        Me.CSVLinesForExport.Add(IXVIVANIppFeatureLineForExport3)

                        ReturnValue = True

                    End If

                ' Any type not listed above is recorded once in ErrorList and once in
                ' UnsupportedFeatureTypes, and produces no line.
                Case Else


                    If ImportCSVFileFromComment.ErrorList.IndexOf(ENUM_ERROR.UNSUPPORTED_FEATURETYPES_FOUND) = -1 Then
                        ImportCSVFileFromComment.ErrorList.Add(ENUM_ERROR.UNSUPPORTED_FEATURETYPES_FOUND)
                    End If

                    If UnsupportedFeatureTypes.IndexOf(IXVIVANIppFeatureType) = -1 Then
                        UnsupportedFeatureTypes.Add(IXVIVANIppFeatureType)
                    End If


            End Select

        Catch ex As Exception

            ' Exceptions are shown and swallowed; ReturnValue is still False because it is set to
            ' True only after the line has been added.
            MessageBoxUtils.WPFMessageBox.Show(ex.Message,
                                                MethodeName,
                                                MessageBoxButton.OK,
                                                MessageBoxImage.Information)

        End Try

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Finds the comment that follows the inspection-files marker command and wraps it. Returns
    ''' Nothing when there is no part program, no marker, or when the next command is not a comment.
    ''' ExportToIXVIVANIpp then falls back to the CSV source.
    ''' </summary>
    Private Function GetImbeddedInspectionFileCommentCommand() As Common.PCDWrapper.ClsCommandWrapper

        Dim cmd As Common.PCDWrapper.ClsCommandWrapper = Nothing

        Dim MethodeName As String = String.Format("{0} - {1}",
                   ConstClassName,
                   "GetImbeddedInspectionFileCommentCommand")

        Try

            ' In Import Gruppen nach Kommentaren einlesen

            Dim commentcommand As Object = Nothing

            If PP IsNot Nothing Then

                ' Held as Object, so the Next() call below is late-bound.
                commentcommand = PP.Commands.Item(ClsInspectionFiles.Const_InspectionFiles_Comment)

                If commentcommand IsNot Nothing Then

                    ' Moves the marker command object itself to the command after it; the wrapper
                    ' is then built from that next command.
                    commentcommand.Next()

                    Dim tmpCmd As New Common.PCDWrapper.ClsCommandWrapper(commentcommand, Nothing)

                    ' Only a comment can hold the serialized inspection files, so any other
                    ' command type counts as not found.
                    If tmpCmd.IsComment Then

                        cmd = tmpCmd

                    End If

                End If

            End If

        Catch ex As Exception

            MessageBox.Show(ex.Message, MethodeName, MessageBoxButton.OK, MessageBoxImage.Exclamation)

        End Try

        Return cmd

    End Function

    ''' <summary>
    ''' Declared here alongside the ViewModelBase base class; the setters in this class raise it
    ''' through OnPropertyChanged.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Property names are passed as literal strings, so a renamed property must have its string
    ''' updated too, or bindings will miss the change.
    ''' </summary>
    Protected Sub OnPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub


End Class
