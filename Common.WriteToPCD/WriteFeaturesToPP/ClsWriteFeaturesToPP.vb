' Sets up the state needed to write measurement features into the active PC-DMIS part program, and
' provides shared helpers for the program header and for alignments. Each constructor passes its
' inputs to AssignObjects, which stores the application, the command collection, the current
' command, the default auto-feature templates, the language and the flags in fields. It also reads
' retract and prehit at the current command and captures the start alignment's machine-to-part
' matrix. Only when AssignObjects returns True does a constructor store the XML flag, the search
' setting, the CSV feature set and the worker. Failures are reported through message boxes rather
' than thrown, so an instance can end up only partly initialised, and some choices are persisted
' in My.Settings as a side effect. The shared helpers read the clearance plane from the header
' assignments into CLEARANCE_PLANE, and insert a named alignment at a found position before
' resetting the insertion point.
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports Common.ConstantsPCD.Language
Imports Common.ProcessIPDFile.ProcessIPDFile
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.ProcessThePPCommands
Imports Common.ProcessThePPCommands.ProcessThePPCommands
Imports Common.Localization.CSVConverterView.ViewModel
Imports Common.SerializableCommentClasses

Namespace WriteFeaturesToPP
  ''' <summary>
  ''' Die Einstellungen werden in My.Settings abgelegt.
  ''' </summary>
  Partial Public Class ClsWriteFeaturesToPP
#Region "Fields"

    ''' <summary>
    ''' Set by AssignObjects; the short constructor passes Nothing here.
    ''' </summary>
    Private myVALVIVIAPlanProperties As Common.ProcessINSFile.ProcessINSFile.AudiplanProperties
    ''' <summary>
    ''' The collection and command handed in by the caller, kept apart from m_Cmds, which
    ''' AssignObjects takes from the active part program; AssignObjects fails if either of these two
    ''' is Nothing.
    ''' </summary>
    Private cmds As PCDLRN.Commands
    Private cmd As PCDLRN.Command
    ''' <summary>
    ''' Holds the caller's lists by reference; the short constructor passes Nothing for both.
    ''' </summary>
    Private MyPPDimensions As List(Of oOnePPDimension)
    Private MyPPComments As List(Of oOnePPComment)

    Private Shared ReadOnly i_CSVFeaturesThatWillBeWritten As Integer = 0
    Private Shared i_CSVFeatureCurrent As Integer = 0

    ''' <summary>
    ''' The CSV constructor sets this before calling AssignObjects, so it holds the worker even when
    ''' assignment fails, whereas m_AsyncWorker is set only on success.
    ''' </summary>
    Public i_AsyncWorker As BackgroundWorker

    Private ReadOnly oDefIPD As IPDFile
    Private ReadOnly SchreibeCSVFeature As ClsSchreibeCSVFeature
    Private ReadOnly SchreibeOprFeature As ClsSchreibeOPR
    ''' <summary>
    ''' Looked up in the WPF application resources under the key "AppLocalize"; TryCast leaves it
    ''' Nothing when the resource is missing or of another type.
    ''' </summary>
    Private ReadOnly Localize As Common.Localization.CSVConverterView.ViewModel.Localize

#End Region 'Fields

