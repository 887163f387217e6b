' Holds the state the main window binds to. The constructor first initializes defaults and then
' parses the command line, storing True in IsCommandLineHasError when the arguments cannot be
' used. Initialization builds the title from the application version, the process bitness and the
' file version of CsvRsh.dll beside the executing assembly, and creates the status bar, feature
' collections and scale transform. The command line must name a company, one or more existing
' input files and an output file in an existing directory. These end up in SelectedFirma,
' InputFileList, BFCFileName and FI_OutFile. Most properties raise PropertyChanged when set, but
' IsCommandLineHasError and InputFileList do not.
Imports System.Reflection
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media
Imports Common.BasisKlassen
Imports ZalviRio.Feature
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.CommonEnumerations

Public Class ViewModel_MainWindow : Implements INotifyPropertyChanged
    ''' <summary>
    ''' Prefix for error message box captions; it is joined with the method name as "class -
    ''' method".
    ''' </summary>
    Private Const ConstClassName As String = "ViewModel_MainWindow"

    ''' <summary>
    ''' True means the command line was malformed or pointed to a missing file or directory. It is
    ''' set once by the constructor and is not announced through PropertyChanged.
    ''' </summary>
    Private _IsCommandLineHasError As Boolean
    Public Property IsCommandLineHasError As Boolean
        Get
            Return _IsCommandLineHasError
        End Get
        Set(value As Boolean)
            _IsCommandLineHasError = value
        End Set
    End Property

    ''' <summary>
    ''' Trimmed input file paths from the -InputFiles argument, in the order given. The list is
    ''' recreated empty at the start of each parse.
    ''' </summary>
    Private _InputFileList As List(Of String)
    Public Property InputFileList As List(Of String)
        Get
            Return _InputFileList
        End Get
        Set(value As List(Of String))
            _InputFileList = value
        End Set
    End Property

    ''' <summary>
    ''' InitMainWindow must run before parsing, because parsing assigns SelectedFirma after the
    ''' reset made there. Both steps catch and show their own errors, so construction does not
    ''' throw.
    ''' </summary>
    Public Sub New()
        Dim I_FncName As String = String.Format("{0} - {1}", ConstClassName, "Sub New()")
        Try
            InitMainWindow()
            Me.IsCommandLineHasError = VerifyCommandLineArgumentsHasErrors()
        Catch ex As Exception
            MessageBox.Show(ex.Message, I_FncName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' CodeBase is a URI, so UriBuilder.Path gives an escaped path. UnescapeDataString restores
    ''' characters such as spaces: a path with %20 becomes one with a space. FileInfo.DirectoryName
    ''' then drops the file name.
    ''' </summary>
    Public Shared ReadOnly Property AssemblyDirectory() As String
        Get
            Dim I_CodeBase As String = Assembly.GetExecutingAssembly().CodeBase
            Dim I_Uri As New UriBuilder(I_CodeBase)
            Dim I_Path As String = Uri.UnescapeDataString(I_Uri.Path)
            Dim I_FileInfo As IO.FileInfo = New IO.FileInfo(I_Path)
            Return I_FileInfo.DirectoryName
        End Get
    End Property


    ''' <summary>
    ''' Stored and announced only; nothing in this class reads it.
    ''' </summary>
    Protected _Window As Window
    Public Property Window As Window
        Get
            Return Me._Window
        End Get
        Set(value As Window)
            Me._Window = value
            OnPropertyChanged("Window")
        End Set
    End Property

    Protected _IMMFeatureList As List(Of IMMFeature)
    Public Property IMMFeatureList As List(Of IMMFeature)
        Get
            Return Me._IMMFeatureList
        End Get
        Set(value As List(Of IMMFeature))
            Me._IMMFeatureList = value
            OnPropertyChanged("IMMFeatureList")
        End Set
    End Property

    Protected _ExceptionsList As List(Of String)
    Public Property ExceptionsList As List(Of String)
        Get
            Return Me._ExceptionsList
        End Get
        Set(value As List(Of String))
            Me._ExceptionsList = value
            OnPropertyChanged("ExceptionsList")
        End Set
    End Property

    Protected _SupportedFeaturesList As List(Of String)
    Public Property SupportedFeaturesList As List(Of String)
        Get
            Return Me._SupportedFeaturesList
        End Get
        Set(value As List(Of String))
            Me._SupportedFeaturesList = value
            OnPropertyChanged("SupportedFeaturesList")
        End Set
    End Property

    Protected _Title As String
    Public Property Title As String
        Get
            Return Me._Title
        End Get
        Set(value As String)
            Me._Title = value
            OnPropertyChanged("Title")
        End Set
    End Property

    ''' <summary>
    ''' Stays Nothing until assigned from outside; InitMainWindow does not create it.
    ''' </summary>
    Protected _VM_MMFeatures As ViewModel_MMFeatures
    Public Property VM_MMFeatures As ViewModel_MMFeatures
        Get
            Return Me._VM_MMFeatures
        End Get
        Set(value As ViewModel_MMFeatures)
            Me._VM_MMFeatures = value
            OnPropertyChanged("VM_MMFeatures")
        End Set
    End Property

    Protected _VM_StatusBar As ViewModel_StatusBar
    Public Property VM_StatusBar As ViewModel_StatusBar
        Get
            Return Me._VM_StatusBar
        End Get
        Set(value As ViewModel_StatusBar)
            Me._VM_StatusBar = value
            OnPropertyChanged("VM_StatusBar")
        End Set
    End Property

    Protected _Cursor As Cursor
    Public Property Cursor As Cursor
        Get
            Return Me._Cursor
        End Get
        Set(value As Cursor)
            Me._Cursor = value
            OnPropertyChanged("Cursor")
        End Set
    End Property

    ''' <summary>
    ''' Percent zoom: assigning 150 sets both scale factors of ScaleTransform to 1.5. ScaleTransform
    ''' must already exist, which InitMainWindow ensures. A notification for ScaleTransform is
    ''' raised as well, because its values changed.
    ''' </summary>
    Protected _SliderValue As Double
    Public Property SliderValue As Double
        Get
            Return Me._SliderValue
        End Get
        Set(value As Double)
            Me._SliderValue = value
            Me.ScaleTransform.ScaleX = value / 100
            Me.ScaleTransform.ScaleY = value / 100
            OnPropertyChanged("SliderValue")
            OnPropertyChanged("ScaleTransform")
        End Set
    End Property

    Protected _ScaleTransform As ScaleTransform
    Public Property ScaleTransform As ScaleTransform
        Get
            Return Me._ScaleTransform
        End Get
        Set(value As ScaleTransform)
            Me._ScaleTransform = value
            OnPropertyChanged("ScaleTransform")
        End Set
    End Property

    Protected _SDKVersion As String
    Public Property SDKVersion As String
        Get
            Return Me._SDKVersion
        End Get
        Set(value As String)
            Me._SDKVersion = value
            OnPropertyChanged("SDKVersion")
        End Set
    End Property

    Protected _BFCFileName As String
    Public Property BFCFileName As String
        Get
            Return Me._BFCFileName
        End Get
        Set(value As String)
            Me._BFCFileName = value
            OnPropertyChanged("BFCFileName")
        End Set
    End Property

    Protected _FI_OutFile As IO.FileInfo
    Public Property FI_OutFile As IO.FileInfo
        Get
            Return Me._FI_OutFile
        End Get
        Set(value As IO.FileInfo)
            Me._FI_OutFile = value
            OnPropertyChanged("FI_OutFile")
        End Set
    End Property

    Protected _SelectedFirma As ENUM_COMPANIES
    ''' <summary>
    ''' Each assignment is written to the application settings and saved at once, so the chosen
    ''' company persists across runs.
    ''' </summary>
    Property SelectedFirma As ENUM_COMPANIES
        Get
            Return Me._SelectedFirma
        End Get
        Set(value As ENUM_COMPANIES)
            Me._SelectedFirma = value
            My.Settings.SelectedFirma = value
            My.Settings.Save()
            OnPropertyChanged("SelectedFirma")
        End Set
    End Property

    Protected _FeaturesInExecutionOrder As ICSVFeatures
    Property FeaturesInExecutionOrder As ICSVFeatures
        Get
            Return Me._FeaturesInExecutionOrder
        End Get
        Set(value As ICSVFeatures)
            Me._FeaturesInExecutionOrder = value
            OnPropertyChanged("FeaturesInExecutionOrder")
        End Set
    End Property

    Protected _VM_ICSVFeatures As ViewModel_ICSVFeatures
    Property VM_ICSVFeatures As ViewModel_ICSVFeatures
        Get
            Return Me._VM_ICSVFeatures
        End Get
        Set(value As ViewModel_ICSVFeatures)
            Me._VM_ICSVFeatures = value
            OnPropertyChanged("VM_ICSVFeatures")
        End Set
    End Property


    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    Public Function Get_WindowTitle(Optional IsApplicationReady As Boolean = False) As String
        Dim I_Title As String = String.Empty
        Dim I_FncName As String = String.Format("{0} - {1}", ConstClassName, "Get_WindowTitle")
        Try
            Dim I_Version As Version
            Dim I_WindowTitle As String = String.Empty
            I_Version = My.Application.Info.Version
            I_WindowTitle = "ConvertToBFC" + " " + _
                                             I_Version.Major.ToString + "." + _
                                             I_Version.Minor.ToString + "." + _
                                             I_Version.Build.ToString + "." + _
                                             I_Version.Revision.ToString

            If Environment.Is64BitProcess = True Then
                I_WindowTitle = I_WindowTitle + " 64"
            Else
                I_WindowTitle = I_WindowTitle + " 86"
            End If

            I_Title = I_WindowTitle
        Catch ex As Exception
            MessageBox.Show(ex.Message, I_FncName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return I_Title
    End Function

    ''' <summary>
    ''' Assigns backing fields directly, so no PropertyChanged fires while the object is being
    ''' built. The status bar receives this instance here and later reads its ScaleTransform through
    ''' it.
    ''' </summary>
    Private Sub InitMainWindow()
        Dim I_FncName As String = String.Format("{0} - {1}", ConstClassName, "InitMainWindow")
        Try
            Me._VM_ICSVFeatures = New ViewModel_ICSVFeatures
            Me._VM_StatusBar = New ViewModel_StatusBar(Me)
            Me._FeaturesInExecutionOrder = New ICSVFeatures
            ' This resets the company through the field, not the setter. The saved setting is
            ' therefore not overwritten; the command line is parsed after this and sets the
            ' company through the setter.
            Me._SelectedFirma = ENUM_COMPANIES.none
            ' A new ScaleTransform has scale 1, which matches the slider value of 100 assigned
            ' without the setter.
            Me._ScaleTransform = New ScaleTransform
            Me._SliderValue = 100

            ' The title is first set without the SDK part, so if reading the DLL version below
            ' fails, the title keeps only version and bitness.
            Me._Title = Get_WindowTitle()
            Trace.WriteLine("Title: " & Me.Title)

            ' CsvRsh.dll must sit in the assembly directory. If it is not found, GetVersionInfo
            ' throws and the message is shown. The title then gets no SDK suffix and
            ' ExceptionsList stays Nothing.
            Dim I_FileVersionInfo_CsvRsh As FileVersionInfo = FileVersionInfo.GetVersionInfo(AssemblyDirectory + "\CsvRsh.dll")
            Me._SDKVersion = I_FileVersionInfo_CsvRsh.FileMajorPart & "." & _
                            I_FileVersionInfo_CsvRsh.FileMinorPart & "." & _
                            I_FileVersionInfo_CsvRsh.FileBuildPart
            I_FileVersionInfo_CsvRsh = Nothing

            Me._Title += " - SDK Version: " + Me.SDKVersion

            Me._ExceptionsList = New List(Of String)

        Catch ex As Exception
            MessageBox.Show(ex.Message, I_FncName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True for an error. I_Result starts True and becomes False only after every check
    ''' passes, so each early Return and each caught exception reports an error.
    ''' </summary>
    Private Function VerifyCommandLineArgumentsHasErrors() As Boolean
        Dim I_Result As Boolean = True
        Dim I_FncName As String = String.Format("{0} - {1}", ConstClassName, "VerifyCommandLineArgumentsHasErrors")
        Try
            ' ConvertToBFC -Company <Company> -InputFiles test01.csv,test02.csv -OutputFile Test.bfc
            Me.InputFileList = New List(Of String)

            ' Element 0 is the program path, so a valid call has exactly seven elements. They form
            ' three switch/value pairs at fixed positions 1-2, 3-4 and 5-6, in the order Company,
            ' InputFiles, OutputFile.
            Dim CommandLineArgs() As String = Environment.GetCommandLineArgs
            Trace.WriteLine("Environment.CommandLine: " & Environment.CommandLine)
            Trace.WriteLine("Environment.CurrentDirectory: " & Environment.CurrentDirectory)
            Trace.WriteLine("Environment.Version: " & Environment.Version.ToString)

            For I = 0 To CommandLineArgs.Length - 1
                Trace.WriteLine("CommandLineArgs(" & I & ") = " & CommandLineArgs(I))
            Next

            Dim IsCompany As Boolean = False
            Dim IsInputFiles As Boolean = False
            Dim IsOutputFile As Boolean = False

            ' -Company <Company>       : Company
            ' -OutputFile file.bfc     : Output Datei
            If CommandLineArgs.Length = 7 Then
                ' Switch names are compared case-insensitively after trimming; their values are
                ' checked further down.
                If String.Equals(CommandLineArgs(1).Trim.ToUpper, "-Company".ToUpper) Then
                    IsCompany = True
                End If

                If String.Equals(CommandLineArgs(3).Trim.ToUpper, "-InputFiles".ToUpper) Then
                    IsInputFiles = True
                End If

                If String.Equals(CommandLineArgs(5).Trim.ToUpper, "-OutputFile".ToUpper) Then
                    IsOutputFile = True
                End If

                Trace.WriteLine("IsCompany: " & IsCompany.ToString)
                Trace.WriteLine("IsInputFiles: " & IsInputFiles.ToString)
                Trace.WriteLine("IsOutputFile: " & IsOutputFile.ToString)

                Trace.WriteLine("IsCompany: " & IsCompany.ToString)
                ' If any switch is not at its fixed position, the parse fails before any value is
                ' read or stored.
                If IsCompany = False Or IsInputFiles = False Or IsOutputFile = False Then
                    ' -Company kein Element gefunden oder
                    ' -InputFiles kein Element gefunden oder
                    ' -OutputFile kein Element gefunden
                    Trace.WriteLine("CommandLineArgs exception")
                    Return I_Result
                End If

                Dim S_Company As String = CommandLineArgs(2)
                Trace.WriteLine("Company: " & S_Company)
                ' Enum.Parse is case-sensitive here and also accepts a numeric string. It throws
                ' for an unknown name, which the catch turns into an error result. Assigning
                ' through the setter saves the company to the settings.
                Me.SelectedFirma = [Enum].Parse(GetType(ENUM_COMPANIES), S_Company)

                ' Es müssen 1-n Eingabe Dateien bereitgestellt werden
                Dim I_InputFiles() As String = CommandLineArgs(4).Split(",")
                ' Each comma-separated entry is trimmed and resolved against the current
                ' directory. The first missing file ends the parse with an error, leaving earlier
                ' files in InputFileList. An empty entry, as in "a.csv,", makes FileInfo throw.
                For Each S_File As String In I_InputFiles
                    S_File = S_File.Trim
                    Dim I_FI As New IO.FileInfo(S_File)
                    If I_FI.Exists = False Then
                        Trace.WriteLine("File does not exist exception: " & I_FI.FullName)
                        Return I_Result
                    End If
                    Me.InputFileList.Add(S_File)
                Next

                ' Es muss genau eine Ausgabe Datei verfügbar sein
                Me.BFCFileName = CommandLineArgs(6).Trim
                ' Only the output directory must exist; the file itself may be absent.
                Me.FI_OutFile = New IO.FileInfo(Me.BFCFileName)

                ' The thrown exception is caught below, shown in a message box and reported as an
                ' error.
                If Me.FI_OutFile.Directory.Exists = False Then
                    Throw New Exception("Output directory not found exception: " & Me.FI_OutFile.DirectoryName)
                End If

            Else
                Trace.WriteLine("CommandLineArgs exception")
                Return I_Result
            End If

            ' Reached only when all three arguments were accepted.
            I_Result = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, I_FncName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return I_Result
        End Try

        Return I_Result

    End Function


End Class
