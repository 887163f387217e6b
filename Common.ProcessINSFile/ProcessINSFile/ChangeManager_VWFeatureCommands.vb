Imports System.Windows
Imports Common.PCDWrapper

Namespace ProcessINSFile
  ''' <summary>
  ''' This class will hold all commands that are used to build 1 VWFeature. It's main purpose is to find all commands of 1 VWFeature in the PCD after the command have been recreated.
  ''' This will be needed during checkIn() command.
  ''' This mehtod will find the first command of the VWFeature by searching for the StartMarker of the "Feature" command. To find the last command of the feature the ID_E and the 200 limit will be used.
  ''' 
  ''' It also will be used to refresh all PPEnvironment interactions.
  ''' </summary>
  ''' <remarks></remarks>
  Public Class ChangeManager_VWFeatureCommands
    Inherits List(Of IChangeManagerCommand)
#Region " Constructor(s) "

    Public Sub New(ByRef _ChangeManager_VWFeatureInPCD As ChangeManager_VWFeatureInPCD)

    End Sub 'New

#End Region 'Constructor(s)

#Region " Properties "
    Protected _UpdateCase As ENUM_UPDATE_CASE = ENUM_UPDATE_CASE.IsNotSupported
    Public Property UpdateCase() As ENUM_UPDATE_CASE
      Get
        Return Me._UpdateCase
      End Get
      Set(ByVal Value As ENUM_UPDATE_CASE)
        Me._UpdateCase = Value
      End Set
    End Property

