' Converts one hole-type feature between three forms: a PCDLRN command's toolkit data, a CSV row
' object (ClsCSVFeature), and an MST line in an exported CSV file. Read_VWDGFeature and
' Read_FromCommand_VWHoleFeature pull the stored values from an existing command into the
' properties and copy the key ones into the inherited Feature object. Create_FromCSVFeature fills
' the same properties from a CSV row. Write_VWDGFeature then adds a new command, tags it in VWMP
' and hands over to Update_VWHoleFeature, which pushes the flagged values back and recomputes.
' Only the nine TELRILIN_DG…TELRILIN_II strategies are accepted, and the base-class Feature, MP
' and CSVSettings carry state between these steps.
Imports CommonOBVIVEX
Imports System.IO
Imports System.Xml.Serialization
Imports System.Windows
Imports Common.PCDWrapper
Imports Common.CommonEnumerations
Imports Common.BasisKlassen
Imports Common.Math
Imports Common.Helper
Imports Common.ProcessThePPCommands
Imports Common.SerializableCommentClasses
Imports Common.ProcessIPDFile
Imports Common.ProcessINSFile.ProcessINSFile.VW_DG_T1

Namespace ProcessINSFile
    ''' <summary>
    ''' Mit Publik Member angepasst
    ''' </summary>
    ''' <remarks></remarks>
    Public Class VW_DG
        Inherits VW_HOLE

