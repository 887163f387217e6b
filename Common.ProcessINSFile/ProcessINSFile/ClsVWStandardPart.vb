' Carries standard-part (artifact) data between PCDLRN commands, CSV feature objects and CSV file
' lines, on top of the VW_HOLE behaviour it inherits. Create_FromCSVFeature fills the part's
' fields from a CSV feature. Write_VWStandardPartFeature then adds a command by creation GUID,
' tags it with its VWMP value and hands it to Update_VWHoleFeature, which pushes the artifact
' values into toolkit data. Read_VWStandardPartFeature and Read_FromCommand_VWStandardpart read a
' command back. Convert_ToCSVFeature and the two shared Write_ToCSVFile overloads export the part.
' Exceptions inside the Try blocks become message boxes, not throws.
Imports System.IO
Imports System.Xml.Serialization

Imports Common.Math.WAI
Imports Common.PCDWrapper
Imports Common.Resources
Imports System.Windows


Namespace ProcessINSFile
Partial Public Class ClsVWFeature
    Inherits ClsVWFeatureBase
    Implements IVWFeature

    ''' <summary>
    ''' The X, Y and Z of the point are taken as one position and I, J, K as a second position, and
    ''' the result is the straight-line distance between them. For example, (0,0,0) and (3,4,0) give
    ''' 5.0. Any exception shows a message and leaves the result at 0.0.
    ''' </summary>
    Public Shared Function GetDistanceForVA(LocPoint As oPoint) As Double
        GetDistanceForVA = 0.0
        Try
            Dim CutPoint As New Common.Math.WAI.Point(LocPoint.X, LocPoint.Y, LocPoint.Z)
            Dim LmPoint As New Common.Math.WAI.Point(LocPoint.I, LocPoint.J, LocPoint.K)

            GetDistanceForVA = (CutPoint - LmPoint).Lenght
        Catch ex As Exception
            MessageBox.Show(ex.Message, "VWFeature - GetDistanceForVA()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Function

    ''' <summary>
    ''' Null or empty text returns 0.0 with no message. Otherwise CDbl converts the text using the
    ''' current culture. Text that does not convert shows a message and also returns 0.0, so a zero
    ''' result does not prove that the input was "0".
    ''' </summary>
    Private Function GetDoubleFromString(ByVal sValue As String) As Double
        GetDoubleFromString = 0.0
        Try
            If String.IsNullOrEmpty(sValue) Then
                GetDoubleFromString = 0.0
                Exit Function
            End If
            GetDoubleFromString = CDbl(sValue)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "VWFeature - GetDoubleFromString()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Function

    ''' <summary>
    ''' Values are implicit and count up from 0 in declaration order, so the trailing numbers in the
    ''' comments hold only while no member is inserted above them. UNKOWN is 0, TELRILIN_TNG_PT is 7
    ''' and TELRILIN_MID_PT is 11.
    ''' </summary>
    Public Enum ENUM_ROLE
        UNKOWN
        TELRILIN_PRE_PROBING_PT1
        TELRILIN_PRE_PROBING_PT2
        TELRILIN_FORM_PT1
        TELRILIN_FORM_PT2
        TELRILIN_CORNER_PT 'TELRILIN_CORNER_PT
        TELRILIN_CORNER_PLN 'TELRILIN_CORNER_PLN
        TELRILIN_TNG_PT      ' 7
        TELRILIN_PRE_PROBING_CUT_PT
        TELRILIN_CUT_PT
        TELRILIN_PRE_PROBING_MID_PT
        TELRILIN_MID_PT            ' 11
        TELRILIN_MID_TNG_PT
        TELRILIN_CORNER_TNG_PT
        TELRILIN_EDGE_MID_PT
        TELRILIN_PRE_PROBING_TNG_PT
        TELRILIN_PRE_PROBING_FORM_PT1
    End Enum

    Public Enum ENUM_WRITECASE
        UPDATE_FEATURE
        NEW_CREATED_FEATURE
    End Enum


    ''' <summary>
    ''' UNKNOWN is 0, so it is also the default value of an unset variable of this enum.
    ''' </summary>
    Public Enum ENUM_CSVEXPORTCASE
        UNKNOWN
        VA
        VC
    End Enum

