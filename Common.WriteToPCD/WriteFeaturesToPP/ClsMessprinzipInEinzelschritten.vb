' Writes one CSV feature into the open PCDLRN part program, choosing among several writing paths.
' InEinzelschritten sets the insertion point after the given command and brackets the feature with
' avoidance moves. Between them it either writes a feature that carries an IppDms description
' (label, comment, constructed or auto feature, dimensions), or, for three company values,
' dispatches on the measuring strategy name to the five writer objects built in the constructor,
' or otherwise writes a plain auto feature with dimensions. Most steps return the last inserted
' command, and that result replaces cmd so the next step inserts after it. A flagged vector flip
' is applied before writing and undone afterwards, and success is judged by finding a command
' named like the feature.
Imports Common.BasisKlassen.clsWerkzeugelementeBasis
Imports Common.BasisKlassen.clsPPBefehlBasis
Imports PP = PCDLRN
Imports Common.BasisKlassen
Imports Common.CommonEnumerations
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.PCDWrapper
Imports Common.WriteToPCD.NS_WritePCDCommandsFromCSVFeature
Imports Common.Math.WAI
Imports Common.WriteToPCD.WriteFeaturesToPP.NS_WriteTELRILIN
Imports Common.ProcessThePPCommands
Imports IppDMSServiceLibraryNS
Imports IppDMSServiceLibraryNS.IppDmsNS

