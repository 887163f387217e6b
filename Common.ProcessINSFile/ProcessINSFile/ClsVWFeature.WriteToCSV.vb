Option Strict Off
Option Explicit On

Imports Common.MathematicsCommon.Mathematics.Mathematics
Imports Common.CommonEnumerations.CommonEnumerations
Imports Common.Resources.Enumerations
Imports Common.ProcessINSFile.ProcessINSFile.VerifyIf
Imports Common.Utilities.StringUtilities
Imports Common.SerializableCommentClasses.SharedSerializableCommentClasses
Imports Common.ProcessThePPCommands.SharedPattern


Namespace ProcessINSFile

  Partial Public Class ClsVWFeature
    Inherits ClsVWFeatureBase
    Implements IVWFeature

    ''' <summary>
    ''' ''' <remarks>
    ''' 'VW Feature Handling
    ''' Used in  ProcessInsFile (region ProcessFeaturesInMSTLines)
    ''' </remarks>
    ''' </summary>
    Public Shared Function Write_ToCSVFile(ByRef SW As System.IO.StreamWriter, ByVal LocVWFeature As ClsVWFeature,
                                          ByVal LocTELRILIN_DefaultParams As oAllDefaults_TELRILIN,
                                          ByRef iTG As Integer,
                                          ByVal CSVSettings As oCSVSettings,
                                          Optional ByVal sMSTLine As String = Nothing,
                                          Optional ByVal sOPR As String = Nothing) As Boolean
      Dim bReturn As Boolean = False

      Try

        Dim var1StrPart1 As String = String.Empty
        Dim var2StrPart2 As String = String.Empty
        Dim solutionPoint As String = String.Empty

        ' These defaults set the field widths for the slot vector and the angle section when no
        ' slot vector is present.
        Dim additionalNulls As String = ",,,,"
        Dim thirdSectionAngles As String = ",,"

        ' A zero value leaves the field empty instead of writing "0.000".
        If LocVWFeature.Var1 <> 0 Then var1StrPart1 = LocVWFeature.Var1.ToString("F3")
        If LocVWFeature.Var2 <> 0 Then var2StrPart2 = LocVWFeature.Var2.ToString("F3")

        '//VA, VC & VH: Final Format
        '//DATUM,1,VD101,15.151,22.522,25.000,,,,,FLAT,7.100,5.000,,,,,ATOM,TG1,,PT000120
        '//VW Points: Final Format
        '//NOM,1,VI504,-0.2500,158.1250,56.8750,,,,,PT,PT111,,,158.1250,56.5000,-1.2000
        '//-0.2500,158.1250,56.8750,,,,,PT,PT111,,
        '//164.8125,181.2500,134.2500 186.1250,185.3750,149.5000 06.125 PT224
        If VerifyIf.IsVWStandardpart(LocVWFeature.MP) OrElse VerifyIf.IsVWPoint(LocVWFeature.MP) Then solutionPoint = ",,,,,"

        ' A non-zero plane vector replaces the empty five-field placeholder set for standard parts
        ' and points.
        If LocVWFeature.PlaneVector.I <> 0 OrElse LocVWFeature.PlaneVector.J <> 0 OrElse LocVWFeature.PlaneVector.K <> 0 Then
          Dim IValue As String = LocVWFeature.PlaneVector.I.ToString("F7")
          Dim JValue As String = LocVWFeature.PlaneVector.J.ToString("F7")
          Dim KValue As String = LocVWFeature.PlaneVector.K.ToString("F7")

          solutionPoint = ",,," & IValue & "," & JValue & "," & KValue
        End If


        ' For these MPs the THEO direction replaces any plane vector set just above, so this step
        ' must stay after the plane-vector check.
        Select Case LocVWFeature.MP
          Case "VWCA", "VWCD", "VWHA", "VWHD", "VWDG", "VWDI", "VWEG", "VWEI", "VWGA", "VWGD", "VWIG", "VWII"
            '//NOM,11,VA1,-6.120,225.295,208.606,6.12,0.000,0.000,0.000,FLAT,3.00,3.00,1.000, 7.944,-6.12,0.821,
            '//NOM,109,VC1,1.89091,179.125,51.0625,,,,,PT,PT-C,,,-0.7574,177.2692,-0.65,-3.5841,125.0103,14.2546,
            '//NOM,195,VM1,-266.3,70.4,122.51,,,,,FLAT,,,,-100.001,-9.999,6.121,,
            Dim IValue As String = LocVWFeature.THEO.I.ToString("F7")
            Dim JValue As String = LocVWFeature.THEO.J.ToString("F7")
            Dim KValue As String = LocVWFeature.THEO.K.ToString("F7")

            solutionPoint = ",,," & IValue & "," & JValue & "," & KValue

        End Select

        If LocVWFeature.SlotVectorTheo.I <> 0 OrElse LocVWFeature.SlotVectorTheo.J <> 0 OrElse LocVWFeature.SlotVectorTheo.K <> 0 Then
          Dim IValue As String = LocVWFeature.SlotVectorTheo.I.ToString("F7")
          Dim JValue As String = LocVWFeature.SlotVectorTheo.J.ToString("F7")
          Dim KValue As String = LocVWFeature.SlotVectorTheo.K.ToString("F7")

          ' The replacement keeps the same field count as the default: ",I,J,K," and ",,,," both
          ' hold four commas, and ",FLAT," matches ",," in width. Later type checks may still
          ' overwrite thirdSectionAngles.
          additionalNulls = "," & IValue & "," & JValue & "," & KValue & ","
          thirdSectionAngles = ",FLAT,"

        End If

        Dim TextCommand As String = String.Empty
        Dim SubCommand As String = String.Empty

        Dim bTextCommand As Boolean = False
        Dim bSubCommand As Boolean = False

        If (LocVWFeature.IsDimensionX OrElse
          LocVWFeature.IsDimensionY OrElse
          LocVWFeature.IsDimensionZ OrElse
          LocVWFeature.IsDimensionD OrElse
          LocVWFeature.IsDimensionL OrElse
          LocVWFeature.IsDimensionRT) Then
          ' IDs containing _01, _02 or _03 get no TG or TXT reference, so SubCommand stays empty
          ' and no tolerance group is written for them.
          If Not (LocVWFeature.ID.Contains("_01") OrElse
                 LocVWFeature.ID.Contains("_02") OrElse
                 LocVWFeature.ID.Contains("_03")) Then
            bSubCommand = True
            ' TG and TXT share the current iTG, so TXTn always belongs to TGn. iTG is advanced
            ' only after the tolerance group is written.
            SubCommand = "TG" & iTG

            If Not String.IsNullOrEmpty(LocVWFeature.T1) OrElse
               Not String.IsNullOrEmpty(LocVWFeature.T2) OrElse
               Not String.IsNullOrEmpty(LocVWFeature.T3) Then
              bTextCommand = True
              TextCommand = "TXT" & iTG
            End If
          End If
        End If
        Dim tString As String = String.Empty
        If Not sMSTLine Is Nothing Then

          ' tString is the second comma-separated field of the MST line. A line without a comma
          ' throws here, before the OPR line or any other line is written.
          tString = sMSTLine.Split(",")(1)

        End If


        '2019/02/11
        'Solution for 115532 - Syntax error caused by call of OPR...
        'The CSVExport writes an OPR command for every MP found if this command is available in the PP.
        'In the CSV Log we can see a call of OPR for a MP found in the PP
        ' But the MP command in ms00065.SET is contained within the MST/PST file...
        ' --> Don´t call OPR if this MP comes from a MSTLine.
        '21032019: ³I wouldn’t be comfortable doing this for all types of geometries as we 
        'can’t be certain that these OPR modules have built correct feature names such 
        'as planes/axis for directions etc…I recommend only doing this if the feature 
        'currently being processed is the VW feature. Whether we need a flag on the feature 
        'class to identify the VW feature at this stage I’ll need to look at the conditions 
        'within CreateVWFeatureArray()³.}
        If (Not sOPR Is Nothing) Then
          ' The OPR line is written before the feature line, and only when the caller supplies
          ' one.
          SW.WriteLine(sOPR)

        End If

        If LocVWFeature.MP Is Nothing Then
          ' A missing MP is taken from characters 13 and 14 of the ID, e.g. an ID with "CA" there
          ' gives "VWCA". An ID shorter than 14 characters throws here and ends the export of this
          ' feature.
          LocVWFeature.MP = "VW" & LocVWFeature.ID.Substring(12, 2)
        End If
        Dim sMP As String = LocVWFeature.MP.Substring(2, 2)
        Dim csvCommand As String = "PT"
        Dim sID As String = "INNER"

        If VerifyIf.IsVWHole(LocVWFeature.MP) OrElse LocVWFeature.MP = "VWLC" Then
          csvCommand = "CIR"
        ElseIf VerifyIf.IsVWSlot(LocVWFeature.MP) Then
          csvCommand = "SLT"
        ElseIf VerifyIf.IsVWContourPoint(LocVWFeature.MP) Then
          sID = LocVWFeature.SliceCADPlaneID
          ' A contour point becomes PT-C only when an OPR line is supplied. Otherwise it stays PT
          ' and uses its slice plane ID.
          If Not String.IsNullOrEmpty(sOPR) Then
            csvCommand = "PT-C"
          End If
        ElseIf VerifyIf.IsVWStandardpart(LocVWFeature.MP) Then
          ' Standard parts write empty var fields and an empty ID, even when Var1 or Var2 is set.
          sID = ""
          var1StrPart1 = ""
          var2StrPart2 = ""
        ElseIf VerifyIf.IsVWPoint(LocVWFeature.MP) Then
          sID = ""
          Select Case LocVWFeature.MP
            Case "VWAC"
              sID = LocVWFeature.SliceCADPlaneID
          End Select
        ElseIf VerifyIf.IsVWPolygon(LocVWFeature.MP) Then
          csvCommand = "HEX"
          ' A polygon resets the angle section to empty, which drops any FLAT set by a slot
          ' vector.
          thirdSectionAngles = ",,"
        ElseIf VerifyIf.IsVC(LocVWFeature.ID) Then
          csvCommand = "PT-C"
          sID = String.Empty
        ElseIf VerifyIf.IsVA(LocVWFeature.ID) Then
          csvCommand = "DIST-C"
          sID = String.Empty
        End If

        ' This runs after the type chain, so ROUND overrides the angle section chosen above.
        If VerifyIf.IsVWRoundSlot(LocVWFeature.MP) Then
          thirdSectionAngles = ",ROUND,"
        End If

        Dim distanceFromCornerString = String.Empty


        If (VerifyIf.IsVWSquareSlot(LocVWFeature.MP)) Then
          distanceFromCornerString = LocVWFeature.DistanceFromCorner.ToString("F3")
        End If
        Dim sX As String
        Dim sY As String
        Dim sZ As String
        If (VerifyIf.IsVA(LocVWFeature.ID)) Then
          sX = LocVWFeature.THEO.I.ToString("F3")
          sY = LocVWFeature.THEO.J.ToString("F3")
          sZ = LocVWFeature.THEO.K.ToString("F3")
          'Solution for issue 252022: Syntax error in generating CSF DIST-C  command
          ' --> The VA Point has wrong values in THEO.I,J,K
          ' --> This point was modified coming from SLTFile --> i,j,k = Point
          ' VA is processed as Distance from the origin of the Klassen Coordinatesystem.
          ' I,J,K holds the calculated DIST Values from the original DMS File.
          ' DIST values are the length of the vector from point in DMS File to the origin of the Klassen Coordinatesystem
          var1StrPart1 = GetDistanceForVA(LocVWFeature.THEO).ToString("F3")
        Else
          sX = LocVWFeature.THEO.I.ToString("F7")
          sY = LocVWFeature.THEO.J.ToString("F7")
          sZ = LocVWFeature.THEO.K.ToString("F7")
        End If

        'This is the first section of the CSV Generation...
        'For ExpectedOutput
        'This section is valid for VA/VC/VH Features
        '//DATUM,1,VD101,15.151,22.522,25.000,,,,,FLAT,7.100,5.000,,,,,ATOM,TG1,,PT000120

        Dim sVW As String = csvCommand & "," & LocVWFeature.ID & "," & LocVWFeature.THEO.X.ToString("F3") & "," & LocVWFeature.THEO.Y.ToString("F3") & "," & LocVWFeature.THEO.Z.ToString("F3") & "," & sX & "," & sY & "," & sZ & thirdSectionAngles & var1StrPart1 & "," & var2StrPart2 & additionalNulls & sID & "," & SubCommand & "," & LocVWFeature.Layer & "," & LocVWFeature.ActlThickness.ToString("F3")

        'This is the first section of the CSV Generation...
        'For ExpectedOutput
        'This section is valid for VW Features
        '//NOM,11,VA1,-6.120,225.295,208.606,6.12,0.000,0.000,0.000,FLAT,3.00,3.00,1.000, 7.944,-6.12,0.821,

        Dim sResult As String
        ' Both layouts put tString in the fourth field after the thickness: ",,,,T" gives empty,
        ' empty, empty, T and ",,D,C,T" gives empty, D, C, T. solutionPoint is appended only when
        ' an MST line was passed.
        If String.IsNullOrEmpty(distanceFromCornerString) AndAlso String.IsNullOrEmpty(TextCommand) Then
          sResult = sVW
          If Not String.IsNullOrEmpty(tString) Then
            sResult = sResult & ",,,," & tString & solutionPoint

          End If
        Else
          sResult = sVW & ",," & distanceFromCornerString & "," & TextCommand
          If Not String.IsNullOrEmpty(tString) Then
            sResult = sResult & "," & tString & solutionPoint

          End If
        End If
        SW.WriteLine(sResult)

        ' The feature line is flushed before the text and tolerance lines, so it survives a later
        ' failure in this method.
        SW.Flush()

        'This section if the TG-Group add. If output writes for special MPs are not wanted
        'then this part of output can be bypassed. (e.g. is not written for
        'the MP VWHFZ
        '//IMA,TXT2,,,,,,,,1.0000000,2.0000000,____
        '//IMA,TXT2,,,,,,,,,,LW0.3MM
        '//IMA,TXT2,,,,,,,,-1.0000000,-2.0000000,6mm deep.
        'In this Feature Line  the TXT_Commands will written (if available)
        'If a standard feature will be processed then the TXT-Command should not be written!
        Dim regMPVW As New System.Text.RegularExpressions.Regex("MP " & RegexPattern.PatternVWMP)

        Dim matchMP As System.Text.RegularExpressions.MatchCollection = Nothing

        If bTextCommand Then

          SW.WriteLine("TXT," & TextCommand & ",,,,,,,," & 3)

          ' Texts are written in the order T3, T2, T1. T3 and T1 are written only when
          ' IsT1WrittenToTheCSVFile is set, otherwise as a blank line, so the block keeps the
          ' three lines its header announces. A non-empty T2 is always written.
          If Not String.IsNullOrEmpty(LocVWFeature.T3) Then
            Dim T3 As String = LocVWFeature.T3
            matchMP = regMPVW.Matches(T3)
            ' The MP comment is removed only when exactly one match is found and the setting is
            ' on. Replace removes every occurrence of the matched text, and the result is then
            ' trimmed.
            If ((matchMP.Count = 1) AndAlso (CSVSettings.IsRemoveMPCommentDuringCSVExport)) Then
              Dim commandMPString As String = matchMP.Item(0).Value
              T3 = LocVWFeature.T3.Replace(commandMPString, "").Trim

            End If
            If LocTELRILIN_DefaultParams.IsT1WrittenToTheCSVFile Then
              SW.WriteLine(T3)
            Else
              SW.WriteLine("")
            End If

          Else
            ' An empty text writes a blank line instead of being dropped.
            SW.WriteLine("")
          End If
          If Not String.IsNullOrEmpty(LocVWFeature.T2) Then
            Dim T2 As String = LocVWFeature.T2
            matchMP = regMPVW.Matches(T2)
            If ((matchMP.Count = 1) AndAlso (CSVSettings.IsRemoveMPCommentDuringCSVExport)) Then
              Dim commandMPString As String = matchMP.Item(0).Value
              T2 = LocVWFeature.T2.Replace(commandMPString, "").Trim

            End If
            SW.WriteLine(T2)
          Else
            SW.WriteLine("")
          End If
          If Not String.IsNullOrEmpty(LocVWFeature.T1) Then
            Dim T1 As String = LocVWFeature.T1
            matchMP = regMPVW.Matches(T1)
            If ((matchMP.Count = 1) AndAlso (CSVSettings.IsRemoveMPCommentDuringCSVExport)) Then
              Dim commandMPString As String = matchMP.Item(0).Value
              T1 = LocVWFeature.T1.Replace(commandMPString, "").Trim

            End If
            '//New implementation Solution for Issue 203278
            If LocTELRILIN_DefaultParams.IsT1WrittenToTheCSVFile Then
              SW.WriteLine(T1)
            Else
              SW.WriteLine("")
            End If
          Else
            SW.WriteLine("")
          End If

        End If

        If Not sMSTLine Is Nothing Then

          '//Write EG Line 2nd Line
          SW.WriteLine(sMSTLine)

        End If
        '//Second Line VWxxx-Line
        '//TG,TG1,3,TOL1_X,TOL1_Y,TOL1_Z

        Dim i As Integer = 0


        ' This check looks only at the last three characters of the ID and skips any ending with
        ' "_0" plus one character, not just _01 to _03. An ID shorter than three characters
        ' throws.
        If Not LocVWFeature.ID.Substring(LocVWFeature.ID.Length - 3, 3).Contains("_0") Then

          Dim toleranceBase As String = "TOL" & iTG
          If LocVWFeature.IsDimensionX Then i = i + 1
          If LocVWFeature.IsDimensionY Then i = i + 1
          If LocVWFeature.IsDimensionZ Then i = i + 1
          If LocVWFeature.IsDimensionD Then i = i + 1
          If LocVWFeature.IsDimensionL Then i = i + 1
          If LocVWFeature.IsDimensionRT Then i = i + 1

          Dim sTG As String = "TG" & "," & SubCommand & "," & i

          ' Slot 3 is shared by D and RT. With Option Strict Off the integer 1 assigned below is
          ' stored as the string "1".
          Dim oneIfActive() = {"0", "0", "0", "0", "0"}
          Dim oCheckTolerance As New ClsCSVFeature
          oCheckTolerance.CSVFeatureName = LocVWFeature.ID
          If (oCheckTolerance.OutputFlags.Is_TolItem_1_ERuleDimension) Then oneIfActive(0) = "1"
          If (oCheckTolerance.OutputFlags.Is_TolItem_2_ERuleDimension) Then oneIfActive(1) = "1"
          If (oCheckTolerance.OutputFlags.Is_TolItem_3_ERuleDimension) Then oneIfActive(2) = "1"
          If (oCheckTolerance.OutputFlags.Is_TolItem_4_ERuleDimension) Then oneIfActive(3) = "1"
          If (oCheckTolerance.OutputFlags.Is_TolItem_5_ERuleDimension) Then oneIfActive(4) = "1"

          ' The feature's own dimension flags can only turn an entry on. A "1" set from the CSV
          ' feature output flags is never reset to "0".
          If (LocVWFeature.IsDimensionX) Then oneIfActive(0) = 1
          If (LocVWFeature.IsDimensionY) Then oneIfActive(1) = 1
          If (LocVWFeature.IsDimensionZ) Then oneIfActive(2) = 1
          If (LocVWFeature.IsDimensionD) Then oneIfActive(3) = 1
          If (LocVWFeature.IsDimensionL) Then oneIfActive(4) = 1
          If (LocVWFeature.IsDimensionRT) Then oneIfActive(3) = 1


          Dim listVWTolerances As New List(Of String)
          ' The count in the TG line is fixed per type and must match the TOL lines added below:
          ' slot 5 (X,Y,Z,B,L), hole or polygon 4 (X,Y,Z,B), point, contour point or standard part
          ' 4 (X,Y,Z,P), VC 3 (X,Y,Z). The flag count in i is kept only when no branch matches.
          If (VerifyIf.IsVWSlot(LocVWFeature.MP)) Then
            'NOM,55,VS502,467.304,140.034,37.557,,,,,SLT,TG4,,PT000249
            'ActID
            'Into SubCommand reference TG4,TG5,TG6... mstline
            sTG = "TG" & "," & SubCommand & "," & 5
          ElseIf (VerifyIf.IsVWHole(LocVWFeature.MP) OrElse VerifyIf.IsVWPolygon(LocVWFeature.MP)) Then
            'ActID
            'Into SubCommand reference TG4,TG5,TG6... mstline
            sTG = "TG" & "," & SubCommand & "," & 4
          ElseIf VerifyIf.IsVWPoint(LocVWFeature.MP) OrElse VerifyIf.IsVWContourPoint(LocVWFeature.MP) Then
            sTG = "TG" & "," & SubCommand & "," & 4
          ElseIf VerifyIf.IsVWStandardpart(LocVWFeature.MP) Then
            sTG = "TG" & "," & SubCommand & "," & 4
          ElseIf VerifyIf.IsVC(LocVWFeature.ID) Then
            sTG = "TG" & "," & SubCommand & "," & 3
          ElseIf VerifyIf.IsVA(LocVWFeature.ID) Then
            sTG = "TG" & "," & SubCommand & "," & 4
          End If
          sTG = sTG & "," & toleranceBase & "_X"

          ' Each TOL line is name, type code, lower and upper tolerance to three decimals, two
          ' empty fields, then the active flag for that item.
          listVWTolerances.Add("TOL,TOL" & iTG & "_X,10," & LocVWFeature.DimAxis_X.LoTol.ToString("F3") & "," & LocVWFeature.DimAxis_X.UpTol.ToString("F3") & ",,," & oneIfActive(0))

          sTG = sTG & "," & toleranceBase & "_Y"
          listVWTolerances.Add("TOL,TOL" & iTG & "_Y,11," & LocVWFeature.DimAxis_Y.LoTol.ToString("F3") & "," & LocVWFeature.DimAxis_Y.UpTol.ToString("F3") & ",,," & oneIfActive(1))

          sTG = sTG & "," & toleranceBase & "_Z"
          listVWTolerances.Add("TOL,TOL" & iTG & "_Z,12," & LocVWFeature.DimAxis_Z.LoTol.ToString("F3") & "," & LocVWFeature.DimAxis_Z.UpTol.ToString("F3") & ",,," & oneIfActive(2))

          If (VerifyIf.IsVWSlot(LocVWFeature.MP)) Then

            sTG = sTG & "," & toleranceBase & "_B"
            listVWTolerances.Add("TOL,TOL" & iTG & "_B,4," & LocVWFeature.DimAxis_D.LoTol.ToString("F3") & "," & LocVWFeature.DimAxis_D.UpTol.ToString("F3") & ",,," & oneIfActive(3))

            sTG = sTG & "," & toleranceBase & "_L"
            listVWTolerances.Add("TOL,TOL" & iTG & "_L,13," & LocVWFeature.DimAxis_L.LoTol.ToString("F3") & "," & LocVWFeature.DimAxis_L.UpTol.ToString("F3") & ",,," & oneIfActive(4))

          ElseIf (VerifyIf.IsVWHole(LocVWFeature.MP) OrElse VerifyIf.IsVWPolygon(LocVWFeature.MP)) Then

            sTG = sTG & "," & toleranceBase & "_B"
            listVWTolerances.Add("TOL,TOL" & iTG & "_B,4," & LocVWFeature.DimAxis_D.LoTol.ToString("F3") & "," & LocVWFeature.DimAxis_D.UpTol.ToString("F3") & ",,," & oneIfActive(3))

          ElseIf (VerifyIf.IsVWPoint(LocVWFeature.MP) OrElse VerifyIf.IsVWContourPoint(LocVWFeature.MP)) Then

            sTG = sTG & "," & toleranceBase & "_P"
            listVWTolerances.Add("TOL,TOL" & iTG & "_P,2," & LocVWFeature.DimAxis_RT.LoTol.ToString("F3") & "," & LocVWFeature.DimAxis_RT.UpTol.ToString("F3") & ",,," & oneIfActive(3))

          ElseIf VerifyIf.IsVWStandardpart(LocVWFeature.MP) Then
            '//Diameter of the standardpart** (Hole, Circle, Arc)
            sTG = sTG & "," & toleranceBase & "_P"
            listVWTolerances.Add("TOL,TOL" & iTG & "_P,2," & LocVWFeature.DimAxis_RT.LoTol.ToString("F3") & "," & LocVWFeature.DimAxis_RT.UpTol.ToString("F3") & ",,," & oneIfActive(3))

          ElseIf VerifyIf.IsVA(LocVWFeature.ID) Then
            '//Write DistanceVA
            sTG = sTG & "," & toleranceBase & "_E"
            listVWTolerances.Add("TOL,TOL" & iTG & "_E,4," & LocVWFeature.DimAxis_D.LoTol.ToString("F3") & "," & LocVWFeature.DimAxis_D.UpTol.ToString("F3") & ",,," & oneIfActive(3))


          End If
          ' The TG line and its TOL lines are built for every ID that passes the check above, but
          ' they are written only when a TG reference was assigned.
          If bSubCommand Then
            'add. line - like writeing the CommandLine for Tolerances
            SW.WriteLine(sTG)
            For Each sTol As String In listVWTolerances
              If SW Is Nothing = False Then
                SW.WriteLine(sTol)
              End If
            Next
            If LocVWFeature.IsDimensionX OrElse
               LocVWFeature.IsDimensionY OrElse
               LocVWFeature.IsDimensionZ OrElse
               LocVWFeature.IsDimensionD OrElse
               LocVWFeature.IsDimensionL OrElse
               LocVWFeature.IsDimensionRT Then
              ' iTG is passed ByRef, so the caller's counter moves on once for each feature that
              ' wrote a TG group, and the next feature gets fresh TG, TXT and TOL numbers.
              iTG += 1
            End If
          End If

        End If

        'add. Blank Line to CSVFile
        SW.WriteLine(String.Empty)
        bReturn = True


      Catch ex As Exception
        ' Exceptions are shown in a message box and not rethrown. Lines already written, including
        ' the flushed feature line, stay in the stream.
        Windows.MessageBox.Show(ex.Message, "VWFeature - Write_ToCSVFile()", Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
      End Try
      Return bReturn
    End Function
  End Class

End Namespace
