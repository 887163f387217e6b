' Writes measurement features into a PCDLRN part program from CSV feature rows. Each Shared method
' takes a command and inserts new commands through its Parent command list. It fills their fields
' with PutData, PutText and SetToggleString, and hands the last written command back through the
' ByRef cmd so the caller can chain further writes after it. Values come from the CSV feature
' (position, vectors, Var1/Var2/Thick columns, measurement strategy table, standard-part
' dimensions) and from default objects. Several methods read shared state that earlier steps must
' have set, such as m_CadToPartDMISMatrix, m_FeatureNormalVector, m_Prehit, m_Retract and
' m_TheoProbeRad, and the plane methods overwrite m_AddedFeatures, m_IDAlignmentPlane and
' m_LastAlignmentUID. Every method catches its own exceptions and reports them in a message box or
' through GenericExeptionMessage, leaving its result at its initial empty, False or Nothing value.
Imports System.Drawing.Drawing2D
Imports IppDMSService
Imports IppDMSServiceLibrary
Imports System.Globalization
Imports System.Drawing
Imports System.Windows.Forms

Imports PCDLRN
Imports Common.Math
Imports Common.BasisKlassen
Imports Common.CommonEnumerations
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.ProcessINSFile.VWLochmessung
Imports Common.ProcessThePPCommands.ProcessThePPCommands
Imports Common.WriteToPCD.WriteAusrichtungNS
Imports Common.WriteToPCD.WriteFeaturesToPP.ClsSharedSchreibeDMISLike
Imports Common.WriteToPCD.Schreibe_DMISLikeToPP
Imports Common.Math.WAI.Structures



