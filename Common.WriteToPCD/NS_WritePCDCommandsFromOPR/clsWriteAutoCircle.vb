' Turns one CSV feature into a new PCDLRN feature command that is inserted right after a given
' command. The constructor stores the feature. ElementstiftNorralor reads that feature, or for a
' cap sphere its first pin element, and adds a command whose type depends on whether a laser probe
' is active. It then fills the command with vectors, optional values, IPD defaults, the nominal
' point and the arm assignment. On failure the added command is removed and the caller's reference
' is restored, so the caller gets either a finished command or Nothing.
Imports Common.Math
Imports PCDLRN

Imports Common.ProcessIPDFile
Imports Common.ProcessINSFile.ProcessINSFile.oNORRALORAttributes
Imports Common.WriteToPCD.WriteFeaturesToPP

Namespace NS_WritePCDCommandsFromOPR

    ''' <summary>
    ''' Each instance works on one CSV feature, and every call to ElementstiftNorralor adds a new
    ''' command built from that feature.
    ''' </summary>
    Public Class clsWriteAutoCircle

#Region "constructors"
        ''' <summary>Pflicht Konstruktor</summary>
        Public Sub New(ByVal curCSVFeature As ProcessINSFile.ProcessINSFile.ClsCSVFeature)

            ' Only stores the reference, and the feature is not checked here; a Nothing feature or
            ' parent fails later inside ElementstiftNorralor's catch block.
            Try
                _CSVFeature = curCSVFeature

            Catch ex As Exception
                Dim sSource As String = String.Format("{0} - Sub New()", "clsWritePlane")
                MessageBox.Show(ex.Message, sSource, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub
#End Region

#Region "Properties"

        ''' <summary>
        ''' Supplies the element type, the pin collection and the parent's IPD defaults that
        ''' ElementstiftNorralor reads.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _CSVFeature As ProcessINSFile.ProcessINSFile.ClsCSVFeature
        Public Property CSVFeature() As ProcessINSFile.ProcessINSFile.ClsCSVFeature
            Get
                Return Me._CSVFeature
            End Get
            Set(ByVal value As ProcessINSFile.ProcessINSFile.ClsCSVFeature)
                Me._CSVFeature = value
            End Set
        End Property

        Private _CurrentAlignment As PCDLRN.AlignCmnd
        Public Property CurrentAlignment() As PCDLRN.AlignCmnd
            Get
                Return Me._CurrentAlignment
            End Get
            Set(ByVal value As PCDLRN.AlignCmnd)
                Me._CurrentAlignment = value
            End Set
        End Property
