' Builds the tolerance group (TG) of a feature for three input variants by deciding which axis
' entries the feature needs and appending CSV_TOL items for them. The Lanromex path chooses axes
' from a direction-of-check letter, then the point-label and assembly rules, and hands each axis
' to Process_AxisLanromex. The Evlelix and GM paths choose axes from the numeric feature type and
' build items directly. Those items either copy the bounds of the feature's single TOL, come from
' import keys, or fall back to CSVSettings.DimensionTolerance written with three decimals. All
' three methods share TOL, TG and OutputFlags: TG is created on first need, and each added axis
' raises its Is_TolItem_n_ERuleDimension flag. Exceptions are shown in a message box and never
' rethrown, so the Boolean result is what callers get.
Imports System.ComponentModel
Imports System.Windows
Imports IppDMSServiceLibraryNS.IppDMSwh

Namespace ProcessINSFile

    Partial Public Class ClsCSVFeature
        Implements ICloneable
        Implements INotifyPropertyChanged
        Implements ICSVFeature

#Region "Fields"

#End Region ' Fields


#Region "Methods"


        ''' <summary>
        ''' Builds tolerance entries from the direction-of-check letter and the assembly and
        ''' point-label rules, handing each required axis to Process_AxisLanromex.
        ''' </summary>
        Private Function ProcessTOLItemLanromex() As Boolean

            ' The result starts False, and the only statement in this method that sets it True is
            ' the early exit for a feature already linked to an IppDmsFeature.
            ProcessTOLItemLanromex = False

            Try
                ' One local flag per axis letter collects which entries are required before any
                ' item is built. The build blocks below therefore always run in the fixed order X,
                ' Y, Z, RT, D, L, W, however the flags were set.
                Dim IsXAxisMandatory As Boolean = False
                Dim IsYAxisMandatory As Boolean = False
                Dim IsZAxisMandatory As Boolean = False
                Dim IsTAxisMandatory As Boolean = False
                Dim IsDAxisMandatory As Boolean = False
                Dim IsWAxisMandatory As Boolean = False
                Dim IsLAxisMandatory As Boolean = False
                Dim IsNAxisMandatory As Boolean = False
                ' A feature already linked to an IppDmsFeature needs no tolerance building. It
                ' returns True at once without touching TG or OutputFlags.
                If Not IppDmsFeature Is Nothing Then
                    ProcessTOLItemLanromex = True
                    Exit Function
                End If
                ' With the new point-label rule active, X, Y and Z are marked as added-mandatory
                ' on the output flags before the direction letter is read.
                If Me.IsNewRTRuleForPointLabelActive Then
                    OutputFlags.IsXAddedMandatory = True
                    OutputFlags.IsYAddedMandatory = True
                    OutputFlags.IsZAddedMandatory = True
                End If
                ' Maps the direction-of-check letter to axes. X, Y and Z each select one axis; P,
                ' F and S select the pairs XY, YZ and XZ; A selects all three; V, D, W, L and N
                ' each select one non-linear entry. For example, "F" sets Y and Z, so calls with
                ' types "11" and "12" follow.
                Select Case LanromexIDAttributes.DirectionOfCheck
                    Case "X"
                        IsXAxisMandatory = True
                    Case "Y"
                        IsYAxisMandatory = True
                    Case "Z"
                        IsZAxisMandatory = True
                    Case "P"
                        IsXAxisMandatory = True
                        IsYAxisMandatory = True
                    Case "F"
                        IsYAxisMandatory = True
                        IsZAxisMandatory = True
                    Case "S"
                        IsXAxisMandatory = True
                        IsZAxisMandatory = True
                    Case "A"
                        IsXAxisMandatory = True
                        IsYAxisMandatory = True
                        IsZAxisMandatory = True
                    Case "V"
                        IsTAxisMandatory = True
                    Case "D"
                        IsDAxisMandatory = True
                    Case "W"
                        IsWAxisMandatory = True
                    Case "L"
                        IsLAxisMandatory = True
                    Case "N"
                        IsNAxisMandatory = True
                    ' An unknown letter only raises a warning and processing goes on, so the
                    ' point-label and assembly rules below can still add axes.
                    Case Else
                        MessageBox.Show("Not yet supported: " & LanromexIDAttributes.DirectionOfCheck, "ClsCSVFeature - ProcessTOLItemLanromex()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                End Select
                ' The point-label rule adds a rotation entry on top of whatever the letter chose
                ' and pre-sets the first three E-rule flags. That is why the X, Y and Z blocks
                ' below skip those flags when the rule is active.
                If Me.IsNewRTRuleForPointLabelActive Then
                    IsTAxisMandatory = True
                    OutputFlags.Is_TolItem_1_ERuleDimension = True
                    OutputFlags.Is_TolItem_2_ERuleDimension = True
                    OutputFlags.Is_TolItem_3_ERuleDimension = True
                End If

                ' When the file header does not mark an old assembly, X, Y and Z are required
                ' whatever the direction letter says. For example, "V" then yields X, Y, Z and RT
                ' entries.
                If Not Parent.CSVFileHeader.LanromexIsOldAssembly Then
                    IsXAxisMandatory = True
                    IsYAxisMandatory = True
                    IsZAxisMandatory = True
                    OutputFlags.Is_TolItem_1_ERuleDimension = True
                    OutputFlags.Is_TolItem_2_ERuleDimension = True
                    OutputFlags.Is_TolItem_3_ERuleDimension = True
                End If


                ' Wraps a lone TOL into a new group as its first item before the axis calls run. A
                ' TG that already exists is left as it is, and TOL is not added to it.
                If Not TOL Is Nothing AndAlso TG Is Nothing Then
                    TG = New CSV_TG
                    TG.TolItems.Add(TOL)
                End If

                ' The same two counters are handed to every Process_AxisLanromex call below in
                ' turn.
                Dim NoOfMeas As Integer = 0
                Dim NoOfDig As Integer = 0

                If IsXAxisMandatory Then
                    If Not Me.IsNewRTRuleForPointLabelActive Then
                        OutputFlags.Is_TolItem_1_ERuleDimension = True
                    End If
                    ' Type codes "10", "11" and "12" pair with axis letters X, Y and Z; the other
                    ' two methods use the same pairing.
                    Process_AxisLanromex("10", "X", NoOfMeas, NoOfDig)
                End If

                If IsYAxisMandatory Then
                    If Not Me.IsNewRTRuleForPointLabelActive Then
                        OutputFlags.Is_TolItem_2_ERuleDimension = True
                    End If
                    Process_AxisLanromex("11", "Y", NoOfMeas, NoOfDig)
                End If

                If IsZAxisMandatory Then
                    If Not Me.IsNewRTRuleForPointLabelActive Then
                        OutputFlags.Is_TolItem_3_ERuleDimension = True
                    End If
                    Process_AxisLanromex("12", "Z", NoOfMeas, NoOfDig)
                End If

                ' Rotation is first tried with type "1"; type "3" is tried only when that call
                ' returns False.
                If IsTAxisMandatory Then
                    OutputFlags.Is_TolItem_4_ERuleDimension = True
                    If Not Process_AxisLanromex("1", "RT", NoOfMeas, NoOfDig) Then
                        Process_AxisLanromex("3", "RT", NoOfMeas, NoOfDig)
                    End If
                End If

                ' D, L and W all use type "4" and the fourth E-rule flag; they differ only in the
                ' axis letter passed along.
                If IsDAxisMandatory Then
                    OutputFlags.Is_TolItem_4_ERuleDimension = True
                    Process_AxisLanromex("4", "D", NoOfMeas, NoOfDig)
                End If

                If IsLAxisMandatory Then
                    OutputFlags.Is_TolItem_4_ERuleDimension = True
                    Process_AxisLanromex("4", "L", NoOfMeas, NoOfDig)
                End If

                If IsWAxisMandatory Then
                    OutputFlags.Is_TolItem_4_ERuleDimension = True
                    Process_AxisLanromex("4", "W", NoOfMeas, NoOfDig)
                End If

                ' N is accepted by the letter mapping but has no handler here, so it only produces
                ' a warning.
                If IsNAxisMandatory Then
                    MessageBox.Show("Not yet supported: IsNMandatory", "ClsCSVFeature - ProcessTOLItemLanromex()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                End If


            Catch ex As Exception
                ' The exception is shown rather than rethrown, and the result stays False.
                MessageBox.Show(ex.Message, "ClsCSVFeature - ProcessTOLItemLanromex()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Function


        ''' <summary>
        ''' Chooses axes from PCDFeatureFeatureType and acts on one of three TOL/TG states. A lone
        ''' TOL is expanded into per-axis items that all share its bounds. An existing group is
        ''' re-processed item by item. When there is neither, items are built with the default
        ''' tolerance.
        ''' </summary>
        Private Function ProcessTOLItemEvlelix() As Boolean

            ' The result becomes True only in the branch where neither TOL nor TG exists; the
            ' other two branches end with False.
            ProcessTOLItemEvlelix = False
            Dim CurrentClassName As String = String.Format("{0} - {1}", ConstClassName, "ProcessTOLItemEvlelix")
            Try
                ' This branch needs a TOL but no group yet; TOL supplies the bounds, but it is not
                ' itself placed in the group built here.
                If Not TOL Is Nothing AndAlso TG Is Nothing Then

                    Dim IsXAxisMandatory As Boolean = False
                    Dim IsYAxisMandatory As Boolean = False
                    Dim IsZAxisMandatory As Boolean = False
                    Dim IsTAxisMandatory As Boolean = False
                    Dim IsDAxisMandatory As Boolean = False
                    Dim IsBAxisMandatory As Boolean = False
                    Dim IsLAxisMandatory As Boolean = False
                    ' Feature type mapping: 602, 640 and 642 give XYZ plus rotation; 612 and 648
                    ' give XYZ plus D; 618, 619, 650 and 651 give XYZ plus B and L; 9235 gives XYZ
                    ' only for a "SYM" operation. For example, type 648 yields items of type 10,
                    ' 11, 12 and 4.
                    Select Case PCDFeatureFeatureType
                        Case 602, 640, 642
                            IsXAxisMandatory = True
                            IsYAxisMandatory = True
                            IsZAxisMandatory = True
                            IsTAxisMandatory = True
                        Case 612, 648
                            IsXAxisMandatory = True
                            IsYAxisMandatory = True
                            IsZAxisMandatory = True
                            IsDAxisMandatory = True
                        Case 618, 619, 650, 651
                            IsXAxisMandatory = True
                            IsYAxisMandatory = True
                            IsZAxisMandatory = True
                            IsBAxisMandatory = True
                            IsLAxisMandatory = True
                        ' A 9235 feature with no OPR, no operation type, or an operation type
                        ' other than "SYM" selects no axes and adds nothing, with no warning.
                        Case 9235
                            If Not OPR Is Nothing AndAlso Not OPR.OperationType Is Nothing Then
                                Select Case OPR.OperationType
                                    Case "SYM"
                                        IsXAxisMandatory = True
                                        IsYAxisMandatory = True
                                        IsZAxisMandatory = True
                                End Select
                            End If
                        ' Unsupported types are reported only in this branch; the
                        ' default-tolerance branch below has no Case Else and simply adds nothing
                        ' for them.
                        Case Else
                            MessageBox.Show($"This feature type is not yet supported - {PCDFeatureFeatureType}", CurrentClassName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    End Select
                    If IsXAxisMandatory Then
                        OutputFlags.Is_TolItem_1_ERuleDimension = True
                        ' Each axis item copies Upper and Lower from the single TOL, so every axis
                        ' shares one tolerance band; the nominal comes from the feature's X
                        ' coordinate.
                        Dim NewTolItem As New CSV_TOL With {.Type = "10", .Upper = TOL.Upper, .Lower = TOL.Lower, .AxisLetter = "X", .Nominal = Me.X}
                        ' TG is Nothing when this branch is entered, so the first added item
                        ' creates the group and the later axes reuse it.
                        If TG Is Nothing Then TG = New CSV_TG
                        TG.TolItems.Add(NewTolItem)
                    End If
                    If IsYAxisMandatory Then
                        OutputFlags.Is_TolItem_2_ERuleDimension = True
                        Dim NewTolItem As New CSV_TOL With {.Type = "11", .Upper = TOL.Upper, .Lower = TOL.Lower, .AxisLetter = "Y", .Nominal = Me.Y}
                        If TG Is Nothing Then TG = New CSV_TG
                        TG.TolItems.Add(NewTolItem)
                    End If
                    If IsZAxisMandatory Then
                        OutputFlags.Is_TolItem_3_ERuleDimension = True
                        Dim NewTolItem As New CSV_TOL With {.Type = "12", .Upper = TOL.Upper, .Lower = TOL.Lower, .AxisLetter = "Z", .Nominal = Me.Z}
                        If TG Is Nothing Then TG = New CSV_TG
                        TG.TolItems.Add(NewTolItem)
                    End If
                    If IsTAxisMandatory Then
                        OutputFlags.Is_TolItem_4_ERuleDimension = True
                        ' The rotation entry uses type "3" with a fixed nominal of 0, since the
                        ' feature holds no rotation nominal.
                        Dim NewTolItem As New CSV_TOL With {.Type = "3", .Upper = TOL.Upper, .Lower = TOL.Lower, .AxisLetter = "RT", .Nominal = 0} 'well I don`t know for which Tolerance values we need to take rotation tolerance, we don`t have an rotation tolerance value here. 
                        If TG Is Nothing Then TG = New CSV_TG
                        TG.TolItems.Add(NewTolItem)
                    End If
                    If IsDAxisMandatory Then
                        OutputFlags.Is_TolItem_4_ERuleDimension = True
                        ' D takes its nominal from Var1. B below also uses Var1, but with type
                        ' "3". L uses Var2, type "13" and the fifth E-rule flag.
                        Dim NewTolItem As New CSV_TOL With {.Type = "4", .Upper = TOL.Upper, .Lower = TOL.Lower, .AxisLetter = "D", .Nominal = Me.Var1}
                        If TG Is Nothing Then TG = New CSV_TG
                        TG.TolItems.Add(NewTolItem)
                    End If
                    If IsBAxisMandatory Then
                        OutputFlags.Is_TolItem_4_ERuleDimension = True
                        Dim NewTolItem As New CSV_TOL With {.Type = "3", .Upper = TOL.Upper, .Lower = TOL.Lower, .AxisLetter = "B", .Nominal = Me.Var1}
                        If TG Is Nothing Then TG = New CSV_TG
                        TG.TolItems.Add(NewTolItem)
                    End If
                    If IsLAxisMandatory Then
                        OutputFlags.Is_TolItem_5_ERuleDimension = True
                        Dim NewTolItem As New CSV_TOL With {.Type = "13", .Upper = TOL.Upper, .Lower = TOL.Lower, .AxisLetter = "L", .Nominal = Me.Var2}
                        If TG Is Nothing Then TG = New CSV_TG
                        TG.TolItems.Add(NewTolItem)
                    End If

                ElseIf Not TG Is Nothing Then
                    ' Existing group items are passed to ProcessTOLItem with an empty string and
                    ' their position. IndexOf returns the first equal item, so two equal entries
                    ' would receive the same index.
                    For Each TolItem As CSV_TOL In TG.TolItems
                        ProcessTOLItem(TolItem, "", TG.TolItems.IndexOf(TolItem))
                    Next

                ElseIf TOL Is Nothing AndAlso TG Is Nothing Then

                    ' The same feature-type mapping as above, but with no warning for unsupported
                    ' types.
                    Dim IsXAxisMandatory As Boolean = False
                    Dim IsYAxisMandatory As Boolean = False
                    Dim IsZAxisMandatory As Boolean = False
                    Dim IsTAxisMandatory As Boolean = False
                    Dim IsDAxisMandatory As Boolean = False
                    Dim IsBAxisMandatory As Boolean = False
                    Dim IsLAxisMandatory As Boolean = False
                    Select Case PCDFeatureFeatureType
                        Case 602, 640, 642
                            IsXAxisMandatory = True
                            IsYAxisMandatory = True
                            IsZAxisMandatory = True
                            IsTAxisMandatory = True
                        Case 612, 648
                            IsXAxisMandatory = True
                            IsYAxisMandatory = True
                            IsZAxisMandatory = True
                            IsDAxisMandatory = True
                        Case 618, 619, 650, 651
                            IsXAxisMandatory = True
                            IsYAxisMandatory = True
                            IsZAxisMandatory = True
                            IsBAxisMandatory = True
                            IsLAxisMandatory = True
                        Case 9235
                            If Not OPR Is Nothing AndAlso Not OPR.OperationType Is Nothing Then
                                Select Case OPR.OperationType
                                    Case "SYM"
                                        IsXAxisMandatory = True
                                        IsYAxisMandatory = True
                                        IsZAxisMandatory = True
                                End Select
                            End If
                    End Select
                    If IsXAxisMandatory Then
                        OutputFlags.Is_TolItem_1_ERuleDimension = True
                        ' Default bounds are plus and minus CSVSettings.DimensionTolerance,
                        ' formatted "F3" in the current culture, and both are flagged as coming
                        ' from the default. For example, 0.05 gives Upper "0.050" and Lower
                        ' "-0.050".
                        Dim NewTolItem As New CSV_TOL With {.Type = "10", .Upper = CSVSettings.DimensionTolerance.ToString("F3"), .Lower = (-CSVSettings.DimensionTolerance).ToString("F3"), .IsUpperFromDefaultTolerance = True, .IsLowerFromDefaultTolerance = True, .AxisLetter = "X", .Nominal = Me.X}
                        If TG Is Nothing Then TG = New CSV_TG
                        TG.TolItems.Add(NewTolItem)
                    End If
                    If IsYAxisMandatory Then
                        OutputFlags.Is_TolItem_2_ERuleDimension = True
                        Dim NewTolItem As New CSV_TOL With {.Type = "11", .Upper = CSVSettings.DimensionTolerance.ToString("F3"), .Lower = (-CSVSettings.DimensionTolerance).ToString("F3"), .IsUpperFromDefaultTolerance = True, .IsLowerFromDefaultTolerance = True, .AxisLetter = "Y", .Nominal = Me.Y}
                        If TG Is Nothing Then TG = New CSV_TG
                        TG.TolItems.Add(NewTolItem)
                    End If
                    If IsZAxisMandatory Then
                        OutputFlags.Is_TolItem_3_ERuleDimension = True
                        Dim NewTolItem As New CSV_TOL With {.Type = "12", .Upper = CSVSettings.DimensionTolerance.ToString("F3"), .Lower = (-CSVSettings.DimensionTolerance).ToString("F3"), .IsUpperFromDefaultTolerance = True, .IsLowerFromDefaultTolerance = True, .AxisLetter = "Z", .Nominal = Me.Z}
                        If TG Is Nothing Then TG = New CSV_TG
                        TG.TolItems.Add(NewTolItem)
                    End If
                    If IsTAxisMandatory Then
                        OutputFlags.Is_TolItem_4_ERuleDimension = True
                        ' The rotation entry also gets the linear default tolerance and a nominal
                        ' of 0.
                        Dim NewTolItem As New CSV_TOL With {.Type = "3", .Upper = CSVSettings.DimensionTolerance.ToString("F3"), .Lower = (-CSVSettings.DimensionTolerance).ToString("F3"), .IsUpperFromDefaultTolerance = True, .IsLowerFromDefaultTolerance = True, .AxisLetter = "RT", .Nominal = 0}
                        If TG Is Nothing Then TG = New CSV_TG
                        TG.TolItems.Add(NewTolItem)
                    End If
                    If IsDAxisMandatory Then
                        OutputFlags.Is_TolItem_4_ERuleDimension = True
                        ' The emptiness checks fill each bound from the default tolerance and mark
                        ' it as defaulted. A non-empty value the new item already holds is kept,
                        ' and its default flag is left unset.
                        Dim NewTolItem As New CSV_TOL With {.Type = "4"}
                        If String.IsNullOrEmpty(NewTolItem.Upper) Then
                            NewTolItem.Upper = CSVSettings.DimensionTolerance.ToString("F3")
                            NewTolItem.IsUpperFromDefaultTolerance = True
                        End If
                        If String.IsNullOrEmpty(NewTolItem.Lower) Then
                            NewTolItem.Lower = (-CSVSettings.DimensionTolerance).ToString("F3")
                            NewTolItem.IsLowerFromDefaultTolerance = True
                        End If
                        NewTolItem.AxisLetter = "D"
                        NewTolItem.Nominal = Me.Var1
                        If TG Is Nothing Then TG = New CSV_TG
                        TG.TolItems.Add(NewTolItem)
                    End If
                    If IsBAxisMandatory Then
                        OutputFlags.Is_TolItem_4_ERuleDimension = True
                        ' B uses type "3", like rotation, and the same fallback pattern as D.
                        Dim NewTolItem As New CSV_TOL With {.Type = "3"}
                        If String.IsNullOrEmpty(NewTolItem.Upper) Then
                            NewTolItem.Upper = CSVSettings.DimensionTolerance.ToString("F3")
                            NewTolItem.IsUpperFromDefaultTolerance = True
                        End If
                        If String.IsNullOrEmpty(NewTolItem.Lower) Then
                            NewTolItem.Lower = (-CSVSettings.DimensionTolerance).ToString("F3")
                            NewTolItem.IsLowerFromDefaultTolerance = True
                        End If
                        NewTolItem.AxisLetter = "B"
                        NewTolItem.Nominal = Me.Var1
                        If TG Is Nothing Then TG = New CSV_TG
                        TG.TolItems.Add(NewTolItem)
                    End If
                    If IsLAxisMandatory Then
                        OutputFlags.Is_TolItem_5_ERuleDimension = True
                        ' L uses type "13" and the fifth E-rule flag, with Var2 as its nominal.
                        Dim NewTolItem As New CSV_TOL With {.Type = "13"}
                        If String.IsNullOrEmpty(NewTolItem.Upper) Then
                            NewTolItem.Upper = CSVSettings.DimensionTolerance.ToString("F3")
                            NewTolItem.IsUpperFromDefaultTolerance = True
                        End If
                        If String.IsNullOrEmpty(NewTolItem.Lower) Then
                            NewTolItem.Lower = (-CSVSettings.DimensionTolerance).ToString("F3")
                            NewTolItem.IsLowerFromDefaultTolerance = True
                        End If
                        NewTolItem.AxisLetter = "L"
                        NewTolItem.Nominal = Me.Var2
                        If TG Is Nothing Then TG = New CSV_TG
                        TG.TolItems.Add(NewTolItem)
                    End If

                    ' Reached only after the default-tolerance items are built, including when the
                    ' feature type selected no axes.
                    ProcessTOLItemEvlelix = True
                End If
            Catch ex As Exception
                ' The caption names the class and this method; the result stays False.
                MessageBox.Show(ex.Message, CurrentClassName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Function


        ''' <summary>
        ''' Chooses axes from PCDFeatureFeatureType. X, Y, Z and rotation always get the default
        ''' tolerance. D, B and L first read bounds from ImportDictionary and fall back per bound.
        ''' It returns True once all blocks finish without an exception.
        ''' </summary>
        Private Function ProcessTOLItemGM() As Boolean
            ProcessTOLItemGM = False

            Try
                Dim IsXAxisMandatory As Boolean = False
                Dim IsYAxisMandatory As Boolean = False
                Dim IsZAxisMandatory As Boolean = False
                Dim IsTAxisMandatory As Boolean = False
                Dim isDAxisMandatory As Boolean = False
                Dim isWAxisMandatory As Boolean = False
                Dim isLAxisMandatory As Boolean = False
                ' Type mapping: 602 and 604 give XYZ plus rotation; 612 gives XYZ plus D; 618 and
                ' 619 give XYZ plus W and L. Any other type adds nothing, without a warning, and
                ' still returns True.
                Select Case PCDFeatureFeatureType
                    Case 602, 604
                        IsXAxisMandatory = True
                        IsYAxisMandatory = True
                        IsZAxisMandatory = True
                        IsTAxisMandatory = True
                    Case 612
                        IsXAxisMandatory = True
                        IsYAxisMandatory = True
                        IsZAxisMandatory = True
                        isDAxisMandatory = True
                    Case 618, 619
                        IsXAxisMandatory = True
                        IsYAxisMandatory = True
                        IsZAxisMandatory = True
                        isWAxisMandatory = True
                        isLAxisMandatory = True
                End Select
                ' Unlike the Evlelix path, there is no check on TOL or an existing TG. Items are
                ' appended to whatever group exists, and each call adds a new set without removing
                ' earlier entries.
                If IsXAxisMandatory Then
                    OutputFlags.Is_TolItem_1_ERuleDimension = True
                    Dim NewTolItem As New CSV_TOL With {.Type = "10", .Upper = CSVSettings.DimensionTolerance.ToString("F3"), .Lower = (-CSVSettings.DimensionTolerance).ToString("F3"), .IsUpperFromDefaultTolerance = True, .IsLowerFromDefaultTolerance = True, .AxisLetter = "X", .Nominal = Me.X}
                    If TG Is Nothing Then TG = New CSV_TG
                    TG.TolItems.Add(NewTolItem)
                End If
                If IsYAxisMandatory Then
                    OutputFlags.Is_TolItem_2_ERuleDimension = True
                    Dim NewTolItem As New CSV_TOL With {.Type = "11", .Upper = CSVSettings.DimensionTolerance.ToString("F3"), .Lower = (-CSVSettings.DimensionTolerance).ToString("F3"), .IsUpperFromDefaultTolerance = True, .IsLowerFromDefaultTolerance = True, .AxisLetter = "Y", .Nominal = Me.Y}
                    If TG Is Nothing Then TG = New CSV_TG
                    TG.TolItems.Add(NewTolItem)
                End If
                If IsZAxisMandatory Then
                    OutputFlags.Is_TolItem_3_ERuleDimension = True
                    ' Default bounds and flags follow the same "F3" pattern as X and Y; the
                    ' nominal is the feature's Z coordinate.
                    Dim NewTolItem As New CSV_TOL With {.Type = "12", .Upper = CSVSettings.DimensionTolerance.ToString("F3"), .Lower = (-CSVSettings.DimensionTolerance).ToString("F3"), .IsUpperFromDefaultTolerance = True, .IsLowerFromDefaultTolerance = True, .AxisLetter = "Z", .Nominal = Me.Z}
                    If TG Is Nothing Then TG = New CSV_TG
                    TG.TolItems.Add(NewTolItem)
                End If
                If IsTAxisMandatory Then
                    OutputFlags.Is_TolItem_4_ERuleDimension = True
                    ' Rotation gets the default tolerance with a nominal of 0 and type "3".
                    Dim NewTolItem As New CSV_TOL With {.Type = "3", .Upper = CSVSettings.DimensionTolerance.ToString("F3"), .Lower = (-CSVSettings.DimensionTolerance).ToString("F3"), .IsUpperFromDefaultTolerance = True, .IsLowerFromDefaultTolerance = True, .AxisLetter = "RT", .Nominal = 0}  'well I don`t know for which Tolerance values we need to take rotation tolerance, we don`t have an rotation tolerance value here. 
                    If TG Is Nothing Then TG = New CSV_TG
                    TG.TolItems.Add(NewTolItem)
                End If
                If isDAxisMandatory Then
                    OutputFlags.Is_TolItem_4_ERuleDimension = True
                    Dim NewTolItem As New CSV_TOL With {.Type = "4"}
                    ' Only type 612 sets the D flag, so the hole-size keys are always read here.
                    ' ConvertToFormattedString formats them to three decimals.
                    Select Case PCDFeatureFeatureType
                        Case 612
                            NewTolItem.Upper = ConvertToFormattedString(ImportDictionary("MP_HOLE_SIZE_TOL_UPR"), 3)
                            NewTolItem.Lower = ConvertToFormattedString(ImportDictionary("MP_HOLE_SIZE_TOL_LWR"), 3)
                    End Select
                    ' An imported bound that comes back empty falls back to the default and is
                    ' flagged. A bound taken from import keeps its default flag unset.
                    If String.IsNullOrEmpty(NewTolItem.Upper) Then
                        NewTolItem.Upper = CSVSettings.DimensionTolerance.ToString("F3")
                        NewTolItem.IsUpperFromDefaultTolerance = True
                    End If
                    If String.IsNullOrEmpty(NewTolItem.Lower) Then
                        NewTolItem.Lower = (-CSVSettings.DimensionTolerance).ToString("F3")
                        NewTolItem.IsLowerFromDefaultTolerance = True
                    End If
                    NewTolItem.AxisLetter = "D"
                    NewTolItem.Nominal = Me.Var1
                    If TG Is Nothing Then TG = New CSV_TG
                    TG.TolItems.Add(NewTolItem)
                End If
                ' The W flag produces an item lettered "B" with type "3", whose bounds come from
                ' the slot minimum-diameter keys.
                If isWAxisMandatory Then
                    OutputFlags.Is_TolItem_4_ERuleDimension = True
                    Dim NewTolItem As New CSV_TOL With {.Type = "3"}
                    Select Case PCDFeatureFeatureType
                        Case 618, 619
                            NewTolItem.Upper = ConvertToFormattedString(ImportDictionary("MP_SLOT_MIN_DIA_TOL_UPR"), 3)
                            NewTolItem.Lower = ConvertToFormattedString(ImportDictionary("MP_SLOT_MIN_DIA_TOL_LWR"), 3)
                    End Select
                    If String.IsNullOrEmpty(NewTolItem.Upper) Then
                        NewTolItem.Upper = CSVSettings.DimensionTolerance.ToString("F3")
                        NewTolItem.IsUpperFromDefaultTolerance = True
                    End If
                    If String.IsNullOrEmpty(NewTolItem.Lower) Then
                        NewTolItem.Lower = (-CSVSettings.DimensionTolerance).ToString("F3")
                        NewTolItem.IsLowerFromDefaultTolerance = True
                    End If
                    NewTolItem.AxisLetter = "B"
                    NewTolItem.Nominal = Me.Var1
                    If TG Is Nothing Then TG = New CSV_TG
                    TG.TolItems.Add(NewTolItem)
                End If
                ' L reads the slot major-diameter keys, uses type "13" and the fifth E-rule flag,
                ' and takes its nominal from Var2.
                If isLAxisMandatory Then
                    OutputFlags.Is_TolItem_5_ERuleDimension = True
                    Dim NewTolItem As New CSV_TOL With {.Type = "13"}
                    Select Case PCDFeatureFeatureType
                        Case 618, 619
                            NewTolItem.Upper = ConvertToFormattedString(ImportDictionary("MP_SLOT_MAJOR_DIA_TOL_UPR"), 3)
                            NewTolItem.Lower = ConvertToFormattedString(ImportDictionary("MP_SLOT_MAJOR_DIA_TOL_LWR"), 3)
                    End Select
                    If String.IsNullOrEmpty(NewTolItem.Upper) Then
                        NewTolItem.Upper = CSVSettings.DimensionTolerance.ToString("F3")
                        NewTolItem.IsUpperFromDefaultTolerance = True
                    End If
                    If String.IsNullOrEmpty(NewTolItem.Lower) Then
                        NewTolItem.Lower = (-CSVSettings.DimensionTolerance).ToString("F3")
                        NewTolItem.IsLowerFromDefaultTolerance = True
                    End If
                    NewTolItem.AxisLetter = "L"
                    NewTolItem.Nominal = Me.Var2
                    If TG Is Nothing Then TG = New CSV_TG
                    TG.TolItems.Add(NewTolItem)
                End If

                ' Set only after every selected axis has been appended to TG.
                ProcessTOLItemGM = True
            Catch ex As Exception
                ' The caption includes CSVFeatureName so the failing feature can be identified;
                ' the result stays False.
                MessageBox.Show(ex.Message, "ClsCSVFeature - ProcessTOLItemGM() - " & CSVFeatureName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Function

#End Region ' Methods




    End Class
End Namespace
