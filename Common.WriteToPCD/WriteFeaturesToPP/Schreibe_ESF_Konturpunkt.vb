' Builds contour-point commands in a PC-DMIS measurement program, one public routine for each
' contour type (VWBA, VWBD, VWBF, VWBH, VWBK, VWBM, VWBN, VWBP), from an operation record whose
' pairs carry role names. Each routine first moves the insertion point after the given command. It
' then reads the probing distances for its type from the operation's MST parameters and picks the
' CSV features whose role names match. Those features become pre-probing points (PPP1, PPP2) and
' contour points (DP1 up to DP5) on a VWContourPoint, which then writes itself after the command,
' and the arm is assigned last. An exception is reported through GenericExeptionMessage with the
' routine's name and is not rethrown to the caller.
Imports System.Math
Imports Common.Math.Basic_Math
Imports Common.ProcessingInstruction
Imports Common.ProcessINSFile
Imports Common.ProcessIPDFile
Imports Common.WriteToPCD.Debug_Helper
Imports Common.WriteToPCD.WriteFeaturesToPP.ESF_Circle
Imports Common.WriteToPCD.WriteFeaturesToPP.ESF_Cylinder
Imports Common.WriteToPCD.WriteFeaturesToPP.ESF_Distance
Imports Common.WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP
Imports PCDLRN
Imports System.Reflection
Imports Common.PCDWrapper
Imports Common.BasisKlassen

