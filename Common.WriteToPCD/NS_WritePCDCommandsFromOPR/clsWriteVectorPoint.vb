' Inserts one vector point into the Pcdlrn command list right after a given command, built from a
' single surface hit's point and vector. The arm assignment is applied to the point command
' itself, and a fixed set of field options is written, with only the radius field taken from the
' feature's thickness. The point gets the next point ID, which is written back into the hit and
' returned. On Nothing or on error the result is an empty string, and errors are shown in a
' message box.
Imports System.Windows.Forms

Namespace NS_WritePCDCommandsFromOPR
Public Class clsWriteVectorPoint

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _CSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature

    Public Sub New(ByVal curCSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature)
        Try
            Me.CSVFeature = curCSVFeature
        Catch ex As Exception
            Dim strTitle As String = String.Format("{0} - Sub New()", NameOf(clsWriteVectorPoint))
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

    Public Function VektorPunktLochmessung(ByRef cmd As Pcdlrn.Command, ByRef _VWHit As ProcessINSFile.VWLochmessung.clsVWHit) As String
        Dim IDString As String = String.Empty
        Try
            If cmd Is Nothing Then
                Return String.Empty
            End If

            ' Both values are converted relative to the caller's command before the list is
            ' changed.
            Dim LocalFeaturePlaneVectorDMISCOORDS As Math.WAI.Vektor3 = _VWHit.VP.Vector.ToLocalCoordinates(cmd)
            Dim LocalFeatureCenterDMISCOORDS As Math.WAI.Point = _VWHit.VP.Point.ToLocalCoordinates(cmd)
            Dim Cmnds As Pcdlrn.Commands = cmd.Parent

            Cmnds.InsertionPointAfter(cmd)

            CurrentAlignment = Cmnds.CurrentAlignment.AlignmentCommand

            cmd = Cmnds.Add(Pcdlrn.OBTYPE.OB_VECTORPOINT, True)
            Cmnds.InsertionPointAfter(cmd)

            ' Unlike the plane writer, no separate arm command is inserted. The assignment goes
            ' onto the point command.
            WriteFeaturesToPP.Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked = True

            ' Fixed option indexes and texts for the point's fields. Only FIELD_RADIUS varies,
            ' taking CSVFeature.Thick.
            cmd.SetToggleString(3, Pcdlrn.ENUM_FIELD_TYPES.FIELD_SUPPORT, 0)
            cmd.PutText(CSVFeature.Thick, Pcdlrn.ENUM_FIELD_TYPES.FIELD_RADIUS, 0)
            cmd.SetToggleString(1, Pcdlrn.ENUM_FIELD_TYPES.FIELD_PROBEAXISMODE, 0)
            cmd.SetToggleString(3, Pcdlrn.ENUM_FIELD_TYPES.FIELD_MEASUREACTION, 0)
            cmd.SetToggleString(1, Pcdlrn.ENUM_FIELD_TYPES.FIELD_PROBEPLACEMENT, 0)
            cmd.PutText("NO", Pcdlrn.ENUM_FIELD_TYPES.FIELD_CLOSESTSOLN, 0)
            cmd.SetToggleString(1, Pcdlrn.ENUM_FIELD_TYPES.FIELD_TRACE, 0)
            cmd.SetToggleString(1, Pcdlrn.ENUM_FIELD_TYPES.FIELD_COUNTERSINKMODE, 0)
            cmd.SetToggleString(1, Pcdlrn.ENUM_FIELD_TYPES.FIELD_COUNTERSINKAXIS, 0)
            cmd.PutText("", Pcdlrn.ENUM_FIELD_TYPES.FIELD_SCHEDULING, 0)
            cmd.SetToggleString(1, Pcdlrn.ENUM_FIELD_TYPES.FIELD_FEATCONTROL, 0)
            cmd.PutText("0", Pcdlrn.ENUM_FIELD_TYPES.FIELD_HORIZSCALE, 0)
            cmd.PutText("NO", Pcdlrn.ENUM_FIELD_TYPES.FIELD_PTSHOWACTUAL, 0)
            cmd.PutText("1", Pcdlrn.ENUM_FIELD_TYPES.FIELD_PTNUMSURROUND, 0)
            cmd.SetToggleString(1, Pcdlrn.ENUM_FIELD_TYPES.FIELD_PTUSERDIRACTION, 0)

            Dim VectorPoint As Pcdlrn.FeatCmd = cmd.FeatureCommand
            VectorPoint.PutData(LocalFeaturePlaneVectorDMISCOORDS.ToPCDPointData, Pcdlrn.FDATA_TYPES.FDATA_NOM, Pcdlrn.FDATA_DATASET.FD_ACTUAL, Pcdlrn.FDATA_COORDSYS.FDATA_ZDIR, Cmnds.CurrentAlignment.ID)

            ' The same hit vector is used as the nominal, edge and curvature-centre vector.
            VectorPoint.PutData(LocalFeaturePlaneVectorDMISCOORDS.ToPCDPointData, Pcdlrn.FDATA_TYPES.FDATA_EDGEVEC, Pcdlrn.FDATA_DATASET.FD_ACTUAL, Pcdlrn.FDATA_COORDSYS.FDATA_ZDIR, Cmnds.CurrentAlignment.ID)
            VectorPoint.PutData(LocalFeaturePlaneVectorDMISCOORDS.ToPCDPointData, Pcdlrn.FDATA_TYPES.FDATA_CURVCENTVEC, Pcdlrn.FDATA_DATASET.FD_ACTUAL, Pcdlrn.FDATA_COORDSYS.FDATA_ZDIR, Cmnds.CurrentAlignment.ID)

            VectorPoint.PutData(LocalFeatureCenterDMISCOORDS.ToPCDPointData, Pcdlrn.FDATA_TYPES.FDATA_LOC, Pcdlrn.FDATA_DATASET.FD_ACTUAL, Pcdlrn.FDATA_COORDSYS.FDATA_ZDIR, Cmnds.CurrentAlignment.ID)


            ' The ID is assigned before evaluation, so the evaluated point carries its final name.
            VectorPoint.ID = WriteFeaturesToPP.GetID.GetNextID(CSVFeature, WriteFeaturesToPP.GetID.ENUM_GETNEXTID_TYPE.POINT)
            VectorPoint.Evaluate(Pcdlrn.EVALUATION_TYPES.EVAL_FULL)

            cmd.ReDraw()

            ' Moves the cursor behind the new point. Because cmd is ByRef, the caller's reference
            ' now points at it, so repeated calls chain the points in order.
            Cmnds.InsertionPointAfter(cmd)
            cmd.Marked = True

            ' Stores the ID on the hit so later code can refer to this point through the hit.
            _VWHit.ID = VectorPoint.ID
            IDString = VectorPoint.ID

        Catch ex As Exception
            ' On error the message is shown and an empty ID is returned, even if the point was
            ' already inserted.
            Dim strTitle As String = String.Format("{0} - {1}", NameOf(clsWriteVectorPoint), "VektorPunktLochmessung")
            MessageBox.Show(ex.Message, strTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        Return IDString
    End Function

End Class
End Namespace