End Class

''' <summary>
''' A hole feature that also carries an artifact: its ID, theoretical and measured diameter and axis
''' vectors, plus the spacer and depth values used for probing.
''' </summary>
Public Class ClsVWStandardPart
    Inherits VW_HOLE
    ''' <summary>
    ''' Assigned by Read_FromCommand_VWStandardpart and passed on to the CSV feature by
    ''' Convert_ToCSVFeature.
    ''' </summary>
    Private _WrappedCmd As ClsCommandWrapper
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _CreationGUID As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _BasePlaneSpacer As Double

    ''' <summary>
    ''' The CSV settings go to VW_HOLE. Later code reads them back as CSVSettings, for example for
    ''' the XML postfix.
    ''' </summary>
    Public Sub New(ByVal CSVSettings As oCSVSettings)
        MyBase.New(CSVSettings)
    End Sub

    Public Property WrappedCmd() As ClsCommandWrapper
        Get
            Return _WrappedCmd
        End Get
        Set(ByVal value As ClsCommandWrapper)
            _WrappedCmd = value
        End Set
    End Property

    <XmlElement(ElementName:="MyCreationGUID")>
    Public Property CreationGUID As String
        Get
            Return _CreationGUID
        End Get
        Set(ByVal value As String)
            _CreationGUID = value
        End Set
    End Property

    <XmlElement(ElementName:="BasePlaneSpacer")>
    Public Property BasePlaneSpacer As Double
        Get
            Return _BasePlaneSpacer
        End Get
        Set(ByVal value As Double)
            _BasePlaneSpacer = value
        End Set
    End Property

    ''' <summary>
    ''' Loads every artifact, spacer and depth value from the command's toolkit data, then copies
    ''' some of them onto Feature. Returns False if any read throws, and fields read before the
    ''' failure keep their new values.
    ''' </summary>
    Public Function Read_VWStandardPartFeature(ByVal cmd As PCDLRN.Command) As Boolean
        Read_VWStandardPartFeature = False
        Try
            Dim iXui, iYui As Integer

            ID = cmd.ID
            CreationGUID = cmd.GetToolkitData("CreationGUID")
            ' GetUniqueID returns the two halves of the command's unique ID through its ByRef
            ' arguments. They are stored as UID.Hi and UID.Lo.
            cmd.GetUniqueID(iXui, iYui)
            UID.Hi = iXui
            UID.Lo = iYui

            MP = cmd.GetToolkitData("VWMP")
            ' Feature must be read before the copies below, because those copies overwrite values
            ' on the object this call returns.
            Feature = ClsVWFeature.Read_VWFeature("", cmd, CType(Me, IVWFeature))
            ArtifactID = cmd.GetToolkitData("ARTIFACT")
            ArtifactTheoDiameter = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("ArtifactTheoDiameter"))


            ' The measured diameter is stored under the key "MeasTheoDiameter", the same key
            ' Update_VWHoleFeature writes it to.
            ArtifactMeasDiameter = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("MeasTheoDiameter"))

            ArtifactTheoVector.I = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("TheoAxisVector.X"))
            ArtifactTheoVector.J = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("TheoAxisVector.Y"))
            ArtifactTheoVector.K = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("TheoAxisVector.Z"))
            ArtifactMeasVector.I = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("MeasAxisVector.X"))
            ArtifactMeasVector.J = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("MeasAxisVector.Y"))
            ArtifactMeasVector.K = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("MeasAxisVector.Z"))

            ' The IDs are assigned straight from toolkit data, with none of the numeric conversion
            ' used for the other values.
            RMeas.IDX = cmd.GetToolkitData("RmeasFeatureXUI")
            RMeas.IDY = cmd.GetToolkitData("RmeasFeatureYUI")
            RMeas.IDZ = cmd.GetToolkitData("RmeasFeatureZUI")

            ActlThickness = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("ActlThickness"))
            ThicknessToggle = cmd.GetToolkitData("ThicknessToggle")

            ' The search mode is stored as a number. CInt rounds it to the nearest integer (ties
            ' go to even) before the cast to ENUM_SUCHLAUF, so a stored 2.0 becomes member 2.
            HOLE_Search = CType(CInt(ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("HOLE_Search"))), oCSVSettings.ENUM_SUCHLAUF)
            HOLE_CheckStamped = ClsVWFeature.Read_BooleanValueFromTKCommand(cmd.GetToolkitData("HOLE_CheckStamped"))
            HOLE_CheckDistanceStamped = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("HOLE_CheckDistanceStamped"))
            HOLE_ShowErrorMessageIfNotStamped = ClsVWFeature.Read_BooleanValueFromTKCommand(cmd.GetToolkitData("HOLE_ShowErrorMessageIfNotStamped"))


            SafeDistance = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("SafeDistance"))

            LongDepth = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("LongDepth"))
            ShortDepth = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("ShortDepth"))
            BasePlaneSpacer = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("BasePlaneSpacer"))
            LongSpacer = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("LongSpacer"))
            ShortSpacer = ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("ShortSpacer"))

            ' These mappings are the reverse of Create_FromCSVFeature: ShortDepth to
            ' TELRILIN_OFFSET_PROBING_PT, ShortSpacer to TELRILIN_DIST_PLANE_PT, theoretical diameter to
            ' Var1.
            Feature.Var1 = ArtifactTheoDiameter
            Feature.ActlThickness = ActlThickness
            Feature.ThicknessToggle = ThicknessToggle
            Feature.TELRILIN_OFFSET_PROBING_PT = ShortDepth
            Feature.TELRILIN_DIST_PLANE_PT = ShortSpacer
            Feature.TELRILIN_STANDARDPART = ArtifactID

            Read_VWStandardPartFeature = True
        Catch exp As Exception
            MessageBox.Show(exp.Message, "VW_GA - Read_VWStandardPartFeature()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Function


    ''' <summary>
    ''' Runs the VW_HOLE update first and then layers the artifact data on top. The diameters are
    ''' written only when the VAR1 change flag is set.
    ''' </summary>
    Public Overrides Function Update_VWHoleFeature(ByRef cmd As PCDLRN.Command, ByRef CSVFeature As ClsCSVFeature) As Boolean
        Update_VWHoleFeature = False
        Try
            Call MyBase.Update_VWHoleFeature(cmd, CSVFeature)

            Dim sMessStrategy As String
            sMessStrategy = CSVFeature.GetMessStrategyName()

            If CSVFeature.IsChangeOn_VAR1 = True Then
                cmd.PutToolkitData(ArtifactTheoDiameter, "ArtifactTheoDiameter")
                cmd.PutToolkitData(ArtifactMeasDiameter, "MeasTheoDiameter")
                ' Reads the value back after writing it. The flag is cleared only when the stored
                ' diameter matches within THRESHOLD.COORD, so it stays set if the write did not
                ' take.
                If System.Math.Abs(ClsVWFeature.Read_DoubleValueFromTKCommand(cmd.GetToolkitData("ArtifactTheoDiameter")) - ArtifactTheoDiameter) < THRESHOLD.COORD Then
                    CSVFeature.IsChangeOn_VAR1 = False
                End If
            End If
            ' The artifact name comes only from the MST parameter pair TELRILIN_STANDARDPART. When
            ' it is given, it is written as "Artifact" and FIND_ARTIFACT is switched off.
            If Not CSVFeature.MST Is Nothing Then
                If Not CSVFeature.MST.ParamPairs.Find_ByParamPairName("TELRILIN_STANDARDPART") Is Nothing Then
                    Dim ArtifactName_CSV As String
                    ArtifactName_CSV = CSVFeature.MST.ParamPairs.Find_ByParamPairName("TELRILIN_STANDARDPART").ParamValue
                    cmd.PutToolkitData(ArtifactName_CSV, "Artifact")
                    cmd.PutToolkitData(False, "FIND_ARTIFACT")
                End If
            End If
            ' The command is computed and redrawn with the new toolkit data before Feature writes
            ' its actual values to it.
            cmd.Compute()
            cmd.ReDraw()
            Feature.Write_ACTL(cmd)

            Update_VWHoleFeature = True
        Catch exp As Exception
            MessageBox.Show(exp.Message, "Update_VWHoleFeature", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Function

    ''' <summary>
    ''' Delegates with a freshly constructed ClsCSVFeature, so the strategy and change flags are
    ''' whatever a new CSV feature reports.
    ''' </summary>
    Public Function Write_VWStandardPartFeature(ByRef cmd As PCDLRN.Command) As Boolean
        Write_VWStandardPartFeature = False
        Try
            ' The result is the return value of the overload.
            Write_VWStandardPartFeature = Write_VWStandardPartFeature(cmd, New ClsCSVFeature)
        Catch exp As Exception
            MessageBox.Show(exp.Message, "Write_VWStandardPartFeature()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Function

    ''' <summary>
    ''' Only the six TELRILIN_L strategies are accepted; any other name shows a message and returns
    ''' False. Because cmd is ByRef, the caller gets back the newly added command in place of the
    ''' one passed in.
    ''' </summary>
    Public Function Write_VWStandardPartFeature(ByRef cmd As PCDLRN.Command, ByRef CSVFeature As ClsCSVFeature) As Boolean
        Write_VWStandardPartFeature = False
        Try
            Dim hFeatures As PCDLRN.Commands
            Dim tmpTimeBegin As Date
            Dim lockDiff As System.TimeSpan = Nothing
            Dim sMessStrategy As String

            hFeatures = cmd.Parent
            tmpTimeBegin = Date.Now
            sMessStrategy = CSVFeature.GetMessStrategyName()

            Select Case sMessStrategy
                Case "TELRILIN_LA", "TELRILIN_LB", "TELRILIN_LC", "TELRILIN_LD", "TELRILIN_LF", "TELRILIN_LG"
                    ' The new command is created from the creation GUID and takes its place in the
                    ' parent's command list.
                    cmd = hFeatures.AddByCreationGuid(m_sCreationGUID, True)
                Case Else
                    MessageBox.Show(" Write_VWGAFeature - Not supported MessStrategie: " + sMessStrategy)
                    Exit Function
            End Select

            If cmd Is Nothing Then
                Write_VWStandardPartFeature = False
                Exit Function
            End If

            Select Case sMessStrategy
                ' The VWMP value is "VW" plus the last two letters of the strategy plus the
                ' postfix. For example, TELRILIN_LB gives "VWLB" followed by XMLPostFix.
                Case "TELRILIN_LA"
                    ' The VWMP value is the strategy name without "G_" plus the settings postfix,
                    ' e.g. TELRILIN_LA gives "VWLA" followed by XMLPostFix.
                    cmd.PutToolkitData("VWLA" + CSVSettings.XMLPostFix, "VWMP")
                Case "TELRILIN_LB"
                    cmd.PutToolkitData("VWLB" + CSVSettings.XMLPostFix, "VWMP")
                Case "TELRILIN_LC"
                    cmd.PutToolkitData("VWLC" + CSVSettings.XMLPostFix, "VWMP")
                Case "TELRILIN_LD"
                    cmd.PutToolkitData("VWLD" + CSVSettings.XMLPostFix, "VWMP")
                Case "TELRILIN_LF"
                    cmd.PutToolkitData("VWLF" + CSVSettings.XMLPostFix, "VWMP")
                Case "TELRILIN_LG"
                    cmd.PutToolkitData("VWLG" + CSVSettings.XMLPostFix, "VWMP")
            End Select

            ' The change flags are set before the update, because Update_VWHoleFeature checks them
            ' (for example IsChangeOn_VAR1) to decide what to write.
            CSVFeature.SetIsChangeStatus()
            If Update_VWHoleFeature(cmd, CSVFeature) Then
                lockDiff = New System.TimeSpan(Date.Now.Ticks - tmpTimeBegin.Ticks)
                Write_VWStandardPartFeature = True
            End If
            Exit Function

        Catch exp As Exception
            MessageBox.Show(exp.Message, "Write_VWStandardPartFeature()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Function

    ''' <summary>
    ''' Builds the CSV feature from Feature with -1 as the second argument, then overrides the name,
    ''' Var1, the wrapper and the image. Returns Nothing if anything throws.
    ''' </summary>
    Public Function Convert_ToCSVFeature() As ClsCSVFeature
        Convert_ToCSVFeature = Nothing
        Try
            CSVFeature = Feature.Convert_ToCSVFeature(Me, -1)
            CSVFeature.WrappedCmd = WrappedCmd
            CSVFeature.CSVFeatureName = ID
            ' The diameter is formatted with three decimals, so 12.5 becomes "12.500".
            CSVFeature.Var1 = String.Format("{0,0:0.000}", ArtifactTheoDiameter)
            CSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.vw1
            ' Only an exact match on Feature.MP changes the image. Any other value keeps vw1.
            Select Case Feature.MP
                Case "VWLA", "VWLF"
                    CSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_cone_feature
                Case "VWLC"
                    CSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_sphere_feature
                Case "VWLB", "VWLD", "VWLG"
                    CSVFeature.PCDFeatureBitmapSourceUri = GlobalImageSourceUriClass.auto_cylinder_feature
            End Select
            Return CSVFeature
        Catch exp As Exception
            MessageBox.Show(exp.Message + vbCrLf + vbCrLf + ID, "Convert_ToCSVFeature", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Function

    ''' <summary>
    ''' Because it is declared Shadows, this version runs only through a ClsVWStandardPart
    ''' reference, not through a VW_HOLE one. It returns Me even when an exception was caught.
    ''' </summary>
    Public Shadows Function Create_FromCSVFeature(ByVal CSVFeature As ClsCSVFeature) As IVWFeature
        Create_FromCSVFeature = Me
        Try
            MyBase.Create_FromCSVFeature(CSVFeature)
            Me.Feature.CSVSettings = CSVSettings

            Me.ShortSpacer = CDbl(CSVFeature.GetTELRILIN_DIST_PLANE_PT())
            Me.ShortDepth = CDbl(CSVFeature.GetTELRILIN_OFFSET_PROBING())

            ' The long spacer is always 2.0 more than the short spacer, so 3.0 gives 5.0.
            ' LongDepth and SafeDistance are fixed constants here.
            Me.LongSpacer = Me.ShortSpacer + 2.0
            Me.LongDepth = 3.5

            Me.SafeDistance = 10.0


            ' An empty Var1 leaves both diameters unchanged. Non-numeric text throws in CDbl and
            ' ends the method with a message.
            If Not String.IsNullOrEmpty(CSVFeature.Var1) Then
                Me.ArtifactTheoDiameter = CDbl(CSVFeature.Var1)
                Me.ArtifactMeasDiameter = CDbl(CSVFeature.Var1)
            End If
        Catch exp As Exception
            MessageBox.Show(exp.Message + vbCrLf + vbCrLf + ID, "Convert_ToCSVFeature", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Function

    ''' <summary>
    ''' The order matters: the wrapper is built first, then the VW_HOLE base read runs, then this
    ''' class's own values are read.
    ''' </summary>
    Public Function Read_FromCommand_VWStandardpart(ByVal cmd As PCDLRN.Command, ByRef Parent As IVWFeature) As Boolean
        Read_FromCommand_VWStandardpart = False
        Try
            ' First read the Wrapper
            WrappedCmd = New ClsCommandWrapper(cmd, Nothing)

            ' Then VW_HOLE
            Call MyBase.Read_FromCommand_VWHoleFeature(cmd, Parent)

            ' Then own informations

            CreationGUID = cmd.GetToolkitData("CreationGUID")


            ' Var1 gets whatever ArtifactTheoDiameter holds after the base read.
            Feature.Var1 = ArtifactTheoDiameter
            Read_FromCommand_VWStandardpart = True

        Catch exp As Exception
            MessageBox.Show(exp.Message, "VW_GA - Read_FromCommand_VWStandardpart()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Function
    ''' <summary>
    ''' Delegates to the full overload with a new set of TELRILIN defaults in which T1 counts as
    ''' already written, and with Feature.MP as the type.
    ''' </summary>
    Public Shared Function Write_ToCSVFile(ByRef locCSVWriter As StreamWriter _
                                            , VWStandardPart As ClsVWStandardPart _
                                            , ByRef iTG As Integer _
                                            , ByRef iMST As Integer _
                                            , ByVal CSVSettings As oCSVSettings) As Boolean
        Write_ToCSVFile = False
        Try
            Dim TELRILIN_DefaultParams As New oAllDefaults_TELRILIN

            TELRILIN_DefaultParams.IsT1WrittenToTheCSVFile = True

            ' The result is the return value of the overload. The defaults are new for each call, with T1
            ' marked as written.
            Write_ToCSVFile = Write_ToCSVFile(locCSVWriter, TELRILIN_DefaultParams, VWStandardPart, iTG, iMST, VWStandardPart.Feature.MP, CSVSettings)
        Catch exp As Exception
            MessageBox.Show(exp.Message, "Write_ToCSVFile", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Function

    ''' <summary>
    ''' Writes a Standard Part Feature to a CSVFile
    ''' </summary>
    ''' <param name="locCSVWriter"></param>
    ''' <param name="TELRILIN_DefaultParams"></param>
    ''' <param name="VWStandardPart"></param>
    ''' <param name="iTG"></param>
    ''' <param name="iMST"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Write_ToCSVFile(ByRef locCSVWriter As StreamWriter _
                                         , TELRILIN_DefaultParams As oAllDefaults_TELRILIN _
                                         , VWStandardPart As ClsVWStandardPart _
                                         , ByRef iTG As Integer _
                                         , ByRef iMST As Integer _
                                         , ByVal sTELRILIN_Type As String _
                                         , ByVal CSVSettings As oCSVSettings) As Boolean
        ' Builds the MST line for this part and passes it, with the feature, to
        ' ClsVWFeature.Write_ToCSVFile. Returns True once that call comes back without throwing,
        ' whatever that call returned.
        Write_ToCSVFile = False
        Try

            Dim locDELPFeature As New LC(VWStandardPart)

            ' MST, Name, anzParamPairs, VWLA, PCDVWG_DIST_PLANE_PT, 3.0

            Dim sMST As String = VWStandardPart.MP.Substring(2, 2)
            ' Characters 2 and 3 of MP pick the strategy, e.g. "VWLA..." gives "LA" and "TELRILIN_LA".
            ' An MP shorter than four characters throws, and the method returns False.
            Dim sTELRILIN_Name As String = "TELRILIN_" & sMST ' Kann hier verwendet werden, cause VWStandardPart unterscheided keinen Legacy Sonderfall 

            Dim valArtifact As oParamPair = VWStandardPart.CSVFeature.MST.ParamPairs.Find_ByParamPairName("TELRILIN_STANDARDPART")
            Dim sTELRILIN_StandardPart As oParamPair = VWStandardPart.CSVFeature.MST.ParamPairs.Find_ByParamPairName("TELRILIN_STANDARDPART")

            ' Writes the MST line of the Ups into the csv file.
            Dim sMST_Line As String = "MST,MST" _
                                    + CStr(iMST) + "," _
                                    + CStr((VWStandardPart.CSVFeature.MST.ParamPairs.Count * 2) + 1) + "," _
                                    + sTELRILIN_Name


            ' Values are trimmed and names are not, and a comma inside either would split the
            ' field.
            For Each ParamPair As oParamPair In VWStandardPart.CSVFeature.MST.ParamPairs
                sMST_Line = sMST_Line + "," + ParamPair.ParamName + "," + ParamPair.ParamValue.Trim
            Next


            ' iMST is ByRef, so the caller's counter moves on for the next MST line. It is
            ' increased after this line is built and before the call below.
            iMST = iMST + 1

            ' iTG is passed on ByRef, so any change the shared writer makes to it reaches this
            ' method's caller.
            Call ClsVWFeature.Write_ToCSVFile(locCSVWriter, VWStandardPart.Feature, TELRILIN_DefaultParams, iTG, CSVSettings, sMST_Line, Nothing)

            Write_ToCSVFile = True
            Exit Function


        Catch exp As Exception
            MessageBox.Show(exp.Message, "ClsVWStandardPart - Write_ToCSVFile()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Function


End Class


End Namespace