#Region "Constants"

    Private Const ConstClassName As String = "ClsWriteFeaturesToPP"

    ''' <summary>
    ''' Shared across all instances and calls, and NaN until LeseNorralorHeader finds the
    ''' clearance-plane assignment. Test it with Double.IsNaN, because every comparison with NaN is
    ''' False.
    ''' </summary>
    Public Shared Property CLEARANCE_PLANE As Double = Double.NaN

#End Region 'Constants

    ''' <summary>
    ''' Copies every argument into instance or m_ fields and prepares the language resources, the
    ''' retract and prehit values and the start matrix; returns True only when all steps finish, so
    ''' callers use the result to decide whether to store the rest of their state.
    ''' </summary>
    Private Function AssignObjects(
                        ByVal Language As String,
                        ByVal curValviviaPlanProperties As Common.ProcessINSFile.ProcessINSFile.AudiplanProperties,
                        ByRef curPcd As PCDLRN.Application,
                        ByRef curCmds As PCDLRN.Commands,
                        ByRef curCmd As PCDLRN.Command,
                        ByVal curGruppieren As Boolean,
                        ByRef curMyPPDimensions As List(Of oOnePPDimension),
                        ByRef curMyPPComments As List(Of oOnePPComment),
                        ByVal curoDefAutoLine As PCDAutoLine,
                        ByVal curoDefAutoPlane As PCDAutoPlane,
                        ByVal curoDefAutoCircle As PCDAutoCircle,
                        ByVal curoDefAutoCylinder As PCDAutoCylinder,
                        ByVal curoDefAutoEdge As PCDAutoEdge,
                        ByVal curoDefAutoRoundSlot As PCDAutoRoundSlot,
                        ByVal curoDefAutoSphere As PCDAutoSphere,
                        ByVal curoAutoSquareSlot As PCDAutoSquareSlot,
                        ByVal curoDefSurfacePoint As PCDAutoSurfacePoint,
                        ByVal curoDefAutoVectorPoint As PCDAutoVectorPoint,
                        ByVal curoDefAutoPolygon As PCDAutoPolygon,
                        ByVal curIsWriteLabels As Boolean,
                        ByVal curIsWriteCSVGroup As Boolean
    ) As Boolean

      ' The result stays False until the final step; an exception part way through leaves the
      ' fields assigned so far in place and still returns False.
      AssignObjects = False
      Try
        Trace.WriteLine("AssignObjects")
        Trace.Flush()
        myVALVIVIAPlanProperties = curValviviaPlanProperties
        ' Any failure while reaching the active part program is replaced by one fixed message,
        ' which the outer Catch then reports.
        Try
          m_Pcd = curPcd
          m_Pp = m_Pcd.ActivePartProgram
          m_Cmds = m_Pp.Commands
        Catch ex As Exception
          Throw New Exception("Can't access the PC-DMIS commands collection")
        End Try
        cmds = curCmds
        cmd = curCmd
        Trace.WriteLine("AssignObjects - 1")
        Trace.Flush()
        ' This check runs after m_Pcd, m_Pp and m_Cmds are already set, so a failure here leaves
        ' those fields assigned.
        If cmds Is Nothing OrElse cmd Is Nothing Then
          Throw New Exception("Can't access the PC-DMIS command or commands collection")
        End If
        ' My.Settings is application-wide, so this grouping choice also affects every later
        ' instance.
        My.Settings.bGruppieren = curGruppieren
        MyPPDimensions = curMyPPDimensions
        MyPPComments = curMyPPComments
        m_DefAutoLine = curoDefAutoLine
        m_DefAutoPlane = curoDefAutoPlane
        m_DefAutoCircle = curoDefAutoCircle
        m_DefAutoCylinder = curoDefAutoCylinder
        m_DefAutoEdge = curoDefAutoEdge
        m_DefAutoRoundSlot = curoDefAutoRoundSlot
        m_DefAutoSphere = curoDefAutoSphere
        m_DefAutoSquareSlot = curoAutoSquareSlot
        m_DefAutoSurfacePoint = curoDefSurfacePoint
        m_DefAutoVectorPoint = curoDefAutoVectorPoint
        m_DefAutoPolygon = curoDefAutoPolygon
        m_IsWriteLabels = curIsWriteLabels
        m_IsWriteCSVGroup = curIsWriteCSVGroup
        m_Language = Language
        Trace.WriteLine("AssignObjects - 2 " & m_Language)
        Trace.Flush()
        ' Make_ResX prepares the resources for m_Language; res must already exist at this point.
        If res Is Nothing Then
          Throw New Exception("res is nothing")
        End If
        res.Make_ResX(m_Language)
        Trace.WriteLine("AssignObjects - 3 res.Make_ResX(m_Language)")
        Trace.Flush()

        ' Retract and prehit are read as they stand at curCmd's position in the program.
        m_Retract = Schreibe_DMISLikeToPP.GetCurrentRetract(curCmd)
        m_Prehit = Schreibe_DMISLikeToPP.GetCurrentPrehit(curCmd)
        Trace.WriteLine("AssignObjects - 4 m_Retract")
        Trace.Flush()
        ' START is tried first; STARTUP is used when START is missing or is not an alignment
        ' command.
        m_StartAlnCmd = curCmds.Item("START")
        If m_StartAlnCmd Is Nothing OrElse m_StartAlnCmd.AlignmentCommand Is Nothing Then
          m_StartAlnCmd = curCmds.Item("STARTUP")
        End If
        Trace.WriteLine("AssignObjects - 5 m_StartAlnCmd")
        Trace.Flush()
        ' If neither command is an alignment, m_STARTM2PKS and m_CurM2PKS keep their earlier
        ' values and the function still returns True.
        If (m_StartAlnCmd IsNot Nothing) AndAlso (m_StartAlnCmd.AlignmentCommand IsNot Nothing) Then
          m_STARTM2PKS = m_StartAlnCmd.AlignmentCommand.MachineToPartMatrix
          ' m_CurM2PKS is set from Copy() rather than given the same reference as m_STARTM2PKS.
          m_CurM2PKS = m_STARTM2PKS.Copy
        End If

        AssignObjects = True
      Catch ex As Exception
        ' The error is reported rather than rethrown, and the function returns False.
        GenericExeptionMessage(ex, "AssignObjects")
      End Try

    End Function

    ''' <summary>
    ''' Constructor for PMP features; the XML flag and Suchlauf1 are stored only when AssignObjects
    ''' succeeds, and the two writer fields stay Nothing on this path.
    ''' </summary>
    Public Sub New(
                    ByVal Language As String,
                    ByVal curValviviaPlanProperties As Common.ProcessINSFile.ProcessINSFile.AudiplanProperties,
                    ByRef curPcd As PCDLRN.Application,
                    ByRef curCmds As PCDLRN.Commands,
                    ByRef curCmd As PCDLRN.Command,
                    ByVal curGruppieren As Boolean,
                    ByRef curMyPPDimensions As List(Of oOnePPDimension),
                    ByRef curMyPPComments As List(Of oOnePPComment),
                    ByVal curoDefAutoLine As PCDAutoLine,
                    ByVal curoDefAutoPlane As PCDAutoPlane,
                    ByVal curoDefAutoCircle As PCDAutoCircle,
                    ByVal curoDefAutoCylinder As PCDAutoCylinder,
                    ByVal curoDefAutoEdge As PCDAutoEdge,
                    ByVal curoDefAutoRoundSlot As PCDAutoRoundSlot,
                    ByVal curoDefAutoSphere As PCDAutoSphere,
                    ByVal curoAutoSquareSlot As PCDAutoSquareSlot,
                    ByVal curoDefSurfacePoint As PCDAutoSurfacePoint,
                    ByVal curoDefAutoVectorPoint As PCDAutoVectorPoint,
                    ByVal curoDefAutoPolygon As PCDAutoPolygon,
                    ByRef curallPMPFeatures As PMPFeatures,
                    ByVal curIsWriteLabels As Boolean,
                    ByVal curIsWriteCSVGroup As Boolean,
                    Optional ByVal curIsXMLFileAskedFor As Boolean = False,
                    Optional ByVal Suchlauf1 As Integer = 0)

      Try
        Trace.WriteLine("ClsWriteFeaturesToPP Sub New() For PMPFeatures")
        Trace.Flush()
        ' Nothing when the resource is missing, exactly as in the other constructors.
        Localize = TryCast(System.Windows.Application.Current.TryFindResource("AppLocalize"), Common.Localization.CSVConverterView.ViewModel.Localize)

        If AssignObjects(Language, curValviviaPlanProperties, curPcd, curCmds, curCmd,
                                 curGruppieren, curMyPPDimensions, curMyPPComments, curoDefAutoLine, curoDefAutoPlane,
                                 curoDefAutoCircle, curoDefAutoCylinder, curoDefAutoEdge, curoDefAutoRoundSlot,
                                 curoDefAutoSphere, curoAutoSquareSlot, curoDefSurfacePoint, curoDefAutoVectorPoint,
                                 curoDefAutoPolygon, curIsWriteLabels, curIsWriteCSVGroup) Then
          m_IsXMLFileAskedFor = curIsXMLFileAskedFor
          My.Settings.Suchlauf1 = Suchlauf1
        End If

      Catch ex As Exception
        GenericExeptionMessage(ex, "ClsWriteFeaturesToPP sub New() For PMPFeatures")
        ' On failure, an XML writer that is already open is flushed and closed so its buffered
        ' output is not lost.
        If m_XMLTextWriter IsNot Nothing Then
          m_XMLTextWriter.Flush()
          m_XMLTextWriter.Close()
        End If
      End Try

    End Sub

    ''' <summary>
    ''' Constructor for CSV features driven by a BackgroundWorker; it additionally stores the
    ''' feature set and the worker, and can reset the feature counters.
    ''' </summary>
    Public Sub New(
                    ByVal Language As String,
                    ByVal curValviviaPlanProperties As Common.ProcessINSFile.ProcessINSFile.AudiplanProperties,
                    ByRef curPcd As PCDLRN.Application,
                    ByRef curCmds As PCDLRN.Commands,
                    ByRef curCmd As PCDLRN.Command,
                    ByVal curGruppieren As Boolean,
                    ByRef curMyPPDimensions As List(Of oOnePPDimension),
                    ByRef curMyPPComments As List(Of oOnePPComment),
                    ByVal curoDefAutoLine As PCDAutoLine,
                    ByVal curoDefAutoPlane As PCDAutoPlane,
                    ByVal curoDefAutoCircle As PCDAutoCircle,
                    ByVal curoDefAutoCylinder As PCDAutoCylinder,
                    ByVal curoDefAutoEdge As PCDAutoEdge,
                    ByVal curoDefAutoRoundSlot As PCDAutoRoundSlot,
                    ByVal curoDefAutoSphere As PCDAutoSphere,
                    ByVal curoAutoSquareSlot As PCDAutoSquareSlot,
                    ByVal curoDefSurfacePoint As PCDAutoSurfacePoint,
                    ByVal curoDefAutoVectorPoint As PCDAutoVectorPoint,
                    ByVal curoDefAutoPolygon As PCDAutoPolygon,
                    ByRef curallCSVFeatures As ClsCSVFeatures,
                    ByVal curIsWriteLabels As Boolean,
                    ByVal curIsWriteCSVGroup As Boolean,
                    ByRef AsyncWorker As BackgroundWorker,
                    Optional ByVal curIsXMLFileAskedFor As Boolean = False,
                    Optional ByVal Suchlauf1 As Integer = 0)

      Try
        ' Assigned before anything else so the worker reference survives a failed AssignObjects.
        i_AsyncWorker = AsyncWorker
        Trace.WriteLine("ClsWriteFeaturesToPP Sub New() For CSV Features")
        Trace.Flush()
        Localize = TryCast(System.Windows.Application.Current.TryFindResource("AppLocalize"), Common.Localization.CSVConverterView.ViewModel.Localize)

        If AssignObjects(Language, curValviviaPlanProperties, curPcd, curCmds, curCmd,
                                 curGruppieren, curMyPPDimensions, curMyPPComments, curoDefAutoLine, curoDefAutoPlane,
                                 curoDefAutoCircle, curoDefAutoCylinder, curoDefAutoEdge, curoDefAutoRoundSlot,
                                 curoDefAutoSphere, curoAutoSquareSlot, curoDefSurfacePoint, curoDefAutoVectorPoint,
                                 curoDefAutoPolygon, curIsWriteLabels, curIsWriteCSVGroup) Then
          m_IsXMLFileAskedFor = curIsXMLFileAskedFor
          My.Settings.Suchlauf1 = Suchlauf1
          m_AllCSVFeatures = curallCSVFeatures
          m_AsyncWorker = AsyncWorker
          ' Zeroes the persisted name counters so feature numbering restarts for this run; because
          ' they live in My.Settings, the reset also holds for later runs.
          If m_AllCSVFeatures.CSVSettings.IsResetTheFeatureCounters = True Then
            With My.Settings
              .CounterAlignment_L = 0
              .CounterConstCircle_L = 0
              .CounterCone_L = 0
              .CounterCylinder_L = 0
              .CounterDist = 0
              .CounterGenericFeat_L = 0
              .CounterLine_L = 0
              .CounterPlane_L = 0
              .CounterPoint_L = 0
              .CounterSlot_L = 0
            End With
          End If
        End If

        ' Schreibe_CSVFeaturesInsMessprogramm writes through these two, as with the short constructor.
        SchreibeCSVFeature = New ClsSchreibeCSVFeature()
        SchreibeOprFeature = New ClsSchreibeOPR()
      Catch ex As Exception
        GenericExeptionMessage(ex, "ClsWriteFeaturesToPP sub New() For CSV Features")
        If m_XMLTextWriter IsNot Nothing Then
          m_XMLTextWriter.Flush()
          m_XMLTextWriter.Close()
        End If
      End Try

    End Sub

    ''' <summary>
    ''' Short constructor that derives everything from the command and the CSV settings instead of
    ''' taking separate arguments.
    ''' </summary>
    Public Sub New(
                   ByRef curCmd As PCDLRN.Command,
                   ByRef curAllCSVFeatures As ClsCSVFeatures,
                   ByRef AsyncWorker As BackgroundWorker
    )

      Try
        ' The command's Parent gives the commands collection, and that collection's Parent leads
        ' to the application.
        Dim curcmds As PCDLRN.Commands = curCmd.Parent
        Dim curpcd As PCDLRN.Application = curcmds.Parent.Application
        Trace.WriteLine("ClsWriteFeaturesToPP Sub New() Short For CSV Features")
        Trace.Flush()
        Localize = TryCast(System.Windows.Application.Current.TryFindResource("AppLocalize"), Common.Localization.CSVConverterView.ViewModel.Localize)

        ' Language, grouping, label and CSV-group flags come from CSVSettings; the plan
        ' properties, both lists and all eleven auto-feature templates are passed as Nothing.
        If AssignObjects(curAllCSVFeatures.CSVSettings.SelectedLanguage,
                         Nothing,
                         curpcd,
                         curcmds,
                         curCmd,
                         curAllCSVFeatures.CSVSettings.IsWriteGroups,
                         Nothing,
                         Nothing,
                         Nothing,
                         Nothing,
                         Nothing,
                         Nothing,
                         Nothing,
                         Nothing,
                         Nothing,
                         Nothing,
                         Nothing,
                         Nothing,
                         Nothing,
                         curAllCSVFeatures.CSVSettings.IsWriteLabels,
                         curAllCSVFeatures.CSVSettings.IsWriteCSVGroup) Then
          m_IsXMLFileAskedFor = curAllCSVFeatures.CSVSettings.IsXMLFileAskedFor
          ' CInt converts CSVSettings.Suchlauf1 to the Integer stored in the setting.
          My.Settings.Suchlauf1 = CInt(curAllCSVFeatures.CSVSettings.Suchlauf1)
          m_AllCSVFeatures = curAllCSVFeatures
          m_AsyncWorker = AsyncWorker
          i_AsyncWorker = AsyncWorker
          If m_AllCSVFeatures.CSVSettings.IsResetTheFeatureCounters = True Then
            With My.Settings
              .CounterAlignment_L = 0
              .CounterConstCircle_L = 0
              .CounterCone_L = 0
              .CounterCylinder_L = 0
              .CounterDist = 0
              .CounterGenericFeat_L = 0
              .CounterLine_L = 0
              .CounterPlane_L = 0
              .CounterPoint_L = 0
              .CounterSlot_L = 0
            End With
          End If
        End If
        ' The two writers are created even when AssignObjects returned False (the PMP constructor
        ' leaves them Nothing).
        SchreibeCSVFeature = New ClsSchreibeCSVFeature()
        SchreibeOprFeature = New ClsSchreibeOPR()
      Catch ex As Exception
        GenericExeptionMessage(ex, "ClsWriteFeaturesToPP sub New() Short For CSV Features")
        If m_XMLTextWriter IsNot Nothing Then
          m_XMLTextWriter.Flush()
          m_XMLTextWriter.Close()
        End If
      End Try

    End Sub
    ''' <summary>
    ''' Maps a CSV feature to a PMP feature: the name becomes ID, X/Y/Z become the position, I/J/K
    ''' become the vector and the feature type is carried across.
    ''' </summary>
    Public Function ConvertCSVToPMPFeatures(ByVal CurCSVFeature As ClsCSVFeature) As PMPFeature
      Dim RetVal As PMPFeature = Nothing
      Try
        ' If any CDbl conversion throws, the initializer never finishes, so RetVal stays Nothing
        ' instead of holding a half-filled feature.
        RetVal = New PMPFeature With {
            .ID = CurCSVFeature.CSVFeatureName,
            .XVal = CDbl(CurCSVFeature.X),
            .YVal = CDbl(CurCSVFeature.Y),
            .ZVal = CDbl(CurCSVFeature.Z),
            .XVec = CDbl(CurCSVFeature.I),
            .YVec = CDbl(CurCSVFeature.J),
            .ZVec = CDbl(CurCSVFeature.K),
            .PCDFeaturetyp = CurCSVFeature.PCDFeatureFeatureType
            }
      Catch ex As Exception
        ' A conversion error shows a warning, and the caller receives Nothing.
        MessageBox.Show(ex.Message, "ConvertCSVToPMPFeatures", MessageBoxButtons.OK, MessageBoxIcon.Warning)
      End Try
      Return RetVal
    End Function
