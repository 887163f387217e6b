' Builds import features from an inspection plan object held by ClsCSVFeatures instead of from
' text lines, and defines a serializable header record. ClsEinlesenIppDMS receives the file, the
' feature collection and an optional BackgroundWorker in its constructor. Its Einlesen first
' indexes the plan's tolerances and characteristics by uuid into dictionaries on the plan, then
' walks the plan's elements. For each element it indexes geometric and group elements, creates a
' ClsCSVFeature, attaches the single characteristics that reference the element, and adds either a
' CSV_OPR operation or the feature itself to the collection. oCSVFileHeader holds string header
' fields, with save and load through XmlSerializer.
Option Explicit On
Option Strict Off

Imports Common.BasisKlassen
Imports System.IO
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.Resources
Imports Common.Resources.StringConverter
Imports IppDMSServiceLibraryNS
Imports IppDMSServiceLibraryNS.IppDmsNS
Imports System.ComponentModel
Imports System.Windows

''' <summary>
''' All three fields are read-only and set only by the second constructor. An instance built with
''' the parameterless one has no plan to read, so its Einlesen hits an exception at the first
''' access, shows it and returns False.
''' </summary>
Class ClsEinlesenIppDMS
    Private Const ConstClassName As String = "ClsEinlesenIppDMS"
    Private ReadOnly FI As FileInfo
    Private ReadOnly CSVFeatures As ProcessINSFile.ClsCSVFeatures
    Private ReadOnly AsyncWorker As BackgroundWorker

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Only a constructor may assign the read-only fields; the Try shows any exception in a message
    ''' box instead of rethrowing it.
    ''' </summary>
    Public Sub New(_FI As FileInfo,
                   ByRef _CSVFeatures As ProcessINSFile.ClsCSVFeatures,
                   Optional ByVal _AsyncWorker As BackgroundWorker = Nothing)

        Try
            FI = _FI
            CSVFeatures = _CSVFeatures
            AsyncWorker = _AsyncWorker

        Catch ex As Exception
            Dim strErrorMessage As String = String.Format("{0} - {1}", ConstClassName, "Sub New(1)")

            MessageBox.Show(ex.Message, strErrorMessage, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True after every element has been handled. Any exception, including one from the
    ''' dictionary indexing steps, shows a message box and returns False, leaving already added
    ''' features and dictionary entries in place.
    ''' </summary>
    Public Function Einlesen() As Boolean
        Einlesen = False
        Dim strErrorMessage As String = String.Format("{0} - {1}", ConstClassName, "Einlesen")

        Try
            Dim IppDMSPlan As IppDMSwh.IPlan = CSVFeatures.IppDmsPlan

            Dim ipes() As IPE = IppDMSPlan.InspectionPlan.IPE
            Dim QCs() As QC = IppDMSPlan.InspectionPlan.QC
            Dim Tolerances() As Tolerance = IppDMSPlan.InspectionPlan.Tolerance
            Dim CSVSettings = CSVFeatures.CSVSettings

            Dim iProgressInterval As Integer = 1
            Dim Localize = CSVFeatures.Localize

            Dim StatusBarInfo = New ClsStatusBarInfo
            StatusBarInfo.Message = String.Format("{0} {1}", Localize.Message.Activity_Read, FI.Name)
            StatusBarInfo.PGBMaximum = ipes.Length
            StatusBarInfo.HasAllDefined = True
            StatusBarInfo.IsIndeterminate = False

            ' Above 200 elements, progress is reported only every n-th element, where n is the
            ' count divided by 100 and rounded by CInt. For example, 450 elements give 4.5, which
            ' CInt rounds to 4, so reports come at i = 0, 4, 8 and so on. With 200 or fewer, every
            ' element reports.
            If ipes.Length > 200 Then
                iProgressInterval = CInt(ipes.Length / 100)
            End If

            Dim Coloumns() As String = New String() {}

            ' Tolerances are indexed before the element loop so the characteristics built there
            ' can find them by uuid.
            For i = 0 To Tolerances.Length - 1
                Dim Tolerance As Tolerance = Tolerances(i)
                IppDMSPlan.ToleranceDict.Add(Tolerance.SystemID.uuid, Tolerance)
            Next

            ' Every characteristic goes into QCDict, and TryCast on its runtime type also puts it
            ' into QCGroupDict or QCSingleDict; one that is neither is found only in QCDict.
            ' QCSingleDict must be complete before the element loop, which scans it once per
            ' element.
            For i = 0 To QCs.Length - 1
                Dim QC As QC = QCs(i)
                Dim QCSingle = TryCast(QC, QC_Single)
                Dim QCGroup = TryCast(QC, QC_Group)

                If Not QCGroup Is Nothing Then
                    IppDMSPlan.QCGroupDict.Add(QCGroup.SystemID.uuid, QCGroup)
                End If

                If Not QCSingle Is Nothing Then
                    IppDMSPlan.QCSingleDict.Add(QCSingle.SystemID.uuid, QCSingle)
                End If

                IppDMSPlan.QCDict.Add(QC.SystemID.uuid, QC)
            Next

            For i = 0 To ipes.Length - 1
                Dim ipe As IPE = ipes(i)
                Dim GeometricIPE = TryCast(ipe, IPE_Geometric)

                ' Geometric elements are stored as they are, while group elements are wrapped in a
                ' new IPEGroup before indexing. An element can fit one cast, both or neither, and
                ' all elements go on to the feature step below.
                If Not GeometricIPE Is Nothing Then
                    IppDMSPlan.IPEGeometricDict.Add(GeometricIPE.SystemID.uuid, GeometricIPE)
                End If

                Dim GroupIPE = TryCast(ipe, IPE_Group)

                If Not GroupIPE Is Nothing Then
                    Dim NewGroup As New IppDMSwh.IPEGroup(GroupIPE)
                    IppDMSPlan.IPEGroupDict.Add(GroupIPE.SystemID.uuid, NewGroup)
                End If

                Trace.WriteLine(String.Format("{0} Feature: {1} {2}", strErrorMessage, i + 1, ipe.name))

                If Not AsyncWorker Is Nothing AndAlso AsyncWorker.IsBusy Then
                    Dim Dummy As Integer = i Mod iProgressInterval

                    ' The worker receives the element index and the shared StatusBarInfo as user
                    ' state. Nothing is reported when no worker is given or it is not running.
                    If (i Mod iProgressInterval) = 0 Then
                        Dim iPercent As Integer = CInt(((CDbl(i) + 1) / ipes.Length) * 100)

                        AsyncWorker.ReportProgress(i, StatusBarInfo)
                    End If
                End If

                Dim ImportFeature = New ClsCSVFeature(CSVFeatures) With {.ImportType = ENUM_IMPORT_FROM.IPPDMS}

                ' An unnamed element gets a generated name written back into the plan object, so
                ' the name stays on the plan. For example, the third element (i = 2) whose runtime
                ' type is IPE_Geometric becomes EMPTYNAME_IPE_GEOMETRIC_3.
                If String.IsNullOrEmpty(ipe.name) Then
                    ipe.name = String.Format("EMPTYNAME_{0}_{1}", ipe.GetType.Name.ToUpper, i + 1)
                End If

                If ImportFeature Is Nothing Then
                    Throw New Exception("CSVFeature Is Nothing")
                End If

                With ImportFeature
                    .CSVFullFileName = FI.FullName
                    .CSVFileName = FI.Name

                    ' If the element cannot be read into the feature, it is skipped: no
                    ' characteristics are attached and nothing is added, though it stays in the
                    ' element dictionaries.
                    If .Read_DataFromIppDmsPlan(ipe, IppDMSPlan.InspectionPlan) Then
                        ' Each characteristic of the plan that refers to this element becomes a
                        ' QCSingle of its feature, which looks its tolerance up in ToleranceDict.
                        .IppDmsFeature.QCSingles = New IppDMSwh.QCSingles
                        For Each QCSingle As QC_Single In IppDMSPlan.QCSingleDict.Values
                            ' IPE_ref may be Nothing; the null-conditional then yields Nothing,
                            ' which If treats as False. A characteristic referencing several
                            ' elements is attached to each of them.
                            If QCSingle.IPE_ref?.Any(Function(r) r.uuid = ipe.SystemID.uuid) Then
                                .IppDmsFeature.QCSingles.Add(New IppDMSwh.QCSingle(QCSingle, IppDMSPlan))
                            End If
                        Next

                        ' SYM, ABS, SYP and DIST become operations listing their operand elements;
                        ' all other types are added as plain features.
                        Select Case ImportFeature.CSVFeatureType
                            Case "SYM", "ABS", "SYP", "DIST"

                                Dim newCSV_OPR = New ProcessINSFile.CSV_OPR With {.CSVFeature = ImportFeature, .Name = ImportFeature.CSVFeatureName,
                                                                                  .OperationType = ImportFeature.CSVFeatureType,
                                                                                  .CSVFileName = ImportFeature.CSVFileName,
                                                                                  .CSVFullFileName = ImportFeature.CSVFullFileName
                                                                                 }


                                ' These types require both operand keys to be present with
                                ' non-null values. Each name is upper-cased, and empty operands
                                ' are left out, so an operation lists zero, one or two features.
                                Dim Element1 As String = ImportFeature.ImportDictionary.Item("CalculationNominalElement.Operand1").ToUpper
                                Dim Element2 As String = ImportFeature.ImportDictionary.Item("CalculationNominalElement.Operand2").ToUpper

                                If Not String.IsNullOrEmpty(Element1) Then
                                    newCSV_OPR.Features.Add(Element1)
                                End If

                                If Not String.IsNullOrEmpty(Element2) Then
                                    newCSV_OPR.Features.Add(Element2)
                                End If

                                newCSV_OPR.PCDFeatureTypePicture = ImportFeature.PCDFeatureTypePicture

                                ' The operation goes into both allOPRCommands and the shared list
                                ' in place of its feature, which is then reachable only through
                                ' newCSV_OPR.CSVFeature.
                                CSVFeatures.allOPRCommands.Add(newCSV_OPR)
                                CSVFeatures.AllCSVFeaturesAndOperations.Add(newCSV_OPR)

                            Case Else
                                CSVFeatures.AllCSVFeaturesAndOperations.Add(ImportFeature)
                        End Select
                    End If
                End With
            Next

            Einlesen = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, strErrorMessage, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Function

