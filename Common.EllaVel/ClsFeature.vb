' Models one inspection feature: the constructor takes a dictionary of named fields plus a
' separator-delimited source line, and reads the feature's nominal origin, main axis and size from
' that dictionary. GetMeasuredFeature then finds the PCDLRN part-program command whose ID equals
' the feature name and copies its actual point, vector and size values into the Measured
' properties. When a lookup or read fails, it records an error code and the feature ID in the
' lists it is given. ComputeRT needs both nominal and measured data, so it is meaningful only
' after a successful GetMeasuredFeature. Every method catches its own exceptions, shows them in a
' message box and returns a fallback value instead of rethrowing.
Imports System.Globalization
Imports System.Windows
Imports PCDLRN
Imports Common.Math
Imports Common.Math.WAI

Public Class ClsFeature

#Region "Properties and Variables"

    ''' <summary>
    ''' Reusable PCDLRN buffer passed to each FeatCmd.GetData call. The size reads in
    ''' GetMeasuredFeature write into it again after MeasuredPoint has been built from it.
    ''' </summary>
    Private MeasPoint As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
    Private MeasDeltaAVector As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
    ''' <summary>
    ''' The one character used to split LineInIXVIVANIppFile into FeatureFields and to join them
    ''' back. CreateFeatureLineForCSVExport also checks that no field contains this character.
    ''' </summary>
    Protected Seperator As Char

    Protected _LineInIXVIVANIppFile As String
    Property LineInIXVIVANIppFile As String
        Get
            Return _LineInIXVIVANIppFile
        End Get
        Set(value As String)
            _LineInIXVIVANIppFile = value
        End Set
    End Property

    Private _CultureInfo As CultureInfo
    Property CultureInfo As CultureInfo
        Get
            Return _CultureInfo
        End Get
        Set(value As CultureInfo)
            _CultureInfo = value
        End Set
    End Property

    Protected _FeatureDictionary As Dictionary(Of String, String)
    Property FeatureDictionary As Dictionary(Of String, String)
        Get
            Return _FeatureDictionary
        End Get
        Set(value As Dictionary(Of String, String))
            _FeatureDictionary = value
        End Set
    End Property

    ''' <summary>
    ''' Item throws if "IPE.Name" is absent. The same applies to Type when neither "IPE.Type" nor "IPE.TYPE" is present.
    ''' </summary>
    ReadOnly Property ID As String
        Get
            Return FeatureDictionary.Item("IPE.Name")
        End Get
    End Property

    ReadOnly Property Type As String
        Get
            If FeatureDictionary.ContainsKey("IPE.Type") Then Return FeatureDictionary.Item("IPE.Type")
            Return FeatureDictionary.Item("IPE.TYPE")
        End Get
    End Property

    Protected _FeatureFields As String()
    Public Property FeatureFields() As String()
        Get
            Return _FeatureFields
        End Get
        Set(value As String())
            _FeatureFields = value
        End Set
    End Property

    Protected _NominalPoint As Math.WAI.Point
    Property NominalPoint As Math.WAI.Point
        Get
            Return _NominalPoint
        End Get
        Set(value As Math.WAI.Point)
            _NominalPoint = value
        End Set
    End Property

    Protected _NominalVector As Math.WAI.Vektor3
    Property NominalVector As Math.WAI.Vektor3
        Get
            Return _NominalVector
        End Get
        Set(value As Math.WAI.Vektor3)
            _NominalVector = value
        End Set
    End Property

    Protected _NominalDiameter As Double
    Property NominalDiameter As Double
        Get
            Return _NominalDiameter
        End Get
        Set(value As Double)
            _NominalDiameter = value
        End Set
    End Property

    Protected _NominalWidth As Double
    Property NominalWidth As Double
        Get
            Return _NominalWidth
        End Get
        Set(value As Double)
            _NominalWidth = value
        End Set
    End Property

    Protected _NominalLength As Double
    Property NominalLength As Double
        Get
            Return _NominalLength
        End Get
        Set(value As Double)
            _NominalLength = value
        End Set
    End Property

    Protected _MeasuredPoint As Math.WAI.Point
    Property MeasuredPoint As Math.WAI.Point
        Get
            Return _MeasuredPoint
        End Get
        Set(value As Math.WAI.Point)
            _MeasuredPoint = value
            ' Assigning a measured point replaces Delta with a new default Point, which discards
            ' any Delta set earlier. Set Delta after MeasuredPoint, not before.
            _Delta = New Common.Math.WAI.Point
        End Set
    End Property

    Protected _MeasuredDeltaAVector As Math.WAI.Vektor3
    Property MeasuredDeltaAVector As Math.WAI.Vektor3
        Get
            Return _MeasuredDeltaAVector
        End Get
        Set(value As Math.WAI.Vektor3)
            _MeasuredDeltaAVector = value
        End Set
    End Property

    Protected _MeasuredDiameter As Double
    Property MeasuredDiameter As Double
        Get
            Return _MeasuredDiameter
        End Get
        Set(value As Double)
            _MeasuredDiameter = value
        End Set
    End Property

    Protected _MeasuredWidth As Double
    Property MeasuredWidth As Double
        Get
            Return _MeasuredWidth
        End Get
        Set(value As Double)
            _MeasuredWidth = value
        End Set
    End Property

    Protected _MeasuredLength As Double
    Property MeasuredLength As Double
        Get
            Return _MeasuredLength
        End Get
        Set(value As Double)
            _MeasuredLength = value
        End Set
    End Property

    Protected _Delta As Math.WAI.Point
    Property Delta As Math.WAI.Point
        Get
            Return _Delta
        End Get
        Set(value As Math.WAI.Point)
            _Delta = value
        End Set
    End Property

    Protected _Ausgabesteuerung As clsAusgabesteuerung
    Property Ausgabesteuerung As clsAusgabesteuerung
        Get
            Return _Ausgabesteuerung
        End Get
        Set(value As clsAusgabesteuerung)
            _Ausgabesteuerung = value
        End Set
    End Property


#End Region

#Region "Sub New"

    ''' <summary>
    ''' Order matters here: the fields and separator are stored first, then the nominal values are
    ''' parsed, then the output flags are built from the same dictionary. A null comment line makes
    ''' Split throw, which skips the last two steps and leaves only a message box.
    ''' </summary>
    Public Sub New(_FeatureDict As Dictionary(Of String, String), sCommentLine As String, _SeparatorFromHeader As Char)
        Try
            _FeatureDictionary = _FeatureDict
            _LineInIXVIVANIppFile = sCommentLine
            Seperator = _SeparatorFromHeader
            ' Split keeps empty entries, so "a;;b" with ';' gives three fields. Field positions
            ' therefore survive the later String.Join.
            _FeatureFields = sCommentLine.Split(Seperator)
            ' GetNominalFeature catches its own parse errors and returns False, so a bad nominal
            ' value does not stop construction. The return value is ignored here.
            Call GetNominalFeature(FeatureDictionary)
            _Ausgabesteuerung = New clsAusgabesteuerung(FeatureDictionary)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "clsFeature - Sub New()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

