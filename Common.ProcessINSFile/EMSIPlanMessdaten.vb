' Turns comma-separated plan command strings into plan objects: measured features, constructed
' features, tolerance lines and comments. Each parser splits the command, copies tokens into a new
' object by position and registers it in the shared i_Features list, except that comments go to
' i_DimensionComments. Reference lookups by label or ID see only what i_Features already holds, so
' a referenced feature must be parsed before the command that uses it. The shared tolerance state
' is i_TGCount and the per-axis default tolerance fields. Every parser catches its own exceptions,
' shows them in a message box and returns Nothing instead of throwing.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports Common.BasisKlassen.Messdaten
Imports Common.CommonEnumerations
Imports Common.Math.Ebenen
Imports Common.Math.Geraden
Imports Common.Math.Naeherungsverfahren
Imports Common.PCDWrapper
Imports Common.ProcessIPDFile
Imports Common.ProcessThePPCommands
Imports Interop.PCDLRN
Imports IppDMSServiceLibrary

Partial Public Class EMSIPlan
    Inherits ObservableCollection(Of IPlanCommand)
    Implements ICloneable

#Region " Attributes "
#End Region

#Region " Private Methods"

    ''' <summary>
    ''' Appends one tolerance ID and one matching TOL line per call to the two caller-owned lists,
    ''' named after the current i_TGCount and the axis letter. The line carries a numeric axis code,
    ''' lower and upper tolerance, and a trailing flag. The flag is 1 when a per-dimension axis
    ''' supplies the values and 0 when the shared default fields for that axis are used.
    ''' </summary>
    Private Shared Sub AddAxisToTG(ByRef sTOLIDs As List(Of String), ByRef sTOLLines As List(Of String), ByVal sAxis As String, Optional LocDimensionAxis As EMSIPlanDimensionAxis = Nothing)
        Try
            Dim dLTol As Double
            Dim dUTol As Double

            ' The axis tolerances are parsed and written back to the passed object with three
            ' decimals, so the caller's object is changed as a side effect. Both CDbl and "F3"
            ' follow the current culture. A value that will not parse jumps to the Catch before
            ' anything is added to the lists.
            If LocDimensionAxis IsNot Nothing Then

                dLTol = CDbl(LocDimensionAxis.LTol)

                dUTol = CDbl(LocDimensionAxis.UTol)

                LocDimensionAxis.LTol = dLTol.ToString("F3")
                LocDimensionAxis.UTol = dUTol.ToString("F3")

            End If

            ' Axis codes written into the line: X=10, Y=11, Z=12, L=13, P=2, and both B and E use
            ' 4. A letter not listed here adds nothing to either list.
            Select Case sAxis
                Case "X"
                    If LocDimensionAxis IsNot Nothing Then

                        sTOLIDs.Add("TOL" & i_TGCount & "_X")
                        ' Example: i_TGCount=3, LTol "-0.5", UTol "0.5" gives ID "TOL3_X" and line
                        ' "TOL,TOL3_X,10,-0.500,0.500,,,1".
                        sTOLLines.Add("TOL," & "TOL" & i_TGCount & "_X" & ",10," & LocDimensionAxis.LTol & "," & LocDimensionAxis.UTol & ",,,1")

                    Else

                        sTOLIDs.Add("TOL" & i_TGCount & "_X")
                        ' The default fields are inserted as they stand, without the F3
                        ' reformatting applied to per-dimension values.
                        sTOLLines.Add("TOL," & "TOL" & i_TGCount & "_X" & ",10," & XAxisLTol & "," & XAxisUTol & ",,,0")

                    End If
                Case "Y"
                    If LocDimensionAxis IsNot Nothing Then

                        sTOLIDs.Add("TOL" & i_TGCount & "_Y")
                        sTOLLines.Add("TOL," & "TOL" & i_TGCount & "_Y" & ",11," & LocDimensionAxis.LTol & "," & LocDimensionAxis.UTol & ",,,1")

                    Else

                        sTOLIDs.Add("TOL" & i_TGCount & "_Y")
                        sTOLLines.Add("TOL," & "TOL" & i_TGCount & "_Y" & ",11," & YAxisLTol & "," & YAxisUTol & ",,,0")

                    End If
                Case "Z"
                    If LocDimensionAxis IsNot Nothing Then

                        sTOLIDs.Add("TOL" & i_TGCount & "_Z")
                        sTOLLines.Add("TOL," & "TOL" & i_TGCount & "_Z" & ",12," & LocDimensionAxis.LTol & "," & LocDimensionAxis.UTol & ",,,1")

                    Else

                        sTOLIDs.Add("TOL" & i_TGCount & "_Z")
                        sTOLLines.Add("TOL," & "TOL" & i_TGCount & "_Z" & ",12," & ZAxisLTol & "," & ZAxisUTol & ",,,0")

                    End If
                ' B takes its defaults from the D-axis fields and E from the M-axis fields, while
                ' P uses the T-axis fields.
                Case "B"
                    If LocDimensionAxis IsNot Nothing Then

                        sTOLIDs.Add("TOL" & i_TGCount & "_B")
                        sTOLLines.Add("TOL," & "TOL" & i_TGCount & "_B" & ",4," & LocDimensionAxis.LTol & "," & LocDimensionAxis.UTol & ",,,1")

                    Else

                        sTOLIDs.Add("TOL" & i_TGCount & "_B")
                        sTOLLines.Add("TOL," & "TOL" & i_TGCount & "_B" & ",4," & DAxisLTol & "," & DAxisUTol & ",,,0")

                    End If
                Case "L"
                    If LocDimensionAxis IsNot Nothing Then

                        sTOLIDs.Add("TOL" & i_TGCount & "_L")
                        sTOLLines.Add("TOL," & "TOL" & i_TGCount & "_L" & ",13," & LocDimensionAxis.LTol & "," & LocDimensionAxis.UTol & ",,,1")

                    Else

                        sTOLIDs.Add("TOL" & i_TGCount & "_L")
                        sTOLLines.Add("TOL," & "TOL" & i_TGCount & "_L" & ",13," & LAxisLTol & "," & LAxisUTol & ",,,0")

                    End If
                Case "P"
                    If LocDimensionAxis IsNot Nothing Then

                        sTOLIDs.Add("TOL" & i_TGCount & "_P")
                        sTOLLines.Add("TOL," & "TOL" & i_TGCount & "_P" & ",2," & LocDimensionAxis.LTol & "," & LocDimensionAxis.UTol & ",,,1")

                    Else

                        sTOLIDs.Add("TOL" & i_TGCount & "_P")
                        sTOLLines.Add("TOL," & "TOL" & i_TGCount & "_P" & ",2," & TAxisLTol & "," & TAxisUTol & ",,,0")

                    End If
                Case "E"
                    If LocDimensionAxis IsNot Nothing Then

                        sTOLIDs.Add("TOL" & i_TGCount & "_E")
                        sTOLLines.Add("TOL," & "TOL" & i_TGCount & "_E" & ",4," & LocDimensionAxis.LTol & "," & LocDimensionAxis.UTol & ",,,1")

                    Else

                        sTOLIDs.Add("TOL" & i_TGCount & "_E")
                        sTOLLines.Add("TOL," & "TOL" & i_TGCount & "_E" & ",4," & MAxisLTol & "," & MAxisUTol & ",,,0")

                    End If
            End Select

        Catch exp As Exception
            ' Errors are reported but not rethrown, so the caller's lists may be left without the
            ' entry for this axis.
            MessageBox.Show(exp.Message, "AddAxisToTG", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Picks a unit direction for I2/J2/K2 from the dominant component of the parsed I, J, K
    ''' vector. The chosen direction is never the dominant axis itself. On a parse failure the ByRef
    ''' outputs are left as they were.
    ''' </summary>
    Private Shared Sub ErmittleI2J2K2FallsNichtVorhanden(ByVal I As String, ByVal J As String, ByVal K As String, ByRef I2 As String, ByRef J2 As String, ByRef K2 As String)
        Try
            Dim locI As Double = CDbl(I)
            Dim locJ As Double = CDbl(J)
            Dim locK As Double = CDbl(K)


            If System.Math.Abs(locI) >= System.Math.Abs(locJ) And System.Math.Abs(locI) >= System.Math.Abs(locK) Then
                I2 = "0"
                J2 = "0"
                K2 = "1"
            ElseIf System.Math.Abs(locJ) >= System.Math.Abs(locI) And System.Math.Abs(locJ) >= System.Math.Abs(locK) Then
                I2 = "0"
                J2 = "0"
                K2 = "1"
            ElseIf System.Math.Abs(locK) >= System.Math.Abs(locI) And System.Math.Abs(locK) >= System.Math.Abs(locJ) Then
                ' Example: a normal of (0,0,1) has K dominant and yields (1,0,0).
                I2 = "1"
                J2 = "0"
                K2 = "0"
            End If

        Catch exp As Exception
            MessageBox.Show(exp.Message, "ErmittleI2J2K2FallsNichtVorhanden", MessageBoxButton.OK, MessageBoxImage.Exclamation)

        End Try
    End Sub

#Region "IP Commands: Feature Erzeugung"

    ''' <summary>
    ''' Builds a constructed feature whose construction type is token 3 and whose input feature IDs
    ''' follow it, then links each input that i_Features already knows.
    ''' </summary>
    Private Shared Function CreateCFEAT(ByVal sIPCommand As String) As EMSIPlanCFEAT
        Dim rVal As EMSIPlanCFEAT = Nothing
        Try
            ' Splitting on both comma and slash means the token indices count pieces separated by
            ' either character.
            Dim sValues As String() = sIPCommand.Split(New Char() {","c,
                                                                    "/"c})
            Dim lstFeatsIPFeat As New List(Of String)
            ' CAST takes one input ID from token 4, PROJ and PIERCE take two from tokens 4 and 5,
            ' and any other type gets an empty input list.
            Select Case sValues(3)
                Case "CAST"
                    lstFeatsIPFeat.Add(sValues(4))
                Case "PROJ", "PIERCE"
                    lstFeatsIPFeat.Add(sValues(4))
                    lstFeatsIPFeat.Add(sValues(5))
            End Select

            Dim objCFeat As New EMSIPlanCFEAT(sValues(2), sValues(1), sValues(3), lstFeatsIPFeat)
            ' The feature is registered before its inputs are resolved, so it stays in i_Features
            ' even if resolution is incomplete.
            i_Features.Add(objCFeat)
            Dim MyEMSIPlanFeature As IPlanBasicFeature

            ' IDs that FindByID cannot resolve are skipped silently, so ReferencedFeatureList can
            ' be shorter than the ID list.
            For Each sFeatID As String In lstFeatsIPFeat
                MyEMSIPlanFeature = i_Features.FindByID(sFeatID)
                If MyEMSIPlanFeature IsNot Nothing Then
                    objCFeat.ReferencedFeatureList.Add(MyEMSIPlanFeature)

                End If

            Next

            rVal = objCFeat

        Catch exp As Exception
            MessageBox.Show(exp.Message, "CreateCFEAT", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return rVal
    End Function

    Private Shared Function CreateCFEAT_MidFeature(ByVal sIPCommand As String) As EMSIPlanCFEAT_MID
        Dim rVal As EMSIPlanCFEAT_MID = Nothing
        Try
            ' Only commas separate tokens here. Tokens 1, 3 and 4 go to the constructor; tokens 0,
            ' 2 and 5 are not read.
            Dim sValues As String() = sIPCommand.Split(New Char() {","c})
            'MID,MEASRD,MIDA1,SFA,P102=SFA(EUP).PNT.1,P103=SFA(EUP).PNT.3
            Dim objMidFeature As New EMSIPlanCFEAT_MID(sValues(1), sValues(3), sValues(4))
            Dim objMidFeatureFeat As New EMSIPlanFeature(objMidFeature.Label, "MID", objMidFeature)
            ' The mid feature is wrapped with kind "MID" under its own Label and registered before
            ' its two references are searched.
            i_Features.Add(objMidFeatureFeat)

            ' The first entry whose Label equals Feature1 wins and later duplicates are ignored.
            ' With no match, RefFeat1 stays unset. The search also covers the entry just added.
            For Each MyEMSIPlanFeature As EMSIPlanFeature In i_Features
                If MyEMSIPlanFeature.Label = objMidFeature.Feature1 Then
                    objMidFeature.RefFeat1 = MyEMSIPlanFeature
                    Exit For
                End If
            Next

            ' Same first-match search for Feature2, independent of the Feature1 result.
            For Each MyEMSIPlanFeature As EMSIPlanFeature In i_Features
                If MyEMSIPlanFeature.Label = objMidFeature.Feature2 Then
                    objMidFeature.RefFeat2 = MyEMSIPlanFeature
                    Exit For
                End If
            Next

            rVal = objMidFeature

        Catch exp As Exception
            MessageBox.Show(exp.Message, "CreateCFEAT_MidFeature", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return rVal
    End Function

    ''' <summary>
    ''' Maps tokens 1 to 7 to Label, X, Y, Z, I, J, K. Missing trailing tokens leave those
    ''' properties unset, and extra tokens are ignored unless they start with RMEASX.
    ''' </summary>
    Private Shared Function CreateNewPointFeature(ByVal sIPCommand As String) As EMSIPlanFeatPOINT
        Dim rVal As EMSIPlanFeatPOINT = Nothing
        Try
            ' PT,LE1,MEASRD,1.234,-2.123,2.000,0,1,0
            Dim sValues As String() = sIPCommand.Split(New Char() {","c})
            Dim objMeasPoint As New EMSIPlanFeatPOINT

            For iIndex As Integer = 0 To sValues.Length - 1
                Select Case iIndex
                    Case 1
                        objMeasPoint.Label = sValues(iIndex)
                    Case 2
                        objMeasPoint.X = sValues(iIndex)
                    Case 3
                        objMeasPoint.Y = sValues(iIndex)
                    Case 4
                        objMeasPoint.Z = sValues(iIndex)
                    Case 5
                        objMeasPoint.I = sValues(iIndex)
                    Case 6
                        objMeasPoint.J = sValues(iIndex)
                    Case 7
                        objMeasPoint.K = sValues(iIndex)
                End Select

                ' Any token, at any position, starting with "RMEASX" sets RMEAS to the text
                ' between the parentheses, e.g. "RMEASX(P12)" gives "P12". A later such token
                ' overwrites an earlier one. A token with no "(" splits into one piece, so reading
                ' the second piece raises and the Catch returns Nothing.
                If sValues(iIndex).StartsWith("RMEASX") Then
                    Dim tempString = sValues(iIndex).Split(New Char() {"("c, ")"c})
                    If tempString.Length >= 1 Then
                        objMeasPoint.RMEAS = tempString(1)
                    End If
                End If
            Next iIndex

            rVal = objMeasPoint
            ' Registration happens only after the whole token loop succeeded, so a failed parse
            ' leaves i_Features unchanged.
            i_Features.Add(New EMSIPlanFeature(objMeasPoint.Label, "POINT", objMeasPoint))

        Catch exp As Exception
            MessageBox.Show(exp.Message, "CreateNewPointFeature", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return rVal
    End Function

    ''' <summary>
    ''' Same positional mapping as the point parser, extended by tokens 8 to 10 as the second
    ''' direction I2, J2, K2, and registered as "EDGEPOINT".
    ''' </summary>
    Private Shared Function CreateNewEdgePointFeature(ByVal sIPCommand As String) As EMSIPlanFeatEDGEPOINT
        Dim rVal As EMSIPlanFeatEDGEPOINT = Nothing
        Try
            ' PT,TEST,MEASRD,-131.958,25.000,41.641,0.44,0.56,-0.70

            Dim sValues As String() = sIPCommand.Split(New Char() {","c})
            Dim objMeasPoint As New EMSIPlanFeatEDGEPOINT

            For iIndex As Integer = 0 To sValues.Length - 1
                Select Case iIndex
                    Case 1
                        objMeasPoint.Label = sValues(iIndex)
                    Case 2
                        objMeasPoint.X = sValues(iIndex)
                    Case 3
                        objMeasPoint.Y = sValues(iIndex)
                    Case 4
                        objMeasPoint.Z = sValues(iIndex)
                    Case 5
                        objMeasPoint.I = sValues(iIndex)
                    Case 6
                        objMeasPoint.J = sValues(iIndex)
                    Case 7
                        objMeasPoint.K = sValues(iIndex)
                    Case 8
                        objMeasPoint.I2 = sValues(iIndex)
                    Case 9
                        objMeasPoint.J2 = sValues(iIndex)
                    Case 10
                        objMeasPoint.K2 = sValues(iIndex)
                End Select

                If sValues(iIndex).StartsWith("RMEASX") Then
                    Dim tempString = sValues(iIndex).Split(New Char() {"("c, ")"c})
                    If tempString.Length >= 1 Then
                        objMeasPoint.RMEAS = tempString(1)
                    End If
                End If
            Next iIndex

            rVal = objMeasPoint
            i_Features.Add(New EMSIPlanFeature(objMeasPoint.Label, "EDGEPOINT", objMeasPoint))

        Catch exp As Exception
            MessageBox.Show(exp.Message, "CreateNewEdgePointFeature", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return rVal
    End Function
    ''' <summary>
    ''' Positional mapping of tokens 1 to 7 as for a point, plus token 8 as the diameter D,
    ''' registered as "CIRCLE".
    ''' </summary>
    Private Shared Function CreateNewCircleFeature(ByVal sIPCommand As String) As EMSIPlanFeatCIRCLE
        Dim rVal As EMSIPlanFeatCIRCLE = Nothing
        Try
            Dim sValues As String() = sIPCommand.Split(New Char() {","c})
            Dim objMeasCircle As New EMSIPlanFeatCIRCLE

            For iIndex As Integer = 0 To sValues.Length - 1
                Select Case iIndex
                    Case 1
                        objMeasCircle.Label = sValues(iIndex)
                    Case 2
                        objMeasCircle.X = sValues(iIndex)
                    Case 3
                        objMeasCircle.Y = sValues(iIndex)
                    Case 4
                        objMeasCircle.Z = sValues(iIndex)
                    Case 5
                        objMeasCircle.I = sValues(iIndex)
                    Case 6
                        objMeasCircle.J = sValues(iIndex)
                    Case 7
                        objMeasCircle.K = sValues(iIndex)
                    Case 8
                        objMeasCircle.D = sValues(iIndex)
                End Select

                If sValues(iIndex).StartsWith("RMEASX") Then
                    Dim tempString = sValues(iIndex).Split(New Char() {"("c, ")"c})
                    If tempString.Length >= 1 Then
                        objMeasCircle.RMEAS = tempString(1)
                    End If
                End If
            Next iIndex

            rVal = objMeasCircle
            i_Features.Add(New EMSIPlanFeature(objMeasCircle.Label, "CIRCLE", objMeasCircle))

        Catch exp As Exception
            MessageBox.Show(exp.Message, "CreateNewCircleFeature", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return rVal
    End Function

    ''' <summary>
    ''' Positional mapping of tokens 1 to 7 only, registered as "PLANE". Tokens from index 8 on are
    ''' read solely for the RMEASX check.
    ''' </summary>
    Private Shared Function CreateNewPlaneFeature(ByVal sIPCommand As String) As EMSIPlanFeatPLANE
        Dim rVal As EMSIPlanFeatPLANE = Nothing
        Try
            Dim sValues As String() = sIPCommand.Split(New Char() {","c})
            Dim objMeasPlane As New EMSIPlanFeatPLANE

            For iIndex As Integer = 0 To sValues.Length - 1
                Select Case iIndex
                    Case 1
                        objMeasPlane.Label = sValues(iIndex)
                    Case 2
                        objMeasPlane.X = sValues(iIndex)
                    Case 3
                        objMeasPlane.Y = sValues(iIndex)
                    Case 4
                        objMeasPlane.Z = sValues(iIndex)
                    Case 5
                        objMeasPlane.I = sValues(iIndex)
                    Case 6
                        objMeasPlane.J = sValues(iIndex)
                    Case 7
                        objMeasPlane.K = sValues(iIndex)
                End Select

                If sValues(iIndex).StartsWith("RMEASX") Then
                    Dim tempString = sValues(iIndex).Split(New Char() {"("c, ")"c})
                    If tempString.Length >= 1 Then
                        objMeasPlane.RMEAS = tempString(1)
                    End If
                End If
            Next iIndex

            rVal = objMeasPlane
            i_Features.Add(New EMSIPlanFeature(objMeasPlane.Label, "PLANE", objMeasPlane))

        Catch exp As Exception
            MessageBox.Show(exp.Message, "CreateNewPlaneFeature", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return rVal
    End Function

    ''' <summary>
    ''' Tokens 1 to 7 as for a point, 8 to 10 as the second direction, 11 as width W and 12 as
    ''' length L, registered as "RDSLOT".
    ''' </summary>
    Private Shared Function CreateNewRDSLOTFeature(ByVal sIPCommand As String) As EMSIPlanFeatRDSLOT
        Dim rVal As EMSIPlanFeatRDSLOT = Nothing
        Try
            Dim sValues As String() = sIPCommand.Split(New Char() {","c})
            Dim objMeasSlot As New EMSIPlanFeatRDSLOT

            For iIndex As Integer = 0 To sValues.Length - 1
                Select Case iIndex
                    Case 1
                        objMeasSlot.Label = sValues(iIndex)
                    Case 2
                        objMeasSlot.X = sValues(iIndex)
                    Case 3
                        objMeasSlot.Y = sValues(iIndex)
                    Case 4
                        objMeasSlot.Z = sValues(iIndex)
                    Case 5
                        objMeasSlot.I = sValues(iIndex)
                    Case 6
                        objMeasSlot.J = sValues(iIndex)
                    Case 7
                        objMeasSlot.K = sValues(iIndex)
                    Case 8
                        objMeasSlot.I2 = sValues(iIndex)
                    Case 9
                        objMeasSlot.J2 = sValues(iIndex)
                    Case 10
                        objMeasSlot.K2 = sValues(iIndex)
                    Case 11
                        objMeasSlot.W = sValues(iIndex)
                    Case 12
                        objMeasSlot.L = sValues(iIndex)
                End Select

                If sValues(iIndex).StartsWith("RMEASX") Then
                    Dim tempString = sValues(iIndex).Split(New Char() {"("c, ")"c})
                    If tempString.Length >= 1 Then
                        objMeasSlot.RMEAS = tempString(1)
                    End If
                End If
            Next iIndex

            rVal = objMeasSlot
            i_Features.Add(New EMSIPlanFeature(objMeasSlot.Label, "RDSLOT", objMeasSlot))

        Catch exp As Exception
            MessageBox.Show(exp.Message, "CreateNewRDSLOTFeature", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return rVal
    End Function

    ''' <summary>
    ''' Token layout identical to the round slot parser; only the object type and the registered
    ''' kind "SQSLOT" differ.
    ''' </summary>
    Private Shared Function CreateNewSQSLOTFeature(ByVal sIPCommand As String) As EMSIPlanFeatSQSLOT
        Dim rVal As EMSIPlanFeatSQSLOT = Nothing
        Try
            Dim sValues As String() = sIPCommand.Split(New Char() {","c})
            Dim objMeasSlot As New EMSIPlanFeatSQSLOT

            For iIndex As Integer = 0 To sValues.Length - 1
                Select Case iIndex
                    Case 1
                        objMeasSlot.Label = sValues(iIndex)
                    Case 2
                        objMeasSlot.X = sValues(iIndex)
                    Case 3
                        objMeasSlot.Y = sValues(iIndex)
                    Case 4
                        objMeasSlot.Z = sValues(iIndex)
                    Case 5
                        objMeasSlot.I = sValues(iIndex)
                    Case 6
                        objMeasSlot.J = sValues(iIndex)
                    Case 7
                        objMeasSlot.K = sValues(iIndex)
                    Case 8
                        objMeasSlot.I2 = sValues(iIndex)
                    Case 9
                        objMeasSlot.J2 = sValues(iIndex)
                    Case 10
                        objMeasSlot.K2 = sValues(iIndex)
                    Case 11
                        objMeasSlot.W = sValues(iIndex)
                    Case 12
                        objMeasSlot.L = sValues(iIndex)
                End Select

                If sValues(iIndex).StartsWith("RMEASX") Then
                    Dim tempString = sValues(iIndex).Split(New Char() {"("c, ")"c})
                    If tempString.Length >= 1 Then
                        objMeasSlot.RMEAS = tempString(1)
                    End If
                End If
            Next iIndex

            rVal = objMeasSlot
            i_Features.Add(New EMSIPlanFeature(objMeasSlot.Label, "SQSLOT", objMeasSlot))

        Catch exp As Exception
            MessageBox.Show(exp.Message, "CreateNewSQSLOTFeature", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return rVal
    End Function

    ''' <summary>
    ''' Tokens 1 to 10 as for a slot, 11 as D and 12 as NumberOfSides. The registered kind is not
    ''' fixed but taken from token 0.
    ''' </summary>
    Private Shared Function CreateNewPOLYGONFeature(ByVal sIPCommand As String) As EMSIPlanFeatPOLYGON
        Dim rVal As EMSIPlanFeatPOLYGON = Nothing
        Try
            Dim sValues As String() = sIPCommand.Split(New Char() {","c})
            Dim objMeasPolygon As New EMSIPlanFeatPOLYGON

            Dim strFeatureType As String = String.Empty

            For iIndex As Integer = 0 To sValues.Length - 1
                Select Case iIndex
                    Case 0
                        ' The kind is the text after the first slash in token 0, e.g. "X/HEX"
                        ' gives "HEX". Without a slash there is no second piece, the read raises,
                        ' and the Catch returns Nothing before registration.
                        Dim sResult = sValues(iIndex).Split(New Char() {"/"c})
                        If sResult IsNot Nothing Then
                            If sResult.Length >= 1 Then
                                strFeatureType = sResult(1)
                            End If
                        End If

                    Case 1
                        objMeasPolygon.Label = sValues(iIndex)
                    Case 2
                        objMeasPolygon.X = sValues(iIndex)
                    Case 3
                        objMeasPolygon.Y = sValues(iIndex)
                    Case 4
                        objMeasPolygon.Z = sValues(iIndex)
                    Case 5
                        objMeasPolygon.I = sValues(iIndex)
                    Case 6
                        objMeasPolygon.J = sValues(iIndex)
                    Case 7
                        objMeasPolygon.K = sValues(iIndex)
                    Case 8
                        objMeasPolygon.I2 = sValues(iIndex)
                    Case 9
                        objMeasPolygon.J2 = sValues(iIndex)
                    Case 10
                        objMeasPolygon.K2 = sValues(iIndex)
                    Case 11
                        objMeasPolygon.D = sValues(iIndex)
                    Case 12
                        objMeasPolygon.NumberOfSides = sValues(iIndex)
                End Select

                If sValues(iIndex).StartsWith("RMEASX") Then
                    Dim tempString = sValues(iIndex).Split(New Char() {"("c, ")"c})
                    If tempString.Length >= 1 Then
                        objMeasPolygon.RMEAS = tempString(1)
                    End If
                End If
            Next iIndex

            rVal = objMeasPolygon
            ' Because token 0 is always processed, the kind passed here is always the text taken
            ' from token 0.
            i_Features.Add(New EMSIPlanFeature(objMeasPolygon.Label, strFeatureType, objMeasPolygon))

        Catch exp As Exception
            MessageBox.Show(exp.Message, "CreateNewPOLYGONFeature", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return rVal
    End Function

#End Region

    ''' <summary>
    ''' Ermittelt die Auswertevorschrift zu einer Dimension.
    ''' </summary>
    ''' <returns>Die Auswertevorschrift bzw. null, falls keine Dimension
    '''           existiert.</returns>
    Private Shared Function GetAuswertevorschrift(sID As String) As String
        Dim rVal As String = Nothing
        Try
            ' The pattern needs one of M F Q B E, one of L R C, three letters, four digits, and
            ' two letters or underscores, with anything after that. Any ID that does not match
            ' returns Nothing.
            If sID Like "[MFQBE][LRC][A-Z][A-Z][A-Z]####[A-Z_][A-Z_]*" Then
                Dim iSID As Char() = sID.ToCharArray()
                Select Case iSID(1)
                    Case "L"c
                        iSID(1) = "R"c
                    Case "R"c
                        iSID(1) = "L"c
                End Select

                ' Returns the single character at index 11 as a string. Example: "MLABC1234XYZ"
                ' returns "Z". An ID of exactly 11 characters matches the pattern but has no index
                ' 11, so the Catch leaves the result Nothing.
                rVal = iSID(11)
            End If
        Catch exp As Exception
            MessageBox.Show(exp.Message, "RenameTheFeatureID", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return rVal
    End Function

    ''' <summary>
    ''' Erzeugt einen IP-Kommentar aus dem Übergabekommando oder gibt 
    ''' Nothing zurück, falls es sich nicht um einen IP-Kommentar handelt.
    ''' </summary>
    ''' <param name="sIPCommand">Kommando</param>
    ''' <returns>IP-Kommentar bzw. Nothing</returns>
    ''' <remarks>Ein IP-Kommentar hat die Form {/KOMM, KD00729-0171 B02=Strich rechts-Strich links Z}</remarks>
    Private Shared Function CreateNewIPComment(ByVal sIPCommand As String) As EMSIPlanComment
        ' Returns a comment only when the command holds exactly one brace pair. Only comments
        ' whose trailing part yields a dimension ID are also added to i_DimensionComments.
        Dim objMeasComment As EMSIPlanComment = Nothing

        Try
            Dim andActIdent As Boolean = False
            ' Exactly three pieces are required: the prefix before "{", the text inside the
            ' braces, and the rest after "}". A missing, extra or nested brace makes the result
            ' Nothing.
            Dim sValues As String() = sIPCommand.Split(New Char() {"{"c, "}"c})

            If sValues.Length = 3 Then
                objMeasComment = New EMSIPlanComment
                For iIndex As Integer = 0 To sValues.Length - 1
                    Select Case iIndex
                        Case 0
                            'entfernt die Kommas aus dem String
                            sValues(0) = sValues(0).Replace(",", "")
                            ' After the commas are removed the prefix must contain exactly one
                            ' slash. "/KOMM," becomes "/KOMM" and sets Type to "KOMM"; otherwise
                            ' Type stays unset.
                            Dim sArgs As String() = sValues(iIndex).Split(New Char() {"/"c})
                            If sArgs.Length <> 2 Then
                                Continue For
                            End If
                            objMeasComment.Type = sArgs(1)
                        Case 1
                            ' The text inside the braces is kept verbatim, including any leading
                            ' or trailing spaces.
                            objMeasComment.Text = sValues(iIndex)
                        Case 2
                            ' The rest is stripped of outer commas, then of outer spaces, and
                            ' split on single spaces. Example: ", LABEL DIM1,x" becomes "LABEL
                            ' DIM1,x", which gives the words "LABEL" and "DIM1,x".
                            Dim sBez As String() = sValues(iIndex).Trim(New Char() {","c}).Trim(New Char() {" "c}).Split(New Char() {" "c})
                            Select Case sBez.Length
                                Case 1
                                    ' With one word, ILabel takes the whole untrimmed piece, not
                                    ' the stripped word, so surrounding commas and spaces remain.
                                    objMeasComment.ILabel = sValues(iIndex)
                                Case 2
                                    ' With two words, the second is cut at its first comma, so
                                    ' "DIM1,x" yields DimensionID "DIM1". Three or more words,
                                    ' including those produced by doubled spaces, set neither
                                    ' ILabel nor DimensionID.
                                    Dim sActBez As String() = sBez(1).Split(New Char() {","c})
                                    objMeasComment.ILabel = sBez(0)
                                    objMeasComment.DimensionID = sActBez(0)

                                    andActIdent = True
                            End Select
                    End Select
                Next

                ' Only the two-word case sets the flag, so a comment without a dimension ID is
                ' returned but not collected.
                If andActIdent Then
                    i_DimensionComments.Add(objMeasComment)
                End If

            End If

        Catch exp As Exception
            MessageBox.Show(exp.Message, "CreateNewIPComment", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return objMeasComment
    End Function


#End Region

End Class