#Region "Properties"
        ''' <summary>
        ''' Set by Read_VWDGFeature from the command being read; Convert_ToCSVFeature passes it on
        ''' to the CSV feature it builds.
        ''' </summary>
        Private _WrappedCmd As ClsCommandWrapper
        Public Property WrappedCmd() As ClsCommandWrapper
            Get
                Return _WrappedCmd
            End Get
            Set(ByVal value As ClsCommandWrapper)
                _WrappedCmd = value
            End Set
        End Property

        ''' <summary>
        ''' Filled from the toolkit key "CreationGUID" by both read methods; Write_VWDGFeature adds
        ''' its command with m_sCreationGUID, not with this property.
        ''' </summary>
        Protected _CreationGUID As String
        <XmlElement(ElementName:="MyCreationGUID")> _
        Public Property CreationGUID() As String
            Get
                Return _CreationGUID
            End Get
            Set(ByVal value As String)
                _CreationGUID = value
            End Set
        End Property

        ''' <summary>
        ''' Created at construction because the read methods assign I, J and K into the existing
        ''' instance rather than replacing it.
        ''' </summary>
        Protected _TheoAxisVector As New oIJK
        Public Property TheoAxisVector() As oIJK
            Get
                Return _TheoAxisVector
            End Get
            Set(ByVal value As oIJK)
                _TheoAxisVector = value
            End Set
        End Property
        ''' <summary>
        ''' Create_FromCSVFeature gives it the same I1/J1/K1 values as TheoAxisVector, but as a
        ''' separate instance.
        ''' </summary>
        Protected _MeasAxisVector As New oIJK
        Public Property MeasAxisVector() As oIJK
            Get
                Return _MeasAxisVector
            End Get
            Set(ByVal value As oIJK)
                _MeasAxisVector = value
            End Set
        End Property

        ''' <summary>
        ''' Read only from the "TheoPinVector.*" toolkit keys in Read_FromCommand_VWHoleFeature, or
        ''' from I2/J2/K2 of a CSV row; Read_VWDGFeature leaves it untouched.
        ''' </summary>
        Protected _TheoPlaneVector As New oIJK
        Public Property TheoPlaneVector() As oIJK
            Get
                Return _TheoPlaneVector
            End Get
            Set(ByVal value As oIJK)
                _TheoPlaneVector = value
            End Set
        End Property
        ''' <summary>
        ''' Filled alongside TheoPlaneVector, from the "MeasPinVector.*" keys or from the same
        ''' I2/J2/K2 values.
        ''' </summary>
        Protected _MeasPlaneVector As New oIJK
        Public Property MeasPlaneVector() As oIJK
            Get
                Return _MeasPlaneVector
            End Get
            Set(ByVal value As oIJK)
                _MeasPlaneVector = value
            End Set
        End Property


        '29.06.09-Zum Rohteil----------------------------------------------

        Protected _TheoLength As Double
        <XmlElement(ElementName:="TheoLength")> _
        Public Property TheoLength() As Double
            Get
                Return _TheoLength
            End Get
            Set(ByVal value As Double)
                _TheoLength = value
            End Set
        End Property

        ''' <summary>
        ''' Stored in the command under "MeasLength"; Update_VWHoleFeature writes it back only when
        ''' the VAR2 change flag is set.
        ''' </summary>
        Protected _MeasLength As Double
        <XmlElement(ElementName:="MeasLength")> _
        Public Property MeasLength() As Double
            Get
                Return _MeasLength
            End Get
            Set(ByVal value As Double)
                _MeasLength = value
            End Set
        End Property

        ''' <summary>
        ''' The width lives in the command under the keys "TheoDiameter" and "MeasDiameter", so a
        ''' width and a diameter share one slot.
        ''' </summary>
        Protected _TheoWidth As Double
        <XmlElement(ElementName:="TheoWidth")> _
        Public Property TheoWidth() As Double
            Get
                Return _TheoWidth
            End Get
            Set(ByVal value As Double)
                ' Every path that assigns TheoWidth (both read methods and Create_FromCSVFeature)
                ' therefore also updates the inherited SmallestDimension.
                SmallestDimension = value
                _TheoWidth = value
            End Set
        End Property

        ''' <summary>
        ''' Unlike TheoWidth, setting this leaves SmallestDimension alone.
        ''' </summary>
        Protected _MeasWidth As Double
        <XmlElement(ElementName:="MeasWidth")> _
        Public Property MeasWidth() As Double
            Get
                Return _MeasWidth
            End Get
            Set(ByVal value As Double)
                _MeasWidth = value
            End Set
        End Property

#End Region
        ''' <summary>
        ''' The settings go to the base class; XMLPostFix from them is later appended to the VWMP
        ''' name, and Create_FromCSVFeature hands them to Feature.
        ''' </summary>
        Public Sub New(CSVSettings As oCSVSettings)
            MyBase.New(CSVSettings)
        End Sub

#Region "Functions"
#Region "Read_FromCommand()_ProcessInsertFile, neu lesen nach Xml-Serialization"
        ''' <summary>
        ''' Reads every toolkit value of an existing command into this object and returns True only
        ''' if no step throws. After an exception the fields read so far keep their new values and
        ''' the rest keep their old ones.
        ''' </summary>
        Public Function Read_VWDGFeature(ByVal cmd As PCDLRN.Command) As Boolean
            Dim tmpBool As Boolean = False
            Dim lUidLo, lUidHi As Integer
            Try
                ' Keeps the command so that Convert_ToCSVFeature can attach it to the CSV row.
                WrappedCmd = New ClsCommandWrapper(cmd, Nothing)
                Me.ID = cmd.ID

                CreationGUID = cmd.GetToolkitData("CreationGUID")
                ' GetUniqueID fills both halves through its ByRef arguments, and they are then
                ' copied into UID.
                cmd.GetUniqueID(lUidHi, lUidLo)
                UID.Hi = lUidHi
                UID.Lo = lUidLo
                'Abstrahierung 11.11.2021
                Me.Feature = ClsVWFeature.Read_VWFeature("", cmd, Me)

                ' MP is the value Write_ToCSVFile later cuts with Substring(2, 2) to recover the
                ' strategy letters.
                Me.MP = cmd.GetToolkitData("VWMP")

                '29.06.09- Zum Rohteil----------------------------------------------
                TheoWidth = cmd.GetToolkitData("TheoDiameter")
                MeasWidth = cmd.GetToolkitData("MeasDiameter")
                TheoLength = cmd.GetToolkitData("TheoLength")
                MeasLength = cmd.GetToolkitData("MeasLength")

                ' Components are written one by one into the existing vector instance.
                TheoAxisVector.I = cmd.GetToolkitData("TheoAxisVector.X")
                TheoAxisVector.J = cmd.GetToolkitData("TheoAxisVector.Y")
                TheoAxisVector.K = cmd.GetToolkitData("TheoAxisVector.Z")

                MeasAxisVector.I = cmd.GetToolkitData("MeasAxisVector.X")
                MeasAxisVector.J = cmd.GetToolkitData("MeasAxisVector.Y")
                MeasAxisVector.K = cmd.GetToolkitData("MeasAxisVector.Z")

                ' One reference-feature ID per axis direction, each read from its own toolkit key.
                RMeas.IDX = cmd.GetToolkitData("RmeasFeatureXUI")

                RMeas.IDY = cmd.GetToolkitData("RmeasFeatureYUI")
                RMeas.IDZ = cmd.GetToolkitData("RmeasFeatureZUI")

                ActlThickness = cmd.GetToolkitData("ActlThickness")
                ' Converted through CDbl first so that stored text with a decimal part, such as
                ' "1.0", still yields an integer.
                ThicknessToggle = CInt(CDbl(cmd.GetToolkitData("ThicknessToggle")))

                HOLE_Search = CType(CInt(CDbl(cmd.GetToolkitData("HOLE_Search"))), oCSVSettings.ENUM_SUCHLAUF)
                HOLE_CheckStamped = cmd.GetToolkitData("HOLE_CheckStamped")
                HOLE_CheckDistanceStamped = cmd.GetToolkitData("HOLE_CheckDistanceStamped")
                HOLE_ShowErrorMessageIfNotStamped = cmd.GetToolkitData("HOLE_ShowErrorMessageIfNotStamped")
                SafeDistance = cmd.GetToolkitData("SafeDistance")
                LongDepth = cmd.GetToolkitData("LongDepth")
                ShortDepth = cmd.GetToolkitData("ShortDepth")
                LongSpacer = cmd.GetToolkitData("LongSpacer")
                ShortSpacer = cmd.GetToolkitData("ShortSpacer")

                ' Unlike its neighbours, this value passes through Read_DoubleValueFromTKCommand
                ' rather than an implicit conversion.
                DistanceFromCorner = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("DistanceFromCorner"))

                ' Feature was just created by Read_VWFeature; these copies keep it in step. Short
                ' depth maps to TELRILIN_OFFSET_PROBING_PT and short spacer to TELRILIN_DIST_PLANE_PT, the
                ' same pairing used by Create_FromCSVFeature and the CSV export.
                Feature.Var1 = TheoWidth
                Feature.Var2 = TheoLength
                Feature.ActlThickness = ActlThickness
                Feature.ThicknessToggle = ThicknessToggle
                Feature.TELRILIN_OFFSET_PROBING_PT = ShortDepth
                Feature.TELRILIN_DIST_PLANE_PT = ShortSpacer
                Feature.DistanceFromCorner = DistanceFromCorner


                ' Reached only when every read and copy above succeeded.
                tmpBool = True
            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, "Read_VWDGFeature", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return tmpBool
        End Function
