' Writes an EMSIPlan command list to an open stream, either as semicolon-terminated IP text lines
' (FEAT/, CFEAT/, LOCATION/, DISTANCE/, ending with ENDIP;) or, for EnumFileType.CSV, through the
' CSV helper writers. Before anything is written, each command whose IType is EDGEPOINT is
' replaced in IPCommands by a VWContourPoint built from three offset points and a newly allocated
' label number. Perimeter, pierce and hole features are then converted to their VW types. Each
' command may be mirrored and MTA-converted in place, then dispatched by type name to the matching
' writer. The shared counters i_TGCount and i_MSTCount, the shared defaults and i_Features carry
' state between this method and the writers it calls.
Option Explicit On

Imports Common.SerializableCommentClasses
Imports Common.Math.WAI.Structures
Imports IXVANOR.CommonEnumerations
Imports System.Xml.Serialization
Imports System.Collections.ObjectModel


Partial Public Class EMSIPlan
    Inherits ObservableCollection(Of IPlanCommand)
    Implements ICloneable

#Region "Methods"
    ' ***********************************************
    ' Method: IPSerializeToFile 
    ' ***********************************************
    Public Shared Sub IPSerializeToFile(ByRef locIPWriter As IO.StreamWriter,
                                        ByRef locPlan As EMSIPlan,
                                        DefaultParams_TELRILIN As ProcessINSFile.oAllDefaults_TELRILIN,
                                        Optional WriteFileType As EnumFileType = EnumFileType.IP,
                                        Optional ByVal HasCSVFileT1CommentLine As Boolean = True,
                                        Optional ByVal IsMirrorEnabled As Boolean = False)
        ' WriteFileType selects IP text or CSV output, HasCSVFileT1CommentLine is passed on to the
        ' TXT-line writer, and IsMirrorEnabled mirrors every command before it is written.
        ' locIPWriter is ByRef: the Finally block flushes and closes it, then sets the caller's
        ' variable to Nothing, so the caller cannot reuse the writer after this call. locPlan is
        ' changed in place, because edge points are replaced and later conversions and mirroring
        ' rewrite its commands.
        Dim locPPPFeaturesList As List(Of EMSIPlanFeatPOINT)
        Dim locPDIFeaturesList As List(Of EMSIPlanFeatPOINT)
        Dim locPRKFeaturesList As List(Of EMSIPlanFeatPOINT)
        Dim locLabelList As List(Of Integer)
        Dim locPPPList As List(Of String)
        Dim locMSTList As List(Of Integer)

        Dim loc_Plan_T1_Comment As ProcessINSFile.CSV_TG
        Dim locPDIList As List(Of String)

        ' Holds the label number chosen for the current edge point's new contour label. Only the
        ' search loop inside the EDGEPOINT branch assigns it.
        Dim i_selected_MSL As Integer
        ' Collects every label number handed out to a contour point during this call. The search
        ' loop checks this list, so two edge points never get the same new number.
        Dim loc_List_CSV_FileT1_TG As List(Of Integer)
        ' Starts with every numeric label number found in the plan and grows as new numbers are
        ' allocated. A number in this list is never chosen again.
        Dim loc_List_Used_LabelNumbers As List(Of Integer)
        Dim locLabelNumber As String

        Try
            ' These are shared fields, not locals, so every call starts the TG count at 0 and the
            ' MST count at 1. The writer methods below receive them and the LOCATION branch
            ' increments i_TGCount.
            i_TGCount = 0
            i_MSTCount = 1
            ' Stored in a shared field so that the CSV writers and VW Write_ToCSVFile calls, which
            ' all take i_DefaultParams_TELRILIN, see the defaults for this call.
            i_DefaultParams_TELRILIN = DefaultParams_TELRILIN

            'enthält kein T1 -Kommentar, ist aber in CSV-Datei kein Fehler --> Kontrollvariable auf true setzen, damit im T1-Kommentar nixdavor gesetzt wird-oder-wenn als IP-Datei ausgegeben wird
            i_DefaultParams_TELRILIN.IsT1WrittenToTheCSVFile = HasCSVFileT1CommentLine
            ' F3 gives three decimals in the current culture, e.g. a thickness of 1.5 becomes
            ' "1.500".
            i_sThickness = i_DefaultParams_TELRILIN.Thickness.ToString("F3")

            locPPPFeaturesList = New List(Of EMSIPlanFeatPOINT)
            locPDIFeaturesList = New List(Of EMSIPlanFeatPOINT)
            locPRKFeaturesList = New List(Of EMSIPlanFeatPOINT)
            locMSTList = New List(Of Integer)

            ' The shared _IPlan collection is emptied at the start of every serialization.
            _IPlan.Clear()

            locPPPList = New List(Of String)
            locLabelList = New List(Of Integer)
            ' Stays Nothing for the whole method and is handed as such to every
            ' WriteTGLinesToCSVFile call.
            loc_Plan_T1_Comment = Nothing
            locPDIList = New List(Of String)
            loc_List_CSV_FileT1_TG = New List(Of Integer)

            loc_List_Used_LabelNumbers = New List(Of Integer)

            Dim IPCom As IPlanCommand
            ' First pass: record label numbers already in use. Characters 5 to 8 of ILabel are
            ' read as the number, e.g. a label whose characters 5 to 8 are "0042" adds 42. A label
            ' shorter than nine characters, or with non-digits there, throws and is skipped by the
            ' empty Catch, so it reserves nothing.
            For Each IPCom In locPlan
                Try
                    locLabelNumber = IPCom.ILabel.Substring(5, 4)
                    loc_List_Used_LabelNumbers.Add(CInt(locLabelNumber))
                Catch ex As Exception
                End Try
            Next

            ' Second pass: each EDGEPOINT is replaced by a VWContourPoint. Commands of any other
            ' IType fall through the Select unchanged.
            For Each IPCom In locPlan

                Select Case IPCom.IType
                    Case ENUM_TYPE.EDGEPOINT
                        ' TryCast gives Nothing if a command reports EDGEPOINT but is another
                        ' class. The next member access then throws, and the outer Catch ends the
                        ' whole write.
                        Dim locFeatEdgePoint As EMSIPlanFeatEDGEPOINT = TryCast(IPCom, EMSIPlanFeatEDGEPOINT)

                        '1. search label in the Planfeatures
                        Dim locPlanFeature As EMSIPlanFeature = DirectCast(i_Features.FindByID(locFeatEdgePoint.Label), EMSIPlanFeature)
                        Dim locMessPunktNummer As String = String.Empty
                        Dim locStr0 As String = String.Empty
                        Try
                            ' The measuring point number normally sits at characters 5 to 8 of the
                            ' label.
                            locMessPunktNummer = locFeatEdgePoint.Label.Substring(5, 4)
                        Catch ex As Exception
                            ' Fallback for labels too short for the fixed position: every
                            ' non-digit character is counted, and that many leading characters are
                            ' dropped. For a label such as "PT42", locStr0 is "PT" (length 2) and
                            ' the number is "42". CInt below needs the result to be numeric.
                            For Each ch As Char In locFeatEdgePoint.Label
                                If Not Char.IsDigit(ch) Then
                                    locStr0 = locStr0 & ch
                                End If
                            Next
                            locMessPunktNummer = locFeatEdgePoint.Label.Substring(locStr0.Length, locFeatEdgePoint.Label.Length - locStr0.Length)
                        End Try

                        Dim str_Ausgangspunkt As String = String.Empty
                        Try
                            ' Character 11 of the label is read as the start point axis letter. A
                            ' label with fewer than twelve characters leaves it empty.
                            str_Ausgangspunkt = locFeatEdgePoint.Label.Substring(11, 1)
                        Catch ex As Exception
                        End Try

                        'GET new Values, move this feature with and offset from IJK = -1 to the location where the probing Part is
                        Dim x_IJK_Minus_1 As Double = locFeatEdgePoint.X - DefaultParams_TELRILIN.BK.TELRILIN_OFFSET_PROBING_PT * CDbl(locFeatEdgePoint.I)
                        ' Each coordinate moves back along IJK by TELRILIN_OFFSET_PROBING_PT. For
                        ' example, X=100, I=1 and an offset of 2 give 98.
                        Dim y_IJK_Minus_1 As Double = locFeatEdgePoint.Y - DefaultParams_TELRILIN.BK.TELRILIN_OFFSET_PROBING_PT * CDbl(locFeatEdgePoint.J)
                        Dim z_IJK_Minus_1 As Double = locFeatEdgePoint.Z - DefaultParams_TELRILIN.BK.TELRILIN_OFFSET_PROBING_PT * CDbl(locFeatEdgePoint.K)

                        ' This surface point keeps the edge point's label and I2, J2, K2 as its
                        ' vector, and its coordinates are written with three decimals. For the
                        ' example above, X becomes "98.000".
                        Dim L_TELRILINDruckpunktOBerflächenpunkt As New EMSIPlanFeatPOINT(locFeatEdgePoint.Label, x_IJK_Minus_1.ToString("F3"), y_IJK_Minus_1.ToString("F3"), z_IJK_Minus_1.ToString("F3"), locFeatEdgePoint.I2, locFeatEdgePoint.J2, locFeatEdgePoint.K2, "0")
                        L_TELRILINDruckpunktOBerflächenpunkt.Layer = locFeatEdgePoint.Layer

                        ' The level axis for the label's character 11 is derived from the
                        ' secondary vector I2, J2, K2. The conversion for the new contour label
                        ' further down uses IJK instead.
                        Dim pcdAxis As PCDLRN.ENUM_AXIS_TYPE = Vektor3.GetPCDLevelAxisForVW(New Vektor3(locFeatEdgePoint.I2, locFeatEdgePoint.J2, locFeatEdgePoint.K2), False)
                        ' The character at index 11 is replaced by a converted axis name only
                        ' when a location dimension exists and has an axis list.
                        ' Otherwise the original character stays.
                        Dim str_Ausgangspunkt_AxisName As String = str_Ausgangspunkt
                        If locPlanFeature.LocationDimension IsNot Nothing Then
                            If locPlanFeature.LocationDimension.DimensionAxisList IsNot Nothing Then
                                str_Ausgangspunkt_AxisName = Convert_ERule(str_Ausgangspunkt, pcdAxis, locPlanFeature.LocationDimension.DimensionAxisList)
                            End If
                        End If
                        ' Remove(11, 1) needs a label of at least twelve characters. A shorter
                        ' label throws and ends the write through the outer Catch.
                        Dim locStr1 As String = L_TELRILINDruckpunktOBerflächenpunkt.Label.Remove(11, 1)
                        L_TELRILINDruckpunktOBerflächenpunkt.Label = locStr1.Insert(11, str_Ausgangspunkt_AxisName)


                        ' Starts as the raw character 11 and is converted with the IJK-based axis.
                        ' Only this value goes into the new contour label. The I2, J2, K2-based
                        ' name goes into the surface point's label.
                        Dim str_Level_AxisName As String = str_Ausgangspunkt
                        Dim pcdAxis1 As PCDLRN.ENUM_AXIS_TYPE = Vektor3.GetPCDLevelAxisForVW(New Vektor3(locFeatEdgePoint.I, locFeatEdgePoint.J, locFeatEdgePoint.K), False)
                        If locPlanFeature.LocationDimension IsNot Nothing Then
                            If locPlanFeature.LocationDimension.DimensionAxisList IsNot Nothing Then
                                str_Level_AxisName = Convert_ERule(str_Ausgangspunkt, pcdAxis1, locPlanFeature.LocationDimension.DimensionAxisList)
                            End If
                        End If

                        'Prüfschrittnummer
                        Dim locStichRichtung As String = Common.ProcessINSFile.EMSIPlan.Get_Antastrichtung_11teStelle(locFeatEdgePoint.I, locFeatEdgePoint.J, locFeatEdgePoint.K)

                        ' Searches upward from the edge point's own number plus one for the first
                        ' number that is not in locLabelList, not already handed out in this call
                        ' and not used anywhere in the plan. For example, with number 12 and used
                        ' numbers {12, 13}, 13 is skipped and 14 is chosen and recorded in both
                        ' lists. If nothing up to 9999 is free, i_selected_MSL keeps the last
                        ' candidate it was assigned.
                        For i_Index As Integer = CInt(locMessPunktNummer) + 1 To 9999
                            If locLabelList.IndexOf(i_Index) = -1 Then
                                If loc_List_CSV_FileT1_TG.IndexOf(i_Index) = -1 Then
                                    i_selected_MSL = i_Index
                                    If loc_List_Used_LabelNumbers.IndexOf(i_selected_MSL) = -1 Then
                                        loc_List_Used_LabelNumbers.Add(i_Index)
                                        loc_List_CSV_FileT1_TG.Add(i_Index)
                                        Exit For
                                    End If
                                End If
                            End If
                        Next

                        ' New label: characters 0 to 4 of the original, the chosen number padded
                        ' to four digits (14 becomes "0014"), character 9, the probing direction
                        ' from IJK, the converted level axis name, and the original's last two
                        ' characters. The original label must have at least ten characters for the
                        ' Substring calls.
                        Dim locPPPLabelstring As String = locFeatEdgePoint.Label.Substring(0, 5) & String.Format("{0:0000}", i_selected_MSL) & locFeatEdgePoint.Label.Substring(9, 1) & locStichRichtung & str_Level_AxisName & locFeatEdgePoint.Label.Substring(locFeatEdgePoint.Label.Length - 2, 2)

                        'EMSIPlanPOINT der PDI eintragen
                        x_IJK_Minus_1 = locFeatEdgePoint.X - DefaultParams_TELRILIN.BK.TELRILIN_DIST_PRE_PROBING_PT_BK * CDbl(locFeatEdgePoint.I2)
                        ' The PDI point sits TELRILIN_DIST_PRE_PROBING_PT_BK back along I2, J2, K2,
                        ' but carries IJK as its vector.
                        y_IJK_Minus_1 = locFeatEdgePoint.Y - DefaultParams_TELRILIN.BK.TELRILIN_DIST_PRE_PROBING_PT_BK * CDbl(locFeatEdgePoint.J2)
                        z_IJK_Minus_1 = locFeatEdgePoint.Z - DefaultParams_TELRILIN.BK.TELRILIN_DIST_PRE_PROBING_PT_BK * CDbl(locFeatEdgePoint.K2)
                        ' The PDI point takes the new label plus "_01". This keeps it distinct
                        ' from the form point, which carries the bare new label.
                        Dim L_TELRILIN_PDI As New EMSIPlanFeatPOINT(locPPPLabelstring & "_01", x_IJK_Minus_1.ToString("F3"), y_IJK_Minus_1.ToString("F3"), z_IJK_Minus_1.ToString("F3"), locFeatEdgePoint.I, locFeatEdgePoint.J, locFeatEdgePoint.K, "0")
                        L_TELRILIN_PDI.Layer = locFeatEdgePoint.Layer

                        ''EMSIPlanPOINT der PLV Punkt Label kommt von obendrüber
                        x_IJK_Minus_1 = locFeatEdgePoint.X - DefaultParams_TELRILIN.BK.TELRILIN_DIST_FORM_PT_BK * CDbl(locFeatEdgePoint.I2)
                        ' The form point uses the same construction as the PDI point, with
                        ' distance TELRILIN_DIST_FORM_PT_BK.
                        y_IJK_Minus_1 = locFeatEdgePoint.Y - DefaultParams_TELRILIN.BK.TELRILIN_DIST_FORM_PT_BK * CDbl(locFeatEdgePoint.J2)
                        z_IJK_Minus_1 = locFeatEdgePoint.Z - DefaultParams_TELRILIN.BK.TELRILIN_DIST_FORM_PT_BK * CDbl(locFeatEdgePoint.K2)
                        ' The form point takes the new label unchanged, so its label becomes the
                        ' contour point's ID further down through DP1.
                        Dim L_TELRILIN_FormPunkt As New EMSIPlanFeatPOINT(locPPPLabelstring, x_IJK_Minus_1.ToString("F3"), y_IJK_Minus_1.ToString("F3"), z_IJK_Minus_1.ToString("F3"), locFeatEdgePoint.I, locFeatEdgePoint.J, locFeatEdgePoint.K, "0")
                        L_TELRILIN_FormPunkt.Layer = locFeatEdgePoint.Layer

                        'get index of this feature in the command list 
                        Dim locListInd As Integer = locPlan.IPCommands.IndexOf(locFeatEdgePoint)

                        'create PlanFeature for Points
                        'create the corresponding MPL and MP 
                        Dim locFeatMPL_FormPt1 As New EMSIPlanFeature(L_TELRILIN_FormPunkt.Label, "POINT", L_TELRILIN_FormPunkt)
                        ' The role name marks this feature as the contour point's form point for
                        ' later processing.
                        locFeatMPL_FormPt1.RoleName = "TELRILIN_FORM_PT1"

                        If locPlanFeature.LocationDimension IsNot Nothing Then
                            If locPlanFeature.LocationDimension.DimensionAxisList IsNot Nothing Then
                                For Each locDIMAxis As EMSIPlanDimensionAxis In locPlanFeature.LocationDimension.DimensionAxisList
                                    If locDIMAxis.Axis = "S" OrElse locDIMAxis.Axis = "RS" Then
                                        ' The copy is made only when the parent dimension has an
                                        ' "S" or "RS" axis. A deep copy lets the tolerance edits
                                        ' below change the form point without touching the parent
                                        ' feature's dimension.
                                        locFeatMPL_FormPt1.LocationDimension = TryCast(Common.ProcessINSFile.Serialization.ADObjectCloner.DeepCopy(locPlanFeature.LocationDimension), EMSIPlanDimensionLOCATION)
                                    End If
                                Next
                            End If
                        End If
                        ' Copies the lateral tolerance onto the "RT" axis. "RS" is preferred and
                        ' "S" is used when there is no "RS". For example, with only S (0.5, -0.5)
                        ' and RT (1, -1), RT becomes 0.5 and -0.5. If RT is missing, a new RT axis
                        ' with these tolerances is appended.
                        If locFeatMPL_FormPt1.LocationDimension IsNot Nothing Then
                            'Rechts
                            Dim locDimAxis_KL As EMSIPlanDimensionAxis = GetSelectedDimensionAxis("RT", locFeatMPL_FormPt1.LocationDimension.DimensionAxisList)
                            'Rechts-Süd
                            Dim locDimAxis_KLS As EMSIPlanDimensionAxis = GetSelectedDimensionAxis("RS", locFeatMPL_FormPt1.LocationDimension.DimensionAxisList)
                            'Süd
                            Dim locDimAxis_KS As EMSIPlanDimensionAxis = GetSelectedDimensionAxis("S", locFeatMPL_FormPt1.LocationDimension.DimensionAxisList)
                            'hole die Toleranz
                            If locDimAxis_KLS Is Nothing And locDimAxis_KS IsNot Nothing Then
                                locDimAxis_KLS = locDimAxis_KS
                            End If
                            If locDimAxis_KL Is Nothing Then
                                ' locDimAxis_KLS is never Nothing here, because the copied
                                ' dimension exists only when an S or RS axis was found, and S
                                ' fills in for a missing RS.
                                locDimAxis_KL = New EMSIPlanDimensionAxis("RT", locDimAxis_KLS.UTol, locDimAxis_KLS.LTol)
                                locFeatMPL_FormPt1.LocationDimension.DimensionAxisList.Add(locDimAxis_KL)
                            Else
                                Dim ind As Integer = locFeatMPL_FormPt1.LocationDimension.DimensionAxisList.IndexOf(locDimAxis_KL)
                                locFeatMPL_FormPt1.LocationDimension.DimensionAxisList.Item(ind).LTol = locDimAxis_KLS.LTol
                                locFeatMPL_FormPt1.LocationDimension.DimensionAxisList.Item(ind).UTol = locDimAxis_KLS.UTol
                            End If
                        End If
                        ' The layer check flag of all three new features follows the parent edge
                        ' point's feature.
                        locFeatMPL_FormPt1.IsCheckedForLayer = locPlanFeature.IsCheckedForLayer

                        ' The PDI feature gets no location dimension. Only the form point and
                        ' surface point features carry tolerances.
                        Dim loc_PPP1 As New EMSIPlanFeature(L_TELRILIN_PDI.Label, "POINT", L_TELRILIN_PDI)

                        'get IsCheckedForLayer from the parent feature
                        loc_PPP1.IsCheckedForLayer = locPlanFeature.IsCheckedForLayer

                        Dim loc_DP2 As New EMSIPlanFeature(L_TELRILINDruckpunktOBerflächenpunkt.Label, "POINT", L_TELRILINDruckpunktOBerflächenpunkt)
                        ' The surface point feature takes the parent's location dimension object
                        ' as it stands, without the RT adjustment made for the form point.
                        loc_DP2.LocationDimension = locPlanFeature.LocationDimension

                        'get IsCheckedForLayer from the parent feature
                        loc_DP2.IsCheckedForLayer = locPlanFeature.IsCheckedForLayer

                        ''Create TELRILIN and add to the Command list
                        'This will automatically convert the MELLETOR M to PCD Elements
                        Dim loc_VWContourPoint As New VWContourPoint

                        ' The contour point goes in at the edge point's index, and the edge point
                        ' is removed after its features are set, so the contour point takes over
                        ' the edge point's place in the command order.
                        locPlan.IPCommands.Insert(locListInd, loc_VWContourPoint)

                        ' The PDI feature becomes PPP1, the form point becomes DP1 and the surface
                        ' point becomes DP2. Each is converted with its matching point so the VW
                        ' feature gets the computed coordinates.
                        loc_VWContourPoint.PPP1 = Convert_EMSPlanFeature_To_VWFeature(loc_PPP1, locPlan, L_TELRILIN_PDI)
                        loc_VWContourPoint.DP1 = Convert_EMSPlanFeature_To_VWFeature(locFeatMPL_FormPt1, locPlan, L_TELRILIN_FormPunkt)
                        ' DP1's T1 text is "MP " followed by the form point's new label, and T3
                        ' marks it as the form point.
                        loc_VWContourPoint.DP1.T1 = "MP " & locFeatMPL_FormPt1.Label
                        loc_VWContourPoint.DP1.T3 = "FORM_PT1"

                        loc_VWContourPoint.DP2 = Convert_EMSPlanFeature_To_VWFeature(loc_DP2, locPlan, L_TELRILINDruckpunktOBerflächenpunkt)
                        ' The contour point's ID is DP1's ID.
                        loc_VWContourPoint.ID = loc_VWContourPoint.DP1.ID
                        ' The contour point and all three of its members get the default thickness
                        ' from the parameters passed in.
                        loc_VWContourPoint.ActlThickness = DefaultParams_TELRILIN.Thickness

                        loc_VWContourPoint.PPP1.ActlThickness = DefaultParams_TELRILIN.Thickness
                        loc_VWContourPoint.DP1.ActlThickness = DefaultParams_TELRILIN.Thickness
                        loc_VWContourPoint.DP2.ActlThickness = DefaultParams_TELRILIN.Thickness

                        'delete the original point 
                        locPlan.IPCommands.Remove(locFeatEdgePoint)

                End Select
            Next

            'identify the VWContourPoints and convert them according to their label 
            Dim locIPPoint As EMSIPlanFeatPOINT

            'Gather the PPP and PDI Points of VWContourPoints 
            For Each locCommand As IPlanCommand In locPlan.IPCommands
                ' Gathers point members of contour points. Characters 12 and 13 of the point label
                ' sort them into the BA, BH and BK lists. A label shorter than fourteen characters
                ' throws here and ends the write.
                locIPPoint = IndentifyVWContourPoints(locCommand)
                If locIPPoint IsNot Nothing Then
                    Select Case locIPPoint.Label.Substring(12, 2)
                        Case "BA"
                            locPPPFeaturesList.Add(locIPPoint)
                        Case "BH"
                            locPDIFeaturesList.Add(locIPPoint)
                        Case "BK"
                            locPRKFeaturesList.Add(locIPPoint)
                    End Select
                End If
            Next
            ' These conversions run after the edge point replacement and before writing, in this
            ' order, so the write loop sees only the converted command types.
            Convert_PerimeterPoints_To_VWContourPoint(locPlan)
            Convert_PiercePoints_To_VWMPLochDunkelgrün(locPlan)
            Convert_IPFeatures_To_VWMPHoles(locPlan)
            Dim _type As Type


            ' Write loop. Each command is mirrored and MTA-converted in place as requested, then
            ' written according to its runtime type name.
            For Each locCommand As Object In locPlan.IPCommands

                _type = locCommand.GetType()
                Select Case "EMS_IPlannerNS." & _type.Name
                    Case "EMS_IPlannerNS.EMSIPlanFeatPOLYGON"
                End Select

                ' MirrorIt is changed from INS to CSV format or the program has detected the PC3x0 machine
                If IsMirrorEnabled Then
                    ' Mirroring changes the command itself, so locPlan holds the mirrored values
                    ' after the call.
                    MirrorIPObject(locCommand)
                End If

                ' Printing out in MTA-format for MTA-FreeCAD interface
                If WriteFileType = EnumFileType.CSV Then
                    ' Only CSV output gets the MTA conversion. IP output writes the command as it
                    ' stands after any mirroring.
                    ConvertIPObjectToMTAFormat(locCommand)
                End If

                ' Commands are matched by type name as a string (under the plan's old namespace prefix). A type with no Case
                ' here, or a renamed class, is passed over and writes nothing to
                ' the file.
                Select Case "EMS_IPlannerNS." & _type.Name
                    ' VW command types are written by their own Write_ToCSVFile whatever
                    ' WriteFileType is. They receive the shared counters and a new oCSVSettings
                    ' each time, and the last argument is Nothing.
                    Case "EMS_IPlannerNS.VW_CA"
                        Dim loc_Ca As VW_CA = TryCast(locCommand, VW_CA)
                        VW_CA.Write_ToCSVFile(locIPWriter, i_DefaultParams_TELRILIN, loc_Ca, i_TGCount, i_MSTCount, New oCSVSettings, Nothing)
                    Case "EMS_IPlannerNS.VW_CB"
                        Dim loc_Cb As VW_CB = TryCast(locCommand, VW_CB)
                        VW_CB.Write_ToCSVFile(locIPWriter, i_DefaultParams_TELRILIN, loc_Cb, i_TGCount, i_MSTCount, New oCSVSettings, Nothing)
                    Case "EMS_IPlannerNS.VW_DG"
                        Dim loc_DG As VW_DG = TryCast(locCommand, VW_DG)
                        ' The DG defaults are read into a local before the write, but the writer
                        ' itself takes the whole i_DefaultParams_TELRILIN.
                        Dim lCBCA As DG = i_DefaultParams_TELRILIN.DG
                        VW_DG.Write_ToCSVFile(locIPWriter, i_DefaultParams_TELRILIN, loc_DG, i_TGCount, i_MSTCount, New oCSVSettings)
                    Case "EMS_IPlannerNS.VW_GA"
                        Dim loc_GA As VW_GA = TryCast(locCommand, VW_GA)
                        ' The GA defaults are read into a local of type DG. The write call again
                        ' takes the full defaults object.
                        Dim lCBCA As DG = i_DefaultParams_TELRILIN.GA
                        VW_GA.Write_ToCSVFile(locIPWriter, i_DefaultParams_TELRILIN, loc_GA, i_TGCount, i_MSTCount, New oCSVSettings)
                    Case "EMS_IPlannerNS.VWContourPoint"
                        Dim loc_VWContourPoint As VWContourPoint = TryCast(locCommand, VWContourPoint)
                        VWContourPoint.Write_ToCSVFile(locIPWriter, i_DefaultParams_TELRILIN, loc_VWContourPoint, i_TGCount, i_MSTCount, New oCSVSettings)
                    Case "EMS_IPlannerNS.VW_Point"
                        Dim loc_VWPoint As VW_Point = TryCast(locCommand, VW_Point)
                        VW_Point.Write_ToCSVFile(locIPWriter, i_DefaultParams_TELRILIN, loc_VWPoint, i_TGCount, i_MSTCount, New oCSVSettings)
                    ' Writes the PCDIP header with the text in braces and the version, then a
                    ' fixed UNITS/MM line.
                    Case "EMS_IPlannerNS.EMSIPlanPCDIP"
                        Dim loc_IPlanPCDIP As EMSIPlanPCDIP = TryCast(locCommand, EMSIPlanPCDIP)
                        Dim locString As String = "PCDIP/" & "{" & loc_IPlanPCDIP.Text & "}" & "," & loc_IPlanPCDIP.Version & ";"
                        locIPWriter.WriteLine(locString)
                        locString = "UNITS/MM;"
                        locIPWriter.WriteLine(locString)
                    Case "EMS_IPlannerNS.EMSIPlanComment"
                        Dim locIPlanComment As EMSIPlanComment = TryCast(locCommand, EMSIPlanComment)

                        ' FILE EXTENSION
                        Dim locString As String = "COMMENT" & "/" & locIPlanComment.Type &
                                                  "," & "{" & locIPlanComment.Text & "}" & "," & locIPlanComment.ILabel
                        locString = locString & ";"
                        locIPWriter.WriteLine("" & locString)

                    Case "EMS_IPlannerNS.EMSIPlanFeatPOINT"
                        Dim locEMSIPlanFeatPOINT As EMSIPlanFeatPOINT = TryCast(locCommand, EMSIPlanFeatPOINT)

                        ' FILE EXTENSION
                        Select Case WriteFileType
                            Case EnumFileType.CSV
                                Dim locStr = String.Empty
                                ' In CSV mode every geometric feature is wrapped in a new
                                ' EMSIPlanFeature with an empty label and its type name, and
                                ' passed to WriteFeatureToCSVFile with False.
                                WriteFeatureToCSVFile(locIPWriter, New EMSIPlanFeature("", "POINT", locEMSIPlanFeatPOINT), False)
                            Case Else
                                ' The IP line lists label, XYZ and IJK, then the fixed "C(1)"
                                ' field and a semicolon, e.g. FEAT/POINT,P1,1,2,3,0,0,1,C(1); —
                                ' values are written as their string forms.
                                Dim locString As String = "FEAT/POINT" & "," & locEMSIPlanFeatPOINT.Label & "," & locEMSIPlanFeatPOINT.X & "," &
                                                          locEMSIPlanFeatPOINT.Y & "," & locEMSIPlanFeatPOINT.Z & "," & locEMSIPlanFeatPOINT.I & "," &
                                                          locEMSIPlanFeatPOINT.J & "," & locEMSIPlanFeatPOINT.K & "," & "C(1)"

                                locString = locString & ";"
                                locIPWriter.WriteLine("" & locString)
                        End Select

                    Case "EMS_IPlannerNS.EMSIPlanFeatEDGEPOINT"
                        Dim locEMSIPlanFeatEDGEPOINT As EMSIPlanFeatEDGEPOINT = TryCast(locCommand, EMSIPlanFeatEDGEPOINT)

                        ' FILE EXTENSION
                        Select Case WriteFileType
                            Case EnumFileType.CSV
                                Dim locStr = String.Empty
                                WriteFeatureToCSVFile(locIPWriter, New EMSIPlanFeature("", "EDGEPOINT", locEMSIPlanFeatEDGEPOINT), False)
                            Case Else
                                ' When any secondary vector component is unset, I2, J2 and K2 are
                                ' derived from IJK before the line is built.
                                If locEMSIPlanFeatEDGEPOINT.I2 = Nothing Or
                                    locEMSIPlanFeatEDGEPOINT.J2 = Nothing Or
                                    locEMSIPlanFeatEDGEPOINT.K2 = Nothing Then

                                    ErmittleI2J2K2FallsNichtVorhanden(locEMSIPlanFeatEDGEPOINT.I, locEMSIPlanFeatEDGEPOINT.J, locEMSIPlanFeatEDGEPOINT.K, locEMSIPlanFeatEDGEPOINT.I2, locEMSIPlanFeatEDGEPOINT.J2, locEMSIPlanFeatEDGEPOINT.K2)
                                End If

                                ' The secondary vector I2, J2, K2 comes before IJK in the
                                ' EDGEPOINT line.
                                Dim locString As String = "FEAT/EDGEPOINT" & "," & locEMSIPlanFeatEDGEPOINT.Label & "," & locEMSIPlanFeatEDGEPOINT.X & "," &
                                                          locEMSIPlanFeatEDGEPOINT.Y & "," & locEMSIPlanFeatEDGEPOINT.Z & "," & locEMSIPlanFeatEDGEPOINT.I2 & "," &
                                                          locEMSIPlanFeatEDGEPOINT.J2 & "," & locEMSIPlanFeatEDGEPOINT.K2 & "," &
                                                          locEMSIPlanFeatEDGEPOINT.I & "," & locEMSIPlanFeatEDGEPOINT.J & "," & locEMSIPlanFeatEDGEPOINT.K & "," & "C(1)"
                                locString = locString & ";"
                                locIPWriter.WriteLine("" & locString)
                        End Select

                    Case "EMS_IPlannerNS.EMSIPlanFeatLINE"
                        Dim locEMSIPlanFeatLINE As EMSIPlanFeatLINE = TryCast(locCommand, EMSIPlanFeatLINE)

                        ' FILE EXTENSION
                        Select Case WriteFileType
                            Case EnumFileType.CSV
                                Dim locStr = String.Empty
                                WriteFeatureToCSVFile(locIPWriter, New EMSIPlanFeature("", "LINE", locEMSIPlanFeatLINE), False)
                            Case Else
                                ' A LINE lists both end points (X, Y, Z and X2, Y2, Z2) before the
                                ' direction IJK.
                                Dim locString As String = "FEAT/LINE" & "," & locEMSIPlanFeatLINE.Label & "," & locEMSIPlanFeatLINE.X & "," &
                                                          locEMSIPlanFeatLINE.Y & "," & locEMSIPlanFeatLINE.Z & "," & locEMSIPlanFeatLINE.X2 & "," &
                                                          locEMSIPlanFeatLINE.Y2 & "," & locEMSIPlanFeatLINE.Z2 & "," & locEMSIPlanFeatLINE.I & "," &
                                                          locEMSIPlanFeatLINE.J & "," & locEMSIPlanFeatLINE.K & "," & "C(1)"
                                locString = locString & ";"
                                locIPWriter.WriteLine("" & locString)
                        End Select

                    Case "EMS_IPlannerNS.EMSIPlanFeatPLANE"
                        Dim locEMSIPlanFeatPLANE As EMSIPlanFeatPLANE = TryCast(locCommand, EMSIPlanFeatPLANE)

                        ' FILE EXTENSION
                        Select Case WriteFileType
                            Case EnumFileType.CSV
                                Dim locStr = String.Empty
                                WriteFeatureToCSVFile(locIPWriter, New EMSIPlanFeature("", "PLANE", locEMSIPlanFeatPLANE), False)
                            Case Else
                                Dim locString As String = "FEAT/PLANE" & "," & locEMSIPlanFeatPLANE.Label & "," & locEMSIPlanFeatPLANE.X & "," &
                                                          locEMSIPlanFeatPLANE.Y & "," & locEMSIPlanFeatPLANE.Z & "," & locEMSIPlanFeatPLANE.I & "," &
                                                          locEMSIPlanFeatPLANE.J & "," & locEMSIPlanFeatPLANE.K & "," & "C(1)"
                                locString = locString & ";"
                                locIPWriter.WriteLine("" & locString)
                        End Select

                    Case "EMS_IPlannerNS.EMSIPlanFeatCIRCLE"
                        Dim locEMSIPlanFeatCIRCLE As EMSIPlanFeatCIRCLE = TryCast(locCommand, EMSIPlanFeatCIRCLE)

                        ' FILE EXTENSION
                        Select Case WriteFileType
                            Case EnumFileType.CSV
                                Dim locStr = String.Empty
                                WriteFeatureToCSVFile(locIPWriter, New EMSIPlanFeature("", "CIRCLE", locEMSIPlanFeatCIRCLE), False)
                            Case Else
                                ' After the direction, CIRCLE adds the diameter D. SPHERE uses the
                                ' same layout.
                                Dim locString As String = "FEAT/CIRCLE" & "," & locEMSIPlanFeatCIRCLE.Label & "," & locEMSIPlanFeatCIRCLE.X & "," &
                                                          locEMSIPlanFeatCIRCLE.Y & "," & locEMSIPlanFeatCIRCLE.Z & "," & locEMSIPlanFeatCIRCLE.I & "," &
                                                          locEMSIPlanFeatCIRCLE.J & "," & locEMSIPlanFeatCIRCLE.K & "," & locEMSIPlanFeatCIRCLE.D & "," & "C(1)"
                                locString = locString & ";"
                                locIPWriter.WriteLine("" & locString)
                        End Select

                    Case "EMS_IPlannerNS.EMSIPlanFeatCYLINDER"
                        Dim locEMSIPlanFeatCYLINDER As EMSIPlanFeatCYLINDER = TryCast(locCommand, EMSIPlanFeatCYLINDER)
                        ' FILE EXTENSION
                        Select Case WriteFileType
                            Case EnumFileType.CSV
                                Dim locStr = String.Empty
                                WriteFeatureToCSVFile(locIPWriter, New EMSIPlanFeature("", "CYLINDER", locEMSIPlanFeatCYLINDER), False)
                            Case Else
                                ' After the diameter, CYLINDER adds the length L.
                                Dim locString As String = "FEAT/CYLINDER" & "," & locEMSIPlanFeatCYLINDER.Label & "," & locEMSIPlanFeatCYLINDER.X & "," &
                                                          locEMSIPlanFeatCYLINDER.Y & "," & locEMSIPlanFeatCYLINDER.Z & "," & locEMSIPlanFeatCYLINDER.I & "," &
                                                          locEMSIPlanFeatCYLINDER.J & "," & locEMSIPlanFeatCYLINDER.K & "," & locEMSIPlanFeatCYLINDER.D & "," & locEMSIPlanFeatCYLINDER.L & "," & "C(1)"
                                locString = locString & ";"
                                locIPWriter.WriteLine("" & locString)
                        End Select

                    Case "EMS_IPlannerNS.EMSIPlanFeatSPHERE"
                        Dim locEMSIPlanFeatSPHERE As EMSIPlanFeatSPHERE = TryCast(locCommand, EMSIPlanFeatSPHERE)

                        ' FILE EXTENSION
                        Select Case WriteFileType
                            Case EnumFileType.CSV
                                Dim locStr = String.Empty
                                WriteFeatureToCSVFile(locIPWriter, New EMSIPlanFeature("", "SPHERE", locEMSIPlanFeatSPHERE), False)
                            Case Else
                                Dim locString As String = "FEAT/SPHERE" & "," & locEMSIPlanFeatSPHERE.Label & "," & locEMSIPlanFeatSPHERE.X & "," &
                                                          locEMSIPlanFeatSPHERE.Y & "," & locEMSIPlanFeatSPHERE.Z & "," & locEMSIPlanFeatSPHERE.I & "," &
                                                          locEMSIPlanFeatSPHERE.J & "," & locEMSIPlanFeatSPHERE.K & "," & locEMSIPlanFeatSPHERE.D & "," & "C(1)"
                                locString = locString & ";"
                                locIPWriter.WriteLine("" & locString)
                        End Select

                    Case "EMS_IPlannerNS.EMSIPlanFeatSQSLOT"
                        Dim locEMSIPlanFeatSQSLOT As EMSIPlanFeatSQSLOT = TryCast(locCommand, EMSIPlanFeatSQSLOT)

                        ' FILE EXTENSION
                        Select Case WriteFileType
                            Case EnumFileType.CSV
                                Dim locStr = String.Empty
                                WriteFeatureToCSVFile(locIPWriter, New EMSIPlanFeature("", "SQSLOT", locEMSIPlanFeatSQSLOT), False)
                            Case Else
                                ' After both vectors, a slot adds width W and length L. RDSLOT
                                ' uses the same layout.
                                Dim locString As String = "FEAT/SQSLOT" & "," & locEMSIPlanFeatSQSLOT.Label & "," & locEMSIPlanFeatSQSLOT.X & "," &
                                                          locEMSIPlanFeatSQSLOT.Y & "," & locEMSIPlanFeatSQSLOT.Z & "," & locEMSIPlanFeatSQSLOT.I & "," &
                                                          locEMSIPlanFeatSQSLOT.J & "," & locEMSIPlanFeatSQSLOT.K & "," &
                                                          locEMSIPlanFeatSQSLOT.I2 & "," & locEMSIPlanFeatSQSLOT.J2 & "," & locEMSIPlanFeatSQSLOT.K2 & "," &
                                                          locEMSIPlanFeatSQSLOT.W & "," & locEMSIPlanFeatSQSLOT.L & "," & "C(1)"
                                locString = locString & ";"
                                locIPWriter.WriteLine("" & locString)
                        End Select

                    Case "EMS_IPlannerNS.EMSIPlanFeatRDSLOT"
                        Dim locEMSIPlanFeatRDSLOT As EMSIPlanFeatRDSLOT = TryCast(locCommand, EMSIPlanFeatRDSLOT)

                        ' FILE EXTENSION
                        Select Case WriteFileType
                            Case EnumFileType.CSV
                                Dim locStr = String.Empty
                                WriteFeatureToCSVFile(locIPWriter, New EMSIPlanFeature("", "RDSLOT", locEMSIPlanFeatRDSLOT), False)
                            Case Else
                                Dim locString As String = "FEAT/RDSLOT" & "," & locEMSIPlanFeatRDSLOT.Label & "," & locEMSIPlanFeatRDSLOT.X & "," &
                                                          locEMSIPlanFeatRDSLOT.Y & "," & locEMSIPlanFeatRDSLOT.Z & "," & locEMSIPlanFeatRDSLOT.I & "," &
                                                          locEMSIPlanFeatRDSLOT.J & "," & locEMSIPlanFeatRDSLOT.K & "," &
                                                          locEMSIPlanFeatRDSLOT.I2 & "," & locEMSIPlanFeatRDSLOT.J2 & "," & locEMSIPlanFeatRDSLOT.K2 & "," &
                                                          locEMSIPlanFeatRDSLOT.W & "," & locEMSIPlanFeatRDSLOT.L & "," & "C(1)"
                                locString = locString & ";"
                                locIPWriter.WriteLine("" & locString)
                        End Select

                    Case "EMS_IPlannerNS.EMSIPlanFeatCONE"
                        Dim locEMSIPlanFeatCONE As EMSIPlanFeatCONE = TryCast(locCommand, EMSIPlanFeatCONE)

                        ' FILE EXTENSION
                        Select Case WriteFileType
                            Case EnumFileType.CSV
                                Dim locStr = String.Empty
                                WriteFeatureToCSVFile(locIPWriter, New EMSIPlanFeature("", "CONE", locEMSIPlanFeatCONE), False)
                            Case Else
                                ' After IJK, CONE adds D, L and A.
                                Dim locString As String = "FEAT/CONE" & "," & locEMSIPlanFeatCONE.Label & "," & locEMSIPlanFeatCONE.X & "," &
                                                          locEMSIPlanFeatCONE.Y & "," & locEMSIPlanFeatCONE.Z & "," & locEMSIPlanFeatCONE.I & "," &
                                                          locEMSIPlanFeatCONE.J & "," & locEMSIPlanFeatCONE.K & "," &
                                                          locEMSIPlanFeatCONE.D & "," & locEMSIPlanFeatCONE.L & "," &
                                                          locEMSIPlanFeatCONE.A & "," & "C(1)"
                                locString = locString & ";"
                                locIPWriter.WriteLine("" & locString)
                        End Select

                    Case "EMS_IPlannerNS.EMSIPlanFeatELLIPSE"
                        Dim locEMSIPlanFeatELLIPSE As EMSIPlanFeatELLIPSE = TryCast(locCommand, EMSIPlanFeatELLIPSE)

                        ' FILE EXTENSION
                        Select Case WriteFileType
                            Case EnumFileType.CSV
                                Dim locStr = String.Empty
                                WriteFeatureToCSVFile(locIPWriter, New EMSIPlanFeature("", "ELLIPSE", locEMSIPlanFeatELLIPSE), False)
                            Case Else
                                ' After both vectors, ELLIPSE adds both diameters D1 and D2.
                                Dim locString As String = "FEAT/ELLIPSE" & "," & locEMSIPlanFeatELLIPSE.Label & "," & locEMSIPlanFeatELLIPSE.X & "," &
                                                          locEMSIPlanFeatELLIPSE.Y & "," & locEMSIPlanFeatELLIPSE.Z & "," & locEMSIPlanFeatELLIPSE.I & "," &
                                                          locEMSIPlanFeatELLIPSE.J & "," & locEMSIPlanFeatELLIPSE.K & "," &
                                                          locEMSIPlanFeatELLIPSE.I2 & "," & locEMSIPlanFeatELLIPSE.J2 & "," & locEMSIPlanFeatELLIPSE.K2 & "," &
                                                          locEMSIPlanFeatELLIPSE.D1 & "," & locEMSIPlanFeatELLIPSE.D2 & "," & "C(1)"
                                locString = locString & ";"
                                locIPWriter.WriteLine("" & locString)
                        End Select

                    Case "EMS_IPlannerNS.EMSIPlanFeatCORNERPOINT"
                        Dim locEMSIPlanFeatELLIPNT As EMSIPlanFeatCORNERPOINT = TryCast(locCommand, EMSIPlanFeatCORNERPOINT)

                        ' FILE EXTENSION
                        Select Case WriteFileType
                            Case EnumFileType.CSV
                                Dim locStr = String.Empty
                                WriteFeatureToCSVFile(locIPWriter, New EMSIPlanFeature("", "CORNERPOINT", locEMSIPlanFeatELLIPNT), False)
                            Case Else
                                ' CORNERPOINT and ANGLEPOINT both list three vectors, IJK, I2 J2
                                ' K2 and I3 J3 K3, after the position.
                                Dim locString As String = "FEAT/CORNERPOINT" & "," & locEMSIPlanFeatELLIPNT.Label & "," & locEMSIPlanFeatELLIPNT.X & "," &
                                                          locEMSIPlanFeatELLIPNT.Y & "," & locEMSIPlanFeatELLIPNT.Z & "," & locEMSIPlanFeatELLIPNT.I & "," &
                                                          locEMSIPlanFeatELLIPNT.J & "," & locEMSIPlanFeatELLIPNT.K & "," &
                                                          locEMSIPlanFeatELLIPNT.I2 & "," & locEMSIPlanFeatELLIPNT.J2 & "," & locEMSIPlanFeatELLIPNT.K2 & "," &
                                                          locEMSIPlanFeatELLIPNT.I3 & "," & locEMSIPlanFeatELLIPNT.J3 & "," & locEMSIPlanFeatELLIPNT.K3 & "," & "C(1)"

                                locString = locString & ";"
                                locIPWriter.WriteLine("" & locString)
                        End Select

                    Case "EMS_IPlannerNS.EMSIPlanFeatANGLEPOINT"
                        Dim locEMSIPlanFeatANLPNT As EMSIPlanFeatANGLEPOINT = TryCast(locCommand, EMSIPlanFeatANGLEPOINT)
                        Select Case WriteFileType
                            Case EnumFileType.CSV
                                Dim locStr = String.Empty
                                WriteFeatureToCSVFile(locIPWriter, New EMSIPlanFeature("", "ANGLEPOINT", locEMSIPlanFeatANLPNT), False)
                            Case Else
                                Dim locString As String = "FEAT/ANGLEPOINT" & "," & locEMSIPlanFeatANLPNT.Label & "," & locEMSIPlanFeatANLPNT.X & "," &
                                                              locEMSIPlanFeatANLPNT.Y & "," & locEMSIPlanFeatANLPNT.Z & "," & locEMSIPlanFeatANLPNT.I & "," &
                                                              locEMSIPlanFeatANLPNT.J & "," & locEMSIPlanFeatANLPNT.K & "," &
                                                              locEMSIPlanFeatANLPNT.I2 & "," & locEMSIPlanFeatANLPNT.J2 & "," & locEMSIPlanFeatANLPNT.K2 & "," &
                                                              locEMSIPlanFeatANLPNT.I3 & "," & locEMSIPlanFeatANLPNT.J3 & "," & locEMSIPlanFeatANLPNT.K3 & "," & "C(1)"
                                locString = locString & ";"
                                locIPWriter.WriteLine("" & locString)
                        End Select

                    Case "EMS_IPlannerNS.EMSIPlanFeatNTSLOT"
                        Dim locEMSIPlanFeatNTSLOT As EMSIPlanFeatNTSLOT = TryCast(locCommand, EMSIPlanFeatNTSLOT)
                        ' NTSLOT has no format switch, so it is written as an IP line even when
                        ' CSV output is selected.
                        Dim locString As String = "FEAT/NTSLOT" & "," & locEMSIPlanFeatNTSLOT.Label & "," & locEMSIPlanFeatNTSLOT.X & "," &
                                                  locEMSIPlanFeatNTSLOT.Y & "," & locEMSIPlanFeatNTSLOT.Z & "," & locEMSIPlanFeatNTSLOT.I & "," &
                                                  locEMSIPlanFeatNTSLOT.J & "," & locEMSIPlanFeatNTSLOT.K & "," &
                                                  locEMSIPlanFeatNTSLOT.I2 & "," & locEMSIPlanFeatNTSLOT.J2 & "," & locEMSIPlanFeatNTSLOT.K2 & "," &
                                                  locEMSIPlanFeatNTSLOT.W & "," & locEMSIPlanFeatNTSLOT.L & "," & "C(1)"

                        locString = locString & ";"
                        locIPWriter.WriteLine("" & locString)

                    Case "EMS_IPlannerNS.EMSIPlanFeatPOLYGON"
                        Dim locEMSIPlanFeatPOLYGON As EMSIPlanFeatPOLYGON = TryCast(locCommand, EMSIPlanFeatPOLYGON)

                        ' FILE EXTENSION
                        Select Case WriteFileType
                            Case EnumFileType.CSV
                                Dim locStr = String.Empty
                                WriteFeatureToCSVFile(locIPWriter, New EMSIPlanFeature("", "POLYGON", locEMSIPlanFeatPOLYGON), False)
                            Case Else
                                Dim locString As String = "FEAT/POLYGON" & "," & locEMSIPlanFeatPOLYGON.Label & "," & locEMSIPlanFeatPOLYGON.X & "," &
                                                          locEMSIPlanFeatPOLYGON.Y & "," & locEMSIPlanFeatPOLYGON.Z & "," & locEMSIPlanFeatPOLYGON.I & "," &
                                                          locEMSIPlanFeatPOLYGON.J & "," & locEMSIPlanFeatPOLYGON.K & "," &
                                                          locEMSIPlanFeatPOLYGON.I2 & "," & locEMSIPlanFeatPOLYGON.J2 & "," & locEMSIPlanFeatPOLYGON.K2 & "," &
                                                          locEMSIPlanFeatPOLYGON.D & "," & locEMSIPlanFeatPOLYGON.NumberOfSides & "," & "C(1)"
                                locString = locString & ";"
                                locIPWriter.WriteLine("" & locString)
                        End Select


                    Case "EMS_IPlannerNS.EMSIPlanFeatFLUSHGAP"
                        Dim locEMSIPlanFeatFLUSHGAP As EMSIPlanFeatFLUSHGAP = TryCast(locCommand, EMSIPlanFeatFLUSHGAP)
                        ' FLUSHGAP is always written as an IP line as well, with the Gap value
                        ' after both vectors.
                        Dim locString As String = "FEAT/FLUSHGAP" & "," & locEMSIPlanFeatFLUSHGAP.Label & "," & locEMSIPlanFeatFLUSHGAP.X & "," &
                                                  locEMSIPlanFeatFLUSHGAP.Y & "," & locEMSIPlanFeatFLUSHGAP.Z & "," & locEMSIPlanFeatFLUSHGAP.I & "," &
                                                  locEMSIPlanFeatFLUSHGAP.J & "," & locEMSIPlanFeatFLUSHGAP.K & "," &
                                                  locEMSIPlanFeatFLUSHGAP.I2 & "," & locEMSIPlanFeatFLUSHGAP.J2 & "," & locEMSIPlanFeatFLUSHGAP.K2 & "," &
                                                      locEMSIPlanFeatFLUSHGAP.Gap & "," & "C(1)"
                        locString = locString & ";"
                        locIPWriter.WriteLine("" & locString)

                    Case "EMS_IPlannerNS.EMSIPlanCFEAT"
                        Dim locEMSIPlanCFEAT As EMSIPlanCFEAT = TryCast(locCommand, EMSIPlanCFEAT)
                        Dim locCFEATString As String = ""
                        ' The text prefix depends on FeatureType. SET repeats the type after the
                        ' label, and MID is written as a POINT with "MID" after the label.
                        Select Case locEMSIPlanCFEAT.FeatureType
                            Case "SET"
                                locCFEATString = "CFEAT/" & locEMSIPlanCFEAT.FeatureType & "," & locEMSIPlanCFEAT.Label & "," & locEMSIPlanCFEAT.FeatureType

                            Case "MID"
                                locCFEATString = "CFEAT/POINT," & locEMSIPlanCFEAT.Label & "," & locEMSIPlanCFEAT.FeatureType

                            Case "PLANE"
                                locCFEATString = "CFEAT/PLANE" & "," & locEMSIPlanCFEAT.Label

                            ' Any other FeatureType leaves the string empty, and only the
                            ' ConstType and input labels are appended below.
                            Case Else

                        End Select
                        ' ConstType is appended only when set, before the input feature labels in
                        ' list order, e.g. CFEAT/PLANE,PL1,BF,P1,P2,P3;
                        If Not locEMSIPlanCFEAT.ConstType Is Nothing Then
                            locCFEATString &= "," & locEMSIPlanCFEAT.ConstType
                        End If

                        For i_Ind As Integer = 0 To locEMSIPlanCFEAT.InputFeature.Count - 1
                            If i_Ind < locEMSIPlanCFEAT.InputFeature.Count Then
                                locCFEATString &= "," & locEMSIPlanCFEAT.InputFeature.Item(i_Ind)
                            End If
                        Next
                        locCFEATString &= ";"
                        ' In CSV mode the string built above is not written, and
                        ' WriteCFEATToCSVFile writes the construction from the object.
                        Select Case WriteFileType
                            Case EnumFileType.CSV
                                Dim locStr = String.Empty
                                WriteCFEATToCSVFile(locIPWriter, locEMSIPlanCFEAT, False)
                            Case Else
                                locIPWriter.WriteLine("" & locCFEATString)
                        End Select

                    Case "EMS_IPlannerNS.EMSIPlanCFEAT_MID"
                        Dim locEMSIPlanCFEAT_MID As EMSIPlanCFEAT_MID = TryCast(locCommand, EMSIPlanCFEAT_MID)
                        Dim locCFEATString As String = ""

                        Select Case WriteFileType
                            ' In CSV mode a MID construction writes nothing of its own.
                            Case EnumFileType.CSV
                            Case Else
                                locCFEATString = "CFEAT/POINT" & "," & locEMSIPlanCFEAT_MID.Label & "," & "MID" & "," & locEMSIPlanCFEAT_MID.Feature1 & "," & locEMSIPlanCFEAT_MID.Feature2
                                locCFEATString = locCFEATString & ";"
                                locIPWriter.WriteLine("" & locCFEATString)
                        End Select

                    Case "EMS_IPlannerNS.EMSIPlanDimensionLOCATION"
                        ' Every LOCATION raises the shared TG count before the format check, so TG
                        ' numbers count location dimensions in plan order, including ones skipped
                        ' below.
                        i_TGCount += 1
                        Dim locEMSIPlanDimensionLOCATION As EMSIPlanDimensionLOCATION = TryCast(locCommand, EMSIPlanDimensionLOCATION)
                        Select Case WriteFileType
                            Case EnumFileType.CSV
                                Dim locStr = String.Empty
                                ' Each location dimension starts with an empty line in the CSV.
                                locIPWriter.WriteLine("" & locStr)
                                If locEMSIPlanDimensionLOCATION.ReferenceFeature Is Nothing Then
                                    ' A location with no reference feature writes only the empty
                                    ' line. Continue For moves straight on to the next command.
                                    Continue For
                                End If
                                Dim _feature As EMSIPlanCFEAT = TryCast(locEMSIPlanDimensionLOCATION.ReferenceFeature, EMSIPlanCFEAT)
                                If _feature IsNot Nothing Then
                                    ' A construction reference is written as a CFEAT block (True),
                                    ' followed by its comment lines and TG lines numbered with the
                                    ' current i_TGCount.
                                    WriteCFEATToCSVFile(locIPWriter, _feature, True)
                                    WriteTXTLinesToCSVFile(locIPWriter, locEMSIPlanDimensionLOCATION.DimensionComment, locEMSIPlanDimensionLOCATION.ReferenceFeature.Label, HasCSVFileT1CommentLine)
                                    WriteTGLinesToCSVFile(locIPWriter, locEMSIPlanDimensionLOCATION.DimensionAxisList, locEMSIPlanDimensionLOCATION.ReferenceFeature.FeatureType, loc_Plan_T1_Comment, i_TGCount, "")
                                End If

                                Dim _FeatureLine As EMSIPlanFeature = TryCast(locEMSIPlanDimensionLOCATION.ReferenceFeature, EMSIPlanFeature)
                                If _FeatureLine IsNot Nothing Then
                                    ' The reference's inner Feature decides the branch by type
                                    ' name, so Feature must not be Nothing here.
                                    Select Case "EMS_IPlannerNS." & _FeatureLine.Feature.GetType.Name
                                        Case "EMS_IPlannerNS.EMSIPlanFeatEDGEPOINT"
                                            Dim _FeatureEdgePoint As EMSIPlanFeatEDGEPOINT = DirectCast(_FeatureLine.Feature, EMSIPlanFeatEDGEPOINT)
                                            ' An edge point reference writes nothing beyond the
                                            ' empty line.
                                            If _FeatureEdgePoint IsNot Nothing Then
                                            End If
                                        Case Else
                                            Select Case locEMSIPlanDimensionLOCATION.ReferenceFeature.FeatureType
                                                Case "MID"
                                                    ' A MID reference that WriteMidpointToCSVFile does
                                                    ' not write skips its text and TG lines.
                                                    If WriteMidpointToCSVFile(locIPWriter, locEMSIPlanDimensionLOCATION) = False Then
                                                        Continue For
                                                    End If
                                                    WriteTXTLinesToCSVFile(locIPWriter, locEMSIPlanDimensionLOCATION.DimensionComment, locEMSIPlanDimensionLOCATION.ReferenceFeature.Label, HasCSVFileT1CommentLine)
                                                    ' For MID the TG number is the reference label read
                                                    ' as an integer, not i_TGCount, so the label must be
                                                    ' numeric.
                                                    WriteTGLinesToCSVFile(locIPWriter, locEMSIPlanDimensionLOCATION.DimensionAxisList, locEMSIPlanDimensionLOCATION.ReferenceFeature.FeatureType, loc_Plan_T1_Comment, CInt(locEMSIPlanDimensionLOCATION.ReferenceFeature.Label), "")
                                                Case Else
                                                    ' Any other reference writes the feature block
                                                    ' (True), its comment lines and TG lines numbered
                                                    ' with i_TGCount.
                                                    WriteFeatureToCSVFile(locIPWriter, locEMSIPlanDimensionLOCATION.ReferenceFeature, True)
                                                    WriteTXTLinesToCSVFile(locIPWriter, locEMSIPlanDimensionLOCATION.DimensionComment, locEMSIPlanDimensionLOCATION.ReferenceFeature.Label, HasCSVFileT1CommentLine)
                                                    WriteTGLinesToCSVFile(locIPWriter, locEMSIPlanDimensionLOCATION.DimensionAxisList, locEMSIPlanDimensionLOCATION.ReferenceFeature.FeatureType, loc_Plan_T1_Comment, i_TGCount, "")
                                            End Select
                                    End Select

                                End If
                            Case Else
                                If locEMSIPlanDimensionLOCATION.DimensionComment IsNot Nothing Then
                                    Dim locDIMComment As EMSIPlanComment = locEMSIPlanDimensionLOCATION.DimensionComment
                                    ' The dimension ID is added to the written label. The
                                    ' comment object keeps its own label.
                                    Dim locDIMLabel As String = locDIMComment.ILabel
                                    ' Example: label "L1" and DimensionID "7" are written as "L1
                                    ' 7".
                                    If Not String.IsNullOrEmpty(locDIMComment.DimensionID) Then locDIMLabel = locDIMLabel & " " & locDIMComment.DimensionID
                                    ' Unlike a standalone comment command, the dimension comment
                                    ' text is written without braces.
                                    Dim locString As String = "COMMENT" & "/" & locDIMComment.Type & "," & locDIMComment.Text & "," & locDIMLabel
                                    locString = locString & ";"
                                    locIPWriter.WriteLine("" & locString)
                                    locDIMComment = Nothing
                                End If

                                ' Each non-Nothing axis adds name, upper and lower tolerance, e.g.
                                ' axis X (0.5, -0.5) gives LOCATION/D1,P1,X,0.5,-0.5;
                                Dim locString0 As String = "LOCATION" & "/" & locEMSIPlanDimensionLOCATION.Label & "," & locEMSIPlanDimensionLOCATION.InputFeatureLabel
                                For Each loDIMAx As EMSIPlanDimensionAxis In locEMSIPlanDimensionLOCATION.DimensionAxisList
                                    If loDIMAx IsNot Nothing Then
                                        locString0 = locString0 & "," & loDIMAx.Axis & "," & loDIMAx.UTol & "," & loDIMAx.LTol
                                    End If
                                Next
                                locString0 = locString0 & ";"
                                locIPWriter.WriteLine("" & locString0)

                        End Select

                    Case "EMS_IPlannerNS.EMSIPlanDimensionDISTANCE"
                        Dim locEMSIPlanDimensionDISTANCE As EMSIPlanDimensionDISTANCE = TryCast(locCommand, EMSIPlanDimensionDISTANCE)
                        Select Case WriteFileType
                            Case EnumFileType.CSV
                                ' Like LOCATION, a distance starts with an empty line in the CSV.
                                locIPWriter.WriteLine("")
                                WriteDistanceToCSVFile(locIPWriter, locEMSIPlanDimensionDISTANCE)
                                WriteTXTLinesToCSVFile(locIPWriter, locEMSIPlanDimensionDISTANCE.DimensionComment, locEMSIPlanDimensionDISTANCE.Label, HasCSVFileT1CommentLine)
                                ' An "M" axis is added to the dimension's own list for the TG
                                ' lines and removed again afterwards. The label is used as the TG
                                ' number, so it must be numeric.
                                Dim locMAxis As New EMSIPlanDimensionAxis("M", locEMSIPlanDimensionDISTANCE.UTol, locEMSIPlanDimensionDISTANCE.LTol)
                                locEMSIPlanDimensionDISTANCE.DimensionAxisList.Add(locMAxis)
                                ' The label is converted with CInt to serve as the TG number.
                                WriteTGLinesToCSVFile(locIPWriter, locEMSIPlanDimensionDISTANCE.DimensionAxisList, "DISTANCE", loc_Plan_T1_Comment, CInt(locEMSIPlanDimensionDISTANCE.Label), "")
                                locEMSIPlanDimensionDISTANCE.DimensionAxisList.Remove(locMAxis)
                            Case Else
                                If locEMSIPlanDimensionDISTANCE.DimensionComment IsNot Nothing Then
                                    Dim locDIMComment As EMSIPlanComment = locEMSIPlanDimensionDISTANCE.DimensionComment
                                    Dim locDIMLabel As String = locDIMComment.ILabel
                                    If Not String.IsNullOrEmpty(locDIMComment.DimensionID) Then locDIMLabel = locDIMLabel & " " & locDIMComment.DimensionID
                                    Dim locString As String = "COMMENT" & "/" & locDIMComment.Type & "," & locDIMComment.Text & "," & locDIMLabel
                                    locString = locString & ";"
                                    locIPWriter.WriteLine("" & locString)
                                    locDIMComment = Nothing
                                End If


                                ' Tolerances are written upper before lower, followed by the
                                ' radius, distance and parallel/perpendicular types and both
                                ' feature labels.
                                Dim locString0 As String = "DISTANCE" & "/" & locEMSIPlanDimensionDISTANCE.Label & "," & locEMSIPlanDimensionDISTANCE.UTol & "," &
                                                       locEMSIPlanDimensionDISTANCE.LTol & "," & locEMSIPlanDimensionDISTANCE.RadiusType & "," &
                                                       locEMSIPlanDimensionDISTANCE.DistanceType & "," & locEMSIPlanDimensionDISTANCE.PerpenParType & "," &
                                                       locEMSIPlanDimensionDISTANCE.Feature1 & "," &
                                                       locEMSIPlanDimensionDISTANCE.Feature2
                                ' AlongAxis is appended only when set, so lines with and without
                                ' it differ in field count.
                                If Not locEMSIPlanDimensionDISTANCE.AlongAxis Is Nothing Then
                                    locString0 &= "," & locEMSIPlanDimensionDISTANCE.AlongAxis
                                End If

                                locString0 = locString0 & ";"
                                locIPWriter.WriteLine("" & locString0)
                        End Select


                    Case "EMS_IPlannerNS.EMSIPlanDimensionANGLE"
                        Dim locEMSIPlanDimensionANGLE As EMSIPlanDimensionANGLE = TryCast(locCommand, EMSIPlanDimensionANGLE)

                        ' ANGLE writes the lower tolerance before the upper one, the reverse of
                        ' DISTANCE. It is always an IP line, whatever WriteFileType is.
                        Dim locString As String = "ANGLE" & "/" & locEMSIPlanDimensionANGLE.Label & "," & locEMSIPlanDimensionANGLE.LTol & "," &
                                                  locEMSIPlanDimensionANGLE.UTol & "," & locEMSIPlanDimensionANGLE.DistanceType & "," &
                                                  locEMSIPlanDimensionANGLE.FeatLabel1 & "," & locEMSIPlanDimensionANGLE.FeatLabel2OrAxis

                        locString = locString & ";"
                        locIPWriter.WriteLine("" & locString)

                    Case "EMS_IPlannerNS.EMSIPlanDimensionFCF"
                        Dim locEMSIPlanDimensionFCF As EMSIPlanDimensionFCF = TryCast(locCommand, EMSIPlanDimensionFCF)
                        Dim locStr As String
                        ' The FCF line starts with the label instead of a keyword, uses only UTol,
                        ' and ends without a semicolon.
                        locStr = locEMSIPlanDimensionFCF.Label & "/" & locEMSIPlanDimensionFCF.Type & ",(TOL(" & locEMSIPlanDimensionFCF.UTol & "))," & "FEAT(" & locEMSIPlanDimensionFCF.Label & ")"
                        locIPWriter.WriteLine("" & locStr)

                End Select
            Next

            ' Only IP output gets the closing ENDIP; line. A CSV file simply ends after the last
            ' command.
            Select Case WriteFileType
                Case EnumFileType.CSV
                Case Else
                    locIPWriter.WriteLine("" & "ENDIP" & ";")
            End Select
        Catch ex As Exception
            ' Any exception in either pass shows the message and stops the write. Lines already
            ' written stay in the stream, and the plan keeps any replacements already made.
            Windows.MessageBox.Show(ex.Message, "IPSerializeToFile", Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
        Finally
            ' Runs on success and on failure: the buffered output is flushed before the stream is
            ' closed.
            locIPWriter.Flush()
            locIPWriter.Close()
            locIPWriter = Nothing
        End Try

    End Sub
#End Region ' Methods

End Class
