' Writes measurement and construction commands into a part program through the PCDLRN automation
' objects. The sphere writer reads module-level state: the CAD-to-part matrix and the current
' feature's center, normal and orientation vectors. These must already hold the current feature's
' values before it is called. The two edge-point helpers convert one vector point into part
' coordinates and pass it on to an auto-vector writer. The construction functions add a plane or a
' two-reference line after the given command and move the insertion point behind it. All functions
' swallow exceptions through GenericExeptionMessage and then return an empty string or Nothing.
Option Explicit On
Imports Common.BasisKlassen
Imports Common.Math.WAI
Imports Common.ProcessINSFile
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.ProcessINSFile.RapidChannels.ProcessRapidChannels
Imports Common.ProcessINSFile.VWLochmessung
Imports Common.WriteToPCD.WriteFeaturesToPP.GetID

Namespace WriteFeaturesToPP
    Partial Public Module Schreibe_DMISLikeToPP

#Region "Feature Messung"

        ''' <summary>
        ''' Adds one command of type 613 after the commands already in cmd's parent list and fills
        ''' it from module geometry, curCSVFeature and curFeatureHits. Because cmd is ByRef, the
        ''' caller's variable points to the new command afterwards. Returns sMeasFeatureID on
        ''' success, or an empty string if any step throws.
        ''' </summary>
        Public Function Schreibe_FeatureMessung_AutoSphere_DMISLike(ByRef cmd As PCDLRN.Command, ByRef curCSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature, ByVal curFeatureHits As List(Of Common.ProcessINSFile.VWLochmessung.clsVWHit), ByVal sMeasFeatureID As String) As String
            ' Stays the result when the Catch below is reached.
            Schreibe_FeatureMessung_AutoSphere_DMISLike = String.Empty
            Try
                'intro 
                Dim aCmds As PCDLRN.Commands = cmd.Parent
                Dim s_DefFeat1ID As String = String.Empty
                Dim s_DefFeat2ID As String = String.Empty

                'Strings for the feature type
                Dim sTYPE As String = String.Empty

                'Helpers
                Dim sHelpVar As String = String.Empty
                Dim sHelpVar2 As String = String.Empty
                Dim vGlobalNormalVec As New Common.Math.WAI.Vektor3
                Dim vGlobalMeasVec As New Common.Math.WAI.Vektor3
                Dim vpNormalMeasVecDown As New Common.Math.WAI.Vektor3

                Dim vCenterPoint As New Common.Math.WAI.Point

                Dim HelpNormalVec As New Common.Math.WAI.Vektor3

                ' The diameter comes from Var1 unless a standard part with a sphere entry exists.
                ' In that case its D value replaces it.
                Dim sVar1 As String = curCSVFeature.Var1

                'gibt es Normteil, dann Var1 übergeben
                If Not curCSVFeature.Normteil Is Nothing Then
                    If Not curCSVFeature.Normteil.Kugel Is Nothing Then
                        sVar1 = curCSVFeature.Normteil.Kugel.D.ToString
                    End If
                End If

                ' Built from the unflipped I/J/K, so fields 121-123 keep the original CAD
                ' direction even when the feature is marked for flipping.
                Dim vlocHelpNorm As New Common.Math.WAI.Vektor3(curCSVFeature.IUnflipped, curCSVFeature.JUnflipped, curCSVFeature.KUnflipped)

                'DMIS Transformation

                Dim globalNormalVec As Common.Math.WAI.Vektor3 = Transform_VectorForward_CADToPart(m_CadToPartDMISMatrix, m_FeatureNormalVector)
                ' All four geometry values pass through the same module matrix, so center, normals
                ' and orientation end up in one coordinate system.
                HelpNormalVec = Transform_VectorForward_CADToPart(m_CadToPartDMISMatrix, vlocHelpNorm)
                ' The orientation vector is the only one normalized below. The normal vectors are
                ' written as the transform returns them.
                vGlobalMeasVec = Transform_VectorForward_CADToPart(m_CadToPartDMISMatrix, m_FeatureOrientVector)
                vCenterPoint = Transform_PointForward_CADToPart(m_CadToPartDMISMatrix, m_FeatureCenter)

                'MessPunktVektor normieren
                vGlobalMeasVec = Common.Math.WAI.Structures.Vektor3.Normalize(vGlobalMeasVec)
                sHelpVar = String.Empty
                sHelpVar2 = String.Empty
                vpNormalMeasVecDown = New Common.Math.WAI.Vektor3
                ' The transformed CAD normal serves as center vector, normal vector and offset
                ' direction for the start values.
                vpNormalMeasVecDown = globalNormalVec

                'MELLETOR Hits transformieren und normieren
                Dim arrVectorPoints As New List(Of Common.Math.WAI.VectorPoint)
                ' Builds a normalized, part-coordinate copy of every hit. The hit loop near the
                ' end repeats this transformation for writing.
                For Each thisHit As Common.ProcessINSFile.VWLochmessung.clsVWHit In curFeatureHits
                    Dim curHit As New Common.Math.WAI.VectorPoint
                    curHit = Transform_VectorPointForward_CADToPart(m_CadToPartDMISMatrix, thisHit.VP)
                    curHit.Vector = Common.Math.WAI.Structures.Vektor3.Normalize(curHit.Vector)
                    arrVectorPoints.Add(curHit)
                Next


                'Schreibe Variable zum StandardPart, wenn so gemessen wurde
                If Not curCSVFeature.Normteil Is Nothing Then
                    ' Runs before the new command is added, so it receives the incoming cmd, not
                    ' the sphere command.
                    Call Schreibe_Variable_TELRILINStandardPart(cmd, curCSVFeature)
                End If

                'jetzt kann Schreibe_...  ausgeführt werden und die empfangenen Werte weiterverarbeitet oder gecheckt werden, ob
                'sie noch vorhanden sind. 

                'general command info
                cmd = aCmds.Add(CType(613, PCDLRN.OBTYPE), True)

                'Die Funktion kümmert sich intern drum, ob und welcher Arm definiert wird
                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)

                ' Field type 2 gets the caller's ID unchanged. The same string is the function's
                ' return value.
                cmd.PutText(sMeasFeatureID, CType(2, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.Marked = True

                Dim dSearchDist As Double
                ' The flip flag picks toggle value 3 or 2 for field 41 and decides whether Thick
                ' also moves the start point.
                If curCSVFeature.IsMarkedForFlipVector = False Then
                    cmd.SetToggleString(3, CType(41, PCDLRN.ENUM_FIELD_TYPES), 0)
                    ' Not flipped: Thick is written as given, even if empty, and the start point
                    ' stays on the center (offset 0).
                    cmd.PutText(curCSVFeature.Thick, CType(77, PCDLRN.ENUM_FIELD_TYPES), 0) 'KR-D-Tol/2 
                    dSearchDist = 0
                Else
                    cmd.SetToggleString(2, CType(41, PCDLRN.ENUM_FIELD_TYPES), 0)
                    'Bei NX-UGS muss sonst ein Thick=0 eingetragen werden, sonst erhält man Meldungen mit ThM <0 oder X
                    If String.IsNullOrEmpty(curCSVFeature.Thick) Then
                        ' Flipped with no thickness: an explicit "0" is written so the field is
                        ' never left empty, and the offset stays 0.
                        cmd.PutText("0", CType(77, PCDLRN.ENUM_FIELD_TYPES), 0)
                        dSearchDist = 0
                    Else
                        cmd.PutText(curCSVFeature.Thick, CType(77, PCDLRN.ENUM_FIELD_TYPES), 0) 'KR-D-Tol/2
                        ' Thick is a string converted implicitly to Double. Text that does not
                        ' parse throws, the Catch reports it, and the function returns an empty
                        ' string.
                        dSearchDist = curCSVFeature.Thick
                    End If
                End If


                'Zentrum
                Dim sXWert As String = (vCenterPoint.X + (vpNormalMeasVecDown.I * dSearchDist)).ToString(F)
                ' Start value = center + normal × offset. Example: center (10, 20, 30), normal (0,
                ' 0, 1), flipped with Thick "2" gives (10, 20, 32). With the offset at 0 the start
                ' equals the center.
                Dim sYWert As String = (vCenterPoint.Y + (vpNormalMeasVecDown.J * dSearchDist)).ToString(F)
                Dim sZWert As String = (vCenterPoint.Z + (vpNormalMeasVecDown.K * dSearchDist)).ToString(F)
                'Zentrumsposition
                cmd.PutText(vCenterPoint.X.ToString(F), CType(7, PCDLRN.ENUM_FIELD_TYPES), 0)
                ' Fields 7-9 receive the center itself, not the shifted start value.
                cmd.PutText(vCenterPoint.Y.ToString(F), CType(8, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(vCenterPoint.Z.ToString(F), CType(9, PCDLRN.ENUM_FIELD_TYPES), 0)
                'Zentrumvektor
                cmd.PutText(vpNormalMeasVecDown.I.ToString(F), CType(16, PCDLRN.ENUM_FIELD_TYPES), 0)
                ' Fields 16-18, 25-27 and 31-33 all receive the same transformed CAD normal.
                cmd.PutText(vpNormalMeasVecDown.J.ToString(F), CType(17, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(vpNormalMeasVecDown.K.ToString(F), CType(18, PCDLRN.ENUM_FIELD_TYPES), 0)
                'Orientiationsvektor
                cmd.PutText(vGlobalMeasVec.I.ToString(F), CType(103, PCDLRN.ENUM_FIELD_TYPES), 0)
                ' Fields 103-105 take the normalized orientation vector.
                cmd.PutText(vGlobalMeasVec.J.ToString(F), CType(104, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(vGlobalMeasVec.K.ToString(F), CType(105, PCDLRN.ENUM_FIELD_TYPES), 0)

                ' Fields 22-24 repeat the center in a second coordinate set.
                cmd.PutText(vCenterPoint.X.ToString(F), CType(22, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(vCenterPoint.Y.ToString(F), CType(23, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(vCenterPoint.Z.ToString(F), CType(24, PCDLRN.ENUM_FIELD_TYPES), 0)

                cmd.PutText(vpNormalMeasVecDown.I.ToString(F), CType(25, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(vpNormalMeasVecDown.J.ToString(F), CType(26, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(vpNormalMeasVecDown.K.ToString(F), CType(27, PCDLRN.ENUM_FIELD_TYPES), 0)
                'Fehlervektor die Startwerte
                cmd.PutText(sXWert, CType(19, PCDLRN.ENUM_FIELD_TYPES), 0)
                ' Fields 19-21 are the only place where the thickness offset shows up.
                cmd.PutText(sYWert, CType(20, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(sZWert, CType(21, PCDLRN.ENUM_FIELD_TYPES), 0)
                'Normalenvektor (hier wird die CAD-Normale senkrecht zur Oberfläche benutzt!!)
                cmd.PutText(vpNormalMeasVecDown.I.ToString(F), CType(31, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(vpNormalMeasVecDown.J.ToString(F), CType(32, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(vpNormalMeasVecDown.K.ToString(F), CType(33, PCDLRN.ENUM_FIELD_TYPES), 0)

                'Sphärendurchmesser
                'Nonius Var1
                cmd.PutText(sVar1, CType(34, PCDLRN.ENUM_FIELD_TYPES), 0)
                ' The same diameter text goes into fields 34 and 29.
                cmd.PutText(sVar1, CType(29, PCDLRN.ENUM_FIELD_TYPES), 0)

                cmd.SetToggleString(1, CType(40, PCDLRN.ENUM_FIELD_TYPES), 0) 'auf 1 setzen
                '######################
                'Abtast aktive Winkel
                '######################
                'Abgetastet: ganzer Kreis, da Vektor projeziert wurde
                cmd.PutText("0", CType(98, PCDLRN.ENUM_FIELD_TYPES), 1)
                ' Fields 98 and 99 are written at indices 1 and 2, not 0, so each holds two
                ' values. These four numbers are fixed and do not depend on the feature.
                cmd.PutText("51.05755873", CType(98, PCDLRN.ENUM_FIELD_TYPES), 2)

                cmd.PutText("360", CType(99, PCDLRN.ENUM_FIELD_TYPES), 1)
                cmd.PutText("90", CType(99, PCDLRN.ENUM_FIELD_TYPES), 2)

                ' Unlike the other vectors, this one comes from the unflipped CSV direction.
                cmd.PutText(HelpNormalVec.I.ToString(F), CType(121, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(HelpNormalVec.J.ToString(F), CType(122, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText(HelpNormalVec.K.ToString(F), CType(123, PCDLRN.ENUM_FIELD_TYPES), 0)

                cmd.SetToggleString(1, CType(39, PCDLRN.ENUM_FIELD_TYPES), 0)

                ' Fields 524-526 all get the text "<Current Alignment>".
                cmd.PutText("<Current Alignment>", CType(524, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText("<Current Alignment>", CType(525, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText("<Current Alignment>", CType(526, PCDLRN.ENUM_FIELD_TYPES), 0)

                cmd.SetToggleString(1, CType(51, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.SetToggleString(3, CType(233, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.SetToggleString(1, CType(533, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.SetToggleString(1, CType(162, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.SetToggleString(1, CType(287, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.SetToggleString(1, CType(288, PCDLRN.ENUM_FIELD_TYPES), 0)

                'Scanning Randabstand
                cmd.PutText("", CType(189, PCDLRN.ENUM_FIELD_TYPES), 0)
                ' Field 189 is cleared, then fields 70 and 71 get fixed values.
                cmd.PutText("5", CType(70, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText("2", CType(71, PCDLRN.ENUM_FIELD_TYPES), 0)

                cmd.SetToggleString(1, CType(73, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.SetToggleString(1, CType(45, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText("0", CType(79, PCDLRN.ENUM_FIELD_TYPES), 0)
                cmd.PutText("NO", CType(236, PCDLRN.ENUM_FIELD_TYPES), 0)


                ' Field index 0 holds the feature-level values. The counter is incremented before
                ' use, so the first hit writes to index 1 and n hits fill indices 1..n.
                Dim i_i As Integer = 0
                For Each clsHit As clsVWHit In curFeatureHits
                    i_i = i_i + 1
                    Dim curHit As New Common.Math.WAI.VectorPoint
                    ' Each hit is transformed with the same module matrix as the center, and its
                    ' vector is normalized before writing.
                    curHit = Transform_VectorPointForward_CADToPart(m_CadToPartDMISMatrix, clsHit.VP)
                    curHit.Vector = Common.Math.WAI.Structures.Vektor3.Normalize(curHit.Vector)
                    ' Field 359 is set to 0 at the hit's index here and again before the second
                    ' coordinate set.
                    cmd.SetToggleString(0, CType(359, PCDLRN.ENUM_FIELD_TYPES), i_i)

                    ' Fields 7-9 and 16-18 at the hit index carry the point and its normalized
                    ' vector.
                    cmd.PutText(curHit.Point.X.ToString(F), CType(7, PCDLRN.ENUM_FIELD_TYPES), i_i)
                    cmd.PutText(curHit.Point.Y.ToString(F), CType(8, PCDLRN.ENUM_FIELD_TYPES), i_i)
                    cmd.PutText(curHit.Point.Z.ToString(F), CType(9, PCDLRN.ENUM_FIELD_TYPES), i_i)

                    cmd.PutText(curHit.Vector.I.ToString(F), CType(16, PCDLRN.ENUM_FIELD_TYPES), i_i)
                    cmd.PutText(curHit.Vector.J.ToString(F), CType(17, PCDLRN.ENUM_FIELD_TYPES), i_i)
                    cmd.PutText(curHit.Vector.K.ToString(F), CType(18, PCDLRN.ENUM_FIELD_TYPES), i_i)


                    'Manual Methode
                    cmd.SetToggleString(0, CType(359, PCDLRN.ENUM_FIELD_TYPES), i_i)

                    ' Fields 22-24 repeat the hit point. No vector is written for this second set.
                    cmd.PutText(curHit.Point.X.ToString(F), CType(22, PCDLRN.ENUM_FIELD_TYPES), i_i)
                    cmd.PutText(curHit.Point.Y.ToString(F), CType(23, PCDLRN.ENUM_FIELD_TYPES), i_i)
                    cmd.PutText(curHit.Point.Z.ToString(F), CType(24, PCDLRN.ENUM_FIELD_TYPES), i_i)

                Next

                ' Compute and ReDraw run only after every field and hit is in place. An exception
                ' earlier skips both.
                cmd.Compute()
                cmd.ReDraw()
                Schreibe_FeatureMessung_AutoSphere_DMISLike = sMeasFeatureID

            Catch ex As Exception
                GenericExeptionMessage(ex, "Schreibe_FeatureMessung_AutoCylinder_AutoCone_DMISLike")
            End Try
        End Function

        ''' <summary>
        ''' Moves one vector point from CAD into part coordinates with the module matrix and writes
        ''' it through Schreibe_AutoVectorFeature. Returns that function's result, or an empty
        ''' string on error. RMeasFeature defaults to "&lt;Current Alignment&gt;" and is passed
        ''' through unchanged.
        ''' </summary>
        Private Function Schreibe_HitForVWEdgePoint(ByRef cmd As PCDLRN.Command, ByVal curVectorPoint As Common.Math.WAI.VectorPoint, ByVal curCSVFeature As ClsCSVFeature, Optional ByVal RMeasFeature As String = "<Current Alignment>") As String
            Schreibe_HitForVWEdgePoint = String.Empty
            Try
                ' Setup and Initialization
                Dim vCenterPoint As New Common.Math.WAI.Point
                Dim vpNormalMeasVecDown As New Common.Math.WAI.Vektor3

                'DMIS Transformation
                vCenterPoint = Transform_PointForward_CADToPart(m_CadToPartDMISMatrix, curVectorPoint.Point)
                ' The vector is transformed but not normalized here. Any normalization is up to
                ' the called writer.
                vpNormalMeasVecDown = Transform_VectorForward_CADToPart(m_CadToPartDMISMatrix, curVectorPoint.Vector)

                'thick=ACTL
                Schreibe_HitForVWEdgePoint = Schreibe_AutoVectorFeature(curCSVFeature, cmd, _
                                          vCenterPoint.X, vCenterPoint.Y, vCenterPoint.Z, _
                                          vpNormalMeasVecDown.I, vpNormalMeasVecDown.J, vpNormalMeasVecDown.K, RMeasFeature, Nothing)

            Catch ex As Exception
                ' On error the return stays String.Empty.
                GenericExeptionMessage(ex, "Schreibe_HitForVWEdgePoint")
            End Try
        End Function

        'für IXVIVAN nötig, da ACTL Thick nicht immer richtig bestimmt wird
        Private Function Schreibe_HitForVWEdgePoint_OhneACTLThickness(ByRef cmd As PCDLRN.Command, ByVal curVectorPoint As Common.Math.WAI.VectorPoint, ByVal curCSVFeature As ClsCSVFeature, Optional ByVal RMeasFeature As String = "<Current Alignment>") As String
            ' Empty unless the delegated writer returns without an exception.
            Schreibe_HitForVWEdgePoint_OhneACTLThickness = String.Empty
            Try
                ' Setup and Initialization

                'wegen NX-UGS muss nach dem Feature eingefügt werden

                Dim cmds As PCDLRN.Commands = cmd.Parent
                ' Inserting after cmd makes the following writer add its command right behind the
                ' given command.
                cmds.InsertionPointAfter(cmd)
                ' Unlike the other functions here, this one takes the matrix from the current
                ' alignment of cmd's list, not from the module field.
                Dim matrix As PCDLRN.DmisMatrix = cmds.CurrentAlignment.AlignmentCommand.CadToPartMatrix


                Dim vCenterPoint As New Common.Math.WAI.Point
                Dim vpNormalMeasVecDown As New Common.Math.WAI.Vektor3

                'DMIS Transformation
                vCenterPoint = Transform_PointForward_CADToPart(matrix, curVectorPoint.Point)
                ' Point and vector use the same alignment matrix, so both match the alignment that
                ' is active when this runs.
                vpNormalMeasVecDown = Transform_VectorForward_CADToPart(matrix, curVectorPoint.Vector)

                ' The function's result is set only by this call. The later PutData steps do not
                ' change it.
                Schreibe_HitForVWEdgePoint_OhneACTLThickness = Schreibe_AutoVectorFeature_OhneACTLThickness(curCSVFeature, cmd, _
                                          vCenterPoint.X, vCenterPoint.Y, vCenterPoint.Z, _
                                          vpNormalMeasVecDown.I, vpNormalMeasVecDown.J, vpNormalMeasVecDown.K, RMeasFeature, Nothing)


                'die up-vec nochmals nach der Ausrichtung nachsetzen
                'diese Vektoren sollten in allen anderen Qpunktmethoden passen, da sie vom Zentrumsvektor abhängen
                'und durch die Transformation nicht abgezogen werden können
                Dim featureCmd As PCDLRN.FeatCmd = cmd.FeatureCommand
                ' Sets the insertion point after cmd again before the up-vectors are written.
                cmds.InsertionPointAfter(cmd)
                ' The alignment ID is read at this point, after the writer has run, and both
                ' PutData calls use it.
                Dim aliname As String = cmds.CurrentAlignment.ID
                ' The same transformed vector goes into data types 36 and 43 with dataset 100 and
                ' coordinate system 13. These values re-apply it after the alignment, as the
                ' comment above describes.
                featureCmd.PutData(vpNormalMeasVecDown.ToPCDPointData, CType(36, PCDLRN.FDATA_TYPES), CType(100, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), aliname, CType(0, PCDLRN.ENUM_PLANE_TYPE))
                featureCmd.PutData(vpNormalMeasVecDown.ToPCDPointData, CType(43, PCDLRN.FDATA_TYPES), CType(100, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), aliname, CType(0, PCDLRN.ENUM_PLANE_TYPE))

                ' Only a redraw follows. Unlike the sphere writer, no Compute is called here.
                cmd.ReDraw()

            Catch ex As Exception
                ' An exception after the writer has returned would still leave its ID as the
                ' result.
                GenericExeptionMessage(ex, "Schreibe_HitForVWEdgePoint_OhneACTLThickness")
            End Try
        End Function

#End Region

#Region " Construction "

        ''' <summary>
        ''' Adds a type-574 command after Cmd, filled from the CSV feature's X/Y/Z and I/J/K. It
        ''' also writes a new plane ID and a reference expression to the feature's ID in the
        ''' program. Returns the new command, which also replaces the caller's Cmd via ByRef, or
        ''' Nothing on error.
        ''' </summary>
        Function Schreibe_CONST_CAST_PLANE(ByRef Cmd As PCDLRN.Command, ByVal CSVFeat As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature, ByVal ArmAssignment As Common.ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT) As PCDLRN.Command
            ' Nothing is returned if any step throws.
            Schreibe_CONST_CAST_PLANE = Nothing
            Try
                'intro 
                Dim cmds As PCDLRN.Commands = Cmd.Parent

                'insert point 
                cmds.InsertionPointAfter(Cmd)


                'jetzt kann Schreibe_...  ausgeführt werden und die empfangenen Werte weiterverarbeitet oder gecheckt werden, ob sie noch vorhanden sind. 
                'Vektoren für PP - Ausgabe entstehen. 

                Dim sPlaneID As String = String.Empty
                ' The ID is requested before the command is added, so the new command never
                ' appears when the next ID is worked out.
                sPlaneID = GetNextID(CSVFeat, ENUM_GETNEXTID_TYPE.PLANE)

                'general command info
                Cmd = cmds.Add(CType(574, PCDLRN.OBTYPE), True)


                'mark Command, to see that it belongs to the current feature 
                Cmd.Marked = True

                ' The CSV strings are written as they are, without transformation, into the
                ' nominal fields 7-9 and 16-18.
                Cmd.PutText(CSVFeat.X, CType(7, PCDLRN.ENUM_FIELD_TYPES), 0) 'x
                Cmd.PutText(CSVFeat.Y, CType(8, PCDLRN.ENUM_FIELD_TYPES), 0) 'y
                Cmd.PutText(CSVFeat.Z, CType(9, PCDLRN.ENUM_FIELD_TYPES), 0) 'z
                Cmd.PutText(CSVFeat.I, CType(16, PCDLRN.ENUM_FIELD_TYPES), 0) 'i
                Cmd.PutText(CSVFeat.J, CType(17, PCDLRN.ENUM_FIELD_TYPES), 0) 'j
                Cmd.PutText(CSVFeat.K, CType(18, PCDLRN.ENUM_FIELD_TYPES), 0) 'k

                ' The same values are repeated in fields 22-24 and 25-27.
                Cmd.PutText(CSVFeat.X, CType(22, PCDLRN.ENUM_FIELD_TYPES), 0) 'Punkt x
                Cmd.PutText(CSVFeat.Y, CType(23, PCDLRN.ENUM_FIELD_TYPES), 0) 'Punkt y
                Cmd.PutText(CSVFeat.Z, CType(24, PCDLRN.ENUM_FIELD_TYPES), 0) 'Punkt z
                Cmd.PutText(CSVFeat.I, CType(25, PCDLRN.ENUM_FIELD_TYPES), 0) 'i - Normal
                Cmd.PutText(CSVFeat.J, CType(26, PCDLRN.ENUM_FIELD_TYPES), 0) 'j - Normal
                Cmd.PutText(CSVFeat.K, CType(27, PCDLRN.ENUM_FIELD_TYPES), 0) 'k - Normal


                ' The new plane ID goes into field 2.
                Cmd.PutText(sPlaneID, CType(2, PCDLRN.ENUM_FIELD_TYPES), 0)

                'check if reference ID has been created in Part Programm 
                Dim sRefID As String = CSVFeat.Get_CurrentIDFromPartProgram(cmds)

                'reference 
                Cmd.SetExpression(sRefID, CType(3, PCDLRN.ENUM_FIELD_TYPES), 0)


                'jeder Punkt wird eigenen Plane zugewiesen
                Cmd.SetToggleString(1, CType(39, PCDLRN.ENUM_FIELD_TYPES), 0)                'Aktiv
                ' The same three toggles (39, 185, 794) close every construction command in this
                ' region.
                Cmd.SetToggleString(2, CType(185, PCDLRN.ENUM_FIELD_TYPES), 0) 'erzeugt keine progr. Features
                Cmd.SetToggleString(1, CType(794, PCDLRN.ENUM_FIELD_TYPES), 0) 'Recordtype = VALIDATED

                ' ReDraw comes after all fields and toggles are set.
                Cmd.ReDraw()

                'insert point before 
                cmds.InsertionPointAfter(Cmd)
                ' Returning the new command lets callers chain the next construction after it.
                Schreibe_CONST_CAST_PLANE = Cmd

            Catch ex As Exception
                GenericExeptionMessage(ex, "Schreibe_CONST_CAST_PLANE")
            End Try
        End Function

        ''' <summary>
        ''' Adds a type-546 command after Cmd that takes its two references from sRefID_1 and
        ''' sRefID_2. Its ID is drawn from GetNextID with the LINE type. Returns the new command,
        ''' also via ByRef Cmd, or Nothing on error.
        ''' </summary>
        Function Schreibe_CONST_INT_LINE(ByRef Cmd As PCDLRN.Command, ByVal sRefID_1 As String, ByVal sRefID_2 As String, ByVal CSVFeat As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature) As PCDLRN.Command

            ' Stays Nothing if anything below throws.
            Schreibe_CONST_INT_LINE = Nothing
            Try
                'intro 
                Dim cmds As PCDLRN.Commands = Cmd.Parent

                'insert point 
                cmds.InsertionPointAfter(Cmd)

                Dim sFeatID As String = String.Empty
                ' The ID is taken before the command exists, as in the plane function.
                sFeatID = GetNextID(CSVFeat, ENUM_GETNEXTID_TYPE.LINE)

                'general command info
                Cmd = cmds.Add(CType(546, PCDLRN.OBTYPE), True)

                'mark Command, to see that it belongs to the current feature 
                Cmd.Marked = True

                ' Field 2 receives the drawn ID.
                Cmd.PutText(sFeatID, CType(2, PCDLRN.ENUM_FIELD_TYPES), 0)


                ' The two references go into field 3 at indices 1 and 2, so the order of sRefID_1
                ' and sRefID_2 is kept.
                Cmd.PutText(sRefID_1, CType(3, PCDLRN.ENUM_FIELD_TYPES), 1)
                Cmd.PutText(sRefID_2, CType(3, PCDLRN.ENUM_FIELD_TYPES), 2)

                ' Evaluate runs after the references are set, so it sees both inputs.
                Cmd.FeatureCommand.Evaluate(CType(3, PCDLRN.EVALUATION_TYPES))

                ' The toggles are set after evaluation and match those of the plane construction.
                Cmd.SetToggleString(1, CType(39, PCDLRN.ENUM_FIELD_TYPES), 0)                    'Aktiv
                Cmd.SetToggleString(2, CType(185, PCDLRN.ENUM_FIELD_TYPES), 0) 'erzeugt keine progr. Features
                Cmd.SetToggleString(1, CType(794, PCDLRN.ENUM_FIELD_TYPES), 0) 'Recordtype = VALIDATED
                ' ReDraw follows the evaluation and toggles, and the insertion point is then moved
                ' behind the new line.
                Cmd.ReDraw()
                'insert point before 
                cmds.InsertionPointAfter(Cmd)


                ' Callers can use the returned command as the anchor for the next insertion.
                Schreibe_CONST_INT_LINE = Cmd

            Catch ex As Exception
                GenericExeptionMessage(ex, "Schreibe_CONST_INT_LINE")
            End Try
        End Function

        ''' <summary>
        ''' Same as the overload above, except that the caller supplies the ID. No GetNextID call
        ''' happens here, so duplicate or empty IDs are passed through as given.
        ''' </summary>
        Function Schreibe_CONST_INT_LINE(ByRef Cmd As PCDLRN.Command, ByVal sRefID_1 As String, ByVal sRefID_2 As String, ByVal sFeatID As String, ByVal ArmAssignment As Common.ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT) As PCDLRN.Command

            ' Nothing remains the result on any exception.
            Schreibe_CONST_INT_LINE = Nothing
            Try
                'intro 
                Dim cmds As PCDLRN.Commands = Cmd.Parent

                'insert point 
                cmds.InsertionPointAfter(Cmd)

                'general command info
                Cmd = cmds.Add(CType(546, PCDLRN.OBTYPE), True)

                'mark Command, to see that it belongs to the current feature 
                Cmd.Marked = True

                ' The caller's sFeatID goes into field 2 unchecked.
                Cmd.PutText(sFeatID, CType(2, PCDLRN.ENUM_FIELD_TYPES), 0)


                ' Reference order follows the parameter order: index 1 then index 2.
                Cmd.PutText(sRefID_1, CType(3, PCDLRN.ENUM_FIELD_TYPES), 1)
                Cmd.PutText(sRefID_2, CType(3, PCDLRN.ENUM_FIELD_TYPES), 2)

                ' Evaluation happens once both references are in place.
                Cmd.FeatureCommand.Evaluate(CType(3, PCDLRN.EVALUATION_TYPES))

                ' Toggles 39, 185 and 794 match the other construction commands.
                Cmd.SetToggleString(1, CType(39, PCDLRN.ENUM_FIELD_TYPES), 0)                    'Aktiv
                Cmd.SetToggleString(2, CType(185, PCDLRN.ENUM_FIELD_TYPES), 0) 'erzeugt keine progr. Features
                Cmd.SetToggleString(1, CType(794, PCDLRN.ENUM_FIELD_TYPES), 0) 'Recordtype = VALIDATED
                ' Redraw, then the insertion point moves after the new line.
                Cmd.ReDraw()
                'insert point before 
                cmds.InsertionPointAfter(Cmd)


                ' The new command is returned and also replaces the caller's Cmd.
                Schreibe_CONST_INT_LINE = Cmd

            Catch ex As Exception
                ' Errors are reported under the same name as the other overload.
                GenericExeptionMessage(ex, "Schreibe_CONST_INT_LINE")
            End Try
        End Function
#End Region

    End Module
End Namespace