#Region "Methods"

    ''' <summary>
    ''' Returns False, leaving CLEARANCE_PLANE and the insertion point unchanged, when no
    ''' NORRALOR_HEADER command exists. If the header holds no clearance-plane assignment,
    ''' CLEARANCE_PLANE keeps its previous value.
    ''' </summary>
    Public Shared Function LeseNorralorHeader(ByRef cmd As PCDLRN.Command) As Boolean
      Dim RetVal As Boolean = False
      Try
        Dim cmds As PCDLRN.Commands = cmd.Parent
        Dim CurCmd As PCDLRN.Command
        ' The header is found by its command ID.
        CurCmd = cmds.Item("NORRALOR_HEADER")
        If CurCmd Is Nothing Then
          Return False
        End If
        Dim z As Integer = 0
        Dim sCmdType As String
        ' At most ten commands after the header are examined, so an assignment at position 11 or
        ' later is never read.
        For z = 1 To 10
          ' Next moves CurCmd forward in place, so the first pass looks at the command directly
          ' after the header.
          CurCmd.Next()
          ' The scan stops at the first command that is not an assignment.
          If CurCmd.Type <> OBTYPE.CTASSIGNMENT Then
            Exit For
          End If
          sCmdType = CurCmd.Type.ToString
          Trace.WriteLine(String.Format("{0} - cmd ({1})", "LeseNorralorHeader", sCmdType))
          Dim curFlowControlCmd As PCDLRN.FlowControlCmd = CurCmd.FlowControlCommand
          Dim strLeftSide As String = curFlowControlCmd.GetLeftSideOfExpression
          Dim strRightSide As String = curFlowControlCmd.GetRightSideOfExpression
          Trace.WriteLine(String.Format("{0} - Assignment.GetLeftSideOfExpression ({1})", "LeseNorralorHeader", strLeftSide))
          Trace.WriteLine(String.Format("{0} - Assignment.GetRightSideOfExpression ({1})", "LeseNorralorHeader", strRightSide))
          ' Once set here, AutoFlush stays True for all later trace output.
          Trace.AutoFlush = True
          If strLeftSide = "NORRALOR_CLEARPLANEVALUE" Then
            ' The right side is solved at the position of the command passed in, not at the
            ' header, and CDbl parses it with the current culture; if the expression does not
            ' resolve, the returned String.Empty makes CDbl throw, so the function returns False
            ' and the insertion point does not move.
            CLEARANCE_PLANE = CDbl(GetVariableValueFromCmd(cmd, strRightSide))
            Trace.WriteLine(String.Format("{0} - CLEARANCE_PLANE ({1})", "LeseNorralorHeader", CLEARANCE_PLANE))
          End If

        Next z
        ' The insertion point is placed after the command passed in, not after the header.
        cmds.InsertionPointAfter(cmd)
        RetVal = True
      Catch ex As Exception
        MessageBox.Show(ex.Message, "LeseNorralorHeader", MessageBoxButtons.OK, MessageBoxIcon.Warning)
      End Try
      Return RetVal
    End Function
    ''' <summary>
    ''' Evaluates a variable name or expression at _cmd and returns its value as text; it returns
    ''' String.Empty when nothing resolves or when an error occurs.
    ''' </summary>
    Public Shared Function GetVariableValueFromCmd(ByVal _cmd As PCDLRN.Command, ByVal _VariableName As String) As String
      GetVariableValueFromCmd = String.Empty

      Try
        Dim RVal As String = String.Empty
        Dim rstr As String = String.Empty

        Dim rVariable As PCDLRN.Variable
        ' OptimizedSolveExpression evaluates the name in the context of _cmd's position in the
        ' program.
        rVariable = _cmd.OptimizedSolveExpression(_VariableName)

        ' An expression that does not resolve leaves rstr empty, so the function returns
        ' String.Empty without an error.
        If rVariable IsNot Nothing Then
          Select Case rVariable.VariableType
            Case PCDLRN.VARIABLE_TYPE_TYPES.VARIABLE_TYPE_LONG
              ' Double quotes are stripped in both the long and the string branches; for example,
              ' the quoted text "ABC" comes back as ABC.
              rstr = CStr(rVariable.LongValue).Replace("""", "")
            Case PCDLRN.VARIABLE_TYPE_TYPES.VARIABLE_TYPE_STRING
              rstr = rVariable.StringValue.Replace("""", "")
            Case PCDLRN.VARIABLE_TYPE_TYPES.VARIABLE_TYPE_DOUBLE
              ' ToString uses the current culture, the same culture CDbl uses in
              ' LeseNorralorHeader, so the value converts back consistently.
              rstr = rVariable.DoubleValue.ToString
            ' Any other variable type throws; the Catch shows a warning and the function returns
            ' String.Empty.
            Case Else
              Throw New Exception("Not yet supported VariableType - " & CStr(rVariable.VariableType))
          End Select

        End If

        RVal = rstr
        GetVariableValueFromCmd = RVal
      Catch ex As Exception
        ' The caption combines the class name and the method name.
        Dim ErrorMess As String = String.Format("{0} - {1}()", ConstClassName, NameOf(GetVariableValueFromCmd))
        MessageBox.Show(ex.Message, ErrorMess, MessageBoxButtons.OK, MessageBoxIcon.Warning)
      End Try
    End Function
    ''' <summary>
    ''' Suche einen bestimmten Alignment und füge ihn hier ein,
    ''' falls er noch nicht vorhanden ist.
    ''' </summary>
    ''' <param name="cmd"></param>
    ''' <param name="sAlignID"></param>
    ''' <remarks></remarks>
    Public Shared Sub Schreibe_WKS_IfNotYetPresent(ByRef cmd As PCDLRN.Command, ByVal sAlignID As String)
      ' cmd is ByRef and gets reassigned to the search positions, so the caller's variable can
      ' point elsewhere afterwards; the routine does nothing when sAlignID already names an
      ' alignment.
      Dim cmds As PCDLRN.Commands
      Dim RimID1 As Integer
      Dim RimID2 As Integer
      Dim mtcFndMtchValue As Match = Nothing
      Try
        cmds = cmd.Parent
        ' The starting command's unique ID is saved so the routine can return to it after cmd has
        ' been moved.
        cmd.GetUniqueID(RimID1, RimID2)

        Dim oTargetCmd As PCDLRN.Command
        oTargetCmd = cmds.Item(sAlignID)
        Dim bAlignExist As Boolean = False
        If oTargetCmd IsNot Nothing Then
          ' A command with this ID that is not an alignment does not count, so the alignment is
          ' still inserted.
          If cmds.Item(sAlignID).IsAlignment Then bAlignExist = True
        End If

        If Not bAlignExist Then
          Dim rgxFindWKS_VWMP As New Regex(SharedPattern.RegexPattern.PatternVWMP)
          Dim mtcCol_WKS_VWMP As MatchCollection = Nothing

          ' --- Gehe immer erst an das Ende des ersten PC_DMIS Messlaufes
          cmd = cmds.LastCommand
          ' --- Finde einen Ausrichtungsbefehl vom Typ WKS_ALIGNMENT_TELRILIN
          cmd = cmds.Item("WKS_ALIGNMENT_TELRILIN")
          ' Records whether the named alignment exists before cmd is moved.
          Dim bAlignFound As Boolean = cmd IsNot Nothing
          ' Steps back one command so that "insert after" puts the new alignment in front of the
          ' found one.
          cmd?.Prev()
          If cmd Is Nothing Then
            ' --- Finde einen Ausrichtungsbefehl vom Typ WKS_ALIGNMENT_S
            cmd = cmds.Item("WKS_ALIGNMENT_S")
            bAlignFound = cmd IsNot Nothing
            cmd?.Prev()
            If cmd Is Nothing Then
              ' Used only when neither named alignment exists; the scan runs from the first
              ' command onward.
              For x = 1 To cmds.Count
                cmd = cmds.Item(x)
                mtcCol_WKS_VWMP = rgxFindWKS_VWMP.Matches(cmd.ID)
                ' A USER command ends the scan, and the insertion goes in front of it.
                If cmd.Type = OBTYPE.USER Then
                  cmd.Prev()  ' Kommando vor dem ALMAC einfügen, sonst wird das PCDMIS-Progamm durcheinandergebracht
                  bAlignFound = True
                  Exit For
                ElseIf mtcCol_WKS_VWMP.Count = 1 Then
                  mtcFndMtchValue = mtcCol_WKS_VWMP(0)
                  ' Only a single pattern match that starts at the very beginning of the ID ends
                  ' the scan.
                  If mtcFndMtchValue.Index = 0 Then
                    cmd.Prev()
                    ' After stepping back, a command whose Type equals 60 is skipped as well,
                    ' moving back one more command.
                    If cmd.Type = 60 Then
                      cmd.Prev()
                    End If
                    Exit For
                  End If
                End If
              Next
            End If
          End If

          ' A found WKS_ALIGNMENT_TELRILIN or WKS_ALIGNMENT_S, a USER command or a pattern-scan
          ' match keeps the found position. Every other path inserts after the starting command.
          If mtcFndMtchValue Is Nothing AndAlso Not bAlignFound Then
            ' Without a found position, the alignment goes directly after the command the caller
            ' passed in.
            cmd = cmds.FindByUniqueID(RimID1, RimID2)
          End If
          cmds.InsertionPointAfter(cmd)
          ' Writes the alignment with zero offset at the insertion point set just before.
          Schreibe_DMISLikeToPP.Schreibe_Ausrichtung_WKSMitNullverschiebung(cmd, sAlignID)
          ' After an insertion at a found position, cmd returns to the caller's original command
          ' so that later writes continue from there.
          If mtcFndMtchValue IsNot Nothing OrElse bAlignFound Then
            cmd = cmds.FindByUniqueID(RimID1, RimID2)
          End If
          cmds.InsertionPointAfter(cmd)
        End If
      Catch ex As Exception
        ' Errors are shown as a warning; the alignment may be missing and the insertion point may
        ' have moved.
        MessageBox.Show(ex.Message, "Schreibe_WKS_IfNotYetPresent", MessageBoxButtons.OK, MessageBoxIcon.Warning)
      End Try
    End Sub
#End Region 'Methods

  End Class

End Namespace
