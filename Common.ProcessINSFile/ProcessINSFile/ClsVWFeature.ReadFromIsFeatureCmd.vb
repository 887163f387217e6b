' Reads a measurement feature's nominal, target and vector data from a part-program command into a
' ClsVWFeature, and picks the source by the kind of feature. Toolkit commands go to a reader
' chosen by the measuring-strategy name, and that reader's feature usually replaces the caller's
' reference. Fides features take their values from their CSV record. All other commands are read
' through GetData calls, with the coordinate system set by the change-manager alignment and the
' update case. The caller's ByRef point wrappers are filled in place, eight local wrappers are
' released in a Finally block, and errors are shown in a modal message box rather than rethrown.
Option Strict Off
Option Explicit On

Imports System.Math
Imports Common.CommonEnumerations
Imports System.Windows
Imports Common.PCDWrapper
Imports Common.SerializableCommentClasses
Imports Common.LocalizationObsolete
Imports Common.ClsReadFidesCSV
Imports Interop.PCDLRN
Imports Common.ProcessThePPCommands
Imports System.Runtime


Namespace ProcessINSFile

    Partial Public Class ClsVWFeature
        Inherits ClsVWFeatureBase
        Implements IVWFeature


        ''' <summary>
        ''' Fills VW_Feature from Cmd and reports results through the ByRef feature, the four ByRef
        ''' wrappers and the CSV feature's flags. It returns True only when a non-toolkit Fides
        ''' feature is read. A Nothing Cmd, a caught exception and every other completed path all
        ''' end at the final Return of False, so a False result does not by itself mean the read
        ''' failed. The ByRef wrappers belong to the caller and are filled but never released here.
        ''' UpdateCase is consulted only on the non-toolkit path.
        ''' </summary>
        Public Function Read_VWFeatureFromIsFeatureCmd(ByVal CSVFeature As ClsCSVFeature,
                                                       ByRef VW_Feature As ClsVWFeature,
                                                       ByRef i_TargXYZ_ReadFormFeature As ClsPCDPointDataWrapper,
                                                       ByRef i_TheoXYZ_ReadFormFeature As ClsPCDPointDataWrapper,
                                                       ByRef i_TheoIJK_ReadFormFeature As ClsPCDPointDataWrapper,
                                                       ByRef i_RprtIJK_ReadFormFeature As ClsPCDPointDataWrapper,
                                                       ByVal Cmd As PCDLRN.Command,
                                                       ByVal UpdateCase As ENUM_UPDATE_CASE) As Boolean
            ' Returned by every path except the Fides early return, including the path that
            ' continues after the Catch.
            Dim ConstFunctionREturnValueOnError As Boolean = False
            ' Despite its name this value is never returned; it is only the caption of the error
            ' message box in the Catch, made of the class name and the method name.
            Dim FunctionReturnValue As String = String.Format("{0} - {1}()", ConstClassName, "Read_VWFeatureFromIsFeatureCmd")

            ' Any exception is caught below and shown to the user, and the method then returns
            ' False. This includes an exception from the inner block, which first passes through
            ' its Finally so the scratch wrappers are released.
            Try

                Dim PointSearchFeatureComment As String
                ' The strategy name selects the reader for a toolkit command. It may be Nothing,
                ' in which case the toolkit branch tries the CSV feature of the operation instead.
                PointSearchFeatureComment = CSVFeature.GetMessStrategyName()

                ' With no command, nothing is read, no wrappers are allocated, and the method goes
                ' straight to the final Return of False.
                If Not Cmd Is Nothing Then
                    Dim tmpCommand As ClsCommandWrapper
                    ' Cmd may already be a ClsCommandWrapper; otherwise a new wrapper is built
                    ' around it, with Nothing as the second argument, so that Parent and Uid are
                    ' available below.
                    tmpCommand = TryCast(Cmd, ClsCommandWrapper)
                    If tmpCommand Is Nothing Then
                        tmpCommand = New ClsCommandWrapper(Cmd, Nothing)
                    End If

                    Dim CmdS As PCDLRN.Commands
                    ' CmdS is the collection that holds Cmd. Its Parent gives the part program for
                    ' the access toggle, and its CurrentAlignment is read afterwards.
                    CmdS = tmpCommand.Parent

                    tmpCommand.Uid.FindCommandAndPositionCursorBehindIt()

                    ' These scratch wrappers live for this call only and are released at the end
                    ' of every path.
                    Dim i_TheoIJK_ReadFormFeature_AlignFeat As New ClsPCDPointDataWrapper
                    Dim i_TargXYZ_ReadFormFeature_AlignFeat As New ClsPCDPointDataWrapper
                    Dim i_TargXYZ_ReadFormFeature_GeomFeat As New ClsPCDPointDataWrapper
                    Dim i_TheoIJK_ReadFormFeature_GeomFeat As New ClsPCDPointDataWrapper
                    Dim i_RprtIJK_Form_Feature As New ClsPCDPointDataWrapper
                    Dim i_RprtIJK_ReadFormFeature_GeomFeat As New ClsPCDPointDataWrapper
                    Dim i_SlotVectorTheo As New ClsPCDPointDataWrapper
                    Dim i_SlotVectorTarg As New ClsPCDPointDataWrapper
                    ' This inner Try exists so that the Finally releases the eight local wrappers
                    ' on every exit, including the early Return True of the Fides branch and any
                    ' exception.
                    Try

                    Dim P As PCDLRN.PartProgram
                    P = CmdS.Parent
                    ' Called once per read, before either branch touches the command or writes to
                    ' the feature.
                    tmpCommand.ToggleArmEnvironmentToGrantReadWriteAccess(P)


                    Dim ActiveAlignmentCommandId As Integer
                    ActiveAlignmentCommandId = CmdS.CurrentAlignment.ID

                    ' Toolkit commands are read by a strategy-specific class. All other commands
                    ' are read field by field from the feature command in the Else branch, where
                    ' the Fides and non-Fides cases split again.
                    If VW_Feature.IsToolkitCommand Then
                        'Hole neuen Type und update die entsprechende Eigenschaften für den VW_Feature

                        If PointSearchFeatureComment Is Nothing Then
                            ' Fallback when the CSV feature has no strategy name of its own: the
                            ' name comes from the CSV feature of its operation, and each link is
                            ' checked for Nothing. If that name is also missing, the variable
                            ' stays Nothing, matches none of the literal names below, and ends in
                            ' Case Else.
                            If CSVFeature.OPR IsNot Nothing Then
                                If CSVFeature.OPR.GetCSVFeature IsNot Nothing Then
                                    PointSearchFeatureComment = CSVFeature.OPR.GetCSVFeature.GetMessStrategyName
                                End If
                            End If
                        End If
                        ' Written to the object VW_Feature refers to at this moment. Most cases
                        ' below then point VW_Feature at the reader's own feature object, and the
                        ' caller receives that new object through ByRef.
                        VW_Feature.RMeas.Type = Cmd.GetToolkitData("RMEASTYPE")
                        ' Each matching group builds its reader with CSVSettings, reads Cmd into
                        ' it and then, except the contour-point group, replaces VW_Feature with
                        ' the reader's Feature. Several groups pass the reader to its own read
                        ' method as the target object.
                        Select Case PointSearchFeatureComment
                            Case "TELRILIN_AA", "TELRILIN_AC"
                                Dim VWPoint As New VW_Point(CSVSettings)

                                VWPoint.Read_FromCommand_VWPointFeature(Cmd)
                                VW_Feature = VWPoint.Feature
                                ' Flipping negates only the nominal IJK of the newly read feature;
                                ' nominal XYZ and all target values stay as read. For example,
                                ' THEO IJK (0, 0, 1) becomes (0, 0, -1).
                                If CSVFeature.IsMarkedForFlipVector Then
                                    VW_Feature.THEO.I = VW_Feature.THEO.I * -1
                                    VW_Feature.THEO.J = VW_Feature.THEO.J * -1
                                    VW_Feature.THEO.K = VW_Feature.THEO.K * -1
                                End If
                            Case "TELRILIN_CA", "TELRILIN_CD", "TELRILIN_HA", "TELRILIN_HD" 'Circle, Hole, Slot, Block-Profil
                                Dim VWCA As New VW_CA(CSVSettings)
                                VWCA.Read_FromCommand_VWHoleFeature(Cmd, VWCA)

                                VW_Feature = VWCA.Feature
                                If CSVFeature.IsMarkedForFlipVector Then
                                    VW_Feature.THEO.I = VW_Feature.THEO.I * -1
                                    VW_Feature.THEO.J = VW_Feature.THEO.J * -1
                                    VW_Feature.THEO.K = VW_Feature.THEO.K * -1
                                End If
                            Case "TELRILIN_CB", "TELRILIN_HB"
                                Dim VWCB As New VW_CB(CSVSettings)
                                VWCB.Read_FromCommand_VWHoleFeature(Cmd, VWCB)

                                VW_Feature = VWCB.Feature
                                If CSVFeature.IsMarkedForFlipVector Then
                                    VW_Feature.THEO.I = VW_Feature.THEO.I * -1
                                    VW_Feature.THEO.J = VW_Feature.THEO.J * -1
                                    VW_Feature.THEO.K = VW_Feature.THEO.K * -1
                                End If
                            Case "TELRILIN_DG", "TELRILIN_DH", "TELRILIN_DI", "TELRILIN_EG", "TELRILIN_EH",
                                  "TELRILIN_EI", "TELRILIN_IG", "TELRILIN_IH", "TELRILIN_II" 'Dachkante, Flächenprofil
                                Dim VWDG As New VW_DG(CSVSettings)
                                VWDG.Read_VWDGFeature(Cmd)
                                VW_Feature = VWDG.Feature
                                If CSVFeature.IsMarkedForFlipVector Then
                                    VW_Feature.THEO.I = VW_Feature.THEO.I * -1
                                    VW_Feature.THEO.J = VW_Feature.THEO.J * -1
                                    VW_Feature.THEO.K = VW_Feature.THEO.K * -1
                                End If
                            Case "TELRILIN_GA", "TELRILIN_GB", "TELRILIN_GD" 'Gap - gegenüber X,Y,Z bei IS-Messkopf Ebene
                                Dim VWGA As New VW_GA(CSVSettings)
                                VWGA.Read_FromCommand_VWHoleFeature(Cmd, VWGA)

                                VW_Feature = VWGA.Feature
                                If CSVFeature.IsMarkedForFlipVector Then
                                    VW_Feature.THEO.I = VW_Feature.THEO.I * -1
                                    VW_Feature.THEO.J = VW_Feature.THEO.J * -1
                                    VW_Feature.THEO.K = VW_Feature.THEO.K * -1
                                End If
                            Case "TELRILIN_BA",
                                  "TELRILIN_BK",
                                  "TELRILIN_BD",
                                  "TELRILIN_BF",
                                  "TELRILIN_BH",
                                  "TELRILIN_BM",
                                  "TELRILIN_BN",
                                  "TELRILIN_BP"
                                ' This reader is built from the strategy name rather than
                                ' CSVSettings, and its result is not assigned to VW_Feature. For
                                ' this group the caller therefore keeps the feature it passed in,
                                ' with only RMeas.Type updated and no vector flip applied.
                                Dim VWContourPoint As New VWContourPoint(PointSearchFeatureComment, Nothing)

                                VWContourPoint.Read_VWContourPoint_FromCommand(Cmd)
                            Case "TELRILIN_LA",
                                 "TELRILIN_LB",
                                 "TELRILIN_LC",
                                 "TELRILIN_LD",
                                 "TELRILIN_LE",
                                 "TELRILIN_LF",
                                 "TELRILIN_LG"

                                Dim VWStandardPart As New ClsVWStandardPart(CSVSettings)

                                VWStandardPart.Read_FromCommand_VWStandardpart(Cmd, VWStandardPart)

                                VW_Feature = VWStandardPart.Feature
                                If CSVFeature.IsMarkedForFlipVector Then
                                    VW_Feature.THEO.I = VW_Feature.THEO.I * -1
                                    VW_Feature.THEO.J = VW_Feature.THEO.J * -1
                                    VW_Feature.THEO.K = VW_Feature.THEO.K * -1
                                End If
                                ' Only this group and Case Else write a trace line naming the
                                ' strategy.
                                Trace.WriteLine("Module_ReadFromFeature - Read_VWFeatureFromIsFeatureCmd() - " & PointSearchFeatureComment)

                            Case Else
                                Trace.WriteLine("Module_ReadFromFeature - Read_VWFeatureFromIsFeatureCmd() - " & PointSearchFeatureComment)
                                ' An unsupported or missing strategy name shows a modal warning
                                ' and processing continues. VW_Feature stays the caller's object,
                                ' and the method still reaches the Fides check below and the final
                                ' Return of False.
                                MessageBox.Show("Not yet supported: " & PointSearchFeatureComment, "Module_ReadFromFeature - Read_VWFeatureFromIsFeatureCmd()", MessageBoxButton.OK,
                                                   MessageBoxImage.Exclamation)
                        End Select

                    Else

                        ' Places the insertion point after Cmd. The same call is repeated in the
                        ' non-Fides path after the slot values are read.
                        Cmd.Parent.InsertionPointAfter(Cmd)

                        ' Fides features take their nominal position, nominal vector, slot vector
                        ' and both variables from the CSV record rather than from the command.
                        ' Only the report vector and surface vector are read from the command.
                        If VW_Feature.IsFidesFeature Then

                            ' Each CSV string is converted with GetDoubleFromString. I1, J1 and K1
                            ' fill the nominal slot vector, while I, J and K fill the nominal
                            ' vector.
                            VW_Feature.Var1 = GetDoubleFromString(VW_Feature.CSVFidesFeature.Var1)
                            VW_Feature.Var2 = GetDoubleFromString(VW_Feature.CSVFidesFeature.Var2)

                            VW_Feature.THEO.X = GetDoubleFromString(VW_Feature.CSVFidesFeature.X)
                            VW_Feature.THEO.Y = GetDoubleFromString(VW_Feature.CSVFidesFeature.Y)
                            VW_Feature.THEO.Z = GetDoubleFromString(VW_Feature.CSVFidesFeature.Z)
                            VW_Feature.THEO.I = GetDoubleFromString(VW_Feature.CSVFidesFeature.I)
                            VW_Feature.THEO.J = GetDoubleFromString(VW_Feature.CSVFidesFeature.J)
                            VW_Feature.THEO.K = GetDoubleFromString(VW_Feature.CSVFidesFeature.K)

                            VW_Feature.SlotVectorTheo.I = GetDoubleFromString(VW_Feature.CSVFidesFeature.I1)
                            VW_Feature.SlotVectorTheo.J = GetDoubleFromString(VW_Feature.CSVFidesFeature.J1)
                            VW_Feature.SlotVectorTheo.K = GetDoubleFromString(VW_Feature.CSVFidesFeature.K1)

                            ' When flipping is requested, the target is the nominal point moved
                            ' along the nominal vector by CSVFeature.Thick. For example, THEO
                            ' (100, 50, 0) with IJK (0, 0, 1) and Thick 2 gives TARG (100, 50, 2).
                            ' Otherwise the target equals the nominal. Unlike the toolkit branch,
                            ' the IJK itself is not negated here.
                            If CSVFeature.IsMarkedForFlipVector Then
                                VW_Feature.TARG.X = VW_Feature.THEO.X + CSVFeature.Thick * VW_Feature.THEO.I
                                VW_Feature.TARG.Y = VW_Feature.THEO.Y + CSVFeature.Thick * VW_Feature.THEO.J
                                VW_Feature.TARG.Z = VW_Feature.THEO.Z + CSVFeature.Thick * VW_Feature.THEO.K
                            Else
                                VW_Feature.TARG.X = VW_Feature.THEO.X
                                VW_Feature.TARG.Y = VW_Feature.THEO.Y
                                VW_Feature.TARG.Z = VW_Feature.THEO.Z
                            End If

                            ' Reads type 36 into the caller's report wrapper and then type 1 into
                            ' the caller's nominal-IJK wrapper, both with dataset 2 and
                            ' coordinate-system code 13. Only the IJK of each result is copied
                            ' onto the feature, and the caller still sees the full wrappers
                            ' afterwards.
                            VW_Feature.WPCDFeatCmd.GetData(i_RprtIJK_ReadFormFeature, CType(36, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))
                            VW_Feature.ReportVector.I = i_RprtIJK_ReadFormFeature.I
                            VW_Feature.ReportVector.J = i_RprtIJK_ReadFormFeature.J
                            VW_Feature.ReportVector.K = i_RprtIJK_ReadFormFeature.K

                            VW_Feature.WPCDFeatCmd.GetData(i_TheoIJK_ReadFormFeature, CType(1, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))
                            VW_Feature.SurfaceVector.I = i_TheoIJK_ReadFormFeature.I
                            VW_Feature.SurfaceVector.J = i_TheoIJK_ReadFormFeature.J
                            VW_Feature.SurfaceVector.K = i_TheoIJK_ReadFormFeature.K

                            ' Returning here skips the Lanromex report-vector step below. That step
                            ' is therefore reached only by toolkit features that are also Fides
                            ' features.
                            Return True
                        End If

                        ' Non-Fides path: two reads into local wrappers, of which only the X
                        ' components are used, becoming Var1 and Var2.
                        VW_Feature.WPCDFeatCmd.GetData(i_SlotVectorTheo, CType(6, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "",
                                              CType(0, PCDLRN.ENUM_PLANE_TYPE))

                        VW_Feature.WPCDFeatCmd.GetData(i_SlotVectorTarg, CType(14, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS),
                                            "", CType(0, PCDLRN.ENUM_PLANE_TYPE))


                        VW_Feature.Var1 = i_SlotVectorTheo.X
                        VW_Feature.Var2 = i_SlotVectorTarg.X

                        If UpdateCase = ENUM_UPDATE_CASE.IsLDUndAlleAnderenStandardparts Then
                            'Case 2: Bei Updates von LDs und Standardteile: 
                            ' Setzen: Wert des VarBox[6] des Bohrbild-Formelements mit dem Wert Nennflankenspiel 
                            ' (FIDES Attribut: Flankenspiel - SOLLFLANKENSPIEL), 
                            ' weil dieser Wert aus den Frontviews übernommen wurde
                            If Not VW_Feature.PCDAutoFeatCmd Is Nothing Then
                                ' Replaces the Var1 just read from the slot-theo wrapper; Var2
                                ' keeps its read value. Without an auto-feature command, Var1
                                ' stays as read even in this update case.
                                VW_Feature.Var1 = VW_Feature.PCDAutoFeatCmd.TheoDiam
                            End If
                        End If
                        Cmd.Parent.InsertionPointAfter(Cmd)
                        ' Die-Sets werden zwischen den Allignments "verloren" -> Hier sollte eine globale Lösung gefunden werden
                        ' derzeitiger Polymienfix:
                        Dim AC As PCDLRN.Command
                        AC = Cmd.Parent.CurrentAlignment.AlignmentCommand

                        ' Thickness is copied only for command type 613; for any other type
                        ' ActlThickness keeps its previous value.
                        Select Case VW_Feature.PCDCmd.Type
                            Case CType(613, PCDLRN.OBTYPE)
                                VW_Feature.ActlThickness = VW_Feature.WPCDFeatCmd.Thickness
                        End Select

                        ' Without a change-manager alignment command, the ten reads use
                        ' coordinate-system code 13 and the CSV feature is flagged as updated in
                        ' CAD coordinates. With one, the same ten reads use code 5 and the flag is
                        ' cleared. The two lists differ only in that argument, so an edit to one
                        ' must be made to the other and to the update-case block below.
                        If VW_Feature.ChangeManagerAlignmentCommand Is Nothing Then

                            ' Each wrapper receives one data type. Targ-named wrappers use dataset
                            ' 27 and Theo-named ones dataset 2. The same wrappers are later copied
                            ' into TARG, THEO and the slot, surface and report vectors.
                            VW_Feature.WPCDFeatCmd.GetData(i_TargXYZ_ReadFormFeature, CType(0, PCDLRN.FDATA_TYPES), CType(27, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS),
                                                  "", CType(0, PCDLRN.ENUM_PLANE_TYPE))
                            VW_Feature.WPCDFeatCmd.GetData(i_TheoXYZ_ReadFormFeature, CType(0, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET),
                                                  CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))
                            VW_Feature.WPCDFeatCmd.GetData(i_TheoIJK_ReadFormFeature, CType(1, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET),
                                                  CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))
                            VW_Feature.WPCDFeatCmd.GetData(i_TargXYZ_ReadFormFeature_GeomFeat, CType(1, PCDLRN.FDATA_TYPES), CType(27, PCDLRN.FDATA_DATASET),
                                                  CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))

                            VW_Feature.WPCDFeatCmd.GetData(i_TheoIJK_ReadFormFeature_AlignFeat, CType(2002, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS),
                                                  "", CType(0, PCDLRN.ENUM_PLANE_TYPE))
                            VW_Feature.WPCDFeatCmd.GetData(i_TargXYZ_ReadFormFeature_AlignFeat, CType(2002, PCDLRN.FDATA_TYPES), CType(27, PCDLRN.FDATA_DATASET),
                                                  CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))

                            VW_Feature.WPCDFeatCmd.GetData(i_RprtIJK_ReadFormFeature, CType(36, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "",
                                                  CType(0, PCDLRN.ENUM_PLANE_TYPE))

                            VW_Feature.WPCDFeatCmd.GetData(i_TheoIJK_ReadFormFeature_GeomFeat, CType(19, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "",
                                                  CType(0, PCDLRN.ENUM_PLANE_TYPE))

                            VW_Feature.WPCDFeatCmd.GetData(i_RprtIJK_Form_Feature, CType(19, PCDLRN.FDATA_TYPES), CType(27, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "",
                                                  CType(0, PCDLRN.ENUM_PLANE_TYPE))

                            VW_Feature.WPCDFeatCmd.GetData(i_RprtIJK_ReadFormFeature_GeomFeat, CType(38, PCDLRN.FDATA_TYPES), CType(27, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "",
                                                  CType(0, PCDLRN.ENUM_PLANE_TYPE))
                            CSVFeature.IsUpdateInCADCoordinates = True
                        Else
                            VW_Feature.WPCDFeatCmd.GetData(i_TargXYZ_ReadFormFeature, CType(0, PCDLRN.FDATA_TYPES), CType(27, PCDLRN.FDATA_DATASET), CType(5, PCDLRN.FDATA_COORDSYS),
                                                  "", CType(0, PCDLRN.ENUM_PLANE_TYPE))
                            VW_Feature.WPCDFeatCmd.GetData(i_TheoXYZ_ReadFormFeature, CType(0, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET),
                                                          CType(5, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))
                            VW_Feature.WPCDFeatCmd.GetData(i_TheoIJK_ReadFormFeature, CType(1, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET),
                                                          CType(5, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))
                            VW_Feature.WPCDFeatCmd.GetData(i_TargXYZ_ReadFormFeature_GeomFeat, CType(1, PCDLRN.FDATA_TYPES), CType(27, PCDLRN.FDATA_DATASET),
                                                          CType(5, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))

                            VW_Feature.WPCDFeatCmd.GetData(i_TheoIJK_ReadFormFeature_AlignFeat, CType(2002, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(5, PCDLRN.FDATA_COORDSYS),
                                                  "", CType(0, PCDLRN.ENUM_PLANE_TYPE))
                            VW_Feature.WPCDFeatCmd.GetData(i_TargXYZ_ReadFormFeature_AlignFeat, CType(2002, PCDLRN.FDATA_TYPES), CType(27, PCDLRN.FDATA_DATASET),
                                                  CType(5, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))

                            VW_Feature.WPCDFeatCmd.GetData(i_RprtIJK_ReadFormFeature, CType(36, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(5, PCDLRN.FDATA_COORDSYS), "",
                                                  CType(0, PCDLRN.ENUM_PLANE_TYPE))

                            VW_Feature.WPCDFeatCmd.GetData(i_TheoIJK_ReadFormFeature_GeomFeat, CType(19, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(5, PCDLRN.FDATA_COORDSYS), "",
                                                  CType(0, PCDLRN.ENUM_PLANE_TYPE))

                            VW_Feature.WPCDFeatCmd.GetData(i_RprtIJK_Form_Feature, CType(19, PCDLRN.FDATA_TYPES), CType(27, PCDLRN.FDATA_DATASET), CType(5, PCDLRN.FDATA_COORDSYS), "",
                                                  CType(0, PCDLRN.ENUM_PLANE_TYPE))

                            VW_Feature.WPCDFeatCmd.GetData(i_RprtIJK_ReadFormFeature_GeomFeat, CType(38, PCDLRN.FDATA_TYPES), CType(27, PCDLRN.FDATA_DATASET), CType(5, PCDLRN.FDATA_COORDSYS), "",
                                                  CType(0, PCDLRN.ENUM_PLANE_TYPE))

                            CSVFeature.IsUpdateInCADCoordinates = False
                        End If



                        'weil nur dort alignmentCommand null bleit
                        'falls dort was nicht funktioniert, einfach auskommentieren, später behandeln wir ChangeManagerAlignmentCommand dann richtig.
                        Dim H = New Math.WAI.Point(i_TargXYZ_ReadFormFeature)

                        ActiveAlignmentCommandId = CmdS.CurrentAlignment.ID

                        ' For these update cases, the ten reads are repeated, and their results
                        ' and the CAD flag replace those of the block above. The auto, DCC
                        ' contact-vector-point and laser cases use code 13, and IsLC uses code 5.
                        ' IsToolkit, and any case not listed, keeps what the change-manager test
                        ' chose.
                        Select Case UpdateCase
                            Case ENUM_UPDATE_CASE.IsAutoFeatureByUser, ENUM_UPDATE_CASE.IsCmdIsDCCFeature_CONTACT_VECTOR_POINT_FEATURE, ENUM_UPDATE_CASE.IsLaserFeatureByUser
                                VW_Feature.WPCDFeatCmd.GetData(i_TargXYZ_ReadFormFeature, CType(0, PCDLRN.FDATA_TYPES), CType(27, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "",
                                                     CType(0, PCDLRN.ENUM_PLANE_TYPE))
                                VW_Feature.WPCDFeatCmd.GetData(i_TheoXYZ_ReadFormFeature, CType(0, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "",
                                                             CType(0, PCDLRN.ENUM_PLANE_TYPE))
                                VW_Feature.WPCDFeatCmd.GetData(i_TheoIJK_ReadFormFeature, CType(1, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "",
                                                            CType(0, PCDLRN.ENUM_PLANE_TYPE))
                                VW_Feature.WPCDFeatCmd.GetData(i_TargXYZ_ReadFormFeature_GeomFeat, CType(1, PCDLRN.FDATA_TYPES), CType(27, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "",
                                                            CType(0, PCDLRN.ENUM_PLANE_TYPE))

                                VW_Feature.WPCDFeatCmd.GetData(i_TheoIJK_ReadFormFeature_AlignFeat, CType(2002, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS),
                                                     "", CType(0, PCDLRN.ENUM_PLANE_TYPE))
                                VW_Feature.WPCDFeatCmd.GetData(i_TargXYZ_ReadFormFeature_AlignFeat, CType(2002, PCDLRN.FDATA_TYPES), CType(27, PCDLRN.FDATA_DATASET),
                                                     CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))

                                VW_Feature.WPCDFeatCmd.GetData(i_RprtIJK_ReadFormFeature, CType(36, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "",
                                                     CType(0, PCDLRN.ENUM_PLANE_TYPE))

                                VW_Feature.WPCDFeatCmd.GetData(i_TheoIJK_ReadFormFeature_GeomFeat, CType(19, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "",
                                                     CType(0, PCDLRN.ENUM_PLANE_TYPE))

                                VW_Feature.WPCDFeatCmd.GetData(i_RprtIJK_Form_Feature, CType(19, PCDLRN.FDATA_TYPES), CType(27, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "",
                                                     CType(0, PCDLRN.ENUM_PLANE_TYPE))

                                VW_Feature.WPCDFeatCmd.GetData(i_RprtIJK_ReadFormFeature_GeomFeat, CType(38, PCDLRN.FDATA_TYPES), CType(27, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS),
                                                     "",
                                                     CType(0, PCDLRN.ENUM_PLANE_TYPE))
                                CSVFeature.IsUpdateInCADCoordinates = True
                            Case ENUM_UPDATE_CASE.IsToolkit
                                'do nothing
                            Case ENUM_UPDATE_CASE.IsLC
                                ' IsLC repeats the change-manager Else list: code 5 for every
                                ' read, and the CAD flag cleared.
                                VW_Feature.WPCDFeatCmd.GetData(i_TargXYZ_ReadFormFeature, CType(0, PCDLRN.FDATA_TYPES), CType(27, PCDLRN.FDATA_DATASET), CType(5, PCDLRN.FDATA_COORDSYS), "",
                                                     CType(0, PCDLRN.ENUM_PLANE_TYPE))
                                VW_Feature.WPCDFeatCmd.GetData(i_TheoXYZ_ReadFormFeature, CType(0, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(5, PCDLRN.FDATA_COORDSYS), "",
                                                             CType(0, PCDLRN.ENUM_PLANE_TYPE))
                                VW_Feature.WPCDFeatCmd.GetData(i_TheoIJK_ReadFormFeature, CType(1, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(5, PCDLRN.FDATA_COORDSYS),
                                                            "", CType(0, PCDLRN.ENUM_PLANE_TYPE))
                                VW_Feature.WPCDFeatCmd.GetData(i_TargXYZ_ReadFormFeature_GeomFeat, CType(1, PCDLRN.FDATA_TYPES), CType(27, PCDLRN.FDATA_DATASET), CType(5, PCDLRN.FDATA_COORDSYS),
                                                            "", CType(0, PCDLRN.ENUM_PLANE_TYPE))


                                VW_Feature.WPCDFeatCmd.GetData(i_TheoIJK_ReadFormFeature_AlignFeat, CType(2002, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(5, PCDLRN.FDATA_COORDSYS),
                                                     "", CType(0, PCDLRN.ENUM_PLANE_TYPE))
                                VW_Feature.WPCDFeatCmd.GetData(i_TargXYZ_ReadFormFeature_AlignFeat, CType(2002, PCDLRN.FDATA_TYPES), CType(27, PCDLRN.FDATA_DATASET),
                                                     CType(5, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))

                                VW_Feature.WPCDFeatCmd.GetData(i_RprtIJK_ReadFormFeature, CType(36, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(5, PCDLRN.FDATA_COORDSYS), "",
                                                     CType(0, PCDLRN.ENUM_PLANE_TYPE))

                                VW_Feature.WPCDFeatCmd.GetData(i_TheoIJK_ReadFormFeature_GeomFeat, CType(19, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(5, PCDLRN.FDATA_COORDSYS), "",
                                                     CType(0, PCDLRN.ENUM_PLANE_TYPE))

                                VW_Feature.WPCDFeatCmd.GetData(i_RprtIJK_Form_Feature, CType(19, PCDLRN.FDATA_TYPES), CType(27, PCDLRN.FDATA_DATASET), CType(5, PCDLRN.FDATA_COORDSYS), "",
                                                     CType(0, PCDLRN.ENUM_PLANE_TYPE))

                                VW_Feature.WPCDFeatCmd.GetData(i_RprtIJK_ReadFormFeature_GeomFeat, CType(38, PCDLRN.FDATA_TYPES), CType(27, PCDLRN.FDATA_DATASET), CType(5, PCDLRN.FDATA_COORDSYS), "",
                                                     CType(0, PCDLRN.ENUM_PLANE_TYPE))

                                CSVFeature.IsUpdateInCADCoordinates = False
                        End Select

                        H = New Math.WAI.Point(i_TargXYZ_ReadFormFeature)

                        ' For command type 597, the target position is taken from the nominal XYZ
                        ' instead of the dataset 27 read; every other type uses the target read.
                        If Cmd.Type = CType(597, PCDLRN.OBTYPE) Then
                            VW_Feature.TARG.X = i_TheoXYZ_ReadFormFeature.X
                            VW_Feature.TARG.Y = i_TheoXYZ_ReadFormFeature.Y
                            VW_Feature.TARG.Z = i_TheoXYZ_ReadFormFeature.Z
                        Else
                            VW_Feature.TARG.X = i_TargXYZ_ReadFormFeature.X
                            VW_Feature.TARG.Y = i_TargXYZ_ReadFormFeature.Y
                            VW_Feature.TARG.Z = i_TargXYZ_ReadFormFeature.Z
                        End If
                        ' Nominal point and vector come from the Theo wrappers, and the target
                        ' vector comes from the type 1 / dataset 27 read, in whichever coordinate
                        ' system the blocks above chose last.
                        VW_Feature.THEO.X = i_TheoXYZ_ReadFormFeature.X
                        VW_Feature.THEO.Y = i_TheoXYZ_ReadFormFeature.Y
                        VW_Feature.THEO.Z = i_TheoXYZ_ReadFormFeature.Z
                        VW_Feature.THEO.I = i_TheoIJK_ReadFormFeature.I
                        VW_Feature.THEO.J = i_TheoIJK_ReadFormFeature.J
                        VW_Feature.THEO.K = i_TheoIJK_ReadFormFeature.K

                        VW_Feature.TARG.I = i_TargXYZ_ReadFormFeature_GeomFeat.I
                        VW_Feature.TARG.J = i_TargXYZ_ReadFormFeature_GeomFeat.J
                        VW_Feature.TARG.K = i_TargXYZ_ReadFormFeature_GeomFeat.K

                        ' Moves the insertion point after the feature's own command,
                        ' VW_Feature.PCDCmd, rather than after Cmd.
                        CmdS.InsertionPointAfter(VW_Feature.PCDCmd)
                        ' Slot vectors come from the type 2002 reads (nominal and target), and
                        ' surface vectors from the type 19 reads. The surface report vector comes
                        ' from the type 38 / dataset 27 read; each is wrapped in a new oIJK built
                        ' from the local wrapper.
                        VW_Feature.SlotVectorTheo = New oIJK(i_TheoIJK_ReadFormFeature_AlignFeat) 'vector wie eingemessen
                        VW_Feature.SlotVectorTarg = New oIJK(i_TargXYZ_ReadFormFeature_AlignFeat)
                        VW_Feature.SurfaceVectorTheo = New oIJK(i_TheoIJK_ReadFormFeature_GeomFeat) 'vector wie eingemessen
                        VW_Feature.SurfaceVectorTarg = New oIJK(i_RprtIJK_Form_Feature)
                        VW_Feature.SurfaceReportVector = New oIJK(i_RprtIJK_ReadFormFeature_GeomFeat)

                        ' DCC and laser features report along the type 36 vector read above. Any
                        ' other command reports along its nominal vector; for example, a command
                        ' that is neither, with nominal IJK (0, 1, 0), gets ReportVector (0, 1,
                        ' 0).
                        If Cmd.IsDCCFeature OrElse VerifyIf.IsLaserFeature(Cmd) Then
                            VW_Feature.ReportVector.I = i_RprtIJK_ReadFormFeature.I
                            VW_Feature.ReportVector.J = i_RprtIJK_ReadFormFeature.J
                            VW_Feature.ReportVector.K = i_RprtIJK_ReadFormFeature.K


                        Else
                            VW_Feature.ReportVector.I = i_TheoIJK_ReadFormFeature.I
                            VW_Feature.ReportVector.J = i_TheoIJK_ReadFormFeature.J
                            VW_Feature.ReportVector.K = i_TheoIJK_ReadFormFeature.K

                        End If


                        ' Each ID is read with its own field code and the index of its axis (0 for
                        ' X, 1 for Y, 2 for Z).
                        VW_Feature.RMeas.IDX = Cmd.GetText(CType(524, PCDLRN.ENUM_FIELD_TYPES), 0)
                        VW_Feature.RMeas.IDY = Cmd.GetText(CType(525, PCDLRN.ENUM_FIELD_TYPES), 1)
                        VW_Feature.RMeas.IDZ = Cmd.GetText(CType(526, PCDLRN.ENUM_FIELD_TYPES), 2)

                    End If


                    ' Here IsFidesFeature is tested on the feature VW_Feature refers to now, which
                    ' in the toolkit branch may be the reader's replacement object. Measuring
                    ' tasks A and W take the report vector from the feature's command, and every
                    ' other task uses SurfaceVector.
                    If VW_Feature.IsFidesFeature Then
                        Select Case CSVFeature.LanromexIDAttributes.MeasuringTask
                            Case "A", "W"
                                CSVFeature.ReportVectorSoll = CSVFeature.GetReportVectorFromCommandForLanromex(VW_Feature.PCDCmd)
                            Case Else
                                CSVFeature.ReportVectorSoll = VW_Feature.SurfaceVector
                        End Select
                    End If

                    Finally
                    ' Only the eight local wrappers are released. The four ByRef wrappers stay
                    ' with the caller, who can still read the values filled in here.
                    i_TheoIJK_ReadFormFeature_AlignFeat.FinalReleasePointDataComObject()
                    i_TargXYZ_ReadFormFeature_AlignFeat.FinalReleasePointDataComObject()
                    i_TargXYZ_ReadFormFeature_GeomFeat.FinalReleasePointDataComObject()
                    i_TheoIJK_ReadFormFeature_GeomFeat.FinalReleasePointDataComObject()
                    i_RprtIJK_Form_Feature.FinalReleasePointDataComObject()
                    i_RprtIJK_ReadFormFeature_GeomFeat.FinalReleasePointDataComObject()
                    i_SlotVectorTheo.FinalReleasePointDataComObject()
                    i_SlotVectorTarg.FinalReleasePointDataComObject()
                    End Try
                End If
            Catch ex As Exception
                ' The error is shown in a modal dialog captioned with the class and method name
                ' and is not rethrown; execution then continues to the Return of False.
                MessageBox.Show(ex.Message, FunctionReturnValue, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return ConstFunctionREturnValueOnError
        End Function

    End Class
End Namespace
