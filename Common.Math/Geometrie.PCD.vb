Option Strict On

''' <summary>
''' The members of the geometry family that talk to PC-DMIS (PCDLRN): PointData conversions,
''' local (alignment) coordinates, the axis and workplane pickers, and writers of moves and
''' generic features into the part program.
''' </summary>
Partial Public MustInherit Class Geometrie(Of TP As {Geometrie(Of TP, TV, TPl, TL, TVP).PointB, New},
                                             TV As {Geometrie(Of TP, TV, TPl, TL, TVP).Vektor3B, New},
                                             TPl As {Geometrie(Of TP, TV, TPl, TL, TVP).PlaneB, New},
                                             TL As {Geometrie(Of TP, TV, TPl, TL, TVP).LineB, New},
                                             TVP As {Geometrie(Of TP, TV, TPl, TL, TVP).VectorPointB, New})

    Friend Shared Function NewPointData(a As Double, b As Double, c As Double, bVektor As Boolean) As PCDLRN.PointData
        Dim pd As New PCDLRN.PointData
        If bVektor Then
            pd.IJK(a, b, c)
        Else
            pd.XYZ(a, b, c)
        End If
        Return pd
    End Function

    ''' <summary>The CAD to part matrix of the alignment in effect in cmd's program (at its insertion point); Nothing if there is none.</summary>
    Friend Shared Function CadToPartMatrixAt(cmd As PCDLRN.Command) As PCDLRN.DmisMatrix
        If cmd Is Nothing OrElse cmd.Parent Is Nothing Then Return Nothing
        Dim aln As PCDLRN.Command = cmd.Parent.CurrentAlignment
        If aln Is Nothing Then Return Nothing
        Return aln.AlignmentCommand.CadToPartMatrix
    End Function

    ''' <summary>(a, b, c) as point or vector, taken forward (CAD to part) or back through m; unchanged without m.</summary>
    Friend Shared Function Transformiere(m As PCDLRN.DmisMatrix, a As Double, b As Double, c As Double, bVektor As Boolean, bVorwaerts As Boolean) As PCDLRN.PointData
        Dim pd As PCDLRN.PointData = NewPointData(a, b, c, bVektor)
        If m Is Nothing Then Return pd
        Dim t As PCDLRN.ENUM_TRANSFORMATION_TYPES = If(bVektor, PCDLRN.ENUM_TRANSFORMATION_TYPES.TV_VECTOR, PCDLRN.ENUM_TRANSFORMATION_TYPES.TV_POINT)
        If bVorwaerts Then
            m.TransformDataForward(pd, t, PCDLRN.ENUM_PLANE_TYPE.ANY_PLANE)
        Else
            m.TransformDataBack(pd, t, PCDLRN.ENUM_PLANE_TYPE.ANY_PLANE)
        End If
        Return pd
    End Function

    Friend Shared Function VektorAus(pd As PCDLRN.PointData) As TV
        Return NewV(pd.I, pd.J, pd.K)
    End Function

    Friend Shared Function PunktAus(pd As PCDLRN.PointData) As TP
        Return NewP(pd.X, pd.Y, pd.Z)
    End Function

    ''' <summary>The nominal centroid (X, Y, Z) of a feature command.</summary>
    Friend Shared Function FeatureCentroid(cmd As PCDLRN.Command) As PCDLRN.PointData
        Dim pd As New PCDLRN.PointData
        cmd.FeatureCommand.GetData(pd, CType(0, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))
        Return pd
    End Function

    ''' <summary>
    ''' Adds a generic feature with point p and vector v after cmd, names it sID, and moves cmd and
    ''' the insertion point on to it.
    ''' </summary>
    Friend Shared Function SchreibeGenerischesElement(ByRef cmd As PCDLRN.Command, sID As String, p As PointB, v As Vektor3B) As PCDLRN.Command
        If cmd Is Nothing Then Return Nothing
        Dim cmds As PCDLRN.Commands = cmd.Parent
        cmds.InsertionPointAfter(cmd)
        cmd = cmds.Add(PCDLRN.OBTYPE.CMD_GENERIC_ELEMENT_ADV, True)
        cmd.Marked = True
        Dim feat As PCDLRN.FeatCmd = cmd.FeatureCommand
        feat.PutData(v.ToPCDPointData(), PCDLRN.FDATA_TYPES.dtNormMean)
        feat.PutData(p.ToPCDPointData(), PCDLRN.FDATA_TYPES.dtDatapoint)
        If Not String.IsNullOrEmpty(sID) Then cmd.ID = sID
        cmd.ReDraw()
        cmds.InsertionPointAfter(cmd)
        Return cmd
    End Function

    Partial Public MustInherit Class Vektor3B

        Public Function ToPCDPointData() As PCDLRN.PointData
            Return NewPointData(I, J, K, True)
        End Function

        ''' <summary>This vector in the coordinates of the alignment in effect at cmd.</summary>
        Public Function ToLocalCoordinates(cmd As PCDLRN.Command) As TV
            Return VektorAus(Transformiere(CadToPartMatrixAt(cmd), I, J, K, True, True))
        End Function

        Public Function ToLocalCoordinates(m As PCDLRN.DmisMatrix) As TV
            Return VektorAus(Transformiere(m, I, J, K, True, True))
        End Function

        ''' <summary>The vector of a feature command, taken back from the alignment in effect into CAD coordinates.</summary>
        Public Shared Function GetVektorInCADCoordinates(cmd As PCDLRN.Command) As TV
            Dim pd As New PCDLRN.PointData
            cmd.FeatureCommand.GetData(pd, CType(1, PCDLRN.FDATA_TYPES), CType(100, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))
            Return VektorAus(Transformiere(CadToPartMatrixAt(cmd), pd.I, pd.J, pd.K, True, False))
        End Function

        ''' <summary>Takes a vector from CAD into the alignment in effect at cmd (Forward) and back.</summary>
        Public MustInherit Class TransformCadToPart
            Public Shared Function VectorForward(cmd As PCDLRN.Command, v As TV) As TV
                Return VektorAus(Transformiere(CadToPartMatrixAt(cmd), v.I, v.J, v.K, True, True))
            End Function

            Public Shared Function VectorBackward(cmd As PCDLRN.Command, v As TV) As TV
                Return VektorAus(Transformiere(CadToPartMatrixAt(cmd), v.I, v.J, v.K, True, False))
            End Function
        End Class

        ''' <summary>The axis the vector points along most (0 +Z, 1 +X, 2 +Y, 3 -Z, 4 -X, 5 -Y); bUmgekehrt takes the reversed vector.</summary>
        Public Shared Function GetPCDLevelAxisForVW(v As TV, Optional bUmgekehrt As Boolean = False) As PCDLRN.ENUM_AXIS_TYPE
            Return CType(AxisNumber(If(bUmgekehrt, -v, v)), PCDLRN.ENUM_AXIS_TYPE)
        End Function

        Public Function GetPCDLevelAxisForVW(Optional bUmgekehrt As Boolean = False) As PCDLRN.ENUM_AXIS_TYPE
            Return CType(AxisNumber(If(bUmgekehrt, -Me, Clone())), PCDLRN.ENUM_AXIS_TYPE)
        End Function

        Public Shared Function GetPCDLevelAxis(v As TV) As PCDLRN.ENUM_AXIS_TYPE
            Return CType(AxisNumber(v), PCDLRN.ENUM_AXIS_TYPE)
        End Function

        Public Function GetPCDLevelAxis() As PCDLRN.ENUM_AXIS_TYPE
            Return CType(AxisNumber(Me), PCDLRN.ENUM_AXIS_TYPE)
        End Function

        ''' <summary>
        ''' The axis the vector points along most, leaving out the axis of LevelAxis, since the
        ''' rotate axis cannot be the level axis. With Nothing all three axes count.
        ''' </summary>
        Public Shared Function GetPCDRotateAxisForVW(v As TV, LevelAxis As PCDLRN.ENUM_AXIS_TYPE?) As PCDLRN.ENUM_AXIS_TYPE
            Return CType(AxisNumber(v, If(LevelAxis.HasValue, CInt(LevelAxis.Value), -1)), PCDLRN.ENUM_AXIS_TYPE)
        End Function

        Public Function GetPCDRotateAxisForVW(Optional LevelAxis As PCDLRN.ENUM_AXIS_TYPE? = Nothing) As PCDLRN.ENUM_AXIS_TYPE
            Return CType(AxisNumber(Me, If(LevelAxis.HasValue, CInt(LevelAxis.Value), -1)), PCDLRN.ENUM_AXIS_TYPE)
        End Function

        ''' <summary>The axis along which an origin is set from a hit with this vector: the one it points along most.</summary>
        Public Shared Function GetPCDOriginAxisForVW(v As TV) As PCDLRN.ENUM_AXIS_TYPE
            Return CType(AxisNumber(v), PCDLRN.ENUM_AXIS_TYPE)
        End Function

        Public Shared Function GetPCDFeatureVectorAxisForVW(v As TV) As PCDLRN.ENUM_AXIS_TYPE
            Return CType(AxisNumber(v), PCDLRN.ENUM_AXIS_TYPE)
        End Function

        Public Function GetPCDFeatureVectorAxisForVW() As PCDLRN.ENUM_AXIS_TYPE
            Return CType(AxisNumber(Me), PCDLRN.ENUM_AXIS_TYPE)
        End Function

        ''' <summary>The workplane the vector points along most, numbered ZPLUS 1, XPLUS 2, YPLUS 3, ZMINUS 4, XMINUS 5, YMINUS 6.</summary>
        Public Shared Function GetPCDWorkplane(v As TV, bUmgekehrt As Boolean) As Integer
            Return AxisNumber(If(bUmgekehrt, -v, v)) + 1
        End Function

    End Class

    Partial Public MustInherit Class PointB

        Public Function ToPCDPointData() As PCDLRN.PointData
            Return NewPointData(X, Y, Z, False)
        End Function

        Public Function CreatePointData() As PCDLRN.PointData
            Return ToPCDPointData()
        End Function

        ''' <summary>This point in the coordinates of the alignment in effect at cmd.</summary>
        Public Function ToLocalCoordinates(cmd As PCDLRN.Command) As TP
            Return PunktAus(Transformiere(CadToPartMatrixAt(cmd), X, Y, Z, False, True))
        End Function

        Public Function ToLocalCoordinates(m As PCDLRN.DmisMatrix) As TP
            Return PunktAus(Transformiere(m, X, Y, Z, False, True))
        End Function

        ''' <summary>Adds a move to this point after cmd, and moves cmd and the insertion point on to it.</summary>
        Public Function WriteMoveCommand(ByRef cmd As PCDLRN.Command) As PCDLRN.Command
            If cmd Is Nothing Then Return Nothing
            Dim cmds As PCDLRN.Commands = cmd.Parent
            cmds.InsertionPointAfter(cmd)
            cmd = cmds.Add(PCDLRN.OBTYPE.MOVE_POINT, True)
            cmd.Marked = True
            cmd.MoveCommand.XYZ = ToPCDPointData()
            cmd.ReDraw()
            cmds.InsertionPointAfter(cmd)
            Return cmd
        End Function

    End Class

    Partial Public MustInherit Class VectorPointB

        ''' <summary>Point and vector in the coordinates of the alignment in effect at cmd.</summary>
        Public Function ToLocalCoordinates(cmd As PCDLRN.Command) As TVP
            Return NewPR(Of TVP)(Point.ToLocalCoordinates(cmd), Vector.ToLocalCoordinates(cmd))
        End Function

        Public Function ToLocalCoordinates(m As PCDLRN.DmisMatrix) As TVP
            Return NewPR(Of TVP)(Point.ToLocalCoordinates(m), Vector.ToLocalCoordinates(m))
        End Function

        ''' <summary>Writes the point with its vector as generic feature sID after cmd (cmd moves on to it).</summary>
        Public Function SchreibeVektorpunkt(ByRef cmd As PCDLRN.Command, sID As String) As PCDLRN.Command
            Return SchreibeGenerischesElement(cmd, sID, Point, Vector)
        End Function

    End Class

    Partial Public MustInherit Class PlaneB

        ''' <summary>Writes the plane (point and normal) as generic feature sID after cmd (cmd moves on to it).</summary>
        Public Function InsMessprogrammSchreiben(ByRef cmd As PCDLRN.Command, sID As String) As PCDLRN.Command
            Return SchreibeGenerischesElement(cmd, sID, Point, Vector)
        End Function

    End Class

    Partial Public MustInherit Class LineB

        ''' <summary>Point and direction in the coordinates of the alignment in effect at cmd.</summary>
        Public Function ToLocalCoordinates(cmd As PCDLRN.Command) As TL
            Dim l As TL = NewPR(Of TL)(Point.ToLocalCoordinates(cmd), Vector.ToLocalCoordinates(cmd))
            l.Length = Length
            l.Name = Name
            Return l
        End Function

        ''' <summary>Writes the line (point and direction) as generic feature sID after cmd and returns it.</summary>
        Public Function WriteGenericLine(ByRef cmd As PCDLRN.Command, sID As String) As PCDLRN.Command
            Return SchreibeGenerischesElement(cmd, sID, Point, Vector)
        End Function

        ''' <summary>Writes the plane through the line's point, normal to its direction, as generic feature sID after cmd and returns it.</summary>
        Public Function WriteGenericPlane(ByRef cmd As PCDLRN.Command, sID As String) As PCDLRN.Command
            Return SchreibeGenerischesElement(cmd, sID, Point, Vector)
        End Function

    End Class

    Partial Public MustInherit Class Point3B

        Public Shared Function CreatePointData(p As TP) As PCDLRN.PointData
            Return p.ToPCDPointData()
        End Function

        Public Shared Function ConvertPointData(pd As PCDLRN.PointData) As TP
            Return PunktAus(pd)
        End Function

        Public Shared Function ToLocalCoordinates(p As TP, cmd As PCDLRN.Command) As TP
            Return p.ToLocalCoordinates(cmd)
        End Function

    End Class

End Class