Namespace WriteFeaturesToPP
''' <summary>
''' The module holds no fields. Each call builds its own VWContourPoint, and the only thing the
''' routines have in common at run time is the PC-DMIS program reached through cmd. The arm flag
''' follows one rule throughout: AiP_AT passes False to Sub_AssignArm, and every other value passes
''' True.
''' </summary>
Public Module Schreibe_ESF_Konturpunkt
   ''' <summary>
   ''' Writes a VWBA contour point from two pre-probing points (TELRILIN_PRE_PROBING_PT1/PT2) and two
   ''' form points (TELRILIN_FORM_PT1/PT2), each with its own MST distance, then assigns the arm.
   ''' </summary>
   Public Sub Schreibe_TELRILIN_BA_ESF(ByRef curOPR As CSV_OPR, ByRef cmd As PCDLRN.Command, CSVSettings As ProcessINSFile.ProcessINSFile.oCSVSettings, Optional ByVal ArmAssignment As ENUM_ARMASSIGNMENT = ENUM_ARMASSIGNMENT.AiP_AT)
      Try
         ' Positioning the insertion point first is meant to make the commands inserted later in
         ' this call land directly after cmd, and not wherever the insertion point was left
         ' before.
         cmd.Parent.InsertionPointAfter(cmd)

         'Read MST Distances
         Dim distPPP1 As String
         Dim distPPP2 As String
         Dim distDP1 As String
         Dim distDP2 As String
         ' All four distances start as empty strings. When the operation has no MST,
         ' CreateFromCSVFeature then receives an empty distance rather than Nothing.
         distPPP1 = String.Empty : distPPP2 = String.Empty : distDP1 = String.Empty : distDP2 = String.Empty
         If curOPR.CSVFeature.MST IsNot Nothing Then
            Dim MST As ProcessINSFile.ProcessINSFile.oCSV_MST
            MST = curOPR.CSVFeature.MST
            ' The distances stay as text. Whatever FindParamValueByRolename returns for each role
            ' is passed on unparsed to CreateFromCSVFeature.
            distPPP1 = MST.FindParamValueByRolename("TELRILIN_DIST_PRE_PROBING_PT1")
            distPPP2 = MST.FindParamValueByRolename("TELRILIN_DIST_PRE_PROBING_PT2")
            distDP1 = MST.FindParamValueByRolename("TELRILIN_DIST_FORM_PT1")
            distDP2 = MST.FindParamValueByRolename("TELRILIN_DIST_FORM_PT2")
         End If
         ' The first constructor argument is the contour type. The same text is passed again to
         ' Write_VWContourPoint at the end, so the two must be kept in step when a type is added
         ' or renamed.
         Dim VWBA As New ProcessINSFile.ProcessINSFile.VWContourPoint("VWBA", curOPR)
         Dim ContourPointName As String = String.Empty
         'Preprobing Points

         For Each CurPair As oPair In curOPR.Pairs
            ' Exit For keeps the first pair with this role, and any later pair with the same role
            ' name is ignored. If no pair matches, PPP1 is not assigned here at all.
            If CurPair.RoleName = "TELRILIN_PRE_PROBING_PT1" Then
               VWBA.PPP1 = ClsVWFeature.CreateFromCSVFeature(CurPair.CSVFeature, CSVSettings, distPPP1)
               Exit For
            End If
         Next
         For Each CurPair As oPair In curOPR.Pairs
            If CurPair.RoleName = "TELRILIN_PRE_PROBING_PT2" Then
               VWBA.PPP2 = ClsVWFeature.CreateFromCSVFeature(CurPair.CSVFeature, CSVSettings, distPPP2)
               Exit For
            End If
         Next

         'Read contour points
         For Each CurPair As oPair In curOPR.Pairs
            If CurPair.RoleName = "TELRILIN_FORM_PT1" Then
               ' ContourPointName stays empty when there is no TELRILIN_FORM_PT1 pair, and
               ' Write_VWContourPoint then receives an empty name.
               ContourPointName = CurPair.CSVFeature.CSVFeatureName
               VWBA.DP1 = ClsVWFeature.CreateFromCSVFeature(CurPair.CSVFeature, CSVSettings, distDP1)
               Exit For
            End If
         Next
         For Each cPair In curOPR.Pairs
            If cPair.RoleName = "TELRILIN_FORM_PT2" Then
               VWBA.DP2 = ClsVWFeature.CreateFromCSVFeature(cPair.CSVFeature, CSVSettings, distDP2)
               Exit For
            End If
         Next
         ' Write_VWContourPoint runs even when some of PPP1, PPP2, DP1 or DP2 were never assigned
         ' because their roles were missing from the pairs.
         VWBA.Write_VWContourPoint(cmd, "VWBA", ContourPointName, curOPR)
         'External handling of arm assignment
         If ArmAssignment = ENUM_ARMASSIGNMENT.AiP_AT Then
            ' Example: with the default AiP_AT, Sub_AssignArm gets False as its third argument;
            ' with any other ENUM_ARMASSIGNMENT value it gets True.
            Sub_AssignArm(cmd, ArmAssignment, False)
         Else
            Sub_AssignArm(cmd, ArmAssignment, True)
         End If
      Catch ex As Exception
         ' The exception is reported here and swallowed, so the caller gets no exception and
         ' carries on with whatever it does next.
         GenericExeptionMessage(ex, "Schreibe_TELRILIN_BA_ESF")
      End Try
   End Sub
   ''' <summary>
   ''' Writes a VWBD contour point like VWBA, plus a third contour point from TELRILIN_CORNER_PT.
   ''' </summary>
   Public Sub Schreibe_TELRILIN_BD_ESF(ByRef curOPR As CSV_OPR, ByRef cmd As PCDLRN.Command, CSVSettings As ProcessINSFile.ProcessINSFile.oCSVSettings, Optional ByVal ArmAssignment As ENUM_ARMASSIGNMENT = ENUM_ARMASSIGNMENT.AiP_AT)
      Try
         cmd.Parent.InsertionPointAfter(cmd)

         'Read MST Distances
         Dim distPPP1 As String
         Dim distPPP2 As String
         Dim distDP1 As String
         Dim distDP2 As String
         distPPP1 = String.Empty : distPPP2 = String.Empty : distDP1 = String.Empty : distDP2 = String.Empty
         ' The distance block is the same as in the VWBA writer. No distance role is read for the
         ' corner point handled further down.
         If curOPR.CSVFeature.MST IsNot Nothing Then
            Dim MST As ProcessINSFile.ProcessINSFile.oCSV_MST
            MST = curOPR.CSVFeature.MST
            distPPP1 = MST.FindParamValueByRolename("TELRILIN_DIST_PRE_PROBING_PT1")
            distPPP2 = MST.FindParamValueByRolename("TELRILIN_DIST_PRE_PROBING_PT2")
            distDP1 = MST.FindParamValueByRolename("TELRILIN_DIST_FORM_PT1")
            distDP2 = MST.FindParamValueByRolename("TELRILIN_DIST_FORM_PT2")
         End If
         Dim VWBD As New ProcessINSFile.ProcessINSFile.VWContourPoint("VWBD", curOPR)
         Dim ContourPointName As String = String.Empty
         'Preprobing Points

         For Each CurPair As oPair In curOPR.Pairs
            If CurPair.RoleName = "TELRILIN_PRE_PROBING_PT1" Then
               VWBD.PPP1 = ClsVWFeature.CreateFromCSVFeature(CurPair.CSVFeature, CSVSettings, distPPP1)
               Exit For
            End If
         Next
         For Each CurPair As oPair In curOPR.Pairs
            If CurPair.RoleName = "TELRILIN_PRE_PROBING_PT2" Then
               VWBD.PPP2 = ClsVWFeature.CreateFromCSVFeature(CurPair.CSVFeature, CSVSettings, distPPP2)
               Exit For
            End If
         Next

         'Read contour points
         For Each CurPair As oPair In curOPR.Pairs
            If CurPair.RoleName = "TELRILIN_FORM_PT1" Then
               ContourPointName = CurPair.CSVFeature.CSVFeatureName
               VWBD.DP1 = ClsVWFeature.CreateFromCSVFeature(CurPair.CSVFeature, CSVSettings, distDP1)
               Exit For
            End If
         Next
         For Each cPair In curOPR.Pairs
            If cPair.RoleName = "TELRILIN_FORM_PT2" Then
               VWBD.DP2 = ClsVWFeature.CreateFromCSVFeature(cPair.CSVFeature, CSVSettings, distDP2)
               Exit For
            End If
         Next
         For Each cPair In curOPR.Pairs
            If cPair.RoleName = "TELRILIN_CORNER_PT" Then
               ' The corner point is created with distDP2, the TELRILIN_DIST_FORM_PT2 value, so it
               ' shares the second form point's distance. If there is no TELRILIN_CORNER_PT pair,
               ' DP3 is not set and the rest proceeds as for VWBA.
               VWBD.DP3 = ClsVWFeature.CreateFromCSVFeature(cPair.CSVFeature, CSVSettings, distDP2)
               Exit For
            End If
         Next
         ' Example: a TELRILIN_FORM_PT1 feature named K3 makes "K3" the name passed here, even
         ' though DP3 comes from a different pair.
         VWBD.Write_VWContourPoint(cmd, "VWBD", ContourPointName, curOPR)
         'External handling of arm assignment
         If ArmAssignment = ENUM_ARMASSIGNMENT.AiP_AT Then
            Sub_AssignArm(cmd, ArmAssignment, False)
         Else
            Sub_AssignArm(cmd, ArmAssignment, True)
         End If
      Catch ex As Exception
         ' Reported under this routine's own name, so a message can be traced back to the VWBD
         ' writer rather than the VWBA one.
         GenericExeptionMessage(ex, "Schreibe_TELRILIN_BD_ESF")
      End Try
   End Sub
   ''' <summary>
   ''' Writes a VWBF contour point whose pre-probing and contour points both come from TELRILIN_TNG_PT
   ''' and TELRILIN_FORM_PT1. Only PPP2 carries a probing distance.
   ''' </summary>
   Public Sub Schreibe_TELRILIN_BF_ESF(ByRef curOPR As CSV_OPR, ByRef cmd As PCDLRN.Command, CSVSettings As ProcessINSFile.ProcessINSFile.oCSVSettings, Optional ByVal ArmAssignment As ENUM_ARMASSIGNMENT = ENUM_ARMASSIGNMENT.AiP_AT)
      Try
         cmd.Parent.InsertionPointAfter(cmd)

         'Read MST Distances
         Dim distPPP1 As String
         Dim distDP1 As String
         distPPP1 = String.Empty : distDP1 = String.Empty
         If curOPR.CSVFeature.MST IsNot Nothing Then
            Dim MST As ProcessINSFile.ProcessINSFile.oCSV_MST
            MST = curOPR.CSVFeature.MST
            distPPP1 = MST.FindParamValueByRolename("TELRILIN_DIST_PRE_PROBING_PT1")
            distDP1 = MST.FindParamValueByRolename("TELRILIN_DIST_FORM_PT1")
         End If
         Dim VWBF As New ProcessINSFile.ProcessINSFile.VWContourPoint("VWBF", curOPR)
         Dim ContourPointName As String = String.Empty
         'Preprobing Points

         For Each CurPair As oPair In curOPR.Pairs
            If CurPair.RoleName = "TELRILIN_TNG_PT" Then
               Dim CurCSVFeature As ClsCSVFeature
               ' TELRILIN_TNG_PT serves as both the first pre-probing point and the first contour
               ' point. The "_01" suffix is added only to the clone, and DP1 is created from
               ' CurPair.CSVFeature itself.
               CurCSVFeature = CurPair.CSVFeature.Clone
               ' Example: a TELRILIN_TNG_PT feature named T5 yields a clone named T5_01 for PPP1,
               ' while DP1 is built from the pair's own feature, giving the pre-probing point and
               ' the contour point different names.
               CurCSVFeature.CSVFeatureName += "_01"
               VWBF.PPP1 = ClsVWFeature.CreateFromCSVFeature(CurCSVFeature, CSVSettings, "")
               VWBF.DP1 = ClsVWFeature.CreateFromCSVFeature(CurPair.CSVFeature, CSVSettings, "")

               Exit For
            End If
         Next
         'Read contour points
         For Each CurPair As oPair In curOPR.Pairs
            If CurPair.RoleName = "TELRILIN_FORM_PT1" Then
               ' ContourPointName comes from the TELRILIN_FORM_PT1 feature and not from
               ' TELRILIN_TNG_PT, even though TNG_PT supplies DP1.
               ContourPointName = CurPair.CSVFeature.CSVFeatureName
               Dim CurCSVFeature As ClsCSVFeature
               ' The same pattern applies to TELRILIN_FORM_PT1. The suffixed clone becomes PPP2 with
               ' the pre-probing distance distPPP1, and DP2 takes the pair's own feature with no
               ' distance.
               CurCSVFeature = CurPair.CSVFeature.Clone
               CurCSVFeature.CSVFeatureName += "_01"
               VWBF.PPP2 = ClsVWFeature.CreateFromCSVFeature(CurCSVFeature, CSVSettings, distPPP1)
               VWBF.DP2 = ClsVWFeature.CreateFromCSVFeature(CurPair.CSVFeature, CSVSettings, "")

               Exit For
            End If
         Next

         ' If TELRILIN_FORM_PT1 is missing, PPP2 and DP2 stay unset and the name is empty. If
         ' TELRILIN_TNG_PT is missing, PPP1 and DP1 stay unset. Either way the contour point is
         ' still written.
         VWBF.Write_VWContourPoint(cmd, "VWBF", ContourPointName, curOPR)
         'External handling of arm assignment
         If ArmAssignment = ENUM_ARMASSIGNMENT.AiP_AT Then
            Sub_AssignArm(cmd, ArmAssignment, False)
         Else
            Sub_AssignArm(cmd, ArmAssignment, True)
         End If
      Catch ex As Exception
         GenericExeptionMessage(ex, "Schreibe_TELRILIN_BF_ESF")
      End Try
   End Sub
   ''' <summary>
   ''' Writes a VWBH contour point from two pre-probing points and four contour points. It looks
   ''' them up with LINQ queries instead of search loops and hands every result, even Nothing,
   ''' straight to CreateFromCSVFeature.
   ''' </summary>
   Public Sub Schreibe_TELRILIN_BH_ESF(ByRef curOPR As CSV_OPR, ByRef cmd As PCDLRN.Command, CSVSettings As ProcessINSFile.ProcessINSFile.oCSVSettings, Optional ByVal ArmAssignment As ENUM_ARMASSIGNMENT = ENUM_ARMASSIGNMENT.AiP_AT)
      Try
         cmd.Parent.InsertionPointAfter(cmd)

         'Read MST Distances
         Dim distPPP As String
         Dim distDP As String
         distPPP = String.Empty : distDP = String.Empty
         If curOPR.CSVFeature.MST IsNot Nothing Then
            Dim MST As ProcessINSFile.ProcessINSFile.oCSV_MST
            MST = curOPR.CSVFeature.MST
            ' Only the two _PT1 distance roles are read. Each value then applies to a whole group:
            ' distPPP to both pre-probing points and distDP to all four contour points.
            distPPP = MST.FindParamValueByRolename("TELRILIN_DIST_PRE_PROBING_PT1")
            distDP = MST.FindParamValueByRolename("TELRILIN_DIST_FORM_PT1")
         End If
         Dim VWBH As New ProcessINSFile.ProcessINSFile.VWContourPoint("VWBH", curOPR)
         Dim ContourPointName As String = String.Empty

         'Read preprobing points
         Dim tmpPreProbingCSVFeature As ClsCSVFeature
         ' SingleOrDefault yields Nothing when no pair has the role and throws
         ' InvalidOperationException when two or more pairs share it, which ends in the Catch
         ' below. String.Equals compares ordinally and case-sensitively.
         tmpPreProbingCSVFeature = (From x In curOPR.Pairs Where String.Equals(x.RoleName, "TELRILIN_PRE_PROBING_PT1") Select x.CSVFeature).SingleOrDefault
         Dim tmpProbingCSVFeature As ClsCSVFeature
         ' For this type the second pre-probing point comes from TELRILIN_PRE_PROBING_MID_PT; a
         ' TELRILIN_PRE_PROBING_PT2 pair, if present, is not read.
         tmpProbingCSVFeature = (From x In curOPR.Pairs Where String.Equals(x.RoleName, "TELRILIN_PRE_PROBING_MID_PT") Select x.CSVFeature).SingleOrDefault

         'Read contour points
         Dim tmpContourCSVFeature As ClsCSVFeature
         tmpContourCSVFeature = (From x In curOPR.Pairs Where String.Equals(x.RoleName, "TELRILIN_FORM_PT1") Select x.CSVFeature).SingleOrDefault
         Dim tmpContourTngPtCSVFeature As ClsCSVFeature
         ' DP2 is built from the TELRILIN_MID_PT pair and DP3 from TELRILIN_TNG_PT, whatever the variable
         ' names suggest.
         tmpContourTngPtCSVFeature = (From x In curOPR.Pairs Where String.Equals(x.RoleName, "TELRILIN_MID_PT") Select x.CSVFeature).SingleOrDefault
         Dim tmpContourCenterCSVFeature As ClsCSVFeature
         tmpContourCenterCSVFeature = (From x In curOPR.Pairs Where String.Equals(x.RoleName, "TELRILIN_TNG_PT") Select x.CSVFeature).SingleOrDefault
         Dim tmpContourTNGCenterCSVFeature As ClsCSVFeature
         tmpContourTNGCenterCSVFeature = (From x In curOPR.Pairs Where String.Equals(x.RoleName, "TELRILIN_MID_TNG_PT") Select x.CSVFeature).SingleOrDefault

         ' The pre-probing points are created with distPPP and the contour points with distDP. A
         ' role with no pair passes Nothing to CreateFromCSVFeature.
         VWBH.PPP1 = ClsVWFeature.CreateFromCSVFeature(tmpPreProbingCSVFeature, CSVSettings, distPPP)
         VWBH.PPP2 = ClsVWFeature.CreateFromCSVFeature(tmpProbingCSVFeature, CSVSettings, distPPP)
         VWBH.DP1 = ClsVWFeature.CreateFromCSVFeature(tmpContourCSVFeature, CSVSettings, distDP)
         VWBH.DP2 = ClsVWFeature.CreateFromCSVFeature(tmpContourTngPtCSVFeature, CSVSettings, distDP)
         VWBH.DP3 = ClsVWFeature.CreateFromCSVFeature(tmpContourCenterCSVFeature, CSVSettings, distDP)
         VWBH.DP4 = ClsVWFeature.CreateFromCSVFeature(tmpContourTNGCenterCSVFeature, CSVSettings, distDP)
         ' This throws when there is no TELRILIN_FORM_PT1 pair, since tmpContourCSVFeature is then
         ' Nothing. The Catch then skips writing the contour point and assigning the arm.
         ContourPointName = tmpContourCSVFeature.CSVFeatureName


         VWBH.Write_VWContourPoint(cmd, "VWBH", ContourPointName, curOPR)
         'External handling of arm assignment
         If ArmAssignment = ENUM_ARMASSIGNMENT.AiP_AT Then
            Sub_AssignArm(cmd, ArmAssignment, False)
         Else
            Sub_AssignArm(cmd, ArmAssignment, True)
         End If
      Catch ex As Exception
         ' Both a missing TELRILIN_FORM_PT1 pair and a duplicated role name arrive here, and in
         ' both cases nothing has been written and no arm is assigned.
         GenericExeptionMessage(ex, "Schreibe_TELRILIN_BH_ESF")
      End Try
   End Sub
   ''' <summary>
   ''' Writes a VWBK contour point using the BK-specific distance roles and the cut point pairs
   ''' TELRILIN_PRE_PROBING_CUT_PT and TELRILIN_CUT_PT.
   ''' </summary>
   Public Sub Schreibe_TELRILIN_BK_ESF(ByRef curOPR As CSV_OPR, ByRef cmd As PCDLRN.Command, CSVSettings As ProcessINSFile.ProcessINSFile.oCSVSettings, Optional ByVal ArmAssignment As ENUM_ARMASSIGNMENT = ENUM_ARMASSIGNMENT.AiP_AT)
      Try
         cmd.Parent.InsertionPointAfter(cmd)

         'Read MST Distances
         Dim distPPP As String
         Dim distPPP2 As String
         Dim distDP As String
         ' Three distances are read instead of four. No TELRILIN_DIST_PRE_PROBING_PT2 or
         ' TELRILIN_DIST_FORM_PT2 role is looked up for this type.
         distPPP = String.Empty : distPPP2 = String.Empty : distDP = String.Empty
         If curOPR.CSVFeature.MST IsNot Nothing Then
            Dim MST As ProcessINSFile.ProcessINSFile.oCSV_MST
            MST = curOPR.CSVFeature.MST
            distPPP = MST.FindParamValueByRolename("TELRILIN_DIST_PRE_PROBING_PT_BK")
            ' TELRILIN_OFFSET_PROBING_PT feeds both the cut pre-probing point PPP2 and the cut contour
            ' point DP2. PPP1 and DP1 use the BK-specific distance roles instead of the _PT1 ones.
            distPPP2 = MST.FindParamValueByRolename("TELRILIN_OFFSET_PROBING_PT")

            distDP = MST.FindParamValueByRolename("TELRILIN_DIST_FORM_PT_BK")
         End If
         Dim VWBK As New ProcessINSFile.ProcessINSFile.VWContourPoint("VWBK", curOPR)
         Dim ContourPointName As String = String.Empty
         'Preprobing Points

         For Each CurPair In curOPR.Pairs
            ' PPP1 still comes from the generic TELRILIN_PRE_PROBING_PT1 role; only its distance
            ' comes from the BK-specific role.
            If CurPair.RoleName = "TELRILIN_PRE_PROBING_PT1" Then
               VWBK.PPP1 = ClsVWFeature.CreateFromCSVFeature(CurPair.CSVFeature, CSVSettings, distPPP)
               Exit For
            End If
         Next
         For Each CurPair In curOPR.Pairs
            ' The cut pre-probing point takes the PPP2 slot, so a TELRILIN_PRE_PROBING_PT2 pair,
            ' if present, is not used by this type.
            If CurPair.RoleName = "TELRILIN_PRE_PROBING_CUT_PT" Then
               VWBK.PPP2 = ClsVWFeature.CreateFromCSVFeature(CurPair.CSVFeature, CSVSettings, distPPP2)
               Exit For
            End If
         Next

         'Read contour points
         For Each CurPair As oPair In curOPR.Pairs
            If CurPair.RoleName = "TELRILIN_FORM_PT1" Then
               ContourPointName = CurPair.CSVFeature.CSVFeatureName
               VWBK.DP1 = ClsVWFeature.CreateFromCSVFeature(CurPair.CSVFeature, CSVSettings, distDP)
               Exit For
            End If
         Next
         For Each cPair In curOPR.Pairs
            If cPair.RoleName = "TELRILIN_CUT_PT" Then
               ' Example: if the MST gives "5" for TELRILIN_OFFSET_PROBING_PT, both PPP2 and DP2
               ' receive the string "5". A missing TELRILIN_CUT_PT leaves DP2 unset while PPP2 is
               ' still filled.
               VWBK.DP2 = ClsVWFeature.CreateFromCSVFeature(cPair.CSVFeature, CSVSettings, distPPP2)
               Exit For
            End If
         Next

         ' The name still comes from TELRILIN_FORM_PT1, as in the other writers, and the cut
         ' points play no part in it.
         VWBK.Write_VWContourPoint(cmd, "VWBK", ContourPointName, curOPR)
         'External handling of arm assignment
         If ArmAssignment = ENUM_ARMASSIGNMENT.AiP_AT Then
            Sub_AssignArm(cmd, ArmAssignment, False)
         Else
            Sub_AssignArm(cmd, ArmAssignment, True)
         End If

         Dim V1 = cmd.GetToolkitData("PPP1TheoCenter.X")
         Dim V2 = cmd.GetToolkitData("PPP2TheoCenter.X")
         Trace.WriteLine("")
      Catch ex As Exception
         GenericExeptionMessage(ex, "Schreibe_TELRILIN_BK_ESF")
      End Try
   End Sub
   ''' <summary>
   ''' Writes a VWBM contour point like VWBA, plus TELRILIN_TNG_PT as a third contour point without a
   ''' distance.
   ''' </summary>
   Public Sub Schreibe_TELRILIN_BM_ESF(ByRef curOPR As CSV_OPR, ByRef cmd As PCDLRN.Command, CSVSettings As ProcessINSFile.ProcessINSFile.oCSVSettings, Optional ByVal ArmAssignment As ENUM_ARMASSIGNMENT = ENUM_ARMASSIGNMENT.AiP_AT)
      Try
         cmd.Parent.InsertionPointAfter(cmd)

         'Read MST Distances
         Dim distPPP1 As String
         Dim distPPP2 As String
         Dim distDP1 As String
         Dim distDP2 As String
         distPPP1 = String.Empty : distPPP2 = String.Empty : distDP1 = String.Empty : distDP2 = String.Empty
         If curOPR.CSVFeature.MST IsNot Nothing Then
            Dim MST As ProcessINSFile.ProcessINSFile.oCSV_MST
            MST = curOPR.CSVFeature.MST
            ' The distance block matches the VWBA writer. No distance role is read for the
            ' TELRILIN_TNG_PT point added below.
            distPPP1 = MST.FindParamValueByRolename("TELRILIN_DIST_PRE_PROBING_PT1")
            distPPP2 = MST.FindParamValueByRolename("TELRILIN_DIST_PRE_PROBING_PT2")
            distDP1 = MST.FindParamValueByRolename("TELRILIN_DIST_FORM_PT1")
            distDP2 = MST.FindParamValueByRolename("TELRILIN_DIST_FORM_PT2")
         End If
         Dim VWBM As New ProcessINSFile.ProcessINSFile.VWContourPoint("VWBM", curOPR)
         Dim ContourPointName As String = String.Empty
         'Preprobing Points

         For Each CurPair As oPair In curOPR.Pairs
            If CurPair.RoleName = "TELRILIN_PRE_PROBING_PT1" Then
               VWBM.PPP1 = ClsVWFeature.CreateFromCSVFeature(CurPair.CSVFeature, CSVSettings, distPPP1)
               Exit For
            End If
         Next
         For Each CurPair As oPair In curOPR.Pairs
            If CurPair.RoleName = "TELRILIN_PRE_PROBING_PT2" Then
               VWBM.PPP2 = ClsVWFeature.CreateFromCSVFeature(CurPair.CSVFeature, CSVSettings, distPPP2)
               Exit For
            End If
         Next
         'Read contour points
         For Each CurPair As oPair In curOPR.Pairs
            If CurPair.RoleName = "TELRILIN_FORM_PT1" Then
               ContourPointName = CurPair.CSVFeature.CSVFeatureName
               VWBM.DP1 = ClsVWFeature.CreateFromCSVFeature(CurPair.CSVFeature, CSVSettings, distDP1)
               Exit For
            End If
         Next
         For Each cPair In curOPR.Pairs
            If cPair.RoleName = "TELRILIN_FORM_PT2" Then
               VWBM.DP2 = ClsVWFeature.CreateFromCSVFeature(cPair.CSVFeature, CSVSettings, distDP2)
               Exit For
            End If
         Next
         ' Unlike the VWBD writer, which gives its third contour point distDP2, the third contour
         ' point here gets an empty distance string.
         For Each cPair In curOPR.Pairs
            If cPair.RoleName = "TELRILIN_TNG_PT" Then
               VWBM.DP3 = ClsVWFeature.CreateFromCSVFeature(cPair.CSVFeature, CSVSettings, "")
               Exit For
            End If
         Next

         VWBM.Write_VWContourPoint(cmd, "VWBM", ContourPointName, curOPR)
         'External handling of arm assignment
         If ArmAssignment = ENUM_ARMASSIGNMENT.AiP_AT Then
            Sub_AssignArm(cmd, ArmAssignment, False)
         Else
            Sub_AssignArm(cmd, ArmAssignment, True)
         End If
      Catch ex As Exception
         ' Only the Catch stops the sequence. A missing role never raises anything in this
         ' routine; it just leaves its slot unset.
         GenericExeptionMessage(ex, "Schreibe_TELRILIN_BM_ESF")
      End Try
   End Sub
   ''' <summary>
   ''' Writes a VWBN contour point from up to six role-named pairs. The two pre-probing and two form
   ''' points get their own MST distances, and TELRILIN_TNG_PT becomes DP3 and
   ''' TELRILIN_CORNER_TNG_PT becomes DP4 with empty distances. Each pair is fetched once with
   ''' GetPairByRoleName and guarded by a Nothing check instead of a search loop.
   ''' </summary>
   Public Sub Schreibe_TELRILIN_BN_ESF(ByRef curOPR As CSV_OPR, ByRef cmd As PCDLRN.Command, CSVSettings As ProcessINSFile.ProcessINSFile.oCSVSettings, Optional ByVal ArmAssignment As ENUM_ARMASSIGNMENT = ENUM_ARMASSIGNMENT.AiP_AT)
      Try
         cmd.Parent.InsertionPointAfter(cmd)

         'Read MST Distances
         Dim distPPP1 As String
         Dim distPPP2 As String
         Dim distDP1 As String
         Dim distDP2 As String
         distPPP1 = String.Empty : distPPP2 = String.Empty : distDP1 = String.Empty : distDP2 = String.Empty
         If curOPR.CSVFeature.MST IsNot Nothing Then
            Dim MST As ProcessINSFile.ProcessINSFile.oCSV_MST
            MST = curOPR.CSVFeature.MST
            distPPP1 = MST.FindParamValueByRolename("TELRILIN_DIST_PRE_PROBING_PT1")
            distPPP2 = MST.FindParamValueByRolename("TELRILIN_DIST_PRE_PROBING_PT2")
            distDP1 = MST.FindParamValueByRolename("TELRILIN_DIST_FORM_PT1")
            distDP2 = MST.FindParamValueByRolename("TELRILIN_DIST_FORM_PT2")
         End If
         Dim VWBN As New ProcessINSFile.ProcessINSFile.VWContourPoint("VWBN", curOPR)
         Dim ContourPointName As String = String.Empty

         ' All six lookups run before any feature is created. A role with no pair makes its If
         ' block below skip, so that slot stays unset and no exception is raised for it.
         Dim PreProbing1 = curOPR.Pairs.GetPairByRoleName("TELRILIN_PRE_PROBING_PT1")
         Dim PreProbingMid2 = curOPR.Pairs.GetPairByRoleName("TELRILIN_PRE_PROBING_PT2")
         Dim ContourPoint1 = curOPR.Pairs.GetPairByRoleName("TELRILIN_FORM_PT1")
         Dim ContourPoint2 = curOPR.Pairs.GetPairByRoleName("TELRILIN_FORM_PT2")
         Dim VWGTNGPoint = curOPR.Pairs.GetPairByRoleName("TELRILIN_TNG_PT")
         ' This role is TELRILIN_CORNER_TNG_PT, not TELRILIN_CORNER_PT as used by the VWBD and
         ' VWBP writers.
         Dim TELRILINCornerPoint = curOPR.Pairs.GetPairByRoleName("TELRILIN_CORNER_TNG_PT")

         If PreProbing1 IsNot Nothing Then
            VWBN.PPP1 = ClsVWFeature.CreateFromCSVFeature(PreProbing1.CSVFeature, CSVSettings, distPPP1)
         End If

         If PreProbingMid2 IsNot Nothing Then
            VWBN.PPP2 = ClsVWFeature.CreateFromCSVFeature(PreProbingMid2.CSVFeature, CSVSettings, distPPP2)
         End If

         If ContourPoint1 IsNot Nothing Then
            ' The name is taken only inside the guard, so a missing TELRILIN_FORM_PT1 pair cannot
            ' throw here as it does in the VWBH writer.
            ContourPointName = ContourPoint1.CSVFeature.CSVFeatureName
            VWBN.DP1 = ClsVWFeature.CreateFromCSVFeature(ContourPoint1.CSVFeature, CSVSettings, distDP1)
         End If

         If ContourPoint2 IsNot Nothing Then
            VWBN.DP2 = ClsVWFeature.CreateFromCSVFeature(ContourPoint2.CSVFeature, CSVSettings, distDP2)
         End If
         If VWGTNGPoint IsNot Nothing Then
            ' DP3 and DP4 are created with an empty distance string, whatever the MST holds.
            VWBN.DP3 = ClsVWFeature.CreateFromCSVFeature(VWGTNGPoint.CSVFeature, CSVSettings, "")
         End If

         If TELRILINCornerPoint IsNot Nothing Then
            VWBN.DP4 = ClsVWFeature.CreateFromCSVFeature(TELRILINCornerPoint.CSVFeature, CSVSettings, "")
         End If

         VWBN.Write_VWContourPoint(cmd, "VWBN", ContourPointName, curOPR)
         'External handling of arm assignment
         If ArmAssignment = ENUM_ARMASSIGNMENT.AiP_AT Then
            Sub_AssignArm(cmd, ArmAssignment, False)
         Else
            Sub_AssignArm(cmd, ArmAssignment, True)
         End If
      Catch ex As Exception
         GenericExeptionMessage(ex, "Schreibe_TELRILIN_BN_ESF")
      End Try
   End Sub
   ''' <summary>
   ''' Writes a VWBP contour point with PPP1, PPP2 and DP1 to DP5, where several slots choose
   ''' between two roles. Only PPP1 and DP1 carry MST distances, and every other point gets an empty
   ''' distance string.
   ''' </summary>
   Public Sub Schreibe_TELRILIN_BP_ESF(ByRef curOPR As CSV_OPR, ByRef cmd As PCDLRN.Command, CSVSettings As ProcessINSFile.ProcessINSFile.oCSVSettings, Optional ByVal ArmAssignment As ENUM_ARMASSIGNMENT = ENUM_ARMASSIGNMENT.AiP_AT)
      Try
         cmd.Parent.InsertionPointAfter(cmd)

         'Read MST Distances
         Dim distPPP As String
         Dim distDP As String
         distPPP = String.Empty : distDP = String.Empty
         If curOPR.CSVFeature.MST IsNot Nothing Then
            Dim MST As ProcessINSFile.ProcessINSFile.oCSV_MST
            MST = curOPR.CSVFeature.MST
            distPPP = MST.FindParamValueByRolename("TELRILIN_DIST_PRE_PROBING_PT1")
            distDP = MST.FindParamValueByRolename("TELRILIN_DIST_FORM_PT1")
         End If
         Dim VWBP As New ProcessINSFile.ProcessINSFile.VWContourPoint("VWBP", curOPR)
         Dim ContourPointName As String = String.Empty
         ' One CurPair variable is reused for every lookup, so each FindPairByRoleName result is
         ' used before the next lookup overwrites it. Moving a lookup would change which pair a
         ' later line sees.
         Dim CurPair As oPair
         'PreProbing points

         CurPair = curOPR.Pairs.FindPairByRoleName("TELRILIN_PRE_PROBING_PT1")
         ' distPPP, from TELRILIN_DIST_PRE_PROBING_PT1, is used for PPP1 only.
         If CurPair IsNot Nothing Then VWBP.PPP1 = ClsVWFeature.CreateFromCSVFeature(CurPair.CSVFeature, CSVSettings, distPPP)

         ' TELRILIN_MID_PT takes precedence over TELRILIN_PRE_PROBING_PT2. The same pair also becomes DP2
         ' below, so PPP2's ID gets "_01" to set it apart from that contour point.
         CurPair = curOPR.Pairs.FindPairByRoleName("TELRILIN_MID_PT")
         If CurPair IsNot Nothing Then
            VWBP.PPP2 = ClsVWFeature.CreateFromCSVFeature(CurPair.CSVFeature, CSVSettings, "")
            ' Unlike the VWBF writer, the suffix goes onto the created feature's ID and not onto a
            ' cloned CSV feature name.
            VWBP.PPP2.ID += "_01"
         Else
            CurPair = curOPR.Pairs.FindPairByRoleName("TELRILIN_PRE_PROBING_PT2")
            ' The fallback TELRILIN_PRE_PROBING_PT2 feature gets neither a distance nor the _01
            ' suffix, because no contour point is built from the same pair in that case.
            If CurPair IsNot Nothing Then VWBP.PPP2 = ClsVWFeature.CreateFromCSVFeature(CurPair.CSVFeature, CSVSettings, "")
         End If

         'Read contour points
         CurPair = curOPR.Pairs.FindPairByRoleName("TELRILIN_FORM_PT1")
         If CurPair IsNot Nothing Then
            ContourPointName = CurPair.CSVFeature.CSVFeatureName
            ' distDP, from TELRILIN_DIST_FORM_PT1, is used for DP1 only.
            VWBP.DP1 = ClsVWFeature.CreateFromCSVFeature(CurPair.CSVFeature, CSVSettings, distDP)
         End If

         ' Same precedence as for PPP2: TELRILIN_MID_PT first, then TELRILIN_FORM_PT2. If both are missing,
         ' DP2 stays unset.
         CurPair = curOPR.Pairs.FindPairByRoleName("TELRILIN_MID_PT")
         If CurPair IsNot Nothing Then
            VWBP.DP2 = ClsVWFeature.CreateFromCSVFeature(CurPair.CSVFeature, CSVSettings, "")
         Else
            CurPair = curOPR.Pairs.FindPairByRoleName("TELRILIN_FORM_PT2")
            If CurPair IsNot Nothing Then VWBP.DP2 = ClsVWFeature.CreateFromCSVFeature(CurPair.CSVFeature, CSVSettings, "")
         End If

         CurPair = curOPR.Pairs.FindPairByRoleName("TELRILIN_TNG_PT")
         ' DP3 and DP4 have no fallback role. A missing TELRILIN_TNG_PT or TELRILIN_MID_TNG_PT
         ' leaves that slot unset.
         If CurPair IsNot Nothing Then VWBP.DP3 = ClsVWFeature.CreateFromCSVFeature(CurPair.CSVFeature, CSVSettings, "")
         CurPair = curOPR.Pairs.FindPairByRoleName("TELRILIN_MID_TNG_PT")
         If CurPair IsNot Nothing Then VWBP.DP4 = ClsVWFeature.CreateFromCSVFeature(CurPair.CSVFeature, CSVSettings, "")

         ' TELRILIN_EDGE_MID_PT is preferred, and TELRILIN_CORNER_PT is only looked up when it is absent.
         CurPair = curOPR.Pairs.FindPairByRoleName("TELRILIN_EDGE_MID_PT")
         If CurPair IsNot Nothing Then
            VWBP.DP5 = ClsVWFeature.CreateFromCSVFeature(CurPair.CSVFeature, CSVSettings, "")
         Else
            CurPair = curOPR.Pairs.FindPairByRoleName("TELRILIN_CORNER_PT")
            If CurPair IsNot Nothing Then VWBP.DP5 = ClsVWFeature.CreateFromCSVFeature(CurPair.CSVFeature, CSVSettings, "")
         End If

         ' Example: pairs with the roles TELRILIN_PRE_PROBING_PT1, TELRILIN_MID_PT,
         ' TELRILIN_FORM_PT1 and TELRILIN_CORNER_PT fill PPP1, PPP2 (with the _01 suffix), DP1,
         ' DP2 and DP5, while DP3 and DP4 stay unset.
         VWBP.Write_VWContourPoint(cmd, "VWBP", ContourPointName, curOPR)
         'External handling of arm assignment
         If ArmAssignment = ENUM_ARMASSIGNMENT.AiP_AT Then
            Sub_AssignArm(cmd, ArmAssignment, False)
         Else
            Sub_AssignArm(cmd, ArmAssignment, True)
         End If
      Catch ex As Exception
         ' Reported under this routine's name like the other writers. A failure anywhere above
         ' skips both the write and the arm assignment.
         GenericExeptionMessage(ex, "Schreibe_TELRILIN_BP_ESF")
      End Try
   End Sub

End Module
End Namespace
