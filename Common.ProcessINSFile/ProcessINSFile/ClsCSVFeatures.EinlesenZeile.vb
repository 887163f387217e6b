#Region "Imports directives"

Imports System.Collections.ObjectModel
Imports System.Globalization
Imports System.IO
Imports System.Windows
Imports System.Xml.Serialization
Imports Common.Helper
Imports Common.ProcessIPDFile.ProcessIPDFile
Imports Microsoft.VisualBasic
#End Region

Namespace ProcessINSFile
Partial Public Class ClsCSVFeatures
	Inherits ObservableCollection(Of ClsCSVFeature)

#Region "Private consts"
	''' <summary>
	''' Used to build the message-box caption that names the class and method when reading fails.
	''' </summary>
	Private Const ConstClassName As String = "ClsCSVFeatures"
#End Region

#Region "Public member variables"
#End Region

#Region "Public properties"
	Public Property MTAMayorBuild() As Integer
		Get
			Return _MTAMayorBuild
		End Get
		Set(value As Integer)
			_MTAMayorBuild = value
		End Set
	End Property

	Public Property MTAMinorBuild() As Integer
		Get
			Return _MTAMinorBuild
		End Get
		Set(value As Integer)
			_MTAMinorBuild = value
		End Set
	End Property

	Public Property StatusFeatures() As StatusFeatures
		Get
			Return _StatusFeatures
		End Get
		Set(value As StatusFeatures)
			_StatusFeatures = value
		End Set
	End Property

	Public Property StatusCSVImport() As StatusFeatures
		Get
			Return _StatusCSVImport
		End Get
		Set(value As StatusFeatures)
			_StatusCSVImport = value
		End Set
	End Property


	Public Property CSVSettings As oCSVSettings
		Get
			Return Me._Settings
		End Get
		Set(value As oCSVSettings)
			Me._Settings = value
		End Set
	End Property

	Public Property Operation As CommonEnumerations.ENUM_OPERATION
		Get
			Return Me._Operation
		End Get
		Set(value As CommonEnumerations.ENUM_OPERATION)
			Me._Operation = value
		End Set
	End Property

	Public Property ImportFileInfo As FileInfo
		Get
			Return Me._ImportFileInfo
		End Get
		Set(value As FileInfo)
			Me._ImportFileInfo = value
		End Set
	End Property

	''' <summary>
	''' XmlSerializer leaves this property out, while the other public properties of the collection
	''' are written.
	''' </summary>
	<XmlIgnore>
	Public Property IPDDefaults As IPDDefaults
		Get
			Return Me._IPDDefaults
		End Get
		Set(value As IPDDefaults)
			Me._IPDDefaults = value
		End Set
	End Property

	Public Property AvailableESFsOptical As AvailableESFsOptical
		Get
			Return Me._AvailableESFsOptical
		End Get
		Set(value As AvailableESFsOptical)
			Me._AvailableESFsOptical = value
		End Set
	End Property

	Public Property TypeOfCSVFile As CommonEnumerations.ENUM_CSVFILE_TYPE
		Get
			Return Me._TypeOfCSVFile
		End Get
		Set(value As CommonEnumerations.ENUM_CSVFILE_TYPE)
			Me._TypeOfCSVFile = value
		End Set
	End Property

#End Region

#Region "Public methods"
	''' <summary>
	''' Process the line after reading from the Lanromex raw data files (.txt files)
	''' </summary>
	''' <returns>The ClsCSVFeature object with values</returns>
	''' <remarks>09.04.2020: Creation</remarks>
	Public Shared Function ProcessTheLanromexTXTFiles(ByVal curCSVFeatures As ClsCSVFeature) As ClsCSVFeature
		Try

			' The split does not handle quoted commas. Columns are read in the order name, X, Y,
			' Z, I, J, K, and values are only trimmed, not reformatted as in Einlesen_CSVZeile.
			Dim csv() = curCSVFeatures.CSVInputLine.Split(",")

			curCSVFeatures.CSVFeatureType = "PT" 'The Lanromex raw data files only has PT
			curCSVFeatures.PCDFeatureFeatureType = CType(641, PCDLRN.OBTYPE)


			If csv.Length > 0 Then
				' Feature name
				curCSVFeatures.CSVFeatureName = csv(0).Trim
				' The 9th and 10th characters of the name give the measuring task and the
				' direction of check; "ABCDEFGHMR" gives "M" and "R". A name shorter than 10
				' characters throws inside the Try, so the coordinates stay unset and the message
				' box is shown.
				curCSVFeatures.MeasuringTask = curCSVFeatures.CSVFeatureName.Substring(8, 1)
				curCSVFeatures.DirectionOfCheck = curCSVFeatures.CSVFeatureName.Substring(9, 1)
			End If

			If csv.Length > 1 Then
				curCSVFeatures.X = csv(1).Trim
			End If
			If csv.Length > 2 Then
				curCSVFeatures.Y = csv(2).Trim
			End If
			If csv.Length > 3 Then
				curCSVFeatures.Z = csv(3).Trim
			End If

			If csv.Length > 4 Then
				curCSVFeatures.I = csv(4).Trim
			End If
			If csv.Length > 5 Then
				curCSVFeatures.J = csv(5).Trim
			End If
			If csv.Length > 6 Then
				curCSVFeatures.K = csv(6).Trim
			End If

		Catch ex As Exception
			MessageBox.Show(ex.Message, "ProcessTheLanromexTXTFiles", MessageBoxButton.OK, MessageBoxImage.Exclamation)
		End Try

		' The same instance that was passed in is returned, even after an error.
		Return curCSVFeatures
	End Function

	''' <remarks><para>Update:</para><para>25.05.2007 Added ZGS</para>
	''' <para>29.11.2007 Added optional .flip settings of plane (PLN)</para>
	''' </remarks>
	Public Shared Function Einlesen_CSVZeile(ByRef curCSVFeature As ClsCSVFeature, ByVal CSVSettings As oCSVSettings, ByVal Operation As CommonEnumerations.ENUM_OPERATION, ByVal e As System.ComponentModel.DoWorkEventArgs) As ClsCSVFeature

		' This stays Nothing unless every column was read without an exception, so the caller gets
		' Nothing both on Cancel and on any error, while the ByRef feature keeps the columns set
		' before the failure.
		Dim _ClsCSVFeature As ClsCSVFeature = Nothing

		Dim curMethodName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", ConstClassName, "Einlesen_CSVZeile")
		Dim curErrorFeature As String = String.Empty

		Try

			' Column layout: 0 type, 1 name, 2-4 X/Y/Z, 5-7 normal, 8-10 Attr1/Var1/Var2, 11-13
			' second vector, 14-21 text fields, 22-23 flange values, 24-26 third vector. Missing
			' trailing columns leave the matching properties unchanged.
			Dim CSV() = curCSVFeature.CSVInputLine.Split(",")

			' The list is reset to this single line so that reading the same object again does not
			' pile up old lines.
			curCSVFeature.CSVInputLines.Clear()
			curCSVFeature.CSVInputLines.Add(curCSVFeature.CSVInputLine)

			If CSV.Length > 0 Then
				curCSVFeature.CSVFeatureType = CSV(0).Trim
			End If

			Dim tmpDouble As Double
			If CSV.Length > 1 Then
				curCSVFeature.CSVFeatureName = CSV(1).Trim
				' The name, preceded by two line breaks, is appended to the error text shown by
				' the Catch below.
				curErrorFeature = String.Format(CultureInfo.CurrentCulture, "{0}{0}{1}", Environment.NewLine, curCSVFeature.CSVFeatureName)
				' Only Lanromex adds ID rules; other companies take the name as written.
				Select Case CSVSettings.Firma
					Case CommonEnumerations.ENUM_COMPANIES.LANROMEX
						curCSVFeature.LanromexIDAttributes = New ClsLanromexIDAttributes(curCSVFeature)
						' Lanromex IDs must have 7 or 12 characters. Characters 6 and 7 give the
						' measuring task and the direction of check. For other lengths, OK keeps
						' reading with both left unset, while Cancel stores the result in e and
						' returns Nothing so the caller can stop.
						Select Case curCSVFeature.CSVFeatureName.Length
							Case 7, 12
								curCSVFeature.MeasuringTask = curCSVFeature.CSVFeatureName.Substring(5, 1)
								curCSVFeature.DirectionOfCheck = curCSVFeature.CSVFeatureName.Substring(6, 1)
							Case Else
								Dim rslt = MessageBox.Show("The feature ID may only have 7 or 12 digits", curMethodName, MessageBoxButton.OKCancel, MessageBoxImage.Error)
								If rslt = MessageBoxResult.Cancel Then
									e.Result = rslt
									Return Nothing
								End If
						End Select
				End Select

			End If

			If CSV.Length > 2 Then
				' Coordinates are rounded to three decimals, so " 12.34567" becomes "12.346". Text
				' that does not parse is kept exactly as given, untrimmed.
				curCSVFeature.X = ToMTAFormattedString(CSV(2), 3)
			End If
			If CSV.Length > 3 Then
				curCSVFeature.Y = ToMTAFormattedString(CSV(3), 3)
			End If
			If CSV.Length > 4 Then
				curCSVFeature.Z = ToMTAFormattedString(CSV(4), 3)
			End If

			'19.05.2010 added for optical measurement (normal)
			If CSV.Length > 5 AndAlso Not String.IsNullOrEmpty(CSV(5)) Then
				curCSVFeature.I = ToMTAFormattedString(CSV(5))
				curCSVFeature.IUnflipped = curCSVFeature.I
				curCSVFeature.UnflippedSurfaceVector.I = ToDouble(curCSVFeature.I)
			End If
			If CSV.Length > 6 AndAlso Not String.IsNullOrEmpty(CSV(6)) Then
				curCSVFeature.J = ToMTAFormattedString(CSV(6))
				curCSVFeature.JUnflipped = curCSVFeature.J
				curCSVFeature.UnflippedSurfaceVector.J = ToDouble(curCSVFeature.J)
			End If
			If CSV.Length > 7 AndAlso Not String.IsNullOrEmpty(CSV(7)) Then
				curCSVFeature.K = ToMTAFormattedString(CSV(7))
				curCSVFeature.KUnflipped = curCSVFeature.K
				curCSVFeature.UnflippedSurfaceVector.K = ToDouble(curCSVFeature.K)
			End If

			If CSV.Length > 8 Then
				curCSVFeature.Attr1 = CSV(8).Trim
			End If

			If (CSV.Length > 9) Then
				curCSVFeature.Var1 = CSV(9).Trim
			End If

			If (CSV.Length > 10) Then
				curCSVFeature.Var2 = CSV(10).Trim
			End If

			If CSV.Length > 11 Then
				' A blank column is stored as an empty string instead of being formatted. The
				' Unflipped copy is set in both cases, and unlike the first normal no double
				' vector is updated.
				If Not String.IsNullOrWhiteSpace(CSV(11).Trim) Then
					curCSVFeature.I1 = ToMTAFormattedString(CSV(11))
				Else
					curCSVFeature.I1 = CSV(11).Trim
				End If
				curCSVFeature.I1Unflipped = curCSVFeature.I1
			End If

			If (CSV.Length > 12) Then
				If Not String.IsNullOrWhiteSpace(CSV(12).Trim) Then
					curCSVFeature.J1 = ToMTAFormattedString(CSV(12))
				Else
					curCSVFeature.J1 = CSV(12).Trim
				End If
				curCSVFeature.J1Unflipped = curCSVFeature.J1
			End If
			If CSV.Length > 13 Then
				If Not String.IsNullOrWhiteSpace(CSV(13).Trim) Then
					curCSVFeature.K1 = ToMTAFormattedString(CSV(13))
				Else
					curCSVFeature.K1 = CSV(13).Trim
				End If
				curCSVFeature.K1Unflipped = curCSVFeature.K1
			End If

			If CSV.Length > 14 Then
				curCSVFeature.Orient = CSV(14).Trim
			End If
			If CSV.Length > 15 Then
				curCSVFeature.TOLName = CSV(15).Trim
			End If
			If CSV.Length > 16 Then
				curCSVFeature.Layer = CSV(16).Trim
			End If
			If CSV.Length > 17 Then
				curCSVFeature.Thick = CSV(17).Trim
			End If

			If CSV.Length > 18 Then
				curCSVFeature.ZGS = CSV(18).Trim
			End If

			If CSV.Length > 19 Then
				curCSVFeature.Rad = CSV(19).Trim
			End If

			If CSV.Length > 20 Then
				' TXTName is always stored as text. Only for Lanromex, with attributes created
				' from column 1, is it also parsed into level information.
				curCSVFeature.TXTName = CSV(20).Trim
				Select Case CSVSettings.Firma
					Case CommonEnumerations.ENUM_COMPANIES.LANROMEX
						' LanromexIDAttributes exists only when column 1 was present and the company
						' is Lanromex. Otherwise the level and flag columns are only stored as text.
						If Not curCSVFeature.LanromexIDAttributes Is Nothing AndAlso Not String.IsNullOrEmpty(curCSVFeature.TXTName) Then
							curCSVFeature.LanromexIDAttributes.Level = curCSVFeature.TXTName 'use level as field (Feld2) in PCD
							'08.04.2020/Relocated from Class_LanromexAttributes to ClsLanromexIDAttributes since it makes more sense to be part of it and it's one less class
							curCSVFeature.LanromexIDAttributes.AddLevelInformationFromLevelInputString(curCSVFeature, curCSVFeature.TXTName, Operation)
						End If
				End Select
			End If

			If CSV.Length > 21 Then
				' MSTName is stored as text for every company. For Lanromex it is also parsed into
				' per-feature K fields, using the Operation passed in.
				curCSVFeature.MSTName = CSV(21).Trim
				Select Case CSVSettings.Firma
					Case CommonEnumerations.ENUM_COMPANIES.LANROMEX
						If Not curCSVFeature.LanromexIDAttributes Is Nothing AndAlso Not String.IsNullOrEmpty(curCSVFeature.MSTName) Then
							curCSVFeature.LanromexIDAttributes.Flags = curCSVFeature.MSTName 'use flag as field (Feld1) in PCD
							'10.04.2020/Now this replaces AddLevelInformationFromFlagInputString
							curCSVFeature.LanromexIDAttributes.KFieldsPerFeature.CreateInstanceFromInputString(curCSVFeature, curCSVFeature.MSTName, Operation)
						End If
				End Select
			End If

			'Flanschradius
			If CSV.Length > 22 Then
				' Flange values are kept as trimmed text without number formatting.
				curCSVFeature.FlangeRadius = CSV(22).Trim
			End If

			'Flanschhoehe
			If CSV.Length > 23 Then
				curCSVFeature.FlangeHeight = CSV(23).Trim
			End If

			'Zweiter Flaechennormalvektor fuer Operation PLN
			If CSV.Length > 24 Then
				' For the third vector, non-numeric text is dropped: I2 keeps its earlier value,
				' yet I2Unflipped is still copied from it. Blank text is stored as an empty
				' string, and "abc" leaves I2 unchanged.
				If Not String.IsNullOrWhiteSpace(CSV(24).Trim) Then
					If Double.TryParse(CSV(24).Trim, tmpDouble) Then
						curCSVFeature.I2 = ToMTAFormattedString(CSV(24))
					End If
				Else
					curCSVFeature.I2 = CSV(24).Trim
				End If
				curCSVFeature.I2Unflipped = curCSVFeature.I2
			End If

			If CSV.Length > 25 Then
				If Not String.IsNullOrWhiteSpace(CSV(25).Trim) Then
					If Double.TryParse(CSV(25).Trim, tmpDouble) Then
						curCSVFeature.J2 = ToMTAFormattedString(CSV(25))
					End If
				Else
					curCSVFeature.J2 = CSV(25).Trim
				End If
				curCSVFeature.J2Unflipped = curCSVFeature.J2
			End If
			If CSV.Length > 26 Then
				If Not String.IsNullOrWhiteSpace(CSV(26).Trim) Then
					If Double.TryParse(CSV(26).Trim, tmpDouble) Then
						curCSVFeature.K2 = ToMTAFormattedString(CSV(26))
					End If
				Else
					curCSVFeature.K2 = CSV(26).Trim
				End If
				curCSVFeature.K2Unflipped = curCSVFeature.K2
			End If

			' Reached only when no exception was thrown above.
			_ClsCSVFeature = curCSVFeature

		Catch ex As Exception
			MessageBox.Show(ex.Message & curErrorFeature, curMethodName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
		End Try
Ende:
		Return _ClsCSVFeature
	End Function

	''' <summary>
	''' Column 1 holds the name, column 2 the type and column 3 the count, followed by feature names
	''' or role/feature pairs. The result is True only for a recognized list or pair type, and False
	''' for short lines, an empty type, MOVE and errors. Features and Pairs are appended to and
	''' never cleared.
	''' </summary>
	Public Shared Function Einlesen_OPRZeile(ByRef curOPR As CSV_OPR, ByVal CSVSettings As oCSVSettings) As Boolean

		Dim CSVSucessfullyRead As Boolean = False

		Dim curMethodName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", ConstClassName, "Einlesen_CSVZeile")
		Dim curErrorOperation As String = String.Empty

		Try

			Dim CSV() = curOPR.CSVInputLine.Split(",")

			' The name is set even when the line is rejected further down.
			If CSV.Length >= 2 AndAlso Not String.IsNullOrEmpty(CSV(1)) Then
				curOPR.Name = CSV(1)
				curErrorOperation = String.Format(CultureInfo.CurrentCulture, "{0}{0}{1}", Environment.NewLine, curOPR.Name)
			End If

			If CSV.Length < 3 Then
				Return False 'exit function
			End If

			If String.IsNullOrEmpty(CSV(2)) Then
				Return False 'ignore these lines
			End If
			curOPR.OperationType = CSV(2)

			Select Case curOPR.OperationType
				Case "DIST", "ANG", "SYM", "PROJ", "CUT", "CORN", "SWP", "PT", "BPT", "LN", "PLN", "CIR", "SLT",
				"HEX", "ELL", "UDF", "CYL", "SPH", "CON", "PITCH3", "PITCH4", "TELRILIN_DIST_PT_PLN", "TELRILIN_REF", "TELRILIN_PROFILE",
					"TELRILIN_DIST_PT_2PT", "TELRILIN_DIST_PT_3PT", "TELRILIN_POS_SQUARE"
					If CSV.Length >= 4 AndAlso Not String.IsNullOrEmpty(CSV(3)) Then
						' A non-numeric count throws, which is reported and gives False. When
						' column 3 is empty, NumberOfFeatures keeps whatever value it had before.
						curOPR.NumberOfFeatures = CInt(CSV(3))
						Select Case curOPR.OperationType
							Case "TELRILIN_PROFILE", "TELRILIN_POS_SQUARE"
								'New since 2014-02-28
								curOPR.Axis = CSV(4)
								' For these types, column 4 holds the axis and the features start
								' at column 5. For example, "…,TELRILIN_PROFILE,3,X,F1,F2" gives axis X
								' and two features. A line without column 4 throws and is reported
								' as failed.
								curOPR.NumberOfFeatures -= 1 'minus one because the 4th value (complete axis) is not belonging to the real features
						End Select
					End If

					' Feature ii is read from column 3+ii, so "OPR,D1,DIST,2,P1,P2" gives P1 and
					' P2. For the axis types the read moves one column right. Columns beyond the
					' end of the line are skipped without a message.
					For ii = 1 To CInt(curOPR.NumberOfFeatures)
						'order is kept Step(-1), order reversed step(+1)!
						If CSV.Length >= 4 + ii Then
							Dim s = CSV(4 + ii - 1)
							Select Case curOPR.OperationType
								Case "TELRILIN_PROFILE", "TELRILIN_POS_SQUARE"
									s = If(CSV.Length >= 5 + ii, CSV(4 + ii), String.Empty)
							End Select
							If Not String.IsNullOrEmpty(s) Then
								Select Case CSVSettings.Firma
									Case CommonEnumerations.ENUM_COMPANIES.LANROMEX
										' For Lanromex, one column may list several names separated by
										' "|". Each is added on its own, so Features can hold more
										' entries than NumberOfFeatures; "A|B" gives two.
										Dim LanromexFeature = s.Split("|")
										For ij = 0 To LanromexFeature.Length - 1
											curOPR.Features.Add(LanromexFeature(ij))
										Next
									Case Else
										curOPR.Features.Add(s)
								End Select
							End If
						End If
					Next
					' The line counts as read even when fewer feature columns were present than
					' the count asked for.
					CSVSucessfullyRead = True
					Return CSVSucessfullyRead 'done

				Case "MOVE"
					'no need to read these lines
					Return False
				Case "TELRILIN_EDGE", "TELRILIN_HOLE"
					If CSV.Length >= 2 AndAlso Not String.IsNullOrEmpty(CSV(1)) Then
						curOPR.Name = CSV(1)
					End If
					If CSV.Length >= 4 AndAlso Not String.IsNullOrEmpty(CSV(3)) Then
						curOPR.NumberOfPairs = CInt(CSV(3))
					End If

					' Pair ii takes its role from column 2ii+2 and its feature from column 2ii+3,
					' so "…,TELRILIN_EDGE,2,R1,F1,R2,F2" gives (R1,F1) and (R2,F2). Missing
					' columns leave a field unset, but a pair is still added on each pass. Role
					' names are not trimmed; feature names are.
					For ii = 1 To CInt(curOPR.NumberOfPairs)
						'order is kept Step(-1), order reversed step(+1)!
						Dim newPair = New oPair
						Dim shift As Integer = (2 * ii - 1)
						Dim FeatureIndex As Integer = 4 + shift
						Dim RoleNameIndex As Integer = FeatureIndex - 1
						Dim nextRoleNameIndex As Integer = FeatureIndex + 1

						If CSV.Length >= FeatureIndex AndAlso Not String.IsNullOrEmpty(CSV(RoleNameIndex)) Then
							newPair.RoleName = CSV(RoleNameIndex)
						End If
						If CSV.Length >= nextRoleNameIndex AndAlso Not String.IsNullOrEmpty(CSV(FeatureIndex)) Then
							newPair.FeatureName = CSV(FeatureIndex).Trim
						End If
						curOPR.Pairs.Add(newPair)
					Next
					CSVSucessfullyRead = True
					Return CSVSucessfullyRead 'done

				Case Else
					' Unknown types throw into the local Catch, so the caller sees a message box
					' and False.
					Throw New Exception("Unkown OPR type: " & curOPR.OperationType & vbCrLf & vbCrLf & curOPR.Name)
			End Select

		Catch ex As Exception
			MessageBox.Show(ex.Message & curErrorOperation, curMethodName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
			CSVSucessfullyRead = False
		End Try

		Return CSVSucessfullyRead
	End Function

	''' <summary>
	''' All spaces are removed, the text is parsed with the invariant culture and Number style, and
	''' it is written with seven decimals and no group separators. For example, " -1.5 " becomes
	''' "-1.5000000" and "1,234.5" becomes "1234.5000000". Any parse failure returns the input
	''' unchanged.
	''' </summary>
	Public Shared Function ToMTAFormattedString(ByVal sValue As String) As String

		Dim curMTAFormattedString As String = sValue

		Try
			' A Nothing input throws here, in the outer Try, so a message box is shown and Nothing
			' is returned.
			Dim sWert As String = sValue.Trim.Replace(" ", "") ' alle Leerzeichen entfernen
			Dim t As Globalization.NumberStyles = Globalization.NumberStyles.Number
			Dim cultEnUs As Globalization.CultureInfo = Globalization.CultureInfo.CreateSpecificCulture("en-US")

			Try
				Dim isNumericValue As Boolean
				isNumericValue = IsNumeric(sWert)
				curMTAFormattedString = Double.Parse(sWert, t, CultureInfo.InvariantCulture).ToString("F7", cultEnUs)
			Catch ex As Exception
				curMTAFormattedString = sValue
			End Try
		Catch ex As Exception
			MessageBox.Show(ex.Message, "ClsCSVFeatures - ToMTAFormattedString()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
		End Try

		Return curMTAFormattedString
	End Function

	''' <summary>
	''' Same rule as the seven-decimal overload, but with the caller's number of decimals:
	''' ("2.71828", 3) gives "2.718".
	''' </summary>
	Public Shared Function ToMTAFormattedString(ByVal sValue As String, ByVal _Nachkommastellen As Integer) As String

		Dim curMTAFormattedString As String = sValue

		Try
			Dim sWert As String = sValue.Trim.Replace(" ", "") ' alle Leerzeichen entfernen
			Dim t As Globalization.NumberStyles = Globalization.NumberStyles.Number
			Dim cultEnUs As Globalization.CultureInfo = Globalization.CultureInfo.CreateSpecificCulture("en-US")

			Try
				Dim isNumericValue As Boolean
				isNumericValue = IsNumeric(sWert)
				curMTAFormattedString = Double.Parse(sWert, t, CultureInfo.InvariantCulture).ToString("F" & _Nachkommastellen, cultEnUs)
			Catch ex As Exception
				curMTAFormattedString = sValue
			End Try
		Catch ex As Exception
			MessageBox.Show(ex.Message, "ClsCSVFeatures - ToMTAFormattedCoordinateString()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
		End Try

		Return curMTAFormattedString
	End Function

	''' <summary>
	''' Parses with the invariant culture and Number style. Nothing, empty or non-numeric input
	''' shows a message and returns NaN, so callers must test for NaN instead of catching an
	''' exception.
	''' </summary>
	Public Shared Function ToDouble(ByVal sMTAFormattedZahl As String) As Double
		Dim curDouble As Double = Double.NaN

		Try
			Dim t As Globalization.NumberStyles = Globalization.NumberStyles.Number
			curDouble = Double.Parse(sMTAFormattedZahl, t, CultureInfo.InvariantCulture)
		Catch ex As Exception
			MessageBox.Show(ex.Message, "ClsCSVFeatures - ToDouble()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
		End Try

		Return curDouble
	End Function

	''' <summary>
	''' Swaps L and R at the 2nd and 11th characters, so "XLABCDEFGHR" becomes "XRABCDEFGHL". Other
	''' characters, lowercase letters and shorter IDs are left as they are, and Nothing or empty
	''' input returns an empty string.
	''' </summary>
	Public Shared Function Get_MirroredFeatureID(ByVal sOriginalFeatureID As String) As String

		Dim sMirroredFeatureID As String = String.Empty

		Try
			If String.IsNullOrEmpty(sOriginalFeatureID) Then
				Return sMirroredFeatureID
			End If

			Dim CSV() = sOriginalFeatureID.ToCharArray()

			'if mirrored the image by left right from left to right
			If CSV.Length > 1 Then
				Select Case CSV(1)
					Case "L"
						CSV(1) = "R"
					Case "R"
						CSV(1) = "L"
					Case Else
						'nothing
				End Select
			End If

			'if mirrored the image by left right from left to right
			If CSV.Length > 10 Then
				Select Case CSV(10)
					Case "L"
						CSV(10) = "R"
					Case "R"
						CSV(10) = "L"
					Case Else
						'nothing
				End Select
			End If

			sMirroredFeatureID = Convert.ToString(New String(CSV))
		Catch ex As Exception
			MessageBox.Show(ex.Message, "Get_MirroredFeatureID - " & sOriginalFeatureID, MessageBoxButton.OK, MessageBoxImage.Exclamation)
		End Try

		Return sMirroredFeatureID

	End Function

	''' <summary>
	''' Returns the first match in list order, or Nothing. The match is an ordinal, case-sensitive
	''' comparison. For an operation, its own Name is checked first and gives its CSVFeature; after
	''' that its FeatureInExecutionOrder entries are checked. Items that are neither type are
	''' skipped.
	''' </summary>
	Public Shared Function Find_CSVFeatureByName(ByVal ID As String, ByVal ListOfFeatureAndOperation As ICSVFeatures) As ClsCSVFeature

		Dim curCSVFeature As ClsCSVFeature = Nothing

		Try

			For Each curFeatureOrOperation In ListOfFeatureAndOperation
				Dim curOPR = TryCast(curFeatureOrOperation, CSV_OPR)
				If Not curOPR Is Nothing Then 'is OPR
					If [String].Equals(curOPR.Name, ID) Then
						curCSVFeature = curOPR.CSVFeature
						Exit For
					End If
					For Each curFeature In curOPR.FeatureInExecutionOrder
						If [String].Equals(curFeature.CSVFeatureName, ID) Then
							curCSVFeature = curFeature
							Exit For
						End If
					Next
					'required to exit the outer for loop:
					If Not curCSVFeature Is Nothing Then
						Exit For
					End If
				End If
				' Plain features in the top-level list are matched on CSVFeatureName, just like
				' the features nested inside operations.
				Dim curFeature_ = TryCast(curFeatureOrOperation, ClsCSVFeature)
				If Not curFeature_ Is Nothing Then
					If [String].Equals(curFeature_.CSVFeatureName, ID) Then
						curCSVFeature = curFeature_
						Exit For
					End If
				End If
			Next

		Catch ex As Exception
			MessageBox.Show(ex.Message, "Find_CSVFeatureByName", MessageBoxButton.OK, MessageBoxImage.Exclamation)
		End Try

		Return curCSVFeature

	End Function

#End Region

End Class

End Namespace