Namespace WriteFeaturesToPP
    ''' <summary>
    ''' Holds one instance of each TELRILIN writer so that every call to InEinzelschritten reuses
    ''' the same objects instead of building them per feature.
    ''' </summary>
    Public Class ClsMessprinzipInEinzelschritten
        Private Const ConstClassName As String = "ClsMessprinzipInEinzelschritten"

        ''' <summary>
        ''' ReadOnly, so the writer can only be assigned in the constructor; if construction fails
        ''' there, it stays Nothing for the life of this object.
        ''' </summary>
        Private ReadOnly SchreibeTELRILINHellgruen As ClsSchreibeTELRILINHellgruen
        Private ReadOnly SchreibeTELRILINBlau As ClsSchreibeTELRILINBlau
        Private ReadOnly SchreibeTELRILINDunkelgruen As ClsSchreibeTELRILINDunkelgruen
        Private ReadOnly SchreibeStandardpart As ClsSchreibeStandardpart
        Private ReadOnly SchreibeTELRILIN_ZZDmisLike As ClsSchreibeDmisLikeTELRILIN
        ''' <summary>
        ''' Builds the five writers in order. If one constructor throws, a warning box is shown, the
        ''' writers after it are left Nothing, and the object is still returned.
        ''' </summary>
        Sub New()
            Const ConstProcName As String = "Sub New()"
            Dim Message As String = String.Format("{0} - {1}", ConstClassName, ConstProcName)
            Try
                SchreibeTELRILINHellgruen = New ClsSchreibeTELRILINHellgruen()
                SchreibeTELRILINBlau = New ClsSchreibeTELRILINBlau()
                SchreibeTELRILINDunkelgruen = New ClsSchreibeTELRILINDunkelgruen()
                SchreibeStandardpart = New ClsSchreibeStandardpart()
                SchreibeTELRILIN_ZZDmisLike = New ClsSchreibeDmisLikeTELRILIN()
            Catch ex As Exception
                MessageBox.Show(ex.Message, Message, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Sub
        ''' <summary>
        ''' This is a new way of writing Features: In the end the user should be able to decide on a company basis as to which writing
        ''' method/Messprinzip he/she should use when writing Features to PCDLRN!
        ''' </summary>
        Public Function InEinzelschritten(ByRef cmd As PCDLRN.Command, curCSVFeature As ClsCSVFeature, ByRef wCommandFeature As ClsCommandWrapper, AsyncBackgroundWorker As System.ComponentModel.BackgroundWorker) As Boolean
            ' Returns True only when, at the end, a command named like the feature exists in the
            ' part program. ByRef cmd and wCommandFeature let the caller continue after the last
            ' written command and receive a wrapper for the written feature.
            Const ConstProcName As String = "InEinzelschritten"
            Dim Message As String = String.Format("{0} - {1}", ConstClassName, ConstProcName)

            ' Default result; every path that does not reach the final presence check (exceptions,
            ' early exits) returns False.
            InEinzelschritten = False
            Try
                ' IMPORTANT: This is the first line of the code for writing Features to PCD!!!
                Dim partProgram As PP.Commands = cmd.Parent
                ' All later insertions follow cmd, so the caller's command fixes where the feature
                ' lands, unless the cursor is repositioned from settings below.
                partProgram.InsertionPointAfter(cmd)
                Dim Firma As ENUM_COMPANIES = curCSVFeature.Parent.CSVSettings.Firma

                ' An unsupported feature is recorded in the shared not-yet-supported list when
                ' that list exists, then rejected by throwing. The Catch below shows the text
                ' "IsSupportedFeature = False", two line breaks and the feature name, and the
                ' function returns False.
                If curCSVFeature.IsFeatureSupported = False Then
                    If Not m_CSVFeaturesToWrite Is Nothing Then
                        m_CSVFeaturesToWrite.allNotYetSupportedFeaturesAndOperations.Add(curCSVFeature)
                    End If
                    Throw New Exception(String.Format("{1}{0}{0}{2}", vbNewLine, "IsSupportedFeature = False", curCSVFeature.CSVFeatureName))
                End If

                Dim blnWriteFeature As Boolean = False
                ' The listed alignment and single-plane principles leave blnWriteFeature False.
                ' Every other principle, or the auto-feature flag below, sets it True, and only
                ' then is the vector flipped.
                Select Case curCSVFeature.EnumVWMP
                    Case ENUM_VWMP.Alignment_IntersectionPoint_LaserScanner,
                                ENUM_VWMP.AlignmentBuenzwischenDreiEbenen_AntastungFuehrung, _
                                ENUM_VWMP.Alignment_RadialTasten, _
                                ENUM_VWMP.Alignment_TranslatorischeAchse, _
                                ENUM_VWMP.Alignment_LinearSpiralgestastet, _
                                ENUM_VWMP.Alignment_TranslatorischeAchse_Empty, _
                                ENUM_VWMP.Alignment_BuenzwischenDreiEbenen_Spiralgestastet, _
                                ENUM_VWMP.Alignment_BuenzwischenDreiEbenen_Antastung, _
                                ENUM_VWMP.Einzel_Ebene_Potentialgefuehrt, _
                                ENUM_VWMP.Einzel_Ebene_Antastung, _
                                ENUM_VWMP.Einzel_Ebene_Spiralgestastet, _
                                ENUM_VWMP.Alignment_PlaneAndTransRotationsachse_Spiralgestastet, _
                                ENUM_VWMP.Alignment_BuenzwischenDreiEbenen_Antastung_Ausr, _
                                ENUM_VWMP.Alignment_TranslatorischeAchse_Antastung_Ausr, _
                                ENUM_VWMP.Einzel_Kreis_Winklig_Antastung_Ausr, _
                                ENUM_VWMP.Alignment_TranslatorischeAchse_BestFunkt_ZUKO, _
                                ENUM_VWMP.Alignment_BuenzwischenDreiEbenen_Spiralgestastet2, _
                                ENUM_VWMP.Alignment_TranslatorischeAchse_BestFunkt

                    Case Else
                        blnWriteFeature = True
                End Select

                If curCSVFeature.IsFeatureWrittenAsPCDAutoFeature = True Then
                    blnWriteFeature = True
                End If
                If blnWriteFeature = True Then
                    ' Negates the stored unflipped direction for writing. For example, IUnflipped
                    ' = 0, JUnflipped = 0, KUnflipped = 1 gives I, J, K = 0, 0, -1. The values are
                    ' restored after writing.
                    If curCSVFeature.IsMarkedForFlipVector = True Then
                        curCSVFeature.I = -curCSVFeature.IUnflipped
                        curCSVFeature.J = -curCSVFeature.JUnflipped
                        curCSVFeature.K = -curCSVFeature.KUnflipped
                    End If
                End If

                ' Prepares the shared DMIS-like writer for this feature and command before the
                ' avoidance move and the writers below use it.
                Schreibe_DMISLikeToPP.Initialize_GlobalObjects(curCSVFeature, cmd)
                ' Inserts the positioning move before the feature. Its counterpart after the
                ' feature is written near the end, once the feature and its dimensions are in
                ' place.
                ClsWriteFeaturesToPP.Write_AvoidanceMove(cmd, curCSVFeature, ENUM_AUTOMOVE.Position_Before_New_Feature)

                With curCSVFeature.Parent.CSVSettings
                    Dim blnCreateLocalDimensions As Boolean = .CreateDimensions
                    Dim blnWriteFeaturesInAGroup As Boolean = False
                    ' Writing in groups always forces dimensions and marks them to be written
                    ' directly after the feature, without repositioning the cursor for the trace
                    ' field.
                    If .IsWriteGroups = True Then
                        blnCreateLocalDimensions = True
                        blnWriteFeaturesInAGroup = True
                    End If

                    If Not (curCSVFeature.IppDmsFeature Is Nothing) Then
                        If .IsWriteGroups = True Then
                            blnCreateLocalDimensions = True
                            blnWriteFeaturesInAGroup = True
                        End If

                        ' Created before the presence check so that the dimension steps after the
                        ' jump label can still use it when writing the feature itself is skipped.
                        Dim objWriteCommandsFromFeature = New ClsWritePCDCommandsFromCSVFeature(curCSVFeature, AsyncBackgroundWorker)

                        If curCSVFeature.IsInReplaceByFeatureMode = False Then
                            ' Outside replace mode, a feature already present by name is not
                            ' written again. The jump skips the label, the feature and the wrapper
                            ' assignment, but dimensions are still added when enabled.
                            If VerifyIf.IsFeaturePresentInActivePP(.Firma, partProgram, curCSVFeature.CSVFeatureName, Nothing) = True Then GoTo ExitForWriteFeature
                        End If

                        ' The cursor is moved to the settings-defined feature position only when
                        ' neither replace mode nor group writing is active. In those two modes,
                        ' insertion continues right after cmd.
                        If (Not (curCSVFeature.IsInReplaceByFeatureMode) AndAlso Not (.IsWriteGroups)) Then
                            cmd = PositionCursor.BasedOnSettings(partProgram, curCSVFeature.Parent.CSVSettings, PositionCursor.ENUM_FOR.Feature)
                        End If
                        cmd = objWriteCommandsFromFeature.Schreibe_FeatureLabel(cmd)
                        cmd = objWriteCommandsFromFeature.Schreibe_FeatureComment(cmd)
                        ' A calculated element is built from referenced points: each operand's
                        ' first geometric reference uuid is looked up in the parent's IppDms
                        ' dictionary to get the point ID to measure.
                        If curCSVFeature.IppDmsFeature.IPESingle.CalculatedElement Then
                            Dim lstPointIDsToMeasure As New List(Of String)
                            Dim pointIDsDictionary As Dictionary(Of String, String) = curCSVFeature.Parent.IPPDMSFeaturesDictionary
                            ' FirstOrDefault yields Nothing when there is no nominal calculation.
                            ' The operand access below then throws, and the outer Catch reports it
                            ' with the feature name.
                            Dim calculation_ As Calculation = curCSVFeature.IppDmsFeature.IPESingle.Calculation_NominalElement.FirstOrDefault

                            ''Find all operands & their PointIDs...
                            Dim oOperands As Operand() = calculation_.Operand
                            If Not (oOperands Is Nothing) Then
                                For Each operand In oOperands
                                    ' First() throws when an operand has no geometric reference,
                                    ' which also ends in the outer Catch.
                                    Dim strIPP_IDOfReferencedPointID As String = operand.IPE_Geometric_ref.First().uuid
                                    Dim strPointIDToMeasure As String = String.Empty
                                    ' Operands whose uuid is not in the dictionary, or maps to an
                                    ' empty ID, are skipped. The list can therefore hold fewer IDs
                                    ' than there are operands; for example, three operands with
                                    ' one unmapped give two IDs.
                                    If pointIDsDictionary.TryGetValue(strIPP_IDOfReferencedPointID, strPointIDToMeasure) = True AndAlso
                                        Not String.IsNullOrEmpty(strPointIDToMeasure) Then
                                        lstPointIDsToMeasure.Add(strPointIDToMeasure)
                                    End If
                                Next
                            End If
                            ' Upper-casing makes the match case-insensitive, so "ipp_symmetry"
                            ' selects the same branch as "IPP_SYMMETRY".
                            Dim calculationOperation As String =
                                        curCSVFeature.IppDmsFeature.IPESingle.Calculation_NominalElement.FirstOrDefault.Operation.ToUpper

                            ' Three operations become constructed features of fixed object types
                            ' over the collected point IDs. IPP_LIESON and IPP_BEAM are written as
                            ' auto features, and any other operation stops with an exception.
                            Select Case calculationOperation
                                Case "MDM_FORMLINK"
                                    cmd = curCSVFeature.Schreibe.Feature.ConstFeature(cmd, CType(596, PP.OBTYPE), lstPointIDsToMeasure, curCSVFeature.ID)
                                Case "IPP_SYMMETRY"
                                    cmd = curCSVFeature.Schreibe.Feature.ConstFeature(cmd, CType(513, PP.OBTYPE), lstPointIDsToMeasure, curCSVFeature.ID)
                                Case "IPP_LIESON", "IPP_BEAM"
                                    cmd = objWriteCommandsFromFeature.Schreibe_AutoFeature(cmd)
                                Case "IPP_CONSTRUCT_IPE_LINE"
                                    cmd = curCSVFeature.Schreibe.Feature.ConstFeature(cmd, CType(541, PP.OBTYPE), lstPointIDsToMeasure, curCSVFeature.ID)

                                Case Else
                                    ' Breaks into an attached debugger before throwing; without a
                                    ' debugger, execution goes straight to the exception and the
                                    ' Catch message.
                                    If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
                                    Throw New Exception(String.Concat("This operation type is not yet supported: ", calculationOperation))

                            End Select
                        Else
                            ' A non-calculated feature that has an IPE line is written as a
                            ' generic line from the line's origin and main axis. All others fall
                            ' back to the auto feature.
                            Dim iLine As IppDmsNS.IPE_Line = curCSVFeature.IppDmsFeature.IPELine
                            If Not (iLine Is Nothing) Then
                                Dim pcdWayLine As New Common.Math.WAI.Line(New Common.Math.WAI.Point(iLine.Origin.x, iLine.Origin.y, iLine.Origin.z), New Vektor3(iLine.MainAxis.x, iLine.MainAxis.y, iLine.MainAxis.z))
                                ' The generic line is given a fixed length of 100 along the main
                                ' axis, starting at the origin.
                                pcdWayLine.Length = 100
                                cmd = pcdWayLine.WriteGenericLine(cmd, iLine.name)

                            Else
                                cmd = objWriteCommandsFromFeature.Schreibe_AutoFeature(cmd) ' Default function for writing all features as a PCDAutoFeature!
                            End If
                        End If
                        ' Hands the written command back to the caller with its parent list, index
                        ' and UID. When the presence jump was taken, wCommandFeature keeps
                        ' whatever the caller passed in.
                        wCommandFeature = New ClsCommandWrapper(cmd, partProgram, partProgram.IndexOf(cmd), New ClsUID(cmd))
ExitForWriteFeature:

                        ' Outside group mode the cursor moves to the settings-defined trace-field
                        ' position first. In group mode the trace field, comment and IppDms
                        ' dimension follow the feature directly.
                        If blnCreateLocalDimensions = True Then
                            If blnWriteFeaturesInAGroup = False Then
                                cmd = PositionCursor.BasedOnSettings(partProgram, curCSVFeature.Parent.CSVSettings, PositionCursor.ENUM_FOR.TraceField)
                            End If
                            cmd = objWriteCommandsFromFeature.Schreibe_Tracefield(cmd)
                            cmd = objWriteCommandsFromFeature.Schreibe_DimensionComment(cmd)
                            cmd = objWriteCommandsFromFeature.Schreibe_DimensionIppDMS(cmd)
                        End If
                    End If

                    ' Features without an IppDms description take one of two paths: strategy-based
                    ' writing for the three listed company values, or the general auto-feature
                    ' path below for every other company.
                    If (curCSVFeature.IppDmsFeature Is Nothing) Then

                        If (Firma = ENUM_COMPANIES.eVW Or Firma = ENUM_COMPANIES.eSEAT Or Firma = ENUM_COMPANIES.eSKODA) Then
                            ''VW - Gruppe - Messstrategie ermitteln.
                            ''Wird zu Vergleichszwecken immer benötigt:
                            Dim strMessstrategy As String = curCSVFeature.GetOriginalMessStrategyName

                            ' For the listed original strategy names, the strategy is replaced by
                            ' the one derived from the standard part and stored on MST. All later
                            ' Select Case blocks then match against the replaced name, not the
                            ' original.
                            Select Case strMessstrategy
                                Case "TELRILIN_CA", "TELRILIN_DG", "TELRILIN_EG", "TELRILIN_HA", "TELRILIN_IG", _
                                        "TELRILIN_CB", "TELRILIN_DH", "TELRILIN_EH", "TELRILIN_HB", "TELRILIN_IH", _
                                        "TELRILIN_CD", "TELRILIN_DI", "TELRILIN_EI", "TELRILIN_HD", "TELRILIN_II", _
                                        "TELRILIN_LA", "TELRILIN_LB", "TELRILIN_LC", "TELRILIN_LD", "TELRILIN_LE", "TELRILIN_LF", "TELRILIN_LG", _
                                        "TELRILIN_CO", "TELRILIN_CK", "TELRILIN_DK", "TELRILIN_EK", "TELRILIN_GK", "TELRILIN_HK", "TELRILIN_IK"
                                    strMessstrategy = curCSVFeature.Get_MessStrategyFromStandardPart
                                    curCSVFeature.MST.StrategyName = strMessstrategy
                            End Select


                            ' With a laser probe active, only the strategy names listed here are
                            ' written. Any other name shows a message and writes nothing, and the
                            ' final presence check then decides the result.
                            If VerifyIf.IsLaserProbeActive(cmd) = True Then
                                ''If the CSV - VWFeature is a Würfel-Kreis, then there is no difference between Laserstreifenerfassen and the default Messstrategie:
                                Select Case strMessstrategy
                                    Case "TELRILIN_AA", "TELRILIN_AC"
                                        Schreibe_DMISLikeToPP.Schreibe_AutoVectorFeature_WithACTLThickness(curCSVFeature, cmd, curCSVFeature.X, curCSVFeature.Y, curCSVFeature.Z, curCSVFeature.I, curCSVFeature.J, curCSVFeature.K, "<Current Alignment>", Nothing)
                                        ' Renaming the new command to the feature name lets the
                                        ' final presence check find it, and the quality criterion
                                        ' is attached to this renamed command.
                                        cmd.ID = curCSVFeature.CSVFeatureName
                                        Schreibe_DMISLikeToPP.Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, curCSVFeature, Nothing, CType(2, PP.ENUM_DIM_OUTPUTTYPE), Nothing)

                                    Case "TELRILIN_CA", "TELRILIN_HA"
                                        ClsSharedSchreibeFeature.Schreibe_FeatureWithIPDefaults(curCSVFeature, CType(270, PP.OBTYPE), cmd)
                                        Schreibe_DMISLikeToPP.Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, curCSVFeature, Nothing, CType(2, PP.ENUM_DIM_OUTPUTTYPE), Nothing)
                                    Case "TELRILIN_DG", "TELRILIN_IG"
                                        ClsSharedSchreibeFeature.Schreibe_FeatureWithIPDefaults(curCSVFeature, CType(273, PP.OBTYPE), cmd)
                                        Schreibe_DMISLikeToPP.Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, curCSVFeature, Nothing, CType(2, PP.ENUM_DIM_OUTPUTTYPE), Nothing)
                                    Case "TELRILIN_EG"
                                        ClsSharedSchreibeFeature.Schreibe_FeatureWithIPDefaults(curCSVFeature, CType(278, PP.OBTYPE), cmd)
                                        Schreibe_DMISLikeToPP.Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, curCSVFeature, Nothing, CType(2, PP.ENUM_DIM_OUTPUTTYPE), Nothing)
                                    Case "TELRILIN_GA"
                                        ClsSharedSchreibeFeature.Schreibe_FeatureWithIPDefaults(curCSVFeature, CType(280, PP.OBTYPE), cmd)
                                        Schreibe_DMISLikeToPP.Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, curCSVFeature, Nothing, CType(2, PP.ENUM_DIM_OUTPUTTYPE), Nothing)
                                    Case "TELRILIN_LD"
                                        ' A standard-part variable is written only when the
                                        ' feature has a standard part; the feature and its quality
                                        ' criterion are written in either case.
                                        If Not (curCSVFeature.Normteil Is Nothing) Then
                                            Schreibe_DMISLikeToPP.Schreibe_Variable_TELRILINStandardPart(cmd, curCSVFeature)
                                        End If
                                        ClsSharedSchreibeFeature.Schreibe_FeatureWithIPDefaults(curCSVFeature, CType(279, PP.OBTYPE), cmd)
                                        Schreibe_DMISLikeToPP.Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, curCSVFeature, Nothing, CType(2, PP.ENUM_DIM_OUTPUTTYPE), Nothing)
                                    Case "TELRILIN_LC"
                                        If Not (curCSVFeature.Normteil Is Nothing) Then
                                            Schreibe_DMISLikeToPP.Schreibe_Variable_TELRILINStandardPart(cmd, curCSVFeature)
                                        End If
                                        ClsSharedSchreibeFeature.Schreibe_FeatureWithIPDefaults(curCSVFeature, CType(275, PP.OBTYPE), cmd)
                                        Schreibe_DMISLikeToPP.Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, curCSVFeature, Nothing, CType(2, PP.ENUM_DIM_OUTPUTTYPE), Nothing)
                                    Case "TELRILIN_LE"
                                        If Not (curCSVFeature.Normteil Is Nothing) Then
                                            Schreibe_DMISLikeToPP.Schreibe_Variable_TELRILINStandardPart(cmd, curCSVFeature)
                                        End If
                                        ClsSharedSchreibeFeature.Schreibe_FeatureWithIPDefaults(curCSVFeature, CType(270, PP.OBTYPE), cmd)
                                        Schreibe_DMISLikeToPP.Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, curCSVFeature, Nothing, CType(2, PP.ENUM_DIM_OUTPUTTYPE), Nothing)
                                    Case "TELRILIN_ZZ"
                                        SchreibeTELRILIN_ZZDmisLike.SchreibeZZ(cmd, curCSVFeature)
                                    Case Else
                                        MessageBox.Show(String.Concat("Feature was not written: ", curCSVFeature.CSVFeatureName, vbNewLine, vbNewLine,
                                                                      "Laser feature extraction is not supported for Messprinzip: ", strMessstrategy), "Module_MessprinzipInEinzelschritten - InEinzelschritten()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                                End Select
                            Else
                                ' Without a laser probe, the auto-feature flag takes precedence
                                ' over the strategy name. Only when it is False does the strategy
                                ' select a writer.
                                If curCSVFeature.IsFeatureWrittenAsPCDAutoFeature = True Then
                                    Dim objWriteCommandsFromFeature = New ClsWritePCDCommandsFromCSVFeature(curCSVFeature, AsyncBackgroundWorker)
                                    cmd = objWriteCommandsFromFeature.Schreibe_AutoFeature(cmd)
                                    Schreibe_DMISLikeToPP.Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, curCSVFeature, Nothing, CType(2, PP.ENUM_DIM_OUTPUTTYPE), Nothing)
                                Else
                                    Select Case strMessstrategy
                                        Case "TELRILIN_CK", "TELRILIN_CD", "TELRILIN_DI", "TELRILIN_DK", "TELRILIN_GD", "TELRILIN_GK", "TELRILIN_II", "TELRILIN_HD", "TELRILIN_HK", "TELRILIN_EI", "TELRILIN_EK", "TELRILIN_IK"
                                            ' A False result from this writer, or from the
                                            ' light-green writer below, returns immediately with
                                            ' False. That skips the after-feature avoidance move
                                            ' and the vector restore.
                                            If SchreibeTELRILINBlau.Schreibe_TELRILIN_Blau(cmd, curCSVFeature, AsyncBackgroundWorker) = False Then
                                                InEinzelschritten = False
                                                Exit Function
                                            End If

                                        Case "TELRILIN_CB", "TELRILIN_DH", "TELRILIN_GB", "TELRILIN_IH", "TELRILIN_HB", "TELRILIN_EH"
                                            ' This writer's return value is not consulted here;
                                            ' success is judged only by the final presence check.
                                            SchreibeTELRILINDunkelgruen.Schreibe_TELRILIN_Dunkelgruen(cmd, curCSVFeature, AsyncBackgroundWorker)

                                        Case "TELRILIN_DG", "TELRILIN_EG", "TELRILIN_CA", "TELRILIN_GA", "TELRILIN_HA", "TELRILIN_IG", "TELRILIN_LE"
                                            If SchreibeTELRILINHellgruen.Schreibe_TELRILIN_Hellgruen(cmd, curCSVFeature, AsyncBackgroundWorker) = False Then
                                                InEinzelschritten = False
                                                Exit Function
                                            End If

                                        Case "TELRILIN_LD", "TELRILIN_LC", "TELRILIN_LB", "TELRILIN_LA", "TELRILIN_LF", "TELRILIN_LG"
                                            SchreibeStandardpart.Schreibe_TELRILIN_Standardpart(cmd, curCSVFeature)

                                        Case "TELRILIN_AA", "TELRILIN_AC"
                                            Schreibe_DMISLikeToPP.Schreibe_AutoVectorFeature_WithACTLThickness(curCSVFeature, cmd, curCSVFeature.X, curCSVFeature.Y, curCSVFeature.Z, curCSVFeature.I, curCSVFeature.J, curCSVFeature.K, "<Current Alignment>", Nothing)
                                            cmd.ID = curCSVFeature.CSVFeatureName
                                            Schreibe_DMISLikeToPP.Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, curCSVFeature, Nothing, CType(2, PP.ENUM_DIM_OUTPUTTYPE), Nothing)
                                        Case "TELRILIN_ZZ"
                                            SchreibeTELRILIN_ZZDmisLike.SchreibeZZ(cmd, curCSVFeature)
                                        Case "TELRILIN_CO"
                                            Dim objWriteCommandsFromFeature = New ClsWritePCDCommandsFromCSVFeature(curCSVFeature, AsyncBackgroundWorker)
                                            ' When a coordinate feature already exists outside
                                            ' replace mode, nothing new is written. The jump still
                                            ' sets the ID and quality criterion on cmd as it
                                            ' stands.
                                            If curCSVFeature.IsInReplaceByFeatureMode = False Then
                                                If VerifyIf.IsFeaturePresentInPP(partProgram, curCSVFeature.CSVFeatureName, Nothing) = True Then GoTo ExitCoord
                                            End If
                                            cmd = objWriteCommandsFromFeature.Schreibe_AutoFeature(cmd)