#End Region 'Properties



    ''' <summary>
    ''' This is read once from the first alignment handled and kept for later calls. An empty value
    ''' means it has not been read yet.
    ''' </summary>
    Private sUseActiveAlignment As String = String.Empty
    ''' <summary>
    ''' Walks the feature's commands in list order. Alignments of the shift and offset kinds get
    ''' REF_ID 1 set to the localized active-alignment text and REF_ID 2 set to the previous entry
    ''' of CM_AlignCmds. Feature and move commands get their nominals restored.
    ''' </summary>
    Public Function RefreshVWFeature() As Boolean
      Dim bReturnValue As Boolean = False
      Try
        'Reload the AlignmentChain of existing Alignments and move them to modified VWFeatures.
        Dim chain_ChangeManager_AlignCmd As ChangeManager_AlignCmd = Nothing
        'Reload Alignments with existing RefID's and fix wrong Chains because of inserted Alignments. first create free space between FeatureStart and IXVIVANIpp_Begin, then move Alignment to new positions.
        For Each icmd As IChangeManagerCommand In Me
          Dim PCD_AlignCmd As ChangeManager_AlignCmd = TryCast(icmd, ChangeManager_AlignCmd)
          Dim PCD_FeatCmd As ChangeManager_FeatCmd = TryCast(icmd, ChangeManager_FeatCmd)
          Dim PCD_Move As ChangeManager_Move = TryCast(icmd, ChangeManager_Move)

          ' its an Align command
          If TypeOf icmd Is ChangeManager_AlignCmd Then
            chain_ChangeManager_AlignCmd = Nothing
            Dim startCommand As PCDLRN.Command = PCD_AlignCmd.START_ALIGN
            ' Read the stored second reference before comparing, so the check below sees what PCD
            ' currently holds.
            PCD_AlignCmd.SecondRefID = startCommand.GetText(PCDLRN.ENUM_FIELD_TYPES.REF_ID, 2)

            Dim alignCmds As ChangeManager_AlignCmds = PCD_AlignCmd.CM_AlignCmds
            ' The predecessor comes from the order of CM_AlignCmds, not from the order of this
            ' list.
            Dim current_AlignCmd_Index As Integer = PCD_AlignCmd.CM_AlignCmds.IndexOf(PCD_AlignCmd)

            Dim current_PCDAlign As PCDLRN.Command = PCD_AlignCmd(0)
            If String.IsNullOrEmpty(Me.sUseActiveAlignment) Then
              Me.sUseActiveAlignment = ExpressionPCD.UseActiveAlignmentLocalized(current_PCDAlign)
            End If


            ' insert the command from the command list in PCD
            Dim Parent_DoInsert As PCDLRN.Commands = current_PCDAlign.Parent
            ' Sets where PCD places newly inserted commands, directly after this alignment's first
            ' command.
            Parent_DoInsert.InsertionPointAfter(current_PCDAlign)

            Dim ID As String = Parent_DoInsert.CurrentAlignment.ID


            Select Case PCD_AlignCmd.AlignmentType
              Case ENUM_ALGN_TYPE.IS_ONE_ROTOFFSET,
                   ENUM_ALGN_TYPE.IS_ONE_TRANS,
                   ENUM_ALGN_TYPE.IS_ONE_TRANSOFFSET,
                   ENUM_ALGN_TYPE.HAS_TRANS_ALIGNMENT,
                   ENUM_ALGN_TYPE.IS_LEVEL_FEATURE_AND_ONE_ORIGIN,
                   ENUM_ALGN_TYPE.IS_ONE_LEVEL_FEATURE
                ' The first alignment in CM_AlignCmds has no predecessor, so its references are
                ' left untouched.
                If current_AlignCmd_Index > 0 Then
                  chain_ChangeManager_AlignCmd = alignCmds(current_AlignCmd_Index - 1)

                  If String.Equals(chain_ChangeManager_AlignCmd(0).ID, PCD_AlignCmd.SecondRefID) AndAlso String.Equals(Me.sUseActiveAlignment, PCD_AlignCmd.FirstRefID) Then
                    ' Both RefID's are the same
                  Else
                    'Update Refentity with the previous alignmentID
                    startCommand.PutText(Me.sUseActiveAlignment, PCDLRN.ENUM_FIELD_TYPES.REF_ID, 1)
                    startCommand.PutText(chain_ChangeManager_AlignCmd.ID, PCDLRN.ENUM_FIELD_TYPES.REF_ID, 2)
                    startCommand.ReDraw()
                    ' Read back after PutText so SecondRefID holds the value PCD kept, which the
                    ' check further down compares.
                    PCD_AlignCmd.SecondRefID = startCommand.GetText(PCDLRN.ENUM_FIELD_TYPES.REF_ID, 2)
                  End If
                End If

              Case ENUM_ALGN_TYPE.IS_NOMINAL_SHIFT
                'Just do nothing for that Alignment.


              Case Else
                ' The message does not stop the loop, and the alignment is still redrawn below.
                MessageBox.Show("Not yet supported AlignmentType: " & PCD_AlignCmd.AlignmentType.ToString, "ChangeManager_AlignCmds - RefreshVWFeature()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Select

            If chain_ChangeManager_AlignCmd IsNot Nothing Then
              Dim chain_PCDAlign As PCDLRN.Command = chain_ChangeManager_AlignCmd.START_ALIGN
              ' This is the same test as before the repair. A remaining mismatch only shows a
              ' message and the loop goes on.
              If Not (String.Equals(chain_ChangeManager_AlignCmd(0).ID, PCD_AlignCmd.SecondRefID) AndAlso String.Equals(Me.sUseActiveAlignment, PCD_AlignCmd.FirstRefID)) Then
                MessageBox.Show("Error in Alignmentchain: " & PCD_AlignCmd.AlignmentType.ToString & vbCrLf & vbCrLf & _
                                "Alignment ID = " & PCD_AlignCmd.ID & vbCrLf & _
                                "        REF_ID 1 :" & PCD_AlignCmd.FirstRefID & vbCrLf & _
                                "        REF_ID 1 :" & PCD_AlignCmd.SecondRefID & vbCrLf & _
                                "    PREV ALGN ID :" & chain_ChangeManager_AlignCmd.ID & vbCrLf & vbCrLf & _
                                "Error should have been fixed.", "ChangeManager_AlignCmds - RefreshVWFeature()", MessageBoxButton.OK, MessageBoxImage.Information)
              End If
            End If

            PCD_AlignCmd(0).ReDraw()
          End If

          If PCD_FeatCmd IsNot Nothing Then
            PCD_FeatCmd.RestoreNominals()
          End If

          If PCD_Move IsNot Nothing Then
            PCD_Move.RestoreNominals()
          End If


        Next icmd
        bReturnValue = True
      Catch ex As Exception
        ' An exception ends the walk, so commands after the failing one are neither relinked nor
        ' restored.
        MessageBox.Show(ex.Message, "ChangeManager_VWFeatureCommands - RefreshVWFeature()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
      Finally

      End Try
      Return bReturnValue
    End Function 'RefreshVWFeature

    ''' <summary>
    ''' Returns the first alignment whose start command ID matches exactly (case-sensitive), or
    ''' Nothing if none does.
    ''' </summary>
    Public Function FindAlgnCmdByID(ByVal sAlignmentID As String) As ChangeManager_AlignCmd
      Dim currentChangeManAlign As ChangeManager_AlignCmd = Nothing
      Try
        For Each icmd As IChangeManagerCommand In Me
          Dim alignCmd As ChangeManager_AlignCmd = TryCast(icmd, ChangeManager_AlignCmd)
          If alignCmd IsNot Nothing Then
            If String.Equals(sAlignmentID, alignCmd.START_ALIGN.ID) Then
              currentChangeManAlign = icmd
              Exit For
            End If
          End If 'TypeOf icmd Is ChangeManager_AlignCmd Then
        Next icmd
      Catch ex As Exception
        MessageBox.Show(ex.Message, "ChangeManager_AlignCmds - FindByAlignmentID()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try
      Return currentChangeManAlign
    End Function
    ''' <summary>
    ''' Returns the ID of the last IS_ONE_ROTOFFSET alignment that follows an IS_NOMINAL_SHIFT. The
    ''' scan starts at the beginning and stops at the first non-alignment command. Example:
    ''' NominalShift, Rot A, Rot B, Feature, Rot C gives B. Returns Nothing when no such alignment
    ''' exists.
    ''' </summary>
    Public Function FindLastRotAlgnID() As String
      Dim lastRotalgnID As String = Nothing
      Try
        Dim bSaveThisAlgnID As Boolean = False
        'Load last alignment ID of IsAlignNominalShift alignments commands of this feature.
        For Each icmd As IChangeManagerCommand In Me

          Dim alignCmd As ChangeManager_AlignCmd = TryCast(icmd, ChangeManager_AlignCmd)

          If alignCmd IsNot Nothing Then
            ' This is checked before the flag is set below, so the nominal shift itself never
            ' counts, only alignments after it.
            If bSaveThisAlgnID Then
              Select Case alignCmd.AlignmentType
                Case ENUM_ALGN_TYPE.IS_ONE_ROTOFFSET
                  lastRotalgnID = alignCmd.ID
              End Select
            End If

            Select Case alignCmd.AlignmentType
              Case ENUM_ALGN_TYPE.IS_NOMINAL_SHIFT ' the Workaround should be ended after this ALIGN_NOMINAL_SHIFT
                bSaveThisAlgnID = True
            End Select

          Else
            bSaveThisAlgnID = False
            Exit For
          End If


        Next icmd
      Catch ex As Exception
        MessageBox.Show(ex.Message, "ChangeManager_AlignCmds - FindLastRotAlgnID()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try
      Return lastRotalgnID
    End Function 'FindLastRotAlgnID

  End Class 'End of Class ChangeManager_VWFeatureCommands
End Namespace
