' Inserts into a PCDLRN part program the commands for one TELRILIN operation, beginning after the
' command it is handed. The method checks the operation's pairs for a fixed sequence of role names
' and writes only the roles it finds. These are pre-probing and form points, a tangent point with
' its cast plane and its intersection line against the form plane, and a corner plane from stored
' coordinates. The corner plane and that line feed a constructed feature that receives a quality
' criterion. Steps are linked only by generated IDs such as PLN_ or LN_ plus a feature name, which
' is why the blocks run in this order.
Imports Common.Math


Imports Common.ProcessINSFile
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.CommonEnumerations
Imports Common.PCDWrapper
Imports Common.SerializableCommentClasses.SerializableCommentClass
Imports CSVConverter
Imports CSVConverter.CSVPackage
Imports System.Windows


Namespace WriteFeaturesToPP
    Public Class Schreibe_BP


        ''' <summary>
        ''' Because cmd is ByRef and is reassigned by the corner-plane and constructed-feature
        ''' writers, the caller ends up holding the last command written when the corner role
        ''' exists. An exception aborts the rest of the sequence and appears as a warning box,
        ''' without removing commands already inserted.
        ''' </summary>
        Public Shared Sub Schreibe_TELRILIN_BP(ByRef cmd As PCDLRN.Command, ByVal curOPR As CSV_OPR)
            Try

                ' One measurement ID from the part program is shared by every auto surface point
                ' written below.
                Dim RMEAS As String = curOPR.CSVFeature.Get_RMEASIDFromPartProgram(cmd.Parent)
                Dim commands As PCDLRN.Commands = cmd.Parent
                ' Commands from this method start right after the command passed in.
                commands.InsertionPointAfter(cmd)

                Dim oCurRole As oPair = Nothing

                ' A missing role yields Nothing, and the matching commands are simply skipped.
                oCurRole = curOPR.Pairs.FindPairByRoleName("TELRILIN_PRE_PROBING_PT1")

                If Not oCurRole Is Nothing Then
                    ClsWriteFeaturesToPP.SchreibeAutoSurfaceFeatureForVWContourPoint(cmd, RMEAS, oCurRole, curOPR.ArmAssignment)
                End If

                oCurRole = curOPR.Pairs.FindPairByRoleName("TELRILIN_PRE_PROBING_PT2")

                If Not oCurRole Is Nothing Then
                    ClsWriteFeaturesToPP.SchreibeAutoSurfaceFeatureForVWContourPoint(cmd, RMEAS, oCurRole, curOPR.ArmAssignment)
                End If


                ' Stays empty if TELRILIN_FORM_PT2 is absent. The intersection line below then gets an
                ' empty second plane ID.
                Dim formPT2PlaneID As String = String.Empty
                oCurRole = curOPR.Pairs.FindPairByRoleName("TELRILIN_FORM_PT2")

                If Not oCurRole Is Nothing Then
                    ClsWriteFeaturesToPP.SchreibeAutoSurfaceFeatureForVWContourPoint(cmd, RMEAS, oCurRole, curOPR.ArmAssignment)
                    Schreibe_DMISLikeToPP.Schreibe_CONST_CAST_PLANE(cmd, oCurRole.CSVFeature, oCurRole.CSVFeature.ArmAssignment)
                    formPT2PlaneID = "PLN_" & oCurRole.CSVFeature.CSVFeatureName
                    ' The intersection line below refers to this plane only through this ID
                    ' string, so for a feature named A both must be PLN_A.
                    cmd.ID = formPT2PlaneID
                End If


                Dim TNG_PT2_PLN_ID As String = String.Empty
                Dim TNG_PT2_LN_ID As String = String.Empty

                ' Must come after TELRILIN_FORM_PT2 because the line intersects this point's plane with
                ' that plane.
                oCurRole = curOPR.Pairs.FindPairByRoleName("TELRILIN_TNG_PT")


                If Not oCurRole Is Nothing Then
                    ClsWriteFeaturesToPP.SchreibeAutoSurfaceFeatureForVWContourPoint(cmd, RMEAS, oCurRole, curOPR.ArmAssignment)
                    Schreibe_DMISLikeToPP.Schreibe_CONST_CAST_PLANE(cmd, oCurRole.CSVFeature, oCurRole.CSVFeature.ArmAssignment)
                    TNG_PT2_PLN_ID = "PLN_" & oCurRole.CSVFeature.CSVFeatureName
                    cmd.ID = TNG_PT2_PLN_ID
                    Schreibe_DMISLikeToPP.Schreibe_CONST_INT_LINE(cmd, TNG_PT2_PLN_ID, formPT2PlaneID, oCurRole.CSVFeature)
                    ' LN_ plus the feature name is also the second entry of the input list for the
                    ' constructed corner feature.
                    TNG_PT2_LN_ID = "LN_" & oCurRole.CSVFeature.CSVFeatureName
                    cmd.ID = TNG_PT2_LN_ID
                End If

                oCurRole = curOPR.Pairs.FindPairByRoleName("TELRILIN_FORM_PT1")

                If Not oCurRole Is Nothing Then
                    ClsWriteFeaturesToPP.SchreibeAutoSurfaceFeatureForVWContourPoint(cmd, RMEAS, oCurRole, curOPR.ArmAssignment)
                End If

                Dim PlaneIDCornerTNGPt As String = String.Empty

                ' Order matters: the corner plane first, then the intersection line from
                ' TELRILIN_TNG_PT, which is empty if that role was missing.
                Dim lnIDs As New List(Of String)

                oCurRole = curOPR.Pairs.FindPairByRoleName("TELRILIN_CORNER_TNG_PT")

                If Not oCurRole Is Nothing Then

                    Dim CSVFeature As ClsCSVFeature = oCurRole.CSVFeature
                    ' No probing is written for the corner role: its plane comes straight from the
                    ' stored X, Y, Z and I, J, K, with an empty addColumns dictionary.
                    Dim Pt As New WAI.Point(CSVFeature.X, CSVFeature.Y, CSVFeature.Z)
                    Dim Dir As New WAI.Vektor3(CSVFeature.I, CSVFeature.J, CSVFeature.K)
                    Dim addColumns As New Dictionary(Of String, String)

                    PlaneIDCornerTNGPt = "PLN_" & oCurRole.CSVFeature.CSVFeatureName
                    cmd = Schreibe_DMISLikeToPP.Schreibe_GenericFeature(cmd, "PLANE", PlaneIDCornerTNGPt, Pt, Dir, addColumns, curOPR.ArmAssignment)
                    cmd.ID = PlaneIDCornerTNGPt
                    lnIDs.Add(PlaneIDCornerTNGPt)
                    lnIDs.Add(TNG_PT2_LN_ID)

                    ' cmd now holds the constructed feature, named after the corner feature and
                    ' built from the corner plane and the intersection line in list order.
                    cmd = Schreibe_DMISLikeToPP.Schreibe_CONST_FEATURE(cmd, CType(516, PCDLRN.OBTYPE),
                                                                          lnIDs, curOPR.ArmAssignment,
                                                                          CSVFeature.CSVFeatureName, CSVFeature, New List(Of putTextItem), False)

                    ' Attaches the quality criterion to the constructed feature command returned
                    ' by the previous call.
                    Schreibe_DMISLikeToPP.Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, oCurRole.CSVFeature, Nothing, CType(2, PCDLRN.ENUM_DIM_OUTPUTTYPE), Nothing)


                End If

                ' Places the insertion point after the command cmd now refers to, so later writers
                ' continue after this block.
                commands.InsertionPointAfter(cmd)

            Catch ex As Exception
                ' The title carries the method name so the warning identifies its source.
                MessageBox.Show(ex.Message, "Schreibe_TELRILIN_BP()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
        End Sub


    End Class
End Namespace
