' Builds the tolerance items held in TG.TolItems for one feature from upper and lower tolerance
' strings in the import dictionary. ProcessTOLItemIXVIVAN resets TG and uses PCDFeatureFeatureType
' to decide which items may apply. It appends a CSV_TOL for each item whose tolerance values are
' present and sets the matching OutputFlags entry; every lookup goes through
' Get_ValueFromDictionaryIfKeyExist. Process_AxisLanromex works only on an existing TG: per axis,
' it finds or creates the item, positions X, Y and Z at indexes 0 to 2, and attaches the next
' LanromexIDAttributes entries through two ByRef counters. Running ProcessTOLItemIXVIVAN again
' discards what Process_AxisLanromex added. Find_MismatchWithAxisNumber separately compares an
' array length with DirectionOfCheck, and each method reports exceptions in a warning MessageBox.
Imports Common.CommonEnumerations
Imports Common.SerializableCommentClasses
Imports Common.ProcessINSFile.ProcessINSFile
Imports System.ComponentModel
Imports System.Windows.Media.Animation
Imports System.Xml.XPath
Imports System.Windows
Imports Common.Math

Namespace ProcessINSFile

Partial Public Class ClsCSVFeature
    Implements System.ICloneable
    Implements INotifyPropertyChanged
    Implements ICSVFeature