#End Region

#Region "Sub"

    ''' <summary>
    ''' Fixed six decimals, culture-specific decimal mark, padded on the left to 12 characters. For
    ''' example, 3.14159265 with en-US gives "3.141593" with four leading spaces, and with de-DE
    ''' gives "3,141593". Values longer than 12 characters are not cut.
    ''' </summary>
    Public Shared Function GetFormattedString(Number As Double, _CultureInfo As CultureInfo) As String
        Dim sNumberString As String = String.Empty
        Try
            sNumberString = Number.ToString("F6", _CultureInfo).PadLeft(12)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ClsImportIXVIVANIppCSVFileFromComment - Class Feature - GetFormattedString()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
        Return sNumberString
    End Function

    ''' <summary>
    ''' Same as GetFormattedString but with four decimals. For example, 12.5 gives "12.5000"
    ''' preceded by five spaces.
    ''' </summary>
    Public Shared Function GetFormattedCoordinate(Number As Double, _CultureInfo As CultureInfo) As String
        Dim sNumberString As String = String.Empty
        Try
            sNumberString = Number.ToString("F4", _CultureInfo).PadLeft(12)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ClsImportIXVIVANIppCSVFileFromComment - Class Feature - GetFormattedCoordinate()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
        Return sNumberString
    End Function

    Public Function CreateFeatureLineForCSVExport() As String
        Dim sFeatureLineForCSVExport As String = String.Empty
        Try
            Dim FeatureID As String = Me.ID
            ' The joined line is assigned before the check below. If the check throws, the message
            ' box is shown and this already-joined string is still returned.
            sFeatureLineForCSVExport = String.Join(Seperator, Me.FeatureFields)
            ' A field that contains the separator would add an extra column when the line is split
            ' again, so such a field raises the error below. Null fields are skipped.
            For Each FieldString As String In Me.FeatureFields
                If FieldString IsNot Nothing Then
                    If FieldString.Contains(Seperator) Then
                        Throw New Exception("Me.FeatureFields contains Separator - " & Me.ID & vbNewLine & vbNewLine & FieldString)
                    End If
                End If
            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ClsImportIXVIVANIppCSVFileFromComment - Class Feature - CreateFeatureLineForCSVExport()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
        Return sFeatureLineForCSVExport
    End Function

    ''' <summary>
    ''' Gives the signed distance, along the nominal axis, from the nominal point to the plane that
    ''' passes through the measured point with the nominal vector as its normal. It is rounded to 7
    ''' decimals and returns 0 if anything throws.
    ''' </summary>
    Public Function ComputeRT() As Double
        Dim RT As Double = 0
        Try
            Dim line As New Math.WAI.Line(Me.NominalPoint, Me.NominalVector)
            Dim Plane As New Math.WAI.Plane(Me.MeasuredPoint, Me.NominalVector)
            ' The line-plane intersection is the measured point projected onto the nominal axis.
            ' For example, nominal (0,0,0), axis (0,0,1) and measured (1,2,0.3) give intersection
            ' (0,0,0.3), offset (0,0,0.3) and length 0.3.
            Dim Vektor As Math.WAI.Vektor3 = (Math.WAI.Structures.Point3.IntersectLinePlane(line, Plane) - Me.NominalPoint).ToVector()
            Dim VRT As Double = Vektor.Lenght

            ' The sign comes from the parallel check: in the example, RT is 0.3 when the check
            ' reports the offset parallel to the axis. With measured z of -0.3 and the check
            ' false, RT is -0.3. A zero offset has length 0 either way.
            If Vektor3.SindVektorenParallel(Vektor, Me.NominalVector) Then
                RT = System.Math.Round(VRT, 7)
            Else
                RT = System.Math.Round(-VRT, 7)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ClsImportIXVIVANIppCSVFileFromComment - Class Feature - ComputeRT()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return RT
    End Function

    ''' <summary>
    ''' Returns True only when the point, the vector and, for KRE, LLO or RLO, the size values are
    ''' all read. Lookup and point or vector failures add the code to ErrorList once, and the ID to
    ''' the matching list of the export object.
    ''' </summary>
    Public Function GetMeasuredFeature(ByRef _IXVIVANIppExport As IXVIVANIppExport, ImportCSVFileFromComment As ClsImportIXVIVANIppCSVFileFromComment, PCD As PCDLRN.Application) As Boolean
        Dim bOK As Boolean = False
        Try
            Dim Commands As PCDLRN.Commands = PCD.ActivePartProgram.Commands
            Dim PCDCommand As Command = Commands.Item(Me.ID)
            If PCDCommand Is Nothing Then
                ' IndexOf guards keep each error code at most once in ErrorList, no matter how
                ' many features fail for the same reason. The per-ID lists, by contrast, get one
                ' entry per failing feature.
                If ImportCSVFileFromComment.ErrorList.IndexOf(IXVIVANIppExport.ENUM_ERROR.COMMAND_NOT_FOUND) = -1 Then
                    ImportCSVFileFromComment.ErrorList.Add(IXVIVANIppExport.ENUM_ERROR.COMMAND_NOT_FOUND)
                End If
                _IXVIVANIppExport.CommandNotPresentInPPList.Add(Me.ID)
                Return bOK
            End If
            ' A command that exists but has no feature command, such as a non-feature entry with
            ' the same ID, ends here with the wrong-command-type error.
            Dim FeatCmd As PCDLRN.FeatCmd = PCDCommand.FeatureCommand
            If FeatCmd Is Nothing Then
                If ImportCSVFileFromComment.ErrorList.IndexOf(IXVIVANIppExport.ENUM_ERROR.COMMAND_OF_WRONG_COMMANDTYPE) = -1 Then
                    ImportCSVFileFromComment.ErrorList.Add(IXVIVANIppExport.ENUM_ERROR.COMMAND_OF_WRONG_COMMANDTYPE)
                End If
                _IXVIVANIppExport.CommandPresentInPPButOfWrongCommandTypeList.Add(Me.ID)
                Return bOK
            End If
            ' The insertion point is moved behind this feature before CurrentAlignment is read, so
            ' the alignment ID is taken at the feature's position.
            Commands.InsertionPointAfter(PCDCommand)
            Dim BestFitAlignment As String = Commands.CurrentAlignment.ID
            Dim AlignmentParts() As String = BestFitAlignment.Split(":"c)   'DoppelPunkt -> : 
            ' An ID with exactly one colon is cut to its first part, so "ALN1:X" becomes "ALN1".
            ' IDs with no colon or with several colons are passed on unchanged.
            If AlignmentParts.Length = 2 Then
                BestFitAlignment = AlignmentParts(0)
            End If
            If FeatCmd.GetData(MeasPoint, FDATA_TYPES.FDATA_POINT, FDATA_DATASET.FDATA_ACTUAL, FDATA_COORDSYS.FDATA_WORKPIECE, BestFitAlignment, ENUM_PLANE_TYPE.PLANE_XY) = False Then
                If ImportCSVFileFromComment.ErrorList.IndexOf(IXVIVANIppExport.ENUM_ERROR.READ_MEASPOINT_FROM_FEATURE_ERROR) = -1 Then
                    ImportCSVFileFromComment.ErrorList.Add(IXVIVANIppExport.ENUM_ERROR.READ_MEASPOINT_FROM_FEATURE_ERROR)
                End If
                _IXVIVANIppExport.ReadMeasPointFromFeatureErrorList.Add(Me.ID)
                Return bOK
            End If
            ' A failed vector read is reported under the same error code and list as a failed
            ' point read.
            If FeatCmd.GetData(MeasDeltaAVector, FDATA_TYPES.FDATA_VECTOR, FDATA_DATASET.FDATA_ACTUAL, FDATA_COORDSYS.FDATA_WORKPIECE, BestFitAlignment, ENUM_PLANE_TYPE.PLANE_XY) = False Then
                If ImportCSVFileFromComment.ErrorList.IndexOf(IXVIVANIppExport.ENUM_ERROR.READ_MEASPOINT_FROM_FEATURE_ERROR) = -1 Then
                    ImportCSVFileFromComment.ErrorList.Add(IXVIVANIppExport.ENUM_ERROR.READ_MEASPOINT_FROM_FEATURE_ERROR)
                End If

                _IXVIVANIppExport.ReadMeasPointFromFeatureErrorList.Add(Me.ID)
                Return bOK
            End If
            ' The measured point and vector are set before the size reads. A size-read failure
            ' below therefore returns False with these values already updated, and without adding
            ' any error code.
            Me.MeasuredPoint = New WAI.Point(MeasPoint)
            Me.MeasuredDeltaAVector = New WAI.Vektor3(MeasDeltaAVector)
            ' Me.Type throws if neither type key exists, which lands in the catch and returns
            ' False. Types other than KRE, LLO and RLO need no size data and reach bOK = True
            ' directly.
            Select Case Me.Type
                Case "KRE"
                    If FeatCmd.GetData(MeasPoint, FDATA_TYPES.FDATA_PCS_NOMINAL_DIAMETER, PCDLRN.FDATA_DATASET.FDATA_ACTUAL, PCDLRN.FDATA_COORDSYS.FDATA_WORKPIECE, BestFitAlignment, ENUM_PLANE_TYPE.PLANE_XY) = False Then Return bOK
                    Dim MeasurePoint As New WAI.Point(MeasPoint)
                    ' The diameter read fills a PointData, and the value is taken from its X
                    ' component. Width and length are read the same way.
                    Me.MeasuredDiameter = MeasurePoint.X
                Case "LLO", "RLO"
                    If FeatCmd.GetData(MeasPoint, FDATA_TYPES.FDATA_PCS_SLOT_WIDTH, PCDLRN.FDATA_DATASET.FDATA_ACTUAL, PCDLRN.FDATA_COORDSYS.FDATA_WORKPIECE, BestFitAlignment, ENUM_PLANE_TYPE.PLANE_XY) = False Then Return bOK
                    Dim MeasurePoint As New WAI.Point(MeasPoint)
                    Me.MeasuredWidth = MeasurePoint.X

                    If FeatCmd.GetData(MeasPoint, FDATA_TYPES.FDATA_PCS_SLOT_LENGTH, PCDLRN.FDATA_DATASET.FDATA_ACTUAL, PCDLRN.FDATA_COORDSYS.FDATA_WORKPIECE, BestFitAlignment, ENUM_PLANE_TYPE.PLANE_XY) = False Then Return bOK
                    MeasurePoint = New WAI.Point(MeasPoint)
                    Me.MeasuredLength = MeasurePoint.X
            End Select

            bOK = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "clsFeature - GetMeasuredFeature()", MessageBoxButton.OK, MessageBoxImage.Information)
        End Try
        Return bOK
    End Function
    ''' <summary>
    ''' Returns False if any required key is missing or any number fails to parse. Values assigned
    ''' before the failure are kept.
    ''' </summary>
    Public Function GetNominalFeature(FeatureDictonary As Dictionary(Of String, String)) As Boolean
        Dim bOK As Boolean = False
        Try
            ' The vector is reset first, so a missing or incomplete main axis leaves a default
            ' Vektor3 rather than a value from an earlier call.
            Me.NominalVector = New Common.Math.WAI.Vektor3()
            ' Item throws for a missing origin or main-axis key, so all six keys are required for
            ' the method to succeed.
            Dim OriginX As String = FeatureDictonary.Item("IPE.Origin.X")
            Dim OriginY As String = FeatureDictonary.Item("IPE.Origin.Y")
            Dim OriginZ As String = FeatureDictonary.Item("IPE.Origin.Z")

            Dim DirX As String = FeatureDictonary.Item("IPE.MainAxis.X")
            Dim DirY As String = FeatureDictonary.Item("IPE.MainAxis.Y")
            Dim DirZ As String = FeatureDictonary.Item("IPE.MainAxis.Z")
            Dim d As String = String.Empty
            Dim LLO_RLO_w As String = String.Empty
            Dim LLO_RLO_l As String = String.Empty
            Dim _Type = String.Empty

            ' Unlike the Type property, a missing type key is tolerated here. It leaves _Type
            ' empty, so no size is read.
            If FeatureDictonary.ContainsKey("IPE.Type") Then
                _Type = FeatureDictonary.Item("IPE.Type")
            ElseIf FeatureDictonary.ContainsKey("IPE.TYPE") Then
                _Type = FeatureDictonary.Item("IPE.TYPE")
            End If


            ' Commas become periods so that en-US parsing accepts both decimal marks: "12,5"
            ' becomes "12.5", which is 12.5. The same step turns "1,234.5" into "1.234.5", which
            ' does not parse.
            OriginX = OriginX.Replace(","c, "."c)
            OriginY = OriginY.Replace(","c, "."c)
            OriginZ = OriginZ.Replace(","c, "."c)

            DirX = DirX.Replace(","c, "."c)
            DirY = DirY.Replace(","c, "."c)
            DirZ = DirZ.Replace(","c, "."c)
            ' The point is only replaced when all three coordinates are non-empty. Otherwise
            ' NominalPoint keeps its previous value.
            If Not String.IsNullOrEmpty(OriginX) AndAlso Not String.IsNullOrEmpty(OriginY) AndAlso Not String.IsNullOrEmpty(OriginZ) Then
                Dim x As Double = Convert.ToDouble(OriginX, CultureInfo.GetCultureInfo("en-US").NumberFormat)
                Dim y As Double = Convert.ToDouble(OriginY, CultureInfo.GetCultureInfo("en-US").NumberFormat)
                Dim z As Double = Convert.ToDouble(OriginZ, CultureInfo.GetCultureInfo("en-US").NumberFormat)
                Me.NominalPoint = New Math.WAI.Point(x, y, z)
            End If
            If Not String.IsNullOrEmpty(DirX) AndAlso Not String.IsNullOrEmpty(DirY) AndAlso Not String.IsNullOrEmpty(DirZ) Then
                Dim dx As Double = Convert.ToDouble(DirX, CultureInfo.GetCultureInfo("en-US").NumberFormat)
                Dim dy As Double = Convert.ToDouble(DirY, CultureInfo.GetCultureInfo("en-US").NumberFormat)
                Dim dz As Double = Convert.ToDouble(DirZ, CultureInfo.GetCultureInfo("en-US").NumberFormat)
                Me.NominalVector = New Math.WAI.Vektor3(dx, dy, dz)
            End If
            ' KRE reads Characteristic.1 as the diameter. LLO and RLO read Characteristic.1 as the
            ' width and Characteristic.2 as the length. Other types read no size.
            Select Case _Type
                Case "KRE"
                    d = FeatureDictonary.Item("IPE.Characteristic.1")
                    d = d.Replace(","c, "."c)
                    Me.NominalDiameter = Convert.ToDouble(d, CultureInfo.GetCultureInfo("en-US").NumberFormat)
                Case "LLO", "RLO"
                    LLO_RLO_w = FeatureDictonary.Item("IPE.Characteristic.1")
                    LLO_RLO_w = LLO_RLO_w.Replace(","c, "."c)
                    Me.NominalWidth = Convert.ToDouble(LLO_RLO_w, CultureInfo.GetCultureInfo("en-US").NumberFormat)
                    LLO_RLO_l = FeatureDictonary.Item("IPE.Characteristic.2")
                    LLO_RLO_l = LLO_RLO_l.Replace(","c, "."c)
                    Me.NominalLength = Convert.ToDouble(LLO_RLO_l, CultureInfo.GetCultureInfo("en-US").NumberFormat)
            End Select
            bOK = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "clsFeature - GetNominalFeature()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return bOK
    End Function
    ''' <summary>
    ''' Returns the feature name, so it throws when "IPE.Name" is missing.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.ID
    End Function

#End Region


End Class