Namespace WriteFeaturesToPP
''' <summary>
''' Every member is Public Shared, so callers use the class as a function library and never create
''' an instance; any state shared between calls lives in the m_ fields it reads, not in this class.
''' </summary>
Public Class ClsSharedSchreibeFeature


    ''' <summary>
    ''' Inserts one new feature of intFeatType directly behind cmd and fills it in layers. IPD
    ''' defaults for the type come first, then values from the CSV row: vectors, nominal position,
    ''' sizes, thickness, probing offset, coordinate system ID and milestone IDs. Later writes
    ''' therefore override the defaults. Because cmd is ByRef and is reassigned to the new feature,
    ''' the caller continues after it. On an exception cmd may already point to a partly filled
    ''' feature.
    ''' </summary>
    Public Shared Sub Schreibe_FeatureWithIPDefaults(ByRef CSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature, _
                                       ByVal intFeatType As PCDLRN.OBTYPE, _
                                       ByRef cmd As PCDLRN.Command)

        Try
            ' Four COM PointData objects are created. vec first carries the surface normal and is
            ' later overwritten with the unit vector of the level axis. vecPoint is reused for
            ' several scalar writes, where only its X carries the value.
            Dim pt As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
            Dim vec As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
            Dim vec2 As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
            Dim vecPoint As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
            Dim cmds As PCDLRN.Commands = cmd.Parent
            ' The insertion point must be set before Add so the new feature lands directly behind
            ' the incoming command and not at some earlier insertion position.
            cmds.InsertionPointAfter(cmd)
            ' From here on cmd refers to the newly added feature. The command passed in is no
            ' longer reachable through this variable, and all following field writes target the
            ' new one.
            cmd = cmds.Add(intFeatType, True)
            ' The measurement feature ID is looked up in the part program once, before any fields
            ' change, and is reused near the end for the three tip fields.
            Dim strMeasFeatureID As String = CSVFeature.Get_RMEASIDFromPartProgram(cmd.Parent)
            With cmd.FeatureCommand
                .UsePin = False
                ' The feature's ID becomes the CSV feature name, so later references by name
                ' resolve to this command.
                cmd.ID = CSVFeature.CSVFeatureName
                ' anhand des FeatureTyps aus csv werden unter Einbeziehung der default values
                ' die festgelegten Werte gecheckt und auf default values gesetzt.
                Dim IPDefaults As Common.ProcessIPDFile.ProcessIPDFile.IPDDefaults = CSVFeature.Parent.IPDDefaults

                ' Without an IPD defaults object no default values are written at all, and the
                ' unsupported-type message in Case Else is never shown. The CSV-derived values
                ' below are still written.
                If Not IPDefaults Is Nothing Then
                    ' Each feature type maps to exactly one defaults object. Laser-scan variants
                    ' share the defaults of their auto counterparts, and the laser hexagon shares
                    ' the laser square slot defaults.
                    Select Case intFeatType
                        Case PCDLRN.OBTYPE.obBFEATURE_AUTOSURFACEPOINT, _
                             PCDLRN.OBTYPE.obBFEATURE_LASERSCAN_POINT
                            Call IPDefaults.DefAutoSurfacePoint.Write_Defaults(cmd)
                        Case PCDLRN.OBTYPE.obBFEATURE_AUTOCIRCLE, _
                             PCDLRN.OBTYPE.obBFEATURE_LASERSCAN_CIRCLE
                            Call IPDefaults.DefAutoCircle.Write_Defaults(cmd)
                            ' Loch geht es für DCCM nur um die Haltekraft, nicht um die LochGröße
                            ' Wir übertragen aus diesem Grunde den Wert aus der Spalte Var1 der CSV in den hier in den
                            ' Lochnenndurchmesser
                            If Not String.IsNullOrEmpty(CSVFeature.Var1) Then
                                ' Var1 is text and is converted to Double here, so a non-numeric
                                ' entry throws and ends in the catch handler. Only X of vecPoint
                                ' carries the nominal diameter for ftND_FULL.
                                vecPoint.X = CSVFeature.Var1
                                ' This write passes csMCS explicitly, while most later PutData
                                ' calls in this method omit the coordinate system argument.
                                .PutData(vecPoint, PCDLRN.FDATA_TYPES.ftND_FULL, PCDLRN.FDATA_DATASET.ldNOMDEVCENTER, PCDLRN.FDATA_COORDSYS.csMCS)
                            End If

                        Case PCDLRN.OBTYPE.obBFEATURE_AUTOROUNDSLOT, _
                             PCDLRN.OBTYPE.obBFEATURE_LASERSCAN_ROUNDSLOT
                            Call IPDefaults.DefAutoRoundSlot.Write_Defaults(cmd)
                        Case PCDLRN.OBTYPE.obBFEATURE_AUTOSQUARESLOT, _
                             PCDLRN.OBTYPE.obBFEATURE_LASERSCAN_SQUARESLOT
                            Call IPDefaults.DefAutoSquareSlot.Write_Defaults(cmd)
                        Case PCDLRN.OBTYPE.obBFEATURE_AUTOEDGE, _
                             PCDLRN.OBTYPE.obBFEATURE_LASERSCAN_EDGE
                            Call IPDefaults.DefAutoEdge.Write_Defaults(cmd)
                        Case PCDLRN.OBTYPE.obBFEATURE_LASERCIRCLE
                            Call IPDefaults.DefLaserCircle.Write_Defaults(cmd)
                        Case PCDLRN.OBTYPE.obBFEATURE_LASERROUNDSLOT
                            Call IPDefaults.DefLaserRoundSlot.Write_Defaults(cmd)
                        Case PCDLRN.OBTYPE.obBFEATURE_LASERSQUARESLOT, _
                             PCDLRN.OBTYPE.obBFEATURE_LASERHEXAGON
                            Call IPDefaults.DefLaserSquareSlot.Write_Defaults(cmd)

                        Case PCDLRN.OBTYPE.obBFEATURE_LASERSURFPT
                            Call IPDefaults.DefLaserSurfacePoint.Write_Defaults(cmd)
                        Case PCDLRN.OBTYPE.obBFEATURE_LASEREDGEPOINT
                            Call IPDefaults.DefLaserEdgePoint.Write_Defaults(cmd)
                        Case PCDLRN.OBTYPE.obBFEATURE_LASERCYLINDER
                            Call IPDefaults.DefLaserCylinder.Write_Defaults(cmd)
                        Case PCDLRN.OBTYPE.obBFEATURE_LASERSPHERE
                            Call IPDefaults.DefLaserSphere.Write_Defaults(cmd)
                        ' An unsupported type only raises a message; execution continues and the
                        ' rest of the feature is still written without defaults.
                        Case Else
                            MessageBox.Show("Not yet supported: " & intFeatType & vbNewLine & vbNewLine & CSVFeature.CSVFeatureName, _
                                            "Schreibe_FeatureWithIPDefaults()", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Select
                End If

                ' 2014-05-16
                ' TELRILIN_OFFSET_PROBING_PT aus der MST schreiben, falls vorhanden (Spalte S-T)
                ' In IPP defaultWert zB 5 mm - kann überschrieben werden
                If Not CSVFeature.MST Is Nothing Then
                    ' TELRILIN_OFFSET_PROBING_PT is optional in the MST. When it is absent,
                    ' ARBRADIUS keeps whatever the defaults wrote.
                    Dim paramPair As oParamPair
                    paramPair = CSVFeature.MST.FindParamPairByRolename("TELRILIN_OFFSET_PROBING_PT")
                    If Not paramPair Is Nothing Then
                        ' This ARBRADIUS value is not final. Laser circle types may replace it
                        ' with dOffsetProbingPt, laser cylinders with set-screw data force it to
                        ' "0", and without an MST the Thick/3 cap further down can lower it.
                        cmd.PutText(paramPair.ParamValue, ENUM_FIELD_TYPES.ftARBRADIUS, 0)        ' entspricht dem "Offset/Probing Pt."
                    End If
                End If

                ' Don't transform this vector as it goes straight to the PP, not to the MCS or DCCS or whatever. We rely on the vector in the text fields of the feature command.
                vec.XYZ(CSVFeature.IUnflipped, CSVFeature.JUnflipped, CSVFeature.KUnflipped)
                ' AR_SIDE starts at toggle 3 for every feature. A flipped feature switches it to 2
                ' after the nominal position is written.
                cmd.SetToggleString(3, ENUM_FIELD_TYPES.ftAR_SIDE, 0)
                cmd.SetToggleString(3, ENUM_FIELD_TYPES.ftDISPLAYHITS, 0)
                cmd.SetToggleString(1, ENUM_FIELD_TYPES.ftSURFSKIP, 0)


                ' For flipped features the stored normal is negated, except for edge types. Their
                ' flip is applied only to the ftBSINTVALUE copy of the I1/J1/K1 vector further
                ' down. Example: unflipped normal (0, 0, 1) on a flipped circle writes (0, 0, -1)
                ' into ftIJK_NO.
                If CSVFeature.IsMarkedForFlipVector Then
                    Select Case intFeatType
                        Case PCDLRN.OBTYPE.obBFEATURE_LASEREDGEPOINT, _
                              PCDLRN.OBTYPE.obBFEATURE_AUTOEDGE

                        Case Else
                            ' LaserScanPoint has no Flip function 
                            vec.XYZ(-CSVFeature.IUnflipped, -CSVFeature.JUnflipped, -CSVFeature.KUnflipped)
                    End Select
                End If
                ' ftIJK_NO receives the possibly flipped normal, while the approach vector written
                ' next always keeps the unflipped CSV direction.
                .PutData(vec, PCDLRN.FDATA_TYPES.ftIJK_NO, PCDLRN.FDATA_DATASET.ldNOMDEVCENTER)
                ' Schreibe den ApprVector
                ' Abgeändert am 16.09.2014
                vec2.XYZ(CSVFeature.IUnflipped, CSVFeature.JUnflipped, CSVFeature.KUnflipped)
                ' Regardless of the flip flag, the approach vector is the unflipped CSV vector.
                .PutData(vec2, PCDLRN.FDATA_TYPES.ftAPPRVEC, PCDLRN.FDATA_DATASET.ldNOMDEVCENTER)

                ' This switch tests cmd.Type, the type of the freshly added command, rather than
                ' intFeatType. Only circle and slot types, auto and laser-scan, get the approach
                ' vector copied into the depth and depth-offset fields.
                Select Case cmd.Type
                    Case PCDLRN.OBTYPE.obBFEATURE_AUTOCIRCLE, _
                         PCDLRN.OBTYPE.obBFEATURE_AUTOROUNDSLOT, _
                         PCDLRN.OBTYPE.obBFEATURE_AUTOSQUARESLOT, _
                         PCDLRN.OBTYPE.obBFEATURE_LASERSCAN_CIRCLE, _
                         PCDLRN.OBTYPE.obBFEATURE_LASERSCAN_ROUNDSLOT, _
                         PCDLRN.OBTYPE.obBFEATURE_LASERSCAN_SQUARESLOT

                        .PutData(vec2, PCDLRN.FDATA_TYPES.ftDEPTH, PCDLRN.FDATA_DATASET.ldNOMDEVCENTER)
                        .PutData(vec2, PCDLRN.FDATA_TYPES.ftDEPTHOFF, PCDLRN.FDATA_DATASET.ldNOMDEVCENTER)

                End Select

                ' The level axis is derived from vec as written to ftIJK_NO, so for a flipped
                ' non-edge feature the negated normal drives the choice.
                Dim axisToUse As PCDLRN.ENUM_AXIS_TYPE = Common.Math.WAI.Structures.Vektor3.GetPCDLevelAxisForVW(New Common.Math.WAI.Vektor3(vec.I, vec.J, vec.K), False)

                ' vec is replaced by the unit vector of the chosen axis; A, B and C axes are
                ' treated like X, Y and Z. Example: Y_AXIS or B_AXIS gives (0, 1, 0). Any other
                ' returned axis leaves vec holding the normal.
                Select Case axisToUse
                    Case ENUM_AXIS_TYPE.Y_AXIS, ENUM_AXIS_TYPE.B_AXIS
                        vec.XYZ(0, 1, 0)
                    Case ENUM_AXIS_TYPE.Z_AXIS, ENUM_AXIS_TYPE.C_AXIS
                        vec.XYZ(0, 0, 1)
                    Case ENUM_AXIS_TYPE.X_AXIS, ENUM_AXIS_TYPE.A_AXIS
                        vec.XYZ(1, 0, 0)
                End Select
                ' ftEIJK_NO receives the axis unit vector, not the surface normal.
                .PutData(vec, PCDLRN.FDATA_TYPES.ftEIJK_NO, PCDLRN.FDATA_DATASET.ldNOMDEVCENTER)
                ' Schreibt eine evtl beim Lasern gewählte "Laser EbenenRichtung" in das LaserDefault Feld ftLSBFITVECT
                ' Nutzt die im Rahmen der FeatureKomparwolke erstellten CSV Spalten "I1..3"
                ' Laser Cylinder, Sphere -> FDATA_DATASET.ldBSLFITVECT
                ' LaserEdgePoint -> FDATA_DATASET.ldAPPRTOWARD
                ' Der "Laser Ebene Richtung"-Vektor muss IMMER in das FDATA_TYPES.ftLSBFITVECT Item geschrieben werden,
                ' damit es nach einem Flip noch vorhanden ist! (Das tut die Preocessor-Applikation selbst nicht mit dem Punkt-6-Item)
                If Not String.IsNullOrEmpty(CSVFeature.I1) AndAlso Not String.IsNullOrEmpty(CSVFeature.J1) AndAlso Not String.IsNullOrEmpty(CSVFeature.K1) Then
                    ' The I1/J1/K1 columns are used only when all three are non-empty. They are
                    ' text converted to Double, so non-numeric content throws into the catch
                    ' handler.
                    vecPoint.XYZ(CSVFeature.I1, CSVFeature.J1, CSVFeature.K1)

                    ' Hexagon types replace the I1/J1/K1 vector with one computed by
                    ' GetRotatedVectorForHexagon with the argument 30. All other types keep the
                    ' column vector unchanged.
                    Select Case intFeatType
                        Case PCDLRN.OBTYPE.obBFEATURE_LASERHEXAGON, _
                             PCDLRN.OBTYPE.obBFEATURE_LASERSCAN_HEXAGON

                            'PCD_P6 ist bei Bolzen weiterhin orthogonal zu unserer tatsäcchlichen Sollbohrung, nur die Hexagon PCD_P6 folgt dem Loch.
                            vecPoint = CSVFeature.GetRotatedVectorForHexagon(CSVFeature, 30)

                    End Select

                    '2016-03-29, P6 Fix
                    .PutData(vecPoint, PCDLRN.FDATA_TYPES.ftLSBFITVECT, PCDLRN.FDATA_DATASET.ldNOMDEVCENTER)

                    ' Edge types additionally store the vector as approach-toward direction. When
                    ' the feature is flipped they store its negation in ftBSINTVALUE. Example:
                    ' I1/J1/K1 (1, 0, 0) on a flipped edge writes (1, 0, 0) to ftAPPRTOWARD and
                    ' (-1, 0, 0) to ftBSINTVALUE.
                    Select Case intFeatType
                        Case PCDLRN.OBTYPE.obBFEATURE_LASEREDGEPOINT, _
                             PCDLRN.OBTYPE.obBFEATURE_AUTOEDGE

                            .PutData(vecPoint, PCDLRN.FDATA_TYPES.ftAPPRTOWARD, PCDLRN.FDATA_DATASET.ldNOMDEVCENTER)

                            If CSVFeature.IsMarkedForFlipVector Then
                                vecPoint.XYZ(-CSVFeature.I1, -CSVFeature.J1, -CSVFeature.K1)
                            End If

                            .PutData(vecPoint, PCDLRN.FDATA_TYPES.ftBSINTVALUE, PCDLRN.FDATA_DATASET.ldNOMDEVCENTER)

                    End Select

                End If


                ' The nominal position is written only after all vectors. The same point is later
                ' copied into the current measured dataset.
                pt.XYZ(CSVFeature.X, CSVFeature.Y, CSVFeature.Z)
                .PutData(pt, PCDLRN.FDATA_TYPES.ftNOMPOS, PCDLRN.FDATA_DATASET.ldNOMDEVCENTER)
                ' if this is a flipped daumling element then we finish off by inverting the appraoch vector as it goes straight to the PP not where it usually goes.
                If CSVFeature.IsMarkedForFlipVector Then
                    ' Flipped features switch AR_SIDE from the 3 set earlier to 2. This is the
                    ' last AR_SIDE write in the method.
                    cmd.SetToggleString(2, ENUM_FIELD_TYPES.ftAR_SIDE, 0)
                End If
                ' In MTA, the thickness belongs to the cylinder etc. So this info is found in spalte "Thick" here.
                ' As a result the thickness should always be written to PCD directly
                If Not String.IsNullOrEmpty(CSVFeature.Thick) Then    ' In csv the value is empty for plate, cylinder, sphere etc -> thickness = Ns (nominales; defaults). This is the case for Lasercircle as well
                    ' Thick is passed as text. An empty column leaves the thickness as set by the
                    ' defaults.
                    cmd.PutText(CSVFeature.Thick, ENUM_FIELD_TYPES.ftTHICK, 0)
                End If
                ' The nominal position is also written into the current measured dataset, so both
                ' datasets start with the same coordinates.
                .PutData(pt, PCDLRN.FDATA_TYPES.ftNOMPOS, PCDLRN.FDATA_DATASET.ldMEASCURR)

                ' These locals carry the size and clearance values for the type switch below. NaN
                ' marks retract, hover and prehit as not yet computed; the offsets of 1 and 2 are
                ' added to computed retract heights.
                Dim dNominalDia As Double = 0.0
                If Not String.IsNullOrEmpty(CSVFeature.Var1) Then
                    dNominalDia = CSVFeature.Var1
                End If
                Dim dRetractOffset As Double = 1.0
                Dim dHoverOffset As Double = 2.0
                Dim dRetract As Double = Double.NaN
                Dim dHoverHeight As Double = Double.NaN
                Dim dPrehit As Double = Double.NaN
                Dim dNumHeights As Double = 1.0

                ' Size and clearance fields depend on the requested type. Types not listed here
                ' keep the diameter and heights written by the defaults.
                Select Case intFeatType
                    Case PCDLRN.OBTYPE.obBFEATURE_LASERROUNDSLOT, _
                         PCDLRN.OBTYPE.obBFEATURE_LASERSQUARESLOT, _
                         PCDLRN.OBTYPE.obBFEATURE_AUTOROUNDSLOT, _
                         PCDLRN.OBTYPE.obBFEATURE_AUTOSQUARESLOT, _
                         PCDLRN.OBTYPE.obBFEATURE_LASERSCAN_ROUNDSLOT, _
                         PCDLRN.OBTYPE.obBFEATURE_LASERSCAN_SQUARESLOT

                        ' Langloch: Breite aus Var1, Länge aus Var2
                        vecPoint.XYZ(CSVFeature.Var1, 0, 0)
                        ' Var1 and Var2 are converted without an empty check in this branch. A
                        ' slot row with an empty or non-numeric entry throws into the catch
                        ' handler, and the rest of the feature is not written.
                        .PutData(vecPoint, PCDLRN.FDATA_TYPES.ftND_FULL, PCDLRN.FDATA_DATASET.ldNOMDEVCENTER)
                        vecPoint.XYZ(CSVFeature.Var2, 0, 0)
                        .PutData(vecPoint, PCDLRN.FDATA_TYPES.ftND_HEIGHT, PCDLRN.FDATA_DATASET.ldNOMDEVCENTER)

                    Case PCDLRN.OBTYPE.obBFEATURE_LASERCIRCLE, _
                         PCDLRN.OBTYPE.obBFEATURE_LASERHEXAGON, _
                         PCDLRN.OBTYPE.obBFEATURE_AUTOCIRCLE, _
                         PCDLRN.OBTYPE.obBFEATURE_LASERSCAN_HEXAGON

                        ' Verdrehung um die weite Kegelwand herum (am Boden)
                        If CSVFeature.IsMeasureableFromMSTParameters = False Then
                            dRetract = 3    '3 Min Retract High from ZMax
                            dHoverHeight = 5
                        ElseIf Not CSVFeature.Normteil.Gewinde Is Nothing Then
                            ' With thread data the nominal diameter comes from the thread, not
                            ' from Var1. Example: D 8, DA 12 gives retract (12 - 8) / 2 = 2, hover
                            ' 2 + 2 = 4 and prehit 4 + 3 = 7. If the feature is measurable but has
                            ' no thread, retract and hover stay NaN, prehit becomes NaN too, and
                            ' these NaN values are what PutText receives.
                            dNominalDia = CSVFeature.Normteil.Gewinde.D
                            dRetract = (CSVFeature.Normteil.Gewinde.DA - CSVFeature.Normteil.Gewinde.D) / 2
                            dHoverHeight = dRetract + dHoverOffset
                        End If
                        ' Five heights replace the initial 1. Prehit is always hover plus 3,
                        ' whichever branch above set hover.
                        dNumHeights = 5    ' Erhöhte Anzahl von Messstellen
                        dPrehit = dHoverHeight + 3

                        ' Field mapping for these round types: diameter goes to ND_FULL, prehit to
                        ' MIN_PATCH_LENGTH, height count to MAX_PATCH_LENGTH, hover to PARMD1 and
                        ' retract to PARMD2.
                        vecPoint.XYZ(dNominalDia, 0, 0)
                        .PutData(vecPoint, PCDLRN.FDATA_TYPES.ftND_FULL, PCDLRN.FDATA_DATASET.ldNOMDEVCENTER)
                        cmd.PutText(dPrehit, ENUM_FIELD_TYPES.ftMIN_PATCH_LENGTH, 0)
                        cmd.PutText(dNumHeights, ENUM_FIELD_TYPES.ftMAX_PATCH_LENGTH, 0)
                        cmd.PutText(dHoverHeight, ENUM_FIELD_TYPES.ftPARMD1, 0)
                        cmd.PutText(dRetract, ENUM_FIELD_TYPES.ftPARMD2, 0)

                        ' A non-NaN dOffsetProbingPt from the MST overrides the
                        ' TELRILIN_OFFSET_PROBING_PT value written to ARBRADIUS earlier.
                        If Not CSVFeature.MST Is Nothing AndAlso Not Double.IsNaN(CSVFeature.MST.dOffsetProbingPt) Then
                            cmd.PutText(CSVFeature.MST.dOffsetProbingPt, ENUM_FIELD_TYPES.ftARBRADIUS, 0)
                        End If

                    Case PCDLRN.OBTYPE.obBFEATURE_LASERSPHERE, _
                         PCDLRN.OBTYPE.obBFEATURE_AUTOELLIPSE

                        ' Spheres and ellipses take their diameter from Var1 without an empty
                        ' check, so an empty column throws into the catch handler.
                        vecPoint.XYZ(CSVFeature.Var1, 0, 0)
                        .PutData(vecPoint, PCDLRN.FDATA_TYPES.ftND_FULL, PCDLRN.FDATA_DATASET.ldNOMDEVCENTER)

                    Case PCDLRN.OBTYPE.obBFEATURE_LASERCYLINDER

                        ' Gewindestift
                        If Not CSVFeature.Normteil Is Nothing AndAlso Not CSVFeature.Normteil.Gewindestift Is Nothing Then
                        ' All set-screw values derive from its dimensions. Example: DA 10, D 8
                        ' gives retract (10 - 8) / 2 + 1 = 2, hover 2 + 2 = 4 and prehit 4 + 1 =
                        ' 5. H 20, T 4 gives max depth 20 - 4 - 2 = 14 and probing offset (20 - 4)
                        ' / 2 + 4 = 12.
                        dRetract = (CSVFeature.Normteil.Gewindestift.DA - CSVFeature.Normteil.Gewindestift.D) / 2 + dRetractOffset
                        dHoverHeight = dRetract + dHoverOffset
                        dPrehit = dHoverHeight + 1
                        dNumHeights = 1
                        Dim dMaxDepth As Double = CSVFeature.Normteil.Gewindestift.H - CSVFeature.Normteil.Gewindestift.T - 2
                        Dim dOffsetProbingPt As Double = (CSVFeature.Normteil.Gewindestift.H - CSVFeature.Normteil.Gewindestift.T) / 2 + CSVFeature.Normteil.Gewindestift.T

                        If Not CSVFeature.Normteil Is Nothing AndAlso Not CSVFeature.Normteil.Gewindestift Is Nothing Then
                            ' The set-screw diameter D goes into ND_FULL and its height H into
                            ' ND_HEIGHT.
                            vecPoint.XYZ(CSVFeature.Normteil.Gewindestift.D, 0, 0)
                            .PutData(vecPoint, PCDLRN.FDATA_TYPES.ftND_FULL, PCDLRN.FDATA_DATASET.ldNOMDEVCENTER)
                            vecPoint.XYZ(CSVFeature.Normteil.Gewindestift.H, 0, 0)
                            .PutData(vecPoint, PCDLRN.FDATA_TYPES.ftND_HEIGHT, PCDLRN.FDATA_DATASET.ldNOMDEVCENTER)
                        End If

                        cmd.PutText(dRetract, ENUM_FIELD_TYPES.ftPARMD2, 0)
                        cmd.PutText(dHoverHeight, ENUM_FIELD_TYPES.ftPARMD1, 0)
                        cmd.PutText(dPrehit, ENUM_FIELD_TYPES.ftMIN_PATCH_LENGTH, 0)
                        cmd.PutText(dNumHeights, ENUM_FIELD_TYPES.ftMAX_PATCH_LENGTH, 0)
                        ' ARBRADIUS is forced to "0" for laser cylinders with set-screw data,
                        ' replacing any MST value written above.
                        cmd.PutText("0", ENUM_FIELD_TYPES.ftARBRADIUS, 0)
                        ' The probing offset goes to the depth field and the max depth to HEIGHT
                        ' at index 2. Without set-screw data none of these fields are touched for
                        ' a laser cylinder.
                        cmd.PutText(dOffsetProbingPt, ENUM_FIELD_TYPES.ftDEPTH, 0)
                        cmd.PutText(dMaxDepth, ENUM_FIELD_TYPES.ftHEIGHT, 2)
                        End If

                End Select

                ' Only hexagon types get the help point position field set.
                Select Case intFeatType
                    Case PCDLRN.OBTYPE.obBFEATURE_LASERHEXAGON, _
                         PCDLRN.OBTYPE.obBFEATURE_LASERSCAN_HEXAGON
                        '2018-01-10
                        'Helppoint position - body of hookweld point
                        cmd.PutText("6", ENUM_FIELD_TYPES.ftHELPPT_POS, 0)
                End Select

                ' Start angle and find-nominals mode are set for every type, after all size
                ' fields.
                .StartAngle = 0
                ' 2016-10-29
                .DCCFindNomsMode = False
                Dim dhauteur As Double = 0.0
                ' ARBRADIUS is read back as text so the cap below compares against whatever ended
                ' up there: the default, the MST value or the forced "0".
                Dim hauteur As String = cmd.GetText(ENUM_FIELD_TYPES.ftARBRADIUS, 0)
                If Not String.IsNullOrEmpty(hauteur) Then
                    ' CDbl parses with the current culture, so the text must use the same decimal
                    ' separator that PutText produced.
                    dhauteur = CDbl(hauteur)
                End If

                If Not String.IsNullOrEmpty(CSVFeature.Thick) Then
                    ' The cap is one third of the CSV thickness. Example: Thick 1.5 gives 0.5.
                    ' With ARBRADIUS 5 and no MST the field is rewritten to "0.5". With ARBRADIUS
                    ' 0.3 it stays, because only larger values are capped.
                    Dim PitchDG As Double = CSVFeature.Thick / 3

                    ' The Thick/3 cap only applies when there is no MST. With an MST, the value
                    ' from TELRILIN_OFFSET_PROBING_PT or dOffsetProbingPt stays as written, even when
                    ' it is larger.
                    If dhauteur > PitchDG AndAlso CSVFeature.MST Is Nothing Then
                        cmd.PutText(PitchDG.ToString, ENUM_FIELD_TYPES.ftARBRADIUS, 0)
                    End If
                End If

                ' The current KOBJ text is read so the coordinate system ID is written only when
                ' one is configured and differs from what the field already holds.
                Dim strFCVal = cmd.GetText(ENUM_FIELD_TYPES.ftKOBJ, 0)
                ' Schreibe die Copordinatensystem-ID
                If Not String.IsNullOrEmpty(CSVFeature.CSVSettings.CopID) AndAlso Not String.Equals(strFCVal, CSVFeature.CSVSettings.CopID) Then
                    cmd.PutText(CSVFeature.CSVSettings.CopID, ENUM_FIELD_TYPES.ftKOBJ, 0)
                End If

                ' Schreibe Milestone
                cmd.PutText(strMeasFeatureID, ENUM_FIELD_TYPES.ftLINE_TIP, 0)
                ' The same measurement feature ID obtained at the start fills LINE_TIP, ARC_TIP
                ' and LINE_TIP2.
                cmd.PutText(strMeasFeatureID, ENUM_FIELD_TYPES.ftARC_TIP, 0)
                cmd.PutText(strMeasFeatureID, ENUM_FIELD_TYPES.ftLINE_TIP2, 0)

                ' The feature is redrawn before the last toggle, so the inner flag or circle
                ' symmetry is set after the redraw.
                cmd.ReDraw()

                ' Laser spheres and cylinders get circle symmetry toggle 1. Every other type,
                ' including points and edges, is marked as an inner feature.
                Select Case intFeatType
                    Case PCDLRN.OBTYPE.obBFEATURE_LASERSPHERE, _
                         PCDLRN.OBTYPE.obBFEATURE_LASERCYLINDER

                        cmd.SetToggleString(1, ENUM_FIELD_TYPES.ftCIRCLE_SYMMETRY, 0)
                    Case Else
                        .Inner = True
                End Select

            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Schreibe_DMISLikeToPP - Schreibe_FeatureWithIPDefaults()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub  '	 eof   Schreibe_FeatureWithIPDefaults

    ''' <summary>
    ''' Schreibt ein BK im Stil von dmis
    ''' 
    ''' BK_1 = FORM_PT1
    ''' die Reihenfolge der KObj wurde geändert um die ProbeDia. bei der MST abzufragen
    ''' </summary>
    Public Shared Sub Schreibe_TELRILIN_BK(ByRef cmd As PCDLRN.Command, ByVal curOPR As Common.ProcessINSFile.ProcessINSFile.CSV_OPR)
        ' Up to four auto surface points are written in a fixed role order, each preceded by a
        ' move to one shared point, with one more move after the last. The method returns
        ' immediately, before any write, when the command is a laser feature or the laser probe is
        ' active.
        Try
            ' The measurement feature ID is resolved once and passed to every surface-point write
            ' below.
            Dim strMeasFeatureID = curOPR.CSVFeature.Get_RMEASIDFromPartProgram(cmd.Parent)
            Dim partProgram As PCDLRN.Commands = cmd.Parent
            ' The insertion point is set behind the incoming command so the moves and points
            ' follow it in the part program.
            partProgram.InsertionPointAfter(cmd)  ' schreibt an dieser Stelle ins PP

            '2019-06-18 PCD "Protokoll" von LaserProbe ("Scanner" von TRIO) verhindert Schreiben in span.
            If VerifyIf.IsLaserFeature(cmd) OrElse VerifyIf.IsLaserProbeActive(cmd) Then Exit Sub

            '2016-02-08 "Smart" move ?
            Dim moveToPt As Common.Math.WAI.Point = Nothing
            ' The move target is computed once from the operation and reused before every point
            ' and once at the end. If its Point is Nothing, no move commands are written at all.
            moveToPt = Berechne_BewegungspunktFürTELRILIN_EDGE(curOPR).Point

            ' Four separate passes over Pairs enforce the role order PRE_PROBING_PT1,
            ' PRE_PROBING_CUT_PT, FORM_PT1, CUT_PT, whatever order the pairs have in the list.
            ' Each pass writes only the first pair with its role because of Exit For. A missing
            ' role simply writes nothing for that step.
            For Each curPair As oPair In curOPR.Pairs

                '----------------------------------------------------------------------------------------------
                ' Schreibe_TELRILIN_BK - Begin

                ' Schreibe BK_1 = FORM_PT1
                If curPair.RoleName = "TELRILIN_PRE_PROBING_PT1" Then
                    ' The move to the shared point comes before the surface point of this role, so
                    ' the probe is positioned first.
                    If Not (moveToPt Is Nothing) Then
                        Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, moveToPt.X, moveToPt.Y, moveToPt.Z, curOPR.ArmAssignment)
                    End If

                    ClsWriteFeaturesToPP.SchreibeAutoSurfaceFeatureForVWContourPoint(cmd, strMeasFeatureID, curPair, curOPR.ArmAssignment)
                    Exit For ' Exit the For-Statement
                End If
            Next

            ' Second role in the sequence, handled the same way: a move, then a surface point for
            ' the first matching pair only.
            For Each curPair As oPair In curOPR.Pairs
                ' Schreibe BF_1 = TELRILIN_PRE_PROBING_CUT_PT
                If curPair.RoleName = "TELRILIN_PRE_PROBING_CUT_PT" Then
                    ' Siehe: Header unserer csv Dat.: 
                    If Not (moveToPt Is Nothing) Then
                        Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, moveToPt.X, moveToPt.Y, moveToPt.Z, curOPR.ArmAssignment)
                    End If

                    ClsWriteFeaturesToPP.SchreibeAutoSurfaceFeatureForVWContourPoint(cmd, strMeasFeatureID, curPair, curOPR.ArmAssignment)
                    Exit For ' Exit the For-Statement
                End If
            Next
            ' Third role in the sequence, with the same pattern of move followed by surface point.
            For Each curPair As oPair In curOPR.Pairs
                ' Schreibe BF_1 = TELRILIN_FORM_PT1
                If curPair.RoleName = "TELRILIN_FORM_PT1" Then
                    ' Siehe: Header unserer csv Dat.: 
                    If Not (moveToPt Is Nothing) Then
                        Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, moveToPt.X, moveToPt.Y, moveToPt.Z, curOPR.ArmAssignment)
                    End If
                    ClsWriteFeaturesToPP.SchreibeAutoSurfaceFeatureForVWContourPoint(cmd, strMeasFeatureID, curPair, curOPR.ArmAssignment)
                    Exit For ' Exit the For-Statement
                End If
            Next

            ' Fourth and last role; after it one more move to the shared point is written below.
            For Each curPair As oPair In curOPR.Pairs
                ' Schreibe BF_1 = TELRILIN_CUT_PT
                If curPair.RoleName = "TELRILIN_CUT_PT" Then
                    ' Siehe: Header unserer csv Dat.: 
                    If Not (moveToPt Is Nothing) Then
                        Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, moveToPt.X, moveToPt.Y, moveToPt.Z, curOPR.ArmAssignment)
                    End If
                    ClsWriteFeaturesToPP.SchreibeAutoSurfaceFeatureForVWContourPoint(cmd, strMeasFeatureID, curPair, curOPR.ArmAssignment)
                    Exit For ' Exit the For-Statement
                End If
            Next

            ' The closing move returns to the shared point after the last surface point.
            If Not (moveToPt Is Nothing) Then
                Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, moveToPt.X, moveToPt.Y, moveToPt.Z, curOPR.ArmAssignment)
            End If
            ' The insertion point is moved behind the final command so later writes by the caller
            ' follow this block.
            partProgram.InsertionPointAfter(cmd)


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Schreibe_TELRILIN_BK()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub ' eof Schreibe_TELRILIN_BK