#End Region

#Region "Update_VWHoleFeature()"
        ''' <summary>
        ''' Runs the base update first, then writes the values whose change flags are set and clears
        ''' each flag after writing it, so a second call does not write them again. For an
        ''' unsupported strategy, Exit Try skips Compute, ReDraw and Write_ACTL and the method
        ''' returns False, but any VAR1 values written before the Select stay in the command.
        ''' </summary>
        Public Overrides Function Update_VWHoleFeature(ByRef cmd As PCDLRN.Command,
            ByRef CSVFeature As ClsCSVFeature) As Boolean
            Dim tmpBool As Boolean = False
            Try
                MyBase.Update_VWHoleFeature(cmd, CSVFeature)

                Dim sMST As String = CSVFeature.GetMessStrategyName()

                ' The width goes back under the diameter keys, the same keys the read methods take
                ' it from.
                If CSVFeature.IsChangeOn_VAR1 Then
                    cmd.PutToolkitData(TheoWidth, "TheoDiameter")
                    cmd.PutToolkitData(MeasWidth, "MeasDiameter")
                    CSVFeature.IsChangeOn_VAR1 = False
                End If

                Select Case sMST
                    Case "TELRILIN_DG", "TELRILIN_DH", "TELRILIN_DI", "TELRILIN_EG", "TELRILIN_EH", "TELRILIN_EI", "TELRILIN_IG", "TELRILIN_IH", "TELRILIN_II"
                        If CSVFeature.IsChangeOn_VAR2 Then
                            cmd.PutToolkitData(TheoLength, "TheoLength")
                            cmd.PutToolkitData(MeasLength, "MeasLength")
                            CSVFeature.IsChangeOn_VAR2 = False
                        End If

                        ' The Rad flag governs DistanceFromCorner, matching Create_FromCSVFeature,
                        ' which takes DistanceFromCorner from CSVFeature.Rad.
                        If CSVFeature.IsChangeOn_Rad Then
                            '22.01.2010
                            cmd.PutToolkitData(DistanceFromCorner, "DistanceFromCorner")
                            CSVFeature.IsChangeOn_Rad = False
                        End If

                    Case Else
                        System.Windows.MessageBox.Show(" Update_VWHoleFeature - Not supported MessStrategie: " & sMST)
                        tmpBool = False
                        Exit Try
                End Select

                ' Compute and ReDraw run only after all PutToolkitData calls, and Write_ACTL comes
                ' last so Feature receives the command's state after recomputation.
                cmd.Compute()
                cmd.ReDraw()
                Feature.Write_ACTL(cmd)
                tmpBool = True

            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, "Update_VWHoleFeature", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return tmpBool

        End Function