End Class

''' <summary>
''' Diese Klasse kapselt ein Datenfeld aus der XML-Datei der PCDWinSpec Schnittstelle
''' </summary>
<Serializable()>
Public Class oCSVFileHeader

#Region "Private Fields"
    ''' <summary>
    ''' Every text field starts as an empty string rather than Nothing, so unset values read back as
    ''' empty.
    ''' </summary>
    Protected _MAP As String = String.Empty
    Protected _MODEL As String = String.Empty
    Protected _USER As String = String.Empty
    Protected _NAME As String = String.Empty
    Protected _DATUM As String = String.Empty
    Protected _SNR As String = String.Empty
    Protected _DZNR As String = String.Empty
    Protected _Project As String = String.Empty
    Protected _VariantID As String = String.Empty
    Protected _Maturity As String = String.Empty
    Protected _Inspectionplan As String = String.Empty
    Protected _Category As String = String.Empty
    Protected _Version As String = String.Empty
    Protected _FileName As String = String.Empty

#End Region

#Region "Public Properties"
    Public Property MAP() As String
        Get
            Return _MAP
        End Get
        Set(ByVal value As String)
            _MAP = value
        End Set
    End Property
    Public Property MODEL() As String
        Get
            Return _MODEL
        End Get
        Set(ByVal value As String)
            _MODEL = value
        End Set
    End Property
    Public Property USER() As String
        Get
            Return _USER
        End Get
        Set(ByVal value As String)
            _USER = value
        End Set
    End Property
    Public Property NAME() As String
        Get
            Return _NAME
        End Get
        Set(ByVal value As String)
            _NAME = value
        End Set
    End Property
    Public Property DATUM() As String
        Get
            Return _DATUM
        End Get
        Set(ByVal value As String)
            _DATUM = value
        End Set
    End Property
    Public Property SNR() As String
        Get
            Return _SNR
        End Get
        Set(ByVal value As String)
            _SNR = value
        End Set
    End Property
    Public Property DZNR() As String
        Get
            Return _DZNR
        End Get
        Set(ByVal value As String)
            _DZNR = value
        End Set
    End Property
    Public Property Project() As String
        Get
            Return _Project
        End Get
        Set(ByVal value As String)
            _Project = value
        End Set
    End Property

    Public Property VariantID() As String
        Get
            Return _VariantID
        End Get

        Set(value As String)
            _VariantID = value
        End Set
    End Property

    Public Property Maturity() As String
        Get
            Return _Maturity
        End Get

        Set(value As String)
            _Maturity = value
        End Set
    End Property

    Public Property Inspectionplan() As String
        Get
            Return _Inspectionplan
        End Get

        Set(value As String)
            _Inspectionplan = value
        End Set
    End Property

    Public Property Category() As String
        Get
            Return _Category
        End Get

        Set(value As String)
            _Category = value
        End Set
    End Property

    Public Property Version() As String
        Get
            Return _Version
        End Get

        Set(value As String)
            _Version = value
        End Set
    End Property

    Public Property FileName() As String
        Get
            Return _FileName
        End Get

        Set(value As String)
            _FileName = value
        End Set
    End Property


    ''' <summary>
    ''' These fields are serialized with the others because their properties are public and
    ''' read-write.
    ''' </summary>
    Protected _LanromexAssemblyNo As String = String.Empty
    Protected _LanromexPartNo As String = String.Empty
    Protected _LanromexProgramModel As String = String.Empty
    Protected _LanromexPartName As String = String.Empty
    Protected _LanromexIsOldAssembly As Boolean

    Public Property LanromexAssemblyNo() As String
        Get
            Return _LanromexAssemblyNo
        End Get

        Set(value As String)
            _LanromexAssemblyNo = value
        End Set
    End Property

    Public Property LanromexPartNo() As String
        Get
            Return _LanromexPartNo
        End Get

        Set(value As String)
            _LanromexPartNo = value
        End Set
    End Property

    Public Property LanromexProgramModel() As String
        Get
            Return _LanromexProgramModel
        End Get

        Set(value As String)
            _LanromexProgramModel = value
        End Set
    End Property

    Public Property LanromexPartName() As String
        Get
            Return _LanromexPartName
        End Get

        Set(value As String)
            _LanromexPartName = value
        End Set
    End Property

    Public Property LanromexIsOldAssembly() As Boolean
        Get
            Return _LanromexIsOldAssembly
        End Get

        Set(value As Boolean)
            _LanromexIsOldAssembly = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' XmlSerializer needs this public parameterless constructor to create instances in
    ''' XmlDeserialize.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Writes every public read-write property as XML to the given path. A StreamWriter opened this
    ''' way replaces any existing file.
    ''' </summary>
    Public Sub XMLSerialize(Dateiname As String)
        Dim XMLSerializer As New System.Xml.Serialization.XmlSerializer(GetType(oCSVFileHeader))

        ' Serialisieren der XMLHeaderClass
        Dim writer As New IO.StreamWriter(Dateiname)

        XMLSerializer.Serialize(writer, Me)
        writer.Flush()
        writer.Close()
    End Sub

    ''' <summary>
    ''' The reader is opened outside the Try, so a missing file throws straight to the caller. Once
    ''' open, the reader is closed in Finally whether or not deserializing succeeds, and errors
    ''' still propagate because nothing catches them. The Object returned by Deserialize is
    ''' converted implicitly under Option Strict Off.
    ''' </summary>
    Public Shared Function XmlDeserialize(Dateiname As String) As oCSVFileHeader
        XmlDeserialize = Nothing

        Dim XMLSerializer As New System.Xml.Serialization.XmlSerializer(GetType(oCSVFileHeader))

        Dim reader As New IO.StreamReader(Dateiname)
        Dim XMLObj As oCSVFileHeader

        Try
            XMLObj = XMLSerializer.Deserialize(reader)
        Finally
            reader.Close()
        End Try

        Return XMLObj
    End Function

End Class
