' Inserts a measured plane into the Pcdlrn command list right after a given command, built from
' the feature's first surface hits. The arm assignment and a search sector are added first, and
' their UIDs are kept so they can be found again as the list grows. The plane is then added
' relative to the arm command, with one hit point per surface hit and optional approach moves. The
' new plane is registered under "Istebene1" in the feature's measured-element dictionary, and its
' ID is returned, or an empty string on Nothing or on error.
Imports System.Windows.Forms

Namespace NS_WritePCDCommandsFromOPR
Public Class clsWritePlane

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _CSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature

    Public Sub New(ByVal curCSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature)
        Try
            Me.CSVFeature = curCSVFeature
        Catch ex As Exception
            Dim strTitle As String = String.Format("{0} - Sub New()", NameOf(clsWritePlane))
            MessageBox.Show(ex.Message, strTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Public Property CSVFeature As ProcessINSFile.ProcessINSFile.ClsCSVFeature
        Get
            Return _CSVFeature
        End Get
        Set(value As ProcessINSFile.ProcessINSFile.ClsCSVFeature)
            _CSVFeature = value
        End Set
    End Property

    ''' <summary>
    ''' Set on each call from the command list's current alignment.
    ''' </summary>
    Property CurrentAlignment As Pcdlrn.AlignCmnd

    Public Function MessungIstEbene1(ByRef cmd As Pcdlrn.Command) As String
        Dim IDString As String = String.Empty
        Try
            If cmd Is Nothing Then
                Return String.Empty
            End If

            Dim LocalFeaturePlaneVectorDMISCOORDS As Math.WAI.Vektor3 = CSVFeature.GetPlaneVectorFlipDependent.ToLocalCoordinates(cmd)
            Dim LocalFeatureCenterDMISCOORDS As Math.WAI.Point = CSVFeature.GetFeatureCenterFlipDependent.ToLocalCoordinates(cmd)
            Dim Cmnds As Pcdlrn.Commands = cmd.Parent

            ' Makes the following Add calls insert directly behind the caller's command.
            Cmnds.InsertionPointAfter(cmd)

            CurrentAlignment = Cmnds.CurrentAlignment.AlignmentCommand

            Dim curVWHits As ProcessINSFile.VWLochmessung.clsVWSurfaceHits = CSVFeature.Hitpattern.VWLochMessung.GetIstebene1HitsFlipDependent

            ' Replaces the converted feature plane vector, so the plane and every hit take their
            ' direction from the surface hits' own vector.
            LocalFeaturePlaneVectorDMISCOORDS = curVWHits.Vektor.ToLocalCoordinates(cmd)

            cmd = Cmnds.Add(Pcdlrn.OBTYPE.OB_ARMASSIGN, True)
            WriteFeaturesToPP.Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked = True

            ' Kept as a UID so the arm command can be found again after more commands have been
            ' inserted.
            Dim UID_ArmCommand As New Common.PCDWrapper.ClsUID(cmd)

            cmd = Cmnds.Add(Pcdlrn.OBTYPE.OB_SEARCHSECTOR, True)
            Cmnds.InsertionPointAfter(cmd)
            cmd.Marked = True

            Dim UID_Searchsector = New Common.PCDWrapper.ClsUID(cmd)

            ' Goes back to the arm command by its UID, so the plane is added relative to it rather
            ' than after the search sector.
            cmd = UID_ArmCommand.FindCommandAndPositionCursorBehindIt
            cmd = Cmnds.Add(Pcdlrn.OBTYPE.PLANE_MEAS_FEAT, True)
            cmd.Marked = True
            ' Add throws if "Istebene1" already exists. The error is then shown and an empty ID
            ' returned, but the arm, plane and search-sector commands stay inserted.
            CSVFeature.GemesseneElementeDictionary.Add("Istebene1", New Common.PCDWrapper.ClsUID(cmd))

            Dim Plane As Pcdlrn.FeatCmd = cmd.FeatureCommand
            Plane.PutData(LocalFeaturePlaneVectorDMISCOORDS.ToPCDPointData, Pcdlrn.FDATA_TYPES.FDATA_NOM, Pcdlrn.FDATA_DATASET.FD_ACTUAL, Pcdlrn.FDATA_COORDSYS.FDATA_ZDIR, Cmnds.CurrentAlignment.ID)
            Plane.PutData(LocalFeatureCenterDMISCOORDS.ToPCDPointData, Pcdlrn.FDATA_TYPES.FDATA_LOC, Pcdlrn.FDATA_DATASET.FD_ACTUAL, Pcdlrn.FDATA_COORDSYS.FDATA_ZDIR, Cmnds.CurrentAlignment.ID)

            Plane.ID = WriteFeaturesToPP.GetID.GetNextID(CSVFeature, WriteFeaturesToPP.GetID.ENUM_GETNEXTID_TYPE.PLANE)
            ' Set before the hits are inserted and equal to the number of surface hits added in
            ' the loop.
            Plane.NumHits = curVWHits.Count

            For Each MeasuredHit As ProcessINSFile.VWLochmessung.clsVWHit In curVWHits

                ' Approach moves are written only for a plunged hole not measured in its own
                ' direction. Here the move follows the previous command, which is the plane or the
                ' last hit.
                If CSVFeature.IsVWPlungedHole = True AndAlso CSVFeature.IsMeasuredInDurchzugsRichtung = False Then
                    MeasuredHit.MoveToApproachHit.WriteMove(cmd)
                End If

                ' Converted relative to cmd, which at this point is the plane or the previous hit.
                Dim PointOnSearchSectorDMISCOORDS As Math.WAI.Point = MeasuredHit.Point.ToLocalCoordinates(cmd)

                Cmnds.InsertionPointAfter(cmd)

                ' Each hit goes behind the previous one, so hit order matches the order of
                ' curVWHits.
                cmd = Cmnds.Add(Pcdlrn.OBTYPE.OB_HITPOINT, True)
                Cmnds.InsertionPointAfter(cmd)
                cmd.Marked = True

                Dim HitPoint As Pcdlrn.FeatCmd = cmd.FeatureCommand
                ' All hits share the single surface vector as their nominal direction.
                HitPoint.PutData(LocalFeaturePlaneVectorDMISCOORDS.ToPCDPointData, Pcdlrn.FDATA_TYPES.FDATA_NOM, Pcdlrn.FDATA_DATASET.FD_ACTUAL, Pcdlrn.FDATA_COORDSYS.FDATA_ZDIR, Cmnds.CurrentAlignment.ID)
                HitPoint.PutData(PointOnSearchSectorDMISCOORDS.ToPCDPointData, Pcdlrn.FDATA_TYPES.FDATA_LOC, Pcdlrn.FDATA_DATASET.FD_ACTUAL, Pcdlrn.FDATA_COORDSYS.FDATA_ZDIR, Cmnds.CurrentAlignment.ID)

                If CSVFeature.IsVWPlungedHole = True AndAlso CSVFeature.IsMeasuredInDurchzugsRichtung = False Then
                    MeasuredHit.MoveToApproachHit.WriteMove(cmd)
                End If

            Next

            ' Evaluated only after all hits exist, so the plane is computed from them.
            Plane.Evaluate(Pcdlrn.EVALUATION_TYPES.EVAL_FULL)

            IDString = Plane.ID

            ' cmd is ByRef, so on success the caller's reference ends on the search-sector
            ' command.
            cmd = UID_Searchsector.FindCommandAndPositionCursorBehindIt

        Catch ex As Exception
            ' On any error the message is shown and the empty ID is returned. Commands inserted
            ' before the failure stay in the list.
            Dim strTitle As String = String.Format("{0} - {1}", NameOf(clsWritePlane), "MessungIstEbene1")
            MessageBox.Show(ex.Message, strTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        Return IDString
    End Function

End Class
End Namespace