ExitCoord:
                                            cmd.ID = curCSVFeature.CSVFeatureName
                                            Schreibe_DMISLikeToPP.Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, curCSVFeature, Nothing, CType(2, PP.ENUM_DIM_OUTPUTTYPE), Nothing)

                                        Case "TELRILIN_HM"
                                            ClsSharedSchreibeFeature.Schreibe_TELRILIN_Hutmutter(cmd, curCSVFeature)
                                    End Select
                                End If
                            End If

                        Else
                            If Not (curCSVFeature.AlnAxis Is Nothing) Then
                                ' RPS alignment features get no local dimensions, even when
                                ' settings or group mode enabled them.
                                If curCSVFeature.AlnAxis.IsRPSFeature = True Then blnCreateLocalDimensions = False
                            End If

                            Dim objWriteCommandsFromFeature = New ClsWritePCDCommandsFromCSVFeature(curCSVFeature, AsyncBackgroundWorker)

                            ' The same duplicate rule as above applies: outside replace mode, a
                            ' feature already present by name skips label, comment and auto
                            ' feature but may still receive dimensions.
                            If curCSVFeature.IsInReplaceByFeatureMode = False Then
                                If VerifyIf.IsFeaturePresentInPP(partProgram, curCSVFeature.CSVFeatureName, Nothing) = True Then GoTo ExitageneralFeature
                            End If

                            If (Not (curCSVFeature.IsInReplaceByFeatureMode) AndAlso Not (.IsWriteGroups)) Then
                                cmd = PositionCursor.BasedOnSettings(partProgram, curCSVFeature.Parent.CSVSettings, PositionCursor.ENUM_FOR.Feature)
                            End If
                            cmd = objWriteCommandsFromFeature.Schreibe_FeatureLabel(cmd)

                            cmd = objWriteCommandsFromFeature.Schreibe_FeatureComment(cmd)
                            cmd = objWriteCommandsFromFeature.Schreibe_AutoFeature(cmd) ' Default function for writing all features as a PCDAutoFeature!
