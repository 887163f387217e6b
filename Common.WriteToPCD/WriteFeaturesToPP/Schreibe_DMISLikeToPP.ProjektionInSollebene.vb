' Generates commands in the measurement program's command list that project edge or hole points
' into a nominal plane and then fit a 3D circle through the projected points. The two projection
' functions each build a plane from feature data, negate its normal if the feature is marked for
' flipping, and add it as a plane feature. They then add one projection-point command per source
' point, referencing that point's feature and the plane. Commands go into cmd.Parent, and cmd is
' reassigned to each command these functions add themselves. The edge-point function stores each
' new point ID on its entry in m_VW_PointsForFeatureMeasurement, and the circle function reads
' those IDs when it gets no reference list, so the edge-point function must run first in that
' case. Exceptions are caught inside each function and reported, and the result falls back to
' False or an empty string.
Imports Common.WriteToPCD.WriteFeaturesToPP
Imports CsvComments = Common.SerializableCommentClasses.Comments.CsvToPpComments
Imports CsvToPcdStrings = Common.SerializableCommentClasses.Comments.CsvToPpStrings
Imports Common.CommonEnumerations
Imports Common.Localization
Imports Common.Math.WAI
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.ProcessINSFile.VWLochmessung_Dreiecksvermessung

Imports PCDLRN
Imports Common.EllaVel
Imports Common.ProcessThePPCommands
Imports Common.ProcessThePPCommands.ProcessThePPCommands
Imports Common.SerializableCommentClasses
Imports Common.Math
Imports Common.ProcessINSFile.VWLochmessung


