' Holds a round hole feature with theoretical and measured diameters and moves it between a PCDLRN
' command's toolkit data, a CSV feature row and a CSV file. Read_FromCommand_VWHoleFeature fills
' the properties from an existing command, Create_FromCSVFeature fills them from a CSV feature,
' and Convert_ToCSVFeature turns them back into one. Write_VWCBFeature adds a new command, tags it
' and sets probing offsets from the CSV strategy, then hands off to Update_VWHoleFeature, which
' writes changed diameters, recomputes and redraws. The shared Write_ToCSVFile builds an MST line
' from the feature's parameter pairs and passes it with the feature to ClsVWFeature for writing.
' Apart from the constructor, each method wraps its body in Try, shows any exception in a message
' box and reports failure through its return value.
Imports PCDLRN
Imports Common.CommonEnumerations
Imports Common.Resources
Imports Common.PCDWrapper
Imports System.Math
Imports System.Windows
Imports System.Diagnostics
Imports System.IO
Imports Common.BasisKlassen

Namespace ProcessINSFile

    ''' <summary>
    ''' Extends VW_HOLE with diameter and angle data; the hole's depth, spacer and safe-distance
    ''' settings come from the base class.
    ''' </summary>
    Public Class VW_CB

        Inherits VW_HOLE

        ''' <summary>
        ''' Set by Read_FromCommand_VWHoleFeature and copied onto the CSV feature by
        ''' Convert_ToCSVFeature.
        ''' </summary>
        Private _WrappedCmd As ClsCommandWrapper

        Property WrappedCmd As ClsCommandWrapper
            Get
                Return _WrappedCmd
            End Get
            Set(value As ClsCommandWrapper)
                _WrappedCmd = value
            End Set
        End Property

        ''' <summary>
        ''' Read from and stored in the command's "CreationGUID" toolkit data.
        ''' </summary>
        Protected _CreationGUID As String

        <System.Xml.Serialization.XmlElement(ElementName:="MyCreationGUID")>
        Public Property CreationGUID() As String
            Get
                Return _CreationGUID
            End Get
            Set(ByVal value As String)
                _CreationGUID = value
                ' Assigning the same GUID twice adds two identical entries.
                _PropertiesStringList.Add("CreationGUID = " & value)
            End Set
        End Property

        ''' <summary>
        ''' Its setter also writes the base SmallestDimension, so the two stay equal whenever the
        ''' diameter is set through the property.
        ''' </summary>
        Protected _TheoDiameter As Double
        <System.Xml.Serialization.XmlElement(ElementName:="TheoDiameter")>
        Overridable Property TheoDiameter As Double
            Get
                Return _TheoDiameter
            End Get
            Set(value As Double)
                MyBase.SmallestDimension = value
                _TheoDiameter = value
            End Set
        End Property

        Protected _MeasDiameter As Double
        <System.Xml.Serialization.XmlElement(ElementName:="MeasDiameter")>
        Overridable Property MeasDiameter As Double
            Get
                Return _MeasDiameter
            End Get
            Set(ByVal value As Double)
                _MeasDiameter = value
            End Set
        End Property

        Protected _StartAngle As Double
        <System.Xml.Serialization.XmlElement(ElementName:="StartAngle")>
        Property StartAngle() As Double
            Get
                Return _StartAngle
            End Get
            Set(ByVal value As Double)
                _StartAngle = value
            End Set
        End Property

        Protected _EndAngle As Double
        <System.Xml.Serialization.XmlElement(ElementName:="EndAngle")>
        Property EndAngle() As Double
            Get
                Return _EndAngle
            End Get
            Set(ByVal value As Double)
                _EndAngle = value
            End Set
        End Property

        ''' <summary>
        ''' Starts as a new vector, so the getter does not return Nothing unless Nothing is
        ''' assigned.
        ''' </summary>
        Protected _ZeroAngleVector As oIJK = New oIJK
        <System.Xml.Serialization.XmlElement(ElementName:="ZeroAngleVector")>
        Property ZeroAngleVector() As oIJK
            Get
                Return _ZeroAngleVector
            End Get
            Set(ByVal value As oIJK)
                _ZeroAngleVector = value
            End Set
        End Property

        ''' <summary>
        ''' Held per instance, and each CreationGUID assignment appends another entry to it.
        ''' </summary>
        Private _PropertiesStringList As List(Of String) = New List(Of String)

        ''' <summary>
        ''' The CSV settings go to the base class and are later copied onto Feature by
        ''' Create_FromCSVFeature.
        ''' </summary>
        Sub New(CSVSettings As oCSVSettings)
            MyBase.New(CSVSettings)
        End Sub

        ''' <summary>
        ''' Wraps the command first, then lets the base class read its data, then reads this class's
        ''' own toolkit keys. EndAngle and ZeroAngleVector are not read here.
        ''' </summary>
        Public Overrides Function Read_FromCommand_VWHoleFeature(ByVal cmd As PCDLRN.Command, ByRef Parent As IVWFeature) As Boolean
            Dim bRes As Boolean = False

            Try
                WrappedCmd = New ClsCommandWrapper(cmd, Nothing)

                MyBase.Read_FromCommand_VWHoleFeature(cmd, Parent)

                CreationGUID = CStr(cmd.GetToolkitData("CreationGUID"))
                ' Assigning through the property also updates SmallestDimension.
                TheoDiameter = CDbl(cmd.GetToolkitData("TheoDiameter"))
                MeasDiameter = CDbl(cmd.GetToolkitData("MeasDiameter"))

                StartAngle = CDbl(cmd.GetToolkitData("StartAngle"))
                ' Feature.Var1 mirrors the theoretical diameter, the same value
                ' Convert_ToCSVFeature writes as Var1.
                Feature.Var1 = TheoDiameter

                bRes = True

                bRes = True

            Catch ex As Exception
                ' On any failure, such as a missing or non-numeric toolkit value, the message is
                ' shown and False is returned, leaving the properties read so far in place.
                MessageBox.Show(ex.Message, "Read_FromCommand_VWHoleFeature", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return bRes
        End Function


        ''' <summary>
        ''' The base update runs first, then the diameters are written only when the CSV feature
        ''' flags a VAR1 change, and the flag is cleared so a second call does not write them again.
        ''' </summary>
        Public Overrides Function Update_VWHoleFeature(ByRef cmd As PCDLRN.Command, ByRef CSVFeature As ClsCSVFeature) As Boolean
            Update_VWHoleFeature = False
            Try

                MyBase.Update_VWHoleFeature(cmd, CSVFeature)

                If CSVFeature.IsChangeOn_VAR1 = True Then
                    cmd.PutToolkitData(TheoDiameter, "TheoDiameter")
                    cmd.PutToolkitData(MeasDiameter, "MeasDiameter")

                    'No VaribleOffset

                    CSVFeature.IsChangeOn_VAR1 = False
                End If

                ' Compute and ReDraw run whether or not the diameters changed.
                cmd.Compute()
                cmd.ReDraw()

                Me.Feature.Write_ACTL(cmd)


                Update_VWHoleFeature = True
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Update_VWCAFeature", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return Update_VWHoleFeature
        End Function

        ''' <summary>
        ''' Passes a fresh, empty ClsCSVFeature to the two-argument overload, so the strategy and
        ''' parameter values come from that new object.
        ''' </summary>
        Function Write_VWCBFeature(ByRef cmd As PCDLRN.Command) As Boolean
            Write_VWCBFeature = False

            Try
                Write_VWCBFeature = Write_VWCBFeature(cmd, New ClsCSVFeature)

            Catch ex As Exception
                MessageBox.Show(ex.Message, "Write_VWCBFeature", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return Write_VWCBFeature
        End Function

        ''' <summary>
        ''' Adds a command for this feature and sets its VWMP tag and probing offsets from the CSV
        ''' strategy. Only the TELRILIN_CB and TELRILIN_HB strategies are accepted.
        ''' </summary>
        Function Write_VWCBFeature(ByRef cmd As PCDLRN.Command, ByRef CSVFeature As ClsCSVFeature) As Boolean
            ' cmd is ByRef: it is replaced by the command added here, so the caller receives the
            ' new command rather than the one passed in.
            Write_VWCBFeature = False

            Try
                ' The command collection is taken from the passed command before cmd is
                ' overwritten.
                Dim Cmds As Commands = cmd.Parent
                Dim time As DateTime = DateTime.Now

                ' Uses the inherited m_sCreationGUID to add the command.
                cmd = Cmds.AddByCreationGuid(m_sCreationGUID, True)

                ' For either strategy, LongSpacer is ShortSpacer plus 2; for example, a
                ' TELRILIN_DIST_PLANE_PT of "1.5" gives ShortSpacer 1.5 and LongSpacer 3.5.
                Dim sStrategy As String = CSVFeature.GetMessStrategyName
                Select Case sStrategy

                    Case "TELRILIN_CB"
                        cmd.PutToolkitData("VWCB" & CSVFeature.XMLPostFix, "VWMP")

                        ShortDepth = CDbl(CSVFeature.MST.ParamPairs.Find_ByParamPairName("TELRILIN_OFFSET_PROBING_PT").ParamValue)
                        ShortSpacer = CDbl(CSVFeature.MST.ParamPairs.Find_ByParamPairName("TELRILIN_DIST_PLANE_PT").ParamValue)
                        ' The CB strategy fixes LongDepth at 3.5, while HB below reuses
                        ' ShortDepth.
                        LongDepth = 3.5
                        LongSpacer = ShortSpacer + 2
                    Case "TELRILIN_HB"
                        cmd.PutToolkitData("VWHB" & CSVFeature.XMLPostFix, "VWMP")

                        ShortDepth = CDbl(CSVFeature.MST.ParamPairs.Find_ByParamPairName("TELRILIN_OFFSET_PROBING_PT").ParamValue)
                        ShortSpacer = CDbl(CSVFeature.MST.ParamPairs.Find_ByParamPairName("TELRILIN_DIST_PLANE_PT").ParamValue)
                        LongDepth = ShortDepth
                        LongSpacer = ShortSpacer + 2
                    Case Else
                        MessageBox.Show(" Write_VWCAFeature - Not supported MessStrategie: " & sStrategy)
                        Return False
                End Select


                If cmd Is Nothing Then
                    Return False
                End If

                ' Called before Update_VWHoleFeature, which checks the IsChangeOn flags such as
                ' IsChangeOn_VAR1 to decide what to write.
                CSVFeature.SetIsChangeStatus()

                If Update_VWHoleFeature(cmd, CSVFeature) Then
                    Dim time2 As DateTime = DateTime.Now
                    Dim diff As New TimeSpan(time2.Ticks - time.Ticks)
                    ' Only the Seconds component is logged, so durations of a minute or more wrap.
                    ' For example, 2 s 7 ms logs "02.007".
                    Trace.WriteLine("Write_VWCBFeature - VWCB " & cmd.ID & ": " & diff.Seconds.ToString().PadLeft(2, "0"c) & "." & diff.Milliseconds.ToString().PadLeft(3, "0"c))

                    Write_VWCBFeature = True
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Write_VWCBFeature", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return Write_VWCBFeature
        End Function

        ''' <summary>
        ''' Replaces the inherited CSVFeature member with the converted result as well as returning
        ''' it; on failure it returns Nothing.
        ''' </summary>
        Public Function Convert_ToCSVFeature() As ClsCSVFeature
            Convert_ToCSVFeature = Nothing

            Try
                Dim iDummy As Integer = -1
                ' iDummy is only a ByRef placeholder for the base conversion.
                CSVFeature = Feature.Convert_ToCSVFeature(Me, iDummy)

                CSVFeature.WrappedCmd = Me.WrappedCmd

                CSVFeature.CSVFeatureName = Me.ID
                ' Three decimals with no padding; for example, a diameter of 12.5 becomes "12.500"
                ' in the current culture.
                CSVFeature.Var1 = String.Format("{0,0:0.000}", Me.TheoDiameter)
                CSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_circle_feature

                Convert_ToCSVFeature = CSVFeature

            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & vbNewLine & Me.ID, "Convert_ToCSVFeature", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Function


        ''' <summary>
        ''' Returns Me even when an exception is caught, so a failed conversion gives back a partly
        ''' filled object.
        ''' </summary>
        Overrides Function Create_FromCSVFeature(CSVFeature As ClsCSVFeature) As IVWFeature
            Create_FromCSVFeature = Me
            Try
                MyBase.Create_FromCSVFeature(CSVFeature)

                Me.Feature.CSVSettings = CSVSettings

                ' CDbl parses with the current culture, matching the culture String.Format uses in
                ' Convert_ToCSVFeature.
                Me.ShortSpacer = CDbl(CSVFeature.GetTELRILIN_DIST_PLANE_PT)
                Me.ShortDepth = CDbl(CSVFeature.GetTELRILIN_OFFSET_PROBING)

                ' These are the same fixed offsets used for the TELRILIN_CB strategy when writing a
                ' command.
                Me.LongSpacer = ShortSpacer + 2
                Me.LongDepth = 3.5 'Nachtaster
                ' SafeDistance is fixed at 10 regardless of the CSV values.
                Me.SafeDistance = 10

                ' The start angle is reset to 0; angles are not carried in the CSV feature.
                Me.StartAngle = 0

                Me.TheoDiameter = CDbl(CSVFeature.Var1)
                ' Both diameters take the same CSV value, so a feature built this way has no
                ' measured deviation.
                Me.MeasDiameter = CDbl(CSVFeature.Var1)

            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & vbNewLine & Me.ID, "Convert_ToCSVFeature", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Function

        ''' <summary>
        ''' Builds fresh TELRILIN defaults marked as already written to the CSV file and delegates
        ''' to the full overload without an MST line.
        ''' </summary>
        Overloads Shared Function Write_ToCSVFile(ByRef locCSVWriter As System.IO.StreamWriter, _
                                            ByVal VWCB As VW_CB, _
                                            ByRef iTG As Integer, _
                                            ByRef iMST As Integer, _
                                            ByVal CSVSettings As oCSVSettings) _
        As Boolean

            Write_ToCSVFile = False
            Try
                Dim TELRILIN_DefaultParams As oAllDefaults_TELRILIN = New oAllDefaults_TELRILIN
                TELRILIN_DefaultParams.IsT1WrittenToTheCSVFile = True

                Write_ToCSVFile = VW_CB.Write_ToCSVFile(locCSVWriter, TELRILIN_DefaultParams, VWCB, iTG, iMST, CSVSettings, Nothing)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "VW_CB - Write_ToCSVFile()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return Write_ToCSVFile
        End Function


        ''' <summary>
        ''' iMST is advanced once per call through ByRef, and iTG is passed on ByRef to
        ''' ClsVWFeature.Write_ToCSVFile.
        ''' </summary>
        Overloads Shared Function Write_ToCSVFile(ByRef locCSVWriter As System.IO.StreamWriter, _
                                               ByVal TELRILIN_DefaultParams As oAllDefaults_TELRILIN, _
                                               ByVal VWCB As VW_CB, _
                                               ByRef iTG As Integer, ByRef iMST As Integer, _
                                               ByVal CSVSettings As oCSVSettings, _
                                               Optional ByVal sMSTLine As String = Nothing) _
        As Boolean

            Write_ToCSVFile = False
            Dim sTGLine As String
            Dim newCB As CB
            Dim sPostFix As String
            Dim ParamPair As oParamPair

            Try
                sTGLine = String.Empty
                newCB = New CB(VWCB)

                ' The characters at index 2 and 3 of MP become the strategy suffix, so an MP of
                ' "VWHB" gives "TELRILIN_HB". MP must be at least 4 characters long, or Substring
                ' throws.
                sPostFix = VWCB.MP.Substring(2, 2)

                ' The count field is twice the number of parameter pairs plus one, covering the
                ' strategy name and a name and a value per pair. With three pairs and iMST 4 the
                ' line starts "MST,MST4,7,TELRILIN_CB".
                sMSTLine = "MST" & "," & "MST" & CStr(iMST) & "," & _
                           CStr(2 * VWCB.CSVFeature.MST.ParamPairs.Count + 1) & ",TELRILIN_" & sPostFix

                ' Names are written as stored, while values are trimmed of surrounding spaces.
                For Each ParamPair In VWCB.CSVFeature.MST.ParamPairs
                    sMSTLine &= "," & ParamPair.ParamName & "," & ParamPair.ParamValue.Trim
                Next

                iMST += 1

                ' The built MST line replaces whatever was passed as sMSTLine and is written with
                ' the feature.
                ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWCB.Feature, TELRILIN_DefaultParams, iTG, CSVSettings, sMSTLine, Nothing)

                Write_ToCSVFile = True
            Catch ex As Exception
                MessageBox.Show(ex.Message, "VW_CB - Write_ToCSVFile()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return Write_ToCSVFile
        End Function

    End Class
End Namespace