#End Region

#Region "Write_VWDGFeature"
        ''' <summary>
        ''' Convenience overload that delegates with a freshly constructed ClsCSVFeature.
        ''' </summary>
        Public Function Write_VWDGFeature(ByRef cmd As PCDLRN.Command) As Boolean
            Dim tmpBool As Boolean = False
            Try
                tmpBool = Write_VWDGFeature(cmd, New ClsCSVFeature)
            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, "WriteACompleteVWCAFeature", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return tmpBool
        End Function
        ''' <summary>
        ''' Replaces the caller's cmd (ByRef) with a newly added command. Because Commands is taken
        ''' from the incoming cmd's Parent before the replacement, the passed command must belong to
        ''' a program. It returns False for an unsupported strategy, when no command could be added,
        ''' or when the update fails.
        ''' </summary>
        Public Function Write_VWDGFeature(ByRef cmd As PCDLRN.Command, ByRef CSVFeature As ClsCSVFeature) As Boolean
            Dim tmpBool As Boolean = False
            Try
                Dim Commands As PCDLRN.Commands = cmd.Parent
                Dim dtBegin = Date.Now


                Dim sMST As String = CSVFeature.GetMessStrategyName()
                Select Case sMST
                    Case "TELRILIN_DG", "TELRILIN_DH", "TELRILIN_DI", "TELRILIN_EG", "TELRILIN_EH", "TELRILIN_EI", "TELRILIN_IG", "TELRILIN_IH", "TELRILIN_II"

                        ' The new command is created from m_sCreationGUID, not from the
                        ' CreationGUID property.
                        cmd = Commands.AddByCreationGuid(m_sCreationGUID, True)
                    Case Else
                        System.Windows.MessageBox.Show(" Write_VWDGFeature - Not supported MessStrategie: " & sMST)
                        tmpBool = False
                        Exit Function
                End Select

                ' A failed add leaves cmd as Nothing; this check stops before any toolkit write.
                If cmd Is Nothing Then
                    tmpBool = False
                    Exit Function
                End If

                ' The VWMP name is the strategy name without "G_", plus the settings postfix; for
                ' example "TELRILIN_DI" gives "VWDI" & XMLPostFix.
                Select Case sMST
                    Case "TELRILIN_DG"
                        cmd.PutToolkitData("VWDG" & CSVSettings.XMLPostFix, "VWMP")
                    Case "TELRILIN_DH"
                        cmd.PutToolkitData("VWDH" & CSVSettings.XMLPostFix, "VWMP")
                    Case "TELRILIN_DI"
                        cmd.PutToolkitData("VWDI" & CSVSettings.XMLPostFix, "VWMP")
                    Case "TELRILIN_EG"
                        cmd.PutToolkitData("VWEG" & CSVSettings.XMLPostFix, "VWMP")
                    Case "TELRILIN_EH"
                        cmd.PutToolkitData("VWEH" & CSVSettings.XMLPostFix, "VWMP")
                    Case "TELRILIN_EI"
                        cmd.PutToolkitData("VWEI" & CSVSettings.XMLPostFix, "VWMP")
                    Case "TELRILIN_IG"
                        cmd.PutToolkitData("VWIG" & CSVSettings.XMLPostFix, "VWMP")
                    Case "TELRILIN_IH"
                        cmd.PutToolkitData("VWIH" & CSVSettings.XMLPostFix, "VWMP")
                    Case "TELRILIN_II"
                        cmd.PutToolkitData("VWII" & CSVSettings.XMLPostFix, "VWMP")
                    Case Else
                        System.Windows.MessageBox.Show(" Write_VWDGFeature - Not supported MessStrategie: " & sMST)
                        tmpBool = False
                        Exit Function
                End Select

                ' Called before Update_VWHoleFeature, whose writes depend on the IsChangeOn flags
                ' of this CSV feature.
                CSVFeature.SetIsChangeStatus()

                If Update_VWHoleFeature(cmd, CSVFeature) Then
                    Dim dtEnd = Date.Now
                    ' diff.Seconds is only the seconds part of the span. For example, 1.5 s traces
                    ' as "01.500", while 61.5 s would also print "01.500" because the minute is
                    ' dropped.
                    Dim diff = New TimeSpan(dtEnd.Ticks - dtBegin.Ticks)
                    Trace.WriteLine("Write_VWDGFeature - VWDG " & cmd.ID & ": " & diff.Seconds.ToString.PadLeft(2, "0"c) & "." & diff.Milliseconds.ToString.PadLeft(3, "0"c))
                    tmpBool = True
                End If

            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, "Write_VWDGFeature", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return tmpBool
        End Function
#End Region

#Region "Convert_ToCSVFeature - Xml"
        ''' <summary>
        ''' Feature builds the CSV row from this object with -1 as its second argument. The result
        ''' is kept in the inherited CSVFeature field and returned, or Nothing is returned if an
        ''' exception occurs.
        ''' </summary>
        Public Function Convert_ToCSVFeature() As ClsCSVFeature
            Dim tmpCSVFeature As ClsCSVFeature = Nothing
            Try
                CSVFeature = Feature.Convert_ToCSVFeature(Me, -1)
                CSVFeature.WrappedCmd = WrappedCmd
                tmpCSVFeature = CSVFeature
            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message & vbCrLf & vbCrLf & ID, "Convert_ToCSVFeature", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return tmpCSVFeature
        End Function

