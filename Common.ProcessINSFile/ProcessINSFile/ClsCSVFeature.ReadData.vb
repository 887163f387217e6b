' Fills one CSV feature's name, type code, OBTYPE object type, icon URI, coordinates, vectors and
' extra values Var1 and Var2, taking them either from a row dictionary of a CSV import or from an
' inspection-plan element. For a dictionary row, the company setting picks the column layout:
' TORLARIA rows are mapped by their vector-type column, IXVIVAN rows by an IPE.Type code run
' through several separate Select blocks, and generic rows by fixed column names. Each reader
' writes straight into the shared feature properties, so a call overwrites only the properties its
' branch reaches and leaves the rest as they were. Both readers catch their own exceptions, show
' them in a message box with the feature name, and return False.
#Region "Imports"

Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports Common.BasisKlassen
Imports Common.CommonEnumerations
Imports Common.Helper
Imports Common.Math
Imports Common.ProcessIPDFile.ProcessIPDFile
Imports Common.SerializableCommentClasses.SerializableComment
Imports Common.Resources
Imports IppDMSServiceLibraryNS.IppDmsNS
Imports IppDMSServiceLibraryNS.IppDMSwh
Imports PCDLRN
Imports OBLAVIO_CATIA_INTERFACE

#End Region ' Imports

Namespace ProcessINSFile
    Partial Public Class ClsCSVFeature