Namespace WriteFeaturesToPP
Partial Public Module Schreibe_DMISLikeToPP
    ''' <summary>
    ''' Forms the first half of the message-box caption in Schreibe_ConstructedCircle_Festfit3D,
    ''' giving "Schreibe_DMISLikeToPP - Schreibe_ConstructedCircle_Festfit3D".
    ''' </summary>
    Private Const ConstClassName As String = "Schreibe_DMISLikeToPP"

    ''' <summary>
    ''' Returns True only when the plane and every projection point were written without an
    ''' exception. On an exception the error goes to GenericExeptionMessage and the result stays
    ''' False, while commands added before the failure remain in the list. With an empty
    ''' m_VW_PointsForFeatureMeasurement only the plane is written and the result is True.
    ''' </summary>
    Public Function Schreibe_ProjektionAllerVWEdgePunkteInSollebene(ByRef cmd As PCDLRN.Command,
                                                                    ByVal curCSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature) As Boolean

        Schreibe_ProjektionAllerVWEdgePunkteInSollebene = False

        Try
            ' The owning collection is taken from the incoming cmd before cmd is reassigned to the
            ' commands added below.
            Dim coll As PCDLRN.Commands = cmd.Parent
            ' The plane comes directly from the CSV feature's X, Y, Z and I, J, K values, with no
            ' CAD-to-part transform, unlike the hole variant below.
            Dim planePoint As New Common.Math.WAI.Point(curCSVFeature.X, curCSVFeature.Y, curCSVFeature.Z)
            Dim planeVektor As New Common.Math.WAI.Vektor3(curCSVFeature.I, curCSVFeature.J, curCSVFeature.K)

            Dim cadPlane = New Common.Math.WAI.Plane(planePoint, planeVektor)

            Call Schreibe_KommentarNoReport(cmd, "$$ PUNKTPROJEKTION IN SOLLEBENE FUER " & curCSVFeature.CSVFeatureName, curCSVFeature.ArmAssignment)

            Dim plValues As New List(Of String)
            Dim partPlane As New Common.Math.WAI.Plane
            partPlane = cadPlane

            ' Only the normal is negated and the plane point stays, so a normal of (0, 0, 1)
            ' becomes (0, 0, -1). That negated normal goes into the plane's normal fields and into
            ' every projection point's normal fields.
            If curCSVFeature.IsMarkedForFlipVector = True Then
                partPlane.Vector = partPlane.Vector * -1
            End If

            ' One plane ID is drawn per call and reused as the second reference of every
            ' projection point in the loop.
            Dim PE_Plane_ID_Feature As String =
                GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.PLANE)

            ' When XML output is requested, the plane goes to m_XMLTextWriter and no command is
            ' added, so cmd keeps pointing at the command passed in.
            If (m_IsXMLFileAskedFor) Then
                Schreibe_PCDCommandsInXMLDatei.XMLSchreibe_GenericPlaneFeature(m_XMLTextWriter,
                                      partPlane.Point,
                                      partPlane.Vector,
                                       PE_Plane_ID_Feature)
            Else
                cmd = coll.Add(PCDLRN.OBTYPE.PCDOBTYPE_PLANE, True)
                Call Sub_AssignArm(cmd, curCSVFeature.ArmAssignment)

                ' The plane point is written to both the P0/P1 and the Q0/Q1 field sets, and the
                ' normal to both NX0..NZ0 and NX1..NZ1, so both sets hold identical values.
                cmd.PutText(PE_Plane_ID_Feature, ENUM_FIELD_TYPES.FTSTRG_LABEL0)
                cmd.Marked = True
                cmd.PutText(partPlane.X.ToString(), ENUM_FIELD_TYPES.FTDIST_PX0)
                cmd.PutText(partPlane.Y.ToString(), ENUM_FIELD_TYPES.FTDIST_PY0)
                cmd.PutText(partPlane.Z.ToString(), ENUM_FIELD_TYPES.FTDIST_PZ0)
                cmd.PutText(partPlane.X.ToString(), ENUM_FIELD_TYPES.FTDIST_PX1)
                cmd.PutText(partPlane.Y.ToString(), ENUM_FIELD_TYPES.FTDIST_PY1)
                cmd.PutText(partPlane.Z.ToString(), ENUM_FIELD_TYPES.FTDIST_PZ1)
                cmd.PutText(partPlane.I.ToString(), ENUM_FIELD_TYPES.FTDIST_NX0)
                cmd.PutText(partPlane.J.ToString(), ENUM_FIELD_TYPES.FTDIST_NY0)
                cmd.PutText(partPlane.K.ToString(), ENUM_FIELD_TYPES.FTDIST_NZ0)

                cmd.PutText(partPlane.X.ToString(), ENUM_FIELD_TYPES.FTDIST_QX0)
                cmd.PutText(partPlane.Y.ToString(), ENUM_FIELD_TYPES.FTDIST_QY0)
                cmd.PutText(partPlane.Z.ToString(), ENUM_FIELD_TYPES.FTDIST_QZ0)
                cmd.PutText(partPlane.X.ToString(), ENUM_FIELD_TYPES.FTDIST_QX1)
                cmd.PutText(partPlane.Y.ToString(), ENUM_FIELD_TYPES.FTDIST_QY1)
                cmd.PutText(partPlane.Z.ToString(), ENUM_FIELD_TYPES.FTDIST_QZ1)
                cmd.PutText(partPlane.I.ToString(), ENUM_FIELD_TYPES.FTDIST_NX1)
                cmd.PutText(partPlane.J.ToString(), ENUM_FIELD_TYPES.FTDIST_NY1)
                cmd.PutText(partPlane.K.ToString(), ENUM_FIELD_TYPES.FTDIST_NZ1)

                cmd.SetToggleString(2, ENUM_FIELD_TYPES.FTDIST_FMT0)
                cmd.SetToggleString(1, ENUM_FIELD_TYPES.FTDIST_DISPLAY0)
                cmd.SetToggleString(1, ENUM_FIELD_TYPES.FTSTRG_SUPPORT0)
            End If

            ' Each entry's HitOnFeature point is projected into partPlane and gets a fresh point
            ' ID. The projected coordinates fill the point fields, while the normal fields repeat
            ' the plane normal.
            For Each curVWEdgePoint In m_VW_PointsForFeatureMeasurement
                Dim PlaneID_To_ProjectPoint As String = curVWEdgePoint.HitOnFeatureID
                Dim point As New Common.Math.WAI.Point


                point = Structures.Point3.ProjectPointToPlane(curVWEdgePoint.HitOnFeature.Point, partPlane)

                Dim PE_EDGEPOINT_ID_Feature As String =
                GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)


                If (m_IsXMLFileAskedFor) Then
                    Call Schreibe_PCDCommandsInXMLDatei.XMLSchreibe_ConstructedProjectionPoint(m_XMLTextWriter, point,
                                           partPlane.Vector,
                                           PlaneID_To_ProjectPoint, PE_Plane_ID_Feature,
                                           PE_EDGEPOINT_ID_Feature)
                Else

                    cmd = coll.Add(PCDLRN.OBTYPE.PCDOBTYPE_CONSTPROJPOINT, True)
                    Call Sub_AssignArm(cmd, curCSVFeature.ArmAssignment)

                    cmd.PutText(PE_EDGEPOINT_ID_Feature, ENUM_FIELD_TYPES.FTSTRG_LABEL0)
                    cmd.Marked = True

                    cmd.PutText(point.X.ToString(), ENUM_FIELD_TYPES.FTDIST_PX0)
                    cmd.PutText(point.Y.ToString(), ENUM_FIELD_TYPES.FTDIST_PY0)
                    cmd.PutText(point.Z.ToString(), ENUM_FIELD_TYPES.FTDIST_PZ0)

                    cmd.PutText(partPlane.I.ToString(), ENUM_FIELD_TYPES.FTDIST_NX0)
                    cmd.PutText(partPlane.J.ToString(), ENUM_FIELD_TYPES.FTDIST_NY0)
                    cmd.PutText(partPlane.K.ToString(), ENUM_FIELD_TYPES.FTDIST_NZ0)

                    cmd.PutText(point.X.ToString(), ENUM_FIELD_TYPES.FTDIST_QX0)
                    cmd.PutText(point.Y.ToString(), ENUM_FIELD_TYPES.FTDIST_QY0)
                    cmd.PutText(point.Z.ToString(), ENUM_FIELD_TYPES.FTDIST_QZ0)

                    cmd.PutText(partPlane.I.ToString(), ENUM_FIELD_TYPES.FTDIST_NX1)
                    cmd.PutText(partPlane.J.ToString(), ENUM_FIELD_TYPES.FTDIST_NY1)
                    cmd.PutText(partPlane.K.ToString(), ENUM_FIELD_TYPES.FTDIST_NZ1)


                    ' Element 1 is the feature the edge point was measured on and element 2 is the
                    ' plane written before this loop, so that plane must exist under
                    ' PE_Plane_ID_Feature before these references are set.
                    cmd.PutText(PlaneID_To_ProjectPoint, ENUM_FIELD_TYPES.FTSTRG_ELEM, 1)  'Item0
                    cmd.PutText(PE_Plane_ID_Feature, ENUM_FIELD_TYPES.FTSTRG_ELEM, 2)       'Item1
                    cmd.SetToggleString(1, ENUM_FIELD_TYPES.FTSTRG_SUPPORT0)
                    cmd.SetToggleString(1, ENUM_FIELD_TYPES.FTTOGL_UPDATE0)

                End If
                ' The ID is stored in both XML and command modes.
                ' Schreibe_ConstructedCircle_Festfit3D collects these IDs as circle inputs when it
                ' receives no explicit reference list.
                curVWEdgePoint.ProjectedPointsOnPlaneID = PE_EDGEPOINT_ID_Feature
            Next
            Schreibe_ProjektionAllerVWEdgePunkteInSollebene = True
        Catch ex As Exception
            Call GenericExeptionMessage(ex, "Schreibe_ProjektionAllerVWEdgePunkteInSollebene")
        End Try
    End Function
    '''<summary>
    ''' Write CONSTPROJPOINT for Hitpattern-Points  and CONSTPLANE for  Hit-Pattern
    ''' </summary>
    Public Function Schreibe_ProjektionDerLochGruenPunkteInSollebene(ByRef cmd As PCDLRN.Command,
                                                                     ByVal curComment As String,
                                                                     ByVal curCSVFeature As ClsCSVFeature,
                                                                     ByRef curFeatureHits As clsVWHits,
                                                                     Optional ByVal sPlaneToProjectID As String = Nothing) As String

        ' Returns the ID of the plane used as the projection target, either newly created or the
        ' one passed in sPlaneToProjectID. An exception leaves the empty string, which callers can
        ' test to detect failure.
        Schreibe_ProjektionDerLochGruenPunkteInSollebene = String.Empty

        Try
            Dim MyCmdColl As PCDLRN.Commands = cmd.Parent

            Dim PlaneToProjectID As String = String.Empty


            ' Planename kommt von FeatureCenter
            Dim cadPlanePoint As Common.Math.WAI.Point =
                Transform_PointForward_CADToPart(m_CadToPartDMISMatrix, m_FeatureCenter)

            ' Vektor von FeatureVector
            Dim CadPlaneVector As Common.Math.WAI.Vektor3 =
                Transform_VectorForward_CADToPart(m_CadToPartDMISMatrix, m_FeatureNormalVector)


            ' For VWMP_CircleBestfit_2D, both plane centre and normal are transformed with the
            ' CAD-to-part matrix of the collection's current alignment instead of
            ' m_CadToPartDMISMatrix. Every other mode keeps the values computed just above. The
            ' same choice is repeated per hit below, so plane and points are handled in one frame.
            Select Case curCSVFeature.EnumVWMP
                Case ENUM_VWMP.VWMP_CircleBestfit_2D
                    cadPlanePoint = Transform_PointForward_CADToPart(MyCmdColl.CurrentAlignment.AlignmentCommand.CadToPartMatrix, m_FeatureCenter)
                    CadPlaneVector = Transform_VectorForward_CADToPart(MyCmdColl.CurrentAlignment.AlignmentCommand.CadToPartMatrix, m_FeatureNormalVector)
                Case Else
            End Select

            Dim cadPlane = New Common.Math.WAI.Plane(cadPlanePoint, CadPlaneVector)

            ' Same flip rule as in the edge-point variant: the normal is negated, the plane point
            ' is unchanged.
            If (curCSVFeature.IsMarkedForFlipVector = True) Then
                cadPlane.Vector = cadPlane.Vector * -1
            End If

            Call Schreibe_KommentarNoReport(cmd, curComment & " " & curCSVFeature.CSVFeatureName, curCSVFeature.ArmAssignment)

            Dim plValues As New List(Of String)

            'Feature Namen ermitteln (PE_Feature_ID)

            PlaneToProjectID = GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.PLANE)

            ' A plane command is added only when no plane ID is passed in; otherwise the given ID
            ' becomes the projection target. GetNextID has already been called above in both
            ' cases.
            If IsNothing(sPlaneToProjectID) Then
                cmd = MyCmdColl.Add(PCDLRN.OBTYPE.PCDOBTYPE_PLANE, True)
                Call Sub_AssignArm(cmd, curCSVFeature.ArmAssignment)
                cmd.Marked = True

                cmd.PutText(PlaneToProjectID, ENUM_FIELD_TYPES.FTSTRG_LABEL0)
                'Planevector
                cmd.PutText(cadPlane.X.ToString(), ENUM_FIELD_TYPES.FTDIST_PX0)
                cmd.PutText(cadPlane.Y.ToString(), ENUM_FIELD_TYPES.FTDIST_PY0)
                cmd.PutText(cadPlane.Z.ToString(), ENUM_FIELD_TYPES.FTDIST_PZ0)

                cmd.PutText(cadPlane.X.ToString(), ENUM_FIELD_TYPES.FTDIST_PX1)
                cmd.PutText(cadPlane.Y.ToString(), ENUM_FIELD_TYPES.FTDIST_PY1)
                cmd.PutText(cadPlane.Z.ToString(), ENUM_FIELD_TYPES.FTDIST_PZ1)

                cmd.PutText(cadPlane.I.ToString(), ENUM_FIELD_TYPES.FTDIST_NX0)
                cmd.PutText(cadPlane.J.ToString(), ENUM_FIELD_TYPES.FTDIST_NY0)
                cmd.PutText(cadPlane.K.ToString(), ENUM_FIELD_TYPES.FTDIST_NZ0)

                cmd.PutText(cadPlane.X.ToString(), ENUM_FIELD_TYPES.FTDIST_QX0)
                cmd.PutText(cadPlane.Y.ToString(), ENUM_FIELD_TYPES.FTDIST_QY0)
                cmd.PutText(cadPlane.Z.ToString(), ENUM_FIELD_TYPES.FTDIST_QZ0)

                cmd.PutText(cadPlane.X.ToString(), ENUM_FIELD_TYPES.FTDIST_QX1)
                cmd.PutText(cadPlane.Y.ToString(), ENUM_FIELD_TYPES.FTDIST_QY1)
                cmd.PutText(cadPlane.Z.ToString(), ENUM_FIELD_TYPES.FTDIST_QZ1)

                cmd.PutText(cadPlane.I.ToString(), ENUM_FIELD_TYPES.FTDIST_NX1)
                cmd.PutText(cadPlane.J.ToString(), ENUM_FIELD_TYPES.FTDIST_NY1)
                cmd.PutText(cadPlane.K.ToString(), ENUM_FIELD_TYPES.FTDIST_NZ1)


                cmd.SetToggleString(2, ENUM_FIELD_TYPES.FTDIST_FMT0)
                cmd.SetToggleString(1, ENUM_FIELD_TYPES.FTDIST_DISPLAY0)
                cmd.SetToggleString(1, ENUM_FIELD_TYPES.FTSTRG_SUPPORT0)
                cmd.ReDraw()
            Else
                PlaneToProjectID = sPlaneToProjectID
            End If
            Dim VWLochMessung = curCSVFeature.Hitpattern.VWLochMessung
            ' The list is emptied first, so after the loop it holds exactly one point ID per hit
            ' of this call in hit order, e.g. three hits give three IDs.
            VWLochMessung.ProjectedPointsOnPlaneID.Clear()

            For Each Hit In curFeatureHits

                ' The hit's vector point is transformed with the same matrix chosen for the plane,
                ' either the current alignment's for VWMP_CircleBestfit_2D or
                ' m_CadToPartDMISMatrix otherwise.
                Dim MyVectorPoint As Common.Math.WAI.VectorPoint
                Select Case curCSVFeature.EnumVWMP
                    Case ENUM_VWMP.VWMP_CircleBestfit_2D
                        MyVectorPoint = Transform_VectorPointForward_CADToPart(MyCmdColl.CurrentAlignment.AlignmentCommand.CadToPartMatrix,
                                                                        Hit.VP)
                    Case Else
                        MyVectorPoint = Transform_VectorPointForward_CADToPart(m_CadToPartDMISMatrix, Hit.VP)
                End Select
                Dim KreisLochID As String = Hit.ID
                Dim curEdgePoint_3D = New Common.Math.WAI.Point

                curEdgePoint_3D = MyVectorPoint.Point


                curEdgePoint_3D = Structures.Point3.ProjectPointToPlane(curEdgePoint_3D, cadPlane)

                Dim PunktLochID As String =
                    GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)

                Dim ProjectionRefIDs(1) As String

                ' The hit's own ID is the first reference and the plane ID the second, matching
                ' the element order used in the edge-point variant.
                ProjectionRefIDs(0) = KreisLochID
                ProjectionRefIDs(1) = PlaneToProjectID

                ' Schreibe_CONST_PROJ_POINT receives the new label, the two reference IDs and the
                ' arm assignment.
                Write_FeatureCommands.Schreibe_CONST_PROJ_POINT(cmd, PunktLochID, ProjectionRefIDs, curCSVFeature.ArmAssignment)
                VWLochMessung.ProjectedPointsOnPlaneID.Add(PunktLochID)

            Next Hit

            Schreibe_ProjektionDerLochGruenPunkteInSollebene = PlaneToProjectID
        Catch ex As Exception
            Call GenericExeptionMessage(ex, "Schreibe_ProjektionDerLochGruenPunkteInSollebene")

        End Try
    End Function


    ''' <summary>
    ''' Builds a 3D best-fit circle from a list of point IDs. Returns sFeatureID on success, or an
    ''' empty string after showing the exception message in a message box captioned with
    ''' FunctionName.
    ''' </summary>
    Public Function Schreibe_ConstructedCircle_Festfit3D(ByRef cmd As PCDLRN.Command,
                                      ByVal sFeatureID As String,
                                      ByVal curCSVFeature As ClsCSVFeature,
                                      Optional ByVal sREF_ID As List(Of String) = Nothing) As String

        Schreibe_ConstructedCircle_Festfit3D = String.Empty
        Dim FunctionName As String = String.Format(System.Globalization.CultureInfo.CurrentCulture, "{0} - {1}", ConstClassName, "Schreibe_ConstructedCircle_Festfit3D")
        Try
            Dim PlValues As New List(Of String)
            ' A passed sREF_ID is used as the input list. Otherwise the IDs come from
            ' m_VW_PointsForFeatureMeasurement, which requires each entry's
            ' ProjectedPointsOnPlaneID to have been set by
            ' Schreibe_ProjektionAllerVWEdgePunkteInSollebene. An empty list yields a circle with
            ' no input elements.
            If sREF_ID IsNot Nothing Then

                PlValues = sREF_ID
            Else

                For Each VWEdgePoint In m_VW_PointsForFeatureMeasurement
                    PlValues.Add(VWEdgePoint.ProjectedPointsOnPlaneID)
                Next
            End If

            Dim coll As PCDLRN.Commands = cmd.Parent

            ' Schreibe Kommentar
            Select Case curCSVFeature.EnumVWMP
                ' For these two circle modes no comment line is written here, per the inline
                ' notes; every other mode gets its own comment before the circle.
                Case ENUM_VWMP.VWMP_CircleBestfit_2D 'Kommentar kommt von Bestfitcircle
                Case ENUM_VWMP.VWMP_Circle_3D_BESTFIT ' Kommentar kommt von 2D PLANE
                Case Else
                    Call Schreibe_KommentarNoReport(cmd, "$$ BERECHNUNG KREIS BESTFIT-3D FUER " & curCSVFeature.CSVFeatureName, curCSVFeature.ArmAssignment)
            End Select

            Dim Point = curCSVFeature.Point
            Dim MyTempPoint As Common.Math.WAI.Point = Transform_PointForward_CADToPart(m_CadToPartDMISMatrix, Point)

            Dim vector = curCSVFeature.VectorUnflipped
            Dim MyTempVector As Common.Math.WAI.Vektor3 = Transform_VectorForward_CADToPart(m_CadToPartDMISMatrix, vector)


            Select Case curCSVFeature.GetMessStrategyName
                Case "TELRILIN_CB" 'Kommentar kommt von Bestfitcircle
                    Point = curCSVFeature.Point
                    Dim MyTempPoint2 = Transform_PointForward_CADToPart(coll.CurrentAlignment.AlignmentCommand.CadToPartMatrix, Point)
                    vector = curCSVFeature.VectorUnflipped
                    Dim MyTempVector2 = Transform_VectorForward_CADToPart(coll.CurrentAlignment.AlignmentCommand.CadToPartMatrix, vector)
            End Select
            ' The circle command is always added to the collection directly, with no XML branch,
            ' so cmd points at it afterwards.
            cmd = coll.Add(PCDLRN.OBTYPE.PCDOBTYPE_CIRCLE_3D, True)
            Call Sub_AssignArm(cmd, curCSVFeature.ArmAssignment)

            cmd.PutText(sFeatureID, ENUM_FIELD_TYPES.FTSTRG_LABEL0)
            cmd.Marked = True
            ' Element slots are numbered from 1, so IDs {"P1", "P2", "P3"} go to slots 1, 2 and 3
            ' in list order.
            For i As Integer = 0 To PlValues.Count - 1
                cmd.PutText(PlValues.Item(i), ENUM_FIELD_TYPES.FTSTRG_ELEM, i + 1)
            Next


            cmd.SetToggleString(1, ENUM_FIELD_TYPES.FTSTRG_SUPPORT0)
            cmd.SetToggleString(2, ENUM_FIELD_TYPES.FTBITS_CIRCTYPE0)

            cmd.SetToggleString(3, ENUM_FIELD_TYPES.FTTOGL_BESTFITTYPE0)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.FTTOGL_COMPONENT0)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.FTTOGL_UPDATE0)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.FTSTRG_SUPPORT2)
            cmd.PutText("3", ENUM_FIELD_TYPES.FTINTG_ALIGNTYPE)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.FTTOGL_CIRC_ALIGN0)
            cmd.PutText("0", ENUM_FIELD_TYPES.FTDIST_RADIUS0)
            ' The feature is evaluated once its label, inputs and toggles are all set, so the
            ' circle is computed from the referenced points before it is redrawn.
            cmd.FeatureCommand.Evaluate(PCDLRN.EVALUATION_TYPES.PCDEVAL_FULL)
            cmd.ReDraw()

            ' The command's unique ID pair is added to m_AddedFeatures only after evaluation and
            ' redraw succeed, so a circle whose setup threw is not recorded there.
            Dim oUid = New oCmdUid
            cmd.GetUniqueID(oUid.Hi, oUid.Lo)
            m_AddedFeatures.Add(oUid)
            Schreibe_ConstructedCircle_Festfit3D = sFeatureID
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, FunctionName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Function



End Module
End Namespace