#End Region

        ''' <summary>
        ''' Elementstift #
        ''' </summary>
        Public Function ElementstiftNorralor(ByRef Cmd As PCDLRN.Command) As PCDLRN.Command
            ' Stays Nothing unless every step below succeeds, so any exception or unknown element
            ' type makes the method return Nothing.
            Dim oRet As PCDLRN.Command = Nothing
            Dim sSource As String = String.Format("{0} - {1}", "oMove", "ElementstiftNorralor")
            ' Kept so the ByRef Cmd can be set back to the caller's command after a failure.
            Dim oOrigCmd As PCDLRN.Command = Cmd
            Try
                Dim oCommands As PCDLRN.Commands = Cmd.Parent
                Dim oPointData As PCDLRN.PointData = CreateObject("PCDLRN.PointData", "")
                Dim oPDTarget As PCDLRN.PointData = CreateObject("PCDLRN.PointData", "")
                Dim oPDCenter As PCDLRN.PointData = CreateObject("PCDLRN.PointData", "")
                Dim oPDAngle As PCDLRN.PointData = CreateObject("PCDLRN.PointData", "")
                ' Reading this needs CSVFeature and its Parent to be set; otherwise the exception
                ' lands in the catch before any command is added.
                Dim oIPDDefaults As ProcessIPDFile.ProcessIPDFile.IPDDefaults = Me.CSVFeature.Parent.IPDDefaults

                ' Makes the Add below place the new command directly after Cmd.
                oCommands.InsertionPointAfter(Cmd)
                ' Takes the text before the first colon, e.g. "A1:XY" gives "A1", and an ID
                ' without a colon is used whole; every positional PutData below passes this name.
                Dim sAlignmentName As String = Cmd.Parent.CurrentAlignment.ID.Split(":"c)(0)

                ' Cmd is ByRef, so from here on the caller's variable refers to the new command.
                ' When Nothing is returned below, the new command is removed and Cmd is restored.
                If ProcessINSFile.ProcessINSFile.VerifyIf.IsLaserProbeActive(Cmd) Then
                    Cmd = oCommands.Add(CType(270, PCDLRN.OBTYPE), True)
                Else
                    Cmd = oCommands.Add(CType(612, PCDLRN.OBTYPE), True)
                End If
                Dim oCSVFeature As ProcessINSFile.ProcessINSFile.ClsCSVFeature = Nothing
                ' A cap sphere takes its data from the first pin element, and an empty pin
                ' collection ends in the catch block. A circle uses its own data, and any other
                ' type removes the added command again and returns Nothing.
                Select Case Me.CSVFeature.NorralorAttributes.Formelementtyp
                    Case ENUM_FORMELEMENTTYP.CapSphere
                        Dim CSVElementstift As ProcessINSFile.ProcessINSFile.ClsCSVFeature = Me.CSVFeature.NorralorAttributes.ElementstiftCollection(0).GetCSVFeature
                        oCSVFeature = CSVElementstift
                    Case ENUM_FORMELEMENTTYP.Circle
                        oCSVFeature = Me.CSVFeature
                End Select
                If oCSVFeature Is Nothing Then
                    Cmd.Remove()
                    Cmd = oOrigCmd
                    Return Nothing
                End If
                ' For a cap sphere the new command is named after the pin element, not after the
                ' sphere feature.
                Cmd.ID = oCSVFeature.CSVFeatureName
                Dim sInspectionPlan As String = String.Empty
                If Not String.IsNullOrEmpty(sInspectionPlan) Then
                    Cmd.PutText(sInspectionPlan, CType(524, ENUM_FIELD_TYPES), 0)
                    Cmd.PutText(sInspectionPlan, CType(525, ENUM_FIELD_TYPES), 0)
                    Cmd.PutText(sInspectionPlan, CType(526, ENUM_FIELD_TYPES), 0)
                End If

                Dim oFC2 As FeatCmd = Cmd.FeatureCommand

                ' The target holds the flipped I,J,K vector, while the center holds the unflipped
                ' one.
                oPDTarget.XYZ(CDbl(oCSVFeature.I), CDbl(oCSVFeature.J), CDbl(oCSVFeature.K))
                oPDCenter.XYZ(CDbl(oCSVFeature.IUnflipped), CDbl(oCSVFeature.JUnflipped), CDbl(oCSVFeature.KUnflipped))
                oFC2.PutData(oPDTarget, CType(1, FDATA_TYPES), CType(100, FDATA_DATASET), CType(13, FDATA_COORDSYS), sAlignmentName, CType(0, ENUM_PLANE_TYPE))
                oFC2.PutData(oPDCenter, CType(36, FDATA_TYPES), CType(100, FDATA_DATASET), CType(13, FDATA_COORDSYS), sAlignmentName, CType(0, ENUM_PLANE_TYPE))

                oFC2.PutData(oPDTarget, CType(43, FDATA_TYPES), CType(100, FDATA_DATASET), CType(13, FDATA_COORDSYS), sAlignmentName, CType(0, ENUM_PLANE_TYPE))
                oFC2.PutData(oPDTarget, CType(33, FDATA_TYPES), CType(100, FDATA_DATASET), CType(13, FDATA_COORDSYS), sAlignmentName, CType(0, ENUM_PLANE_TYPE))
                oFC2.PutData(oPDTarget, CType(31, FDATA_TYPES), CType(100, FDATA_DATASET), CType(13, FDATA_COORDSYS), sAlignmentName, CType(0, ENUM_PLANE_TYPE))

                ' The axis is derived from the target vector before that vector is replaced by the
                ' unit axis below.
                Dim TestVektor3AxisType As Math.WAI.Vektor3 = New Math.WAI.Vektor3(oPDTarget.I, oPDTarget.J, oPDTarget.K)
                Dim oRes As PCDLRN.ENUM_AXIS_TYPE = Math.WAI.Vektor3.GetPCDLevelAxisForVW(TestVektor3AxisType, False)
                ' Maps the axis result to a unit vector: 1 or 4 gives (0,1,0), 2 or 5 gives
                ' (0,0,1), and 0 or 3 gives (1,0,0); any other result leaves the I,J,K vector in
                ' place.
                Select Case oRes
                    Case CType(1, PCDLRN.ENUM_AXIS_TYPE), CType(4, PCDLRN.ENUM_AXIS_TYPE)
                        oPDTarget.XYZ(0, 1, 0)
                    Case CType(2, PCDLRN.ENUM_AXIS_TYPE), CType(5, PCDLRN.ENUM_AXIS_TYPE)
                        oPDTarget.XYZ(0, 0, 1)
                    Case CType(0, PCDLRN.ENUM_AXIS_TYPE), CType(3, PCDLRN.ENUM_AXIS_TYPE)
                        oPDTarget.XYZ(1, 0, 0)
                End Select
                oFC2.PutData(oPDTarget, CType(29, FDATA_TYPES), CType(100, FDATA_DATASET), CType(13, FDATA_COORDSYS), sAlignmentName, CType(0, ENUM_PLANE_TYPE))

                ' Var2 and Var1 are each written only when present, as the X of a point with no
                ' alignment name; text that CDbl cannot convert throws and ends in the catch.
                If Not String.IsNullOrEmpty(oCSVFeature.Var2) Then
                    Dim value As Double = CDbl(oCSVFeature.Var2)
                    oPDAngle.XYZ(value, 0, 0)
                    oFC2.PutData(oPDAngle, CType(14, FDATA_TYPES), CType(100, FDATA_DATASET), CType(13, FDATA_COORDSYS), "", CType(0, ENUM_PLANE_TYPE))
                End If
                If Not String.IsNullOrEmpty(oCSVFeature.Var1) Then
                    oPDAngle.XYZ(CDbl(oCSVFeature.Var1), 0, 0)
                    oFC2.PutData(oPDAngle, CType(6, FDATA_TYPES), CType(100, FDATA_DATASET), CType(13, FDATA_COORDSYS), "", CType(0, ENUM_PLANE_TYPE))
                End If

                ' Matches the same two type codes chosen at the Add above, so the laser or the
                ' auto-circle defaults fit the command that was created.
                If oIPDDefaults IsNot Nothing Then
                    Select Case Cmd.Type
                        Case CType(270, OBTYPE)
                            oIPDDefaults.DefLaserCircle.Write_Defaults(Cmd)
                        Case CType(612, OBTYPE)
                            oIPDDefaults.DefAutoCircle.Write_Defaults(Cmd)
                    End Select
                End If
                ' Set after the defaults are written, so these two values win if the defaults also
                ' set them.
                oFC2.StartAngle = 0
                oFC2.DCCFindNomsMode = False
                Cmd.ReDraw()

                Schreibe_DMISLikeToPP.GetCurrentTheoProbeRad(Cmd)

                ' The nominal position is written last, after the vectors, defaults and probe
                ' radius are in place.
                oPointData.XYZ(CDbl(oCSVFeature.X), CDbl(oCSVFeature.Y), CDbl(oCSVFeature.Z))
                If oCSVFeature.IsMarkedForFlipVector = True Then
                    oFC2.PutData(oPointData, CType(0, FDATA_TYPES), CType(100, FDATA_DATASET), CType(13, FDATA_COORDSYS), sAlignmentName, CType(0, ENUM_PLANE_TYPE))
                Else
                    ' Datasets 2 and 3 must hold the point before the target computation, because
                    ' that computation reads it back from oFC2; its result goes to dataset 27, and
                    ' dataset 3 is then written with the CSV point again.
                    oFC2.PutData(oPointData, CType(0, FDATA_TYPES), CType(2, FDATA_DATASET), CType(13, FDATA_COORDSYS), sAlignmentName, CType(0, ENUM_PLANE_TYPE))
                    oFC2.PutData(oPointData, CType(0, FDATA_TYPES), CType(3, FDATA_DATASET), CType(13, FDATA_COORDSYS), sAlignmentName, CType(0, ENUM_PLANE_TYPE))
                    Dim oPointDataRet As PCDLRN.PointData = Math.WAI.Compute.TargetCoordinatesForFromFeatureCommand(oFC2)
                    Dim oPointXYZ As New Math.WAI.Point(oPointDataRet)
                    oFC2.PutData(oPointXYZ.ToPCDPointData, CType(0, FDATA_TYPES), CType(27, FDATA_DATASET), CType(13, FDATA_COORDSYS), sAlignmentName, CType(0, ENUM_PLANE_TYPE))
                    oFC2.PutData(oPointData, CType(0, FDATA_TYPES), CType(3, FDATA_DATASET), CType(13, FDATA_COORDSYS), sAlignmentName, CType(0, ENUM_PLANE_TYPE))
                End If
                Schreibe_DMISLikeToPP.Sub_AssignArm(Cmd, oCSVFeature.ArmAssignment, False)
                Cmd.ReDraw()
                ' Moves the insertion point past the new command, so the caller's next insert
                ' lands after it.
                oCommands.InsertionPointAfter(Cmd)

                oRet = Cmd
                Trace.WriteLine(sSource & " :" & Cmd.ID)
            Catch ex As Exception
                ' The command is removed only if it was added; an exception before the Add leaves
                ' Cmd as the original, so nothing is removed.
                If Cmd IsNot oOrigCmd AndAlso Cmd IsNot Nothing Then Cmd.Remove()
                Cmd = oOrigCmd
                MessageBox.Show(ex.Message & vbCrLf & vbCrLf & Me.CSVFeature.CSVFeatureName, sSource, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

            Return oRet
        End Function

        ''' <summary>
        ''' Adds 4 to axis values 0 to 5, e.g. 3 gives 7, and returns 0 for any other value.
        ''' </summary>
        Private Function GetToggleIndexFromAxisType(ByVal _AxisType As PCDLRN.ENUM_AXIS_TYPE) As Integer
            Dim toggleIndex As Integer = 0
            Try
                Select Case _AxisType
                    Case CType(0, PCDLRN.ENUM_AXIS_TYPE)
                        toggleIndex = 4
                    Case CType(1, PCDLRN.ENUM_AXIS_TYPE)
                        toggleIndex = 5
                    Case CType(2, PCDLRN.ENUM_AXIS_TYPE)
                        toggleIndex = 6
                    Case CType(3, PCDLRN.ENUM_AXIS_TYPE)
                        toggleIndex = 7
                    Case CType(4, PCDLRN.ENUM_AXIS_TYPE)
                        toggleIndex = 8
                    Case CType(5, PCDLRN.ENUM_AXIS_TYPE)
                        toggleIndex = 9
                End Select
            Catch ex As Exception
                MessageBox.Show(ex.Message, "GetToggleIndexFromAxisType", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Return toggleIndex
        End Function

    End Class

End Namespace
