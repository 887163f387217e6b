' Reads a text inspection plan file into an EMSIPlan and provides shared helpers that derive
' probe-direction letters and evaluation-rule letters, turn a point into a ClsVWFeature, and group
' perimeter points into VWContourPoint entries. IPDeserializefromFile reads the file one line at a
' time and chooses a parser by line prefix. Each parsed command goes both into the plan collection
' and into its IPCommands list, and lines it cannot handle go to the shared
' NotSupportedIPCommands. Convert_PerimeterPoints_To_VWContourPoint then walks that plan and looks
' up feature data in the shared i_Features and i_DefaultParams_TELRILIN. Every method catches its
' own exceptions, shows them in a message box and returns its default value.
Option Explicit On

Imports System.IO
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml.Serialization
Imports System.Collections.ObjectModel
Imports System.Collections.Generic
Imports Common.CommonEnumerations
Imports Common.BasisKlassen
Imports Common.ProcessINSFile.ProcessINSFile
Imports DMS = IppDMSServiceLibrary
Imports DMSDef = IppDMSServiceLibrary.IppDMSDef
Imports Common.PCDWrapper
Imports Common.Localization.CultureResources
Imports Common.Helper
Imports System.Windows
Imports Common.ProcessIPDFile.ProcessIPDFile
Imports Common.Math
Imports Common.ProcessThePPCommands
Imports System.Runtime.InteropServices

