' Sets up a feature's helper objects, builds CSV features and CSV operations from it, and reads
' dimension flags and T1–T3 comment lines from the measurement program around a related location
' dimension. A failure in any method is caught and shown in a message box, and the method then
' returns False, zero or Nothing, so callers must check the return value because no exception
' reaches them. GetLoctionDimensionAndComments moves the program's command cursor while it scans
' and then puts it back behind the command that was current on entry. Convert_ToCSV_OPR picks its
' branch from CSVExportCase and gives back an operation only when exactly two source features are
' found in the supplied feature list.
#Region "Imports"

Imports Common.Resources
Imports PCDLRN
Imports System.Windows

#End Region

#Region "Namespace"

Namespace ProcessINSFile
#End Region

#Region "ClsVWFeature (Implementation)"

    Partial Public Class ClsVWFeature
        Inherits ClsVWFeatureBase
        Implements IVWFeature



#Region "Constants-Region"

#End Region

#Region "Property Member variables"

#End Region

#Region "Member variables"

#End Region

#Region "CTOR/DTOR"

#End Region

#Region "Initialize-Region"

        ''' <summary>
        ''' Creates every collection, point, vector, tolerance and UID backing object in one pass,
        ''' so later code can write axis tolerances and coordinates without null checks. Returns
        ''' True only if every allocation succeeds; if one throws, the fields created before it stay
        ''' set, the rest stay as they were, and the result is False.
        ''' </summary>
        Private Function InitializeProperties() As Boolean

            ' -- Declarations

            Dim bReturn As Boolean = False
            Dim sMethodName As String = String.Format("{0} - {1}", ConstClassName, "InitializeProperties")

            ' -- Coding

            Try
                _CSVFeature = New ClsCSVFeature()
                _RMeas = New oRMEAS()
                _FeatureListForCSVExport = New List(Of String)
                _PCDCommandsWithReferences = New List(Of oRefID)
                _ChangeManagerProfileDimensions = New ChangeManager_ProfileDimensionCommands()
                _ChangeManagerLocationDimensionCommands = New ChangeManager_LocationDimensionCommands()
                _ChangeManager_AlignmentsCommands_RotateToFeature = New ChangeManager_TransOffset_AlignCmds
                _ChangeManager_ThicknessAlignmentCommand = New List(Of ChangeManager_ThicknessAlignmentCommand)
                _ChangeManager_KonturPunktMoves = New List(Of Command)
                _ChangeManager_KonturPunktMovesBehindFeatureAndBeforeELabel = New List(Of Command)
                _ACTL = New oPoint
                _THEO = New oPoint
                _TARG = New oPoint
                _ReportVector = New oIJK
                _SurfaceVector = New oIJK
                _SurfaceVectorTheo = New oIJK
                _SurfaceVectorTarg = New oIJK
                _SurfaceReportVector = New oIJK
                _SlotVectorTheo = New oIJK
                _SlotVectorTarg = New oIJK
                _PlaneVector = New oIJK
                _DimAxis_X = New oTol
                _DimAxis_Y = New oTol
                _DimAxis_Z = New oTol
                _DimAxis_RT = New oTol
                _DimAxis_D = New oTol
                _DimAxis_L = New oTol
                _UID = New Common.PCDWrapper.ClsUID()
                bReturn = True
            Catch ex As Exception
                MessageBox.Show(ex.Message, sMethodName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return bReturn

        End Function

        ''' <summary>
        ''' Gives "&lt;command ID&gt; - &lt;feature ID&gt;" when a PCD command with a non-empty ID
        ''' is attached, for example "PNT1 - X"; otherwise it gives the feature ID alone.
        ''' </summary>
        Public Overrides Function ToString() As String
            If Not PCDCmd Is Nothing AndAlso Not String.IsNullOrEmpty(PCDCmd.ID) Then
                Return String.Format("{0} - {1}", PCDCmd.ID, ID)
            Else
                Return String.Format("{0}", ID)
            End If
        End Function

#End Region

#Region "Partial class implementation"

        ''' <summary>
        ''' Fills a new ClsVWFeature from a newly created ClsCSVFeature: the name, the twelfth
        ''' character of the name as ERule, the same coordinates for THEO and ACTL, up to three text
        ''' items, and the axis tolerances. The CSV feature is the value returned. If anything
        ''' throws, the message is shown and the result is Nothing.
        ''' </summary>
        Public Shared Function ConvertToCSVFeature() As ClsCSVFeature
            Dim ExportFeature As ClsCSVFeature = Nothing
            Try
                Dim CSVFeature As ClsCSVFeature = New ClsCSVFeature()
                Dim Feature As ClsVWFeature = New ClsVWFeature()

                With CSVFeature
                    Feature.ID = .CSVFeatureName
                    ' Substring(11, 1) throws when the name is shorter than 12 characters, so such
                    ' a name ends in the Catch and the method returns Nothing.
                    Feature.ERule = .CSVFeatureName.Substring(11, 1)
                    Feature.THEO = New oPoint(.X, .Y, .Z, .I, .J, .K)
                    Feature.ACTL = New oPoint(.X, .Y, .Z, .I, .J, .K)
                    Feature.DimensionID = .CSVFeatureName
                    ' Only text items 0, 1 and 2 are used, as T1, T2 and T3; any further items are
                    ' skipped.
                    For i = 0 To .TXT.Items.Count - 1
                        Dim val As String = .TXT.Items(i)
                        If val IsNot "" Then
                            Select Case i
                                Case 0
                                    Feature.T1 = val
                                Case 1
                                    Feature.T2 = val
                                Case 2
                                    Feature.T3 = val
                            End Select
                        End If
                    Next
                    ' Each tolerance type code picks the axis it fills. Lower tolerances are
                    ' stored negated, so Upper 0.2 and Lower 0.1 become UpTol 0.2 and LoTol -0.1.
                    For Each Tol In .TG.TolItems
                        Dim sTolType As String = Tol.Type
                        Select Case sTolType
                            Case "10" 'X
                                Feature.DimAxis_X.UpTol = Tol.Upper
                                Feature.DimAxis_X.LoTol = -Tol.Lower
                            Case "11" 'Y
                                Feature.DimAxis_Y.UpTol = Tol.Upper
                                Feature.DimAxis_Y.LoTol = -Tol.Lower
                            Case "12" 'Z
                                Feature.DimAxis_Z.UpTol = Tol.Upper
                                Feature.DimAxis_Z.LoTol = -Tol.Lower
                            Case "13" 'D
                                Feature.DimAxis_D.UpTol = Tol.Upper
                                Feature.DimAxis_D.LoTol = -Tol.Lower
                            Case "4" 'L
                                ' For the listed feature types, a type "4" tolerance goes to the D
                                ' axis instead of L.
                                Select Case .PCDFeatureFeatureType
                                    Case CType(648, OBTYPE), CType(654, OBTYPE), CType(656, OBTYPE), CType(657, OBTYPE)
                                        Feature.DimAxis_D.UpTol = Tol.Upper
                                        Feature.DimAxis_D.LoTol = -Tol.Lower
                                    Case Else
                                        Feature.DimAxis_L.UpTol = Tol.Upper
                                        Feature.DimAxis_L.LoTol = -Tol.Lower
                                End Select
                            Case "2" 'RT
                                Feature.DimAxis_RT.UpTol = Tol.Upper
                                Feature.DimAxis_RT.LoTol = -Tol.Lower
                        End Select

                    Next

                End With

                ExportFeature = CSVFeature
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ConvertToCSVFeature", MessageBoxButton.OK, MessageBoxImage.Exclamation)

            End Try

            Return ExportFeature
        End Function

        ''' <summary>
        ''' Turns a text value into a Double with CDbl, so the current culture's number format
        ''' applies. Null or empty input gives 0, and text that cannot be parsed shows a message and
        ''' also gives 0.
        ''' </summary>
        Public Shared Function Read_DoubleValueFromTKCommand(ByVal sValue As String) As Double
            Dim dReturn As Double = 0
            Try
                If Not String.IsNullOrEmpty(sValue) Then
                    dReturn = CDbl(sValue)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Read_DoubleValueFromTKCommand", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return dReturn
        End Function
        ''' <summary>
        ''' Uses CBool, which accepts "True"/"False" and numeric text, where any non-zero number is
        ''' True. Null or empty input gives False, and text that cannot be converted shows a message
        ''' and gives False.
        ''' </summary>
        Public Shared Function Read_BooleanValueFromTKCommand(ByVal sValue As String) As Boolean
            Dim bReturn As Boolean = False
            Try
                If Not String.IsNullOrEmpty(sValue) Then
                    bReturn = CBool(sValue)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Read_BooleanValueFromTKCommand", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return bReturn
        End Function


        ''' <summary>
        ''' Sets the IsDimension flags from the dimension commands directly behind the related
        ''' location dimension, and takes T1–T3 from the nearest comment directly above it. The
        ''' command cursor is moved during both scans and restored at the end. Flags and T values
        ''' that are not found keep their earlier values.
        ''' </summary>
        Public Function GetLoctionDimensionAndComments(_RelatedLocDimension As Common.PCDWrapper.ClsCommandWrapper,
                                                       wPP As Common.PCDWrapper.ClsCommandsWrapper,
                                                       _DimensionList As List(Of Common.PCDWrapper.ClsCommandWrapper)) As Boolean

            ' -- Declarations

            Dim bReturn As Boolean = False
            Dim sMethodName As String = String.Format("{0} - {1}", ConstClassName, "GetLoctionDimensionAndComments")

            ' -- Coding

            Try
                ' The UID of the command that is current on entry is saved here, so the cursor can
                ' be put back behind it once both scans are done.
                Dim CurrentCmd As PCDLRN.Command = _RelatedLocDimension.Command.Parent.CurrentCommand
                Dim oCurrentUid As New Common.PCDWrapper.ClsUID(CurrentCmd)

                'Find the related Dimension Commands
                Dim PCDToolCmd As PCDLRN.Command = _RelatedLocDimension.Uid.FindCommandAndPositionCursorBehindIt()
                Dim cmdList As New List(Of Common.PCDWrapper.ClsCommandWrapper)
                ' This collects only the run of dimension commands directly behind the related
                ' location dimension and stops at the first command that is not a dimension, or
                ' at the end of the program.
                While PCDToolCmd.IsDimension
                    cmdList.Add(New Common.PCDWrapper.ClsCommandWrapper(PCDToolCmd, Nothing))
                    If Not PCDToolCmd.Next() Then Exit While
                End While
                ' Only location-axis dimensions set a flag, and only the letters X, Y, Z and RT
                ' are handled. Flags are only ever set to True here, never cleared.
                Dim d = (From x In cmdList
                         Select x.WDimension).ToList()
                For Each Dimension In d
                    If Dimension.IsLocationAxis Then
                        Select Case Dimension.AxisLetter
                            Case "X"
                                IsDimensionX = True
                            Case "Y"
                                IsDimensionY = True
                            Case "Z"
                                IsDimensionZ = True
                            Case "RT"
                                IsDimensionRT = True
                        End Select
                    End If
                Next

                'Find the related T1,T2,T3 Comment
                PCDToolCmd = _RelatedLocDimension.Uid.FindCommandAndPositionCursorAboveIt()
                Dim cmtList As New List(Of Common.PCDWrapper.ClsCommandWrapper)
                ' The walk goes backwards over consecutive comment commands, so the first entry in
                ' cmtList is the comment closest above the dimension.
                While PCDToolCmd.IsComment
                    cmtList.Add(New Common.PCDWrapper.ClsCommandWrapper(PCDToolCmd, Nothing))
                    PCDToolCmd.Prev()
                End While

                Dim T1T2T3Cmt = (From x In cmtList
                                 Select x.WComment).FirstOrDefault
                ' Lines are assigned by position: a two-line comment sets T1 and T2 and leaves T3
                ' unchanged. No comment above the dimension leaves all three unchanged.
                If T1T2T3Cmt IsNot Nothing Then
                    If T1T2T3Cmt.CommentLines.Count > 2 Then T3 = T1T2T3Cmt.CommentLines(2)
                    If T1T2T3Cmt.CommentLines.Count > 1 Then T2 = T1T2T3Cmt.CommentLines(1)
                    If T1T2T3Cmt.CommentLines.Count > 0 Then T1 = T1T2T3Cmt.CommentLines(0)
                End If

                ' Puts the cursor back behind the saved command, undoing the moves made by both
                ' scans.
                oCurrentUid.FindCommandAndPositionCursorBehindIt()
                bReturn = True
            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & vbNewLine & Me.ID, sMethodName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return bReturn

        End Function

        Public Function Write_ACTL(ByVal cmd As PCDLRN.Command) As Boolean
            Dim bReturn As Boolean = False
            Try
                bReturn = True
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Write_ACTL", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return bReturn
        End Function

        ''' <summary>
        ''' Builds a CSV operation named after this feature, using the branch chosen by
        ''' CSVExportCase. VA gives a DIST operation from the first distance dimension. VC gives a
        ''' SYM operation from the two feature references in this feature's command. The result is
        ''' Nothing for UNKNOWN, when fewer or more than two features are found in
        ''' ListOfICSVFeatures, or when anything fails.
        ''' </summary>
        Public Function Convert_ToCSV_OPR(ListOfICSVFeatures As ICSVFeatures) As CSV_OPR
            Dim CSV_OPR As CSV_OPR = Nothing
            Try
                Dim CSVOperation = New CSV_OPR
                CSVOperation.Name = Me.ID
                Dim sSourceFeature As String = String.Empty
                Dim sDestinationFeature As String = String.Empty

                ' -- Decide which CSV-Export Variant (case) to execute!
                Select Case Me.CSVExportCase 'Auto-detection!

                    ' T1–T3 are copied from the distance dimension. A Nothing dimension makes the
                    ' next lines throw, and the method then returns Nothing.
                    Case ENUM_CSVEXPORTCASE.VA 'DIST
                        CSVOperation.OperationType = "DIST"
                        Dim Dc As ChangeManager_DistanceDimensionCommand = Me.ChangeManagerDistanceDimensions.GetFirstDistanceDimensionCommand()
                        Me.T1 = Dc.T1
                        Me.T2 = Dc.T2
                        Me.T3 = Dc.T3
                        Dim PCDDMSCmd As PCDLRN.Commands = Dc.Cmd.Parent
                        ' A reference containing ".ITEM[" is resolved to its internal feature
                        ' through ESFInfo. The source feature's theoretical XYZ goes into
                        ' THEO.X/Y/Z, while the destination's XYZ below goes into THEO.I/J/K, so
                        ' THEO holds both end points.
                        If Dc.RefId1.Contains(".ITEM[") Then
                            Dim DREFID As New GiveMe.ESFInfo(Dc.RefId1, PCDDMSCmd)
                            Me.THEO.X = DREFID.InternalFeatureData.THEO.X
                            Me.THEO.Y = DREFID.InternalFeatureData.THEO.Y
                            Me.THEO.Z = DREFID.InternalFeatureData.THEO.Z
                            sSourceFeature = DREFID.InternalFeatureID
                        Else
                            sSourceFeature = Dc.Feat1.ID
                        End If
                        ' The order is source first, then destination. Each name that is found is
                        ' also appended to FeatureListForCSVExport, and it stays there even when
                        ' the operation is later rejected for not having two features.
                        Dim ClsCSVFeatureFROM = ClsCSVFeatures.Find_CSVFeatureByName(sSourceFeature, ListOfICSVFeatures)
                        If ClsCSVFeatureFROM IsNot Nothing Then
                            CSVOperation.FeatureInExecutionOrder.Add(ClsCSVFeatureFROM)
                            FeatureListForCSVExport.Add(sSourceFeature)
                        End If
                        If Dc.RefId2.Contains(".ITEM[") Then
                            Dim DREFID As New GiveMe.ESFInfo(Dc.RefId2, PCDDMSCmd)
                            Me.THEO.I = DREFID.InternalFeatureData.THEO.X
                            Me.THEO.J = DREFID.InternalFeatureData.THEO.Y
                            Me.THEO.K = DREFID.InternalFeatureData.THEO.Z
                            sDestinationFeature = DREFID.InternalFeatureID
                        Else
                            sDestinationFeature = Dc.Feat2.ID
                        End If
                        Dim ClsCSVFeatureTO = ClsCSVFeatures.Find_CSVFeatureByName(sDestinationFeature, ListOfICSVFeatures)
                        If ClsCSVFeatureTO IsNot Nothing Then
                            CSVOperation.FeatureInExecutionOrder.Add(ClsCSVFeatureTO)
                            FeatureListForCSVExport.Add(sDestinationFeature)
                        End If
                        If CSVOperation.FeatureInExecutionOrder.Count <> 2 Then
                            CSV_OPR = Nothing
                        Else
                            ' -1 is passed to Convert_ToCSVFeature as its second argument for both
                            ' DIST and SYM.
                            CSVOperation.CSVFeature = Me.Convert_ToCSVFeature(Me, -1)
                            CSV_OPR = CSVOperation
                        End If

                    Case ENUM_CSVEXPORTCASE.VC 'SYM
                        CSVOperation.OperationType = "SYM"
                        Dim PCDDMSCmd As PCDLRN.Commands = PCDCmd.Parent
                        If ChangeManagerLocationDimensionCommands IsNot Nothing Then
                            Dim LOC_DIM As ChangeManager_LocationDimensionCommand = Nothing
                            ' An exact match of the start location's Feat1 with this ID wins and
                            ' ends the search. Otherwise the first dimension whose start ID
                            ' contains this ID is kept. A later exact match still replaces that
                            ' partial match.
                            For Each LocationDimension As ChangeManager_LocationDimensionCommand In Me.ChangeManagerLocationDimensionCommands
                                'String.Equals(...) instead of FindByValue(..) due to UNC references in older Steuerdateien
                                If String.Equals(New Common.PCDWrapper.ClsDimensionCommandWrapper(LocationDimension.DIMENSION_START_LOCATION.Parent, Nothing).Feat1, Me.ID) Then
                                    LOC_DIM = LocationDimension
                                    Exit For
                                End If
                                If LOC_DIM Is Nothing AndAlso LocationDimension.DIMENSION_START_LOCATION.ID.Contains(Me.ID) Then
                                    LOC_DIM = LocationDimension
                                End If
                            Next
                            ' Only axes that exist on the matched dimension set their flag and
                            ' tolerance, with Minus stored negated; for example, Plus 0.5 and
                            ' Minus 0.3 become UpTol 0.5 and LoTol -0.3. Axes that do not exist
                            ' keep their earlier values.
                            If LOC_DIM IsNot Nothing Then
                                If LOC_DIM.DIMENSION_X_LOCATION IsNot Nothing Then
                                    Me.IsDimensionX = True
                                    Me.DimAxis_X.UpTol = LOC_DIM.DIMENSION_X_LOCATION.Plus
                                    Me.DimAxis_X.LoTol = -LOC_DIM.DIMENSION_X_LOCATION.Minus
                                End If
                                If LOC_DIM.DIMENSION_Y_LOCATION IsNot Nothing Then
                                    Me.IsDimensionY = True
                                    Me.DimAxis_Y.UpTol = LOC_DIM.DIMENSION_Y_LOCATION.Plus
                                    Me.DimAxis_Y.LoTol = -LOC_DIM.DIMENSION_Y_LOCATION.Minus
                                End If
                                If LOC_DIM.DIMENSION_Z_LOCATION IsNot Nothing Then
                                    Me.IsDimensionZ = True
                                    Me.DimAxis_Z.UpTol = LOC_DIM.DIMENSION_Z_LOCATION.Plus
                                    Me.DimAxis_Z.LoTol = -LOC_DIM.DIMENSION_Z_LOCATION.Minus
                                End If
                            End If
                        End If

                        ' Source and destination names are read from this command's expressions
                        ' with field-type code 3, at indices 1 and 2. Unlike the DIST branch, they
                        ' are not added to FeatureListForCSVExport.
                        sSourceFeature = Me.PCDCmd.GetExpression(CType(3, PCDLRN.ENUM_FIELD_TYPES), 1)
                        If sSourceFeature.Contains(".ITEM[") Then
                            Dim DREFID As New GiveMe.ESFInfo(sSourceFeature, PCDDMSCmd)
                            sSourceFeature = DREFID.InternalFeatureID
                        End If
                        Dim ClsCSVFeatureFROM = ClsCSVFeatures.Find_CSVFeatureByName(sSourceFeature, ListOfICSVFeatures)
                        If ClsCSVFeatureFROM IsNot Nothing Then
                            CSVOperation.FeatureInExecutionOrder.Add(ClsCSVFeatureFROM)
                        End If
                        sDestinationFeature = Me.PCDCmd.GetExpression(CType(3, PCDLRN.ENUM_FIELD_TYPES), 2)
                        If sDestinationFeature.Contains(".ITEM[") Then
                            Dim DREFID As New GiveMe.ESFInfo(sDestinationFeature, PCDDMSCmd)
                            sDestinationFeature = DREFID.InternalFeatureID
                        End If
                        Dim ClsCSVFeatureTO As ClsCSVFeature = ClsCSVFeatures.Find_CSVFeatureByName(sDestinationFeature, ListOfICSVFeatures)
                        If ClsCSVFeatureTO IsNot Nothing Then
                            CSVOperation.FeatureInExecutionOrder.Add(ClsCSVFeatureTO)
                        End If
                        If CSVOperation.FeatureInExecutionOrder.Count <> 2 Then
                            CSV_OPR = Nothing
                        Else
                            ' -- Add default properites, defined in Settings etc.
                            Dim ClsCSVFeatureFinal As New ClsCSVFeature
                            ' A new CSV feature, named after this feature and carrying its CSV
                            ' settings, is passed with empty point wrappers to
                            ' Read_VWFeatureFromIsFeatureCmd in the IsVC update case. The
                            ' conversion below then builds the operation's feature from Me.
                            With ClsCSVFeatureFinal
                                .CSVFeatureName = Me.ID
                                .CSVSettings = Me.CSVSettings
                            End With
                            Dim pACTL As New Common.PCDWrapper.ClsPCDPointDataWrapper
                            Dim pTHEO As New Common.PCDWrapper.ClsPCDPointDataWrapper
                            Dim pTARG As New Common.PCDWrapper.ClsPCDPointDataWrapper
                            Dim pREPV As New Common.PCDWrapper.ClsPCDPointDataWrapper

                            'Beim Lesen des Features nur Tolericeran (T1...T3) heraus kopieren.
                            ' D.h... die echten Komentare muessen erhalten bleiben!!!!
                            Me.Read_VWFeatureFromIsFeatureCmd(ClsCSVFeatureFinal, Me, pTARG, pREPV, pTHEO, pACTL, Me.PCDCmd, ENUM_UPDATE_CASE.IsVC)
                            CSVOperation.CSVFeature = Me.Convert_ToCSVFeature(Me, -1)
                            CSV_OPR = CSVOperation
                        End If

                    Case ENUM_CSVEXPORTCASE.UNKNOWN
                        CSV_OPR = Nothing

                    ' Any other export case throws here; the Catch below turns it into a message
                    ' box and a Nothing result.
                    Case Else
                        Throw New Exception("CSVExportCase not yet supported: " & CSVExportCase)
                End Select
            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & vbNewLine & ID, "VWFeature - Convert_ToCSV_OPR()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return CSV_OPR
        End Function

#End Region

    End Class

#End Region

End Namespace