#Region "Hutmutter, Zylinder, Kegel"

    ''' <summary>
    ''' Schreibt einen Zylinder oder Kegel
    ''' </summary>
    ''' <param name="cmd">Command</param>
    ''' <param name="curCSVFeature">Das CSVFeature</param>
    ''' <param name="curFeatureHits">alle HitPoints des Features</param>
    Public Shared Function Schreibe_TELRILIN_Cylinder_Cone(ByRef cmd As PCDLRN.Command, ByRef curCSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature, _
                                       ByVal curFeatureHits As List(Of Common.ProcessINSFile.VWLochmessung.clsVWHit), _
                                       ByVal sMeasFeatureID As String) As String
        ' Returns sMeasFeatureID only when every write succeeded, otherwise an empty string. cmd
        ' ends up on the new cylinder or cone so the caller can continue after it.
        Dim strRetVal As String = String.Empty
        Try
            Dim cmds As PCDLRN.Commands = cmd.Parent
            Dim vOrientation As New WAI.Vektor3
            Dim vecNormalCADKS As New WAI.Vektor3
            ' The unflipped CSV vector is the base for the measuring direction and the level axis,
            ' while the approach direction comes from the shared feature normal.
            Dim vNomAppr As New WAI.Vektor3(curCSVFeature.IUnflipped, curCSVFeature.JUnflipped, curCSVFeature.KUnflipped)

            'Bestimmen der DCCSNormalenvektoren
            Call Transform_VectorForward_CADToPart(m_CadToPartDMISMatrix, m_FeatureNormalVector)
            ' Both vectors are mapped from CAD into part coordinates with the shared
            ' m_CadToPartDMISMatrix. That matrix and the m_Feature vectors must be set before this
            ' function runs.
            vecNormalCADKS = Transform_VectorForward_CADToPart(m_CadToPartDMISMatrix, vNomAppr)
            Dim PCDLevelAxis As PCDLRN.ENUM_AXIS_TYPE = Common.Math.WAI.Structures.Vektor3.GetPCDLevelAxisForVW(vNomAppr, False)
            Dim vecAbsFeatureNormalDCCSCADKS As WAI.Vektor3

            ' The transformed shared feature normal becomes the approach direction below and is
            ' negated only for cones.
            vecAbsFeatureNormalDCCSCADKS = Transform_VectorForward_CADToPart(m_CadToPartDMISMatrix, m_FeatureNormalVector)


            '' Für Zylinder/Lochkreise den Orientvektor in den i, j, k Wert einsetzen
            vOrientation = Transform_VectorForward_CADToPart(m_CadToPartDMISMatrix, m_FeatureOrientVector)
            ' Orientation and feature center are transformed with the same matrix. The orientation
            ' is normalised next, before it is written into the DESV_DVEC fields.
            Transform_PointForward_CADToPart(m_CadToPartDMISMatrix, m_FeatureCenter)

            vOrientation = WAI.Structures.Vektor3.Normalize(vOrientation)

            ' All parameters start at zero. Only the matching strategy and standard-part branch
            ' below fills them, and any combination not handled leaves zeros in the written
            ' fields.
            Dim dPrehit As Double = 0.0
            Dim dRetract As Double = 0.0
            Dim dHoverHeight As Double = 0.0
            Dim dZRotIncrement As Double = 0.0           ' Winkel um den das Steuerrad gedreht wird
            Dim dBaseCircleDiameter As Double = 0.0      ' Im Falle Kegel: der Grundkreisdurchmesser soll als Messwert eingetragen werden
            Dim dOffsetProbingPoint As Double = 0.0      ' Im Falle Kegel wird das Loch auf halber Höhe enfernt
            Dim dMaxAngle As Double = 0.0                ' Für einen Kegel (aufrecht stehend auf dem Kopf): der Aufweitungswinkel
            Dim iNumApprDirectionRotations As Integer = 0
            Dim iNumHoverHeights As Integer = 3
            Dim sMinAngle As String = "-70"              ' für Eindrehung der Ellipse: Startwinkel
            Dim sMaxAngle As String = "70"               ' für Eindrehung der Ellipse: Endwinkel

            'Transformation der Sollrichtungsvektoren für Lochkreis oder Zylinder. Möglicher Fehler: Orientation Vektor hier drin zulassen?
            Dim vApprDirection As New WAI.Vektor3
            ' vApprDirection starts as the transformed feature normal. Only the cone branch
            ' negates it.
            vApprDirection = vecAbsFeatureNormalDCCSCADKS

            Dim iOBTYP As PCDLRN.OBTYPE
            ' The strategy name from the MST selects the feature type and its dimensions, so both
            ' MST and Normteil must be set. If the name or Normteil.Typ match no branch, iOBTYP
            ' keeps its default enum value and that is what cmds.Add receives.
            Select Case curCSVFeature.MST.StrategyName

                Case "TELRILIN_LD" ' Konischer Zylinder 

                    Select Case curCSVFeature.Normteil.Typ

                        Case NORMTEILTYP.Gewindestift

                            ' A set-screw is measured as a cylinder feature whose parameters come
                            ' from the set-screw dimensions.
                            iOBTYP = OBTYPE.obBFEATURE_CYLINDER ' Gewindestift (Zylinder mit Knauf)
                            ' Zylinder / Kegel unten, Knauf darüber
                            Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, "$$ BEFEHLSFOLGE NORMTEIL-GEWINDESTIFT MESSUNG FUER " & curCSVFeature.CSVFeatureName, curCSVFeature.ArmAssignment)

                            '2016-03-30, Zylinderhöhe ohne Antastpunkt auslesen ...

                            Dim cylHeight As Double = GetCurrentTheoProbeRad(cmd)
                            ' cylHeight holds the current theoretical probe radius. Example: T 4
                            ' and probe radius 1 give prehit 4 + 1 + 1 = 6, and pitch 1.25 gives a
                            ' rotation increment of -1.25.
                            dPrehit = curCSVFeature.Normteil.Gewindestift.T + cylHeight + 1    ' 1 mm über dem  oberem Kreis ansetzen
                            dZRotIncrement = -curCSVFeature.Normteil.Gewindestift.Pitch   ' Steigung 1 Umdrehung. Drehung nach links, da Gewinde

                            ' Although named with an i, this is a Double. Example: H 20, pitch
                            ' 1.25, probe radius 1 gives 20 - 0.625 - 1 = 18.375.
                            Dim iCircleBasisHeight As Double = curCSVFeature.Normteil.Gewindestift.H - curCSVFeature.Normteil.Gewindestift.Pitch / 2 - cylHeight '2016-03-30, "Korrektur"... 

                            ' Oberer Kreis beginnt 1 mm unter dem Innensechskant, am Kreis ansetzen, den oberen Kreis messen
                            dHoverHeight = dPrehit * 3 - iCircleBasisHeight + 1
                            ' Continuing the example: hover becomes 6 * 3 - 18.375 + 1 = 0.625. DA
                            ' 10 and D 8 give retract (10 - 8) / 2 + 5 = 6.
                            dRetract = (curCSVFeature.Normteil.Gewindestift.DA - curCSVFeature.Normteil.Gewindestift.D) / 2 + 5     ' Offset zur Begrenzung der maximalen Ellipsenhöhe 
                            dBaseCircleDiameter = curCSVFeature.Normteil.Gewindestift.D    ' Der Wert wird als Promesswert für den Gewindestift Durchmesser benutzt
                            iNumApprDirectionRotations = 3

                    End Select

                Case "TELRILIN_LB", "TELRILIN_LG" ' Normteil zylinder ( "Bolzen")

                    Select Case curCSVFeature.Normteil.Typ

                        Case NORMTEILTYP.Zylinder

                            ' Cylinder heights scale with the part height. Example: H 12 gives
                            ' prehit 4 and hover 8, with retract fixed at 3.
                            iOBTYP = OBTYPE.obBFEATURE_CYLINDER ' Zylinder
                            Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, "$$ BEFEHLSFOLGE NORMTEIL-ZYLINDER MESSUNG FUER " & curCSVFeature.CSVFeatureName, curCSVFeature.ArmAssignment)
                            ' Die Ellipse soll innerhalb der Zylinderhöhe liegen
                            dPrehit = curCSVFeature.Normteil.Zylinder.H * 1 / 3 ' Nach 1/3 Höhe ansetzen
                            dHoverHeight = curCSVFeature.Normteil.Zylinder.H * 2 / 3 ' Bis Ende 2/3 der Höhe messen
                            dRetract = 3         ' Offset zur Begrenzung der maximalen Ellipsenhöhe 
                            dBaseCircleDiameter = curCSVFeature.Normteil.Zylinder.D
                            iNumApprDirectionRotations = 3

                            ' In der MA_Formel wird Bolzen_Unten oder Bolzen_Mitte verlangt und als AbstandMax eingetragen
                            ' Default Wert von 5 mm ist somit eh klar.
                            If curCSVFeature.MST.StrategyName = "TELRILIN_LG" Then
                                ' TELRILIN_LG and TELRILIN_LF write 0 heights instead of the default 3.
                                iNumHoverHeights = 0 'Nur eine Höhe messen
                            End If

                    End Select
                Case "TELRILIN_LA", "TELRILIN_LF" ' Konus / Kegel allg.

                    Select Case curCSVFeature.Normteil.Typ

                        Case NORMTEILTYP.Kegel
                            ' A cone is approached from the opposite side, so the approach
                            ' direction is reversed before any field is written.
                            iOBTYP = OBTYPE.obBFEATURE_CONE ' Kegel
                            vApprDirection = -vApprDirection
                            ' hier erfolgt die messung
                            Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, "$$ BEFEHLSFOLGE NORMTEIL-KEGEL MESSUNG FUER " & curCSVFeature.CSVFeatureName, curCSVFeature.ArmAssignment)
                            ' D1, D2 and H are read once here to derive the opening angle, the
                            ' probing offset and the heights.
                            Dim D1 As Double = curCSVFeature.Normteil.Kegel.D1
                            Dim D2 As Double = curCSVFeature.Normteil.Kegel.D2
                            Dim H As Double = curCSVFeature.Normteil.Kegel.H

                            ' This is the half opening angle in degrees. Example: D1 10, D2 12, H
                            ' 20 gives atan(1 / 20) ≈ 2.862°, doubled to about 5.725 for the B and
                            ' THETA_TOL fields.
                            dMaxAngle = System.Math.Atan(((D2 / 2) - (D1 / 2)) / H) * 180 / System.Math.PI
                            ' The probing offset is the negative cone height, e.g. -20 for H 20.
                            ' It is written only for cone features.
                            dOffsetProbingPoint = -curCSVFeature.Normteil.Kegel.H         ' Minuswert negative Werte funktionieren nicht, Offset wird abgezogen... 
                            dBaseCircleDiameter = curCSVFeature.Normteil.Kegel.D2

                            ' Die Ellipse soll innerhalb der Kegelhöhe liegen                            
                            dPrehit = curCSVFeature.Normteil.Kegel.H * 25 / 40
                            ' Heights are fixed fractions of the cone height. Example: H 20 gives
                            ' prehit 12.5 and hover 3.75.
                            dHoverHeight = curCSVFeature.Normteil.Kegel.H * 0.1875
                            iNumApprDirectionRotations = 3
                            dRetract = 3         ' Offset zur Begrenzung der maximalen Ellipsenhöhe


                            ' TELRILIN_LF writes 0 heights instead of the default 3, just as
                            ' TELRILIN_LG does for cylinders.
                            If curCSVFeature.MST.StrategyName = "TELRILIN_LF" Then
                                iNumHoverHeights = 0
                            End If

                    End Select

            End Select 'curCSVFeature.MessStrategy

            ''' Die Strategyspalte eventuell anbinden und default Werte überschreiben
            Dim strStrategy As String = curCSVFeature.GetMessStrategyName()
            ' Both strategy lookups are done before the standard-part variable is written.
            Dim strMeasStandardPartFromStandardPart As String = curCSVFeature.Get_MessStrategyFromStandardPart

            ' The standard-part variable command is written before the feature is added, so it
            ' precedes the feature in the part program.
            If Not curCSVFeature.Normteil Is Nothing Then
                Call Schreibe_DMISLikeToPP.Schreibe_Variable_TELRILINStandardPart(cmd, curCSVFeature)
            End If

            ' No InsertionPointAfter is set here, so the feature lands where the comment and
            ' variable writers left the insertion point. From here on cmd is the new feature.
            cmd = cmds.Add(iOBTYP, True)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            ' The returned ID is the one written here, not one generated by the part program.
            cmd.PutText(sMeasFeatureID, ENUM_FIELD_TYPES.ftID, 0)
            cmd.Marked = True
            cmd.SetToggleString(3, ENUM_FIELD_TYPES.ftAR_SIDE, 0)
            cmd.PutText("0", ENUM_FIELD_TYPES.ftTHICK, 0)
            ' In unserem DMIS ist der Proberadius NULL ( kein Offset )

            Dim vecCenterPt As WAI.Point = New WAI.Point
            ' Both points stay at the origin. vecCenterPtNeg fills the nominal and IJK text
            ' fields, and vecCenterPt fills the offset fields.
            Dim vecCenterPtNeg As New WAI.Point
            vecCenterPt.XYZ(0, 0, 0)
            vecCenterPtNeg.XYZ(0, 0, 0)

            ' Every vector is written as text with ToString("F10"), which follows the current
            ' culture. Under a culture with a decimal comma the text contains commas.
            cmd.PutText(vApprDirection.I.ToString("F10"), ENUM_FIELD_TYPES.ftPTRADVECI, 0)
            cmd.PutText(vApprDirection.J.ToString("F10"), ENUM_FIELD_TYPES.ftPTRADVECJ, 0)
            cmd.PutText(vApprDirection.K.ToString("F10"), ENUM_FIELD_TYPES.ftPTRADVECK, 0)
            cmd.PutText(vecCenterPtNeg.X.ToString("F10"), ENUM_FIELD_TYPES.ftNOMI, 0)
            cmd.PutText(vecCenterPtNeg.Y.ToString("F10"), ENUM_FIELD_TYPES.ftNOMJ, 0)
            cmd.PutText(vecCenterPtNeg.Z.ToString("F10"), ENUM_FIELD_TYPES.ftNOMK, 0)
            cmd.PutText(vOrientation.I.ToString("F10"), ENUM_FIELD_TYPES.ftDESV_DVEC_I, 0)
            cmd.PutText(vOrientation.J.ToString("F10"), ENUM_FIELD_TYPES.ftDESV_DVEC_J, 0)
            cmd.PutText(vOrientation.K.ToString("F10"), ENUM_FIELD_TYPES.ftDESV_DVEC_K, 0)
            cmd.PutText(vApprDirection.I.ToString("F10"), ENUM_FIELD_TYPES.ftAPPR_VEC_I, 0)
            cmd.PutText(vApprDirection.J.ToString("F10"), ENUM_FIELD_TYPES.ftAPPR_VEC_J, 0)
            cmd.PutText(vApprDirection.K.ToString("F10"), ENUM_FIELD_TYPES.ftAPPR_VEC_K, 0)
            cmd.PutText(vecCenterPtNeg.X.ToString("F10"), ENUM_FIELD_TYPES.ftI, 0)
            cmd.PutText(vecCenterPtNeg.Y.ToString("F10"), ENUM_FIELD_TYPES.ftJ, 0)
            cmd.PutText(vecCenterPtNeg.Z.ToString("F10"), ENUM_FIELD_TYPES.ftK, 0)
            cmd.PutText(vApprDirection.I.ToString("F10"), ENUM_FIELD_TYPES.ftSURFVEC_I, 0)
            cmd.PutText(vApprDirection.J.ToString("F10"), ENUM_FIELD_TYPES.ftSURFVEC_J, 0)
            cmd.PutText(vApprDirection.K.ToString("F10"), ENUM_FIELD_TYPES.ftSURFVEC_K, 0)
            ' The offsets are written with plain ToString and no format, unlike the F10 fields
            ' above.
            cmd.PutText(vecCenterPt.X.ToString(), ENUM_FIELD_TYPES.ftOFFSETX, 0)
            cmd.PutText(vecCenterPt.Y.ToString(), ENUM_FIELD_TYPES.ftOFFSETY, 0)
            cmd.PutText(vecCenterPt.Z.ToString(), ENUM_FIELD_TYPES.ftOFFSETZ, 0)
            cmd.PutText("NO", ENUM_FIELD_TYPES.ftAUTO_HEIGHT, 0)
            ' The ellipse sweep runs from -70 to 70 counter-clockwise.
            cmd.PutText(sMinAngle, ENUM_FIELD_TYPES.ftSTART_ANGLE, 0)
            cmd.PutText(sMaxAngle, ENUM_FIELD_TYPES.ftEND_ANGLE, 0)
            cmd.PutText("CCW", ENUM_FIELD_TYPES.ftROT_DIR, 0)
            '2018-01-10
            'HelpPointPosition
            cmd.SetToggleString(2, ENUM_FIELD_TYPES.ftPTS_POSITION, 0)
            ' Circle symmetry toggle 1 is set here for both cylinders and cones.
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.ftCIRCLE_SYMMETRY, 0)

            'Measure In Feature Normal Direction

            cmd.SetToggleString(1, ENUM_FIELD_TYPES.ftMEASDIR, 0)

            ' The measuring vector comes from the transformed unflipped CSV normal, while the
            ' approach and surface vectors use the transformed shared feature normal.
            cmd.PutText(vecNormalCADKS.I.ToString("F10"), ENUM_FIELD_TYPES.ftMEASVEC_I, 0)
            cmd.PutText(vecNormalCADKS.J.ToString("F10"), ENUM_FIELD_TYPES.ftMEASVEC_J, 0)
            cmd.PutText(vecNormalCADKS.K.ToString("F10"), ENUM_FIELD_TYPES.ftMEASVEC_K, 0)


            ' The following block fixes the alignment names and several toggles and text fields to
            ' constant values.
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.ftUSER, 0)

            ' "<Current Alignment>" is written into all three tip fields.
            cmd.PutText("<Current Alignment>", ENUM_FIELD_TYPES.ftLINE_TIP, 0)
            cmd.PutText("<Current Alignment>", ENUM_FIELD_TYPES.ftARC_TIP, 0)
            cmd.PutText("<Current Alignment>", ENUM_FIELD_TYPES.ftLINE_TIP2, 0)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.ftSURFSKIP, 0)
            cmd.SetToggleString(3, ENUM_FIELD_TYPES.ftTRANSLATES, 0)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.ftFTR1_CBZ, 0)

            cmd.PutText("NO", ENUM_FIELD_TYPES.ftLOC_ROT, 0)

            cmd.SetToggleString(1, ENUM_FIELD_TYPES.ftAUTO_CBZ, 0)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.ftUSEDISPLACEMENT, 0)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.ftKINEMATICERROR, 0)
            cmd.PutText("", ENUM_FIELD_TYPES.ftTEMPTURE_COMP, 0)

            ' The rotation count is also F10-formatted, so 3 becomes "3.0000000000".
            cmd.PutText(iNumApprDirectionRotations.ToString("F10"), ENUM_FIELD_TYPES.ftCOUNT1, 0)

            ' Count / 3 is floating-point division. Nine hits give 3, ten hits give 3.3333333333.
            cmd.PutText((curFeatureHits.Count / 3).ToString("F10"), ENUM_FIELD_TYPES.ftROTDEGREES, 0)

            ' Field mapping: prehit to PARM01, hover to CLEARHEIGHT, rotation increment to
            ' CIRC_MARGIN, height count to MANYHEIGHT and retract to PARM02.
            cmd.PutText(dPrehit.ToString("F10"), ENUM_FIELD_TYPES.ftPARM01, 0)
            cmd.PutText(dHoverHeight.ToString("F10"), ENUM_FIELD_TYPES.ftCLEARHEIGHT, 0)
            cmd.PutText(dZRotIncrement.ToString("F10"), ENUM_FIELD_TYPES.ftCIRC_MARGIN, 0)
            cmd.PutText(iNumHoverHeights.ToString("F10"), ENUM_FIELD_TYPES.ftMANYHEIGHT, 0)
            cmd.PutText("0", ENUM_FIELD_TYPES.ftOTHER_ARM, 0)
            cmd.PutText(dRetract.ToString("F10"), ENUM_FIELD_TYPES.ftPARM02, 0)

            cmd.SetToggleString(1, ENUM_FIELD_TYPES.ftAPPR_VEC_COMP, 0)
            cmd.PutText("0", ENUM_FIELD_TYPES.ftRETRDEDTH, 0)
            cmd.PutText("DISABLED", ENUM_FIELD_TYPES.ftPOOLMATERIAL, 0)

            cmd.PutText("NO", ENUM_FIELD_TYPES.ftUSE_SPECIFIC_ALIGNMENT, 0)
            cmd.PutText("NO", ENUM_FIELD_TYPES.ftMANY_HEIGHT_AUTO_HEIGHT, 0)
            cmd.PutText("NO", ENUM_FIELD_TYPES.ftUSE_APPROACH_ROTATIONS, 0)

            ' For non-cone strategies dMaxAngle stays 0, so B and THETA_TOL receive 0.
            cmd.PutText((dMaxAngle * 2).ToString("F10"), ENUM_FIELD_TYPES.ftB, 0)    ' 2 x 4.75 Grad Optimal ~ 
            cmd.PutText((dMaxAngle * 2).ToString("F10"), ENUM_FIELD_TYPES.ftTHETA_TOL, 0)
            ' The base circle diameter is written both into P and into PHI_TOL.
            cmd.PutText(dBaseCircleDiameter.ToString("F10"), ENUM_FIELD_TYPES.ftP, 0)

            cmd.PutText(dBaseCircleDiameter.ToString("F10"), ENUM_FIELD_TYPES.ftPHI_TOL, 0)


            ' Only cones get the probing offset written, into A and OFFSET_TO_PROBE_PT; cylinders
            ' write neither field.
            Select Case iOBTYP

                Case OBTYPE.obBFEATURE_CONE
                    cmd.PutText(dOffsetProbingPoint.ToString("F10"), ENUM_FIELD_TYPES.ftA, 0)
                    cmd.PutText(dOffsetProbingPoint.ToString("F10"), ENUM_FIELD_TYPES.ftOFFSET_TO_PROBE_PT, 0)

                Case OBTYPE.obBFEATURE_CYLINDER
            End Select

            ' The TELRILIN_LD core positions are written through the feature command in csMCS
            ' after all text fields.
            Select Case curCSVFeature.MST.StrategyName

                'For Cylinder Z - Measuring is not to XMax/2 but to XMax (Druckzapfen Zentrum) - This is only valid for this Strategy
                Case "TELRILIN_LD"

                    ' The measured core position is placed at three times prehit along X. Example:
                    ' prehit 6 gives (18, 0, 0).
                    Dim ptPolarYKS_1 As New WAI.Point(dPrehit * 3, 0, 0)
                    Dim feat_cmd As PCDLRN.FeatCmd

                    feat_cmd = cmd.FeatureCommand

                    ' The measured core position and the nominal position are written as a pair.
                    feat_cmd.PutData(ptPolarYKS_1.ToPCDPointData, PCDLRN.FDATA_TYPES.ftCOREPOS, PCDLRN.FDATA_DATASET.ldMEASCURR, PCDLRN.FDATA_COORDSYS.csMCS)

                    feat_cmd.PutData(vecCenterPtNeg.ToPCDPointData, PCDLRN.FDATA_TYPES.ftNOMPOS, PCDLRN.FDATA_DATASET.ldNOMDEVCENTER, PCDLRN.FDATA_COORDSYS.csMCS)

                    ' For the measured points dataset X is reset, so that core position is the
                    ' origin, and the zero nominal position is written once more.
                    ptPolarYKS_1.X = 0
                    feat_cmd.PutData(ptPolarYKS_1.ToPCDPointData, PCDLRN.FDATA_TYPES.ftCOREPOS, PCDLRN.FDATA_DATASET.ldMEASPOINTS, PCDLRN.FDATA_COORDSYS.csMCS)

                    feat_cmd.PutData(vecCenterPtNeg.ToPCDPointData, PCDLRN.FDATA_TYPES.ftNOMPOS, PCDLRN.FDATA_DATASET.ldNOMDEVCENTER, PCDLRN.FDATA_COORDSYS.csMCS)

            End Select

            ' After the redraw the insertion point follows the new feature so the caller's next
            ' command comes after it.
            cmd.ReDraw()
            cmds.InsertionPointAfter(cmd)
            strRetVal = sMeasFeatureID

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Schreibe_TELRILIN_Cylinder_Cone", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        Return strRetVal
    End Function

    ''' <summary>
    ''' Writes the complete cap-nut sequence and returns True only after the pierce point and its
    ''' quality criterion are written. The order is: hit pattern, optional cylinder points,
    ''' zero-point shift, alignment turn, optional flip offset, axis rotation, approach move, shaft
    ''' search, plane, circle pair with constructed line, and recall of the base alignment. An early
    ''' exit or exception returns False.
    ''' </summary>
    Public Shared Function Schreibe_TELRILIN_Hutmutter(ByRef cmd As PCDLRN.Command, ByVal curCSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature) As Boolean
        Const LOGPREFIX As String = "ClsSharedSchreibeFeature"
        Dim strLOGTITLE As String = String.Format("{0} - {1}", LOGPREFIX, "Schreibe_TELRILIN_Hutmutter")
        Dim blnRetVal = False
        Try
            Dim cmdsHutMutter As PCDLRN.Commands = cmd.Parent
            Dim MeasurePoint As Double
            cmdsHutMutter.InsertionPointAfter(cmd)
            Dim HitPattern As ClsVWLochMessung

            ' The hit pattern's VapHits(0) and FeatHits(1) are used later. Too few hits raise an
            ' index error that ends in the catch handler.
            HitPattern = Berechne_AlleVWLochPunkteInCADReference(curCSVFeature, cmd)

            ' The shared m_boolUseCyl flag decides whether all VW points are additionally written
            ' as auto vector points.
            If m_boolUseCyl Then
                Schreibe_Alle_VW_PointsForLochGruen_ToPPAsAutoVectorPoints(cmd, curCSVFeature)
            End If
            ' Gewinde-/Lochklassifizierung
            Call Schreibe_NPVerschiebungInDenSollmittelpunktDesFeatures(cmd, curCSVFeature)
            ' A setting picks between turning the alignment over an angle between two matrices and
            ' turning it over generic features onto a plane.
            If My.Settings.IsEinDrehenUeberWinkel Then
                Call Schreibe_Ausrichten_EindrehenÜberWinkelVonMatrix1AufMatrix2_DMISLike(cmd, m_CADKS, m_FeatureKS, curCSVFeature, Nothing)
            Else
                Call Schreibe_Ausrichtung_EindrehenÜberGenericFeaturesAufPlane_DMISLike(cmd, curCSVFeature)
            End If

            'Offset und Thickness schreiben
            If curCSVFeature.IsMarkedForFlipVector Then
                ' For a flipped feature the offset and thickness alignment is written here and
                ' undone near the end with a call whose flags are all False.
                Call Schreibe_Ausrichtung_Offset_Thickness(cmd, curCSVFeature, True, False, True)
            End If
            ' Rotate CS so that CurrentAxis is in the direction of the Current if this is a PT,LN,SL or PO
            Call Schreibe_RotationDesAchsensytemsAufTastspitze(cmd, m_FeaturePCDLevelAxis, curCSVFeature)

            ' Calculate measuring depth above or below feature center                
            Dim strMeasFeatureID As String = String.Empty
            Dim sMeasStandardPartFromStandardPart As String = curCSVFeature.Get_MessStrategyFromStandardPart
            If sMeasStandardPartFromStandardPart = "TELRILIN_HM" Then
                ' MeasurePoint stays 0 unless the strategy is TELRILIN_HM. Example: m_Prehit 2, probe
                ' radius 1 and H 8 give 11.
                MeasurePoint = m_Prehit + GetCurrentTheoProbeRad(cmd) + curCSVFeature.Normteil.Hutmutter.H
            End If
            ' The approach move uses the first approach hit with MeasurePoint as offset.
            ' MeasurePoint is 0 unless the standard part's strategy is TELRILIN_HM.
            Move_ToApproachHit_ByOffset(cmd, curCSVFeature, HitPattern.VapHits(0).VP, MeasurePoint)

            ' 4. Create Circle - zweimal für Hutmutter
            Dim clsSuchlauf1 = New ClsSchreibeSuchlauf1
            ' The shaft search is always run with strategy checking enabled and without rotating
            ' into the plane coordinate system.
            Dim blnCheckMeasureStrategy = True

            clsSuchlauf1.Schreibe_Suchlauf1_VariableSL1(cmd, curCSVFeature, blnCheckMeasureStrategy)
            Dim IsRotateToPlaneKS = False

            ' The shaft search returns an alignment ID that is stored in the shared
            ' m_AlignmentID_SL1_2; strMeasFeatureID is still empty at this point.
            m_AlignmentID_SL1_2 = clsSuchlauf1.Schreibe_Suchlauf1_Schaftantastung(cmd, curCSVFeature, strMeasFeatureID, IsRotateToPlaneKS)

            ' Choose next ID
            Dim sKreisEbenen_ID As String = String.Empty

            ' Sort points
            Select Case Common.Math.WAI.Structures.Vektor3.GetPCDLevelAxisForVW(New WAI.Vektor3(curCSVFeature.I, curCSVFeature.J, curCSVFeature.K), False)
                ' SurfHits are reversed only for pure X, Y and Z level axes; A, B and C axes keep
                ' the original order.
                Case PCDLRN.ENUM_AXIS_TYPE.X_AXIS, _
                    PCDLRN.ENUM_AXIS_TYPE.Y_AXIS, _
                    PCDLRN.ENUM_AXIS_TYPE.Z_AXIS

                    ' This reverses the hit pattern's own list, so any later reader of SurfHits
                    ' sees the reversed order.
                    HitPattern.SurfHits.Reverse()
            End Select
            Dim ptBefehlHitKreisOben As New WAI.Point
            Dim ptBefehlHitKreisUnten As New WAI.Point

            ' The two moves come from GetMovesBetweenPlaneHits. If it returned Nothing after an
            ' exception, reading Length throws into this method's catch handler.
            Dim arrBewegungspunkt() As WAI.Point = GetMovesBetweenPlaneHits(cmd, curCSVFeature)
            If arrBewegungspunkt.Length = 2 Then
                ptBefehlHitKreisOben = arrBewegungspunkt(0)
                ptBefehlHitKreisUnten = arrBewegungspunkt(1)
            End If

            ' Folge der Kreise
            Dim clsWritePCD As New NS_WritePCDCommandsFromCSVFeature.ClsWritePCDCommandsFromCSVFeature(curCSVFeature, curCSVFeature.AsyncBackgroundWorker)
            ' With a measured base plane, the plane is probed between moves to the two computed
            ' points. Otherwise a constructed alignment plane is used and the probe moves to the
            ' second feature hit offset by H1.
            If curCSVFeature.Normteil.Hutmutter.IsMeasureBasePlane = True Then
                Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, ptBefehlHitKreisOben.X, ptBefehlHitKreisOben.Y, ptBefehlHitKreisOben.Z, curCSVFeature.ArmAssignment)
                sKreisEbenen_ID = Messung_EbeneHutmutter(cmd, curCSVFeature)
                Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, ptBefehlHitKreisUnten.X, ptBefehlHitKreisUnten.Y, ptBefehlHitKreisUnten.Z, curCSVFeature.ArmAssignment)
            Else
                ' In this branch the plane ID comes from the constructed alignment plane instead
                ' of a measured one.
                sKreisEbenen_ID = Schreibe_ConstructedAlignment_Plane(cmd, curCSVFeature)
                Move_ToApproachHit_ByOffset(cmd, curCSVFeature, HitPattern.FeatHits(1).VP, curCSVFeature.Normteil.Hutmutter.H1)
            End If
            ' The two auto circles and the line through them are written here. The returned line
            ' ID becomes the first input of the pierce point.
            Dim strKreisID As String = Schreibe_FeatureMessung_Hutmutter(cmd, curCSVFeature)
            ' The probe returns to the first approach hit with the same offset used before the
            ' search.
            Move_ToApproachHit_ByOffset(cmd, curCSVFeature, HitPattern.VapHits(0).VP, MeasurePoint)


            ' Undoes the flip offset from the start and rebuilds the plane ID, which replaces the
            ' measured or constructed one from above.
            If curCSVFeature.IsMarkedForFlipVector Then
                Call Schreibe_Ausrichtung_Offset_Thickness(cmd, curCSVFeature, False, False, False)
                sKreisEbenen_ID = Schreibe_ConstructedAlignment_Plane(cmd, curCSVFeature)
            End If
            ' Zurück ins AKS
            If Not Schreibe_RecallAlignment_RücksprungInsAKS_DMISLike(cmd, curCSVFeature) Then
                ' Exit Try jumps past the remaining writes to End Try, so the function returns
                ' False without a pierce point.
                blnRetVal = False
                Exit Try
            End If
            ' Both the line and the plane must have IDs, because the pierce point is built from
            ' them.
            If String.IsNullOrEmpty(strKreisID) OrElse String.IsNullOrEmpty(sKreisEbenen_ID) Then
                blnRetVal = False
                Exit Try
            End If
            ' The pierce point takes the CSV feature name, so the final result carries the
            ' feature's own name.
            Schreibe_ConstructedPoint_Pierced(cmd, curCSVFeature, strKreisID, sKreisEbenen_ID, curCSVFeature.CSVFeatureName)
            ' The quality criterion is written for both output types after the pierce point
            ' exists.
            Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, curCSVFeature, Nothing, PCDLRN.ENUM_DIM_OUTPUTTYPE.PCD_BOTH, Nothing)

            ' This is the only place that sets a True result.
            blnRetVal = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, strLOGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        Return blnRetVal
    End Function

    ''' <summary>
    ''' Writes two auto circles of the cap nut, at heights H1 and H2 with diameters D1 and D2, and a
    ''' constructed line through them. Returns the line ID, or an empty string when anything fails.
    ''' </summary>
    Public Shared Function Schreibe_FeatureMessung_Hutmutter(ByRef cmd As PCDLRN.Command, ByRef curCSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature) As String
        Dim strRetVal As String = String.Empty
        Try
            Dim cmds As PCDLRN.Commands = cmd.Parent
            Dim vOrientation As New WAI.Vektor3
            Dim vecNormalCADKS As New WAI.Vektor3
            ' As in the cylinder writer, the measuring vector comes from the unflipped CSV vector
            ' and the approach vector from the transformed shared feature normal.
            Dim vNomAppr As New WAI.Vektor3(curCSVFeature.IUnflipped, curCSVFeature.JUnflipped, curCSVFeature.KUnflipped)

            'Bestimmen der DCCSNormalenvektoren
            Call Transform_VectorForward_CADToPart(m_CadToPartDMISMatrix, m_FeatureNormalVector)
            ' The shared m_CadToPartDMISMatrix maps these vectors into part coordinates, so it
            ' must already be set.
            vecNormalCADKS = Transform_VectorForward_CADToPart(m_CadToPartDMISMatrix, vNomAppr)
            Dim PCDLevelAxis As PCDLRN.ENUM_AXIS_TYPE = Common.Math.WAI.Structures.Vektor3.GetPCDLevelAxisForVW(vNomAppr, False)
            ' The transformed shared feature normal becomes the approach direction for both
            ' circles.
            Dim vecAbsFeatureNormalDCCSCADKS = Transform_VectorForward_CADToPart(m_CadToPartDMISMatrix, m_FeatureNormalVector)


            '' Für Zylinder/Lochkreise den Orientvektor in den i, j, k Wert einsetzen
            vOrientation = Transform_VectorForward_CADToPart(m_CadToPartDMISMatrix, m_FeatureOrientVector)
            ' Orientation and feature center are transformed with the same matrix before the
            ' orientation is normalised for the circles.
            Transform_PointForward_CADToPart(m_CadToPartDMISMatrix, m_FeatureCenter)

            vOrientation = WAI.Structures.Vektor3.Normalize(vOrientation)

            Dim sMinAngle As String = String.Empty
            Dim sMaxAngle As String = String.Empty

            'Transformation der Sollrichtungsvektoren für Lochkreis oder Zylinder. Möglicher Fehler: Orientation Vektor hier drin zulassen?
            Dim vApprDirection As New WAI.Vektor3
            ' Both circles use this same approach direction and the normalised orientation.
            vApprDirection = vecAbsFeatureNormalDCCSCADKS

            ' The comment is written first, then the optional standard-part variable, then the
            ' circles.
            Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, "$$ BEFEHLSFOLGE NORMTEIL-HUTMUTTER MESSUNG FUER " & curCSVFeature.CSVFeatureName, curCSVFeature.ArmAssignment)

            If Not curCSVFeature.Normteil Is Nothing Then
                Call Schreibe_DMISLikeToPP.Schreibe_Variable_TELRILINStandardPart(cmd, curCSVFeature)
            End If

            ''----------------------------------------------------------------------------------------------------------
            ''Kreiserstellung 1
            ''------------------------------------------------------------------------------------------------------------
            sMinAngle = "-70"   ' für Eindrehung der Ellipse: Startwinkel
            ' The upper circle sweeps -70 to 70 counter-clockwise. The lower circle swaps start
            ' and end and runs clockwise, so the second sweep runs back over the same range.
            sMaxAngle = "70"    ' für Eindrehung der Ellipse: Endwinkel
            Dim sRotDir1 As String = "CCW"
            Dim sRotDir2 As String = "CW"
            ' These values are computed from the CSV vector and strategy here; the circle writes
            ' below do not receive them.
            Dim vecNormalesollDCCS As WAI.Vektor3 = New WAI.Vektor3(curCSVFeature.I, curCSVFeature.J, curCSVFeature.K)
            Dim PCDLevelAxisSoll As PCDLRN.ENUM_AXIS_TYPE = Common.Math.WAI.Structures.Vektor3.GetPCDLevelAxisForVW(vecNormalesollDCCS, False)
            Dim MessStrategy As String = curCSVFeature.GetMessStrategyName
            Dim MessStrategyFromStandardPart = curCSVFeature.Get_MessStrategyFromStandardPart
            ' GetNextID reserves a circle ID, but the ID returned by Schreibe_AutoKreisPutText
            ' replaces it and is what the line references.
            Dim strOben As String = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.CIRCLE)
            ' The upper circle uses H1 and D1 as text, with "3" as the further argument.
            strOben = Schreibe_AutoKreisPutText(cmd, curCSVFeature, strOben, vApprDirection, vOrientation, vecNormalCADKS, curCSVFeature.Normteil.Hutmutter.H1.ToString, curCSVFeature.Normteil.Hutmutter.D1.ToString(), "3", sMinAngle, sMaxAngle, sRotDir1)
            Dim strUnten As String = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.CIRCLE)
            ' The lower circle uses H2 and D2 with swapped angles and clockwise rotation.
            strUnten = Schreibe_AutoKreisPutText(cmd, curCSVFeature, strUnten, vApprDirection, vOrientation, vecNormalCADKS, curCSVFeature.Normteil.Hutmutter.H2.ToString, curCSVFeature.Normteil.Hutmutter.D2.ToString(), "3", sMaxAngle, sMinAngle, sRotDir2)
            ' The ID is requested with the PLANE type although a line is constructed from it;
            ' CONST_BF_LINE hands it back unchanged.
            Dim PlaneID As String = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.PLANE)
            ' The line is built from the upper and lower circle IDs in that order, so its
            ' direction runs from the first to the second circle.
            PlaneID = CONST_BF_LINE(cmd, strOben, strUnten, PlaneID, curCSVFeature.ArmAssignment)
            strRetVal = PlaneID

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_FeatureMessung_Hutmutter")
        End Try
        Return strRetVal
    End Function
