' Copies the values of one VW feature into a PCD part program command as toolkit data: ID, nominal
' and measured centre and vectors, texts, tolerances and dimension switches, plus optional
' avoidance-move, relative-measure and optical settings. Write_VWFeature first places the
' insertion point behind the command and marks the CSV feature's change status. It then writes
' each group only while its IsChangeOn flag is set and clears that flag right after, so a repeated
' call writes only what has changed since. Values come from this class's own members, while the
' passed ClsCSVFeature supplies the change flags, settings and tolerance group. Any exception is
' shown in a message box and makes the result False.
Option Strict Off
Option Explicit On
Imports System.Windows
Imports Common.PCDWrapper
Imports Common.SerializableCommentClasses
Imports Common.ProcessThePPCommands
Imports Common.CommonEnumerations
Imports Common.ProcessIPDFile.ProcessIPDFile
Imports ThisApplication.Variables
Imports Common
Imports Common.Localization
Imports Common.Resources
Imports Common.Math
Imports Common.ProcessIPDFile
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.ProcessINSFile.ProcessINSFile.VerifyIf

Namespace ProcessINSFile
    Partial Public Class ClsVWFeature
        Inherits ClsVWFeatureBase
        Implements IVWFeature

#Region "   Write PCDMess Functions"

        ''' <summary>
        ''' Ausgabe einer IPP VWFeature in das aktuelle ParProgramm
        ''' </summary>
        Public Function Write_VWFeature(ByVal sDP As String, ByRef cmd As PCDLRN.Command, Optional ByRef CSVFeature As ClsCSVFeature = Nothing) As Boolean

            ' sDP is prepended to most toolkit keys. SafeDistance, ActlThickness, ThicknessToggle,
            ' MeasurementTypeOptTact, PointCloudName and Symmetrical are written without it.
            Dim UseLR As Boolean = False   'ID not BE Position LR
            Dim IsMultiSideRotation As Boolean = False    'ID not BE Position N O U V W
            Dim TechRot As Boolean = False

            Dim bOK As Boolean
            bOK = False

            ' Every step runs inside this Try. An exception anywhere skips the rest and returns
            ' False, for instance from an ID shorter than 14 characters when its two-character
            ' code is read further down. Keys already written stay in the command, and their
            ' change flags stay cleared.
            Try
                If CSVFeature Is Nothing Then
                    ' Because the parameter is ByRef, a caller that passed Nothing gets this new
                    ' empty container back.
                    CSVFeature = New ClsCSVFeature         ' Immer einen leeren Feature-Container anlegen ... spart sehr viele IF THEN Checks!
                End If

                '--- PCD-Command übergeben
                PCDCmd = cmd
                ' cmd.Parent is the part program that owns the command; the With block uses it for
                ' the insertion point and for the current alignment further down.
                With cmd.Parent

                    ' A wrapped command positions the cursor through its own Uid lookup, while a
                    ' plain PCDLRN command moves the part program's insertion point right after
                    ' it. Either way, anything inserted later lands behind this command.
                    If TypeOf cmd Is ClsCommandWrapper Then
                        WPCDCmd = CType(cmd, ClsCommandWrapper)
                        WPCDCmd.Uid.FindCommandAndPositionCursorBehindIt()

                    Else    ' Standard PCD-Ausgabe (older Sripts)
                        .InsertionPointAfter(cmd)

                    End If

                    Dim PCdPart As PCDLRN.Part = TryCast(CSVFeature.Parent, PCDLRN.Part)

                    '--- Change Status überall gleich setzen!
                    CSVFeature.SetIsChangeStatus()

                    'Avoidance Move

                    If String.IsNullOrEmpty(sDP) AndAlso WriteCase = ClsVWFeature.ENUM_WRITECASE.NEW_CREATED_FEATURE Then  ' in der WriteCase muss oder darf nicht übergeben werden, weil das Feature ja schon existiert = neu erstellt wurde

                        ' Runs only for a newly created feature written without a prefix.
                        ' SKIP_MODE is stored first as the default, so AvoidanceMove still holds a
                        ' value when there is no wrapped point or auto moves are not allowed; the
                        ' Select below overwrites it.
                        cmd.PutToolkitData(ENUM_AUTOMOVE.SKIP_MODE, sDP & "AvoidanceMove") ' --- Vorbelegung

                        ' Move settings are taken only from a wrapped point whose feature allows
                        ' auto moves to be written.
                        If Not CSVFeature.WrappedPOPunkt Is Nothing AndAlso CSVFeature.WrappedPOPunkt.WFeature.IsAutoMovesCanBeWrittenToFeature Then

                            ' Distance Safty
                            If CSVFeature.AutoMoveDistance <> 0 Then
                                ' SafeDistance is written only when non-zero, so a zero distance
                                ' leaves whatever value the command already holds.
                                cmd.PutToolkitData(CSVFeature.AutoMoveDistance, "SafeDistance")
                            End If

                            ' Each move type maps to a fixed AvoidanceMove code: MOVE_BY_ANGLE
                            ' gives 1 for a VW hole or slot and 3 otherwise, MOVE_BY_AXIS gives 2,
                            ' PART_2_CLEAR_PLANE gives 1 and SKIP_MODE gives 0. Any other type
                            ' keeps the default written above, and an angle move on a hole stores
                            ' the same code as a clear-plane move.
                            Select Case CSVFeature.AutoMoveType

                                Case ENUM_AUTOMOVE.MOVE_BY_ANGLE

                                    ' The MP name gets the "VW" prefix before it is tested as hole
                                    ' or slot.
                                    If VerifyIf.IsVWHoleOrSlot("VW" & CSVFeature.MP) Then
                                        cmd.PutToolkitData(1, sDP & "AvoidanceMove")
                                    Else
                                        cmd.PutToolkitData(3, sDP & "AvoidanceMove")
                                    End If

                                    ' A non-zero second distance replaces the SafeDistance written
                                    ' just above: AutoMoveDistance 5 with AutoMoveDistance2 8
                                    ' leaves 8 in the command, while AutoMoveDistance2 0 keeps 5.
                                    If CSVFeature.AutoMoveDistance2 <> 0 Then
                                        cmd.PutToolkitData(CSVFeature.AutoMoveDistance2, "SafeDistance")
                                    End If

                                Case ENUM_AUTOMOVE.MOVE_BY_AXIS
                                    cmd.PutToolkitData(2, sDP & "AvoidanceMove")

                                Case ENUM_AUTOMOVE.PART_2_CLEAR_PLANE
                                    cmd.PutToolkitData(1, sDP & "AvoidanceMove")

                                Case ENUM_AUTOMOVE.SKIP_MODE
                                    cmd.PutToolkitData(0, sDP & "AvoidanceMove")

                            End Select

                        End If

                    End If


                    ' Thick
                    If CSVFeature.IsChangeOn_Thick Then
                        ' Thickness and its toggle are written only while the thickness change
                        ' flag is set, and the flag is cleared at once so the next call skips
                        ' them.
                        cmd.PutToolkitData(Me.CSVFeature.Thick, "ActlThickness")
                        cmd.PutToolkitData(ThicknessToggle, "ThicknessToggle")
                        CSVFeature.IsChangeOn_Thick = False
                    End If

                    '---RM
                    If Not Me Is Nothing Then
                        If Not RMeas.ID Is Nothing Then

                            ' The part program is searched for the relative-measure feature only
                            ' when RMeas has an ID; an empty lookup result writes none of the
                            ' relative-measure keys.
                            Dim RMeasIDFromPartProgram As String = CSVFeature.Get_RMEASIDFromPartProgram(cmd.Parent)

                            If Not String.IsNullOrEmpty(RMeasIDFromPartProgram) Then

                                ' Type 1 and the same found ID go to the general key and to the X,
                                ' Y and Z keys, so all three axes refer to one relative-measure
                                ' feature.
                                cmd.PutToolkitData(1, sDP & "RMEASTYPE")
                                Call cmd.GetToolkitData("RMEASTYPE")

                                cmd.PutToolkitData(RMeasIDFromPartProgram, sDP & "RELATIVEMEASUREFEATURE")

                                cmd.PutToolkitData(RMeasIDFromPartProgram, sDP & "RELATIVEMEASUREFEATUREX")
                                cmd.PutToolkitData(RMeasIDFromPartProgram, sDP & "RELATIVEMEASUREFEATUREY")
                                cmd.PutToolkitData(RMeasIDFromPartProgram, sDP & "RELATIVEMEASUREFEATUREZ")

                            End If

                        End If

                        '--- Einige IF Prüfungen vor her zum Prozess "Write_VwFeature"
                        '--- siehe lies in ClsVWFeatureBase

                        Select Case ID.Substring(12, 2)

                            Case "AA", "AC", "BA", "BB", "BC", "BD", "BF", "BG", "BH", "BM", "BN", "BO", "BP", "BK" 'H/X und V/-
                                UseLR = True

                            Case "CA", "CB", "CC", "CD" 'U/J
                                IsMultiSideRotation = True

                            Case "DA", "DB", "DC", "DE", "DF", "DG", "DH" 'Manuell 
                                IsMultiSideRotation = True

                            Case "EA", "EB", "EC", "EE", "EF", "EG", "EH" 'Manuell rot Y/V/Y : Y/VA/Y
                                IsMultiSideRotation = True

                            Case "HA", "HB", "HC", "HD" ' O/Z   Auto Rotation 1
                                IsMultiSideRotation = True

                            Case "IA", "IB", "IC", "IE", "IF", "IG", "IH" 'Manuell rot Y/V/Y 
                                IsMultiSideRotation = True

                            Case "LA", "LB", "LC", "LD", "LE", "LF", "LG", "LH" 'Manuell rot X/H/X 
                                IsMultiSideRotation = True

                            Case "VA", "VB", "VC" 'Z/O Technische Rotation
                                TechRot = True

                            Case "ZZ" 'Technische Rotation
                                TechRot = True

                        End Select

                        Select Case ERule

                            Case "N", "O", "L", "X", "Y", "Z", "A", "B", "C", "D", "U", "V", "W"

                            Case "E", "F"

                            Case "G", "H"

                        End Select
                        '---


                        Dim UseXYZ As Boolean = CSVSettings.IsXYZOutputUnconditioned

                        ' Make Command's
                        '------------------------

                        ' ID
                        If CSVFeature.IsChangeOn_ID AndAlso Not sDP Is Nothing Then ' Hier muss die Prüfung auf sDP bleiben !!! siehe auch CSV Caller
                            ' The ID needs a non-Nothing prefix as well as its change flag,
                            ' whereas the keys below are written even when sDP is Nothing.
                            cmd.PutToolkitData(ID, sDP & "FeatureID")
                            CSVFeature.IsChangeOn_ID = False
                        End If

                        ' ERule, Skip and DimensionID have no change flag and are written on every
                        ' call.
                        cmd.PutToolkitData(ERule, sDP & "ERuleString")


                        ' With the unconditional XYZ setting, the X, Y and Z switches are turned
                        ' on before the tolerance items are read. Neither this block nor the loop
                        ' below ever writes False, so a switch already on in the command is never
                        ' turned off here.
                        If UseXYZ Then
                            cmd.PutToolkitData(True, sDP & "IsDimensionX")
                            cmd.PutToolkitData(True, sDP & "IsDimensionY")
                            cmd.PutToolkitData(True, sDP & "IsDimensionZ")
                        End If

                        '---
                        ' Dimension-Runtime-Items in PCD-Kommando eintragen
                        '------------------------------------------------------------------
                        If Not CSVFeature.TG Is Nothing Then
                            ' Each tolerance item switches on dimensions by its Type code, and
                            ' only when OutputFlag equals "1" exactly (ordinal, case-sensitive):
                            ' "10" is X, "11" Y, "12" Z, "13" L, "4" both W and D, "2" RT. Other
                            ' codes are ignored. For example, an item with Type "4" and OutputFlag
                            ' "1" sets IsDimensionW and IsDimensionD.
                            For Each item As CSV_TOL In CSVFeature.TG.TolItems

                                Select Case item.Type
                                    Case "10"
                                        If String.Equals(item.OutputFlag, "1") Then
                                            cmd.PutToolkitData(True, sDP & "IsDimensionX")
                                        End If
                                    Case "11"
                                        If String.Equals(item.OutputFlag, "1") Then
                                            cmd.PutToolkitData(True, sDP & "IsDimensionY")
                                        End If
                                    Case "12"
                                        If String.Equals(item.OutputFlag, "1") Then
                                            cmd.PutToolkitData(True, sDP & "IsDimensionZ")
                                        End If
                                    Case "13"
                                        If String.Equals(item.OutputFlag, "1") Then
                                            cmd.PutToolkitData(True, sDP & "IsDimensionL")
                                        End If

                                    Case "4"
                                        If String.Equals(item.OutputFlag, "1") Then
                                            cmd.PutToolkitData(True, sDP & "IsDimensionW")
                                            cmd.PutToolkitData(True, sDP & "IsDimensionD")
                                        End If
                                    Case "2"
                                        If String.Equals(item.OutputFlag, "1") Then
                                            cmd.PutToolkitData(True, sDP & "IsDimensionRT")
                                        End If
                                End Select
                            Next

                        End If

                        cmd.PutToolkitData(Skip, sDP & "Skip")

                        cmd.PutToolkitData(DimensionID, sDP & "DimensionID")

                        ' Center
                        If CSVFeature.IsChangeOn_X Then
                            ' Nominal and measured values of a centre axis are written as a pair
                            ' under one change flag, and the flag is cleared so the next call
                            ' skips an unchanged axis.
                            cmd.PutToolkitData(THEO.X, sDP & "TheoCenter.X")
                            cmd.PutToolkitData(ACTL.X, sDP & "MeasCenter.X")
                            CSVFeature.IsChangeOn_X = False

                            ' visual basic doesn´t do course brakes through breakpoint here so i try to call sth.; info target command of PCD call from wrapper here
                            Call cmd.GetToolkitData("PPP2TheoCenter.X")
                        End If
                        ' visual basic doesn´t do course brakes through breakpoint here so i try to call sth.; info target command of PCD call from wrapper here
                        Call cmd.GetToolkitData("PPP2TheoCenter.X")

                        If CSVFeature.IsChangeOn_Y Then
                            cmd.PutToolkitData(THEO.Y, sDP & "TheoCenter.Y")
                            cmd.PutToolkitData(ACTL.Y, sDP & "MeasCenter.Y")
                            CSVFeature.IsChangeOn_Y = False
                        End If
                        If CSVFeature.IsChangeOn_Z Then
                            cmd.PutToolkitData(THEO.Z, sDP & "TheoCenter.Z")
                            cmd.PutToolkitData(ACTL.Z, sDP & "MeasCenter.Z")
                            CSVFeature.IsChangeOn_Z = False
                        End If

                        ' Vektor
                        If CSVFeature.IsChangeOn_I Then
                            ' Each vector component writes its nominal, measured and report vector
                            ' value together; the report vector has only a Theo key.
                            cmd.PutToolkitData(THEO.I, sDP & "TheoVector.X")
                            cmd.PutToolkitData(ACTL.I, sDP & "MeasVector.X")
                            cmd.PutToolkitData(ReportVector.I, sDP & "TheoReportVector.X")
                            CSVFeature.IsChangeOn_I = False
                        End If
                        If CSVFeature.IsChangeOn_J Then
                            cmd.PutToolkitData(THEO.J, sDP & "TheoVector.Y")
                            cmd.PutToolkitData(ACTL.J, sDP & "MeasVector.Y")
                            cmd.PutToolkitData(ReportVector.J, sDP & "TheoReportVector.Y")
                            CSVFeature.IsChangeOn_J = False
                        End If
                        If CSVFeature.IsChangeOn_K Then
                            cmd.PutToolkitData(THEO.K, sDP & "TheoVector.Z")
                            cmd.PutToolkitData(ACTL.K, sDP & "MeasVector.Z")
                            cmd.PutToolkitData(ReportVector.K, sDP & "TheoReportVector.Z")
                            CSVFeature.IsChangeOn_K = False
                        End If

                        '---T1, T2, T3 T4, D1 (neu 25.01.2012)
                        Dim T1Value As String = T1
                        Dim T2Value As String = T2
                        Dim T3Value As String = T3

                        ' If the alignment is Nothing, reading its ID on the next line throws, and
                        ' the Catch turns the call into False.
                        If .CurrentAlignment Is Nothing OrElse String.IsNullOrEmpty(.CurrentAlignment.ID) Then Stop

                        ' Only under the alignment whose ID is exactly "WKS_" are the texts
                        ' stripped of "MP " plus the CSV feature name; under any other alignment
                        ' T1 to T3 are written unchanged. Replace removes every occurrence, not
                        ' only the leading one: with name "A1", "MP A1 left" becomes " left",
                        ' keeping the leading space.
                        If String.Equals(.CurrentAlignment.ID, "WKS_") Then
                            If Not T1 Is Nothing AndAlso T1.StartsWith("MP " & CSVFeature.CSVFeatureName) Then
                                T1Value = T1.Replace("MP " & CSVFeature.CSVFeatureName, "")
                            End If
                            If Not T2 Is Nothing AndAlso T2.StartsWith("MP " & CSVFeature.CSVFeatureName) Then
                                T2Value = T2.Replace("MP " & CSVFeature.CSVFeatureName, "")
                            End If
                            If Not T3 Is Nothing AndAlso T3.StartsWith("MP " & CSVFeature.CSVFeatureName) Then
                                T3Value = T3.Replace("MP " & CSVFeature.CSVFeatureName, "")
                            End If
                        End If


                        If CSVFeature.IsChangeOn_T1 Then
                            cmd.PutToolkitData(T1Value, sDP & "T1")
                            CSVFeature.IsChangeOn_T1 = False
                        End If
                        If CSVFeature.IsChangeOn_T2 Then
                            cmd.PutToolkitData(T2Value, sDP & "T2")
                            CSVFeature.IsChangeOn_T2 = False
                        End If
                        If CSVFeature.IsChangeOn_T3 Then
                            ' Only T3 is turned into an empty string when Nothing; T1 and T2 are
                            ' passed on as they are.
                            If T3Value Is Nothing Then
                                T3Value = String.Empty
                            End If

                            cmd.PutToolkitData(T3Value, sDP & "T3")
                            CSVFeature.IsChangeOn_T3 = False
                        End If

                        '---Toleranzen
                        If CSVFeature.IsChangeOn_UpTolItem_1 Then
                            ' Upper tolerance items 1 to 5 map to X, Y, Z, the RT/D/W group and L.
                            ' Item 4 writes the D axis tolerance to both the D and the W key.
                            cmd.PutToolkitData(DimAxis_X.UpTol, sDP & "plusTol_X")
                            CSVFeature.IsChangeOn_UpTolItem_1 = False
                        End If
                        If CSVFeature.IsChangeOn_UpTolItem_2 Then
                            cmd.PutToolkitData(DimAxis_Y.UpTol, sDP & "plusTol_Y")
                            CSVFeature.IsChangeOn_UpTolItem_2 = False
                        End If
                        If CSVFeature.IsChangeOn_UpTolItem_3 Then
                            cmd.PutToolkitData(DimAxis_Z.UpTol, sDP & "plusTol_Z")
                            CSVFeature.IsChangeOn_UpTolItem_3 = False
                        End If
                        If CSVFeature.IsChangeOn_UpTolItem_4 Then
                            cmd.PutToolkitData(DimAxis_RT.UpTol, sDP & "plusTol_RT")
                            cmd.PutToolkitData(DimAxis_D.UpTol, sDP & "plusTol_D")
                            cmd.PutToolkitData(DimAxis_D.UpTol, sDP & "plusTol_W")
                            CSVFeature.IsChangeOn_UpTolItem_4 = False
                        End If
                        If CSVFeature.IsChangeOn_UpTolItem_5 Then
                            cmd.PutToolkitData(DimAxis_L.UpTol, sDP & "plusTol_L")
                            CSVFeature.IsChangeOn_UpTolItem_5 = False
                        End If
                        ' Lower tolerances follow the same item-to-axis mapping as the upper ones,
                        ' each item with its own change flag.
                        If CSVFeature.IsChangeOn_LoTolItem_1 Then
                            cmd.PutToolkitData(DimAxis_X.LoTol, sDP & "minusTol_X")
                            Dim minusTolX As String = CStr(cmd.GetToolkitData(sDP & "minusTol_X"))
                            CSVFeature.IsChangeOn_LoTolItem_1 = False
                        End If
                        If CSVFeature.IsChangeOn_LoTolItem_2 Then
                            cmd.PutToolkitData(DimAxis_Y.LoTol, sDP & "minusTol_Y")
                            CSVFeature.IsChangeOn_LoTolItem_2 = False
                        End If
                        If CSVFeature.IsChangeOn_LoTolItem_3 Then
                            cmd.PutToolkitData(DimAxis_Z.LoTol, sDP & "minusTol_Z")
                            CSVFeature.IsChangeOn_LoTolItem_3 = False
                        End If
                        If CSVFeature.IsChangeOn_LoTolItem_4 Then
                            cmd.PutToolkitData(DimAxis_RT.LoTol, sDP & "minusTol_RT")
                            cmd.PutToolkitData(DimAxis_D.LoTol, sDP & "minusTol_D")
                            cmd.PutToolkitData(DimAxis_D.LoTol, sDP & "minusTol_W")
                            CSVFeature.IsChangeOn_LoTolItem_4 = False
                        End If
                        If CSVFeature.IsChangeOn_LoTolItem_5 Then
                            cmd.PutToolkitData(DimAxis_L.LoTol, sDP & "minusTol_L")
                            CSVFeature.IsChangeOn_LoTolItem_5 = False
                        End If

                        ' A change on any of I1, J1 or K1 rewrites all three components and clears
                        ' all three flags. The measured axis vector receives the nominal slot
                        ' vector, so Theo and Meas keys hold the same values after this block.
                        If CSVFeature.IsChangeOn_I1 OrElse CSVFeature.IsChangeOn_J1 OrElse CSVFeature.IsChangeOn_K1 Then
                            cmd.PutToolkitData(SlotVectorTheo.I, sDP & "TheoAxisVector.X")
                            cmd.PutToolkitData(SlotVectorTheo.J, sDP & "TheoAxisVector.Y")
                            cmd.PutToolkitData(SlotVectorTheo.K, sDP & "TheoAxisVector.Z")
                            cmd.PutToolkitData(SlotVectorTheo.I, sDP & "MeasAxisVector.X")
                            cmd.PutToolkitData(SlotVectorTheo.J, sDP & "MeasAxisVector.Y")
                            cmd.PutToolkitData(SlotVectorTheo.K, sDP & "MeasAxisVector.Z")
                            CSVFeature.IsChangeOn_I1 = False
                            CSVFeature.IsChangeOn_J1 = False
                            CSVFeature.IsChangeOn_K1 = False
                        End If

                        If CSVFeature.IsChangeOn_I2 OrElse CSVFeature.IsChangeOn_J2 OrElse CSVFeature.IsChangeOn_K2 Then

                            ' Pin vectors follow the same rule with the plane vector: nominal
                            ' values go to both the Theo and the Meas keys.
                            cmd.PutToolkitData(PlaneVector.I, sDP & "TheoPinVector.X")
                            cmd.PutToolkitData(PlaneVector.J, sDP & "TheoPinVector.Y")
                            cmd.PutToolkitData(PlaneVector.K, sDP & "TheoPinVector.Z")

                            cmd.PutToolkitData(PlaneVector.I, sDP & "MeasPinVector.X")
                            cmd.PutToolkitData(PlaneVector.J, sDP & "MeasPinVector.Y")
                            cmd.PutToolkitData(PlaneVector.K, sDP & "MeasPinVector.Z")

                            CSVFeature.IsChangeOn_I2 = False
                            CSVFeature.IsChangeOn_J2 = False
                            CSVFeature.IsChangeOn_K2 = False
                        End If


                        ' Optical settings are written only when the feature is marked as written
                        ' ESF_OPTICAL. The measurement type is "3" when the strategy name is a VW
                        ' hole or slot, otherwise "2".
                        If Not CSVFeature.IsWrittenAs Is Nothing AndAlso CSVFeature.IsWrittenAs.IsWrittenAS = ClsWriteMode.ENUM_WRITTEN_AS.ESF_OPTICAL Then

                            If VerifyIf.IsVWHoleOrSlot(CSVFeature.GetMessStrategyNameFromCSVFeatureOrOPR()) Then
                                cmd.PutToolkitData("3", "MeasurementTypeOptTact")
                            Else
                                cmd.PutToolkitData("2", "MeasurementTypeOptTact")
                            End If

                            ' The point cloud name defaults to the settings' CopID. Only a
                            ' CREATE_MP_SLET operation with a wrapped point replaces it with that
                            ' point's text field, and an empty or Nothing name writes no
                            ' PointCloudName key.
                            Dim CopID As String = CSVFeature.CSVSettings.CopID
                            Select Case CSVFeature.Operation
                                Case ENUM_OPERATION.CREATE_MP_SLET

                                    If Not CSVFeature.WrappedPOPunkt Is Nothing Then
                                        CopID = CSVFeature.WrappedPOPunkt.GetText(CType(3, PCDLRN.ENUM_FIELD_TYPES), 0)
                                    End If

                            End Select

                            If Not String.IsNullOrEmpty(CopID) Then
                                cmd.PutToolkitData(CopID, "PointCloudName")
                            End If

                        End If

                        ' Symmetrical is only ever set to True; a non-symmetrical feature leaves
                        ' the key as it is in the command.
                        If CSVFeature.IsSymmetrical Then
                            cmd.PutToolkitData(True, "Symmetrical")
                        End If


                        ' Reached only after every write above has run; any exception skips it,
                        ' and the initial False is returned.
                        bOK = True

                    End If

                End With

            Catch ex As Exception
                ' The error goes to a modal message box instead of to the caller, which sees only
                ' the False result.
                MessageBox.Show(ex.Message, "Write_VWFeature", MessageBoxButton.OK, MessageBoxImage.Error)
            End Try

            Return bOK

        End Function

#End Region

    End Class
End Namespace