ExitageneralFeature:
                            ' Dimensions here also require a TG object; without one, none are
                            ' written for this feature, even in group mode.
                            If (blnCreateLocalDimensions = True AndAlso Not (curCSVFeature.TG Is Nothing)) Then
                                If blnWriteFeaturesInAGroup = False Then
                                    cmd = PositionCursor.BasedOnSettings(partProgram, curCSVFeature.Parent.CSVSettings, PositionCursor.ENUM_FOR.TraceField)
                                End If
                                cmd = objWriteCommandsFromFeature.Schreibe_Tracefield(cmd)
                                cmd = objWriteCommandsFromFeature.Schreibe_DimensionComment(cmd)
                                cmd = objWriteCommandsFromFeature.Schreibe_Dimension(cmd)
                            End If
                        End If

                    End If



                End With

                ' Closes the bracket opened by the move before the feature, inserting after the
                ' last command returned by the writers.
                ClsWriteFeaturesToPP.Write_AvoidanceMove(cmd, curCSVFeature, ENUM_AUTOMOVE.Position_After_New_Feature)

                ' Copies the unflipped values back whether or not the flip above was applied, so
                ' the feature's direction is the same as before the call.
                If curCSVFeature.IsMarkedForFlipVector = True Then
                    ''Restore modified coordinates:
                    curCSVFeature.I = curCSVFeature.IUnflipped
                    curCSVFeature.J = curCSVFeature.JUnflipped
                    curCSVFeature.K = curCSVFeature.KUnflipped
                End If
                ' The verdict comes from a name lookup in the part program rather than from the
                ' writers' return values. An already present feature therefore also returns True.
                If VerifyIf.IsFeaturePresentInPP(partProgram, curCSVFeature.CSVFeatureName, Nothing) = True Then
                    InEinzelschritten = True
                    Exit Function
                Else
                    MessageBox.Show("Feature was not written: " & curCSVFeature.CSVFeatureName, Message, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Catch ex As Exception
                ' Any exception, including the deliberate ones for unsupported features and
                ' operations, is shown with the feature name, and the function returns False.
                MessageBox.Show(String.Concat(ex.Message, vbNewLine, vbNewLine, curCSVFeature.CSVFeatureName), Message, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Function
    End Class
End Namespace