Partial Public Class EMSIPlan
    Inherits ObservableCollection(Of IPlanCommand)

    ''' <summary>
    ''' Builds a new plan from the file line by line and returns it, or returns Nothing if any
    ''' exception occurs. It also sets the shared _PlanID from a PCDIP line, so only the last such
    ''' line in the file counts.
    ''' </summary>
    Shared Function IPDeserializefromFile(ByVal Dateiname As String) As EMSIPlan
        Dim LocEMSIPlannew As EMSIPlan = Nothing
        Try
            ' Both shared lists are reset on each call. Afterwards NotSupportedIPCommands holds
            ' only lines from this file, and i_Features starts out empty.
            NotSupportedIPCommands.Clear()
            i_Features.Clear()

            Dim EMSIPlannew As New EMSIPlan

            Dim fin As System.IO.FileInfo = New System.IO.FileInfo(Dateiname)
            If Not fin Is Nothing Then
                ' The file is opened read-only, and a missing file raises an exception that the
                ' Catch below turns into a message box and a Nothing result.
                Dim fisr As System.IO.FileStream = New System.IO.FileStream(fin.FullName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                Dim srFile As System.IO.StreamReader
                srFile = New System.IO.StreamReader(fisr)
                Dim zeile As String
                Dim olindex As Integer = 0

                ' Peek returns -1 only at the end of the stream, so every line is read, including
                ' a last line that has no line break.
                Do While srFile.Peek <> -1
                    olindex += 1
                    zeile = srFile.ReadLine()
                    ' Every semicolon is removed from the line, not only a trailing one, so the
                    ' prefix checks and the later splits never see semicolons.
                    zeile = zeile.Replace(";", "")
                    ' Blank lines, the units line and the end marker are skipped without being
                    ' recorded as unsupported.
                    If String.IsNullOrWhiteSpace(zeile) OrElse zeile.StartsWith("UNITS/MM") OrElse zeile.StartsWith("ENDIP") Then
                        Continue Do 'Zeile nicht behandeln
                    ElseIf zeile.StartsWith("PCDIP/") Then
                        ' Only the first comma-separated field is used. For a first field like
                        ' PCDIP/{abc}, splitting on braces gives three parts, "PCDIP/", "abc" and
                        ' "", and the middle part becomes the plan ID. A field with no braces, or
                        ' with more than one pair, leaves _PlanID unchanged.
                        Dim arrstr() = zeile.Split(",")
                        For x = 0 To arrstr.Length - 1
                            If x = 0 Then
                                Dim arrstr2() = arrstr(0).Split("{"c, "}"c)
                                If arrstr2.Length = 3 Then
                                    _PlanID = arrstr2(1)
                                End If
                            End If
                        Next
                    ElseIf zeile.StartsWith("FEAT/POINT") Then
                        Dim LocNewPointFeature As New EMSIPlanFeatPOINT
                        ' The feature is parsed from the whole line by the matching Create
                        ' function, and its layer is then derived from the parsed feature.
                        LocNewPointFeature = CreateNewPointFeature(zeile)
                        LocNewPointFeature.Layer = EMSIPlanFeature.Get_FeatureLayer(LocNewPointFeature)
                        If Not LocNewPointFeature Is Nothing Then
                            ' Each command is added to the collection itself and to IPCommands in
                            ' the same order. Convert_PerimeterPoints_To_VWContourPoint relies on
                            ' IPCommands positions to find the neighbouring points.
                            EMSIPlannew.Add(LocNewPointFeature)
                            EMSIPlannew.IPCommands.Add(LocNewPointFeature)
                        End If
                    ElseIf zeile.StartsWith("FEAT/EDGEPOINT") Then
                        Dim LocNewEDGEPOINTFeature As New EMSIPlanFeatEDGEPOINT
                        LocNewEDGEPOINTFeature = CreateNewEdgePointFeature(zeile)
                        LocNewEDGEPOINTFeature.Layer = EMSIPlanFeature.Get_FeatureLayer(LocNewEDGEPOINTFeature)
                        If Not LocNewEDGEPOINTFeature Is Nothing Then
                            EMSIPlannew.Add(LocNewEDGEPOINTFeature)
                            EMSIPlannew.IPCommands.Add(LocNewEDGEPOINTFeature)
                        End If
                    ElseIf zeile.StartsWith("FEAT/CIRCLE") Then
                        Dim LocNewCircleFeature As New EMSIPlanFeatCIRCLE
                        LocNewCircleFeature = CreateNewCircleFeature(zeile)
                        LocNewCircleFeature.Layer = EMSIPlanFeature.Get_FeatureLayer(LocNewCircleFeature)
                        If Not LocNewCircleFeature Is Nothing Then
                            EMSIPlannew.Add(LocNewCircleFeature)
                            EMSIPlannew.IPCommands.Add(LocNewCircleFeature)
                        End If
                    ElseIf zeile.StartsWith("FEAT/PLANE") Then
                        Dim LocNewPlaneFeature As New EMSIPlanFeatPLANE
                        LocNewPlaneFeature = CreateNewPlaneFeature(zeile)
                        LocNewPlaneFeature.Layer = EMSIPlanFeature.Get_FeatureLayer(LocNewPlaneFeature)
                        If (Not LocNewPlaneFeature Is Nothing) Then
                            EMSIPlannew.Add(LocNewPlaneFeature)
                            EMSIPlannew.IPCommands.Add(LocNewPlaneFeature)
                        End If
                    ElseIf zeile.StartsWith("FEAT/SQSLOT") Then
                        Dim LocNewSQSLOTFeature As New EMSIPlanFeatSQSLOT
                        LocNewSQSLOTFeature = CreateNewSQSLOTFeature(zeile)
                        LocNewSQSLOTFeature.Layer = EMSIPlanFeature.Get_FeatureLayer(LocNewSQSLOTFeature)
                        If (Not LocNewSQSLOTFeature Is Nothing) Then
                            EMSIPlannew.Add(LocNewSQSLOTFeature)
                            EMSIPlannew.IPCommands.Add(LocNewSQSLOTFeature)
                        End If
                    ElseIf zeile.StartsWith("FEAT/RDSLOT") Then
                        Dim LocNewRDSLOTFeature As New EMSIPlanFeatRDSLOT
                        LocNewRDSLOTFeature = CreateNewRDSLOTFeature(zeile)
                        LocNewRDSLOTFeature.Layer = EMSIPlanFeature.Get_FeatureLayer(LocNewRDSLOTFeature)
                        If (Not LocNewRDSLOTFeature Is Nothing) Then
                            EMSIPlannew.Add(LocNewRDSLOTFeature)
                            EMSIPlannew.IPCommands.Add(LocNewRDSLOTFeature)
                        End If
                    ElseIf zeile.StartsWith("FEAT/POLYGON") Then
                        Dim LocNewPOLYGONFeature As New EMSIPlanFeatPOLYGON
                        LocNewPOLYGONFeature = CreateNewPOLYGONFeature(zeile)
                        LocNewPOLYGONFeature.Layer = EMSIPlanFeature.Get_FeatureLayer(LocNewPOLYGONFeature)
                        If (Not LocNewPOLYGONFeature Is Nothing) Then
                            EMSIPlannew.Add(LocNewPOLYGONFeature)
                            EMSIPlannew.IPCommands.Add(LocNewPOLYGONFeature)
                        End If

                        'Comment 
                    ElseIf zeile.StartsWith("COMMENT/") Then
                        Dim LocNewComment As New EMSIPlanComment
                        ' Comment lines become plan commands too, so they take up positions in
                        ' IPCommands between features.
                        LocNewComment = CreateNewIPComment(zeile)
                        If (Not LocNewComment Is Nothing) Then
                            EMSIPlannew.Add(LocNewComment)
                            EMSIPlannew.IPCommands.Add(LocNewComment)
                        End If

                        'Dimensions
                    ElseIf zeile.StartsWith("DISTANCE/") Then
                        Dim LocNewDistanceCommand As New EMSIPlanDimensionDISTANCE
                        ' Dimension lines are parsed into their own command types and are added
                        ' without any layer assignment.
                        LocNewDistanceCommand = CreateNewDISTANCECommand(zeile)
                        If (Not LocNewDistanceCommand Is Nothing) Then
                            EMSIPlannew.Add(LocNewDistanceCommand)
                            EMSIPlannew.IPCommands.Add(LocNewDistanceCommand)
                        End If
                    ElseIf zeile.StartsWith("LOCATION/") Then
                        Dim LocNewLocationCommand As New EMSIPlanDimensionLOCATION
                        LocNewLocationCommand = CreateNewLocationCommand(zeile)
                        If (Not LocNewLocationCommand Is Nothing) Then
                            EMSIPlannew.Add(LocNewLocationCommand)
                            EMSIPlannew.IPCommands.Add(LocNewLocationCommand)
                        End If

                        'Konstruierte Features
                    ElseIf (zeile.StartsWith("CFEAT/")) Then
                        ' The line is split on both commas and slashes. For a line shaped like
                        ' CFEAT/a,b,MID,... the tokens are CFEAT, a, b and MID, so the fourth
                        ' token picks the construction kind.
                        Dim separators As Char() = {","c, "/"c}
                        Dim arr() = zeile.Split(separators)
                        ' A CFEAT line with fewer than four tokens is dropped without being
                        ' recorded in NotSupportedIPCommands.
                        If arr IsNot Nothing AndAlso arr.Length > 3 Then
                            Select Case arr(3)
                                Case "MID"
                                    Dim LocNewCFEAT_MID As New EMSIPlanCFEAT_MID
                                    LocNewCFEAT_MID = CreateCFEAT_MidFeature(zeile)
                                    If Not LocNewCFEAT_MID Is Nothing Then
                                        EMSIPlannew.Add(LocNewCFEAT_MID)
                                        EMSIPlannew.IPCommands.Add(LocNewCFEAT_MID)
                                    End If
                                ' CAST, PROJ and PIERCE lines all go through the same CreateCFEAT
                                ' parser and become plain EMSIPlanCFEAT commands. Only MID has its
                                ' own parser.
                                Case "CAST"
                                    Dim LocNewCFEATFeature As New EMSIPlanCFEAT
                                    LocNewCFEATFeature = CreateCFEAT(zeile)
                                    If Not LocNewCFEATFeature Is Nothing Then
                                        EMSIPlannew.Add(LocNewCFEATFeature)
                                        EMSIPlannew.IPCommands.Add(LocNewCFEATFeature)
                                    End If
                                Case "PROJ"
                                    Dim LocNewCFEATFeature As New EMSIPlanCFEAT
                                    LocNewCFEATFeature = CreateCFEAT(zeile)
                                    If Not LocNewCFEATFeature Is Nothing Then
                                        EMSIPlannew.Add(LocNewCFEATFeature)
                                        EMSIPlannew.IPCommands.Add(LocNewCFEATFeature)
                                    End If
                                Case "PIERCE"
                                    Dim LocNewCFEATFeature As New EMSIPlanCFEAT
                                    LocNewCFEATFeature = CreateCFEAT(zeile)
                                    If Not LocNewCFEATFeature Is Nothing Then
                                        EMSIPlannew.Add(LocNewCFEATFeature)
                                        EMSIPlannew.IPCommands.Add(LocNewCFEATFeature)
                                    End If
                                Case Else
                                    ' A construction kind that is not listed is kept as text for
                                    ' the caller instead of being parsed.
                                    NotSupportedIPCommands.Add(zeile)
                            End Select
                        End If
                    ElseIf zeile.StartsWith("GENCFEAT/PLANE") Then
                        ' A GENCFEAT/PLANE line is read by the same plane parser as FEAT/PLANE and
                        ' becomes an ordinary plane feature.
                        Dim LocNewPlaneFeature As New EMSIPlanFeatPLANE
                        LocNewPlaneFeature = CreateNewPlaneFeature(zeile)
                        LocNewPlaneFeature.Layer = EMSIPlanFeature.Get_FeatureLayer(LocNewPlaneFeature)
                        If (Not LocNewPlaneFeature Is Nothing) Then
                            EMSIPlannew.Add(LocNewPlaneFeature)
                            EMSIPlannew.IPCommands.Add(LocNewPlaneFeature)
                        End If
                    Else
                        ' Any other prefix is recorded as unsupported, so the caller can report
                        ' which lines were ignored.
                        NotSupportedIPCommands.Add(zeile)
                    End If
                Loop
                srFile.Close()
                fisr.Close()
                ' The result is set only after the whole file has been read. An exception part way
                ' through therefore returns Nothing and discards the commands read so far.
                LocEMSIPlannew = EMSIPlannew
            End If

        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "IPDeserializefromFile", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return LocEMSIPlannew
    End Function

    Public Shared Function Get_Auto_ERule(ByVal I As Double, ByVal J As Double, ByVal K As Double) As String
        Dim strRck As String = String.Empty
        Try
            Dim LocSTV As String = Get_Antastrichtung_11teStelle(I, J, K)
            Select Case LocSTV
                Case "H", "V"
                    strRck = "U"
                Case "R", "L"
                    strRck = "V"
                Case "U", "O"
                    strRck = "W"
            End Select
        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "Get_Auto_ERule", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return strRck
    End Function
    ''' <summary>
    ''' Turns a rule letter into the letter for the level axis in use. Coordinate-type rules become
    ''' X, Y or Z. Vector-type rules become U, V or W. When the matching axis is not in
    ''' DimensionAxisList, the result is "_" or "N" instead.
    ''' </summary>
    Public Shared Function Convert_ERule(ByVal sERule As String, ByVal PCDLevelAxis As PCDLRN.ENUM_AXIS_TYPE, ByVal DimensionAxisList As List(Of EMSIPlanDimensionAxis)) As String
        Dim ERuleRck As String = String.Empty
        Try
            'Auf jeder Achse merken ob Koordinaten oder Winkel oder Gelenk
            Dim LocXAxis As EMSIPlanDimensionAxis = GetSelectedDimensionAxis("X", DimensionAxisList)
            Dim LocYAxis As EMSIPlanDimensionAxis = GetSelectedDimensionAxis("Y", DimensionAxisList)
            Dim LocZAxis As EMSIPlanDimensionAxis = GetSelectedDimensionAxis("Z", DimensionAxisList)

            ' Any other sERule, or a PCDLevelAxis value not listed in the inner Select, returns an
            ' empty string.
            Select Case sERule
                ' Example: sERule B with level axis VYZX gives Y if the list has a Y axis and "_"
                ' if it does not. The two axis-type names in each Case lead to the same letter.
                Case "_", "X", "Y", "Z", "A", "B", "C", "D"
                    Select Case PCDLevelAxis
                        Case PCDLRN.ENUM_AXIS_TYPE.VXYZ, PCDLRN.ENUM_AXIS_TYPE.VUVW
                            If Not LocXAxis Is Nothing Then
                                ERuleRck = "X"
                            Else
                                ERuleRck = "_"
                            End If
                        Case PCDLRN.ENUM_AXIS_TYPE.VYZX, PCDLRN.ENUM_AXIS_TYPE.VVWU
                            If Not LocYAxis Is Nothing Then
                                ERuleRck = "Y"
                            Else
                                ERuleRck = "_"
                            End If
                        Case PCDLRN.ENUM_AXIS_TYPE.VZXY, PCDLRN.ENUM_AXIS_TYPE.VWUV
                            If Not LocZAxis Is Nothing Then
                                ERuleRck = "Z"
                            Else
                                ERuleRck = "_"
                            End If
                    End Select
                ' The same choice as above, but with vector letters. For example, sERule W with
                ' VWUV gives W if a Z axis is present and N if it is not.
                Case "N", "U", "V", "W", "E", "F", "G", "H"
                    Select Case PCDLevelAxis
                        Case PCDLRN.ENUM_AXIS_TYPE.VXYZ, PCDLRN.ENUM_AXIS_TYPE.VUVW
                            If Not LocXAxis Is Nothing Then
                                ERuleRck = "U"
                            Else
                                ERuleRck = "N"
                            End If
                        Case PCDLRN.ENUM_AXIS_TYPE.VYZX, PCDLRN.ENUM_AXIS_TYPE.VVWU
                            If Not LocYAxis Is Nothing Then
                                ERuleRck = "V"
                            Else
                                ERuleRck = "N"
                            End If
                        Case PCDLRN.ENUM_AXIS_TYPE.VZXY, PCDLRN.ENUM_AXIS_TYPE.VWUV
                            If Not LocZAxis Is Nothing Then
                                ERuleRck = "W"
                            Else
                                ERuleRck = "N"
                            End If
                    End Select
            End Select
        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "Convert_ERule", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return ERuleRck
    End Function

    Public Shared Function Get_Antastrichtung_11teStelle(ByVal I As Double, ByVal J As Double, ByVal K As Double) As String
        Dim strRck As String = String.Empty
        Try
            If System.Math.Abs(I) >= System.Math.Abs(J) AndAlso System.Math.Abs(I) >= System.Math.Abs(K) Then
                'I-Richtung
                If I > 0.0 Then
                    strRck = "H"
                Else
                    strRck = "V"
                End If
            ElseIf System.Math.Abs(J) >= System.Math.Abs(I) AndAlso System.Math.Abs(J) >= System.Math.Abs(K) Then
                'J-Richtung
                If J > 0.0 Then
                    strRck = "R"
                Else
                    strRck = "L"
                End If
            ElseIf System.Math.Abs(K) >= System.Math.Abs(I) AndAlso System.Math.Abs(K) >= System.Math.Abs(J) Then
                'K-Richtung
                If K > 0.0 Then
                    strRck = "U"
                Else
                    strRck = "O"
                End If
            End If
        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "Get_Antastrichtung_11teStelle", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return strRck
    End Function

    ''' <summary>
    ''' Copies a point's label, position and direction into a new ClsVWFeature with an actual
    ''' thickness of 0.
    ''' </summary>
    Public Shared Function Convert_POINTToVWFeature(ByVal LocEMSPoint As EMSIPlanFeatPOINT) As ProcessINSFile.ClsVWFeature
        Dim LocNewVWFeature As ProcessINSFile.ClsVWFeature = Nothing
        Try
            ' If LocEMSPoint is Nothing, reading its label throws before the assignment, so the
            ' function shows the message and returns Nothing.
            LocNewVWFeature = New ProcessINSFile.ClsVWFeature With {
                .ID = LocEMSPoint.Label,
                .ActlThickness = 0.0
            }
            With LocNewVWFeature.ACTL
                .X = CDbl(LocEMSPoint.X)
                .Y = CDbl(LocEMSPoint.Y)
                .Z = CDbl(LocEMSPoint.Z)
                .I = CDbl(LocEMSPoint.I)
                .J = CDbl(LocEMSPoint.J)
                .K = CDbl(LocEMSPoint.K)
            End With

        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "Convert_POINTToVWFeature", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return LocNewVWFeature
    End Function

    ''' <summary>
    ''' Looks for points whose labels end in BA_01, BH_01 or BK_01 and checks the points that follow
    ''' them in IPCommands. When the needed neighbours are found, it builds a VWContourPoint from
    ''' them and inserts it into IPCommands just before the starting point. The caller sees the
    ''' result through the changes to LocPlan.IPCommands. Feature details come from the shared
    ''' i_Features, looked up by label.
    ''' </summary>
    Public Shared Function Convert_PerimeterPoints_To_VWContourPoint(ByRef LocPlan As EMSIPlan) As Boolean
        Dim bRck As Boolean = False
        Try
            'Wenn 4 Punkte für den selben PLANE linear hinereinander folgen
            'Dann diese zu einem Kontur Punkt umwandel (TELRILIN)

            For Each planobj In LocPlan
                'nach Funktionspunkt (Feature) suchen
                If planobj.IType = ENUM_TYPE.POINT Then
                    ' Only point commands get here, so the cast to a point holds.
                    Dim LocFeaturePoint = CType(planobj, EMSIPlanFeatPOINT)
                    ' Only the last five characters of the label are compared, so labels shorter
                    ' than five characters are skipped. For example, P12BA_01 gives the suffix
                    ' BA_01.
                    If LocFeaturePoint.Label.Length < 5 Then Continue For
                    'nach Funktionspunkt (Feature) suchen, der BA_01 im Namen hat
                    Select Case LocFeaturePoint.Label.Substring(LocFeaturePoint.Label.Length - 5, 5)
                        Case "BA_01"
                            Dim BA_01_FeaturePoint = LocFeaturePoint
                            ' The index is looked up again on each pass. Because earlier inserts
                            ' shift later entries in IPCommands, the neighbours are always counted
                            ' from the point's current position.
                            Dim Index_BA_01_FeaturePoint = LocPlan.IPCommands.IndexOf(planobj)
                            Dim BH_01_FeaturePoint = LocPlan.FindPointByIndex(Index_BA_01_FeaturePoint + 1)
                            Dim BK_01_FeaturePoint = LocPlan.FindPointByIndex(Index_BA_01_FeaturePoint + 2)
                            Dim DimCircleFeaturePoint = LocPlan.FindPointByIndex(Index_BA_01_FeaturePoint + 3)
                            ' All four points must be present, in the order BA_01, then the next
                            ' three points, or no contour point is made for this BA_01.
                            If Not BA_01_FeaturePoint Is Nothing AndAlso Not BH_01_FeaturePoint Is Nothing AndAlso Not BK_01_FeaturePoint Is Nothing AndAlso Not DimCircleFeaturePoint Is Nothing Then
                                'Create a new VWContourPoint
                                Dim LocNewVWContourPoint As New VWContourPoint
                                'PPP1 PPP2 DP1 DP2
                                'BA_01 BH_01Feat BK_01 DimCircleFeat
                                Dim BA_01_EMSPlanFeature = CType(i_Features.FindByID(BA_01_FeaturePoint.Label), EMSIPlanFeature)
                                ' PPP1 and PPP2 come from BA_01 and the point after it. DP1 and
                                ' DP2 come from the next two points. Each point's plan feature is
                                ' found by its label in i_Features.
                                LocNewVWContourPoint.PPP1 = EMSIPlan.Convert_EMSPlanFeature_To_VWFeature(BA_01_EMSPlanFeature, LocPlan, BA_01_FeaturePoint)
                                Dim BH_01_EMSPlanFeature = CType(i_Features.FindByID(BH_01_FeaturePoint.Label), EMSIPlanFeature)
                                LocNewVWContourPoint.PPP2 = EMSIPlan.Convert_EMSPlanFeature_To_VWFeature(BH_01_EMSPlanFeature, LocPlan, BH_01_FeaturePoint)
                                Dim BK_01_EMSPlanFeature = CType(i_Features.FindByID(BK_01_FeaturePoint.Label), EMSIPlanFeature)
                                LocNewVWContourPoint.DP1 = EMSIPlan.Convert_EMSPlanFeature_To_VWFeature(BK_01_EMSPlanFeature, LocPlan, BK_01_FeaturePoint)
                                Dim DimCircleEMSPlanFeature = CType(i_Features.FindByID(DimCircleFeaturePoint.Label), EMSIPlanFeature)
                                LocNewVWContourPoint.DP2 = EMSIPlan.Convert_EMSPlanFeature_To_VWFeature(DimCircleEMSPlanFeature, LocPlan, DimCircleFeaturePoint)
                                ' The contour point takes its ID from the third point in the group
                                ' (DP1). Inserting at the BA_01 index puts the contour point ahead
                                ' of all four points it was built from.
                                LocNewVWContourPoint.ID = LocNewVWContourPoint.DP1.ID
                                'Insert a new VWContourPoint to LocIPCommands
                                LocPlan.IPCommands.Insert(Index_BA_01_FeaturePoint, LocNewVWContourPoint)
                                ' The shared TELRILIN defaults supply one thickness for the
                                ' contour point and for each of its parts.
                                LocNewVWContourPoint.ActlThickness = i_DefaultParams_TELRILIN.Thickness
                                LocNewVWContourPoint.PPP1.ActlThickness = i_DefaultParams_TELRILIN.Thickness
                                LocNewVWContourPoint.PPP2.ActlThickness = i_DefaultParams_TELRILIN.Thickness
                                LocNewVWContourPoint.DP1.ActlThickness = i_DefaultParams_TELRILIN.Thickness
                                LocNewVWContourPoint.DP2.ActlThickness = i_DefaultParams_TELRILIN.Thickness
                            End If
                        ' The BH_01 pattern needs only the next two points. The third and fourth
                        ' following points are optional extras that become DP3 and DP4.
                        Case "BH_01"
                            Dim BH_01_FeaturePoint = LocFeaturePoint
                            Dim Index_BH_01_FeaturePoint = LocPlan.IPCommands.IndexOf(planobj)
                            Dim BK_01_FeaturePoint = LocPlan.FindPointByIndex(Index_BH_01_FeaturePoint + 1)
                            Dim DimCircleFeaturePoint = LocPlan.FindPointByIndex(Index_BH_01_FeaturePoint + 2)
                            Dim BA_01_FeaturePoint = LocPlan.FindPointByIndex(Index_BH_01_FeaturePoint + 3)
                            Dim DimPlaneFeaturePoint = LocPlan.FindPointByIndex(Index_BH_01_FeaturePoint + 4)
                            ' Without the two required neighbours, this point is skipped and
                            ' nothing is inserted.
                            If BK_01_FeaturePoint Is Nothing OrElse DimCircleFeaturePoint Is Nothing Then Continue For
                            Dim EMSPlanFeature_BH_01 = CType(i_Features.FindByID(BH_01_FeaturePoint.Label), EMSIPlanFeature)
                            Dim EMSPlanFeature_DimCircle = CType(i_Features.FindByID(DimCircleFeaturePoint.Label), EMSIPlanFeature)
                            Dim EMSPlanFeature_BK_01 = CType(i_Features.FindByID(BK_01_FeaturePoint.Label), EMSIPlanFeature)
                            If Not EMSPlanFeature_BK_01.LocationDimension Is Nothing Then
                                Dim RefFeature = EMSPlanFeature_BK_01.LocationDimension.ReferenceFeature
                            End If
                            ' A clone of the BK_01 feature with its location dimension removed is
                            ' used for PPP2, and the original with its location dimension is used
                            ' for DP2. This lets one physical point fill both roles.
                            Dim EMSPlanFeature_BK_01_Without_LocationDimension = CType(EMSPlanFeature_BK_01.Clone(), EMSIPlanFeature)
                            EMSPlanFeature_BK_01_Without_LocationDimension.LocationDimension = Nothing
                            If Not BH_01_FeaturePoint Is Nothing AndAlso Not BK_01_FeaturePoint Is Nothing AndAlso Not DimCircleFeaturePoint Is Nothing Then
                                'Create a new VWContourPoint
                                Dim LocNewVWContourPoint As New VWContourPoint
                                'Insert a new VWContourPoint to LocIPCommands
                                LocPlan.IPCommands.Insert(Index_BH_01_FeaturePoint, LocNewVWContourPoint)
                                LocNewVWContourPoint.PPP1 = EMSIPlan.Convert_EMSPlanFeature_To_VWFeature(EMSPlanFeature_BH_01, LocPlan, BH_01_FeaturePoint)
                                ' PPP2 is converted without a plan point, so only the cloned
                                ' feature data is used for it.
                                LocNewVWContourPoint.PPP2 = EMSIPlan.Convert_EMSPlanFeature_To_VWFeature(EMSPlanFeature_BK_01_Without_LocationDimension, LocPlan, Nothing)
                                LocNewVWContourPoint.DP1 = EMSIPlan.Convert_EMSPlanFeature_To_VWFeature(EMSPlanFeature_DimCircle, LocPlan, DimCircleFeaturePoint)
                                ' The ID is taken from DP1, which here is the circle point two
                                ' positions after BH_01.
                                LocNewVWContourPoint.ID = LocNewVWContourPoint.DP1.ID
                                LocNewVWContourPoint.DP2 = EMSIPlan.Convert_EMSPlanFeature_To_VWFeature(EMSPlanFeature_BK_01, LocPlan, BK_01_FeaturePoint)
                                LocNewVWContourPoint.ActlThickness = i_DefaultParams_TELRILIN.Thickness
                                LocNewVWContourPoint.PPP1.ActlThickness = i_DefaultParams_TELRILIN.Thickness
                                LocNewVWContourPoint.PPP2.ActlThickness = i_DefaultParams_TELRILIN.Thickness
                                LocNewVWContourPoint.DP1.ActlThickness = i_DefaultParams_TELRILIN.Thickness
                                LocNewVWContourPoint.DP2.ActlThickness = i_DefaultParams_TELRILIN.Thickness

                                ' DP4 is added only when DP3 is, so a fourth following point
                                ' without a third is never used.
                                If Not BA_01_FeaturePoint Is Nothing Then
                                    Dim DP3_EMSPlanFeature = CType(i_Features.FindByID(BA_01_FeaturePoint.Label), EMSIPlanFeature)
                                    LocNewVWContourPoint.DP3 = EMSIPlan.Convert_EMSPlanFeature_To_VWFeature(DP3_EMSPlanFeature, LocPlan, BA_01_FeaturePoint)
                                    LocNewVWContourPoint.DP3.ActlThickness = i_DefaultParams_TELRILIN.Thickness
                                    If Not DimPlaneFeaturePoint Is Nothing Then
                                        Dim DP4_EMSPlanFeature = CType(i_Features.FindByID(DimPlaneFeaturePoint.Label), EMSIPlanFeature)
                                        LocNewVWContourPoint.DP4 = EMSIPlan.Convert_EMSPlanFeature_To_VWFeature(DP4_EMSPlanFeature, LocPlan, DimPlaneFeaturePoint)
                                        LocNewVWContourPoint.DP4.ActlThickness = i_DefaultParams_TELRILIN.Thickness
                                    End If
                                End If
                            End If
                        ' The BK_01 pattern uses the next two points and sets PPP1, DP1 and DP2.
                        ' PPP2, DP3 and DP4 are left unset.
                        Case "BK_01"
                            Dim BK_01_FeaturePoint = LocFeaturePoint
                            Dim Index_BK_01_FeaturePoint = LocPlan.IPCommands.IndexOf(planobj)
                            Dim BH_01_FeaturePoint = LocPlan.FindPointByIndex(Index_BK_01_FeaturePoint + 1)
                            Dim BA_01_FeaturePoint = LocPlan.FindPointByIndex(Index_BK_01_FeaturePoint + 2)
                            If Not BK_01_FeaturePoint Is Nothing AndAlso Not BA_01_FeaturePoint Is Nothing AndAlso Not BH_01_FeaturePoint Is Nothing Then
                                'Create a new VWContourPoint
                                Dim LocNewVWContourPoint As New VWContourPoint
                                'Insert a new VWContourPoint to LocIPCommands
                                LocPlan.IPCommands.Insert(Index_BK_01_FeaturePoint, LocNewVWContourPoint)
                                Dim PPP1_EMSPlanFeature = CType(i_Features.FindByID(BK_01_FeaturePoint.Label), EMSIPlanFeature)
                                LocNewVWContourPoint.PPP1 = EMSIPlan.Convert_EMSPlanFeature_To_VWFeature(PPP1_EMSPlanFeature, LocPlan, BK_01_FeaturePoint)
                                Dim DP1_EMSPlanFeature = CType(i_Features.FindByID(BA_01_FeaturePoint.Label), EMSIPlanFeature)
                                ' DP1 comes from the second following point and DP2 from the
                                ' first, so the order of the parts differs from the order in
                                ' IPCommands.
                                LocNewVWContourPoint.DP1 = EMSIPlan.Convert_EMSPlanFeature_To_VWFeature(DP1_EMSPlanFeature, LocPlan, BA_01_FeaturePoint)
                                Dim DP2_EMSPlanFeature = CType(i_Features.FindByID(BH_01_FeaturePoint.Label), EMSIPlanFeature)
                                LocNewVWContourPoint.DP2 = EMSIPlan.Convert_EMSPlanFeature_To_VWFeature(DP2_EMSPlanFeature, LocPlan, BH_01_FeaturePoint)
                                ' As in the other patterns, the ID is taken from DP1, which here
                                ' is the point two positions after BK_01.
                                LocNewVWContourPoint.ID = LocNewVWContourPoint.DP1.ID
                                LocNewVWContourPoint.ActlThickness = i_DefaultParams_TELRILIN.Thickness
                                LocNewVWContourPoint.PPP1.ActlThickness = i_DefaultParams_TELRILIN.Thickness
                                LocNewVWContourPoint.DP1.ActlThickness = i_DefaultParams_TELRILIN.Thickness
                                LocNewVWContourPoint.DP2.ActlThickness = i_DefaultParams_TELRILIN.Thickness
                            End If
                    End Select
                End If
            Next

        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "Convert_PerimeterPoints_To_VWContourPoint", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        ' The flag is returned unchanged from its starting value of False.
        Return bRck
    End Function
End Class
