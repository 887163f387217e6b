' Generates the measuring steps for a six-sided hole as PCDLRN commands, driven by one
' ClsCSVFeature and its writer. The public MessungNachVW10126GK reads the current prehit and
' retract, raises them if needed, runs MessungHexagonGK, and then puts back only the values it
' changed. MessungHexagonGK takes the six edge points of the hole and handles each one the same
' way: a move, a step comment, a contact point on the surface, a translation offset into that
' point, a second move, and a contact point inside the hole. Errors are shown in warning message
' boxes and are not rethrown.
Imports Common.ProcessINSFile
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.ProcessINSFile.VWLochmessung
Imports Common.WriteToPCD.WriteFeaturesToPP
Imports Common.WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP
Imports Common.WriteToPCD.WriteFeaturesToPP.GetID
Imports Common.WriteToPCD.WriteFeaturesToPP.ClsSharedSchreibeFeature
Imports PCDLRN


Namespace NS_WritePCDCommandsFromCSVFeature

    ''' <summary>
    ''' Holds the feature to be measured and the writer that created it. Each public call reads both
    ''' properties, so they must be set through the constructor before MessungNachVW10126GK is
    ''' called.
    ''' </summary>
    Public Class clsWriteHexagon


#Region "Private Fields"

#Region "Shared"

#End Region

#End Region

#Region "Constructors, Destructors"

        ''' <summary>
        ''' Only stores the two references, with no null check; a null feature fails later, inside
        ''' the measuring methods.
        ''' </summary>
        Public Sub New(ByVal curCSVFeature As ClsCSVFeature, ByVal curWritePCDCommandsFromCSVFeature As ClsWritePCDCommandsFromCSVFeature)

            Try

                CSVFeature = curCSVFeature
                WritePCDCommandsFromCSVFeature = curWritePCDCommandsFromCSVFeature

            Catch ex As Exception
                ' The message box title uses a fixed class label rather than a name read by
                ' reflection, so the label does not follow a rename of the class.
                Dim MethodName As String = String.Format("{0} - Sub New()", "clsWriteRechteckloch")
                System.Windows.Forms.MessageBox.Show(ex.Message, MethodName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

        End Sub

#End Region

#Region "Properties"


        ''' <summary>
        ''' The source of every edge point, the arm assignment, and the ID counter used by GetNextID
        ''' in the methods below.
        ''' </summary>
        Public Property CSVFeature As ClsCSVFeature
        Public Property WritePCDCommandsFromCSVFeature As ClsWritePCDCommandsFromCSVFeature
        Public Property CurrentAlignment As PCDLRN.AlignCmnd

#End Region

#Region "Public Methods"


        ''' <summary>
        ''' Returns String.Empty on every path, because MessungHexagonGK never assigns a different
        ''' value; the real output is the commands written through cmd.
        ''' </summary>
        Public Function MessungNachVW10126GK(ByRef cmd As PCDLRN.Command) As String

            Dim MethodeName As String = String.Format("{0} - {1}", "clsWriteRechteckloch", "MessungNachVW10126GK")
            MessungNachVW10126GK = String.Empty

            Try

                ' With no command to write against, nothing is changed, including prehit and
                ' retract.
                If cmd Is Nothing Then
                    Return String.Empty
                End If

                ' Both current values are read before the IfNeeded calls below can overwrite them;
                ' reversing the order would restore the raised values instead of the originals.
                Dim CurrentPrehit = GetCurrentPrehit(cmd)
                Dim CurrentRetract = GetCurrentRetract(cmd)
                ' Each call reports with a Boolean whether it actually changed the value, so the
                ' restore below runs only when something was raised.
                Dim IsPrehitChanged = Schreibe_PrehitToItsMaximumPossibleValueIfNeeded(cmd, CSVFeature)
                Dim IsRetractChanged = Schreibe_RetractToItsMaximumPossibleValueIfNeeded(cmd, CSVFeature)

                ' MessungHexagonGK catches its own exceptions, so even a failed sequence returns
                ' here and the prehit and retract restore still runs.
                MessungNachVW10126GK = MessungHexagonGK(cmd)

                If IsPrehitChanged Then
                    ' Writes the saved original back for the feature's arm, so commands after this
                    ' feature keep the old prehit distance.
                    Schreibe_PrehitDistance(cmd, CurrentPrehit, CSVFeature.ArmAssignment)
                End If


                If IsRetractChanged Then
                    Schreibe_RetractDistance(cmd, CurrentRetract, CSVFeature.ArmAssignment)
                End If


            Catch ex As Exception
                ' An exception thrown while reading or raising prehit or retract skips both
                ' restore steps, and any raised value stays in effect.
                System.Windows.Forms.MessageBox.Show(ex.Message, MethodeName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

        End Function

        ''' <summary>
        ''' Writes step comments 16 to 33 in pairs for each of the six edge points: the even steps
        ''' are the surface point and the offset, the odd steps the point inside the hole. Istpunkt5
        ''' to Istpunkt17 follow the same alternation.
        ''' </summary>
        Private Function MessungHexagonGK(ByRef cmd As PCDLRN.Command) As String

            Dim MethodeName As String = String.Format("{0} - {1}", "clsWriteRechteckloch", "MessungHexagonGK")
            MessungHexagonGK = String.Empty


            Try

                ' The list comes from the flip-dependent accessor, so which edge point counts as
                ' first depends on that feature setting.
                Dim vwlp As List(Of clsVWEdgePoint) = CSVFeature.Hitpattern.VWLochMessung.GetVWEdgePointsFlipDependent.ToList

                ' All six entries are read before any command is written, so a list with fewer
                ' than six points throws here and the catch below runs with nothing yet added to
                ' the part program.
                Dim VWFeatureSurfaceAndFeaturePointEdgePoint1 = vwlp(0)
                Dim VWFeaturePointEdgePoint2 = vwlp(1)
                Dim VWSurfacePointEdgePoint3 = vwlp(2)
                Dim VWFeatureSurfaceAndFeaturePointEdgePoint4 = vwlp(3)
                Dim VWSurfaceAndFeatureSurfacePointEdgePoint5 = vwlp(4)
                Dim VWSurfaceAndFeatureSurfacePointEdgePoint6 = vwlp(5)


                'Messung des ersten Flächenreferenzpunktes 2 mm vom Soll-Lochrand
                'SdWPoint: Geometrischer Sollpunkt + 2mm
                'MeasPoint: Istpunkt 5	

                VWFeatureSurfaceAndFeaturePointEdgePoint1.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                ' The step enum value passed with the text lets the comment writer tag the comment
                ' with its step; the text is only for display.
                Schreibe_KommentarNoReport(cmd, {"Schritt 16: Messung des ersten Flächenreferenzpunktes 2 mm vom Soll-Lochrand"}, CSVFeature, ENUM_SCHRITT.eSchritt16)
                ' Pairs the surface hit, converted through cmd, with the ID it already carries in
                ' the feature data.
                Dim Istpunkt5 = New clsVWHit(VWFeatureSurfaceAndFeaturePointEdgePoint1.HitOnSurface.ToLocalCoordinates(cmd), VWFeatureSurfaceAndFeaturePointEdgePoint1.HitOnSurfaceID)
                ' A hit with no ID from the input gets the next free point ID from the feature's
                ' counter. Each such call uses up an ID, so the order of these blocks decides the
                ' numbering.
                If String.IsNullOrEmpty(Istpunkt5.ID) Then
                    Istpunkt5.ID = GetNextID(CSVFeature, ENUM_GETNEXTID_TYPE.POINT)
                End If
                ' Measures the surface point for the feature's arm under the ID chosen above.
                ContactVectorPoint(cmd, Istpunkt5.VP, CSVFeature.ArmAssignment, Istpunkt5.ID)

                'Verschiebung des aktuellen KS in den Istpunkt 6
                'MeasPoint: Istpunkt 6
                Schreibe_KommentarNoReport(cmd, {"Schritt 17: Verschiebung des aktuellen KS in den Istpunkt 6"}, CSVFeature, ENUM_SCHRITT.eSchritt17)
                ' The offset is applied in all axes at the point just measured. Every later
                ' ToLocalCoordinates call is made after this step has been written.
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, CSVFeature, Istpunkt5, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.ALL_AXIS_MODE)

                'Messung des ersten Beschnittpunktes in der Lochung, bei einer Eintauchtiefe von 0,3 mm zum Soll - Lochrand bei Stahl, 0,5 mm bei Aluminium
                'SdWPoint: Geometrischer Sollpunkt - 0,3 oder 0,5 mm
                'MeasPoint: Istpunkt 7	
                VWFeatureSurfaceAndFeaturePointEdgePoint1.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                ' The same move as before the surface point is written again, so the probe comes
                ' back through the point between surface and feature before going into the hole.
                Schreibe_KommentarNoReport(cmd, {"Schritt 18: Messung des ersten Beschnittpunktes in der Lochung,", "bei einer Eintauchtiefe von 0,3 mm zum Soll-Lochrand bei Stahl, 0,5 mm bei Aluminium"}, CSVFeature, ENUM_SCHRITT.eSchritt18)
                ' The feature hit of the same edge point, the point inside the hole, following the
                ' surface point measured above.
                Dim Istpunkt7 = New clsVWHit(VWFeatureSurfaceAndFeaturePointEdgePoint1.HitOnFeature.ToLocalCoordinates(cmd), VWFeatureSurfaceAndFeaturePointEdgePoint1.HitOnFeatureID)
                If String.IsNullOrEmpty(Istpunkt7.ID) Then
                    Istpunkt7.ID = GetNextID(CSVFeature, ENUM_GETNEXTID_TYPE.POINT)
                End If
                ' Measured after the offset of step 17, so this point relates to the coordinate
                ' system just moved into Istpunkt5.
                ContactVectorPoint(cmd, Istpunkt7.VP, CSVFeature.ArmAssignment, Istpunkt7.ID)

                'Messung des zweiten Flächenreferenzpunktes 2 mm vom Soll-Lochrand
                'SdWPoint: Geometrischer Sollpunkt + 2mm
                'MeasPoint: Istpunkt 8	
                VWFeaturePointEdgePoint2.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                ' From here on, each block repeats the first one with the next edge point: surface
                ' point, offset, feature point.
                Schreibe_KommentarNoReport(cmd, {"Schritt 19: Messung des zweiten Flächenreferenzpunktes 2 mm vom Soll-Lochrand"}, CSVFeature, ENUM_SCHRITT.eSchritt19)
                ' Depends on the same ID rule as above: a missing ID draws the next point number
                ' at this exact place in the sequence.
                Dim Istpunkt8 = New clsVWHit(VWFeaturePointEdgePoint2.HitOnSurface.ToLocalCoordinates(cmd), VWFeaturePointEdgePoint2.HitOnSurfaceID)
                If String.IsNullOrEmpty(Istpunkt8.ID) Then
                    Istpunkt8.ID = GetNextID(CSVFeature, ENUM_GETNEXTID_TYPE.POINT)
                End If
                ContactVectorPoint(cmd, Istpunkt8.VP, CSVFeature.ArmAssignment, Istpunkt8.ID)

                'Verschiebung des aktuellen KS in den Istpunkt 8
                'MeasPoint: Istpunkt 8
                Schreibe_KommentarNoReport(cmd, {"Schritt 20: Verschiebung des aktuellen KS in den Istpunkt 8"}, CSVFeature, ENUM_SCHRITT.eSchritt20)
                ' Moves the coordinate system again, this time into the second surface point,
                ' replacing the offset from step 17 for the points that follow.
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, CSVFeature, Istpunkt8, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.ALL_AXIS_MODE)

                'Messung des zweiten Beschnittpunktes in der Lochung, bei einer Eintauchtiefe von 0,3 mm zum Soll - Lochrand bei Stahl, 0,5 mm bei Aluminium
                'SdWPoint: Geometrischer Sollpunkt - 0,3 oder 0,5 mm
                'MeasPoint: Istpunkt 9	
                VWFeaturePointEdgePoint2.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_KommentarNoReport(cmd, {"Schritt 21: Messung des zweiten Beschnittpunktes in der Lochung,", "bei einer Eintauchtiefe von 0,3 mm zum Soll-Lochrand bei Stahl, 0,5 mm bei Aluminium"}, CSVFeature, ENUM_SCHRITT.eSchritt21)
                ' The second point inside the hole, measured under the offset from Istpunkt8.
                Dim Istpunkt9 = New clsVWHit(VWFeaturePointEdgePoint2.HitOnFeature.ToLocalCoordinates(cmd), VWFeaturePointEdgePoint2.HitOnFeatureID)
                If String.IsNullOrEmpty(Istpunkt9.ID) Then
                    Istpunkt9.ID = GetNextID(CSVFeature, ENUM_GETNEXTID_TYPE.POINT)
                End If
                ContactVectorPoint(cmd, Istpunkt9.VP, CSVFeature.ArmAssignment, Istpunkt9.ID)

                'Messung des dritten Flächenreferenzpunktes 2 mm vom Soll-Lochrand
                'SdWPoint: Geometrischer Sollpunkt + 2mm
                'MeasPoint: Istpunkt 10	
                VWSurfacePointEdgePoint3.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                ' The third edge point starts the second half of the list; the tracing order is
                ' fixed by the list order, not by geometry.
                Schreibe_KommentarNoReport(cmd, {"Schritt 22: Messung des dritten Flächenreferenzpunktes 2 mm vom Soll-Lochrand"}, CSVFeature, ENUM_SCHRITT.eSchritt22)
                Dim Istpunkt10 = New clsVWHit(VWSurfacePointEdgePoint3.HitOnSurface.ToLocalCoordinates(cmd), VWSurfacePointEdgePoint3.HitOnSurfaceID)
                If String.IsNullOrEmpty(Istpunkt10.ID) Then
                    Istpunkt10.ID = GetNextID(CSVFeature, ENUM_GETNEXTID_TYPE.POINT)
                End If
                ' Written before the offset of step 23, so this surface point is still taken under
                ' the offset into Istpunkt8.
                ContactVectorPoint(cmd, Istpunkt10.VP, CSVFeature.ArmAssignment, Istpunkt10.ID)

                'Verschiebung des aktuellen KS in den Istpunkt 10
                'MeasPoint: Istpunkt 10
                Schreibe_KommentarNoReport(cmd, {"Schritt 23: Verschiebung des aktuellen KS in den Istpunkt 10"}, CSVFeature, ENUM_SCHRITT.eSchritt23)
                ' The offset into Istpunkt10 applies to the feature point of step 24 and to the
                ' move of step 25.
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, CSVFeature, Istpunkt10, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.ALL_AXIS_MODE)

                'Messung des dritten Beschnittpunktes in der Lochung bei einer Eintauchtiefe von 0,3 mm zum Soll - Lochrand bei Stahl, 0,5 mm bei Aluminium
                'SdWPoint: Geometrischer Sollpunkt - 0,3 oder 0,5 mm
                'MeasPoint: Istpunkt 11	
                VWSurfacePointEdgePoint3.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_KommentarNoReport(cmd, {"Schritt 24: Messung des dritten Beschnittpunktes in der Lochung", "bei einer Eintauchtiefe von 0,3 mm zum Soll-Lochrand bei Stahl, 0,5 mm bei Aluminium"}, CSVFeature, ENUM_SCHRITT.eSchritt24)
                ' Uses the converted feature hit of the third edge point; its ID rule is the same
                ' as for the surface points.
                Dim Istpunkt11 = New clsVWHit(VWSurfacePointEdgePoint3.HitOnFeature.ToLocalCoordinates(cmd), VWSurfacePointEdgePoint3.HitOnFeatureID)
                If String.IsNullOrEmpty(Istpunkt11.ID) Then
                    Istpunkt11.ID = GetNextID(CSVFeature, ENUM_GETNEXTID_TYPE.POINT)
                End If
                ContactVectorPoint(cmd, Istpunkt11.VP, CSVFeature.ArmAssignment, Istpunkt11.ID)

                'Messung des vierten Flächenreferenzpunktes 2 mm vom Soll-Lochrand
                'SdWPoint: Geometrischer Sollpunkt + 2mm
                'MeasPoint: Istpunkt 12	
                VWFeatureSurfaceAndFeaturePointEdgePoint4.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_KommentarNoReport(cmd, {"Schritt 25: Messung des vierten Flächenreferenzpunktes 2 mm vom Soll-Lochrand"}, CSVFeature, ENUM_SCHRITT.eSchritt25)
                ' The fourth edge point, fetched from index 3 of the list read at the start.
                Dim Istpunkt12 = New clsVWHit(VWFeatureSurfaceAndFeaturePointEdgePoint4.HitOnSurface.ToLocalCoordinates(cmd), VWFeatureSurfaceAndFeaturePointEdgePoint4.HitOnSurfaceID)
                If String.IsNullOrEmpty(Istpunkt12.ID) Then
                    Istpunkt12.ID = GetNextID(CSVFeature, ENUM_GETNEXTID_TYPE.POINT)
                End If
                ContactVectorPoint(cmd, Istpunkt12.VP, CSVFeature.ArmAssignment, Istpunkt12.ID)

                'Verschiebung des aktuellen KS in den Istpunkt 12
                'MeasPoint: Istpunkt 12
                Schreibe_KommentarNoReport(cmd, {"Schritt 26: Verschiebung des aktuellen KS in den Istpunkt 12"}, CSVFeature, ENUM_SCHRITT.eSchritt26)
                ' The offset for the fourth edge point, again in all axes.
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, CSVFeature, Istpunkt12, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.ALL_AXIS_MODE)

                'Messung des vierten Beschnittpunktes in der Lochung bei einer Eintauchtiefe von 0,3 mm zum Soll - Lochrand bei Stahl, 0,5 mm bei Aluminium
                'SdWPoint: Geometrischer Sollpunkt - 0,3 oder 0,5 mm
                'MeasPoint: Istpunkt 13	
                VWFeatureSurfaceAndFeaturePointEdgePoint4.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_KommentarNoReport(cmd, {"Schritt 27: Messung des vierten Beschnittpunktes in der Lochung", "bei einer Eintauchtiefe von 0,3 mm zum Soll-Lochrand bei Stahl, 0,5 mm bei Aluminium"}, CSVFeature, ENUM_SCHRITT.eSchritt27)
                Dim Istpunkt13 = New clsVWHit(VWFeatureSurfaceAndFeaturePointEdgePoint4.HitOnFeature.ToLocalCoordinates(cmd), VWFeatureSurfaceAndFeaturePointEdgePoint4.HitOnFeatureID)
                If String.IsNullOrEmpty(Istpunkt13.ID) Then
                    Istpunkt13.ID = GetNextID(CSVFeature, ENUM_GETNEXTID_TYPE.POINT)
                End If
                ' Closes the fourth pair before the fifth edge point starts.
                ContactVectorPoint(cmd, Istpunkt13.VP, CSVFeature.ArmAssignment, Istpunkt13.ID)

                'Messung des fünften Flächenreferenzpunktes 2 mm vom Soll-Lochrand
                'SdWPoint: Geometrischer Sollpunkt + 2mm
                'MeasPoint: Istpunkt 14	
                VWSurfaceAndFeatureSurfacePointEdgePoint5.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_KommentarNoReport(cmd, {"Schritt 28: Messung des fünften Flächenreferenzpunktes 2 mm vom Soll-Lochrand"}, CSVFeature, ENUM_SCHRITT.eSchritt28)
                ' The fifth edge point (index 4), handled with the same three writes as the
                ' others.
                Dim Istpunkt14 = New clsVWHit(VWSurfaceAndFeatureSurfacePointEdgePoint5.HitOnSurface.ToLocalCoordinates(cmd), VWSurfaceAndFeatureSurfacePointEdgePoint5.HitOnSurfaceID)
                If String.IsNullOrEmpty(Istpunkt14.ID) Then
                    Istpunkt14.ID = GetNextID(CSVFeature, ENUM_GETNEXTID_TYPE.POINT)
                End If
                ContactVectorPoint(cmd, Istpunkt14.VP, CSVFeature.ArmAssignment, Istpunkt14.ID)

                'Verschiebung des aktuellen KS in den Istpunkt 14
                'MeasPoint: Istpunkt 14
                Schreibe_KommentarNoReport(cmd, {"Schritt 29: Verschiebung des aktuellen KS in den Istpunkt 14"}, CSVFeature, ENUM_SCHRITT.eSchritt29)
                ' Offset into Istpunkt14, which applies to the fifth feature point.
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, CSVFeature, Istpunkt14, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.ALL_AXIS_MODE)

                'Messung des fünften Beschnittpunktes in der Lochung bei einer Eintauchtiefe von 0,3 mm zum Soll - Lochrand bei Stahl, 0,5 mm bei Aluminium
                'SdWPoint: Geometrischer Sollpunkt - 0,3 oder 0,5 mm
                'MeasPoint: Istpunkt 15	
                VWSurfaceAndFeatureSurfacePointEdgePoint5.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_KommentarNoReport(cmd, {"Schritt 30: Messung des fünften Beschnittpunktes in der Lochung", "bei einer Eintauchtiefe von 0,3 mm zum Soll-Lochrand bei Stahl, 0,5 mm bei Aluminium"}, CSVFeature, ENUM_SCHRITT.eSchritt30)
                ' The fifth point inside the hole, with its ID assigned on demand.
                Dim Istpunkt15 = New clsVWHit(VWSurfaceAndFeatureSurfacePointEdgePoint5.HitOnFeature.ToLocalCoordinates(cmd), VWSurfaceAndFeatureSurfacePointEdgePoint5.HitOnFeatureID)
                If String.IsNullOrEmpty(Istpunkt15.ID) Then
                    Istpunkt15.ID = GetNextID(CSVFeature, ENUM_GETNEXTID_TYPE.POINT)
                End If
                ContactVectorPoint(cmd, Istpunkt15.VP, CSVFeature.ArmAssignment, Istpunkt15.ID)

                'Messung des sechsten Flächenreferenzpunktes 2 mm vom Soll-Lochrand
                'SdWPoint: Geometrischer Sollpunkt + 2mm
                'MeasPoint: Istpunkt 16	
                VWSurfaceAndFeatureSurfacePointEdgePoint6.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_KommentarNoReport(cmd, {"Schritt 31: Messung des sechsten Flächenreferenzpunktes 2 mm vom Soll-Lochrand"}, CSVFeature, ENUM_SCHRITT.eSchritt31)
                ' The sixth and last edge point, index 5; no further points are read after this
                ' block.
                Dim Istpunkt16 = New clsVWHit(VWSurfaceAndFeatureSurfacePointEdgePoint6.HitOnSurface.ToLocalCoordinates(cmd), VWSurfaceAndFeatureSurfacePointEdgePoint6.HitOnSurfaceID)
                If String.IsNullOrEmpty(Istpunkt16.ID) Then
                    Istpunkt16.ID = GetNextID(CSVFeature, ENUM_GETNEXTID_TYPE.POINT)
                End If
                ContactVectorPoint(cmd, Istpunkt16.VP, CSVFeature.ArmAssignment, Istpunkt16.ID)

                'Verschiebung des aktuellen KS in den Istpunkt 16
                'MeasPoint: Istpunkt 16
                Schreibe_KommentarNoReport(cmd, {"Schritt 32: Verschiebung des aktuellen KS in den Istpunkt 16"}, CSVFeature, ENUM_SCHRITT.eSchritt32)
                ' The last offset stays active after the method returns, because no step here
                ' resets it.
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, CSVFeature, Istpunkt16, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.ALL_AXIS_MODE)

                'Messung des sechsten Beschnittpunktes in der Lochung bei einer Eintauchtiefe von 0,3 mm zum Soll - Lochrand bei Stahl, 0,5 mm bei Aluminium
                'SdWPoint: Geometrischer Sollpunkt - 0,3 oder 0,5 mm
                'MeasPoint: Istpunkt 17	
                VWSurfaceAndFeatureSurfacePointEdgePoint6.MoveBetweenSurfaceAndFeatureHit.ToLocalCoordinates(cmd).WriteMoveCommand(cmd)
                Schreibe_KommentarNoReport(cmd, {"Schritt 33: Messung des sechsten Beschnittpunktes in der Lochung", "bei einer Eintauchtiefe von 0,3 mm zum Soll-Lochrand bei Stahl, 0,5 mm bei Aluminium"}, CSVFeature, ENUM_SCHRITT.eSchritt33)
                Dim Istpunkt17 = New clsVWHit(VWSurfaceAndFeatureSurfacePointEdgePoint6.HitOnFeature.ToLocalCoordinates(cmd), VWSurfaceAndFeatureSurfacePointEdgePoint6.HitOnFeatureID)
                If String.IsNullOrEmpty(Istpunkt17.ID) Then
                    Istpunkt17.ID = GetNextID(CSVFeature, ENUM_GETNEXTID_TYPE.POINT)
                End If
                ' Ends the sequence with the sixth feature point; the function result is still
                ' String.Empty.
                ContactVectorPoint(cmd, Istpunkt17.VP, CSVFeature.ArmAssignment, Istpunkt17.ID)

            Catch ex As Exception
                ' Any failure, for example in the offset writer, stops the sequence partway,
                ' leaving the commands already written in place.
                System.Windows.Forms.MessageBox.Show(ex.Message, MethodeName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

        End Function

        ''' <summary>
        ''' Builds a named collection on the plane of the hits at measure depth and adds entries 0,
        ''' 1, 2, 4, 5, 6, 7 and 9 in that order, eight hits in total, leaving out 3 and 8.
        ''' </summary>
        Private Function GetFeatureHitsInMeasOrder() As clsVWHits

            Dim MethodeName As String = String.Format("{0} - {1}", "clsWriteRechteckloch", "GetFeatureHitsInMeasOrder")
            GetFeatureHitsInMeasOrder = Nothing

            Try

                ' The new collection takes its plane from the source collection and its label from
                ' the fixed name given here.
                Dim FeatureHits As New clsVWHits(CSVFeature, CSVFeature.Hitpattern.VWLochMessung.FeatureHitsAtMeasureDepth.Plane, "FeatureHitsInMeasOrder")

                ' Needs at least ten entries at measure depth; with fewer, indexing throws, the
                ' message box is shown, and the result stays Nothing.
                FeatureHits.Add(CSVFeature.Hitpattern.VWLochMessung.FeatureHitsAtMeasureDepth(0))
                FeatureHits.Add(CSVFeature.Hitpattern.VWLochMessung.FeatureHitsAtMeasureDepth(1))
                FeatureHits.Add(CSVFeature.Hitpattern.VWLochMessung.FeatureHitsAtMeasureDepth(2))
                FeatureHits.Add(CSVFeature.Hitpattern.VWLochMessung.FeatureHitsAtMeasureDepth(4))
                FeatureHits.Add(CSVFeature.Hitpattern.VWLochMessung.FeatureHitsAtMeasureDepth(5))
                FeatureHits.Add(CSVFeature.Hitpattern.VWLochMessung.FeatureHitsAtMeasureDepth(6))
                FeatureHits.Add(CSVFeature.Hitpattern.VWLochMessung.FeatureHitsAtMeasureDepth(7))
                FeatureHits.Add(CSVFeature.Hitpattern.VWLochMessung.FeatureHitsAtMeasureDepth(9))

                Return FeatureHits


            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show(ex.Message, MethodeName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

        End Function

        ''' <summary>
        ''' Maps the six axis directions to the values 4 to 9 in the order of the cases, for example
        ''' MINUS_Y gives 7; any other value falls through and returns the preset 0.
        ''' </summary>
        Private Function GetToggleIndexFromAxisType(ByVal _AxisType As ENUM_AXIS_TYPE) As Integer

            GetToggleIndexFromAxisType = 0

            Try

                Select Case _AxisType

                    Case ENUM_AXIS_TYPE.PLUS_X : Return 4
                    Case ENUM_AXIS_TYPE.MINUS_X : Return 5
                    Case ENUM_AXIS_TYPE.PLUS_Y : Return 6
                    Case ENUM_AXIS_TYPE.MINUS_Y : Return 7
                    Case ENUM_AXIS_TYPE.PLUS_Z : Return 8
                    Case ENUM_AXIS_TYPE.MINUS_Z : Return 9

                End Select

            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show(ex.Message, "GetToggleIndexFromAxisType", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

        End Function

#End Region

    End Class

End Namespace
