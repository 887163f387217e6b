' Maps one PC-DMIS hole command of the TELRILIN_GA, GB or GD kind to and from this object, the CSV
' feature model and the CSV output file. Reading pulls toolkit-data strings off the command into
' diameters, vectors and depth settings, and mirrors the key ones into the inherited Feature.
' Create_FromCSVFeature fills the same properties from a CSV row; Write_VWGAFeature then creates a
' command by creation GUID, tags it with VWMP and pushes the values back through
' Update_VWHoleFeature. The shared Write_ToCSVFile pair emits an MST line whose strategy suffix is
' cut out of MP. Exceptions inside the reading, writing and converting methods are caught there
' and shown in a message box instead of reaching the caller.
Option Strict Off
Option Explicit On

Imports System.Windows

Imports Common.PCDWrapper
Imports Common.SerializableCommentClasses
Imports System.Xml.Serialization

Imports Common.Resources

Namespace ProcessINSFile
    ''' <summary>
    ''' One class serves the TELRILIN_GA, TELRILIN_GB and TELRILIN_GD strategies. The strategy is told apart
    ''' only by the VWMP toolkit value.
    ''' </summary>
    Public Class VW_GA
        Inherits VW_HOLE

        ''' <summary>
        ''' Backing field for WrappedCmd. Read_VWGAFeature sets it, and Convert_ToCSVFeature copies
        ''' it onto the CSV feature it builds.
        ''' </summary>
        Private _WrappedCmd As ClsCommandWrapper
        Public Property WrappedCmd As ClsCommandWrapper
            Get
                Return _WrappedCmd
            End Get
            Set(value As ClsCommandWrapper)
                _WrappedCmd = value
            End Set
        End Property


        ''' <summary>
        ''' Serialized under the element name MyCreationGUID, while the command stores it under the
        ''' toolkit key CreationGUID; both read methods refresh it from the command.
        ''' </summary>
        <XmlElement(ElementName:="MyCreationGUID")>
        Public Property CreationGUID As String

        ''' <summary>
        ''' Axis direction. It is filled either from the TheoAxisVector/MeasAxisVector toolkit keys,
        ''' whose .X/.Y/.Z parts go into I/J/K, or from I1/J1/K1 of a CSV feature.
        ''' </summary>
        Public Property TheoAxisVector As New oIJK
        Public Property MeasAxisVector As New oIJK

        ''' <summary>
        ''' Plane direction. Read_FromCommand_VWHoleFeature fills it from the toolkit keys
        ''' TheoPinVector and MeasPinVector, and Create_FromCSVFeature fills it from I2/J2/K2.
        ''' </summary>
        Public Property TheoPlaneVector As New oIJK
        Public Property MeasPlaneVector As New oIJK

        ''' <summary>
        ''' Nominal diameter; it is copied to Feature.Var1 on read and written out as the CSV Var1.
        ''' </summary>
        <XmlElement(ElementName:="TheoDiameter")>
        Public Property TheoDiameter As Double

        <XmlElement(ElementName:="MeasDiameter")>
        Public Property MeasDiameter As Double

        ''' <summary>
        ''' Nominal outer diameter, the Var2 counterpart of TheoDiameter.
        ''' </summary>
        <XmlElement(ElementName:="TheoOuterDiameter")>
        Public Property TheoOuterDiameter As Double

        <XmlElement(ElementName:="MeasOuterDiameter")>
        Public Property MeasOuterDiameter As Double


        ''' <summary>
        ''' The settings go to the base class; their XMLPostFix later becomes part of the VWMP value
        ''' written by Write_VWGAFeature.
        ''' </summary>
        Public Sub New(CSVSettings As oCSVSettings)
            MyBase.New(CSVSettings)
        End Sub
        ''' <summary>
        ''' Read_VWGAFeature
        ''' </summary>
        ''' <param name="cmd"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Read_VWGAFeature(cmd As PCDLRN.Command) As Boolean
            ' Fills this object from an existing command's toolkit data. It returns True only if
            ' every read and assignment succeeded; otherwise the first exception is shown and the
            ' remaining fields keep whatever they held.
            Dim bSuccess As Boolean = False

            Dim MeineComputerID_Lo As Integer
            Dim MeineComputerID_Hi As Integer

            Try
                WrappedCmd = New ClsCommandWrapper(cmd, Nothing)

                ID = cmd.ID
                CreationGUID = cmd.GetToolkitData("CreationGUID")

                ' GetUniqueID returns the command's unique ID through two ByRef integers, which
                ' are then stored as the high and low halves of UID.
                cmd.GetUniqueID(MeineComputerID_Hi, MeineComputerID_Lo)
                UID.Hi = MeineComputerID_Hi
                UID.Lo = MeineComputerID_Lo
                ' MP receives the VWMP value, for example "VWGA" followed by the postfix, which is
                ' what later distinguishes GA, GB and GD.
                MP = cmd.GetToolkitData("VWMP")

                ' Feature is replaced here, so the copies into Feature at the end of this method
                ' go to the freshly read object.
                Me.Feature = ClsVWFeature.Read_VWFeature("", cmd, Me)

                ' Diameter and vector strings go through Read_DoubleValueFromTKCommand, and the
                ' toolkit .X/.Y/.Z keys land in the I/J/K components.
                Me.TheoDiameter = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("TheoDiameter"))
                Me.MeasDiameter = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("MeasDiameter"))

                Me.TheoOuterDiameter = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("TheoOuterDiameter"))
                Me.MeasOuterDiameter = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("MeasOuterDiameter"))


                Me.TheoAxisVector.I = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("TheoAxisVector.X"))
                Me.TheoAxisVector.J = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("TheoAxisVector.Y"))
                Me.TheoAxisVector.K = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("TheoAxisVector.Z"))

                Me.MeasAxisVector.I = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("MeasAxisVector.X"))
                Me.MeasAxisVector.J = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("MeasAxisVector.Y"))
                Me.MeasAxisVector.K = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("MeasAxisVector.Z"))

                ' The RMeas IDs, thickness, safe distance, depths and spacers are taken as
                ' returned, without the Read_ helpers. With Option Strict Off, any conversion to
                ' the property type is implicit, and a value that cannot convert throws into the
                ' Catch.
                Me.RMeas.IDX = cmd.GetToolkitData("RmeasFeatureXUI")
                Me.RMeas.IDY = cmd.GetToolkitData("RmeasFeatureYUI")
                Me.RMeas.IDZ = cmd.GetToolkitData("RmeasFeatureZUI")

                Me.ActlThickness = cmd.GetToolkitData("ActlThickness")
                ' CDbl then CInt turns text such as "1.0" into 1. CInt rounds half to even, so
                ' "0.5" becomes 0 and "1.5" becomes 2.
                Me.ThicknessToggle = CInt(CDbl(cmd.GetToolkitData("ThicknessToggle")))

                Me.HOLE_Search = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("HOLE_Search"))
                Me.HOLE_CheckStamped = ClsVWFeature.Read_BooleanValueFromTKCommand(cmd.GetToolkitData("HOLE_CheckStamped"))
                Me.HOLE_CheckDistanceStamped = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("HOLE_CheckDistanceStamped"))
                Me.HOLE_ShowErrorMessageIfNotStamped = ClsVWFeature.Read_BooleanValueFromTKCommand(cmd.GetToolkitData("HOLE_ShowErrorMessageIfNotStamped"))

                Me.SafeDistance = cmd.GetToolkitData("SafeDistance")

                Me.LongDepth = cmd.GetToolkitData("LongDepth")
                Me.ShortDepth = cmd.GetToolkitData("ShortDepth")
                Me.LongSpacer = cmd.GetToolkitData("LongSpacer")
                Me.ShortSpacer = cmd.GetToolkitData("ShortSpacer")

                ' The diameters, thickness settings and short depth and spacer are mirrored into
                ' Feature, which carries them as Var1, Var2 and the TELRILIN probing values.
                Me.Feature.Var1 = TheoDiameter
                Me.Feature.Var2 = TheoOuterDiameter
                Me.Feature.ActlThickness = ActlThickness
                Me.Feature.ThicknessToggle = ThicknessToggle

                Me.Feature.TELRILIN_OFFSET_PROBING_PT = ShortDepth
                Me.Feature.TELRILIN_DIST_PLANE_PT = ShortSpacer

                bSuccess = True
            Catch ex As Exception
                MessageBox.Show(ex.Message, "VW_GA - Read_VWGAFeature()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return bSuccess
        End Function

        ''' <summary>
        ''' Runs the base update, then writes the diameters only for the variables the CSV marked as
        ''' changed. It then recomputes and redraws the command and finally writes the actuals from
        ''' Feature. It returns False if any step throws.
        ''' </summary>
        Public Overrides Function Update_VWHoleFeature(ByRef cmd As PCDLRN.Command, ByRef CSVFeature As ClsCSVFeature) As Boolean
            Dim bSuccess As Boolean = False
            Try
                Call MyBase.Update_VWHoleFeature(cmd, CSVFeature)
                Dim MessStrategieName As String = CSVFeature.GetMessStrategyName()
                'VW_Ga
                If CSVFeature.IsChangeOn_VAR1 = True Then
                    ' Only if a new var 1 was entered in the CSV file,
                    ' we set the nominal and actual diameter to the same value!!!
                    cmd.PutToolkitData(Me.TheoDiameter, "TheoDiameter")     ' Vorgabe fahren!
                    cmd.PutToolkitData(Me.MeasDiameter, "MeasDiameter")     ' Vorgabe fahren!

                    ' Clearing the flag makes a repeated update with the same CSVFeature skip this
                    ' write.
                    CSVFeature.IsChangeOn_VAR1 = False
                End If

                'VW_Ga
                If CSVFeature.IsChangeOn_VAR2 = True Then
                    ' Only if a new var 2 was entered in the CSV file,
                    ' we set the nominal and actual (outer) diameter to the same value!!!
                    cmd.PutToolkitData(Me.TheoOuterDiameter, "TheoOuterDiameter")     ' Vorgabe fahren!
                    cmd.PutToolkitData(Me.MeasOuterDiameter, "MeasOuterDiameter")     ' Vorgabe fahren!

                    ' As with VAR1, the flag is cleared once the outer diameters are written.
                    CSVFeature.IsChangeOn_VAR2 = False
                End If
                '-----------------------------------------------------------------------------------------------


                cmd.Compute()
                cmd.ReDraw()

                'CALS muss nach cmd.Compute() kommen!
                Me.Feature.Write_ACTL(cmd)

                ' The result is True when the steps above complete without throwing; the Boolean
                ' returned by the base update is not checked.
                bSuccess = True
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Update_VWHoleFeature", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return bSuccess
        End Function

        ''' <summary>
        ''' Convenience overload that passes a new ClsCSVFeature to the inner overload. Whether that
        ''' overload goes ahead depends on what GetMessStrategyName returns for this fresh object.
        ''' </summary>
        Public Function Write_VWGAFeature(ByRef cmd As PCDLRN.Command) As Boolean
            Dim bSuccess As Boolean = False

            Try
                Dim CSVFeature As ClsCSVFeature = New ClsCSVFeature

                ' The result of the inner overload is returned.
                bSuccess = Write_VWGAFeature(cmd, CSVFeature)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Write_VWGAFeature()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return bSuccess
        End Function


        ''' <summary>
        ''' Creates a new command in the parent Commands collection from m_sCreationGUID. Because
        ''' cmd is ByRef, the caller is left holding that new command. Only TELRILIN_GA, TELRILIN_GB
        ''' and TELRILIN_GD are accepted; any other name shows a message and returns False before
        ''' anything is added.
        ''' </summary>
        Public Function Write_VWGAFeature(ByRef cmd As PCDLRN.Command, ByRef CSVFeature As ClsCSVFeature) As Boolean
            Dim bSuccess As Boolean = False

            Dim lNow As Date

            Try
                Dim Cmds As PCDLRN.Commands = cmd.Parent
                lNow = DateTime.Now

                Dim MessStrategieName As String = CSVFeature.GetMessStrategyName()
                If MessStrategieName = "TELRILIN_GA" OrElse MessStrategieName = "TELRILIN_GB" OrElse MessStrategieName = "TELRILIN_GD" Then
                    cmd = Cmds.AddByCreationGuid(m_sCreationGUID, True)
                Else
                    MessageBox.Show(" Write_VWGAFeature - Not supported MessStrategie: " & MessStrategieName)
                    Return False
                End If

                ' Stops with False when AddByCreationGuid returns Nothing.
                If cmd Is Nothing Then Return False
                ' VWMP stores "VW", the two-letter variant and the settings' XMLPostFix; for
                ' example, TELRILIN_GB gives "VWGB" followed by the postfix. Write_ToCSVFile later
                ' reads characters 2-3 of this value back as the strategy suffix.
                Select Case MessStrategieName
                    Case "TELRILIN_GA"
                        Call cmd.PutToolkitData("VWGA" & Me.CSVSettings.XMLPostFix, "VWMP")
                    Case "TELRILIN_GB"
                        Call cmd.PutToolkitData("VWGB" & Me.CSVSettings.XMLPostFix, "VWMP")
                    Case "TELRILIN_GD"
                        Call cmd.PutToolkitData("VWGD" & Me.CSVSettings.XMLPostFix, "VWMP")
                End Select

                ' SetIsChangeStatus is called before the update, which reads the
                ' IsChangeOn_VAR1/VAR2 flags to decide which diameters to write.
                CSVFeature.SetIsChangeStatus()
                If Update_VWHoleFeature(cmd, CSVFeature) = True Then
                    Dim lAfter As Date = DateTime.Now
                    Dim sDuration As TimeSpan = New TimeSpan(lAfter.Ticks - lNow.Ticks)
                    ' Only the Seconds and Milliseconds components of the elapsed time are
                    ' printed, padded to 2 and 3 digits, so 1.05 s appears as "01.050".
                    Trace.WriteLine("Write_VWGAFeature - VWGA " & cmd.ID & ": " & sDuration.Seconds.ToString.PadLeft(2, "0"c) & "." & sDuration.Milliseconds.ToString.PadLeft(3, "0"c))
                    bSuccess = True
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Write_VWGAFeature()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return bSuccess
        End Function

        ''' <summary>
        ''' Convert_ToCSVFeature: creates a new instance of ClsCSVFeature
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Convert_ToCSVFeature() As ClsCSVFeature
            ' Builds the CSV row through Feature.Convert_ToCSVFeature(Me, -1), so the New
            ' ClsCSVFeature created first is replaced at once. This method then sets the command
            ' link, the name and Var1/Var2 itself. It returns Nothing if anything throws.
            Dim aCSVFeature As ClsCSVFeature = Nothing
            Try
                Dim newCSVFeature As ClsCSVFeature = New ClsCSVFeature
                newCSVFeature = Feature.Convert_ToCSVFeature(Me, -1)

                newCSVFeature.WrappedCmd = Me.WrappedCmd

                newCSVFeature.CSVFeatureName = ID
                ' The format item {0,0:0.000} uses width 0 and three fixed decimals in the current
                ' culture, so 12.5 becomes "12.500" and 8 becomes "8.000".
                newCSVFeature.Var1 = String.Format("{0,0:0.000}", TheoDiameter)
                newCSVFeature.Var2 = String.Format("{0,0:0.000}", TheoOuterDiameter)

                'Set Feature PPE
                '------------------------------------------------------
                newCSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_polygon_feature

                aCSVFeature = newCSVFeature
            Catch ex As Exception
                MessageBox.Show(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ID, "Convert_ToCSVFeature", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return aCSVFeature
        End Function

        ''' <summary>
        ''' Fills this instance from a CSV row after the base class has taken its share, and derives
        ''' the spacer, depth and safety values. It returns Me even when an exception was shown, so
        ''' the caller can receive a partly filled object.
        ''' </summary>
        Public Function Create_FromCSVFeature(ByVal CSVFeature As ClsCSVFeature) As IVWFeature
            ' The returned object is this instance, which holds the values set below.
            Dim aDG As IVWFeature = Me

            Try
                Call MyBase.Create_FromCSVFeature(CSVFeature)

                Me.Feature.CSVSettings = Me.CSVSettings
                Me.ShortSpacer = CSVFeature.GetTELRILIN_DIST_PLANE_PT()
                Me.ShortDepth = CSVFeature.GetTELRILIN_OFFSET_PROBING()
                ' The long spacer is the short spacer plus 2, so 4 gives 6. LongDepth and
                ' SafeDistance are fixed at 3.5 and 10 whatever the CSV holds.
                Me.LongSpacer = Me.ShortSpacer + 2
                Me.LongDepth = 3.5
                Me.SafeDistance = 10

                ' Nominal and measured vectors start equal because the CSV row supplies only one
                ' direction for each pair.
                Me.TheoAxisVector = New oIJK(CSVFeature.I1, CSVFeature.J1, CSVFeature.K1)
                Me.MeasAxisVector = New oIJK(CSVFeature.I1, CSVFeature.J1, CSVFeature.K1)

                Me.TheoPlaneVector = New oIJK(CSVFeature.I2, CSVFeature.J2, CSVFeature.K2)
                Me.MeasPlaneVector = New oIJK(CSVFeature.I2, CSVFeature.J2, CSVFeature.K2)

                ' Var1 and Var2 are converted to Double implicitly under Option Strict Off. Text
                ' that does not parse throws, and the properties assigned after it keep their old
                ' values.
                Me.TheoDiameter = CSVFeature.Var1
                Me.MeasDiameter = CSVFeature.Var1

                Me.TheoOuterDiameter = CSVFeature.Var2
                Me.MeasOuterDiameter = CSVFeature.Var2

            Catch ex As Exception
                MessageBox.Show(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ID, "Convert_ToCSVFeature", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return aDG
        End Function

        ''' <summary>
        ''' Reads the GA-specific toolkit values on top of what the base read sets, including the
        ''' plane vectors that Read_VWGAFeature does not read. It then mirrors the axis vector and
        ''' diameters into Feature.
        ''' </summary>
        Public Overrides Function Read_FromCommand_VWHoleFeature(cmd As PCDLRN.Command, ByRef Parent As IVWFeature) As Boolean
            Dim bSuccess As Boolean = False

            Try
                MyBase.Read_FromCommand_VWHoleFeature(cmd, Parent)

                Me.CreationGUID = cmd.GetToolkitData("CreationGUID")
                Me.TheoDiameter = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("TheoDiameter"))
                Me.MeasDiameter = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("MeasDiameter"))

                Me.TheoOuterDiameter = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("TheoOuterDiameter"))
                Me.MeasOuterDiameter = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("MeasOuterDiameter"))

                Me.TheoAxisVector.I = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("TheoAxisVector.X"))
                Me.MeasAxisVector.I = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("MeasAxisVector.X"))

                Me.TheoAxisVector.J = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("TheoAxisVector.Y"))
                Me.MeasAxisVector.J = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("MeasAxisVector.Y"))

                Me.TheoAxisVector.K = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("TheoAxisVector.Z"))
                Me.MeasAxisVector.K = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("MeasAxisVector.Z"))


                ' The plane vectors come from the toolkit keys named TheoPinVector and
                ' MeasPinVector.
                Me.TheoPlaneVector.I = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("TheoPinVector.X"))
                Me.MeasPlaneVector.I = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("MeasPinVector.X"))

                Me.TheoPlaneVector.J = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("TheoPinVector.Y"))
                Me.MeasPlaneVector.J = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("MeasPinVector.Y"))

                Me.TheoPlaneVector.K = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("TheoPinVector.Z"))
                Me.MeasPlaneVector.K = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("MeasPinVector.Z"))

                ' Feature gets the nominal axis as SlotVectorTheo and the diameters as Var1/Var2,
                ' the same Var1/Var2 mapping Read_VWGAFeature uses.
                Me.Feature.SlotVectorTheo = TheoAxisVector

                Me.Feature.Var1 = TheoDiameter
                Me.Feature.Var2 = TheoOuterDiameter

                bSuccess = True


                bSuccess = True
            Catch ex As Exception
                MessageBox.Show(ex.Message, "VW_GA - Read_FromCommand_VWHoleFeature()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return bSuccess
        End Function


        ''' <summary>
        ''' Write_ToCSVFile(): Writes target values (Soll) and measured values (IST) into the CSV file
        ''' </summary>
        ''' <param name="locCSVWriter"></param>
        ''' <param name="VWGA"></param>
        ''' <param name="iTG"></param>
        ''' <param name="iMST"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Write_ToCSVFile(ByRef locCSVWriter As System.IO.StreamWriter, ByVal VWGA As VW_GA, ByRef iTG As Integer, ByRef iMST As Integer, CSVSettings As oCSVSettings) As Boolean
            ' Shorthand overload: it builds fresh TELRILIN defaults with IsT1WrittenToTheCSVFile
            ' set to True and returns the full overload's result. iTG and iMST stay ByRef, so
            ' counters advanced there reach the caller.
            Dim bSuccess As Boolean = False

            Try
                Dim TELRILIN_DefaultParams As New oAllDefaults_TELRILIN
                TELRILIN_DefaultParams.IsT1WrittenToTheCSVFile = True

                bSuccess = Write_ToCSVFile(locCSVWriter, TELRILIN_DefaultParams, VWGA, iTG, iMST, CSVSettings)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "VW_GA - Write_ToCSVFile(1)", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return bSuccess
        End Function

        ''' <summary>
        ''' Writes one feature block. It composes the MST line for the variant, advances iMST, and
        ''' lets ClsVWFeature.Write_ToCSVFile write the feature, passing iTG on by reference.
        ''' </summary>
        Public Shared Function Write_ToCSVFile(ByRef locCSVWriter As System.IO.StreamWriter,
                                  ByVal TELRILIN_DefaultParams As oAllDefaults_TELRILIN,
                                  ByVal VWGA As VW_GA,
                                  ByRef iTG As Integer,
                                  ByRef iMST As Integer,
                                  ByVal CSVSettings As oCSVSettings) As Boolean
            Dim bSuccess As Boolean = False

            Try
                Dim aDG As DG
                ' The probing offset and plane distance come from the defaults' GA entry for all
                ' three variants, not from this feature's ShortDepth and ShortSpacer.
                aDG = TELRILIN_DefaultParams.GA

                ' MP is written as "VWGA", "VWGB" or "VWGD" followed by XMLPostFix, so
                ' characters 2-3 give "GA", "GB" or "GD" (e.g. "VWGB" & postfix gives
                ' "TELRILIN_GB"). If MP is shorter than 4 characters or Nothing, this throws and
                ' the method returns False.
                Dim MessStrategieName As String = VWGA.MP.Substring(2, 2)
                ' The number after the MST tag counts the fields that follow it: the strategy
                ' name plus two name/value pairs make 5, and adding TELRILIN_MEASURE_REF with its
                ' ID makes 7. Keep it in step if fields are added.
                Dim sMST As String = "MST,MST" & iMST & ",5,TELRILIN_" & MessStrategieName & ",TELRILIN_OFFSET_PROBING_PT," & aDG.TELRILIN_OFFSET_PROBING_PT & ",TELRILIN_DIST_PLANE_PT," & aDG.TELRILIN_DIST_PLANE_PT
                ' With iMST = 3 and an MP starting "VWGD", the line begins
                ' "MST,MST3,5,TELRILIN_GD,". A non-Nothing RMeas with a non-empty ID switches it
                ' to the 7-field form ending in ",TELRILIN_MEASURE_REF," and that ID.
                If Not VWGA.Feature.RMeas Is Nothing Then
                    If Not String.IsNullOrEmpty(VWGA.Feature.RMeas.ID) Then
                        sMST = "MST,MST" & iMST & ",7,TELRILIN_" & MessStrategieName & ",TELRILIN_OFFSET_PROBING_PT," & aDG.TELRILIN_OFFSET_PROBING_PT & ",TELRILIN_DIST_PLANE_PT," & aDG.TELRILIN_DIST_PLANE_PT & ",TELRILIN_MEASURE_REF," & VWGA.Feature.RMeas.ID
                    End If
                End If
                ' iMST is advanced before the feature is written, so the next feature gets the
                ' next MST number even if this write returns False. If the Substring above throws,
                ' iMST is not advanced.
                iMST += 1
                bSuccess = ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWGA.Feature, TELRILIN_DefaultParams, iTG, CSVSettings, sMST, Nothing)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "VW_GA - Write_ToCSVFile(2)", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return bSuccess
        End Function
    End Class
End Namespace
