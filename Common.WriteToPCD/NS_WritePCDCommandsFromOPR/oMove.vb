' Adds clearance moves (MOVE_POINT commands) to a PCDLRN part program for the feature held in
' _CSVFeature. The feature must be set through the constructor or the CSVFeature property before
' any method runs. Each method takes a command and makes it the insertion point. It computes a
' target from the feature's centre or point plus a vector scaled by probe radius, prehit and extra
' distances, adds a move there, and returns the move's ID or the command. Cmd is passed ByRef and
' replaced by the new move, so chained calls insert moves one after another. Errors are shown in a
' message box, and the method then returns an empty string or Nothing.
Imports PCDLRN
Imports Common.Math.WAI
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.ProcessINSFile.VWLochmessung
Imports Common.WriteToPCD.WriteFeaturesToPP
Namespace NS_WritePCDCommandsFromOPR


Public Class oMove

#Region "Lokale Variablen"
    ''' <summary> Enthält die CSV-Ebene /Linie /Elementstift der abzuarbeitenden Punktewolke </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _CSVFeature As ClsCSVFeature

#End Region 'Lokale Variablen

    ''' <summary>
    ''' Backing field for the CurrentAlignment property.
    ''' </summary>
    Private _CurrentAlignment As AlignCmnd

#Region "Initialisierung"

    ''' <length> Neue Instanz</length>
    ''' <param name="curCSVFeature">Instanz des CSVFeatures</param>
    Public Sub New(ByVal curCSVFeature As ClsCSVFeature)
        Try
            _CSVFeature = curCSVFeature
        Catch ex As Exception
            Dim st As String = String.Format("{0} - Sub New()", "oMove")
            MessageBox.Show(ex.Message, st, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
#End Region 'Initialisierung

#Region "Allgemeine Methoden"


    ''' <length>Geht von Elementmitte in Richtung Flächenvektor </length>
    Public Function InElementMitteZumVektorDerFläche(ByRef cmd As PCDLRN.Command, _
                                                     ByVal _dAbstand As Double) As String
        Dim sElementMitteZumVektorDerFläche As String = String.Empty
        Try


            'Genereller Error
            If cmd Is Nothing Then
                sElementMitteZumVektorDerFläche = String.Empty
                Return sElementMitteZumVektorDerFläche
            End If

            'Current ProgramSegment

            Dim CurrentProgramSegment As PCDLRN.Commands = cmd.Parent
            ' Makes cmd the insertion point, so the Add further down places the move directly
            ' after it.
            CurrentProgramSegment.InsertionPointAfter(cmd)


            'Hole aktuellen Radius
            Dim d_Radius As Double = Schreibe_DMISLikeToPP.GetCurrentTheoProbeRad(cmd)

            ' Clearance measured from the feature centre, e.g. probe radius 2 and _dAbstand 5 give
            ' 7 mm along the plane vector.
            Dim d_NewRadius As Double = d_Radius + _dAbstand

            ' Centre and plane vector are both taken flip-dependent and converted into the local
            ' coordinates of cmd's alignment, so the move's XYZ matches the program's active
            ' system.
            Dim NewPoint As Point = CSVFeature.GetFeatureCenterFlipDependent.ToLocalCoordinates(cmd)
            Dim LocalPlaneVector As Vektor3 = CSVFeature.GetPlaneVectorFlipDependent.ToLocalCoordinates(cmd)

            ' E.g. centre (0,0,0), plane vector (0,0,1) and distance 7 give the move point
            ' (0,0,7).
            Dim NewPointWithAvoidance As Point = NewPoint + (LocalPlaneVector * d_NewRadius)

            ' From here on the ByRef cmd refers to the new move, not to the command the caller
            ' passed in.
            cmd = CurrentProgramSegment.Add(OBTYPE.MOVE_POINT, True)
            Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)

            cmd.Marked = True
            cmd.MoveCommand.XYZ = NewPointWithAvoidance.ToPCDPointData()
            cmd.ReDraw()
            ' Moves the insertion point past the new move, so whatever the caller inserts next
            ' follows it.
            CurrentProgramSegment.InsertionPointAfter(cmd)

            ' The ID is set only on success. If an exception occurs earlier, the empty string is
            ' returned, although cmd may already point to the added move.
            sElementMitteZumVektorDerFläche = cmd.ID
        Catch ex As Exception
            ' The exception is reported and swallowed, so callers must treat an empty return as
            ' failure.
            Dim st As String = String.Format("{0} - {1}", "oMove", "InElementMitteZumVektorDerFläche")
            MessageBox.Show(ex.Message, st, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        Return sElementMitteZumVektorDerFläche
    End Function

    ''' <length>Geht von Elementmitte in Richtung Flächenvektor auf Vorhalteabstand</length>
    '''<remarks>Wurde in der INS-Datei als Flächenvorhalt notiert</remarks>
    Public Function InElementMitteAufVorhalteabstandZumVektorDerFläche(ByRef cmd As PCDLRN.Command) As String
        Dim sElementMitteAufVorhalteabstandZumVektorDerFläche As String = String.Empty
        Try


            'Genereller Error
            If cmd Is Nothing Then
                sElementMitteAufVorhalteabstandZumVektorDerFläche = String.Empty
                Return sElementMitteAufVorhalteabstandZumVektorDerFläche
            End If

            'Current ProgramSegment

            Dim CurrentProgramSegment As PCDLRN.Commands = cmd.Parent
            CurrentProgramSegment.InsertionPointAfter(cmd)


            'Hole aktuellen Vorhalt
            Dim d_Vorhalt As Double = Schreibe_DMISLikeToPP.GetCurrentPrehit(cmd)

            'Hole aktuellen Radius
            Dim d_Radius As Double = Schreibe_DMISLikeToPP.GetCurrentTheoProbeRad(cmd)

            ' Prehit plus probe radius, e.g. 3 + 2 = 5 mm above the feature centre along the plane
            ' vector.
            Dim d_DistanzGesamt As Double = d_Vorhalt + d_Radius

            Dim NewPoint As Point = CSVFeature.GetFeatureCenterFlipDependent.ToLocalCoordinates(cmd)
            Dim LocalPlaneVector As Vektor3 = CSVFeature.GetPlaneVectorFlipDependent.ToLocalCoordinates(cmd)

            Dim NewPointWithAvoidance As Point = NewPoint + LocalPlaneVector * d_DistanzGesamt

            cmd = CurrentProgramSegment.Add(OBTYPE.MOVE_POINT, True)
            Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)

            cmd.Marked = True
            cmd.MoveCommand.XYZ = NewPointWithAvoidance.ToPCDPointData()
            cmd.ReDraw()
            CurrentProgramSegment.InsertionPointAfter(cmd)

            sElementMitteAufVorhalteabstandZumVektorDerFläche = cmd.ID
        Catch ex As Exception
            Dim st As String = String.Format("{0} - {1}", "oMove", "InElementMitteAufVorhalteabstandZumVektorDerFläche")
            MessageBox.Show(ex.Message, st, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        Return sElementMitteAufVorhalteabstandZumVektorDerFläche
    End Function


    ''' <length>Geht von Elementmitte in Richtung Flächenvektor auf Vorhalteabstand</length>
    '''<remarks>Wurde in der INS-Datei als Flächenvorhalt notiert</remarks>
    Public Function InElementMitteAufVorhalteabstandZumVektorDerFlächeMitAbstand(ByRef cmd As PCDLRN.Command, dAbstand As Double) As String
        Dim sElementMitteAufVorhalteabstandZumVektorDerFläche As String = String.Empty
        Try


            'Genereller Error
            If cmd Is Nothing Then
                sElementMitteAufVorhalteabstandZumVektorDerFläche = String.Empty
                Return sElementMitteAufVorhalteabstandZumVektorDerFläche
            End If

            'Current ProgramSegment

            Dim CurrentProgramSegment As PCDLRN.Commands = cmd.Parent
            CurrentProgramSegment.InsertionPointAfter(cmd)


            'Hole aktuellen Vorhalt
            Dim d_Vorhalt As Double = Schreibe_DMISLikeToPP.GetCurrentPrehit(cmd)

            'Hole aktuellen Radius
            Dim d_Radius As Double = Schreibe_DMISLikeToPP.GetCurrentTheoProbeRad(cmd)

            ' Adds an extra offset on top of the prehit distance, e.g. radius 2 + prehit 3 +
            ' dAbstand 10 = 15 mm.
            Dim d_DistanzGesamt As Double = d_Radius + d_Vorhalt + dAbstand

            Dim NewPoint As Point = CSVFeature.GetFeatureCenterFlipDependent.ToLocalCoordinates(cmd)
            Dim LocalPlaneVector As Vektor3 = CSVFeature.GetPlaneVectorFlipDependent.ToLocalCoordinates(cmd)

            Dim NewPointWithAvoidance As Point = NewPoint + LocalPlaneVector * d_DistanzGesamt

            cmd = CurrentProgramSegment.Add(OBTYPE.MOVE_POINT, True)
            Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)

            cmd.Marked = True
            cmd.MoveCommand.XYZ = NewPointWithAvoidance.ToPCDPointData()
            cmd.ReDraw()
            CurrentProgramSegment.InsertionPointAfter(cmd)

            sElementMitteAufVorhalteabstandZumVektorDerFläche = cmd.ID
        Catch ex As Exception
            Dim st As String = String.Format("{0} - {1}", "oMove", "InElementMitteAufVorhalteabstandZumVektorDerFlächeMitAbstand")
            MessageBox.Show(ex.Message, st, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        Return sElementMitteAufVorhalteabstandZumVektorDerFläche
    End Function


    ''' <length>Geht von Elementmitte in Richtung Vektor des Bohrlochs Im Verrechnungssinn</length>
    '''<remarks>Wurde in der INS-Datei als Flächenvorhalt notiert</remarks>
    Public Function InElementMitteAufVorhalteabstandZumVektorDerLochSollrichtung(ByRef cmd As PCDLRN.Command) As String
        Dim sMoveStrg As String = String.Empty
        Try

            'Genereller Error
            If cmd Is Nothing Then
                sMoveStrg = String.Empty
                Return sMoveStrg
            End If

            'Current ProgramSegment
            Dim CurrentProgramSegment As PCDLRN.Commands = cmd.Parent
            CurrentProgramSegment.InsertionPointAfter(cmd)

            'Hole aktuellen Vorhalt
            Dim d_Vorhalt As Double = Schreibe_DMISLikeToPP.GetCurrentPrehit(cmd)

            'Hole aktuellen Radius
            Dim d_Radius As Double = Schreibe_DMISLikeToPP.GetCurrentTheoProbeRad(cmd)

            Dim DistanzZurElementmitte As Double = 0.0

            'Entscheidung, da der Vektor entgegen dem Vektor zeigt und im positiven Bereich Material erwartet wird
            If CSVFeature.IsMarkedForFlipVector = True Then
                ' E.g. prehit 3, radius 2 and dThick 1.5 give 6.5; without the flip the result
                ' would be 5.
                DistanzZurElementmitte = d_Vorhalt + d_Radius + CSVFeature.dThick
            Else
                DistanzZurElementmitte = d_Vorhalt + d_Radius
            End If

            ' Starts from the feature point (not the flip-dependent centre) and moves along the
            ' flip-dependent feature vector rather than the plane vector.
            Dim NewPoint As Point = CSVFeature.Point.ToLocalCoordinates(cmd)
            Dim LocalVector As Vektor3 = CSVFeature.GetVectorFlipDependent.ToLocalCoordinates(cmd)

            Dim NewPointWithAvoidance As Point = NewPoint + LocalVector * DistanzZurElementmitte

            cmd = CurrentProgramSegment.Add(OBTYPE.MOVE_POINT, True)
            Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)

            cmd.Marked = True
            cmd.MoveCommand.XYZ = NewPointWithAvoidance.ToPCDPointData()

            cmd.ReDraw()

            ' Unlike the methods above, the insertion point is not moved after the new command
            ' here.
            sMoveStrg = cmd.ID

        Catch ex As Exception
            Dim st As String = String.Format("{0} - {1}", "oMove", "InElementMitteAufVorhalteabstandZumVektorDerLochSollrichtung")
            MessageBox.Show(ex.Message, st, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        Return sMoveStrg
    End Function

    ''' <length>Geht von Elementmitte in Richtung Elementstift-Mitte</length>
    '''<remarks>Wurde in der INS-Datei als Flächenvorhalt notiert</remarks>
    Public Function InDistanceToCenterElementstift(ByRef Cmd As PCDLRN.Command, _AvoidanceDistance As Decimal) As PCDLRN.Command
        ' Stays Nothing if an exception occurs, so the caller receives Nothing in that case.
        Dim dimIntersection As PCDLRN.Command = Nothing
        Const sFunctionName As String = "InDistanceToCenterElementstift"
        Dim CurrentPos As String = String.Empty

        Try

            CurrentPos = String.Format("{0} - {1}()", "oMove", sFunctionName)


            'Current Programsegment
            Dim oldTip As PointData
            Dim loc2mach As DmisMatrix

            Dim CurrentProgramSegment As PCDLRN.Commands = Cmd.Parent
            ' Reads the machine-to-part matrix of the segment's current alignment.
            loc2mach = CurrentProgramSegment.CurrentAlignment.AlignmentCommand.MachineToPartMatrix

            '*********************
            'Elementstift Mittelpunkt finden
            '*********************
            Dim oPointOnCenterline As Point = Nothing
            Dim oCenterElementstift As ClsCSVFeature = Nothing

            ' Without NORRALOR attributes no move is inserted and Cmd is returned unchanged.
            ' Feature types other than the two cases below leave no pin centre and end in the Else
            ' branch further down.
            If CSVFeature.NorralorAttributes IsNot Nothing Then
                Select Case CSVFeature.NorralorAttributes.Formelementtyp
                    Case oNORRALORAttributes.ENUM_FORMELEMENTTYP.ZylinderElement
                        ' For a cylinder element, the pin centre comes from the first entry of
                        ' ElementstiftCollection. An empty collection raises an exception, which
                        ' the Catch handles, and Nothing is returned.
                        oCenterElementstift = CSVFeature.NorralorAttributes.ElementstiftCollection(0).GetCSVFeature()
                    Case oNORRALORAttributes.ENUM_FORMELEMENTTYP.ZylinderStift
                        ' For a cylinder pin, the feature itself supplies the centre.
                        oCenterElementstift = CSVFeature
                End Select
            Else
                Return Cmd
            End If

            If oCenterElementstift IsNot Nothing Then
                ' A flipped pin shifts against the unflipped feature vector, otherwise along it.
                ' For example, pin point (10,0,0), vector (0,0,1) and distance 5 give (10,0,-5)
                ' when flipped and (10,0,5) when not.
                If oCenterElementstift.IsMarkedForFlipVector Then
                    oPointOnCenterline = oCenterElementstift.Point - (CSVFeature.UnflippedVector * _AvoidanceDistance)
                Else
                    oPointOnCenterline = oCenterElementstift.Point + (CSVFeature.UnflippedVector * _AvoidanceDistance)
                End If
            End If


            If oPointOnCenterline IsNot Nothing Then
                ' The move is inserted right after Cmd, and the insertion point is then advanced
                ' past it.
                CurrentProgramSegment.InsertionPointAfter(Cmd)
                Cmd = CurrentProgramSegment.Add(OBTYPE.MOVE_POINT, True)

                With Cmd.MoveCommand
                    oldTip = .OldTip
                    ' The target is written as is, without the ToLocalCoordinates conversion that
                    ' the string-returning methods apply.
                    .XYZ = oPointOnCenterline.ToPCDPointData()
                End With

                CurrentProgramSegment.InsertionPointAfter(Cmd)

                Cmd.ReDraw()

                dimIntersection = Cmd
            Else
                ' No pin centre was found, so no move is added. Cmd is returned unchanged and its
                ' ID is written to the trace.
                CurrentProgramSegment.InsertionPointAfter(Cmd)
                dimIntersection = Cmd
                Trace.WriteLine(CurrentPos & Cmd.ID)
            End If

        Catch ex As Exception
            ' The message includes the feature name, so the user can tell which feature failed.
            MessageBox.Show(ex.Message & vbNewLine & vbNewLine & CSVFeature.CSVFeatureName, CurrentPos, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        Return dimIntersection
    End Function

    ''' <summary>Verschiebebewegung zur Ebene die oberhalb des Features liegt, um Punkte auf der Ebene aufzunehmen</summary>
    Public Function IncrementalToOffsetPlaneAboveFeature(ByRef Cmd As PCDLRN.Command,
                                                         CurrentVWHit As clsVWHit,
                                                         _AvoidanceDistance As Double) As PCDLRN.Command
        Dim dimIntersection As PCDLRN.Command = Nothing
        Const sFunctionName As String = "IncrementalToOffsetPlaneAboveFeature"
        Dim CurrentPos As String = String.Empty

        Try

            CurrentPos = String.Format("{0} - {1}()", "oMove", sFunctionName)

            'Current Programsegment
            Dim oldTip As PointData
            Dim CurrentProgramSegment As PCDLRN.Commands = Cmd.Parent
            Dim loc2mach As DmisMatrix = CurrentProgramSegment.CurrentAlignment.AlignmentCommand.MachineToPartMatrix

            Dim oPointOnCenterline As Point = Nothing
            ' The same normal is used as the line direction and as the plane normal, so the line
            ' meets the offset plane at right angles.
            Dim oPlaneVector As Vektor3 = m_FeatureNormalVector


            ' Starts at the hit point, lifted along the hit vector by prehit plus probe radius,
            ' and runs along the feature normal.
            Dim oLineFromCurrentPosition As New Line(CurrentVWHit.VP.Point + (m_Prehit + m_TheoProbeRad) * CurrentVWHit.VP.Vector, oPlaneVector)

            ' Offset plane through the feature point, shifted by _AvoidanceDistance along the
            ' normal.
            Dim oPlaneAboveFeature As New Plane(CSVFeature.Point + _AvoidanceDistance * oPlaneVector, oPlaneVector)
            Dim oIntersection As New Point

            ' E.g. normal (0,0,1), feature z=10 and avoidance 20 give the plane z=30. A hit at
            ' (5,5,10) with vector (0,0,1), prehit 3 and radius 2 starts the line at (5,5,15), so
            ' the intersection is (5,5,30).
            oIntersection = Structures.Point3.IntersectLinePlane(oLineFromCurrentPosition, oPlaneAboveFeature)

            Dim sPtdata As PointData = Structures.Point3.CreatePointData(oIntersection)
            ' Transforms the intersection through the CAD-to-part matrix, because the coordinates
            ' below are written into the command's fields directly.
            m_CadToPartDMISMatrix.TransformDataForward(sPtdata)
            oIntersection = Structures.Point3.ConvertPointData(sPtdata)

            Cmd = CurrentProgramSegment.Add(OBTYPE.MOVE_POINT, True)

            Schreibe_DMISLikeToPP.Sub_AssignArm(Cmd, CSVFeature.ArmAssignment, False)

            ' Each coordinate is written as text with ten decimal places into the X, Y and Z
            ' fields of the new move.
            Cmd.PutText(oIntersection.X.ToString("F10"), ENUM_FIELD_TYPES.XVALUE, 0)
            Cmd.PutText(oIntersection.Y.ToString("F10"), ENUM_FIELD_TYPES.YVALUE, 0)
            Cmd.PutText(oIntersection.Z.ToString("F10"), ENUM_FIELD_TYPES.ZVALUE, 0)

            CurrentProgramSegment.InsertionPointAfter(Cmd)

            If oPointOnCenterline IsNot Nothing Then
                CurrentProgramSegment.InsertionPointAfter(Cmd)
                Cmd = CurrentProgramSegment.Add(OBTYPE.MOVE_POINT, True)

                With Cmd.MoveCommand
                    oldTip = .OldTip
                    .XYZ = oPointOnCenterline.ToPCDPointData()
                End With

                CurrentProgramSegment.InsertionPointAfter(Cmd)

                Cmd.ReDraw()

                dimIntersection = Cmd
            Else
                ' The returned command is the move at the intersection point, and the insertion
                ' point stays after it.
                CurrentProgramSegment.InsertionPointAfter(Cmd)
                dimIntersection = Cmd
                Trace.WriteLine(CurrentPos & Cmd.ID)
            End If

        Catch ex As Exception
            ' Errors are reported with the feature name, and Nothing is returned.
            MessageBox.Show(ex.Message & vbNewLine & vbNewLine & CSVFeature.CSVFeatureName, CurrentPos, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        Return dimIntersection
    End Function




    ''' <summary>Eigenschaft des Feature-Imports</summary>
    Public Property CSVFeature() As ClsCSVFeature
        Get
            ' All methods read the feature through this property, so reassigning it lets one
            ' instance produce moves for several features in turn.
            Return _CSVFeature
        End Get
        Set(ByVal Value As ClsCSVFeature)
            _CSVFeature = Value
        End Set
    End Property

    Public Property CurrentAlignment As PCDLRN.AlignCmnd
        Get
            Return _CurrentAlignment
        End Get
        Set(value As PCDLRN.AlignCmnd)
            _CurrentAlignment = value
        End Set
    End Property
#End Region 'Allgemeine Methoden


End Class
End Namespace