#End Region
#Region "Create_FromCSVFeature()"
        ''' <summary>
        ''' The base class fills its part first, and the derived values below are then taken from
        ''' the same row. Me is returned even when an exception interrupts the filling.
        ''' </summary>
        Public Overloads Function Create_FromCSVFeature(CSVFeature As ClsCSVFeature) As IVWFeature
            Dim VW_Hole_CSV As IVWFeature = Me
            Try
                MyBase.Create_FromCSVFeature(CSVFeature)
                '----------------------------------------------
                Feature.CSVSettings = CSVSettings
                Dim sMST As String = CSVFeature.GetMessStrategyName

                ShortSpacer = CSVFeature.GetTELRILIN_DIST_PLANE_PT()

                ShortDepth = CSVFeature.GetTELRILIN_OFFSET_PROBING()
                ' A blank Rad leaves DistanceFromCorner at whatever value it already had.
                If Not String.IsNullOrWhiteSpace(CSVFeature.Rad) Then
                    DistanceFromCorner = CSVFeature.Rad
                End If
                ' SafeDistance is fixed here rather than taken from the CSV row.
                SafeDistance = 10
                ' The long spacer is always two more than the short one; for example, a
                ' ShortSpacer of 1 gives a LongSpacer of 3.
                LongSpacer = ShortSpacer + 2
                ' For the three "I" strategies the long depth follows the short depth; for the
                ' other six strategies it is fixed at 3.5.
                If (sMST = "TELRILIN_IG") OrElse (sMST = "TELRILIN_IH") OrElse (sMST = "TELRILIN_II") Then
                    LongDepth = ShortDepth
                Else
                    LongDepth = 3.5
                End If

                ' Theoretical and measured vectors start equal, but each is a new oIJK built from
                ' the row values.
                TheoAxisVector = New oIJK(CSVFeature.I1, CSVFeature.J1, CSVFeature.K1)
                MeasAxisVector = New oIJK(CSVFeature.I1, CSVFeature.J1, CSVFeature.K1)
                TheoPlaneVector = New oIJK(CSVFeature.I2, CSVFeature.J2, CSVFeature.K2)
                MeasPlaneVector = New oIJK(CSVFeature.I2, CSVFeature.J2, CSVFeature.K2)
                ' Goes through the TheoWidth setter, so SmallestDimension also becomes Var1.
                TheoWidth = CSVFeature.Var1
                MeasWidth = CSVFeature.Var1
                TheoLength = CSVFeature.Var2
                MeasLength = CSVFeature.Var2
            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message & vbCrLf & vbCrLf & ID, "Convert_ToCSVFeature", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return VW_Hole_CSV
        End Function