#Region "Convert Dictionary to PROPS"

        ''' <summary>
        ''' Converts ImportDictionary, which must be set before the call, into the feature
        ''' properties. It returns True only when the chosen company branch runs to its end. A
        ''' thrown exception or an early exit gives False.
        ''' </summary>
        Public Function Read_DataFromDictionary() As Boolean

            ' Starts as False so that the early Return, the WIN/PLN exit and the Catch all yield
            ' False. Only the assignment after the company Select turns it True.
            Read_DataFromDictionary = False

            Try
                If ImportDictionary Is Nothing Then
                    Return False
                End If

                'PTY    NAM	CSV	X	Y	Z	I	J	K	C1	C2	C3	I1	J1	K1	VAR
                'FPT	P1	14.332	-33.531	-62.685	-0.97014527	0.120085156	-0.21258545			1	0			
                Dim myImageSourceConverter As New ImageSourceConverter()

                Dim uriSource As Uri = New Uri("pack://application:,,,/Common.Resources;component/Images/auto_vector_feature.bmp", UriKind.RelativeOrAbsolute)
                Dim imageSource As BitmapImage = New BitmapImage(uriSource)
                BitmapImage2Bitmap(imageSource).Dispose()

                Try
                    Dim myImageSourceUri As Uri = New Uri("pack://application:,,,/Common.Resources;component/Images/auto_vector_feature.bmp", UriKind.RelativeOrAbsolute)
                    Dim myBitmapImage As BitmapImage = New BitmapImage(myImageSourceUri)
                    Dim myImageSource = myImageSourceConverter.ConvertFromInvariantString(myImageSourceUri.AbsoluteUri)
                Catch ex As Exception
                    If Debugger.IsAttached Then Debugger.Break()
                End Try

                ' A company value with no Case here changes no property and still returns True.
                Select Case CSVSettings.Firma

                    Case ENUM_COMPANIES.TORLARIA

                        ' A Nothing value for this column makes ToUpper throw, and the outer Catch
                        ' then reports it and returns False.
                        CSVFeatureName = ImportDictionary("Vector Name").ToUpper

                        Dim vct_vector_type = ImportDictionary("VCT_VECTOR_TYPE")

                        ' TorlaRiaIDAttributes is set only when the name passes this check.
                        ' Otherwise it keeps its earlier value.
                        If VerifyIf.IsFeatureWithTorlaRiaName(CSVFeatureName) Then
                            TorlaRiaIDAttributes = New oTorlaRiaIDAttributes(Me)
                        Else
                            If Debugger.IsAttached Then Debugger.Break()
                        End If

                        ' The vector type alone decides the CSV type code, the OBTYPE value and
                        ' the icon. Coordinates are read afterwards, the same way for every type.
                        Select Case vct_vector_type


                            ' Holes become circles. Only Var1 is filled, and Var2 keeps whatever
                            ' it held before.
                            Case "HOLE_STUD_SHEET"

                                CSVFeatureType = "CIR"
                                ' For TORLARIA holes, Var1 is filled below with the raw
                                ' MP_HOLE_SIZE_DIA string, with no formatting.
                                PCDFeatureFeatureType = CType(612, OBTYPE)
                                PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_circle_feature

                                ' you'll get for mp_Hole_Size_DiA: 5.000
                                Var1 = ImportDictionary("MP_HOLE_SIZE_DIA")

                            ' Plain surface vectors become vector points and set no Var values.
                            Case "SURFACE"

                                CSVFeatureType = "PT"
                                PCDFeatureFeatureType = CType(602, OBTYPE)
                                PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_vector_feature

                            ' Slots carry the minimum dimension in Var1 and the major dimension in
                            ' Var2.
                            Case "SLOT"

                                CSVFeatureType = "SLT"
                                PCDFeatureFeatureType = CType(618, OBTYPE)
                                PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_roundslot_feature

                                'VCT LOC	VCT Coordinates	VCT	VCT	VCT	VCT	Vector	Vector	VCT_VECTOR_TYPE	VCT_SHEET_ORIENTATION	MP_HOLE_SIZE_DIA	MP_SLOT_SIZE_MAJOR_DIA	MP_SLOT_SIZE_MIN_DIA	MP_SQR_HOLE
                                'Number	Name	X	Y	Z	I	J	K	F	G	Min size dia	Max size dia	actual max opening	SQR Hole y/n
                                'V102	FR_S82_Z1.00_L2_H	-33.992077	-33.806827	20.98838	-0.767983047	-0.264623665	0.581029806	SLOT	Y	4	MAXIMUM	9.328	N
                                Var1 = ImportDictionary("MP_SLOT_SIZE_MIN_DIA")
                                Var2 = ImportDictionary("MP_SLOT_SIZE_MAJOR_DIA")

                            ' Unlike SLOT, the MP_SQR_HOLE column chooses between a round and a
                            ' square slot type.
                            Case "SLOT_SHEET"

                                ' A blank MP_SQR_HOLE cell or "N" as in the sample row below gives
                                ' LLO; any other value selects RLO.
                                If String.IsNullOrEmpty(ImportDictionary("MP_SQR_HOLE")) OrElse
                                    String.Equals(ImportDictionary("MP_SQR_HOLE").Trim(), "N", StringComparison.OrdinalIgnoreCase) Then
                                    CSVFeatureType = "LLO"
                                    PCDFeatureFeatureType = CType(618, OBTYPE)
                                    PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_roundslot_feature
                                Else
                                    CSVFeatureType = "RLO"
                                    PCDFeatureFeatureType = CType(619, OBTYPE)
                                    PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_squareslot_feature
                                End If

                                ' "Min size dia";"Max size dia";"actual max opening"
                                'VCT LOC	VCT Coordinates	VCT	VCT	VCT	VCT	Vector	Vector	VCT_VECTOR_TYPE	VCT_SHEET_ORIENTATION	MP_HOLE_SIZE_DIA	MP_SLOT_SIZE_MAJOR_DIA	MP_SLOT_SIZE_MIN_DIA	MP_SQR_HOLE
                                'Number	Name	X	Y	Z	I	J	K	F	G	Min size dia	Max size dia	actual max opening	SQR Hole y/n
                                'V887	FR_28 254.20	1615.95	-34.866	-33.185	0.752	-0.68138027	0.0631736	"SLOT_SHEET"	"Z"	""	8.53	9.17	4	"N"

                                Var1 = ImportDictionary("MP_SLOT_SIZE_MIN_DIA")
                                Var2 = ImportDictionary("MP_SLOT_SIZE_MAJOR_DIA")

                            ' Maps to the same point type and icon as SURFACE.
                            Case "SURFACE_SHEET"

                                CSVFeatureType = "PT"
                                PCDFeatureFeatureType = CType(602, OBTYPE)
                                PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_vector_feature

                            ' Both names map to an edge point with no Var values.
                            Case "WL TRIM", "TRIM"
                                ' old "TRIM" 2021-07

                                CSVFeatureType = "BPT"
                                PCDFeatureFeatureType = CType(604, OBTYPE)
                                PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_edge_feature

                            ' Maps exactly like the trim case: an edge point with the edge icon.
                            Case "HEM", "WL HEM"
                                ' old "HEM" 2021-07

                                CSVFeatureType = "BPT"
                                PCDFeatureFeatureType = CType(604, OBTYPE)
                                PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_edge_feature

                            Case Else

                                ' The exception reaches the outer Catch, so the user sees the type
                                ' and feature name, no coordinates are read, and the method
                                ' returns False.
                                Throw New Exception("Not yet supported VCT_VECTOR_TYPE: " & vct_vector_type)

                        End Select


                        'X	Y	Z	I	J	K	Var1	Var2	Var3	I1	J1	K1	Var4	Var5

                        X = ConvertToFormattedString(ImportDictionary("X"), 3)
                        ' TORLARIA coordinates keep 3 decimals and vectors 7. The IXVIVAN branch
                        ' uses 5 for both.
                        Y = ConvertToFormattedString(ImportDictionary("Y"), 3)
                        ' Like X and Y, Z is formatted to 3 decimals.
                        Z = ConvertToFormattedString(ImportDictionary("Z"), 3)
                        ' The main vector is formatted to 7 decimals.
                        I = ConvertToFormattedString(ImportDictionary("I"), 7)
                        J = ConvertToFormattedString(ImportDictionary("J"), 7)
                        K = ConvertToFormattedString(ImportDictionary("K"), 7)
                        ' The second vector is read from the I2, J2 and K2 columns but stored in
                        ' I1, J1 and K1.
                        I1 = ConvertToFormattedString(ImportDictionary("I2"), 7)
                        J1 = ConvertToFormattedString(ImportDictionary("J2"), 7)
                        K1 = ConvertToFormattedString(ImportDictionary("K2"), 7)

                        ' Runs only after the type, name and all coordinates and vectors of this
                        ' row are set.
                        InitializeERuleDimensions()

                    Case ENUM_COMPANIES.IXVIVAN_ROSSENDORF

                        ' As in the TORLARIA branch, a Nothing name throws on ToUpper and ends in
                        ' the outer Catch.
                        CSVFeatureName = ImportDictionary("IPE.Name").ToUpper

                        ' "IPE.Type" now "type" UPPER

                        Dim key = "IPE.Type"

                        ' Tries the mixed-case key first and falls back to the all-uppercase
                        ' "IPE.TYPE" only when the first is absent.
                        If Not ImportDictionary.ContainsKey(key) Then
                            key = key.ToUpper
                        End If

                        Dim sAdditional_Type As String = ImportDictionary(key)

                        ' The check only writes a trace line, and processing continues with the
                        ' unsupported code.
                        If Not VerifyIf.IsSupportedFeatureForIXVIVAN(sAdditional_Type) Then
                            Trace.WriteLine($"Not yet supported IPE.Type : {sAdditional_Type} - {CSVFeatureName}")
                        End If

                        ' Created before the type is examined, so even rows that later return
                        ' False, such as WIN and PLN, leave this object and the name set.
                        IXVIVANAttributes = New ClsIXVIVANAttributes(Me)

                        ' First of several Select blocks on the same code. This one sets only the
                        ' type code, OBTYPE value and icon, and each later block fills one group
                        ' of values.
                        Select Case sAdditional_Type

                            ' Both point codes keep their own code as the CSV type and map to a
                            ' vector point.
                            Case "FPT", "KPT"

                                CSVFeatureType = sAdditional_Type
                                PCDFeatureFeatureType = CType(602, OBTYPE)
                                PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_vector_feature

                            Case "LLO"

                                CSVFeatureType = "LLO"
                                PCDFeatureFeatureType = CType(618, OBTYPE)
                                PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_roundslot_feature

                            Case "RLO"

                                CSVFeatureType = "RLO"
                                PCDFeatureFeatureType = CType(619, OBTYPE)
                                PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_squareslot_feature

                            Case "KRE"

                                CSVFeatureType = "KRE"
                                PCDFeatureFeatureType = CType(612, OBTYPE)
                                PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_circle_feature

                            Case "BPT"

                                CSVFeatureType = sAdditional_Type
                                PCDFeatureFeatureType = CType(604, OBTYPE)
                                PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_edge_feature

                            ' Maps to a constructed point with the const_point icon.
                            Case "SPT"

                                CSVFeatureType = "SPT"
                                PCDFeatureFeatureType = CType(516, OBTYPE)
                                PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.const_point

                            ' The code SYP is stored as the type "SYM" and marks the feature as a
                            ' symmetry-point feature.
                            Case "SYP"

                                CSVFeatureType = "SYM"
                                PCDFeatureFeatureType = CType(513, OBTYPE)
                                IsSymmetriepunktFeature = True
                                PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.dimension_symmetry

                            ' ABS becomes a distance dimension and also sets the symmetry-point
                            ' flag. Its X, Y and Z come from the characteristics further down.
                            Case "ABS"

                                CSVFeatureType = "DIST"
                                PCDFeatureFeatureType = CType(1106, OBTYPE)
                                IsSymmetriepunktFeature = True
                                PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.dimension_distance

                            Case "FRM"

                                CSVFeatureType = "FRM"
                                PCDFeatureFeatureType = CType(1105, OBTYPE)
                                PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.dimension_profile

                            Case "WIN", "PLN"

                                ' Ends the method with False before any coordinate is read.
                                Return False

                            Case Else

                                ' CSVFeatureType and the object type keep their earlier values
                                ' here. An unlisted code such as FUG still goes through the blocks
                                ' below, and FUG does get an origin.
                                Trace.WriteLine("Class ClsCSVFeature - Read_DataFromDictionary() - unknown FeatureType: " & sAdditional_Type)

                        End Select

                        Select Case sAdditional_Type

                            ' Origin coordinates, formatted to 5 decimals. FRM is not listed, so
                            ' it gets no X, Y or Z from this row.
                            Case "BPT", "FPT", "KPT", "KRE", "LLO", "PLN", "RLO", "SYP", "SPT", "FUG"

                                '.Feature.Origin.X	.Feature.Origin.Y	.Feature.Origin.Z
                                '-33.8244701	-33.7970089	-43.9993811

                                X = ConvertToFormattedString(ImportDictionary, "IPE.Origin.X", 5)
                                Y = ConvertToFormattedString(ImportDictionary, "IPE.Origin.Y", 5)
                                Z = ConvertToFormattedString(ImportDictionary, "IPE.Origin.Z", 5)

                            ' ABS gets its X, Y and Z from the characteristic block further down.
                            Case "WIN", "ABS"
                                ' (CSV includes no origin coordinates)

                        End Select ' sAdditional_Type


                        Select Case sAdditional_Type

                            ' Main axis for the listed codes. SPT, SYP, FRM and ABS keep their
                            ' earlier I, J and K.
                            Case "BPT", "FPT", "KRE", "LLO", "PLN", "RLO", "WIN", "KPT"
                                ' FPT, LLO, RLO, PLN, WIN and KPT have NomDat.MainAxis

                                '.Feature.MainAxis.dx	.Feature.MainAxis.dy	.Feature.MainAxis.dz
                                '0.4646113	0.876102328	0.120611481

                                I = ConvertToFormattedString(ImportDictionary, "IPE.MainAxis.X", 5)
                                ' The main axis is rounded to 5 decimals here, not to the 7 used
                                ' by the TORLARIA branch.
                                J = ConvertToFormattedString(ImportDictionary, "IPE.MainAxis.Y", 5)
                                K = ConvertToFormattedString(ImportDictionary, "IPE.MainAxis.Z", 5)

                        End Select

                        Select Case sAdditional_Type

                            ' Only these codes carry an additional axis, read from the numbered
                            ' columns 1, 2 and 3.
                            Case "BPT", "LLO", "RLO", "WIN", "KPT"
                                ' LLO, RLO and BPT have NomDat.AddA1 - AddA3

                                '.Feature.AddAxis.dx	.Feature.AddAxis.dy	.Feature.AddAxis.dz
                                '0.872805655	-0.437703073	-0.209041297

                                I1 = ConvertToFormattedString(ImportDictionary, "IPE.AdditionalAxis.1", 5)
                                ' The additional axis lands in I1, J1 and K1, the same properties
                                ' TORLARIA fills from I2, J2 and K2.
                                J1 = ConvertToFormattedString(ImportDictionary, "IPE.AdditionalAxis.2", 5)
                                K1 = ConvertToFormattedString(ImportDictionary, "IPE.AdditionalAxis.3", 5)

                        End Select


                        ' Circles and both slot kinds store characteristic 1 in Var1, at 5
                        ' decimals.
                        Select Case sAdditional_Type
                            ' CSV includes Var1 ( Radius ) for Circles and Slots

                            Case "KRE", "LLO", "RLO"
                                '.Feature.AddNomDat.Characteristic.1 (R)    6
                                '.Feature.AddNomDat.Characteristic.2 (R)    4
                                '.Feature.AddNomDat.Characteristic.3 (R)    1
                                ' .Feature.AddNomDat.Characteristic.1 (*)   is measured Radius Circle or Slot / for UserVar01/

                                Var1 = ConvertToFormattedString(ImportDictionary, "IPE.Characteristic.1", 5)

                        End Select

                        ' Only the two slot types also store characteristic 2 in Var2.
                        Select Case sAdditional_Type
                            ' CSV includes Var2 ( Width ( length of Slot ) for Slots
                            ' .Feature.AddNomDat.Characteristic.2 (W) is measured Width of Slot / for UserVar02/, later

                            Case "LLO", "RLO"

                                Var2 = ConvertToFormattedString(ImportDictionary, "IPE.Characteristic.2", 5)

                        End Select

                        ' For ABS, characteristics 1 to 3 and 4 to 6 are read as two point
                        ' triples. X, Y and Z become the absolute per-axis differences between
                        ' them.
                        Select Case sAdditional_Type
                            ' CSV includes XYZ for "ABS"

                            Case "ABS"
                                '.Feature.NomDat.Characteristic.1	.Feature.NomDat.Characteristic.2	.Feature.NomDat.Characteristic.3	.Feature.NomDat.Characteristic.4	.Feature.NomDat.Characteristic.5	.Feature.NomDat.Characteristic.6	'.Feature.X	.Feature.Y	.Feature.Z
                                '.Feature.Name	.Feature.X (Y,Z)	'.Feature.NomVec.dx (dy,dz)	'.Feature.MaxTol	.Feature.MinTol   / DIST via select 2 entities /

                                Dim dChar1 As Double = ConvertToDouble(ImportDictionary, "IPE.Characteristic.1")
                                Dim dChar2 As Double = ConvertToDouble(ImportDictionary, "IPE.Characteristic.2")
                                Dim dChar3 As Double = ConvertToDouble(ImportDictionary, "IPE.Characteristic.3")
                                Dim dChar4 As Double = ConvertToDouble(ImportDictionary, "IPE.Characteristic.4")
                                Dim dChar5 As Double = ConvertToDouble(ImportDictionary, "IPE.Characteristic.5")
                                Dim dChar6 As Double = ConvertToDouble(ImportDictionary, "IPE.Characteristic.6")

                                ' For example, characteristics 10, 20, 30 and 4, 25, 30 give X =
                                ' |10 − 4| = 6, Y = |20 − 25| = 5 and Z = 0, each formatted to 5
                                ' decimals.
                                X = ConvertToFormattedString(System.Math.Abs(dChar1 - dChar4).ToString, 5)
                                Y = ConvertToFormattedString(System.Math.Abs(dChar2 - dChar5).ToString, 5)
                                Z = ConvertToFormattedString(System.Math.Abs(dChar3 - dChar6).ToString, 5)

                        End Select


                        ' The comment is optional. The reader reads ABS/DIST/SPT/FRM rows twice, so
                        ' a comment already taken from this row is not added again.
                        If ImportDictionary.ContainsKey("IPE.Comment.Text") AndAlso Not TXT.Items.Contains(ImportDictionary("IPE.Comment.Text")) Then

                            ' Both the Contains check and the Add use this text as it stands,
                            ' untrimmed, so texts that differ only in spacing are both kept.
                            Dim str = ImportDictionary("IPE.Comment.Text")

                            TXT.Items.Add(str)

                        End If

                    ' The generic layout uses fixed column names and needs no type mapping, so
                    ' CSVFeatureType is the PTY text in upper case.
                    Case ENUM_COMPANIES.Generisch

                        ' The generic columns as sketched above: PTY type, NAM name, X Y Z, I J K, C1 C2
                        ' (Var1, Var2) and I1 J1 K1. A missing column leaves its property empty.
                        CSVFeatureName = If(Get_ValueFromDictionaryIfKeyExist("NAM"), String.Empty).ToUpper
                        ' The If(..., String.Empty) turns a missing column into an empty string
                        ' before ToUpper, so a row without NAM or PTY does not throw.
                        CSVFeatureType = If(Get_ValueFromDictionaryIfKeyExist("PTY"), String.Empty).ToUpper
                        ' Coordinates and C1/C2 are formatted to 5 decimals, and the vectors to 7.
                        X = ConvertToFormattedString(ImportDictionary, "X", 5)
                        Y = ConvertToFormattedString(ImportDictionary, "Y", 5)
                        Z = ConvertToFormattedString(ImportDictionary, "Z", 5)
                        I = ConvertToFormattedString(ImportDictionary, "I", 7)
                        J = ConvertToFormattedString(ImportDictionary, "J", 7)
                        K = ConvertToFormattedString(ImportDictionary, "K", 7)
                        Var1 = ConvertToFormattedString(ImportDictionary, "C1", 5)
                        Var2 = ConvertToFormattedString(ImportDictionary, "C2", 5)
                        I1 = ConvertToFormattedString(ImportDictionary, "I1", 7)
                        J1 = ConvertToFormattedString(ImportDictionary, "J1", 7)
                        K1 = ConvertToFormattedString(ImportDictionary, "K1", 7)


                End Select

                ' Reached only when no exception occurred and no Return came earlier in the chosen
                ' branch.
                Read_DataFromDictionary = True

            Catch ex As Exception
                ' The feature name is added to the message so the failing row can be found. The
                ' return value stays False.
                MessageBox.Show(ex.Message & vbNewLine & vbNewLine & CSVFeatureName, "Class ClsCSVFeature - Read_DataFromDictionary()", MessageBoxButton.OK, MessageBoxImage.Exclamation)

            End Try

        End Function

        ''' <summary>
        ''' Encodes the WPF image as a BMP in memory and turns that into a GDI+ bitmap. The caller
        ''' owns the result and must dispose it.
        ''' </summary>
        Private Function BitmapImage2Bitmap(bitmapImage As BitmapImage) As System.Drawing.Bitmap

            Dim bitmap As System.Drawing.Bitmap
            ' The stream and the bitmap built from it are disposed at the end of this method, so
            ' only the copy made below may leave it.
            Using outStream As New System.IO.MemoryStream()
                Dim enc As New BmpBitmapEncoder()

                ' A single frame built from the source image is enough for the BMP encoder.
                enc.Frames.Add(BitmapFrame.Create(bitmapImage))
                enc.Save(outStream)
                Using streamBitmap As New System.Drawing.Bitmap(outStream)
                    ' GDI+ needs the stream of a stream-based bitmap to stay open for that
                    ' bitmap's whole lifetime. Copying it into a new Bitmap lets the stream be
                    ' closed.
                    bitmap = New System.Drawing.Bitmap(streamBitmap)
                End Using

            End Using
            ' The returned bitmap no longer depends on the disposed stream.
            Return bitmap
        End Function

#End Region ' Convert Dictionary to PROPS

#Region "Convert IppDmsFeature to PROPS"

        ''' <summary>
        ''' Wraps an inspection-plan element in IppDmsFeature and fills the name, icon, origin, main
        ''' axis and flip flag from it. It returns True unless an exception occurs. An unsupported
        ''' element type is logged as a status entry but still returns True.
        ''' </summary>
        Public Function Read_DataFromIppDmsPlan(_IppFeature As IPE, _IppPlan As InspectionPlan) As Boolean

            ' Stays False only if the Catch is reached, since the Try always ends with Return
            ' True.
            Read_DataFromIppDmsPlan = False

            ' Used as the caption of the error message box.
            Const NCLASS_AND_NMETH As String = ConstClassName & " - " & NameOf(Read_DataFromIppDmsPlan)

            Try
                ' Replaces any IppDmsFeature held before, so every later read uses this element.
                IppDmsFeature = New IppDmsFeature(_IppFeature)

                Dim FeatureType As Type = Me.IppDmsFeature.Type

                ' When the element has no name, CSVFeatureName keeps its earlier value.
                If IppDmsFeature.name IsNot Nothing Then
                    CSVFeatureName = IppDmsFeature.name

                    If IppDmsFeature.IPESingle IsNot Nothing Then
                        ' Use_Left is checked first, so an element with both flags set gets the
                        ' "L" prefix. For example, name "P12" with Use_Left becomes "L12"… rather,
                        ' "LP12".
                        If IppDmsFeature.IPESingle.Use_Left Then
                            CSVFeatureName = "L" & IppDmsFeature.name
                        ElseIf IppDmsFeature.IPESingle.Use_Right Then
                            CSVFeatureName = "R" & IppDmsFeature.name
                        Else
                            CSVFeatureName = IppDmsFeature.name
                        End If
                    End If
                End If

                ' An empty name or ID only halts an attached debugger. Processing goes on either
                ' way.
                If String.IsNullOrEmpty(CSVFeatureName) Then
                    If Debugger.IsAttached Then Debugger.Break()
                End If

                If String.IsNullOrEmpty(Me.ID) Then
                    If Debugger.IsAttached Then Debugger.Break()
                End If

                ' Support is judged by the .NET type name of the element.
                If Not VerifyIf.IsSupportedFeatureForIppDms(FeatureType.Name) Then

                    Dim message As String = $"This IPE feature type is not supported : {FeatureType.Name}"

                    ' The unsupported type is recorded as an error status on the parent, and the
                    ' feature is still filled below.
                    Parent.StatusFeatures.Add(New clsStatusFeature(Me, ENUM_STATUS.STATUS_ERROR, ENUM_STATUS_TYPE.STATUS_UNSUPPORTED_IPEFEATURETYPE, message, ""))

                End If

                ' Sets the feature's image from the same type name used in the support check.
                Call GetImageFromName(FeatureType.Name, Me)

                ' Without geometric data, X, Y, Z, the vector and the flip flag keep their earlier
                ' values.
                If Me.IppDmsFeature.IPEGeometric IsNot Nothing Then
                    ' The origin is formatted to 5 decimals, like the IXVIVAN coordinates.
                    X = ConvertToFormattedString(Me.IppDmsFeature.IPEGeometric.Origin.x.ToString, 5)
                    Y = ConvertToFormattedString(Me.IppDmsFeature.IPEGeometric.Origin.y.ToString, 5)
                    Z = ConvertToFormattedString(Me.IppDmsFeature.IPEGeometric.Origin.z.ToString, 5)

                    ' Only point elements with a main axis set I, J and K, formatted to 7
                    ' decimals.
                    If IppDmsFeature.IPEPoint IsNot Nothing AndAlso
                        IppDmsFeature.IPEPoint.MainAxis IsNot Nothing Then
                        I = ConvertToFormattedString(IppDmsFeature.IPEPoint.MainAxis.x.ToString, 7)
                        J = ConvertToFormattedString(IppDmsFeature.IPEPoint.MainAxis.y.ToString, 7)
                        K = ConvertToFormattedString(IppDmsFeature.IPEPoint.MainAxis.z.ToString, 7)
                    End If

                    ' This only ever sets the flag to True. A flag already True stays True even
                    ' when this element does not ask for it.
                    If Me.IppDmsFeature.IPEGeometric.MoveByMaterialThickness Then
                        Me.IsMarkedForFlipVector = True
                    End If
                End If

                Return True

            Catch ex As Exception
                ' Shows the exception together with the feature name, and the method returns
                ' False.
                MessageBox.Show($"{ex.Message}{Environment.NewLine}{Environment.NewLine}{CSVFeatureName}", NCLASS_AND_NMETH, MessageBoxButton.OK, MessageBoxImage.Exclamation)

            End Try

        End Function

#End Region ' Convert IppDmsFeature to PROPS


    End Class
End Namespace