#Region "Process Tolerance Items"

    ''' <summary>
    ''' Process the tolerance item sets for the C.02 IXVIVAN CSV file
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' Changed 23-03-2022 --> Add 5th Tol Rule for Dimension TG Item
    ''' </remarks>
    Public Function ProcessTOLItemIXVIVAN() As Boolean
        ' The result stays False unless every step completes and reaches Return True; when an
        ' exception is caught and shown, the caller gets False.
        ProcessTOLItemIXVIVAN = False
        Try
            Dim blnIsTolItem_1_Available As Boolean = False
            Dim blnIsTolItem_2_Available As Boolean = False
            Dim blnIsTolItem_3_Available As Boolean = False
            Dim blnIsTolItem_4_Available As Boolean = False
            Dim blnIsTolItem_5_Available As Boolean = False
            Dim blnIsTolItem_6_Available As Boolean = False

            ' quick cleanup for checking if the tolerance values are available
            Dim blnIsTolItem_4a_Available = False

            ' vars for check as new rule or v1.06 rule for point labels
            Dim bIsTolItem_4b_NewRuleForPointLabel_Available = False
            Dim bIsTolItem_4c_NewRuleForPointLabel_Available = False


            ' TG is rebuilt from scratch on each call, so items from an earlier run are never
            ' kept; a feature with no qualifying tolerances ends with TG still Nothing.
            TG = Nothing

            Dim sUpperTolerance As String
            Dim sLowerTolerance As String

            ' first check for the types of feature key words for the tolerance rules
            Select Case PCDFeatureFeatureType
                ' Each feature-type group switches on its own set of candidate items, and an
                ' unlisted type switches on none, so TG stays Nothing for it. For example, 513
                ' allows X, Y, Z and RT; 612 allows X, Y, Z, D, dA and dB; 618 allows X, Y, Z plus
                ' the point-label D and L items.
                Case CType(513, PCDLRN.OBTYPE), CType(516, PCDLRN.OBTYPE), CType(602, PCDLRN.OBTYPE),
                    CType(604, PCDLRN.OBTYPE)
                    blnIsTolItem_1_Available = True
                    blnIsTolItem_2_Available = True
                    blnIsTolItem_3_Available = True
                    blnIsTolItem_4_Available = True

                Case CType(612, PCDLRN.OBTYPE), CType(1106, PCDLRN.OBTYPE)
                    blnIsTolItem_1_Available = True
                    blnIsTolItem_2_Available = True
                    blnIsTolItem_3_Available = True
                    blnIsTolItem_4a_Available = True
                    blnIsTolItem_5_Available = True
                    blnIsTolItem_6_Available = True
                Case CType(618, PCDLRN.OBTYPE), CType(619, PCDLRN.OBTYPE)
                    blnIsTolItem_1_Available = True
                    blnIsTolItem_2_Available = True
                    blnIsTolItem_3_Available = True
                    ' 3rd and 4th rules for point label (length and width) active!
                    bIsTolItem_4b_NewRuleForPointLabel_Available = True
                    bIsTolItem_4c_NewRuleForPointLabel_Available = True
            End Select

            ' The X item normally reads TolAxisPosX, but the 1105 and 1106 types read
            ' characteristic keys instead. For 1106 the X, Y and Z items take TolCharacteristic2,
            ' 3 and 4, which leaves TolCharacteristic1 for its 3D item further down.
            Select Case PCDFeatureFeatureType
                Case CType(1105, PCDLRN.OBTYPE)
                    sUpperTolerance = Me.Get_ValueFromDictionaryIfKeyExist("TolCharacteristic1.UpperToleranceValue")
                    sLowerTolerance = Me.Get_ValueFromDictionaryIfKeyExist("TolCharacteristic1.LowerToleranceValue")
                Case CType(1106, PCDLRN.OBTYPE)
                    sUpperTolerance = Me.Get_ValueFromDictionaryIfKeyExist("TolCharacteristic2.UpperToleranceValue")
                    sLowerTolerance = Me.Get_ValueFromDictionaryIfKeyExist("TolCharacteristic2.LowerToleranceValue")
                Case Else
                    sUpperTolerance = Me.Get_ValueFromDictionaryIfKeyExist("TolAxisPosX.UpperToleranceValue")
                    sLowerTolerance = Me.Get_ValueFromDictionaryIfKeyExist("TolAxisPosX.LowerToleranceValue")
            End Select

            ' An item is dropped only when both strings are Nothing or empty; one present value is
            ' enough to emit it. The same test guards every item below.
            If String.IsNullOrEmpty(sUpperTolerance) AndAlso String.IsNullOrEmpty(sLowerTolerance) Then
                blnIsTolItem_1_Available = False
            End If

            ' Items are appended in a fixed order: 10/X, 11/Y, 12/Z, 3/RT, 4/D or 3D, 3/D, 13/L,
            ' dA, dB. With all values present, a 612 feature gets 10, 11, 12, 4, dA and dB, which
            ' is six items.
            If blnIsTolItem_1_Available Then

                OutputFlags.Is_TolItem_1_ERuleDimension = True

                Dim lo_TolItem_1 As New CSV_TOL

                With lo_TolItem_1
                    ' Type codes and axis letters are written as fixed strings.
                    ' Process_AxisLanromex later locates items through FindByType with these same
                    ' codes ("3", "10", "11", "12"), so they must stay in step.
                    .Type = "10"
                    .Upper = Me.ConvertToFormattedString(sUpperTolerance, 6)
                    .Lower = Me.ConvertToFormattedString(sLowerTolerance, 6)
                    .AxisLetter = "X"
                    .Nominal = Me.X
                End With

                'set up TG and initiate it with default
                If TG Is Nothing Then TG = New CSV_TG

                ' TG is created lazily by whichever item is emitted first. Every block repeats the
                ' Nothing check because any earlier item may have been skipped.
                TG.TolItems.Add(lo_TolItem_1)

            End If

            ' Only the 1106 type reads a characteristic key for Y; all other types read
            ' TolAxisPosY.
            Select Case PCDFeatureFeatureType
                Case CType(1106, PCDLRN.OBTYPE)
                    sUpperTolerance = Me.Get_ValueFromDictionaryIfKeyExist("TolCharacteristic3.UpperToleranceValue")
                    sLowerTolerance = Me.Get_ValueFromDictionaryIfKeyExist("TolCharacteristic3.LowerToleranceValue")
                Case Else
                    sUpperTolerance = Me.Get_ValueFromDictionaryIfKeyExist("TolAxisPosY.UpperToleranceValue")
                    sLowerTolerance = Me.Get_ValueFromDictionaryIfKeyExist("TolAxisPosY.LowerToleranceValue")
            End Select

            If String.IsNullOrEmpty(sUpperTolerance) AndAlso String.IsNullOrEmpty(sLowerTolerance) Then
                blnIsTolItem_2_Available = False
            End If

            If blnIsTolItem_2_Available Then

                OutputFlags.Is_TolItem_2_ERuleDimension = True

                Dim lo_TolItem_2 As New CSV_TOL

                With lo_TolItem_2
                    .Type = "11"
                    .Upper = Me.ConvertToFormattedString(sUpperTolerance, 6)
                    .Lower = Me.ConvertToFormattedString(sLowerTolerance, 6)
                    .AxisLetter = "Y"
                    .Nominal = Me.Y
                End With

                'set up TG and initiate it with default
                If TG Is Nothing Then TG = New CSV_TG

                TG.TolItems.Add(lo_TolItem_2)

            End If

            ' As for Y, only the 1106 type reads a characteristic key for Z; all other types read
            ' TolAxisPosZ.
            Select Case PCDFeatureFeatureType
                Case CType(1106, PCDLRN.OBTYPE)
                    sUpperTolerance = Me.Get_ValueFromDictionaryIfKeyExist("TolCharacteristic4.UpperToleranceValue")
                    sLowerTolerance = Me.Get_ValueFromDictionaryIfKeyExist("TolCharacteristic4.LowerToleranceValue")
                Case Else
                    sUpperTolerance = Me.Get_ValueFromDictionaryIfKeyExist("TolAxisPosZ.UpperToleranceValue")
                    sLowerTolerance = Me.Get_ValueFromDictionaryIfKeyExist("TolAxisPosZ.LowerToleranceValue")
            End Select

            If String.IsNullOrEmpty(sUpperTolerance) AndAlso String.IsNullOrEmpty(sLowerTolerance) Then
                blnIsTolItem_3_Available = False
            End If

            If blnIsTolItem_3_Available Then

                OutputFlags.Is_TolItem_3_ERuleDimension = True

                Dim lo_TolItem_3 As New CSV_TOL

                With lo_TolItem_3
                    .Type = "12"
                    .Upper = Me.ConvertToFormattedString(sUpperTolerance, 6)
                    .Lower = Me.ConvertToFormattedString(sLowerTolerance, 6)
                    .AxisLetter = "Z"
                    .Nominal = Me.Z
                End With

                'set up TG and initiate it with default
                If TG Is Nothing Then TG = New CSV_TG

                TG.TolItems.Add(lo_TolItem_3)

            End If

            ' The RT item always reads TolCharacteristic1, whatever the feature type, and takes a
            ' fixed nominal of 0 instead of a coordinate.
            sUpperTolerance = Me.Get_ValueFromDictionaryIfKeyExist("TolCharacteristic1.UpperToleranceValue")
            sLowerTolerance = Me.Get_ValueFromDictionaryIfKeyExist("TolCharacteristic1.LowerToleranceValue")

            If String.IsNullOrEmpty(sUpperTolerance) AndAlso String.IsNullOrEmpty(sLowerTolerance) Then
                blnIsTolItem_4_Available = False
            End If

            If blnIsTolItem_4_Available Then

                OutputFlags.Is_TolItem_4_ERuleDimension = True

                Dim lo_TolItem_4 As New CSV_TOL

                With lo_TolItem_4
                    .Type = "3"
                    .Upper = Me.ConvertToFormattedString(sUpperTolerance, 6)
                    .Lower = Me.ConvertToFormattedString(sLowerTolerance, 6)
                    .AxisLetter = "RT"
                    .Nominal = 0
                End With

                'set up TG and initiate it with default
                If TG Is Nothing Then TG = New CSV_TG

                TG.TolItems.Add(lo_TolItem_4)

            End If

            ' Both branches read TolCharacteristic1, so this item takes the same tolerance values
            ' as the RT item above. Only its type "4", its nominal from Var1 and its axis letter
            ' differ.
            Select Case PCDFeatureFeatureType
                Case CType(1106, PCDLRN.OBTYPE)
                    sUpperTolerance = Me.Get_ValueFromDictionaryIfKeyExist("TolCharacteristic1.UpperToleranceValue")
                    sLowerTolerance = Me.Get_ValueFromDictionaryIfKeyExist("TolCharacteristic1.LowerToleranceValue")
                Case Else
                    sUpperTolerance = Me.Get_ValueFromDictionaryIfKeyExist("TolCharacteristic1.UpperToleranceValue")
                    sLowerTolerance = Me.Get_ValueFromDictionaryIfKeyExist("TolCharacteristic1.LowerToleranceValue")
            End Select

            If String.IsNullOrEmpty(sUpperTolerance) AndAlso String.IsNullOrEmpty(sLowerTolerance) Then
                blnIsTolItem_4a_Available = False
            End If

            ' This item shares the Is_TolItem_4 output flag with the RT item and the point-label D
            ' item.
            If blnIsTolItem_4a_Available Then

                OutputFlags.Is_TolItem_4_ERuleDimension = True

                Dim lo_TolItem_4a As New CSV_TOL

                With lo_TolItem_4a
                    .Type = "4"
                    .Upper = Me.ConvertToFormattedString(sUpperTolerance, 6)
                    .Lower = Me.ConvertToFormattedString(sLowerTolerance, 6)
                    ' The 1106 type labels this item "3D", and every other type that reaches here
                    ' labels it "D".
                    If PCDFeatureFeatureType = CType(1106, PCDLRN.OBTYPE) Then
                        .AxisLetter = "3D"
                    Else
                        .AxisLetter = "D"
                    End If
                    .Nominal = Me.Var1
                End With

                'set up TG and initiate it with default
                If TG Is Nothing Then TG = New CSV_TG

                TG.TolItems.Add(lo_TolItem_4a)

            End If

            ' The point-label D item takes type "3", the same code as RT. A later FindByType("3")
            ' in Process_AxisLanromex therefore matches it, and no separate RT item is created for
            ' 618 or 619 features.
            sUpperTolerance = Me.Get_ValueFromDictionaryIfKeyExist("TolCharacteristic1.UpperToleranceValue")
            sLowerTolerance = Me.Get_ValueFromDictionaryIfKeyExist("TolCharacteristic1.LowerToleranceValue")

            If String.IsNullOrEmpty(sUpperTolerance) AndAlso String.IsNullOrEmpty(sLowerTolerance) Then
                bIsTolItem_4b_NewRuleForPointLabel_Available = False
            End If

            ' Only the 618 and 619 types enable this block and the L block below, and both take
            ' their nominals from Var1 and Var2.
            If bIsTolItem_4b_NewRuleForPointLabel_Available Then

                OutputFlags.Is_TolItem_4_ERuleDimension = True

                Dim oTolItem_4b As New CSV_TOL

                With oTolItem_4b
                    .Upper = Me.ConvertToFormattedString(sUpperTolerance, 6)
                    .Lower = Me.ConvertToFormattedString(sLowerTolerance, 6)
                    .Type = "3"
                    .AxisLetter = "D"
                    .Nominal = Me.Var1

                End With

                'set up TG and initiate it with default
                If TG Is Nothing Then TG = New CSV_TG

                TG.TolItems.Add(oTolItem_4b)

            End If

            ' The L item reads TolCharacteristic2 even though it is the third point-label rule. It
            ' sets the Is_TolItem_5 flag, which the dA item also sets.
            sUpperTolerance = Me.Get_ValueFromDictionaryIfKeyExist("TolCharacteristic2.UpperToleranceValue")
            sLowerTolerance = Me.Get_ValueFromDictionaryIfKeyExist("TolCharacteristic2.LowerToleranceValue")

            If String.IsNullOrEmpty(sUpperTolerance) AndAlso String.IsNullOrEmpty(sLowerTolerance) Then
                bIsTolItem_4c_NewRuleForPointLabel_Available = False
            End If

            If bIsTolItem_4c_NewRuleForPointLabel_Available Then

                OutputFlags.Is_TolItem_5_ERuleDimension = True

                Dim oTolItem_4c As New CSV_TOL

                With oTolItem_4c
                    .Type = "13"
                    .Upper = Me.ConvertToFormattedString(sUpperTolerance, 6)
                    .Lower = Me.ConvertToFormattedString(sLowerTolerance, 6)
                    .AxisLetter = "L"
                    .Nominal = Me.Var2
                End With

                'set up TG and initiate it with default
                If TG Is Nothing Then TG = New CSV_TG

                TG.TolItems.Add(oTolItem_4c)

            End If

            ' The dA and dB items are enabled only for the 612 and 1106 types. They get an empty
            ' nominal, so they carry tolerance limits without a reference value.
            sUpperTolerance = Me.Get_ValueFromDictionaryIfKeyExist("TolCharacteristic5.UpperToleranceValue")
            sLowerTolerance = Me.Get_ValueFromDictionaryIfKeyExist("TolCharacteristic5.LowerToleranceValue")

            If String.IsNullOrEmpty(sUpperTolerance) AndAlso String.IsNullOrEmpty(sLowerTolerance) Then
                blnIsTolItem_5_Available = False
            End If

            If blnIsTolItem_5_Available Then

                OutputFlags.Is_TolItem_5_ERuleDimension = True

                Dim lo_TolItem_5 As New CSV_TOL

                With lo_TolItem_5
                    .Type = "dA"
                    .Upper = Me.ConvertToFormattedString(sUpperTolerance, 6)
                    .Lower = Me.ConvertToFormattedString(sLowerTolerance, 6)
                    .AxisLetter = "DA"
                    .Nominal = String.Empty
                End With

                'set up TG and initiate it with default
                If TG Is Nothing Then TG = New CSV_TG

                TG.TolItems.Add(lo_TolItem_5)

            End If

            ' The dB item is last in the list, so when it is present it always ends up after every
            ' other item that this method adds.
            sUpperTolerance = Me.Get_ValueFromDictionaryIfKeyExist("TolCharacteristic6.UpperToleranceValue")
            sLowerTolerance = Me.Get_ValueFromDictionaryIfKeyExist("TolCharacteristic6.LowerToleranceValue")

            If String.IsNullOrEmpty(sUpperTolerance) AndAlso String.IsNullOrEmpty(sLowerTolerance) Then
                blnIsTolItem_6_Available = False
            End If

            If blnIsTolItem_6_Available Then

                OutputFlags.Is_TolItem_6_ERuleDimension = True

                Dim lo_TolItem_6 As New CSV_TOL

                With lo_TolItem_6
                    .Type = "dB"
                    .Upper = Me.ConvertToFormattedString(sUpperTolerance, 6)
                    .Lower = Me.ConvertToFormattedString(sLowerTolerance, 6)
                    .AxisLetter = "DB"
                    .Nominal = String.Empty
                End With

                'set up TG and initiate it with default
                If TG Is Nothing Then TG = New CSV_TG

                TG.TolItems.Add(lo_TolItem_6)

            End If

            ' Success means the method completed, not that any item was added; a run that leaves
            ' TG as Nothing also returns True.
            Return True

        Catch ex As Exception
            ' The feature name goes into the message box title so that a failure can be traced to
            ' its feature; the function then returns False.
            MessageBox.Show(ex.Message, "ClsCSVFeature - ProcessTOLItemIXVIVAN() - " & Me.CSVFeatureName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

    End Function

    ''' <summary>
    ''' Returns the stored string for sKey, or Nothing when the dictionary itself is Nothing or
    ''' lacks the key. Callers therefore test results with String.IsNullOrEmpty and never have to
    ''' handle a missing-key exception.
    ''' </summary>
    Public Function Get_ValueFromDictionaryIfKeyExist(sKey As String) As String
        Get_ValueFromDictionaryIfKeyExist = Nothing
        Try
            ' ContainsKey is checked before Item is read, so a key that is absent gives Nothing
            ' instead of raising an exception.
            If Me.ImportDictionary IsNot Nothing AndAlso Me.ImportDictionary.ContainsKey(sKey) Then
                Get_ValueFromDictionaryIfKeyExist = Me.ImportDictionary.Item(sKey)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ClsCSVFeature - Get_ValueFromDictionaryIfKeyExist()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the element count of sArr does not fit DirectionOfCheck. For example,
    ''' {"a","b"} with DirectionOfCheck "X" gives True, because two elements accept only P, F or S.
    ''' </summary>
    Public Function Find_MismatchWithAxisNumber(ByVal sArr() As String) As Boolean
        Find_MismatchWithAxisNumber = Nothing
        Dim blnReturn As Boolean = False
        Try
            ' Length 3 accepts only "A", length 2 accepts P, F or S, and length 1 accepts the
            ' single-axis letters listed below. In each case Exit Select leaves blnReturn False.
            Select Case sArr.Length
                Case 3
                    If Not Me.DirectionOfCheck = "A" Then
                        blnReturn = True

                    End If
                Case 2
                    Select Case Me.DirectionOfCheck
                        Case "P", "F", "S"
                            Exit Select
                        Case Else
                            blnReturn = True

                    End Select

                Case 1
                    Select Case Me.DirectionOfCheck
                        Case "X", "Y", "Z", "V", "D", "W", "L", "N"
                            Exit Select
                        Case Else
                            blnReturn = True

                    End Select

                ' An empty array never counts as a mismatch, whatever DirectionOfCheck holds.
                Case 0
                    Exit Select

                ' Four or more elements always count as a mismatch.
                Case Else
                    blnReturn = True
            End Select

            Return blnReturn

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ClsCSVFeature - Find_MismatchWithAxisNumber()", MessageBoxButton.OK, MessageBoxImage.Warning)
            ' Returning Nothing from a Boolean function gives False, so a failure here is reported
            ' as "no mismatch". A Nothing array lands here because reading Length throws.
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Returns True when an existing tolerance item was reused and False when one had to be created
    ''' or TG is Nothing. indexAxisKFeld and indexAxisLevel are advanced in place, so repeated calls
    ''' for the same feature take successive K field and axis level entries in order.
    ''' </summary>
    Private Function Process_AxisLanromex(ByVal sType As String, ByVal sAxisLetter As String, ByRef indexAxisKFeld As Integer, ByRef indexAxisLevel As Integer) As Boolean

        Process_AxisLanromex = False
        Try
            ' for Lanromex K Fields totally from ID Attributes
            If Not TG Is Nothing Then

                Dim oTolItem As CSV_TOL = Nothing

                ' With the point-label RT rule active, an X, Y or Z call reuses whatever item sits
                ' at index 0, whatever its type. TG.TolItems must then hold at least one item; on
                ' an empty list the exception is caught and shown.
                Select Case sAxisLetter
                    Case "X", "Y", "Z"
                        ' new RT rule for point labels for X, Y and Z
                        If Me.IsNewRTRuleForPointLabelActive Then
                            oTolItem = TG.TolItems.Item(0)
                        End If

                End Select

                ' Lookup is by type code. A request for type "1" falls back to an RT item of type
                ' "3", so that item is reused instead of a duplicate being created.
                If oTolItem Is Nothing Then
                    oTolItem = TG.TolItems.FindByType(sType)
                    Select Case sType
                        Case "1"
                            If oTolItem Is Nothing Then
                                oTolItem = TG.TolItems.FindByType("3")
                            End If

                    End Select


                End If

                ' When no item matches, a new one gets symmetric default limits from
                ' CSVSettings.DimensionTolerance. For example, 0.5 gives "0.500" and "-0.500". The
                ' two IsFromDefaultTolerance flags mark the limits as defaults rather than
                ' imported values.
                If oTolItem Is Nothing Then
                    oTolItem = New CSV_TOL

                    oTolItem.Type = sType

                    With oTolItem
                        .Upper = Me.CSVSettings.DimensionTolerance.ToString("F3")
                        .Lower = (-Me.CSVSettings.DimensionTolerance).ToString("F3")

                        .IsUpperFromDefaultTolerance = True
                        .IsLowerFromDefaultTolerance = True

                    End With

                    ' On a non-empty list, X, Y and Z go to indexes 0, 1 and 2 when the list is
                    ' long enough, and are appended otherwise. For example, Y with only one
                    ' existing item appends at index 1, while Y with three items inserts at 1.
                    ' Every other axis letter is appended.
                    If TG.TolItems.Count = 0 Then

                        TG.TolItems.Add(oTolItem)

                    Else

                        Select Case sAxisLetter
                            Case "X"
                                If Not TG.TolItems.Count > 0 Then
                                    TG.TolItems.Add(oTolItem)

                                Else
                                    TG.TolItems.Insert(0, oTolItem)

                                End If

                            Case "Y"
                                If Not TG.TolItems.Count > 1 Then
                                    TG.TolItems.Add(oTolItem)

                                Else
                                    TG.TolItems.Insert(1, oTolItem)

                                End If

                            Case "Z"
                                If Not TG.TolItems.Count > 2 Then
                                    TG.TolItems.Add(oTolItem)

                                Else
                                    TG.TolItems.Insert(2, oTolItem)

                                End If

                            Case Else
                                TG.TolItems.Add(oTolItem)

                        End Select

                    End If

                    ' False here tells the caller the item was created with default tolerances;
                    ' True below means an existing item was found.
                    Process_AxisLanromex = False

                Else
                    Process_AxisLanromex = True

                End If

                ' Only X, Y, Z and RT get a nominal here. Items for other axis letters keep
                ' whatever nominal they already have, or none if newly created.
                Select Case sAxisLetter
                    Case "X"
                        oTolItem.Nominal = Me.X

                    Case "Y"
                        oTolItem.Nominal = Me.Y

                    Case "Z"
                        oTolItem.Nominal = Me.Z

                    Case "RT"
                        oTolItem.Nominal = 0

                    Case Else
                        Exit Select

                End Select

                ' PossibleAxisLetters is narrowed to the requested type alone, and AxisLetter and
                ' OutputFlag are overwritten even on a reused item.
                oTolItem.PossibleAxisLetters = {sType}
                oTolItem.AxisLetter = sAxisLetter
                oTolItem.OutputFlag = "1"

                ' check for K Field Attributes..
                Dim oLanromexKArrayIndex As ClsKFieldsPerAxis

                ' Without LanromexIDAttributes neither counter moves, so later calls still start
                ' from the same indexes.
                If Not Me.LanromexIDAttributes Is Nothing Then

                    ' check for availability of the K Field Atributes for each Axis
                    If Me.LanromexIDAttributes.KFieldsPerFeature.Count > indexAxisKFeld Then
                        ' now attach K Field Attributes and Axis Level to the TOL
                        oLanromexKArrayIndex = Me.LanromexIDAttributes.KFieldsPerFeature.Item(indexAxisKFeld)

                        ' The link is set in both directions: the tolerance holds its K field
                        ' entry, and that entry points back at the tolerance.
                        oTolItem.LanromexKFields = oLanromexKArrayIndex
                        oLanromexKArrayIndex.Tol = oTolItem

                        ' The K field counter advances only when an entry was actually attached,
                        ' so a shortage of entries leaves it unchanged for the next call.
                        indexAxisKFeld = indexAxisKFeld + 1

                    End If

                    ' check for availability of the axis level attributes
                    If Not Me.LanromexIDAttributes.AxisLevelAttributesPerFeature Is Nothing AndAlso
                        Me.LanromexIDAttributes.AxisLevelAttributesPerFeature.Length > indexAxisLevel Then
                        ' Axis level attributes are consumed independently of K fields, so the two
                        ' counters can diverge when one list is shorter than the other.
                        oTolItem.LanromexLevelAttribute = Me.LanromexIDAttributes.AxisLevelAttributesPerFeature(indexAxisLevel)

                        indexAxisLevel = indexAxisLevel + 1

                    End If

                End If

                Select Case sAxisLetter
                    Case "X", "Y", "Z"
                        ' new RT rule for point labels for X, Y and Z
                        If Me.IsNewRTRuleForPointLabelActive Then

                            ' RT rules
                            If TG.TolItems.FindByType("3") Is Nothing Then
                                ' When no type "3" item exists, the item just handled is cloned
                                ' into an RT item with nominal 0 and appended. The original is
                                ' then removed, which leaves the clone in its place at the end of
                                ' the list.
                                Dim oNewRTRule3 As CSV_TOL = oTolItem.Clone
                                oNewRTRule3.Type = "3"
                                oNewRTRule3.AxisLetter = "RT"
                                oNewRTRule3.PossibleAxisLetters = {"3"}
                                oNewRTRule3.Nominal = 0
                                TG.TolItems.Add(oNewRTRule3)
                                TG.TolItems.Remove(oTolItem)
                            End If

                            ' 1st X rule
                            If TG.TolItems.FindByType("10") Is Nothing Then
                                ' Any missing X, Y or Z item is added with default tolerances at
                                ' indexes 0, 1 and 2. For example, starting from [RT3], the list
                                ' becomes [10, RT3], then [10, 11, RT3], then [10, 11, 12, RT3].
                                oTolItem = New CSV_TOL
                                With oTolItem
                                    .Type = "10"
                                    .AxisLetter = "X"
                                    .PossibleAxisLetters = {"10"}
                                    .Nominal = Me.X
                                    .Upper = Me.CSVSettings.DimensionTolerance.ToString("F3")
                                    .Lower = (-Me.CSVSettings.DimensionTolerance).ToString("F3")
                                    .IsUpperFromDefaultTolerance = True
                                    .IsLowerFromDefaultTolerance = True
                                    .OutputFlag = "1"
                                End With
                                ' Inserting X at 0 first makes the later inserts at 1 and 2 land
                                ' right after it, so the three axis items end up in X, Y, Z order
                                ' ahead of everything else.
                                TG.TolItems.Insert(0, oTolItem)
                            End If

                            ' 2nd Y rule
                            If TG.TolItems.FindByType("11") Is Nothing Then
                                oTolItem = New CSV_TOL
                                With oTolItem
                                    .Type = "11"
                                    .AxisLetter = "Y"
                                    .PossibleAxisLetters = {"11"}
                                    .Nominal = Me.Y
                                    .Upper = Me.CSVSettings.DimensionTolerance.ToString("F3")
                                    .Lower = (-Me.CSVSettings.DimensionTolerance).ToString("F3")
                                    .IsUpperFromDefaultTolerance = True
                                    .IsLowerFromDefaultTolerance = True
                                    .OutputFlag = "1"
                                End With
                                ' When X already sits at index 0, Y goes directly after it. This
                                ' holds only if the list order before this call was kept.
                                TG.TolItems.Insert(1, oTolItem)
                            End If

                            ' 3rd Z rule
                            If TG.TolItems.FindByType("12") Is Nothing Then
                                oTolItem = New CSV_TOL
                                With oTolItem
                                    .Type = "12"
                                    .AxisLetter = "Z"
                                    .PossibleAxisLetters = {"12"}
                                    .Nominal = Me.Z
                                    .Upper = Me.CSVSettings.DimensionTolerance.ToString("F3")
                                    .Lower = (-Me.CSVSettings.DimensionTolerance).ToString("F3")
                                    .IsUpperFromDefaultTolerance = True
                                    .IsLowerFromDefaultTolerance = True
                                    .OutputFlag = "1"
                                End With
                                ' Z goes to index 2, after the X and Y items placed at 0 and 1
                                ' above.
                                TG.TolItems.Insert(2, oTolItem)
                            End If

                        End If
                End Select

            End If

        Catch ex As Exception
            ' After an exception the function returns whatever value it held at that point, and
            ' any index counters already advanced stay advanced.
            MessageBox.Show(ex.Message, "ClsCSVFeature - Process_AxisLanromex()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

    End Function

#End Region ' Process Tolerance Items

End Class

End Namespace