#End Region

#Region "Read_FromCommand_VWHoleFeature()"
        ''' <summary>
        ''' Reads through the base class first, then adds this class's own toolkit values,
        ''' converting each double through Read_DoubleValueFromTKCommand. It returns True only if
        ''' nothing outside the inner Try throws.
        ''' </summary>
        Public Overrides Function Read_FromCommand_VWHoleFeature(ByVal cmd As PCDLRN.Command, ByRef Parent As IVWFeature) As Boolean
            Dim tmpBool As Boolean

            Try
                MyBase.Read_FromCommand_VWHoleFeature(cmd, Parent)

                'Zusätzlich lesen
                CreationGUID = cmd.GetToolkitData("CreationGUID")
                TheoWidth = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("TheoDiameter"))
                MeasWidth = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("MeasDiameter"))
                TheoLength = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("TheoLength"))
                MeasLength = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("MeasLength"))

                TheoAxisVector.I = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("TheoAxisVector.X"))
                MeasAxisVector.I = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("MeasAxisVector.X"))
                TheoAxisVector.J = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("TheoAxisVector.Y"))
                MeasAxisVector.J = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("MeasAxisVector.Y"))
                TheoAxisVector.K = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("TheoAxisVector.Z"))
                MeasAxisVector.K = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("MeasAxisVector.Z"))

                ' The pin-vector keys are read in their own Try whose errors are ignored, so a
                ' command without them still reads successfully. Any components set before the
                ' failing key keep their new values.
                Try
                    TheoPlaneVector.I = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("TheoPinVector.X"))
                    MeasPlaneVector.I = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("MeasPinVector.X"))
                    TheoPlaneVector.J = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("TheoPinVector.Y"))
                    MeasPlaneVector.J = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("MeasPinVector.Y"))
                    TheoPlaneVector.K = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("TheoPinVector.Z"))
                    MeasPlaneVector.K = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("MeasPinVector.Z"))
                Catch ex As Exception

                End Try


                ' The copy into Feature happens only when the base read left a Feature in place;
                ' otherwise the values stay only on this object.
                If Not Me.Feature Is Nothing Then
                    Me.Feature.SlotVectorTheo = Me.TheoAxisVector
                    Feature.Var1 = TheoWidth
                    Feature.Var2 = TheoLength
                End If

                tmpBool = True
            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, "VW_DG - Read_FromCommand_VWHoleFeature()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return tmpBool
        End Function

#End Region

        ''' <summary>
        ''' Overload for callers without their own defaults: it builds a default TELRILIN parameter
        ''' set with IsT1WrittenToTheCSVFile set to True and delegates.
        ''' </summary>
        Public Shared Function Write_ToCSVFile(ByRef locCSVWriter As System.IO.StreamWriter, VWDG As VW_DG, ByRef iTG As Integer, ByRef iMST As Integer, CSVSettings As oCSVSettings) As Boolean
            Dim bRet As Boolean = False
            Try
                Dim TELRILIN_DefaultParams As New oAllDefaults_TELRILIN
                TELRILIN_DefaultParams.IsT1WrittenToTheCSVFile = True
                bRet = Write_ToCSVFile(locCSVWriter, TELRILIN_DefaultParams, VWDG, iTG, iMST, CSVSettings)
            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, "VW_CA - Write_ToCSVFile()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return bRet
        End Function
        ''' <summary>
        ''' Builds this feature's MST line and lets ClsVWFeature write it together with the feature.
        ''' iMST is advanced through ByRef so the next feature gets the next number, and iTG is
        ''' passed through for ClsVWFeature to use.
        ''' </summary>
        Public Shared Function Write_ToCSVFile(ByRef locCSVWriter As System.IO.StreamWriter, TELRILIN_DefaultParams As oAllDefaults_TELRILIN,
                                             VWDG As VW_DG, ByRef iTG As Integer, ByRef iMST As Integer, CSVSettings As oCSVSettings) As Boolean
            Dim bRet As Boolean = False
            Try
                Dim TELRILIN_DG_Defaults = TELRILIN_DefaultParams.DG
                ' Takes the two letters after the "MELLETOR" prefix that Write_VWDGFeature stores
                ' in VWMP; for example "VWEH" plus the postfix gives "EH", and the line below
                ' turns it into "TELRILIN_EH". An MP shorter than four characters throws here and the
                ' method returns False.
                Dim MP As String = VWDG.MP.Substring(2, 2)


                ' The number after the MST name is the count of fields that follow. There are 5
                ' without a reference feature (for example
                ' "MST,MST3,5,TELRILIN_EH,TELRILIN_OFFSET_PROBING_PT,2,TELRILIN_DIST_PLANE_PT,1"). There are 7
                ' when TELRILIN_MEASURE_REF and its ID are added.
                Dim MSTCMD As String = "MST," + "MST" & iMST
                Dim WithMeasFeadText As String = String.Empty
                ' The reference part is added only when RMeas exists and has a non-empty ID, which
                ' switches the field count from 5 to 7.
                If Not VWDG.Feature.RMeas Is Nothing AndAlso Not String.IsNullOrEmpty(VWDG.Feature.RMeas.ID) Then
                    MSTCMD = MSTCMD & ",7"
                    WithMeasFeadText = ",TELRILIN_MEASURE_REF" & "," & VWDG.Feature.RMeas.ID
                Else
                    MSTCMD = MSTCMD & ",5"
                End If

                ' With a reference, for example with iMST 3, MP "EH", ShortDepth 2, ShortSpacer 1
                ' and reference ID "P1", the line ends
                ' "…,TELRILIN_DIST_PLANE_PT,1,TELRILIN_MEASURE_REF,P1" after
                ' "MST,MST3,7,TELRILIN_EH".
                MSTCMD = MSTCMD & "," & "TELRILIN_" & MP & ",TELRILIN_OFFSET_PROBING_PT" & "," & VWDG.ShortDepth & ",TELRILIN_DIST_PLANE_PT" & "," & VWDG.ShortSpacer & WithMeasFeadText

                ' The counter is raised after MSTCMD was built, so the line keeps the old number
                ' and the next caller sees the new one.
                iMST += 1

                ' The MST text goes in as a ready-made string, and the last argument is passed as
                ' Nothing.
                bRet = ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWDG.Feature, TELRILIN_DefaultParams, iTG, CSVSettings, MSTCMD, Nothing)
            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, "Write_ToCSVFile", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return bRet
        End Function
#End Region

    End Class


End Namespace