#End Region
    ''' <summary>
    ''' Adds a vector point at the given point. The same vector goes into IJK, approach and
    ''' correction offset, all in csMCS, and the ID is sFeatureID. No insertion point is set, so the
    ''' point lands at the current insertion position. Returns the command's ID as read back, or an
    ''' empty string on failure.
    ''' </summary>
    Public Shared Function ContactVectorPoint(ByRef cmd As PCDLRN.Command, _
                                              ByVal _VectorPoint As WAI.VectorPoint, _
                                              ByVal _ArmAssignment As ENUM_ARMASSIGNMENT, _
                                              ByVal sFeatureID As String) As String
        Dim strRetVal As String = String.Empty

        Try

            ' Point and vector are converted to PCDLRN PointData before the command is created.
            Dim pt As PCDLRN.PointData = _VectorPoint.Point.ToPCDPointData()
            Dim vec As PCDLRN.PointData = _VectorPoint.Vector.ToPCDPointData()
            Dim ENUM_ArmAssignment As ENUM_ARMASSIGNMENT = _ArmAssignment

            Dim strCurrentAlignment As String = "<Current Alignment>"

            Dim cmds As PCDLRN.Commands = cmd.Parent
            ' cmd is reassigned to the new vector point, so the caller's reference moves forward
            ' to it.
            cmd = cmds.Add(OBTYPE.obBFEATURE_VECTORPT, True)
            Sub_AssignArm(cmd, ENUM_ArmAssignment, False)
            cmd.ID = sFeatureID
            Dim cf As PCDLRN.FeatCmd = cmd.FeatureCommand
            cmd.Marked = True
            ' All three vector datasets are written before the first redraw. The nominal position
            ' follows after that redraw.
            cf.PutData(vec, PCDLRN.FDATA_TYPES.ftIJK_NO, PCDLRN.FDATA_DATASET.ldNOMDEVCENTER, PCDLRN.FDATA_COORDSYS.csMCS)
            cf.PutData(vec, PCDLRN.FDATA_TYPES.ftAPPRVEC, PCDLRN.FDATA_DATASET.ldNOMDEVCENTER, PCDLRN.FDATA_COORDSYS.csMCS)
            cf.PutData(vec, PCDLRN.FDATA_TYPES.ftCORROFFSET, PCDLRN.FDATA_DATASET.ldNOMDEVCENTER, PCDLRN.FDATA_COORDSYS.csMCS)
            cmd.ReDraw()
            ' The nominal position is written after the redraw, then the alignment names and fixed
            ' toggles follow.
            cf.PutData(pt, PCDLRN.FDATA_TYPES.ftNOMPOS, PCDLRN.FDATA_DATASET.ldNOMDEVCENTER, PCDLRN.FDATA_COORDSYS.csMCS)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.ftUSER, 0)
            cmd.PutText(strCurrentAlignment, ENUM_FIELD_TYPES.ftLINE_TIP, 0)
            cmd.PutText(strCurrentAlignment, ENUM_FIELD_TYPES.ftARC_TIP, 0)
            cmd.PutText(strCurrentAlignment, ENUM_FIELD_TYPES.ftLINE_TIP2, 0)
            cmd.SetToggleString(3, ENUM_FIELD_TYPES.ftTRANSLATES, 0)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.ftFTR1_CBZ, 0)
            cmd.PutText("NO", ENUM_FIELD_TYPES.ftLOC_ROT, 0)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.ftAUTO_CBZ, 0)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.ftUSEDISPLACEMENT, 0)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.ftKINEMATICERROR, 0)
            cmd.PutText("", ENUM_FIELD_TYPES.ftTEMPTURE_COMP, 0)
            ' Fixed values: zero heights, "2" in PARM02, no approach rotations and a count of 1,
            ' plus the snap toggle.
            cmd.PutText("0", ENUM_FIELD_TYPES.ftMANYHEIGHT, 0)
            cmd.PutText("2", ENUM_FIELD_TYPES.ftPARM02, 0)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.ftAPPR_VEC_COMP, 0)
            cmd.PutText("0", ENUM_FIELD_TYPES.ftRETRDEDTH, 0)
            cmd.PutText("NO", ENUM_FIELD_TYPES.ftUSE_APPROACH_ROTATIONS, 0)
            cmd.PutText("1", ENUM_FIELD_TYPES.ftCOUNT1, 0)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.ftSNAP, 0)
            cmd.ReDraw()
            ' The result is read from cmd.ID after the redraw, not copied from sFeatureID.
            strRetVal = cmd.ID
        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_Feature - ContactVectorPoint()")
        End Try

        Return strRetVal
    End Function

    ''' <summary>
    ''' Schreibt einen Mittelpunkt im Stile von DMIS
    ''' </summary>
    ''' <param name="cmd"></param>
    ''' <param name="Mid"></param>
    ''' <param name="Vector"></param>
    ''' <param name="RefID_1"></param>
    ''' <param name="RefID_2"></param>
    ''' <param name="MidPointID"></param>
    ''' <param name="ArmAssignment"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' Neu: 2013-10-14 Benennung des Schnittpunktes = MIDPoint
    ''' Bei Kreisen gibt es noch eine KreisID. Der Schnittpunkt heisst dann MIDPoint, die KREISPointID Point
    ''' </remarks>
    Public Shared Function CONST_MID_POINT(ByRef cmd As PCDLRN.Command, ByVal Mid As WAI.Point, ByVal Vector As WAI.Vektor3, ByVal RefID_1 As String, ByVal RefID_2 As String, ByVal MidPointID As String, ByVal ArmAssignment As ENUM_ARMASSIGNMENT) As String
        ' Constructs a midpoint between two referenced features. Each reference is resolved in
        ' this order: the ID itself; an ES feature is rewritten to "ID.ITEM[ID]" and set as an
        ' expression; an unknown ID falls back to "ID_PO" if that exists. When both references
        ' exist on different arms, a pass point is inserted first. Returns MidPointID, or an empty
        ' string on failure.
        Dim strRetVal As String = String.Empty
        Try

            Dim cmds As PCDLRN.Commands = cmd.Parent
            ' The insertion point follows the incoming command, so an optional pass point and the
            ' midpoint come directly after it.
            cmds.InsertionPointAfter(cmd)
            ' cmds.Item looks the reference up by ID. A Nothing result triggers the _PO fallback
            ' below.
            Dim cmdRef1 As PCDLRN.Command = cmds.Item(RefID_1)

            ' Example: an ES reference "K1" becomes "K1.ITEM[K1]". Because of its ".ITEM" text it
            ' is later written with SetExpression instead of PutText.
            If Not cmdRef1 Is Nothing Then
                If VerifyIf.IsESFeatureForVW(cmdRef1) Then
                    RefID_1 &= ".ITEM[" & RefID_1 & "]"
                End If
            Else
                ' Example: if "K1" is not found but "K1_PO" is, KOBJ 1 gets "K1_PO". If neither
                ' exists, the plain ID is written and no pass point is considered.
                cmdRef1 = cmds.Item(RefID_1 & "_PO")
                If Not cmdRef1 Is Nothing Then
                    RefID_1 &= "_PO"
                End If
            End If
            Dim cmdRef2 As PCDLRN.Command = cmds.Item(RefID_2)
            If Not cmdRef2 Is Nothing Then
                If VerifyIf.IsESFeatureForVW(cmdRef2) Then
                    RefID_2 &= ".ITEM[" & RefID_2 & "]"
                End If
            Else
                cmdRef2 = cmds.Item(RefID_2 & "_PO")
                If Not cmdRef2 Is Nothing Then
                    RefID_2 &= "_PO"
                End If
            End If

            ' A guide point is needed only when the two references are on different arms, one on
            ' the master and one on the slave.
            Dim boolAddGuidePoint As Boolean = False
            If Not cmdRef1 Is Nothing AndAlso _
               Not cmdRef2 Is Nothing Then

                ' check if one is on the master arm and the other on the slave arm.
                If cmdRef1.MasterArm AndAlso cmdRef2.SlaveArm Then
                    boolAddGuidePoint = True
                ElseIf cmdRef1.SlaveArm AndAlso cmdRef2.MasterArm Then
                    boolAddGuidePoint = True
                End If

                ' The pass point is added before the midpoint and stays in the program. cmd is
                ' then replaced again by the midpoint.
                If boolAddGuidePoint Then
                    cmd = cmds.Add(OBTYPE.obBFEATURE_PASSPOINT, True)
                End If

            End If


            ' The midpoint is added after any pass point, and cmd now refers to it.
            cmd = cmds.Add(OBTYPE.obBFEATURE_MIDPOINT, True)
            Sub_AssignArm(cmd, ArmAssignment, False)
            cmd.Marked = True
            ' Mid and Vector fill both the NOM and PTRADVEC fields and the IJK and APPR_VEC
            ' fields, all formatted with F10 in the current culture.
            cmd.PutText(Mid.X.ToString("F10"), ENUM_FIELD_TYPES.ftNOMI)
            cmd.PutText(Mid.Y.ToString("F10"), ENUM_FIELD_TYPES.ftNOMJ)
            cmd.PutText(Mid.Z.ToString("F10"), ENUM_FIELD_TYPES.ftNOMK)
            cmd.PutText(Vector.I.ToString("F10"), ENUM_FIELD_TYPES.ftPTRADVECI)
            cmd.PutText(Vector.J.ToString("F10"), ENUM_FIELD_TYPES.ftPTRADVECJ)
            cmd.PutText(Vector.K.ToString("F10"), ENUM_FIELD_TYPES.ftPTRADVECK)

            cmd.PutText(Mid.X.ToString("F10"), ENUM_FIELD_TYPES.ftI)
            cmd.PutText(Mid.Y.ToString("F10"), ENUM_FIELD_TYPES.ftJ)
            cmd.PutText(Mid.Z.ToString("F10"), ENUM_FIELD_TYPES.ftK)

            cmd.PutText(Vector.I.ToString("F10"), ENUM_FIELD_TYPES.ftAPPR_VEC_I)
            cmd.PutText(Vector.J.ToString("F10"), ENUM_FIELD_TYPES.ftAPPR_VEC_J)
            cmd.PutText(Vector.K.ToString("F10"), ENUM_FIELD_TYPES.ftAPPR_VEC_K)


            'Benennung des Schnittpunktes = MIDPoint
            'Bei Kreisen gibt es noch eine KreisID. Der Schnittpunkt heisst dann MIDPoint, die KREISPointID Point
            cmd.PutText(MidPointID, ENUM_FIELD_TYPES.ftID)
            ' The ".ITEM" marker decides between an expression reference and a plain ID for each
            ' input.
            If RefID_1.Contains(".ITEM") Then
                cmd.SetExpression(RefID_1, ENUM_FIELD_TYPES.ftKOBJ, 1)
            Else
                cmd.PutText(RefID_1, ENUM_FIELD_TYPES.ftKOBJ, 1)
            End If
            If RefID_2.Contains(".ITEM") Then
                cmd.SetExpression(RefID_2, ENUM_FIELD_TYPES.ftKOBJ, 2)
            Else
                cmd.PutText(RefID_2, ENUM_FIELD_TYPES.ftKOBJ, 2)
            End If
            ' Compute runs after both references are set; the toggles follow afterwards.
            cmd.Compute()
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.ftUSER, 0)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.ftUSEDATIME, 0)
            ' The returned ID is MidPointID as passed in; the part program is not asked for the
            ' final ID.
            strRetVal = MidPointID
            cmd.ReDraw()

            cmds.InsertionPointAfter(cmd)
        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_Feature - CONST_MID_POINT()")
        End Try

        Return strRetVal
    End Function

    ''' <summary>
    ''' Adds a constructed best-fit line between two references at the current insertion point. No
    ''' insertion point is set here, so the caller must have placed it. Returns sConstLineID
    ''' unchanged, or an empty string on failure.
    ''' </summary>
    Public Shared Function CONST_BF_LINE(ByRef cmd As PCDLRN.Command, _
                              ByVal RefID_1 As String, _
                              ByVal RefID_2 As String, _
                              ByVal sConstLineID As String, _
                              ByVal ArmAssignment As ENUM_ARMASSIGNMENT) As String
        Dim strRetVal As String = String.Empty

        Try
            Dim cmds As PCDLRN.Commands = cmd.Parent

            ' cmd becomes the new line command, so the caller continues after it.
            cmd = cmds.Add(OBTYPE.obBFEATURE_BFEATLINE, True)
            Sub_AssignArm(cmd, ArmAssignment, False)
            cmd.Marked = True
            ' The ID is written before the two inputs, and the toggles and fixed values follow.
            cmd.PutText(sConstLineID, ENUM_FIELD_TYPES.ftID)
            ' Gibt die erste Kreis-ID ein
            cmd.PutText(RefID_1, ENUM_FIELD_TYPES.ftKOBJ, 1)
            ' Gibt die zweite Kreis-ID ein
            cmd.PutText(RefID_2, ENUM_FIELD_TYPES.ftKOBJ, 2)
            ' The BF_Line in DCCC should be a center line so always activate "By equally spaced Distances
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.ftUSER)
            ' SYMMETRIC and BF_SYMMTYPE are both set to toggle 2.
            cmd.SetToggleString(2, ENUM_FIELD_TYPES.ftSYMMETRIC)
            cmd.SetToggleString(2, ENUM_FIELD_TYPES.ftBF_SYMMTYPE)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.ftUSEDATIME)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.ftEQUALSPACED)
            ' Line type "3", perimeter toggle 1 and length "0" are fixed values for every line
            ' written here.
            cmd.PutText("3", ENUM_FIELD_TYPES.ftLINETYPE)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.ftPERIMETER)
            cmd.PutText("0", ENUM_FIELD_TYPES.ftLENGTH)
            cmd.ReDraw()
            ' The result is the requested ID, not one read back from the command.
            strRetVal = sConstLineID
        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_Feature - CONST_BF_LINE()")
        End Try
        Return strRetVal
    End Function

    ''' <summary>
    ''' Neu: 2014-01-23 - Diese Version verzichtet auf einen zweiten Punkt 
    '''                   Der von der Ebene ausgehende Vektor wird nun übergeben und nicht mehr aus 2 Ebenenpunkten gebildet
    ''' </summary>
    Public Shared Function Messung_Ebene(ByRef cmd As PCDLRN.Command, ByRef curCSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature) As String
        ' Measures a plane hit by hit and builds an alignment on it. Vectors are mapped into local
        ' coordinates and the hits are ordered. Then come a step comment, a plane feature with the
        ' nominal normal and center, and per hit an optional approach move, a surface hit and an
        ' optional retract. An end loop and the ALIGN, EAE, EEN and AUTOSURFROT commands follow.
        ' It writes the shared m_AddedFeatures, m_IDAlignmentPlane and m_LastAlignmentUID, and
        ' returns the plane ID or an empty string.
        Dim strRetVal As String = String.Empty

        Try


            Dim cmds As PCDLRN.Commands = cmd.Parent

            Dim sPlaneID As String = String.Empty

            ' The shared plane and feature vectors are mapped relative to the command. The feature
            ' center is mapped into the nominal feature coordinate system from the alignment
            ' matrix.
            Dim vecPlaneNormalVectorPCD As WAI.Vektor3 = m_PlaneNormalVector.ToLocalCoordinates(cmd)
            Dim vecPlaneOrientVectorPCD As WAI.Vektor3 = m_PlaneOrientVector.ToLocalCoordinates(cmd)
            Dim vecFeatureOrientVectorPCD As WAI.Vektor3 = m_FeatureOrientVector.ToLocalCoordinates(cmd)
            Dim vecPlaneVectorPCD As WAI.Vektor3 = m_PlaneVector.ToLocalCoordinates(cmd)
            ' The plane feature's nominal position is this center, not the centroid of the hits.
            Dim ptFeatureCenterPCD As WAI.Point = m_FeatureCenter.ToLocalCoordinates(curCSVFeature.AlignmentMatrix.NominalFeatureKS)

            ' The hits come from the feature's VWLochMessung pattern, taking the flip-dependent
            ' surface points.
            Dim HitPattern As ClsVWLochMessung = curCSVFeature.Hitpattern.VWLochMessung


            ' Alle Punkte aufnehmen
            Dim drcGetPointsForHitsOnSurface As New List(Of WAI.Point)
            ' Copying into a new list lets the Reverse below change only the local order, not the
            ' pattern's collection.
            For Each ptFeature As WAI.Point In HitPattern.GetPointsForHitsOnSurfaceFlipDependent
                drcGetPointsForHitsOnSurface.Add(ptFeature)
            Next

            ' Reihenfolge der Punkte anpassen
            Select Case Common.Math.WAI.Structures.Vektor3.GetPCDLevelAxisForVW(New WAI.Vektor3(curCSVFeature.I, curCSVFeature.J, curCSVFeature.K), False)
                ' Only the pure X, Y and Z level axes reverse the hit order. A, B and C keep the
                ' pattern order.
                Case PCDLRN.ENUM_AXIS_TYPE.X_AXIS, _
                    PCDLRN.ENUM_AXIS_TYPE.Y_AXIS, _
                    PCDLRN.ENUM_AXIS_TYPE.Z_AXIS

                    drcGetPointsForHitsOnSurface.Reverse()
            End Select


            ' The step comment depends on the VWMP kind; every other kind gets a generic plane
            ' measurement comment.
            Select Case curCSVFeature.EnumVWMP
                'TELRILIN_FLAECHE_4 - 4  Punkte im Abstand "Sollmittelpunkt; DM; 0;" im AKS        
                Case ENUM_VWMP.TELRILIN_PC_FLAECHE_3, ENUM_VWMP.TELRILIN_PC_FLAECHE_3_SAFE
                    Schreibe_KommentarNoReport(cmd, {"Schritt 18: Messung der Ebene mit 3 Punkten im Abstand zum Lochrand von 3 mm"}, curCSVFeature, ENUM_SCHRITT.Schritt18)
                Case ENUM_VWMP.TELRILIN_PC_FLAECHE_4
                    Schreibe_KommentarNoReport(cmd, {"Schritt 16: Messung der Ebene mit 4 Punkten im Abstand zum Soll-Lochrand von 3 mm"}, curCSVFeature, ENUM_SCHRITT.Schritt16)
                Case Else
                    Schreibe_KommentarNoReport(cmd, "$$ BEFEHLSFOLGE EBENEN-MESSUNG FUER " & curCSVFeature.CSVFeatureName, curCSVFeature.ArmAssignment)
            End Select

            ' Diese Idee mit der E-Baugruppe zu antasten, welche gemessen werden muss, hier zu testen. Eine Verschiebung
            ' der Hitpoints ist sinnvoll für die Messung einer Ebene, da deren Lage in diesem Moment noch variabel sein kann. 
            ' Es geht um Hutmutter, Flacheisen, Oval, Eckeisen und Pressmuttern (Mutter auf Blech) --> TELRILIN_HM
            Dim strMeasStandardPartFromStandardPart As String = curCSVFeature.Get_MessStrategyFromStandardPart

            ' FeatureID vergeben  
            sPlaneID = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.PLANE)

            ' Only a negative MeasureDepth produces extra moves. Example: -2 gives moveDepth 2.
            ' Zero or positive depths write no move commands around the hits.
            Dim moveDepth As Double = 0
            If curCSVFeature.MeasureDepth < 0 Then
                moveDepth = -curCSVFeature.MeasureDepth
            End If

            'Liste der lokalen Messvektorpunkte bauen
            Dim vecVektorPointsPCD As New List(Of WAI.VectorPoint)
            ' Each hit is paired with the common plane normal in the plane's local coordinates.
            For Each ptFeature As WAI.Point In drcGetPointsForHitsOnSurface
                Dim vpToAdd As New WAI.VectorPoint()
                vpToAdd.Point = ptFeature.ToLocalCoordinates(curCSVFeature.AlignmentMatrix.NominalPlaneKS)
                vpToAdd.Vector = vecPlaneNormalVectorPCD

                vecVektorPointsPCD.Add(vpToAdd)
            Next

            ' The insertion point follows the plane command, so the hits and moves below land
            ' behind it.
            cmd = cmds.Add(OBTYPE.obBFEATURE_PLANE, True)
            cmds.InsertionPointAfter(cmd)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True

            With cmd.FeatureCommand
                Dim strCurrentREFAlignment As String = cmds.CurrentAlignment.ID
                Dim pt As PCDLRN.PointData = vecPlaneNormalVectorPCD.ToPCDPointData() 'Vektor
                Dim vec As PCDLRN.PointData = ptFeatureCenterPCD.ToPCDPointData() 'Punkt 

                ' Despite the names, pt carries the plane normal and vec the feature center. Both
                ' are written relative to the current alignment ID.
                .PutData(pt, PCDLRN.FDATA_TYPES.ftIJK_NO, PCDLRN.FDATA_DATASET.ldNOMDEVCENTER, PCDLRN.FDATA_COORDSYS.csMCS, strCurrentREFAlignment)
                .PutData(vec, PCDLRN.FDATA_TYPES.ftNOMPOS, PCDLRN.FDATA_DATASET.ldNOMDEVCENTER, PCDLRN.FDATA_COORDSYS.csMCS, strCurrentREFAlignment)
            End With

            ' The plane takes the ID reserved earlier with GetNextID.
            cmd.PutText(sPlaneID, ENUM_FIELD_TYPES.ftID)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.ftUSER)
            cmd.SetToggleString(2, ENUM_FIELD_TYPES.ftDESFEAT)

            ' The hit count written to COUNT1 equals the number of surface points, including any
            ' reordering above.
            cmd.PutText(drcGetPointsForHitsOnSurface.Count, ENUM_FIELD_TYPES.ftCOUNT1)

            Dim strCommandUniqueID As New oCmdUid
            ' The plane's unique ID is stored in the shared m_AddedFeatures collection.
            cmd.GetUniqueID(strCommandUniqueID.Hi, strCommandUniqueID.Lo)
            'Neu GlobalCollection
            m_AddedFeatures.Add(strCommandUniqueID)
            ' The move points start as fresh points and are recomputed only for exactly three
            ' hits.
            Dim MoveFirstPoint As New WAI.Point
            Dim MoveLastPoint As New WAI.Point
            Dim MoveMidPoint1 As New WAI.Point
            Dim MoveMidPoint2 As New WAI.Point
            ' The start point lies at prehit plus probe radius along the plane normal, measured
            ' from the origin. Example: prehit 2, radius 1 and normal (0, 0, 1) give (0, 0, 3).
            ' The plane through it parallel to the part plane is the height for the clearance
            ' moves.
            Dim ptGegenrichtungStartPunkt As WAI.Point = ((GetCurrentPrehit(cmd) + m_TheoProbeRad) * vecPlaneNormalVectorPCD).ToPoint()
            Dim plaGegenrichtungMoveBefehl As New WAI.Plane(ptGegenrichtungStartPunkt, vecPlaneNormalVectorPCD)

            Dim plaVorkontur As WAI.Plane


            ' Only three hits give move points. With another count and TELRILIN_HM, the moves before
            ' hits 2 and 3 go to freshly constructed points.
            If drcGetPointsForHitsOnSurface.Count = 3 Then

                ' Hit 0 and hit 2 are projected onto a plane through hit 1 with the plane orient
                ' vector as normal, then lifted onto the clearance plane. Example: orient (1, 0,
                ' 0), hit 1 at x 20, hit 0 at (10, 5, 0) and clearance height 3 give (20, 5, 3).
                MoveFirstPoint = drcGetPointsForHitsOnSurface.Item(0).ToLocalCoordinates(curCSVFeature.AlignmentMatrix.NominalPlaneKS)
                MoveLastPoint = drcGetPointsForHitsOnSurface.Item(1).ToLocalCoordinates(curCSVFeature.AlignmentMatrix.NominalPlaneKS)
                Dim MoveLastPointUnprojected As WAI.Point = drcGetPointsForHitsOnSurface.Item(2).ToLocalCoordinates(curCSVFeature.AlignmentMatrix.NominalPlaneKS)

                ' The plane through the second hit uses the shared plane orient vector as its
                ' normal.
                plaVorkontur = New WAI.Plane(MoveLastPoint, vecPlaneOrientVectorPCD)

                ' The first projection brings hit 0 and hit 2 onto that plane.
                MoveMidPoint1 = WAI.Structures.Point3.ProjectPointToPlane(MoveFirstPoint, plaVorkontur)
                MoveMidPoint2 = WAI.Structures.Point3.ProjectPointToPlane(MoveLastPointUnprojected, plaVorkontur)

                ' The second projection raises both points onto the clearance plane.
                MoveMidPoint1 = WAI.Structures.Point3.ProjectPointToPlane(MoveMidPoint1, plaGegenrichtungMoveBefehl)
                MoveMidPoint2 = WAI.Structures.Point3.ProjectPointToPlane(MoveMidPoint2, plaGegenrichtungMoveBefehl)
            End If

            ' Per hit the order is: optional TELRILIN_HM clearance move, optional approach move,
            ' surface hit, optional retract move.
            For Each ptInternalPoint As WAI.Point In drcGetPointsForHitsOnSurface
                Dim ptrIntPointLocal As WAI.Point = ptInternalPoint.ToLocalCoordinates(curCSVFeature.AlignmentMatrix.NominalPlaneKS)
                ' IndexOf returns the first position of an equal point. If two hits compare equal,
                ' both get the earlier index and the clearance move for the later position is
                ' written at the first occurrence.
                Dim iPointIndex As Integer = drcGetPointsForHitsOnSurface.IndexOf(ptInternalPoint)
                ' For TELRILIN_HM, a clearance move is placed before the second and third hit, in list
                ' order.
                If strMeasStandardPartFromStandardPart = "TELRILIN_HM" Then
                    ' Index 0 gets no clearance move, so with three hits the moves sit between
                    ' hits 1 and 2 and between hits 2 and 3.
                    Select Case iPointIndex
                        Case 1
                            ' 1. Bewegung
                            ' linke darstellung der hutmutter ebene lochrand 3 mm
                            Schreibe_MoveCommandToPointByXYZ(cmd, MoveMidPoint1.X, MoveMidPoint1.Y, MoveMidPoint1.Z, curCSVFeature.ArmAssignment)
                        Case 2
                            ' 2. Bewegung
                            Schreibe_MoveCommandToPointByXYZ(cmd, MoveMidPoint2.X, MoveMidPoint2.Y, MoveMidPoint2.Z, curCSVFeature.ArmAssignment)
                    End Select
                End If
                ' The approach point is the hit plus the normal times (m_Prehit + m_TheoProbeRad +
                ' moveDepth). Example: hit (10, 0, 0), normal (0, 0, 1), prehit 2, radius 1 and
                ' depth 2 give (10, 0, 5).
                If moveDepth > 0 Then
                    ' Moveposition immer verschieben in Feature DepthMoveRichtung um Measure Depth

                    cmd = cmds.Add(OBTYPE.obBFEATURE_MOVEPT, True)

                    Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                    cmd.Marked = True


                    cmd.SetToggleString(1, ENUM_FIELD_TYPES.ftAPPR_RETR)
                    cmd.SetToggleString(1, ENUM_FIELD_TYPES.ftUSER)


                    ' Each coordinate is written as F10 text; the prehit and probe radius come
                    ' from the shared m_Prehit and m_TheoProbeRad.
                    cmd.PutText((ptrIntPointLocal.X + (vecPlaneNormalVectorPCD.I * (m_Prehit + m_TheoProbeRad + moveDepth))).ToString("F10"), ENUM_FIELD_TYPES.ftNOMI)
                    cmd.PutText((ptrIntPointLocal.Y + (vecPlaneNormalVectorPCD.J * (m_Prehit + m_TheoProbeRad + moveDepth))).ToString("F10"), ENUM_FIELD_TYPES.ftNOMJ)
                    cmd.PutText((ptrIntPointLocal.Z + (vecPlaneNormalVectorPCD.K * (m_Prehit + m_TheoProbeRad + moveDepth))).ToString("F10"), ENUM_FIELD_TYPES.ftNOMK)

                End If

                ' The insertion point is advanced after the move, or after the previous command
                ' when there is no move, so the hit follows it.
                cmds.InsertionPointAfter(cmd)

                ' Each surface hit is added right behind the insertion point, and the insertion
                ' point follows it at once.
                cmd = cmds.Add(OBTYPE.obBFEATURE_SURFACEHIT, True)
                cmds.InsertionPointAfter(cmd)

                cmd.Marked = True

                With cmd.FeatureCommand
                    Dim ptAutoSurface As PCDLRN.PointData = ptrIntPointLocal.ToPCDPointData()
                    Dim vecAutoSurface As PCDLRN.PointData = vecPlaneNormalVectorPCD.ToPCDPointData()
                    Dim strCurrentREFAlignment As String = cmds.CurrentAlignment.ID

                    ' The hit carries the plane normal and its local point, relative to the
                    ' current alignment ID.
                    .PutData(vecAutoSurface, PCDLRN.FDATA_TYPES.ftIJK_NO, PCDLRN.FDATA_DATASET.ldNOMDEVCENTER, PCDLRN.FDATA_COORDSYS.csMCS, strCurrentREFAlignment)
                    .PutData(ptAutoSurface, PCDLRN.FDATA_TYPES.ftNOMPOS, PCDLRN.FDATA_DATASET.ldNOMDEVCENTER, PCDLRN.FDATA_COORDSYS.csMCS, strCurrentREFAlignment)
                End With
                cmd.ReDraw()

                ' The retract uses m_Retract instead of m_Prehit. Continuing the example: retract
                ' 3 gives (10, 0, 6).
                If moveDepth > 0 Then
                    cmd = cmds.Add(OBTYPE.obBFEATURE_MOVEPT, True)
                    Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                    cmd.Marked = True
                    cmd.SetToggleString(1, ENUM_FIELD_TYPES.ftAPPR_RETR)
                    cmd.SetToggleString(1, ENUM_FIELD_TYPES.ftUSER)

                    ' Same F10 text layout as the approach move, with the retract distance along
                    ' the normal.
                    cmd.PutText((ptrIntPointLocal.X + (vecPlaneNormalVectorPCD.I * (m_Retract + m_TheoProbeRad + moveDepth))).ToString("F10"), ENUM_FIELD_TYPES.ftNOMI)
                    cmd.PutText((ptrIntPointLocal.Y + (vecPlaneNormalVectorPCD.J * (m_Retract + m_TheoProbeRad + moveDepth))).ToString("F10"), ENUM_FIELD_TYPES.ftNOMJ)
                    cmd.PutText((ptrIntPointLocal.Z + (vecPlaneNormalVectorPCD.K * (m_Retract + m_TheoProbeRad + moveDepth))).ToString("F10"), ENUM_FIELD_TYPES.ftNOMK)
                End If

            Next

            ' XML - Schreibe End Loop
            cmd = cmds.Add(OBTYPE.obBFEATURE_ENDLOOP, True)
            ' The end loop is placed after the last hit or retract, and the insertion point is
            ' moved behind it.
            cmds.InsertionPointAfter(cmd)
            cmd.Marked = True
            cmds.InsertionPointAfter(cmd)

            ' The CSV alignment ID is used only when the search-run setting is SL1_Verzichten.
            Dim CSVAlignmentID As String = GetID.GetCurrentAlignmentID(curCSVFeature)
            ' Bestimme die nächste m_AlignmentID_SL1
            m_IDAlignmentPlane = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)

            Dim strRefAlignmentID As String = String.Empty
            ' The reference alignment depends on the search-run setting. Any other value leaves it
            ' empty, and an empty string is then written as the second alignment input.
            Select Case My.Settings.Suchlauf1
                Case ENUM_SL1.SL1_Default
                    strRefAlignmentID = m_RefAlignmentID_SL1
                Case ENUM_SL1.SL1_Variabel
                    strRefAlignmentID = m_AlignmentID_SL1_1
                Case ENUM_SL1.SL1_Verzichten
                    strRefAlignmentID = CSVAlignmentID
            End Select

            ' The step comments for the alignment are written only for the two TELRILIN_PC_FLAECHE
            ' kinds.
            Select Case curCSVFeature.EnumVWMP

                'TELRILIN_FLAECHE_4 - 4  Punkte im Abstand "Sollmittelpunkt; DM; 0;" im AKS        

                Case ENUM_VWMP.TELRILIN_PC_FLAECHE_3, ENUM_VWMP.TELRILIN_PC_FLAECHE_3_SAFE
                    Schreibe_KommentarNoReport(cmd, {"Schritt 19: Ausrichtung der Raumachse des aktuellen KS in Normalenrichtung der Istebene 1",
                                                     "Schritt 20: Verschiebung des aktuellen KS in die Istebene 1 in Richtung der Raumachse"}, curCSVFeature, ENUM_SCHRITT.Schritt19)

                Case ENUM_VWMP.TELRILIN_PC_FLAECHE_4
                    Schreibe_KommentarNoReport(cmd, {"Schritt 17: Ausrichtung der Raumachse des aktuellen KS in Normalenrichtung der Istebene 1",
                                             "Schritt 18: Verschiebung des aktuellen KS in die Istebene 1 in Richtung der Raumachse"}, curCSVFeature, ENUM_SCHRITT.Schritt17)
                Case Else

            End Select

            ' The string the expression evaluates to becomes the first alignment reference.
            Dim DCCSAlignementString = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")").StringValue

            ' Order matters: index 0 goes to KOBJ 1 and index 1, the reference alignment, to KOBJ
            ' 2.
            Dim uses As String() = {DCCSAlignementString, strRefAlignmentID}


            ' Schreibe Suchlauf Aufnahmen 5  - SL - ZBO - Konstruiere Flächenausrichtung 
            cmd = cmds.Add(OBTYPE.obBFEATURE_ALIGN, True)
            ' The alignment takes the new ID stored in the shared m_IDAlignmentPlane.
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True
            cmd.PutText(m_IDAlignmentPlane, ENUM_FIELD_TYPES.ftID)
            cmd.PutText(uses(0), ENUM_FIELD_TYPES.ftKOBJ, 1)
            cmd.PutText(uses(1), ENUM_FIELD_TYPES.ftKOBJ, 2)
            ' MUSTMEAS is set to toggle 2 on the alignment.
            cmd.SetToggleString(2, ENUM_FIELD_TYPES.ftMUSTMEAS)
            ' The alignment's unique ID is kept in the shared m_LastAlignmentUID so it can be
            ' found again after more commands are added.
            cmd.GetUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)

            ' The EAE command references the measured plane, with a level toggle one above the
            ' numeric value of m_FeaturePCDLevelAxis.
            cmd = cmds.Add(OBTYPE.obBFEATURE_EAE, True)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True
            ' The toggle index is computed from the axis enum value plus one, unlike the EEN
            ' mapping below.
            cmd.SetToggleString(m_FeaturePCDLevelAxis + 1, ENUM_FIELD_TYPES.ftLSTYLE)
            cmd.PutText(sPlaneID, ENUM_FIELD_TYPES.ftKOBJ)

            ' The EEN command also references the plane, with its toggle chosen by axis in the
            ' switch below.
            cmd = cmds.Add(OBTYPE.obBFEATURE_EEN, True)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True
            ' The EEN toggle maps Y or B to 2, Z or C to 3 and X or A to 1. Other axis values
            ' leave it unset.
            Select Case m_FeaturePCDLevelAxis
                Case PCDLRN.ENUM_AXIS_TYPE.Y_AXIS, PCDLRN.ENUM_AXIS_TYPE.B_AXIS
                    cmd.SetToggleString(2, ENUM_FIELD_TYPES.ftLSTYLE)
                Case PCDLRN.ENUM_AXIS_TYPE.Z_AXIS, PCDLRN.ENUM_AXIS_TYPE.C_AXIS
                    cmd.SetToggleString(3, ENUM_FIELD_TYPES.ftLSTYLE)
                Case PCDLRN.ENUM_AXIS_TYPE.X_AXIS, PCDLRN.ENUM_AXIS_TYPE.A_AXIS
                    cmd.SetToggleString(1, ENUM_FIELD_TYPES.ftLSTYLE)
            End Select
            cmd.PutText(sPlaneID, ENUM_FIELD_TYPES.ftKOBJ)

            ' The AUTOSURFROT command closes the alignment block; its unique ID is kept for the
            ' reselection below.
            cmd = cmds.Add(OBTYPE.obBFEATURE_AUTOSURFROT, True)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)

            cmd.Marked = True

            Dim uCmdNewL_Id = New oCmdUid

            ' The unique ID is stored so cmd can be pointed back at this command after the
            ' alignment is redrawn.
            cmd.GetUniqueID(uCmdNewL_Id.Hi, uCmdNewL_Id.Lo)

            ' The alignment is found again by unique ID and redrawn after its dependent commands
            ' exist.
            cmd = cmds.FindByUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)
            cmd.ReDraw()
            ' cmd is set back to the AUTOSURFROT command so the caller continues after the whole
            ' block.
            cmd = cmds.FindByUniqueID(uCmdNewL_Id.Hi, uCmdNewL_Id.Lo)

            ' The plane ID is returned; the alignment ID is available only through
            ' m_IDAlignmentPlane.
            strRetVal = sPlaneID
        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_Feature - Messung_Ebene()")
        End Try
        Return strRetVal
    End Function

    ''' <summary>
    ''' Same plane-and-alignment sequence as Messung_Ebene, with these differences: hits keep the
    ''' pattern order, there is a single generic comment, and the TELRILIN_HM clearance moves come
    ''' from GetMovesBetweenPlaneHits. It writes the same shared fields and returns the plane ID or
    ''' an empty string.
    ''' </summary>
    Public Shared Function Messung_EbeneHutmutter(ByRef cmd As PCDLRN.Command, ByRef curCSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature) As String
        Dim strRetVal As String = String.Empty

        Try


            Dim cmds As PCDLRN.Commands = cmd.Parent

            Dim sPlaneID As String = String.Empty

            ' As in Messung_Ebene, vectors are mapped relative to the command and the center into
            ' the nominal feature coordinate system.
            Dim vecPlaneNormalVectorPCD As WAI.Vektor3 = m_PlaneNormalVector.ToLocalCoordinates(cmd)
            Dim vecPlaneOrientVectorPCD As WAI.Vektor3 = m_PlaneOrientVector.ToLocalCoordinates(cmd)
            Dim vecFeatureOrientVectorPCD As WAI.Vektor3 = m_FeatureOrientVector.ToLocalCoordinates(cmd)
            Dim vecPlaneVectorPCD As WAI.Vektor3 = m_PlaneVector.ToLocalCoordinates(cmd)
            Dim ptFeatureCenterPCD As WAI.Point = m_FeatureCenter.ToLocalCoordinates(curCSVFeature.AlignmentMatrix.NominalFeatureKS)

            Dim HitPattern As ClsVWLochMessung = curCSVFeature.Hitpattern.VWLochMessung

            ' Alle Punkte aufnehmen
            Dim drcGetPointsForHitsOnSurface As New List(Of WAI.Point)
            ' The surface points are copied in pattern order and are not reversed in this variant.
            For Each ptFeature As WAI.Point In HitPattern.GetPointsForHitsOnSurfaceFlipDependent
                drcGetPointsForHitsOnSurface.Add(ptFeature)
            Next

            ' Only the generic plane measurement comment is written, whatever the VWMP kind.
            Schreibe_KommentarNoReport(cmd, "$$ BEFEHLSFOLGE EBENEN-MESSUNG FUER " & curCSVFeature.CSVFeatureName, curCSVFeature.ArmAssignment)

            ' Diese Idee mit der E-Baugruppe zu antasten, welche gemessen werden muss, hier zu testen. Eine Verschiebung
            ' der Hitpoints ist sinnvoll für die Messung einer Ebene, da deren Lage in diesem Moment noch variabel sein kann. 
            ' Es geht um Hutmutter, Flacheisen, Oval, Eckeisen und Pressmuttern (Mutter auf Blech) --> TELRILIN_HM 
            Dim strMeasStandardPartFromStandardPart As String = curCSVFeature.Get_MessStrategyFromStandardPart

            ' FeatureID vergeben  
            sPlaneID = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.PLANE)

            ' Only a negative MeasureDepth adds approach and retract moves. Example: -1.5 gives
            ' 1.5.
            Dim moveDepth As Double = 0
            If curCSVFeature.MeasureDepth < 0 Then
                moveDepth = -curCSVFeature.MeasureDepth
            End If

            'Liste der lokalen Messvektorpunkte bauen
            Dim vecVektorPointsPCD As New List(Of WAI.VectorPoint)
            For Each ptFeature As WAI.Point In drcGetPointsForHitsOnSurface
                Dim vpToAdd As New WAI.VectorPoint()
                vpToAdd.Point = ptFeature.ToLocalCoordinates(curCSVFeature.AlignmentMatrix.NominalPlaneKS)
                vpToAdd.Vector = vecPlaneNormalVectorPCD

                vecVektorPointsPCD.Add(vpToAdd)
            Next

            ' The insertion point follows the plane so the hits land behind it.
            cmd = cmds.Add(OBTYPE.obBFEATURE_PLANE, True)
            cmds.InsertionPointAfter(cmd)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True
            With cmd.FeatureCommand

                Dim strCurrentREFAlignment As String = cmds.CurrentAlignment.ID
                Dim pt As PCDLRN.PointData = vecPlaneNormalVectorPCD.ToPCDPointData() 'Vektor
                Dim vec As PCDLRN.PointData = ptFeatureCenterPCD.ToPCDPointData() 'Punkt 

                .PutData(pt, PCDLRN.FDATA_TYPES.ftIJK_NO, PCDLRN.FDATA_DATASET.ldNOMDEVCENTER, PCDLRN.FDATA_COORDSYS.csMCS, strCurrentREFAlignment)
                .PutData(vec, PCDLRN.FDATA_TYPES.ftNOMPOS, PCDLRN.FDATA_DATASET.ldNOMDEVCENTER, PCDLRN.FDATA_COORDSYS.csMCS, strCurrentREFAlignment)
            End With
            cmd.PutText(sPlaneID, ENUM_FIELD_TYPES.ftID)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.ftUSER)
            cmd.SetToggleString(2, ENUM_FIELD_TYPES.ftDESFEAT)

            ' COUNT1 gets the number of surface points.
            cmd.PutText(drcGetPointsForHitsOnSurface.Count, ENUM_FIELD_TYPES.ftCOUNT1)
            Dim strCommandUniqueID As New oCmdUid
            ' The plane's unique ID is added to the shared m_AddedFeatures.
            cmd.GetUniqueID(strCommandUniqueID.Hi, strCommandUniqueID.Lo)
            'Neu GlobalCollection
            m_AddedFeatures.Add(strCommandUniqueID)

            Dim MoveFirstPoint As New WAI.Point
            Dim MoveLastPoint As New WAI.Point
            ' The two moves are placed before hits 2 and 3 for TELRILIN_HM.
            Dim arrBewegungspunkt() As WAI.Point = GetMovesBetweenPlaneHits(cmd, curCSVFeature)
            ' A two-element result is copied into the move points; otherwise they stay as fresh
            ' points.
            If arrBewegungspunkt.Length = 2 Then
                MoveFirstPoint = arrBewegungspunkt(0)
                MoveLastPoint = arrBewegungspunkt(1)
            End If

            For Each ptInternalPoint As WAI.Point In drcGetPointsForHitsOnSurface
                Dim ptrIntPointLocal As WAI.Point = ptInternalPoint.ToLocalCoordinates(curCSVFeature.AlignmentMatrix.NominalPlaneKS)
                Dim iPointIndex As Integer = drcGetPointsForHitsOnSurface.IndexOf(ptInternalPoint)
                ' With TELRILIN_HM, hit 1 is preceded by a move to the first computed point and
                ' hit 2 by a move to the second; hit 0 gets none.
                If strMeasStandardPartFromStandardPart = "TELRILIN_HM" Then
                    Select Case iPointIndex
                        Case 1
                            ' linke darstellung der hutmutter ebene lochrand 3 mm
                            Schreibe_MoveCommandToPointByXYZ(cmd, MoveFirstPoint.X, MoveFirstPoint.Y, MoveFirstPoint.Z, curCSVFeature.ArmAssignment)
                        Case 2
                            Schreibe_MoveCommandToPointByXYZ(cmd, MoveLastPoint.X, MoveLastPoint.Y, MoveLastPoint.Z, curCSVFeature.ArmAssignment)
                    End Select
                End If

                ' The approach offset is (m_Prehit + m_TheoProbeRad + moveDepth) along the plane
                ' normal, as in Messung_Ebene.
                If moveDepth > 0 Then
                    ' Moveposition immer verschieben in Feature DepthMoveRichtung um Measure Depth

                    cmd = cmds.Add(OBTYPE.obBFEATURE_MOVEPT, True)
                    Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                    cmd.Marked = True
                    cmd.SetToggleString(1, ENUM_FIELD_TYPES.ftAPPR_RETR)
                    cmd.SetToggleString(1, ENUM_FIELD_TYPES.ftUSER)

                    cmd.PutText((ptrIntPointLocal.X + (vecPlaneNormalVectorPCD.I * (m_Prehit + m_TheoProbeRad + moveDepth))).ToString("F10"), ENUM_FIELD_TYPES.ftNOMI)
                    cmd.PutText((ptrIntPointLocal.Y + (vecPlaneNormalVectorPCD.J * (m_Prehit + m_TheoProbeRad + moveDepth))).ToString("F10"), ENUM_FIELD_TYPES.ftNOMJ)
                    cmd.PutText((ptrIntPointLocal.Z + (vecPlaneNormalVectorPCD.K * (m_Prehit + m_TheoProbeRad + moveDepth))).ToString("F10"), ENUM_FIELD_TYPES.ftNOMK)
                End If

                ' The insertion point is advanced so the surface hit follows any move just
                ' written.
                cmds.InsertionPointAfter(cmd)

                cmd = cmds.Add(OBTYPE.obBFEATURE_SURFACEHIT, True)
                cmds.InsertionPointAfter(cmd)

                cmd.Marked = True

                With cmd.FeatureCommand
                    Dim ptAutoSurface As PCDLRN.PointData = ptrIntPointLocal.ToPCDPointData()
                    Dim vecAutoSurface As PCDLRN.PointData = vecPlaneNormalVectorPCD.ToPCDPointData()
                    Dim strCurrentREFAlignment As String = cmds.CurrentAlignment.ID
                    .PutData(vecAutoSurface, PCDLRN.FDATA_TYPES.ftIJK_NO, PCDLRN.FDATA_DATASET.ldNOMDEVCENTER, PCDLRN.FDATA_COORDSYS.csMCS, strCurrentREFAlignment)
                    .PutData(ptAutoSurface, PCDLRN.FDATA_TYPES.ftNOMPOS, PCDLRN.FDATA_DATASET.ldNOMDEVCENTER, PCDLRN.FDATA_COORDSYS.csMCS, strCurrentREFAlignment)
                End With

                cmd.ReDraw()

                ' The retract uses m_Retract + m_TheoProbeRad + moveDepth along the normal.
                If moveDepth > 0 Then
                    cmd = cmds.Add(OBTYPE.obBFEATURE_MOVEPT, True)
                    Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                    cmd.Marked = True
                    cmd.SetToggleString(1, ENUM_FIELD_TYPES.ftAPPR_RETR)
                    cmd.SetToggleString(1, ENUM_FIELD_TYPES.ftUSER)

                    cmd.PutText((ptrIntPointLocal.X + (vecPlaneNormalVectorPCD.I * (m_Retract + m_TheoProbeRad + moveDepth))).ToString("F10"), ENUM_FIELD_TYPES.ftNOMI)
                    cmd.PutText((ptrIntPointLocal.Y + (vecPlaneNormalVectorPCD.J * (m_Retract + m_TheoProbeRad + moveDepth))).ToString("F10"), ENUM_FIELD_TYPES.ftNOMJ)
                    cmd.PutText((ptrIntPointLocal.Z + (vecPlaneNormalVectorPCD.K * (m_Retract + m_TheoProbeRad + moveDepth))).ToString("F10"), ENUM_FIELD_TYPES.ftNOMK)
                End If

            Next


            ' XML - Schreibe End Loop
            cmd = cmds.Add(OBTYPE.obBFEATURE_ENDLOOP, True)
            ' The end loop follows the last hit or retract, and the insertion point moves behind
            ' it.
            cmds.InsertionPointAfter(cmd)
            cmd.Marked = True
            cmds.InsertionPointAfter(cmd)


            ' Bestimme die nächste m_AlignmentID_SL1
            Dim CSVAlignmentID As String = GetID.GetCurrentAlignmentID(curCSVFeature)
            ' A new alignment ID is stored in the shared m_IDAlignmentPlane.
            m_IDAlignmentPlane = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)


            Dim strRefAlignmentID As String = String.Empty
            ' The search-run setting picks the reference alignment. Any other value leaves it
            ' empty.
            Select Case My.Settings.Suchlauf1
                Case ENUM_SL1.SL1_Default
                    strRefAlignmentID = m_RefAlignmentID_SL1
                Case ENUM_SL1.SL1_Variabel
                    strRefAlignmentID = m_AlignmentID_SL1_1
                Case ENUM_SL1.SL1_Verzichten
                    strRefAlignmentID = CSVAlignmentID
            End Select


            ' 2011-04-28 Das Level der Plane ist nicht immer der Befehlsebene
            ' Schreibe Suchlauf Aufnahmen 5  - SL - ZBO - Konstruiere Flächenausrichtung 

            Dim DCCSAlignementString = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")").StringValue

            ' The expression result goes to KOBJ 1 and the reference alignment to KOBJ 2.
            Dim uses As String() = {DCCSAlignementString, strRefAlignmentID}

            ' The alignment gets m_IDAlignmentPlane as its ID and MUSTMEAS toggle 2.
            cmd = cmds.Add(OBTYPE.obBFEATURE_ALIGN, True)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True
            cmd.PutText(m_IDAlignmentPlane, ENUM_FIELD_TYPES.ftID)
            cmd.PutText(uses(0), ENUM_FIELD_TYPES.ftKOBJ, 1)
            cmd.PutText(uses(1), ENUM_FIELD_TYPES.ftKOBJ, 2)
            cmd.SetToggleString(2, ENUM_FIELD_TYPES.ftMUSTMEAS)
            ' The unique ID is kept in m_LastAlignmentUID for the redraw below.
            cmd.GetUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)

            ' EAE uses the axis enum value plus one as its level toggle and references the plane.
            cmd = cmds.Add(OBTYPE.obBFEATURE_EAE, True)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True
            cmd.SetToggleString(m_FeaturePCDLevelAxis + 1, ENUM_FIELD_TYPES.ftLSTYLE)
            cmd.PutText(sPlaneID, ENUM_FIELD_TYPES.ftKOBJ)

            ' EEN maps Y or B to 2, Z or C to 3 and X or A to 1, then references the plane.
            cmd = cmds.Add(OBTYPE.obBFEATURE_EEN, True)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True
            Select Case m_FeaturePCDLevelAxis
                Case PCDLRN.ENUM_AXIS_TYPE.Y_AXIS, PCDLRN.ENUM_AXIS_TYPE.B_AXIS
                    cmd.SetToggleString(2, ENUM_FIELD_TYPES.ftLSTYLE)
                Case PCDLRN.ENUM_AXIS_TYPE.Z_AXIS, PCDLRN.ENUM_AXIS_TYPE.C_AXIS
                    cmd.SetToggleString(3, ENUM_FIELD_TYPES.ftLSTYLE)
                Case PCDLRN.ENUM_AXIS_TYPE.X_AXIS, PCDLRN.ENUM_AXIS_TYPE.A_AXIS
                    cmd.SetToggleString(1, ENUM_FIELD_TYPES.ftLSTYLE)
            End Select
            cmd.PutText(sPlaneID, ENUM_FIELD_TYPES.ftKOBJ)

            ' The AUTOSURFROT unique ID is stored so cmd can be returned to it after the alignment
            ' redraw.
            cmd = cmds.Add(OBTYPE.obBFEATURE_AUTOSURFROT, True)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)

            cmd.Marked = True

            Dim uAutoSurfRotCmdNewL_Id = New oCmdUid

            cmd.GetUniqueID(uAutoSurfRotCmdNewL_Id.Hi, uAutoSurfRotCmdNewL_Id.Lo)

            ' The alignment is redrawn first; cmd then points back at the AUTOSURFROT command so
            ' the caller continues after the block.
            cmd = cmds.FindByUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)
            cmd.ReDraw()
            cmd = cmds.FindByUniqueID(uAutoSurfRotCmdNewL_Id.Hi, uAutoSurfRotCmdNewL_Id.Lo)

            ' The result is the plane ID reserved with GetNextID.
            strRetVal = sPlaneID

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_Feature - Messung_EbeneHutmutter()")
        End Try
        Return strRetVal
    End Function

    ''' <summary>
    ''' TELRILIN_HX
    ''' TELRILIN_HM
    ''' TELRILIN_HR
    ''' TELRILIN_HN
    ''' TELRILIN_HX
    ''' </summary>
    ''' <param name="cmd"></param>
    ''' <param name="CSVFeature"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetMovesBetweenPlaneHits(ByVal cmd As PCDLRN.Command, ByVal CSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature) As WAI.Point()
        ' Returns a two-element array of clearance points for moves between plane hits. They are
        ' computed only when there are exactly three surface points; otherwise both elements are
        ' fresh points. On an exception the result is Nothing, so callers that read Length then
        ' throw.
        Dim retVal() As WAI.Point = Nothing
        ' The title for the error box is formatted with the current culture.
        Dim strLOGTITLE As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsSharedSchreibeFeature", "GetMovesBetweenPlaneHits")
        Try
            Dim MoveFirstPoint As New WAI.Point
            Dim MoveMidPoint As New WAI.Point
            Dim MoveLastPoint As New WAI.Point
            Dim MoveMidPoint1 As New WAI.Point
            Dim MoveMidPoint2 As New WAI.Point
            ' The surface points come from the flip-dependent list of the feature's VWLochMessung
            ' pattern, in pattern order.
            Dim HitPattern As ClsVWLochMessung = CSVFeature.Hitpattern.VWLochMessung
            ' Alle Punkte aufnehmen
            Dim drcGetPointsForHitsOnSurface As New List(Of WAI.Point)

            For Each ptFeature As WAI.Point In HitPattern.GetPointsForHitsOnSurfaceFlipDependent
                drcGetPointsForHitsOnSurface.Add(ptFeature)
            Next

            If drcGetPointsForHitsOnSurface.Count = 3 Then

                ' All three hits are mapped into the nominal plane coordinate system before the
                ' geometry below.
                MoveFirstPoint = drcGetPointsForHitsOnSurface.Item(0).ToLocalCoordinates(CSVFeature.AlignmentMatrix.NominalPlaneKS)
                MoveMidPoint = drcGetPointsForHitsOnSurface.Item(1).ToLocalCoordinates(CSVFeature.AlignmentMatrix.NominalPlaneKS)
                MoveLastPoint = drcGetPointsForHitsOnSurface.Item(2).ToLocalCoordinates(CSVFeature.AlignmentMatrix.NominalPlaneKS)

                ' The plane normal here comes from the feature's PlaneVektorCAD, not from the
                ' shared m_PlaneNormalVector used by the plane methods.
                Dim vecPlaneNormalVectorPCD As WAI.Vektor3 = CSVFeature.MathAttibutesMTA.PlaneVektorCAD.ToLocalCoordinates(cmd)
                ' vecA points from the third hit to the first. Example: first (10, 0, 0) and last
                ' (-10, 0, 0) give (1, 0, 0).
                Dim vecA As WAI.Vektor3 = (MoveFirstPoint - MoveLastPoint).ToNormalizedVector()
                ' The cross product with the plane normal gives an in-plane direction
                ' perpendicular to vecA. Example: normal (0, 0, 1) and vecA (1, 0, 0) give (0, 1,
                ' 0).
                Dim vecPlaneNormalVectorPCDNormal As WAI.Vektor3 = WAI.Structures.Vektor3.Cross(vecPlaneNormalVectorPCD, vecA).Normalize
                ' The clearance plane lies at prehit plus probe radius along the normal, measured
                ' from the origin. Example: 2 + 1 gives height 3.
                Dim ptGegenrichtungStartPunkt As WAI.Point = ((GetCurrentPrehit(cmd) + m_TheoProbeRad) * vecPlaneNormalVectorPCD).ToPoint()

                Dim plaGegenrichtungMoveBefehl As New WAI.Plane(ptGegenrichtungStartPunkt, vecPlaneNormalVectorPCD)

                ' The plane through the middle hit with normal (0, 1, 0) from the example is y
                ' equal to that hit's y.
                Dim plaVorkontur As New WAI.Plane(MoveMidPoint, vecPlaneNormalVectorPCDNormal)

                ' With a middle hit at (0, 8, 0), the first and last hits project to (10, 8, 0)
                ' and (-10, 8, 0).
                MoveMidPoint1 = WAI.Structures.Point3.ProjectPointToPlane(MoveFirstPoint, plaVorkontur)
                MoveMidPoint2 = WAI.Structures.Point3.ProjectPointToPlane(MoveLastPoint, plaVorkontur)

                ' Lifting onto the clearance plane gives (10, 8, 3) and (-10, 8, 3) in the
                ' example.
                MoveMidPoint1 = WAI.Structures.Point3.ProjectPointToPlane(MoveMidPoint1, plaGegenrichtungMoveBefehl)
                MoveMidPoint2 = WAI.Structures.Point3.ProjectPointToPlane(MoveMidPoint2, plaGegenrichtungMoveBefehl)
            End If
            ' The array always has two elements when no exception occurs, so the Length = 2 checks
            ' in the callers pass.
            retVal = {MoveMidPoint1, MoveMidPoint2}
        Catch ex As Exception
            MessageBox.Show(ex.Message, strLOGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        ' Nothing is returned only after an exception; the catch handler has already shown the
        ' message.
        Return retVal
    End Function

End Class
End Namespace
'   eof   ClsSchreibeFeature.vb
