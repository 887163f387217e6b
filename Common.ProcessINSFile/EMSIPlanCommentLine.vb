' Extends the plan, an observable collection of plan commands, with lookups by label, index or
' reference, a filter that gathers feature commands into a new plan, and writers that emit CSV
' records for comment text, distances and midpoints. The label lookups turn the ID into a regular
' expression and scan IPCommands in order, returning the first match of the wanted kind. The
' writers read X, Y and Z from referenced features by reflection, convert them to Double and tag
' their rows with the shared i_TGCount, so TG and TXT tags written together share one number.
' Every method catches its own exceptions, shows a message box and returns Nothing or False.
Option Strict Off
Option Explicit On
Imports Common.Math
Imports System.Collections.ObjectModel
Imports System.Windows

Imports System.Windows.Media.Color
Imports Common.Math.MathUtility

Imports System.Text.RegularExpressions

Partial Public Class EMSIPlan
    Inherits System.Collections.ObjectModel.ObservableCollection(Of IPlanCommand)
    Implements ICloneable


    ''' <summary>
    ''' Returns the first circle whose label contains the ID pattern exactly once, or Nothing. The
    ''' ID must have at least 11 characters, or Substring throws and the catch shows a message and
    ''' returns Nothing.
    ''' </summary>
    Public Function FindCircleByID(sID As String) As EMSIPlanFeatCIRCLE
        Dim ipcReturn As EMSIPlanFeatCIRCLE = Nothing

        Try
            ' The character at index 10 is swapped for the class [OUVHLR], so IDs differing only
            ' there match. For example, "ABCDEFGHIJXKL" becomes "ABCDEFGHIJ[OUVHLR]KL". The rest
            ' of the ID goes into the pattern unescaped, so regex metacharacters in it act as
            ' pattern syntax, and the pattern is unanchored.
            Dim str As String = sID.Substring(0, 10) & "[OUVHLR]" & sID.Substring(11, sID.Length - 11)

            Dim oRegex As New Regex(str)

            For Each ipc As IPlanCommand In IPCommands
                If ipc.ILabel IsNot Nothing AndAlso oRegex.Matches(ipc.ILabel).Count = 1 AndAlso ipc.IType = ENUM_TYPE.CIRCLE Then
                    ipcReturn = CType(ipc, EMSIPlanFeatCIRCLE)

                    Exit For
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "EMSIPlan - FindCircleByID()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return ipcReturn
    End Function

    ''' <summary>
    ''' Works like FindCircleByID but accepts only commands whose IType is SQSLOT.
    ''' </summary>
    Public Function FindSQSlotByID(sID As String) As EMSIPlanFeatSQSLOT
        Dim ipcReturn As EMSIPlanFeatSQSLOT = Nothing

        Try
            Dim str As String = sID.Substring(0, 10) & "[OUVHLR]" & sID.Substring(11, sID.Length - 11)

            Dim oRegex As New Regex(str)

            For Each ipc As IPlanCommand In IPCommands
                If ipc.ILabel IsNot Nothing AndAlso oRegex.Matches(ipc.ILabel).Count = 1 AndAlso ipc.IType = ENUM_TYPE.SQSLOT Then
                    ipcReturn = CType(ipc, EMSIPlanFeatSQSLOT)

                    Exit For
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "EMSIPlan - FindSQSlotByID()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return ipcReturn
    End Function

    ''' <summary>
    ''' Works like FindCircleByID but accepts only commands whose IType is RDSLOT.
    ''' </summary>
    Public Function FindRDSlotByID(sID As String) As EMSIPlanFeatRDSLOT
        Dim ipcReturn As EMSIPlanFeatRDSLOT = Nothing

        Try
            Dim str As String = sID.Substring(0, 10) & "[OUVHLR]" & sID.Substring(11, sID.Length - 11)

            Dim oRegex As New Regex(str)

            For Each ipc As IPlanCommand In IPCommands
                If ipc.ILabel IsNot Nothing AndAlso oRegex.Matches(ipc.ILabel).Count = 1 AndAlso ipc.IType = ENUM_TYPE.RDSLOT Then
                    ipcReturn = CType(ipc, EMSIPlanFeatRDSLOT)

                    Exit For
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "EMSIPlan - FindRDSlotByID()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return ipcReturn
    End Function

    ''' <summary>
    ''' Uses the same label pattern as FindCircleByID, but accepts any command that implements
    ''' IPlanFeature instead of checking one IType.
    ''' </summary>
    Public Function FindFeatureByID(sID As String) As IPlanFeature
        Dim ipfReturn As IPlanFeature = Nothing

        Try
            Dim str As String = sID.Substring(0, 10) & "[OUVHLR]" & sID.Substring(11, sID.Length - 11)

            Dim oRegex As New Regex(str)

            For Each ipc As IPlanCommand In IPCommands
                If ipc.ILabel IsNot Nothing AndAlso oRegex.Matches(ipc.ILabel).Count = 1 AndAlso TypeOf ipc Is IPlanFeature Then
                    ' Only a matching command that is an IPlanFeature is taken, and the first one
                    ' wins.
                    ipfReturn = CType(ipc, IPlanFeature)

                    Exit For
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "EMSIPlan - FindFeatureByID()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return ipfReturn
    End Function

    ''' <summary>
    ''' Unlike the other lookups, this one uses an exact, case-sensitive label comparison with no
    ''' pattern, scans the collection itself rather than IPCommands, and returns an untyped Object.
    ''' A Nothing ID matches the first command whose label is Nothing.
    ''' </summary>
    Public Function FindPlanCommandByID(sID As String)
        Dim ipcReturn As Object = Nothing

        Try
            For Each ipc In Me
                If String.Equals(ipc.ILabel, sID) Then
                    ipcReturn = ipc
                    Exit For
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "EMSIPlan - FindPlanCommandByID()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return ipcReturn
    End Function

    ''' <summary>
    ''' Works like FindCircleByID but accepts only commands whose IType is POINT.
    ''' </summary>
    Public Function FindPointByID(sID As String) As EMSIPlanFeatPOINT
        Dim pntReturn As EMSIPlanFeatPOINT = Nothing

        Try
            Dim str As String = sID.Substring(0, 10) & "[OUVHLR]" & sID.Substring(11, sID.Length - 11)
            Dim oRegex As New Regex(str)

            For Each ipc As IPlanCommand In IPCommands
                ' A command with no label is skipped.
                If ipc.ILabel IsNot Nothing AndAlso oRegex.Matches(ipc.ILabel).Count = 1 AndAlso ipc.IType = ENUM_TYPE.POINT Then
                    pntReturn = CType(ipc, EMSIPlanFeatPOINT)
                    Exit For
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "EMSIPlan - FindPointByID()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return pntReturn
    End Function

    ''' <summary>
    ''' Returns the command at that index if it is a point. A non-point gives Nothing silently,
    ''' while an index out of range throws, shows a message and also gives Nothing.
    ''' </summary>
    Public Function FindPointByIndex(iIndex As Integer) As EMSIPlanFeatPOINT
        Dim pntReturn As EMSIPlanFeatPOINT = Nothing

        Try
            Dim ipc As IPlanCommand = CType(IPCommands(iIndex), IPlanCommand)

            If ipc IsNot Nothing AndAlso ipc.IType = ENUM_TYPE.POINT Then
                pntReturn = CType(ipc, EMSIPlanFeatPOINT)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "EMSIPlan - FindPointByIndex()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return pntReturn
    End Function

    ''' <summary>
    ''' Returns the first location dimension whose ReferenceFeature equals the given ID under
    ''' Object.Equals, or Nothing if there is none.
    ''' </summary>
    Public Function FindLocationDimensionByReferenceID(sID As String) As EMSIPlanDimensionLOCATION
        Dim pdcReturn As EMSIPlanDimensionLOCATION = Nothing

        Try
            For Each ipc As IPlanCommand In IPCommands
                If ipc.IType = ENUM_TYPE.DIMENSION_LOCATION Then
                    Dim emsipl As EMSIPlanDimensionLOCATION = CType(ipc, EMSIPlanDimensionLOCATION)

                    ' Object.Equals defers to ReferenceFeature's own Equals, so the result depends
                    ' on how that object's type compares itself with a string.
                    If emsipl.ReferenceFeature IsNot Nothing AndAlso Object.Equals(emsipl.ReferenceFeature, sID) Then
                        pdcReturn = emsipl
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "EMSIPlan - FindLocationDimensionByReferenceID()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return pdcReturn
    End Function

    ''' <summary>
    ''' Builds a new plan holding those commands of this plan whose runtime type name is in the list
    ''' below, kept in their original order; this plan is left unchanged. The names in the list are
    ''' distinct, so each command is added at most once.
    ''' </summary>
    Public Function FilterForFeatures() As EMSIPlan
        Dim ecEMSIPlanFeatures As New EMSIPlan

        Try
            Dim arrFeatures As String() = New String() {"EMSIPlanFeatPOINT", "EMSIPlanFeatEDGEPOINT", "EMSIPlanFeatLINE", "EMSIPlanFeatCIRCLE", _
                                                        "EMSIPlanFeatCYLINDER", "EMSIPlanFeatSPHERE", "EMSIPlanFeatSQSLOT", "EMSIPlanFeatRDSLOT", _
                                                        "EMSIPlanFeatCONE", "EMSIPlanFeatELLIPSE", "EMSIPlanFeatCORNERPOINT", "EMSIPlanFeatANGLEPOINT", _
                                                        "EMSIPlanFeatNTSLOT", "EMSIPlanFeatPOLYGON", "EMSIPlanFeatFLUSHGAP", "EMSIPlanFeatCFEAT", _
                                                        "EMSIPlanCFEAT_MID", "EMSIPlanCFEAT"}

            For Each ipc In IPCommands
                ' Only the exact Type.Name is compared, so a subclass or a type with any other
                ' name is not included, even if it implements IPlanFeature.
                Dim t As Type = ipc.GetType

                For Each strFeature As String In arrFeatures
                    If t.Name = strFeature Then
                        ecEMSIPlanFeatures.IPCommands.Add(ipc)
                    End If
                Next
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "FilterForFeatures", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return ecEMSIPlanFeatures
    End Function

    ''' <summary>
    ''' Writes a TXT header row followed by the comment's non-blank lines in reverse order. Returns
    ''' False without writing when the comment is Nothing.
    ''' </summary>
    Private Shared Function WriteTXTLinesToCSVFile(ByRef SW As System.IO.StreamWriter, EMSIPlanComment As EMSIPlanComment, _
                                                   sReferenceFeature As String, HasCSVFileT1CommentLines As Boolean) As Boolean
        Dim bReturn As Boolean = False

        Try

            If Not EMSIPlanComment Is Nothing Then
                ' The braces are removed from the comment object's own Text, so the caller's
                ' comment keeps this change after the call.
                EMSIPlanComment.Text = EMSIPlanComment.Text.Replace("{", "")
                EMSIPlanComment.Text = EMSIPlanComment.Text.Replace("}", "")
                ' VB string literals have no escapes, so this splits on the two characters
                ' backslash and n, not on a line break. Empty pieces are discarded.
                Dim arrText() As String = EMSIPlanComment.Text.Split(New String() {"\n"}, StringSplitOptions.RemoveEmptyEntries)

                If Not arrText Is Nothing Then
                    Dim alTextLines As New List(Of String)

                    Dim i As Integer = 0
                    Do While (i <= arrText.Length - 1)

                        Dim str As String = arrText(i)
                        ' The first piece is dropped unless the file has T1 comment lines. For
                        ' example, "Title\nA\n \nB" with the flag False keeps "A" and "B".
                        If i = 0 AndAlso Not HasCSVFileT1CommentLines Then str = ""

                        If str IsNot String.Empty Then
                            ' Pieces made only of spaces are skipped, so the " " in that example
                            ' is dropped.
                            If Not str.Replace(" ", "").Length = 0 Then
                                alTextLines.Add(str)
                            End If
                        End If
                        i = i + 1
                    Loop

                    ' The header carries the TXT tag built from i_TGCount and the count of kept
                    ' lines, 2 in the example, after eight empty fields.
                    SW.WriteLine("TXT," & "TXT" & CStr(i_TGCount) & ",,,,,,,," & alTextLines.Count)
                    ' Lines are written from last to first, so the example writes "B" and then
                    ' "A".
                    For i = alTextLines.Count - 1 To 0 Step -1
                        SW.WriteLine(alTextLines(i))
                    Next
                    bReturn = True

                End If

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "WriteTXTLinesToCSVFile", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        ' This returns False unless the lines were written.
        Return bReturn
    End Function

    ''' <summary>
    ''' Writes an OPR DIST row and a DIST-C row holding both endpoints and their straight-line
    ''' distance. Returns True only if both rows were written.
    ''' </summary>
    Private Shared Function WriteDistanceToCSVFile(ByRef SW As System.IO.StreamWriter, EMSIPlanDistance As EMSIPlanDimensionDISTANCE) As Boolean
        Dim bReturn As Boolean = False

        Try
            Dim sX1 As String = String.Empty
            Dim sY1 As String = String.Empty
            Dim sZ1 As String = String.Empty

            ' The first point is read from ReferenceFeature1.Feature, and the second, below, from
            ' ReferenceFeature2 itself.
            Dim refFeat As Object = EMSIPlanDistance.ReferenceFeature1.Feature

            ' Any readable property named X, Y or Z is copied as a string. If one is missing, its
            ' string stays empty, CDbl then throws, and the method returns False after a message.
            For Each info As Reflection.PropertyInfo In refFeat.GetType.GetProperties
                If (Not info.CanRead) Then Continue For
                Select Case info.Name

                    Case "X"
                        sX1 = CStr(info.GetValue(refFeat, Nothing))

                    Case "Y"
                        sY1 = CStr(info.GetValue(refFeat, Nothing))

                    Case "Z"
                        sZ1 = CStr(info.GetValue(refFeat, Nothing))

                End Select
            Next

            Dim sX2 As String = String.Empty
            Dim sY2 As String = String.Empty
            Dim sZ2 As String = String.Empty

            refFeat = EMSIPlanDistance.ReferenceFeature2

            For Each info As Reflection.PropertyInfo In refFeat.GetType.GetProperties
                If (Not info.CanRead) Then Continue For
                Select Case info.Name

                    Case "X"
                        sX2 = CStr(info.GetValue(refFeat, Nothing))

                    Case "Y"
                        sY2 = CStr(info.GetValue(refFeat, Nothing))

                    Case "Z"
                        sZ2 = CStr(info.GetValue(refFeat, Nothing))

                End Select
            Next

            Dim dX1 As Double = CDbl(sX1)
            Dim dY1 As Double = CDbl(sY1)
            Dim dZ1 As Double = CDbl(sZ1)

            Dim dX2 As Double = CDbl(sX2)
            Dim dY2 As Double = CDbl(sY2)
            Dim dZ2 As Double = CDbl(sZ2)

            ' Euclidean distance; for example, (0,0,0) and (3,4,0) give 5.
            Dim dLength As Double = ((dX1 - dX2) ^ 2 + (dY1 - dY2) ^ 2 + (dZ1 - dZ2) ^ 2) ^ 0.5

            SW.WriteLine("OPR," & EMSIPlanDistance.Label & "," & "DIST" & "," & "2" & "," & EMSIPlanDistance.Feature1 & "," & EMSIPlanDistance.Feature2)

            ' N3 rounds to three decimals and may insert group separators; stripping commas turns
            ' "1,234.500" into "1234.500".
            Dim SLen As String = dLength.ToString("N3").Replace(",", "")

            ' The coordinates are written as the strings read from the features, not reformatted.
            ' The TG and TXT tags use the same i_TGCount value as the matching TXT header.
            SW.WriteLine("DIST-C," & _
                EMSIPlanDistance.Label & "," & _
                sX1 & "," & _
                sY1 & "," & _
                sZ1 & "," & _
                sX2 & "," & _
                sY2 & "," & _
                sZ2 & "," & _
                "," & _
                SLen & "," & _
                ",,,,," & _
                "TG" & CStr(i_TGCount) & "," & _
                "1" & "," & "0.000" & ",,,TXT" & CStr(i_TGCount) & ",,,,,,")

            bReturn = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "WriteDistanceToCSVFile", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return bReturn
    End Function

    ''' <summary>
    ''' Writes an OPR SYM row and a PT-C row for the midpoint of the two features that a midpoint
    ''' construction references. Returns False without writing when no midpoint is found.
    ''' </summary>
    Private Shared Function WriteMidpointToCSVFile(ByRef SW As System.IO.StreamWriter, _
                                                   EMSIPlanLocation As EMSIPlanDimensionLOCATION) As Boolean
        Dim bReturn As Boolean = False

        Try
            Dim refFeat As Object = EMSIPlanLocation.ReferenceFeature

            Dim Midpoint As EMSIPlanCFEAT_MID = Nothing

            ' The midpoint is taken from the readable property named Feature on the location's
            ' reference feature. A value of another type makes CType throw, which is caught and
            ' returns False.
            For Each info As Reflection.PropertyInfo In refFeat.GetType.GetProperties
                If (Not info.CanRead) Then Continue For
                Select Case info.Name

                    Case "Feature"
                        Midpoint = CType(info.GetValue(refFeat, Nothing), EMSIPlanCFEAT_MID)
                End Select
            Next

            If Midpoint Is Nothing Then
                Return False
            End If

            Dim sX1 As String = String.Empty
            Dim sY1 As String = String.Empty
            Dim sZ1 As String = String.Empty

            refFeat = Midpoint.RefFeat1.Feature

            For Each info As Reflection.PropertyInfo In refFeat.GetType.GetProperties
                If (Not info.CanRead) Then Continue For
                Select Case info.Name

                    Case "X"
                        sX1 = CStr(info.GetValue(refFeat, Nothing))

                    Case "Y"
                        sY1 = CStr(info.GetValue(refFeat, Nothing))

                    Case "Z"
                        sZ1 = CStr(info.GetValue(refFeat, Nothing))

                End Select
            Next

            Dim sX2 As String = String.Empty
            Dim sY2 As String = String.Empty
            Dim sZ2 As String = String.Empty

            refFeat = Midpoint.RefFeat2.Feature

            For Each info As Reflection.PropertyInfo In refFeat.GetType.GetProperties
                If (Not info.CanRead) Then Continue For
                Select Case info.Name

                    Case "X"
                        sX2 = CStr(info.GetValue(refFeat, Nothing))

                    Case "Y"
                        sY2 = CStr(info.GetValue(refFeat, Nothing))

                    Case "Z"
                        sZ2 = CStr(info.GetValue(refFeat, Nothing))

                End Select
            Next

            Dim dX1 As Double = CDbl(sX1)
            Dim dY1 As Double = CDbl(sY1)
            Dim dZ1 As Double = CDbl(sZ1)

            Dim dX2 As Double = CDbl(sX2)
            Dim dY2 As Double = CDbl(sY2)
            Dim dZ2 As Double = CDbl(sZ2)

            ' The midpoint is the average of the two points; for example, (2,0,0) and (0,0,0) give
            ' (1,0,0).
            Dim dMidX As Double = (dX1 + dX2) / 2
            Dim dMidY As Double = (dY1 + dY2) / 2
            Dim dMidZ As Double = (dZ1 + dZ2) / 2

            Dim dLen As Double = ((dX1 - dX2) ^ 2 + (dY1 - dY2) ^ 2 + (dZ1 - dZ2) ^ 2) ^ 0.5
            ' The direction is the unit vector pointing from the second point toward the first,
            ' (1,0,0) in that example.
            Dim dCx As Double = (dX1 - dX2) / dLen
            Dim dCy As Double = (dY1 - dY2) / dLen
            Dim dCz As Double = (dZ1 - dZ2) / dLen
            Dim dOUTLR As String = ""

            ' The layer field stays empty when the midpoint is not checked for the layer. When it
            ' is checked, the field is "1", or "0" if the midpoint's Y lies within 0.1 of zero;
            ' for example, Y = 0.05 gives "0".
            If Midpoint.IsCheckedForLayer Then
                dOUTLR = "1"
            End If

            If System.Math.Abs(dMidY) < 0.1 AndAlso Midpoint.IsCheckedForLayer Then
                dOUTLR = "0"
            End If

            ' The OPR row names both source features, and the PT-C row that follows carries the
            ' computed coordinates, written with CStr in the current culture.
            SW.WriteLine("OPR," & Midpoint.Label & "," & "SYM" & "," & "2" & "," & Midpoint.Feature1 & "," & Midpoint.Feature2)
            SW.WriteLine("PT-C," & Midpoint.Label & "," & _
                CStr(dMidX) & "," & CStr(dMidY) & "," & CStr(dMidZ) & "," & _
                CStr(dCx) & "," & CStr(dCy) & "," & CStr(dCz) & "," & _
                ",,,,,,," & "TG" & CStr(i_TGCount) & "," & dOUTLR & ",0.000" & ",,,TXT" & CStr(i_TGCount) & ",,,,,,")

            bReturn = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "WriteMidpointToCSVFile", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return bReturn
    End Function

End Class
