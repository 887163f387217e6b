' Turns one OPR record, a group of CSV features, into PC-DMIS part-program commands through the
' PCDLRN automation API. Each public Schreibe_ method takes an anchor command by reference and
' works on that command's parent Commands collection. It adds one or more commands, moves the
' insertion point after the last one, and in most cases hands that command back through the ByRef
' argument so calls can be chained. Single-feature work is passed to
' ClsWritePCDCommandsFromCSVFeature. Multi-step constructions share state through this instance's
' command fields and collections, so one call must come before another: the dimension pair before
' the PAR generic feature, the Pitch3 line before the Pitch3 plane, and the Pitch4 lines before
' the pierce points. On an exception, every method shows a message box naming the feature and
' returns instead of rethrowing.
Option Explicit On
Option Infer On
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Common.Math.WAI.Structures
Imports PCDLRN
Imports Common.PCDWrapper
Imports Common.CommonEnumerations
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.WriteToPCD.NS_WritePCDCommandsFromCSVFeature
Imports Common.ProcessThePPCommands.SharedPattern

Namespace NS_WritePCDCommandsFromOPR
    ''' <summary>
    ''' One instance is built per OPR, and its fields keep the commands written by earlier calls.
    ''' Callers must therefore use the same instance across the dependent calls of a sequence; a
    ''' fresh instance starts with every command field empty.
    ''' </summary>
    Public Class ClsWritePCDCommandsFromOPR

#Region "Constants"
        ''' <summary>
        ''' Used only to build the message-box titles of the methods that return ClsCommandWrapper;
        ''' the other methods hard-code their titles.
        ''' </summary>
        Private Const ConstClassName As String = "ClsWritePCDCommandsFromOPR"
#End Region  'Constants

#Region "Created Properties"

#Region "Not Public - INSFile Properties"

        ''' <summary>
        ''' The record being written. Its Name is the base of most created IDs (for example "MD_",
        ''' "PL_", "LN_" plus Name), and its FeatureInExecutionOrder list is read by index 0, 1, 2
        ''' or its last index, so those methods need that many entries.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _OPR As CSV_OPR
        ''' <summary>
        ''' Copied from OPR.CSVFeature in the constructor. The error handlers read its
        ''' CSVFeatureName, and it is passed on when a single-feature writer is created.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _CSVFeature As ClsCSVFeature
        ''' <summary>
        ''' Taken from CSVFeature.Parent in the constructor. Schreibe_Comment reads the company
        ''' setting through OPR.CSVFeature.CSVSettings instead of this field.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _CSVSettings As oCSVSettings
#End Region  'Not Public - INSFile Properties

        ''' <summary>
        ''' Filled by Schreibe_RTDimensionsForPAR (first feature) or by
        ''' Schreibe_ProfileDimensionsFürFRM. Schreibe_GenericFeatureFromRTDimensionsForPAR reads
        ''' its ID to build the difference expression, so it must be set before that call.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _cmdDimOneOutputNoneForPAR As PCDLRN.Command

        ''' <summary>
        ''' Second dimension of the PAR pair, written from FeatureInExecutionOrder item 1. Its ID is
        ''' the subtrahend in Schreibe_GenericFeatureFromRTDimensionsForPAR.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _cmdDimTwoOutputNoneForPAR As PCDLRN.Command
        ''' <summary>
        ''' Holds whatever the last midpoint method wrote or looked up. Schreibe_MidPointFeature
        ''' assigns it even from a lookup that finds nothing, so it can hold Nothing until a new
        ''' midpoint is added.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _cmdMidPoint As PCDLRN.Command
        ''' <summary>
        ''' Set by Schreibe_ProjezierterPunkt, either to an existing command found by ID or to the
        ''' newly added projection point.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _cmdProjPoint As PCDLRN.Command
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _cmdBfPlane As PCDLRN.Command
        ''' <summary>
        ''' Set only by Schreibe_Pitch3ConstLineFeature when it adds a new line.
        ''' Schreibe_Pitch3_GenericPlaneFeature throws if it is still Nothing.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _cmdPitch3Line3D As PCDLRN.Command
        ''' <summary>
        ''' Receives the generic plane added by Schreibe_Pitch3_GenericPlaneFeature. When that
        ''' method returns an existing plane early, this field is left unchanged.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _cmdPitch3GenericPlaneInLineDirection As PCDLRN.Command
        ''' <summary>
        ''' Set by Schreibe_Pitch3MidPointFeature only when a new midpoint is added, not when an
        ''' existing "MD_" command is returned.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _cmdPitch3MidPoint As PCDLRN.Command
        ''' <summary>
        ''' Overwritten by each generic-feature method (VA, PIT, plain, and from RT dimensions), so
        ''' it always refers to the most recently written generic feature of this instance.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _cmdGenericFeature As PCDLRN.Command
        ''' <summary>
        ''' The LanromexIDAttributes property does not read this field; it goes through CSVFeature
        ''' instead.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _LanromexIDAttributes As ClsLanromexIDAttributes
        ''' <summary>
        ''' Filled by Schreibe_Pitch4_GenericLineFeature with one entry per new axis line. A caller
        ''' walks it and passes each entry to Schreibe_ConstPointPierceLinePlane. The constructor
        ''' creates it empty.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _Pitch4LineCollection As Pitch4Commands
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _Pitch3GenericPlaneCollection As Pitch4Commands
        ''' <summary>
        ''' Filled by Schreibe_ConstPointPierceLinePlane with each new pierce point, tagged with the
        ''' axis letter of the line it came from.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _Pitch4PointPierceLinePlaneCollection As Pitch4Commands
        ''' <summary>
        ''' Never used directly here; it is handed to every ClsWritePCDCommandsFromCSVFeature this
        ''' class creates.
        ''' </summary>
        Private _AsyncWorker As BackgroundWorker
        ''' <summary>
        ''' Set by Schreibe_Pitch4ConstPlaneFeature when it adds a new "PL_" plane, and exposed
        ''' through cmdConstPlanePitch4.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected Property _cmdConstPlanePitch4 As PCDLRN.Command = Nothing

#Region "Public Properties"
        Public Property OPR As CSV_OPR
            Get
                Return _OPR
            End Get
            Set(value As CSV_OPR)
                _OPR = value
            End Set
        End Property

        Public Property CSVFeature As ClsCSVFeature
            Get
                Return _CSVFeature
            End Get
            Set(value As ClsCSVFeature)
                _CSVFeature = value
            End Set
        End Property

        Public Property CSVSettings As oCSVSettings
            Get
                Return _CSVSettings
            End Get
            Set(value As oCSVSettings)
                _CSVSettings = value
            End Set
        End Property

        Public Property cmdDimOneOutputNoneForPAR As PCDLRN.Command
            Get
                Return _cmdDimOneOutputNoneForPAR
            End Get
            Set(value As PCDLRN.Command)
                _cmdDimOneOutputNoneForPAR = value
            End Set
        End Property

        Public Property cmdDimTwoOutputNoneForPAR As PCDLRN.Command
            Get
                Return _cmdDimTwoOutputNoneForPAR
            End Get
            Set(value As PCDLRN.Command)
                _cmdDimTwoOutputNoneForPAR = value
            End Set
        End Property

        Public Property cmdMidPoint As PCDLRN.Command
            Get
                Return _cmdMidPoint
            End Get
            Set(value As PCDLRN.Command)
                _cmdMidPoint = value
            End Set
        End Property

        Public Property cmdProjPoint As PCDLRN.Command
            Get
                Return _cmdProjPoint
            End Get
            Set(value As PCDLRN.Command)
                _cmdProjPoint = value
            End Set
        End Property

        Public Property cmdBfPlane As PCDLRN.Command
            Get
                Return _cmdBfPlane
            End Get
            Set(value As PCDLRN.Command)
                _cmdBfPlane = value
            End Set
        End Property

        Public Property cmdPitch3Line3D As PCDLRN.Command
            Get
                Return _cmdPitch3Line3D
            End Get
            Set(value As PCDLRN.Command)
                _cmdPitch3Line3D = value
            End Set
        End Property

        Public Property cmdPitch3GenericPlaneInLineDirection As PCDLRN.Command
            Get
                Return _cmdPitch3GenericPlaneInLineDirection
            End Get
            Set(value As PCDLRN.Command)
                _cmdPitch3GenericPlaneInLineDirection = value
            End Set
        End Property

        Public Property cmdPitch3MidPoint As PCDLRN.Command
            Get
                Return _cmdPitch3MidPoint
            End Get
            Set(value As PCDLRN.Command)
                _cmdPitch3MidPoint = value
            End Set
        End Property


        Public Property cmdGenericFeature As PCDLRN.Command
            Get
                Return _cmdGenericFeature
            End Get
            Set(value As PCDLRN.Command)
                _cmdGenericFeature = value
            End Set
        End Property

        ''' <summary>
        ''' Reads through CSVFeature on every access, so it reflects a CSVFeature that was replaced
        ''' later and throws if CSVFeature is Nothing.
        ''' </summary>
        Public ReadOnly Property LanromexIDAttributes As ClsLanromexIDAttributes
            Get
                Return CSVFeature.LanromexIDAttributes
            End Get
        End Property

        Public Property Pitch4LineCollection As Pitch4Commands
            Get
                Return _Pitch4LineCollection
            End Get
            Set(value As Pitch4Commands)
                _Pitch4LineCollection = value
            End Set
        End Property

        Public Property Pitch3GenericPlaneCollection As Pitch4Commands
            Get
                Return _Pitch3GenericPlaneCollection
            End Get
            Set(value As Pitch4Commands)
                _Pitch3GenericPlaneCollection = value
            End Set
        End Property

        Public Property Pitch4PointPierceLinePlaneCollection As Pitch4Commands
            Get
                Return _Pitch4PointPierceLinePlaneCollection
            End Get
            Set(value As Pitch4Commands)
                _Pitch4PointPierceLinePlaneCollection = value
            End Set
        End Property

        Public Property AsyncWorker As BackgroundWorker
            Get
                Return _AsyncWorker
            End Get
            Set(value As BackgroundWorker)
                _AsyncWorker = value
            End Set
        End Property

        Public Property cmdConstPlanePitch4 As PCDLRN.Command
            Get
                Return _cmdConstPlanePitch4
            End Get
            Set(value As PCDLRN.Command)
                _cmdConstPlanePitch4 = value
            End Set
        End Property
#End Region  'Public Properties

#End Region  'Created Properties

#Region "Constructors"
        ''' <summary>
        ''' Derives feature and settings from the OPR passed in, creates the two Pitch4 collections
        ''' and stores the worker for delegated writers.
        ''' </summary>
        Public Sub New(ByVal OPRToBeWrittenToPP As CSV_OPR, ByVal AsyncBackgroundWorker As BackgroundWorker)
            Try
                _OPR = OPRToBeWrittenToPP
                ' These assignments depend on one another in order: OPR must be set before
                ' CSVFeature can be read from it, and CSVFeature before its Parent's settings. A
                ' Nothing OPR or CSVFeature ends the chain here.
                _CSVFeature = OPR.CSVFeature
                _CSVSettings = CSVFeature.Parent.CSVSettings
                ' Both collections start empty, so Add calls in the Pitch4 methods work right
                ' after construction.
                _Pitch4LineCollection = New Pitch4Commands
                _Pitch4PointPierceLinePlaneCollection = New Pitch4Commands
                AsyncWorker = AsyncBackgroundWorker

            Catch ex As Exception
                ' The exception is not rethrown, so the caller gets an instance whose later fields
                ' may still be Nothing; the methods then fail inside their own handlers.
                MessageBox.Show(ex.Message, "ClsWritePCDCommandsFromOPR - New()", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End Sub

#End Region  'Constructors

#Region "Methods"

        ''' <summary>
        ''' Hands the trace-field writing to the single-feature writer for CSVFeature, then sets the
        ''' insertion point after whatever that writer returned, so the next Add lands behind it.
        ''' </summary>
        Public Function Schreibe_Tracefield(ByRef Cmd As PCDLRN.Command) As PCDLRN.Command
            Dim retVal As PCDLRN.Command = Nothing
            Try
                ' The collection is taken before Cmd is replaced, so the insertion point is set in
                ' the collection of the original anchor.
                Dim cmds As Commands = Cmd.Parent
                Dim WPCFromCSVFeature As New ClsWritePCDCommandsFromCSVFeature(CSVFeature, AsyncWorker)
                Cmd = WPCFromCSVFeature.Schreibe_Tracefield(Cmd)
                ' Cmd now holds the writer's result, so the insertion point follows the newly
                ' written trace field rather than the anchor.
                cmds.InsertionPointAfter(Cmd)

                Return Cmd
            Catch ex As Exception
                MessageBox.Show(ex.Message & ControlChars.NewLine & ControlChars.NewLine & CSVFeature.CSVFeatureName, "ClsWritePCDCommandsFromOPR - Schreibe_Tracefield()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Return retVal
        End Function

        ''' <summary>
        ''' Same pattern as Schreibe_Tracefield, delegating the feature label and placing the
        ''' insertion point after the returned command.
        ''' </summary>
        Public Function Schreibe_FeatureLabel(ByRef Cmd As PCDLRN.Command) As PCDLRN.Command
            Dim retVal As PCDLRN.Command = Nothing
            Try
                Dim cmds As Commands = Cmd.Parent
                Dim WPCFromCSVFeature As New ClsWritePCDCommandsFromCSVFeature(CSVFeature, AsyncWorker)
                Cmd = WPCFromCSVFeature.Schreibe_FeatureLabel(Cmd)

                cmds.InsertionPointAfter(Cmd)

                Return Cmd
            Catch ex As Exception
                MessageBox.Show(ex.Message & ControlChars.NewLine & ControlChars.NewLine & CSVFeature.CSVFeatureName, "ClsWritePCDCommandsFromOPR - Schreibe_FeatureLabel()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Return retVal
        End Function


        ''' <summary>
        ''' Only companies in the Case Else branch get the comment written by this class. LANROMEX
        ''' writes nothing and returns Nothing, and IXVIVAN delegates only when its feature
        ''' attributes exist. OPR or its CSVFeature being Nothing also gives Nothing.
        ''' </summary>
        Public Function Schreibe_Comment(ByRef Cmd As PCDLRN.Command) As PCDLRN.Command
            Dim retVal As PCDLRN.Command = Nothing
            Try
                If OPR IsNot Nothing AndAlso OPR.CSVFeature IsNot Nothing Then

                    ' The company comes from OPR.CSVFeature's own settings, which can differ from
                    ' the _CSVSettings field taken from CSVFeature.Parent.
                    Select Case OPR.CSVFeature.CSVSettings.Firma
                        Case ENUM_COMPANIES.LANROMEX
                            '******Not used
                        Case ENUM_COMPANIES.IXVIVAN
                            If OPR.CSVFeature.IXVIVANAttributes IsNot Nothing _
                                AndAlso OPR.CSVFeature.IXVIVANAttributes.FeatureAttributes IsNot Nothing Then

                                ' The writer is built on the CSVFeature field while the null
                                ' checks above look at OPR.CSVFeature; the constructor makes both
                                ' the same object unless CSVFeature was reassigned.
                                Dim WPCFromCSVFeature As New ClsWritePCDCommandsFromCSVFeature(CSVFeature, AsyncWorker)
                                Cmd = WPCFromCSVFeature.Schreibe_FeatureComment(Cmd)
                                retVal = Cmd
                            End If
                        Case Else
                            ' Positions the new comment directly after the anchor command before
                            ' it is added.
                            Dim cmds As Commands = Cmd.Parent
                            cmds.InsertionPointAfter(Cmd)
                            cmds.InsertionPointAfter(Cmd)

                            ' A fresh comment command is added at the insertion point and becomes
                            ' the new Cmd, which the caller receives through the ByRef argument.
                            Cmd = cmds.Add(OBTYPE.PCD_CMD_COMMENT, True)
                            Dim com As PCDLRN.Comment = Cmd.CommentCommand
                            com.CommentType = CType(3, PCDLRN.ENUM_PCD_COMMENT_TYPES)

                            ' The field type and comment type are kept as the fixed numeric enum
                            ' values shown here.
                            Cmd.SetToggleString(1, CType(165, PCDLRN.ENUM_FIELD_TYPES), 0)
                            com.SetLine(1, SharedStrings.CSVTellerixLineIndicator & " " & OPR.CSVInputLine)
                            com.SetLine(2, SharedStrings.CSVTellerixLineIndicator & " " & CSVFeature.CSVInputLine)
                            ' Redraw is called after both lines are set so the edited comment
                            ' shows its content.
                            Cmd.Redraw()

                            cmds.InsertionPointAfter(Cmd)
                            retVal = Cmd
                    End Select
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message & ControlChars.NewLine & ControlChars.NewLine & CSVFeature.CSVFeatureName, "ClsWritePCDCommandsFromOPR - Schreibe_FeatureComment()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Return retVal
        End Function

        ''' <summary>
        ''' Schreibt das CMD-File "Dimension...". Gemessene Dimensionen müssen in OUTPUT NONE landen.
        ''' </summary>
        ''' <param name="Cmd"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Schreibe_Dimension(ByRef Cmd As PCDLRN.Command) As PCDLRN.Command
            Dim retVal As PCDLRN.Command = Nothing
            Try
                Dim cmds As Commands = Cmd.Parent
                Dim WPCFromCSVFeature As New ClsWritePCDCommandsFromCSVFeature(CSVFeature, AsyncWorker)
                ' The writer returns the command it wrote, which then becomes the anchor for the
                ' insertion point and for the caller.
                Cmd = WPCFromCSVFeature.Schreibe_Dimension(Cmd)
                cmds.InsertionPointAfter(Cmd)

                Return Cmd
            Catch ex As Exception
                MessageBox.Show(ex.Message & ControlChars.NewLine & ControlChars.NewLine & CSVFeature.CSVFeatureName, "ClsWritePCDCommandsFromOPR - Schreibe_Dimension()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Return retVal
        End Function


        ''' <summary>
        ''' Schreibt die CMD-DAtei zum Dimensionieren.
        ''' </summary>
        ''' <param name="Cmd"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Schreibe_RTDimensionsForPAR(ByRef Cmd As PCDLRN.Command) As PCDLRN.Command
            Dim retVal As PCDLRN.Command = Nothing
            Try
                Dim cmds As Commands = Cmd.Parent
                ' Needs at least two entries in FeatureInExecutionOrder; with fewer, Item(1)
                ' throws and the handler shows a message. Each entry gets its own single-feature
                ' writer.
                Dim WPCFromCSVFeature As New ClsWritePCDCommandsFromCSVFeature(OPR.FeatureInExecutionOrder.Item(0), AsyncWorker)
                ' Both dimensions are written from the same anchor Cmd. Their commands are kept
                ' only in the two fields, which Schreibe_GenericFeatureFromRTDimensionsForPAR
                ' reads later.
                cmdDimOneOutputNoneForPAR = WPCFromCSVFeature.Schreibe_RTDimensionToOutputNone(Cmd)

                Dim WPCFromCSVFeature2 As New ClsWritePCDCommandsFromCSVFeature(OPR.FeatureInExecutionOrder.Item(1), AsyncWorker)
                cmdDimTwoOutputNoneForPAR = WPCFromCSVFeature2.Schreibe_RTDimensionToOutputNone(Cmd)
                ' Cmd is not reassigned here, so the insertion point is placed after the original
                ' anchor and the caller gets that anchor back.
                cmds.InsertionPointAfter(Cmd)
                Return Cmd

            Catch ex As Exception
                MessageBox.Show(ex.Message & ControlChars.NewLine & ControlChars.NewLine & CSVFeature.CSVFeatureName, "ClsWritePCDCommandsFromOPR - Schreibe_RTDimensionsForPAR()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Return retVal
        End Function
        ''' <summary>
        ''' Schreibt die CMD-Datei, die das Programm zum Dimensionieren vorbereitet.
        ''' </summary>
        ''' <param name="Cmd"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Schreibe_ProfileDimensionsFürFRM(ByRef Cmd As PCDLRN.Command) As PCDLRN.Command
            Dim retVal As PCDLRN.Command = Nothing
            Try
                Dim cmds As Commands = Cmd.Parent

                ' Unlike the PAR method, this uses OPR.CSVFeature for a single writer that
                ' produces both the comment and the profile dimensions.
                Dim WPCFromCSVFeature As New ClsWritePCDCommandsFromCSVFeature(OPR.CSVFeature, AsyncWorker)
                ' The comment is written first; its command becomes Cmd and the anchor for the
                ' profile dimensions that follow.
                Cmd = WPCFromCSVFeature.Schreibe_DimensionComment(Cmd)
                ' The profile result is stored in the first PAR dimension field, while Cmd stays
                ' on the comment, so the insertion point and the return value point at the
                ' comment.
                cmdDimOneOutputNoneForPAR = WPCFromCSVFeature.Schreibe_ProfileDimensionsFürFRM(Cmd)
                cmds.InsertionPointAfter(Cmd)

                Return Cmd
            Catch ex As Exception
                MessageBox.Show(ex.Message & ControlChars.NewLine & ControlChars.NewLine & CSVFeature.CSVFeatureName, "ClsWritePCDCommandsFromOPR - Schreibe_ProfileDimensionsFürFRM()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Return retVal
        End Function

        ''' <summary>
        ''' Writes eight assignment commands holding absolute coordinate differences between two
        ''' features, then a generic feature whose fields refer to those variables. A caller passes
        ''' feature IDs as sFeat1 and sFeat2; the variable names are built from OPR.Name.
        ''' </summary>
        Public Function Schreibe_GenericFeatureForVA(ByRef Cmd As PCDLRN.Command, ByVal sFeat1 As String, ByVal sFeat2 As String, ByVal FeatureType As Integer) As PCDLRN.Command

            Dim retVal As PCDLRN.Command = Nothing
            Try
                Dim cmds As Commands = Cmd.Parent
                ' Theoretical differences use the .TX/.TY/.TZ members. With sFeat1 "A" and sFeat2
                ' "B", the X expression is ABS(A.TX-B.TX).
                Dim ExprXFeat1 As String = "ABS(" & sFeat1 & ".TX" & "-" & sFeat2 & ".TX" & ")"
                Dim ExprYFeat1 As String = "ABS(" & sFeat1 & ".TY" & "-" & sFeat2 & ".TY" & ")"
                Dim ExprZFeat1 As String = "ABS(" & sFeat1 & ".TZ" & "-" & sFeat2 & ".TZ" & ")"

                ' Measured differences use .X/.Y/.Z, giving for example ABS(A.X-B.X).
                Dim ExprXFeat2 As String = "ABS(" & sFeat1 & ".X" & "-" & sFeat2 & ".X" & ")"
                Dim ExprYFeat2 As String = "ABS(" & sFeat1 & ".Y" & "-" & sFeat2 & ".Y" & ")"
                Dim ExprZFeat2 As String = "ABS(" & sFeat1 & ".Z" & "-" & sFeat2 & ".Z" & ")"

                ' Variable names on the left side of the assignments. With OPR.Name "P1" they are
                ' P1_DTX, P1_DTY, P1_DTZ and P1_DTL, and P1_DX to P1_DL for measured values.
                Dim ExprDTXFeature As String = OPR.Name & "_DTX"
                Dim ExprDTYFeature As String = OPR.Name & "_DTY"
                Dim ExprDTZFeature As String = OPR.Name & "_DTZ"
                Dim ExprDTLFeature As String = OPR.Name & "_DTL"

                Dim ExprDXFeature As String = OPR.Name & "_DX"
                Dim ExprDYFeature As String = OPR.Name & "_DY"
                Dim ExprDZFeature As String = OPR.Name & "_DZ"
                Dim ExprDLFeature As String = OPR.Name & "_DL"

                ' Length of the difference vector built from the three component variables. With
                ' P1_DTX 3, P1_DTY 4 and P1_DTZ 0, P1_DTL evaluates to SQRT(9+16+0) = 5.
                Dim ExprDTAFeature As String = "SQRT(" & ExprDTXFeature & "^2+" & ExprDTYFeature & "^2+" & ExprDTZFeature & "^2)"
                Dim ExprDAFeature As String = "SQRT(" & ExprDXFeature & "^2+" & ExprDYFeature & "^2+" & ExprDZFeature & "^2)"

                ' Each Add places an assignment at the current insertion point. Marked is set so
                ' the command is marked in the program, and Redraw refreshes it after both sides
                ' are filled.
                Cmd = cmds.Add(OBTYPE.PCD_CMD_FLOWCONTROL, True)
                Cmd.Marked = True
                Cmd.PutText(ExprDTXFeature, PCD_FIELD_LEFT_SIDE_ASSIGNMENT, 0)
                Cmd.PutText(ExprXFeat1, PCD_FIELD_RIGHT_SIDE_ASSIGNMENT, 0)
                Cmd.Redraw()

                Cmd = cmds.Add(OBTYPE.PCD_CMD_FLOWCONTROL, True)
                Cmd.Marked = True
                Cmd.PutText(ExprDTYFeature, PCD_FIELD_LEFT_SIDE_ASSIGNMENT, 0)
                Cmd.PutText(ExprYFeat1, PCD_FIELD_RIGHT_SIDE_ASSIGNMENT, 0)
                Cmd.Redraw()

                Cmd = cmds.Add(OBTYPE.PCD_CMD_FLOWCONTROL, True)
                Cmd.Marked = True
                Cmd.PutText(ExprDTZFeature, PCD_FIELD_LEFT_SIDE_ASSIGNMENT, 0)
                Cmd.PutText(ExprZFeat1, PCD_FIELD_RIGHT_SIDE_ASSIGNMENT, 0)
                Cmd.Redraw()

                Cmd = cmds.Add(OBTYPE.PCD_CMD_FLOWCONTROL, True)
                Cmd.Marked = True
                Cmd.PutText(ExprDXFeature, PCD_FIELD_LEFT_SIDE_ASSIGNMENT, 0)
                Cmd.PutText(ExprXFeat2, PCD_FIELD_RIGHT_SIDE_ASSIGNMENT, 0)
                Cmd.Redraw()

                Cmd = cmds.Add(OBTYPE.PCD_CMD_FLOWCONTROL, True)
                Cmd.Marked = True
                Cmd.PutText(ExprDYFeature, PCD_FIELD_LEFT_SIDE_ASSIGNMENT, 0)
                Cmd.PutText(ExprYFeat2, PCD_FIELD_RIGHT_SIDE_ASSIGNMENT, 0)
                Cmd.Redraw()

                Cmd = cmds.Add(OBTYPE.PCD_CMD_FLOWCONTROL, True)
                Cmd.Marked = True
                Cmd.PutText(ExprDZFeature, PCD_FIELD_LEFT_SIDE_ASSIGNMENT, 0)
                Cmd.PutText(ExprZFeat2, PCD_FIELD_RIGHT_SIDE_ASSIGNMENT, 0)
                Cmd.Redraw()

                ' The length assignments come after the three component assignments because their
                ' right sides read those variables, which must already hold values when the
                ' program runs.
                Cmd = cmds.Add(OBTYPE.PCD_CMD_FLOWCONTROL, True)
                Cmd.Marked = True
                Cmd.PutText(ExprDTLFeature, PCD_FIELD_LEFT_SIDE_ASSIGNMENT, 0)
                Cmd.PutText(ExprDTAFeature, PCD_FIELD_RIGHT_SIDE_ASSIGNMENT, 0)
                Cmd.Redraw()

                Cmd = cmds.Add(OBTYPE.PCD_CMD_FLOWCONTROL, True)
                Cmd.Marked = True
                Cmd.PutText(ExprDLFeature, PCD_FIELD_LEFT_SIDE_ASSIGNMENT, 0)
                Cmd.PutText(ExprDAFeature, PCD_FIELD_RIGHT_SIDE_ASSIGNMENT, 0)
                Cmd.Redraw()

                ' The generic feature takes the variable names, not the ABS expressions, so at run
                ' time it shows the values computed by the assignments above it.
                cmdGenericFeature = cmds.Add(OBTYPE.PCD_CMD_NOMGENERIC, True)
                cmdGenericFeature.ID = OPR.Name
                ' Toggles the CAD type and display flag of the generic feature; the feature type
                ' field itself is not set in this method.
                cmdGenericFeature.SetToggleString(1, PCD_FIELD_FTYPE_CAD, 0)
                cmdGenericFeature.SetToggleString(1, PCD_FIELD_DFXON, 0)
                cmdGenericFeature.SetExpression(ExprDTXFeature, PCD_FIELD_FEATURE_DTX, 0)
                cmdGenericFeature.SetExpression(ExprDTYFeature, PCD_FIELD_FEATURE_DTY, 0)
                cmdGenericFeature.SetExpression(ExprDTZFeature, PCD_FIELD_FEATURE_DTZ, 0)
                cmdGenericFeature.SetExpression(ExprDTLFeature, PCD_FIELD_FEATURE_DTL, 0)
                cmdGenericFeature.SetExpression(ExprDXFeature, PCD_FIELD_FEATURE_X, 0)
                cmdGenericFeature.SetExpression(ExprDYFeature, PCD_FIELD_FEATURE_Y, 0)
                cmdGenericFeature.SetExpression(ExprDZFeature, PCD_FIELD_FEATURE_Z, 0)
                cmdGenericFeature.SetExpression(ExprDLFeature, PCD_FIELD_FEATURE_L, 0)

                cmdGenericFeature.Redraw()
                ' The generic feature becomes the new anchor and the value returned to the caller.
                cmds.InsertionPointAfter(cmdGenericFeature)
                Cmd = cmdGenericFeature
                Return Cmd
            Catch ex As Exception
                MessageBox.Show(ex.Message & ControlChars.NewLine & ControlChars.NewLine & CSVFeature.CSVFeatureName, "ClsWritePCDCommandsFromOPR - Schreibe_GenericFeatureForVA()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Return retVal
        End Function


        ''' <summary>
        ''' Builds a generic feature whose X, Y and Z hold the difference of two features, oriented
        ''' so each component is non-negative according to the current coordinates. A name with one
        ''' part is looked up in the current program; a name "prefix:ID" is searched by its ID
        ''' across all open part programs.
        ''' </summary>
        Public Function Schreibe_GenericFeatureForPIT(ByRef Cmd As PCDLRN.Command, ByVal sFeat1 As String, ByVal sFeat2 As String, ByVal FeatureType As Integer) As PCDLRN.Command
            Dim retVal As PCDLRN.Command = Nothing
            Try
                ' Empty point-data objects are created through COM; GetData fills them with the
                ' coordinates used for the sign decisions below.
                Dim Feat1Data As PCDLRN.PointData = TryCast(CreateObject("PCDLRN.PointData"), PCDLRN.PointData)
                Dim Feat2Data As PCDLRN.PointData = TryCast(CreateObject("PCDLRN.PointData"), PCDLRN.PointData)

                Dim cmds As PCDLRN.Commands = Cmd.Parent
                ' The Commands collection's parent is the part program, whose parent is the
                ' collection of open part programs searched in the two-part case.
                Dim Prgs As PCDLRN.PartPrograms = cmds.Parent.Parent

                ' Splitting on ":" decides the lookup. "PNT1" gives one part; "PRG:PNT1" gives two
                ' parts, and only "PNT1" is used to find the command.
                Dim Feat1Array() As String = sFeat1.Split(":"c)
                Dim Feat2Array() As String = sFeat2.Split(":"c)


                Dim CmdFeat1 As PCDLRN.Command = Nothing
                Dim CmdFeat2 As PCDLRN.Command = Nothing

                Select Case Feat1Array.Count
                    Case 1
                        ' A single part is looked up in the anchor's own program, with the data
                        ' read relative to that program's current alignment.
                        CmdFeat1 = cmds.Item(sFeat1)
                        Dim FeatCmd As PCDLRN.FeatCmd = CmdFeat1.FeatureCommand
                        FeatCmd.GetData(Feat1Data, CType(0, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(5, PCDLRN.FDATA_COORDSYS), cmds.CurrentAlignment.ID, CType(0, PCDLRN.ENUM_PLANE_TYPE))
                    Case 2
                        ' Programs are searched from index 1, and the first one that holds the ID
                        ' wins. If none does, CmdFeat1 stays Nothing and the point data keeps
                        ' whatever the new object held.
                        For p As Integer = 1 To Prgs.Count
                            Dim cmdss As PCDLRN.Commands = Prgs.Item(p).Commands
                            CmdFeat1 = cmdss.Item(Feat1Array(1))
                            If CmdFeat1 IsNot Nothing Then
                                ' Moves the insertion point in the other program after the found
                                ' feature; the current program's insertion point is reset below
                                ' before anything is added.
                                cmdss.InsertionPointAfter(CmdFeat1)
                                Dim FeatCmd As PCDLRN.FeatCmd = CmdFeat1.FeatureCommand
                                FeatCmd.GetData(Feat1Data, CType(0, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(5, PCDLRN.FDATA_COORDSYS), cmdss.CurrentAlignment.ID, CType(0, PCDLRN.ENUM_PLANE_TYPE))
                                ' The data read in the other program is transformed with the
                                ' CAD-to-part matrix of the current program's alignment, so both
                                ' features are compared in the anchor program's frame.
                                Dim DM As PCDLRN.DmisMatrix = cmds.CurrentAlignment.AlignmentCommand.CadToPartMatrix
                                DM.TransformDataForward(Feat1Data, CType(0, PCDLRN.ENUM_TRANSFORMATION_TYPES), CType(0, PCDLRN.ENUM_PLANE_TYPE))
                                Exit For
                            End If
                        Next
                    Case Else
                        ' Any other part count, for example "A:B:C" with three parts, is rejected
                        ' here and reported through the handler.
                        Throw New Exception("sArrFeat1.Count = " & Feat1Array.Count)
                End Select

                Select Case Feat2Array.Count
                    Case 1
                        CmdFeat2 = cmds.Item(sFeat2)
                        Dim FeatCmd2 As PCDLRN.FeatCmd = CmdFeat2.FeatureCommand
                        FeatCmd2.GetData(Feat2Data, CType(0, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(5, PCDLRN.FDATA_COORDSYS), cmds.CurrentAlignment.ID, CType(0, PCDLRN.ENUM_PLANE_TYPE))
                    Case 2
                        For p As Integer = 1 To Prgs.Count
                            Dim cmdss As PCDLRN.Commands = Prgs.Item(p).Commands
                            CmdFeat2 = cmdss.Item(Feat2Array(1))
                            If CmdFeat2 IsNot Nothing Then
                                cmdss.InsertionPointAfter(CmdFeat2)

                                Dim FeatCmd2 As PCDLRN.FeatCmd = CmdFeat2.FeatureCommand
                                FeatCmd2.GetData(Feat2Data, CType(0, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(5, PCDLRN.FDATA_COORDSYS), cmdss.CurrentAlignment.ID, CType(0, PCDLRN.ENUM_PLANE_TYPE))
                                Dim DM As PCDLRN.DmisMatrix = cmds.CurrentAlignment.AlignmentCommand.CadToPartMatrix
                                DM.TransformDataForward(Feat2Data, CType(0, PCDLRN.ENUM_TRANSFORMATION_TYPES), CType(0, PCDLRN.ENUM_PLANE_TYPE))
                                Exit For
                            End If
                        Next
                    Case Else
                        Throw New Exception("sArrFeat2.Count = " & Feat2Array.Count)
                End Select


                ' Resets the insertion point after the anchor in the current program, since the
                ' two-part branches may have moved insertion points while searching.
                cmds.InsertionPointAfter(Cmd)

                cmdGenericFeature = cmds.Add(OBTYPE.PCD_CMD_NOMGENERIC, True)
                cmdGenericFeature.ID = OPR.Name
                cmdGenericFeature.SetToggleString(1, PCD_FIELD_FTYPE, 0)
                cmdGenericFeature.SetToggleString(1, PCD_FIELD_FTYPE_CAD, 0)
                cmdGenericFeature.SetToggleString(1, PCD_FIELD_DFXON, 0)

                ' The order of the two features inside each expression is fixed when the command
                ' is written, based on the coordinates at that moment. With Feat1 X = 10 and Feat2
                ' X = 4 the X field becomes (A.X-B.X), which is 6; reversed values would write
                ' (B.X-A.X). Ties keep sFeat1 first.
                If Feat1Data.X >= Feat2Data.X Then
                    cmdGenericFeature.SetExpression("(" & sFeat1 & ".TX" & "-" & sFeat2 & ".TX" & ")", PCD_FIELD_FEATURE_DTX, 0)
                    cmdGenericFeature.SetExpression("(" & sFeat1 & ".X" & "-" & sFeat2 & ".X" & ")", PCD_FIELD_FEATURE_X, 0)
                Else
                    cmdGenericFeature.SetExpression("(" & sFeat2 & ".TX" & "-" & sFeat1 & ".TX" & ")", PCD_FIELD_FEATURE_DTX, 0)
                    cmdGenericFeature.SetExpression("(" & sFeat2 & ".X" & "-" & sFeat1 & ".X" & ")", PCD_FIELD_FEATURE_X, 0)

                End If

                ' Same rule for Y: the feature with the larger or equal current Y is the minuend
                ' in both the theoretical and the measured expression.
                If Feat1Data.Y >= Feat2Data.Y Then

                    cmdGenericFeature.SetExpression("(" & sFeat1 & ".TY" & "-" & sFeat2 & ".TY" & ")", PCD_FIELD_FEATURE_DTY, 0)
                    cmdGenericFeature.SetExpression("(" & sFeat1 & ".Y" & "-" & sFeat2 & ".Y" & ")", PCD_FIELD_FEATURE_Y, 0)
                Else
                    cmdGenericFeature.SetExpression("(" & sFeat2 & ".TY" & "-" & sFeat1 & ".TY" & ")", PCD_FIELD_FEATURE_DTY, 0)
                    cmdGenericFeature.SetExpression("(" & sFeat2 & ".Y" & "-" & sFeat1 & ".Y" & ")", PCD_FIELD_FEATURE_Y, 0)
                End If

                ' Same rule for Z, decided separately, so the order of the features can differ
                ' between axes.
                If Feat1Data.Z >= Feat2Data.Z Then

                    cmdGenericFeature.SetExpression("(" & sFeat1 & ".TZ" & "-" & sFeat2 & ".TZ" & ")", PCD_FIELD_FEATURE_DTZ, 0)
                    cmdGenericFeature.SetExpression("(" & sFeat1 & ".Z" & "-" & sFeat2 & ".Z" & ")", PCD_FIELD_FEATURE_Z, 0)
                Else
                    cmdGenericFeature.SetExpression("(" & sFeat2 & ".TZ" & "-" & sFeat1 & ".TZ" & ")", PCD_FIELD_FEATURE_DTZ, 0)
                    cmdGenericFeature.SetExpression("(" & sFeat2 & ".Z" & "-" & sFeat1 & ".Z" & ")", PCD_FIELD_FEATURE_Z, 0)
                End If

                ' Redraw, then move the insertion point after the generic feature so the next
                ' command follows it.
                cmdGenericFeature.Redraw()
                cmds.InsertionPointAfter(cmdGenericFeature)
                Cmd = cmdGenericFeature
                Return Cmd

            Catch ex As Exception
                MessageBox.Show(ex.Message & ControlChars.NewLine & ControlChars.NewLine & CSVFeature.CSVFeatureName, "ClsWritePCDCommandsFromOPR - Schreibe_GenericFeatureForPIT()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Return retVal
        End Function


        ''' <summary>
        ''' Writes a generic feature that refers to the delta variables made by
        ''' Schreibe_DeltaAssignments with OPR.Name as sFeatureID. FeatureType is written into the
        ''' feature type toggle.
        ''' </summary>
        Public Function Schreibe_GenericFeature(ByRef Cmd As PCDLRN.Command, ByVal sFeat1 As String, ByVal sFeat2 As String, ByVal FeatureType As Integer) As PCDLRN.Command
            Dim retVal As PCDLRN.Command = Nothing
            Try

                Dim cmds As Commands = Cmd.Parent

                cmdGenericFeature = cmds.Add(OBTYPE.PCD_CMD_NOMGENERIC, True)
                cmdGenericFeature.ID = OPR.Name
                cmdGenericFeature.SetToggleString(FeatureType, PCD_FIELD_FTYPE, 0)
                cmdGenericFeature.SetToggleString(1, PCD_FIELD_FTYPE_CAD, 0)
                cmdGenericFeature.SetToggleString(1, PCD_FIELD_DFXON, 0)

                ' Points to DT_<name>, DTD_<name> and DTL_<name>. For OPR.Name "P1": DT_P1.TX,
                ' DTD_P1 and DTL_P1. The assignments must come before this command in the program
                ' so the names are defined when it runs.
                cmdGenericFeature.SetExpression("DT_" & OPR.Name & ".TX", PCD_FIELD_FEATURE_DTX, 0)
                cmdGenericFeature.SetExpression("DT_" & OPR.Name & ".TY", PCD_FIELD_FEATURE_DTY, 0)
                cmdGenericFeature.SetExpression("DT_" & OPR.Name & ".TZ", PCD_FIELD_FEATURE_DTZ, 0)
                cmdGenericFeature.SetExpression("DTD_" & OPR.Name, PCD_FIELD_FEATURE_DTD, 0)
                cmdGenericFeature.SetExpression("DTL_" & OPR.Name, PCD_FIELD_FEATURE_DTL, 0)

                ' Measured counterparts D_<name>, DD_<name> and DL_<name> fill the X/Y/Z, D and L
                ' fields.
                cmdGenericFeature.SetExpression("D_" & OPR.Name & ".X", PCD_FIELD_FEATURE_X, 0)
                cmdGenericFeature.SetExpression("D_" & OPR.Name & ".Y", PCD_FIELD_FEATURE_Y, 0)
                cmdGenericFeature.SetExpression("D_" & OPR.Name & ".Z", PCD_FIELD_FEATURE_Z, 0)
                cmdGenericFeature.SetExpression("DD_" & OPR.Name, PCD_FIELD_FEATURE_D, 0)
                cmdGenericFeature.SetExpression("DL_" & OPR.Name, PCD_FIELD_FEATURE_L, 0)

                cmdGenericFeature.Redraw()
                cmds.InsertionPointAfter(cmdGenericFeature)
                Cmd = cmdGenericFeature
                Return Cmd

            Catch ex As Exception
                MessageBox.Show(ex.Message & ControlChars.NewLine & ControlChars.NewLine & CSVFeature.CSVFeatureName, "ClsWritePCDCommandsFromOPR - Schreibe_GenericFeature()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Return retVal
        End Function

        ''' <summary>
        ''' Builds a generic feature whose value along one axis is the difference of the two
        ''' dimension results stored by Schreibe_RTDimensionsForPAR. Both dimension fields must be
        ''' set first, or reading their IDs throws.
        ''' </summary>
        Public Function Schreibe_GenericFeatureFromRTDimensionsForPAR(ByRef Cmd As PCDLRN.Command) As PCDLRN.Command
            Dim retVal As PCDLRN.Command = Nothing
            Try

                Dim cmds As Commands = Cmd.Parent

                ' The direction string picks both the coordinate field that gets the expression
                ' and the unit vector written as nominal and direction.
                Dim Direction As String = OPR.CSVFeature.LanromexIDAttributes.DirectionOfCheck
                cmdGenericFeature = cmds.Add(OBTYPE.PCD_CMD_NOMGENERIC, True)
                cmdGenericFeature.ID = OPR.Name
                cmdGenericFeature.SetToggleString(1, PCD_FIELD_FTYPE, 0)
                cmdGenericFeature.SetToggleString(1, PCD_FIELD_FTYPE_CAD, 0)
                cmdGenericFeature.SetToggleString(1, PCD_FIELD_DFXON, 0)

                ' Only "X", "Y" and "Z" match. Any other value still adds the generic feature, but
                ' with no expression and no vectors.
                Select Case Direction
                    Case "X"
                        ' With dimension IDs D1 and D2, the X field becomes
                        ' "D1.RT.MEAS-D2.RT.MEAS", and nominal and direction vectors both become
                        ' (1,0,0).
                        cmdGenericFeature.SetExpression(cmdDimOneOutputNoneForPAR.ID & ".RT.MEAS" & "-" & cmdDimTwoOutputNoneForPAR.ID & ".RT.MEAS", PCD_FIELD_FEATURE_X, 0)
                        cmdGenericFeature.PutText("1", PCD_FIELD_NOMINAL_NX, 0)
                        cmdGenericFeature.PutText("0", PCD_FIELD_NOMINAL_NY, 0)
                        cmdGenericFeature.PutText("0", PCD_FIELD_NOMINAL_NZ, 0)

                        cmdGenericFeature.PutText("1", PCD_FIELD_NOMINAL_I, 0)
                        cmdGenericFeature.PutText("0", PCD_FIELD_NOMINAL_J, 0)
                        cmdGenericFeature.PutText("0", PCD_FIELD_NOMINAL_K, 0)
                    Case "Y"
                        cmdGenericFeature.SetExpression(cmdDimOneOutputNoneForPAR.ID & ".RT.MEAS" & "-" & cmdDimTwoOutputNoneForPAR.ID & ".RT.MEAS", PCD_FIELD_FEATURE_Y, 0)
                        cmdGenericFeature.PutText("0", PCD_FIELD_NOMINAL_NX, 0)
                        cmdGenericFeature.PutText("1", PCD_FIELD_NOMINAL_NY, 0)
                        cmdGenericFeature.PutText("0", PCD_FIELD_NOMINAL_NZ, 0)

                        cmdGenericFeature.PutText("0", PCD_FIELD_NOMINAL_I, 0)
                        cmdGenericFeature.PutText("1", PCD_FIELD_NOMINAL_J, 0)
                        cmdGenericFeature.PutText("0", PCD_FIELD_NOMINAL_K, 0)
                    Case "Z"
                        cmdGenericFeature.SetExpression(cmdDimOneOutputNoneForPAR.ID & ".RT.MEAS" & "-" & cmdDimTwoOutputNoneForPAR.ID & ".RT.MEAS", PCD_FIELD_FEATURE_Z, 0)

                        cmdGenericFeature.PutText("0", PCD_FIELD_NOMINAL_NX, 0)
                        cmdGenericFeature.PutText("0", PCD_FIELD_NOMINAL_NY, 0)
                        cmdGenericFeature.PutText("1", PCD_FIELD_NOMINAL_NZ, 0)

                        cmdGenericFeature.PutText("0", PCD_FIELD_NOMINAL_I, 0)
                        cmdGenericFeature.PutText("0", PCD_FIELD_NOMINAL_J, 0)
                        cmdGenericFeature.PutText("1", PCD_FIELD_NOMINAL_K, 0)
                End Select

                ' The command is redrawn and becomes the anchor whether or not a direction
                ' matched.
                cmdGenericFeature.Redraw()
                cmds.InsertionPointAfter(cmdGenericFeature)
                Cmd = cmdGenericFeature
                Return Cmd

            Catch ex As Exception
                MessageBox.Show(ex.Message & ControlChars.NewLine & ControlChars.NewLine & CSVFeature.CSVFeatureName, "ClsWritePCDCommandsFromOPR - Schreibe_GenericFeatureFromRTDimensionsForPAR()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Return retVal
        End Function

        ''' <summary>
        ''' Adds one generic line along a main axis through the last feature of the OPR and records
        ''' it in Pitch4LineCollection for later pierce points.
        ''' </summary>
        Public Function Schreibe_Pitch4_GenericLineFeature(ByRef Cmd As PCDLRN.Command, ByVal sAxisLetter As String) As PCDLRN.Command
            Dim retVal As PCDLRN.Command = Nothing
            Try

                Dim cmds As Commands = Cmd.Parent
                Dim FeatVec As Common.Math.WAI.Vektor3 = Nothing
                ' Maps the axis letter to a unit vector. Any other letter leaves FeatVec as
                ' Nothing; reading its components later then throws, the handler shows a message
                ' and Nothing is returned.
                Select Case sAxisLetter
                    Case "X"
                        FeatVec = New Common.Math.WAI.Vektor3(1.0#, 0.0#, 0.0#)
                    Case "Y"
                        FeatVec = New Common.Math.WAI.Vektor3(0.0#, 1.0#, 0.0#)
                    Case "Z"
                        FeatVec = New Common.Math.WAI.Vektor3(0.0#, 0.0#, 1.0#)
                End Select

                ' Uses the last entry of FeatureInExecutionOrder as the point the line passes
                ' through; with three features that is item 2.
                Dim i As Integer = OPR.FeatureInExecutionOrder.Count - 1
                Dim sIDInAttachPP As String = OPR.FeatureInExecutionOrder.Item(i).IDInAttachPP
                ' With axis "X" and OPR.Name "P1" the ID is "LX_P1".
                Dim sCmd As String = "L" & sAxisLetter & "_" & OPR.Name

                ' An existing line with this ID is returned at once, without redrawing and without
                ' another entry in Pitch4LineCollection, so repeated calls add no duplicates.
                Dim cmdFeature As PCDLRN.Command = cmds.Item(sCmd)
                If cmdFeature IsNot Nothing Then
                    Return cmdFeature
                End If
                cmdFeature = cmds.Add(OBTYPE.PCD_CMD_NOMGENERIC, True)
                cmdFeature.ID = sCmd
                cmdFeature.SetToggleString(3, PCD_FIELD_FTYPE, 0)
                cmdFeature.SetToggleString(1, PCD_FIELD_FTYPE_CAD, 0)
                cmdFeature.SetToggleString(1, PCD_FIELD_DFXON, 0)

                cmdFeature.SetExpression(sIDInAttachPP & ".TX", PCD_FIELD_FEATURE_DTX, 0)
                cmdFeature.SetExpression(sIDInAttachPP & ".TY", PCD_FIELD_FEATURE_DTY, 0)
                cmdFeature.SetExpression(sIDInAttachPP & ".TZ", PCD_FIELD_FEATURE_DTZ, 0)

                cmdFeature.SetExpression(sIDInAttachPP & ".X", PCD_FIELD_FEATURE_X, 0)
                cmdFeature.SetExpression(sIDInAttachPP & ".Y", PCD_FIELD_FEATURE_Y, 0)
                cmdFeature.SetExpression(sIDInAttachPP & ".Z", PCD_FIELD_FEATURE_Z, 0)

                ' The same unit vector is written into both the nominal normal (NX/NY/NZ) and
                ' direction (I/J/K) fields, using its components as strings.
                cmdFeature.SetExpression(FeatVec.I.ToString, PCD_FIELD_NOMINAL_NX, 0)
                cmdFeature.SetExpression(FeatVec.J.ToString, PCD_FIELD_NOMINAL_NY, 0)
                cmdFeature.SetExpression(FeatVec.K.ToString, PCD_FIELD_NOMINAL_NZ, 0)

                cmdFeature.SetExpression(FeatVec.I.ToString, PCD_FIELD_NOMINAL_I, 0)
                cmdFeature.SetExpression(FeatVec.J.ToString, PCD_FIELD_NOMINAL_J, 0)
                cmdFeature.SetExpression(FeatVec.K.ToString, PCD_FIELD_NOMINAL_K, 0)

                cmdFeature.Redraw()
                cmds.InsertionPointAfter(cmdFeature)
                Cmd = cmdFeature
                ' Only newly added lines are recorded, each tagged with its axis letter, which
                ' Schreibe_ConstPointPierceLinePlane uses to name its point.
                Pitch4LineCollection.Add(New Pitch4Command(cmdFeature, sAxisLetter))
                Return Cmd

            Catch ex As Exception
                MessageBox.Show(ex.Message & ControlChars.NewLine & ControlChars.NewLine & CSVFeature.CSVFeatureName, "ClsWritePCDCommandsFromOPR - Schreibe_Pitch4_GenericLineFeature()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Return retVal
        End Function

        ''' <summary>
        ''' Adds a generic plane through the last OPR feature whose normal is the main axis nearest
        ''' to the direction of the Pitch3 line. It depends on Schreibe_Pitch3ConstLineFeature
        ''' having stored that line first.
        ''' </summary>
        Public Function Schreibe_Pitch3_GenericPlaneFeature(ByRef Cmd As PCDLRN.Command) As PCDLRN.Command
            Dim retVal As PCDLRN.Command = Nothing
            Try

                Dim cmds As Commands = Cmd.Parent
                Dim FeatVec As Common.Math.WAI.Vektor3 = Nothing
                ' Stops here when the line has not been written on this instance, including when
                ' Schreibe_Pitch3ConstLineFeature returned an existing line without storing it.
                If cmdPitch3Line3D Is Nothing Then
                    Throw New Exception("cmdPitch3Line3D Is Nothing" & ControlChars.NewLine & ControlChars.NewLine & OPR.Name)
                End If
                Dim FeatData As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
                ' Reads the direction vector of the constructed line into FeatData using fixed
                ' numeric enum selections; only its I, J and K are used.
                cmdPitch3Line3D.FeatureCommand.GetData(FeatData, CType(1, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))

                ' Reduces the line direction to a PC-DMIS axis value through the shared vector
                ' helper.
                Dim AxisType As PCDLRN.ENUM_AXIS_TYPE = Common.Math.WAI.Structures.Vektor3.GetPCDLevelAxisForVW(New Common.Math.WAI.Vektor3(FeatData.I, FeatData.J, FeatData.K), False)

                ' Axis values 1 or 4 give the X unit vector, 2 or 5 give Y, and 0 or 3 give Z. Any
                ' other value leaves FeatVec as Nothing, and the vector writes below then throw.
                Select Case AxisType
                    Case CType(1, PCDLRN.ENUM_AXIS_TYPE), CType(4, PCDLRN.ENUM_AXIS_TYPE)
                        FeatVec = New Common.Math.WAI.Vektor3(1.0#, 0.0#, 0.0#)
                    Case CType(2, PCDLRN.ENUM_AXIS_TYPE), CType(5, PCDLRN.ENUM_AXIS_TYPE)
                        FeatVec = New Common.Math.WAI.Vektor3(0.0#, 1.0#, 0.0#)
                    Case CType(0, PCDLRN.ENUM_AXIS_TYPE), CType(3, PCDLRN.ENUM_AXIS_TYPE)
                        FeatVec = New Common.Math.WAI.Vektor3(0.0#, 0.0#, 1.0#)
                End Select


                Dim i As Integer = OPR.FeatureInExecutionOrder.Count - 1
                Dim sIDInAttachPP As String = OPR.FeatureInExecutionOrder.Item(i).IDInAttachPP
                ' ID "GP_" plus OPR.Name, for example "GP_P1". An existing command with that ID is
                ' returned unchanged.
                Dim sCmd As String = "GP_" & OPR.Name

                Dim cmdFeature As PCDLRN.Command = cmds.Item(sCmd)
                If cmdFeature IsNot Nothing Then
                    Return cmdFeature
                End If
                cmdFeature = cmds.Add(OBTYPE.PCD_CMD_NOMGENERIC, True)
                cmdFeature.ID = sCmd

                cmdFeature.SetToggleString(3, PCD_FIELD_FTYPE, 0)
                cmdFeature.SetToggleString(1, PCD_FIELD_FTYPE_CAD, 0)
                cmdFeature.SetToggleString(1, PCD_FIELD_DFXON, 0)

                cmdFeature.SetExpression(sIDInAttachPP & ".TX", PCD_FIELD_FEATURE_DTX, 0)
                cmdFeature.SetExpression(sIDInAttachPP & ".TY", PCD_FIELD_FEATURE_DTY, 0)
                cmdFeature.SetExpression(sIDInAttachPP & ".TZ", PCD_FIELD_FEATURE_DTZ, 0)

                cmdFeature.SetExpression(sIDInAttachPP & ".X", PCD_FIELD_FEATURE_X, 0)
                cmdFeature.SetExpression(sIDInAttachPP & ".Y", PCD_FIELD_FEATURE_Y, 0)
                cmdFeature.SetExpression(sIDInAttachPP & ".Z", PCD_FIELD_FEATURE_Z, 0)

                cmdFeature.SetExpression(FeatVec.I.ToString, PCD_FIELD_NOMINAL_NX, 0)
                cmdFeature.SetExpression(FeatVec.J.ToString, PCD_FIELD_NOMINAL_NY, 0)
                cmdFeature.SetExpression(FeatVec.K.ToString, PCD_FIELD_NOMINAL_NZ, 0)

                cmdFeature.SetExpression(FeatVec.I.ToString, PCD_FIELD_NOMINAL_I, 0)
                cmdFeature.SetExpression(FeatVec.J.ToString, PCD_FIELD_NOMINAL_J, 0)
                cmdFeature.SetExpression(FeatVec.K.ToString, PCD_FIELD_NOMINAL_K, 0)

                cmdFeature.Redraw()
                cmds.InsertionPointAfter(cmdFeature)
                Cmd = cmdFeature
                retVal = Cmd
                ' Stores the new plane for later use; retVal was set just before, so the caller
                ' gets the plane too.
                cmdPitch3GenericPlaneInLineDirection = cmdFeature
            Catch ex As Exception
                MessageBox.Show(ex.Message & ControlChars.NewLine & ControlChars.NewLine & CSVFeature.CSVFeatureName, "ClsWritePCDCommandsFromOPR - Schreibe_Pitch3_GenericPlaneFeature()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Return retVal
        End Function
        ''' <summary>
        ''' Adds a generic line through one feature, with the feature's own vector as direction, and
        ''' wraps the result in a ClsCommandWrapper. No existing-ID check is made, so each call adds
        ''' a new command.
        ''' </summary>
        Public Function Schreibe_GenericLineInFeature(ByRef Cmd As PCDLRN.Command, _CSVFeature As ClsCSVFeature) As ClsCommandWrapper
            Dim MethodNameFull As String = String.Format("{0} - {1}", ConstClassName, "Schreibe_GenericLineInFeature")
            Dim retVal As ClsCommandWrapper = Nothing
            Try

                Dim cmds As Commands = Cmd.Parent
                ' The parameter named _CSVFeature hides the class field of the same name, so every
                ' use inside refers to the argument; only the error handler reads the class's
                ' CSVFeature.
                Dim sIDInAttachPP As String = _CSVFeature.IDInAttachPP
                Dim cmdFeature As PCDLRN.Command = cmds.Add(OBTYPE.PCD_CMD_NOMGENERIC, True)
                ' The ID is built from the feature's ID: for ID "H5" it becomes "LI_H5_01".
                Dim sID As String = String.Format("LI_{0}_01", _CSVFeature.ID)
                cmdFeature.ID = sID
                cmdFeature.SetToggleString(3, PCD_FIELD_FTYPE, 0)
                cmdFeature.SetToggleString(1, PCD_FIELD_FTYPE_CAD, 0)
                cmdFeature.SetToggleString(1, PCD_FIELD_DFXON, 0)

                cmdFeature.SetExpression(sIDInAttachPP & ".TX", PCD_FIELD_FEATURE_DTX, 0)
                cmdFeature.SetExpression(sIDInAttachPP & ".TY", PCD_FIELD_FEATURE_DTY, 0)
                cmdFeature.SetExpression(sIDInAttachPP & ".TZ", PCD_FIELD_FEATURE_DTZ, 0)

                cmdFeature.SetExpression(sIDInAttachPP & ".X", PCD_FIELD_FEATURE_X, 0)
                cmdFeature.SetExpression(sIDInAttachPP & ".Y", PCD_FIELD_FEATURE_Y, 0)
                cmdFeature.SetExpression(sIDInAttachPP & ".Z", PCD_FIELD_FEATURE_Z, 0)

                ' The feature vector's components go unchanged into both the nominal normal and
                ' the direction fields.
                cmdFeature.SetExpression(_CSVFeature.FeatureVector.I, PCD_FIELD_NOMINAL_NX, 0)
                cmdFeature.SetExpression(_CSVFeature.FeatureVector.J, PCD_FIELD_NOMINAL_NY, 0)
                cmdFeature.SetExpression(_CSVFeature.FeatureVector.K, PCD_FIELD_NOMINAL_NZ, 0)

                cmdFeature.SetExpression(_CSVFeature.FeatureVector.I, PCD_FIELD_NOMINAL_I, 0)
                cmdFeature.SetExpression(_CSVFeature.FeatureVector.J, PCD_FIELD_NOMINAL_J, 0)
                cmdFeature.SetExpression(_CSVFeature.FeatureVector.K, PCD_FIELD_NOMINAL_K, 0)

                cmdFeature.Redraw()
                cmds.InsertionPointAfter(cmdFeature)
                Cmd = cmdFeature
                ' The wrapper's second argument is Nothing; only the command is carried.
                retVal = New ClsCommandWrapper(Cmd, Nothing)
            Catch ex As Exception
                MessageBox.Show(ex.Message & ControlChars.NewLine & ControlChars.NewLine & CSVFeature.CSVFeatureName, MethodNameFull, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Return retVal
        End Function

        ''' <summary>
        ''' Same construction as Schreibe_GenericLineInFeature but with feature type toggle 2, and
        ''' the ID comes from the caller instead of being derived.
        ''' </summary>
        Public Function Schreibe_GenericPlaneInFeature(ByRef Cmd As PCDLRN.Command, _CSVFeature As ClsCSVFeature, ByVal _FeatureID As String) As ClsCommandWrapper
            Dim MethodNameFull As String = String.Format("{0} - {1}", ConstClassName, "Schreibe_GenericPlaneInFeature")
            Dim retVal As ClsCommandWrapper = Nothing
            Try

                Dim cmds As Commands = Cmd.Parent
                Dim sIDInAttachPP As String = _CSVFeature.IDInAttachPP
                Dim cmdFeature As PCDLRN.Command = cmds.Add(OBTYPE.PCD_CMD_NOMGENERIC, True)
                cmdFeature.ID = _FeatureID
                ' The feature type toggle differs from the line method (2 here instead of 3); the
                ' rest of the settings match.
                cmdFeature.SetToggleString(2, PCD_FIELD_FTYPE, 0)
                cmdFeature.SetToggleString(1, PCD_FIELD_FTYPE_CAD, 0)
                cmdFeature.SetToggleString(1, PCD_FIELD_DFXON, 0)

                cmdFeature.SetExpression(sIDInAttachPP & ".TX", PCD_FIELD_FEATURE_DTX, 0)
                cmdFeature.SetExpression(sIDInAttachPP & ".TY", PCD_FIELD_FEATURE_DTY, 0)
                cmdFeature.SetExpression(sIDInAttachPP & ".TZ", PCD_FIELD_FEATURE_DTZ, 0)

                cmdFeature.SetExpression(sIDInAttachPP & ".X", PCD_FIELD_FEATURE_X, 0)
                cmdFeature.SetExpression(sIDInAttachPP & ".Y", PCD_FIELD_FEATURE_Y, 0)
                cmdFeature.SetExpression(sIDInAttachPP & ".Z", PCD_FIELD_FEATURE_Z, 0)

                cmdFeature.SetExpression(_CSVFeature.FeatureVector.I, PCD_FIELD_NOMINAL_NX, 0)
                cmdFeature.SetExpression(_CSVFeature.FeatureVector.J, PCD_FIELD_NOMINAL_NY, 0)
                cmdFeature.SetExpression(_CSVFeature.FeatureVector.K, PCD_FIELD_NOMINAL_NZ, 0)

                cmdFeature.SetExpression(_CSVFeature.FeatureVector.I, PCD_FIELD_NOMINAL_I, 0)
                cmdFeature.SetExpression(_CSVFeature.FeatureVector.J, PCD_FIELD_NOMINAL_J, 0)
                cmdFeature.SetExpression(_CSVFeature.FeatureVector.K, PCD_FIELD_NOMINAL_K, 0)

                cmdFeature.Redraw()
                cmds.InsertionPointAfter(cmdFeature)
                Cmd = cmdFeature
                retVal = New ClsCommandWrapper(Cmd, Nothing)
            Catch ex As Exception
                MessageBox.Show(ex.Message & ControlChars.NewLine & ControlChars.NewLine & CSVFeature.CSVFeatureName, MethodNameFull, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Return retVal
        End Function

        ''' <summary>
        ''' Adds a midpoint between the first two OPR features under the ID "MD_" plus OPR.Name, and
        ''' stores it as the Pitch3 midpoint.
        ''' </summary>
        Public Function Schreibe_Pitch3MidPointFeature(ByRef Cmd As PCDLRN.Command) As PCDLRN.Command
            Dim retVal As PCDLRN.Command = Nothing
            Try
                Dim cmds As Commands = Cmd.Parent
                Dim sFeat1 As String = OPR.FeatureInExecutionOrder.Item(0).IDInAttachPP
                Dim sFeat2 As String = OPR.FeatureInExecutionOrder.Item(1).IDInAttachPP
                Dim cmdFeat1 As PCDLRN.Command = cmds.Item(sFeat1)
                Dim cmdFeat2 As PCDLRN.Command = cmds.Item(sFeat2)

                ' Both features must already exist in the anchor's program under their
                ' IDInAttachPP names; there is no fallback lookup here, unlike
                ' Schreibe_MidPointFeature.
                If cmdFeat1 Is Nothing OrElse cmdFeat2 Is Nothing Then
                    Throw New Exception("Schreibe_MidPointFeature() - cmdFeat1 Is Nothing OrElse cmdFeat2 Is Nothing")
                End If

                ' For OPR.Name "P1" the ID is "MD_P1". An existing command is returned without
                ' touching cmdPitch3MidPoint.
                Dim sCmd As String = "MD_" & OPR.Name
                Dim cmdExistingMidPoint As PCDLRN.Command = cmds.Item(sCmd)
                If cmdExistingMidPoint IsNot Nothing Then
                    Return cmdExistingMidPoint
                End If

                cmdMidPoint = cmds.Add(OBTYPE.PCD_CMD_MODULMIDDLE, True)

                ' Both inputs go into the same target field, at indexes 1 and 2, which is how the
                ' constructed feature receives its first and second input.
                cmdMidPoint.SetExpression(sFeat1, PCD_FIELD_TARGET_FEATURE_1, 1)
                cmdMidPoint.SetExpression(sFeat2, PCD_FIELD_TARGET_FEATURE_1, 2)
                cmdMidPoint.SetToggleString(1, PCD_FIELD_DFXON, 0)
                cmdMidPoint.SetToggleString(1, PCD_FIELD_TARGET_CREATE_POINT, 0)
                cmdMidPoint.ID = sCmd
                cmdMidPoint.Redraw()
                cmds.InsertionPointAfter(cmdMidPoint)
                Cmd = cmdMidPoint
                retVal = cmdMidPoint
                cmdPitch3MidPoint = cmdMidPoint
            Catch ex As Exception
                MessageBox.Show(ex.Message & ControlChars.NewLine & ControlChars.NewLine & CSVFeature.CSVFeatureName, "ClsWritePCDCommandsFromOPR - Schreibe_Pitch3MidPointFeature()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Return retVal
        End Function
        ''' <summary>
        ''' Adds a midpoint of the first two OPR features named exactly OPR.Name. It retries the
        ''' feature lookup by name and may insert a make-hole command first.
        ''' </summary>
        Public Function Schreibe_MidPointFeature(ByRef Cmd As PCDLRN.Command) As PCDLRN.Command
            Dim retVal As PCDLRN.Command = Nothing
            Try
                Dim cmds As Commands = Cmd.Parent
                Dim IsMakeHole As Boolean = False

                Dim sFeat1 As String = OPR.FeatureInExecutionOrder.Item(0).IDInAttachPP
                Dim sFeat2 As String = OPR.FeatureInExecutionOrder.Item(1).IDInAttachPP
                Dim cmdFeat1 As PCDLRN.Command = cmds.Item(sFeat1)
                Dim cmdFeat2 As PCDLRN.Command = cmds.Item(sFeat2)

                ' If either IDInAttachPP name is missing, both names are looked up again through
                ' GiveMe.TheFeatureNameFormPartProgram. Only if that also fails does the method
                ' throw.
                If cmdFeat1 Is Nothing OrElse cmdFeat2 Is Nothing Then
                    sFeat1 = Common.ProcessINSFile.ProcessINSFile.GiveMe.TheFeatureNameFormPartProgram(OPR.FeatureInExecutionOrder.Item(0), cmds)
                    sFeat2 = Common.ProcessINSFile.ProcessINSFile.GiveMe.TheFeatureNameFormPartProgram(OPR.FeatureInExecutionOrder.Item(1), cmds)
                    cmdFeat1 = cmds.Item(sFeat1)
                    cmdFeat2 = cmds.Item(sFeat2)

                    If cmdFeat1 Is Nothing OrElse cmdFeat2 Is Nothing Then
                        Throw New Exception("Schreibe_MidPointFeature()" & ControlChars.NewLine & ControlChars.NewLine & "Feat1 Is Nothing OrElse Feat2 Is Nothing")
                    End If
                End If

                ' The midpoint takes OPR.Name itself as its ID. Schreibe_FeatureSet and the
                ' generic-feature methods use the same ID, and lookups by OPR.Name return
                ' whichever of them already exists.
                Dim sCmd As String = OPR.Name
                cmdMidPoint = cmds.Item(sCmd)
                If cmdMidPoint IsNot Nothing Then
                    Return cmdMidPoint
                End If

                'Bei kleinen Schraub kann das Make nicht gleich gesetzt werden. 
                'Trotzdem zählt Make-Hole auch kleine Schraubendurchmesser!
                'Deshalb in diesem Fall mit expliziter Abfrage!
                Try
                    If cmdFeat1.MasterArm AndAlso cmdFeat2.SlaveArm = True Then
                        IsMakeHole = True
                    ElseIf cmdFeat1.SlaveArm AndAlso cmdFeat2.MasterArm = True Then
                        IsMakeHole = True
                    End If
                    If IsMakeHole = True Then
                        ' The make-hole command is added at the insertion point before the
                        ' midpoint, so it comes directly ahead of it in the program.
                        Cmd = cmds.Add(OBTYPE.PCD_CMD_MAKE_HOLE, True)
                    End If
                Catch ex2 As Exception

                End Try

                ' Errors in the arm check are swallowed by the inner handler, so the midpoint is
                ' still written when reading the arm flags fails.
                cmdMidPoint = cmds.Add(OBTYPE.PCD_CMD_MODULMIDDLE, True)

                cmdMidPoint.SetExpression(sFeat1, PCD_FIELD_TARGET_FEATURE_1, 1)
                cmdMidPoint.SetExpression(sFeat2, PCD_FIELD_TARGET_FEATURE_1, 2)
                cmdMidPoint.SetToggleString(1, PCD_FIELD_DFXON, 0)
                cmdMidPoint.SetToggleString(1, PCD_FIELD_TARGET_CREATE_POINT, 0)
                cmdMidPoint.ID = sCmd
                cmdMidPoint.Redraw()
                cmds.InsertionPointAfter(cmdMidPoint)
                Cmd = cmdMidPoint
                Return cmdMidPoint
            Catch ex As Exception
                MessageBox.Show(ex.Message & ControlChars.NewLine & ControlChars.NewLine & CSVFeature.CSVFeatureName, "ClsWritePCDCommandsFromOPR - Schreibe_MidPointFeature()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Return retVal
        End Function

        ''' <summary>
        ''' Adds a projected point of sFeat1 onto sFeat2 under the caller's ID, with the same
        ''' dual-arm make-hole check as the midpoint method, and evaluates it once.
        ''' </summary>
        Public Function Schreibe_ProjezierterPunkt(ByRef Cmd As PCDLRN.Command, ByVal sProjPointID As String, sFeat1 As String, ByVal sFeat2 As String) As PCDLRN.Command
            Dim retVal As PCDLRN.Command = Nothing
            Try

                Dim cmds As Commands = Cmd.Parent
                Dim IsMakeHole As Boolean = False
                Dim cmdFeat1 As PCDLRN.Command = cmds.Item(sFeat1)
                Dim cmdFeat2 As PCDLRN.Command = cmds.Item(sFeat2)

                If cmdFeat1 Is Nothing OrElse cmdFeat2 Is Nothing Then
                    Throw New Exception("Schreibe_ProjezierterPunkt() - cmdFeat1 Is Nothing OrElse cmdFeat2 Is Nothing")
                End If


                ' An existing command with the requested ID is returned before any make-hole or
                ' projection command is added.
                cmdProjPoint = cmds.Item(sProjPointID)
                If cmdProjPoint IsNot Nothing Then
                    Return cmdProjPoint
                End If

                Try
                    If cmdFeat1.MasterArm AndAlso cmdFeat2.SlaveArm = True Then
                        IsMakeHole = True
                    ElseIf cmdFeat1.SlaveArm AndAlso cmdFeat2.MasterArm = True Then
                        IsMakeHole = True
                    End If
                    If IsMakeHole = True Then
                        Cmd = cmds.Add(OBTYPE.PCD_CMD_MAKE_HOLE, True)
                    End If
                Catch ex2 As Exception

                End Try

                ' The feature projected from goes into index 1 and the feature projected onto into
                ' index 2 of the target field.
                cmdProjPoint = cmds.Add(OBTYPE.PCD_CMD_PROJECTPT, True)
                With cmdProjPoint
                    .SetExpression(sFeat1, PCD_FIELD_TARGET_FEATURE_1, 1)
                    .SetExpression(sFeat2, PCD_FIELD_TARGET_FEATURE_1, 2)
                    .SetToggleString(1, PCD_FIELD_DFXON, 0)
                    .SetToggleString(1, PCD_FIELD_TARGET_CREATE_POINT, 0)
                    .ID = sProjPointID
                    .Redraw()

                    ' Evaluate runs after Redraw, so the new point is computed right after its
                    ' inputs and ID are set.
                    cmdProjPoint.FeatureCommand.Evaluate(CType(3, PCDLRN.EVALUATION_TYPES))


                End With

                cmds.InsertionPointAfter(cmdProjPoint)
                Cmd = cmdProjPoint
                Return cmdProjPoint


            Catch ex As Exception
                MessageBox.Show(ex.Message & ControlChars.NewLine & ControlChars.NewLine & CSVFeature.CSVFeatureName, "ClsWritePCDCommandsFromOPR - Schreibe_ProjezierterPunkt()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Return retVal
        End Function


        ''' <summary>
        ''' Adds a constructed centroid feature of a single input feature under the caller's ID and
        ''' returns it wrapped. There is no existing-ID check.
        ''' </summary>
        Public Function Schreibe_EbeneImSchwerpunkt(ByRef Cmd As PCDLRN.Command, ByVal sCreatedFeatureID As String, ByVal sFeat1 As String) As ClsCommandWrapper
            Dim MethodNameFull As String = String.Format("{0} - {1}", ConstClassName, "Schreibe_EbeneImSchwerpunkt")
            Dim retVal As ClsCommandWrapper = Nothing
            Try

                Dim cmds As Commands = Cmd.Parent
                Dim cmdFeat1 As PCDLRN.Command = cmds.Item(sFeat1)

                ' Only one input, at index 1, is set for this constructed feature.
                Dim cmdCreatedFeature As PCDLRN.Command = cmds.Add(OBTYPE.PCD_CMD_NOMCENT, True)
                With cmdCreatedFeature
                    .SetExpression(sFeat1, PCD_FIELD_TARGET_FEATURE_1, 1)
                    .SetToggleString(1, PCD_FIELD_DFXON, 0)
                    .SetToggleString(1, PCD_FIELD_TARGET_CREATE_POINT, 0)
                    .ID = sCreatedFeatureID
                    ' Here Evaluate runs before Redraw, the reverse of the projected-point method.
                    cmdCreatedFeature.FeatureCommand.Evaluate(CType(3, PCDLRN.EVALUATION_TYPES))
                    .Redraw()
                End With
                cmds.InsertionPointAfter(cmdCreatedFeature)
                Cmd = cmdCreatedFeature
                retVal = New ClsCommandWrapper(cmdCreatedFeature, Nothing)

            Catch ex As Exception
                MessageBox.Show(ex.Message & ControlChars.NewLine & ControlChars.NewLine & CSVFeature.CSVFeatureName, MethodNameFull, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Return retVal
        End Function


        ''' <summary>
        ''' Adds an intersection point of two existing features under the caller's ID and returns it
        ''' wrapped. Both inputs must exist, or the method throws and returns Nothing.
        ''' </summary>
        Public Function Schreibe_SchnittPunkt(ByRef Cmd As PCDLRN.Command, ByVal sProjPointID As String, ByVal sFeat1 As String, ByVal sFeat2 As String) As ClsCommandWrapper
            Dim MethodNameFull As String = String.Format("{0} - {1}", ConstClassName, "Schreibe_SchnittPunkt")
            Dim retVal As ClsCommandWrapper = Nothing
            Try

                Dim cmds As Commands = Cmd.Parent
                Dim cmdFeat1 As PCDLRN.Command = cmds.Item(sFeat1)
                Dim cmdFeat2 As PCDLRN.Command = cmds.Item(sFeat2)

                If cmdFeat1 Is Nothing OrElse cmdFeat2 Is Nothing Then
                    Throw New Exception("Schreibe_ProjezierterPunkt() - cmdFeat1 Is Nothing OrElse cmdFeat2 Is Nothing")
                End If

                ' The first and second intersected features take indexes 1 and 2; Redraw comes
                ' before Evaluate.
                Dim cmdPoint As PCDLRN.Command = cmds.Add(OBTYPE.PCD_CMD_INTERSECTPT, True)
                With cmdPoint
                    .SetExpression(sFeat1, PCD_FIELD_TARGET_FEATURE_1, 1)
                    .SetExpression(sFeat2, PCD_FIELD_TARGET_FEATURE_1, 2)
                    .SetToggleString(1, PCD_FIELD_DFXON, 0)
                    .SetToggleString(1, PCD_FIELD_TARGET_CREATE_POINT, 0)
                    .ID = sProjPointID
                    .Redraw()
                    cmdPoint.FeatureCommand.Evaluate(CType(3, PCDLRN.EVALUATION_TYPES))
                End With
                cmds.InsertionPointAfter(cmdPoint)
                Cmd = cmdPoint
                retVal = New ClsCommandWrapper(cmdPoint, Nothing)


            Catch ex As Exception
                MessageBox.Show(ex.Message & ControlChars.NewLine & ControlChars.NewLine & CSVFeature.CSVFeatureName, MethodNameFull, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Return retVal
        End Function

        ''' <summary>
        ''' Adds an intersection line of two existing features under the caller's ID, evaluates it
        ''' and returns it wrapped.
        ''' </summary>
        Public Function Schreibe_SchnittGerade(ByRef Cmd As PCDLRN.Command, ByVal sProjPointID As String, ByVal sFeat1 As String, ByVal sFeat2 As String) As ClsCommandWrapper
            Dim MethodNameFull As String = String.Format("{0} - {1}", ConstClassName, "Schreibe_SchnittGerade")
            Dim retVal As ClsCommandWrapper = Nothing
            Try

                Dim cmds As Commands = Cmd.Parent
                Dim cmdFeat1 As PCDLRN.Command = cmds.Item(sFeat1)
                Dim cmdFeat2 As PCDLRN.Command = cmds.Item(sFeat2)

                If cmdFeat1 Is Nothing OrElse cmdFeat2 Is Nothing Then
                    Throw New Exception(String.Format("{0}{1}{1}cmdFeat1 Is Nothing OrElse cmdFeat2 Is Nothing", MethodNameFull, Environment.NewLine))
                End If

                ' The command is kept in a variable named cmdPoint, but it is a line intersection;
                ' Evaluate runs before Redraw.
                Dim cmdPoint As PCDLRN.Command = cmds.Add(OBTYPE.PCD_CMD_INTERSECTLINE, True)
                With cmdPoint
                    .SetExpression(sFeat1, PCD_FIELD_TARGET_FEATURE_1, 1)
                    .SetExpression(sFeat2, PCD_FIELD_TARGET_FEATURE_1, 2)
                    .SetToggleString(1, PCD_FIELD_DFXON, 0)
                    .SetToggleString(1, PCD_FIELD_TARGET_CREATE_POINT, 0)
                    .ID = sProjPointID
                    cmdPoint.FeatureCommand.Evaluate(CType(3, PCDLRN.EVALUATION_TYPES))
                    .Redraw()
                End With
                cmds.InsertionPointAfter(cmdPoint)
                Cmd = cmdPoint
                retVal = New ClsCommandWrapper(cmdPoint, Nothing)

            Catch ex As Exception
                MessageBox.Show(ex.Message & ControlChars.NewLine & ControlChars.NewLine & CSVFeature.CSVFeatureName, MethodNameFull, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Return retVal
        End Function

        ''' <summary>
        ''' Adds a plane through sFeat1 parallel to sFeat2 under the caller's ID, evaluates it and
        ''' returns it wrapped. Both inputs must exist, or the method throws.
        ''' </summary>
        Public Function Schreibe_EbeneParallelZu(ByRef Cmd As PCDLRN.Command, ByVal sCreatedFeatureID As String, ByVal sFeat1 As String, ByVal sFeat2 As String) As ClsCommandWrapper
            Dim MethodNameFull As String = String.Format("{0} - {1}", ConstClassName, "Schreibe_EbeneParallelZu")
            Dim retVal As ClsCommandWrapper = Nothing
            Try

                Dim cmds As Commands = Cmd.Parent
                Dim cmdFeat1 As PCDLRN.Command = cmds.Item(sFeat1)
                Dim cmdFeat2 As PCDLRN.Command = cmds.Item(sFeat2)

                If cmdFeat1 Is Nothing OrElse cmdFeat2 Is Nothing Then
                    Throw New Exception(String.Format("{0}{1}{1}cmdFeat1 Is Nothing OrElse cmdFeat2 Is Nothing", MethodNameFull, Environment.NewLine))
                End If

                ' Input order sets the roles: index 1 is the feature the plane passes through,
                ' index 2 the reference it is parallel to.
                Dim cmdCreatedFeature As PCDLRN.Command = cmds.Add(OBTYPE.PCD_CMD_PARALLELPLANE, True)
                With cmdCreatedFeature
                    .SetExpression(sFeat1, PCD_FIELD_TARGET_FEATURE_1, 1)
                    .SetExpression(sFeat2, PCD_FIELD_TARGET_FEATURE_1, 2)
                    .SetToggleString(1, PCD_FIELD_DFXON, 0)
                    .SetToggleString(1, PCD_FIELD_TARGET_CREATE_POINT, 0)
                    .ID = sCreatedFeatureID
                    cmdCreatedFeature.FeatureCommand.Evaluate(CType(3, PCDLRN.EVALUATION_TYPES))
                    .Redraw()
                End With
                cmds.InsertionPointAfter(cmdCreatedFeature)
                Cmd = cmdCreatedFeature
                retVal = New ClsCommandWrapper(cmdCreatedFeature, Nothing)

            Catch ex As Exception
                MessageBox.Show(ex.Message & ControlChars.NewLine & ControlChars.NewLine & CSVFeature.CSVFeatureName, MethodNameFull, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Return retVal
        End Function


        ''' <summary>
        ''' Writes four assignment commands that hold the theoretical and measured difference
        ''' vectors of two features and their lengths, named from sFeatureID.
        ''' Schreibe_GenericFeature reads these names when sFeatureID equals OPR.Name.
        ''' </summary>
        Public Function Schreibe_DeltaAssignments(ByRef Cmd As PCDLRN.Command, ByVal sFeatureID As String, ByVal sFeat1 As String, ByVal sFeat2 As String) As PCDLRN.Command
            Dim retVal As PCDLRN.Command = Nothing
            Try

                Dim cmds As Commands = Cmd.Parent
                Dim IsMakeHole As Boolean = False

                Dim cmdFeat1 As PCDLRN.Command = cmds.Item(sFeat1)
                Dim cmdFeat2 As PCDLRN.Command = cmds.Item(sFeat2)

                If cmdFeat1 Is Nothing OrElse cmdFeat2 Is Nothing Then
                    Throw New Exception("Schreibe_ProjezierterPunkt() - cmdFeat1 Is Nothing OrElse cmdFeat2 Is Nothing")
                End If

                ' Same dual-arm make-hole check as the midpoint method; an error here is swallowed
                ' and the assignments are still written.
                Try
                    If cmdFeat1.MasterArm AndAlso cmdFeat2.SlaveArm = True Then
                        IsMakeHole = True
                    ElseIf cmdFeat1.SlaveArm AndAlso cmdFeat2.MasterArm = True Then
                        IsMakeHole = True
                    End If
                    If IsMakeHole = True Then
                        Cmd = cmds.Add(OBTYPE.PCD_CMD_MAKE_HOLE, True)
                    End If
                Catch ex2 As Exception

                End Try
                ' Vector difference of the theoretical coordinates. With sFeat1 "A", sFeat2 "B"
                ' and sFeatureID "P1" the assignment is DT_P1 = A.TXYZ-B.TXYZ; for A at (10,4,0)
                ' and B at (7,0,0) that gives (3,4,0).
                Dim ExprDT_FeatureXYZ As String = sFeat1 & ".TXYZ" & "-" & sFeat2 & ".TXYZ"
                Dim ExprDT_Feature As String = "DT_" & sFeatureID
                ' Sides of the assignment are set through the flow-control interface; the VA
                ' method instead uses PutText on the assignment fields.
                Cmd = cmds.Add(OBTYPE.PCD_CMD_FLOWCONTROL, True)
                With Cmd.FlowControlCommand
                    .SetLeftSideOfAssignment(ExprDT_Feature)
                    .SetRightSideOfAssignment(ExprDT_FeatureXYZ)
                End With
                ' Each assignment moves the insertion point after itself, so the four appear in
                ' the order written and each can read the ones before it.
                cmds.InsertionPointAfter(Cmd)

                ' Strategy "TELRILIN_VB" writes DTL_ and DL_. Every other strategy writes DTD_ and DD_.
                ' Schreibe_GenericFeature references both names of each pair, but this method
                ' assigns only one of them.
                Select Case OPR.CSVFeature.MST.StrategyName
                    Case "TELRILIN_VB"
                        ExprDT_Feature = "DTL_" & sFeatureID
                    Case Else
                        ExprDT_Feature = "DTD_" & sFeatureID
                End Select

                ' Length of DT_<id> from its components. For (3,4,0) it is SQRT(9+16+0) = 5,
                ' stored in DTL_ or DTD_ depending on the strategy.
                Dim ExprDT_Feature_XYZ As String = "SQRT(DT_" & sFeatureID & ".TX^2" & "+" & "DT_" & sFeatureID & ".TY^2" & "+" & "DT_" & sFeatureID & ".TZ^2" & ")"
                Cmd = cmds.Add(OBTYPE.PCD_CMD_FLOWCONTROL, True)
                With Cmd.FlowControlCommand
                    .SetLeftSideOfAssignment(ExprDT_Feature)
                    .SetRightSideOfAssignment(ExprDT_Feature_XYZ)
                End With
                cmds.InsertionPointAfter(Cmd)

                ' Same pattern for measured coordinates: D_<id> = A.XYZ-B.XYZ.
                Dim ExprD_FeatureXYZ As String = sFeat1 & ".XYZ" & "-" & sFeat2 & ".XYZ"
                Dim ExprD_Feature As String = "D_" & sFeatureID
                Cmd = cmds.Add(OBTYPE.PCD_CMD_FLOWCONTROL, True)
                With Cmd.FlowControlCommand
                    .SetLeftSideOfAssignment(ExprD_Feature)
                    .SetRightSideOfAssignment(ExprD_FeatureXYZ)
                End With
                cmds.InsertionPointAfter(Cmd)

                Select Case OPR.CSVFeature.MST.StrategyName
                    Case "TELRILIN_VB"
                        ExprD_Feature = "DL_" & sFeatureID
                    Case Else
                        ExprD_Feature = "DD_" & sFeatureID
                End Select

                ' ExprD_FeatureXYZ is reused for the measured length, for example
                ' SQRT(D_P1.X^2+D_P1.Y^2+D_P1.Z^2).
                ExprD_FeatureXYZ = "SQRT(D_" & sFeatureID & ".X^2" & "+" & "D_" & sFeatureID & ".Y^2" & "+" & "D_" & sFeatureID & ".Z^2" & ")"

                Cmd = cmds.Add(OBTYPE.PCD_CMD_FLOWCONTROL, True)
                With Cmd.FlowControlCommand
                    .SetLeftSideOfAssignment(ExprD_Feature)
                    .SetRightSideOfAssignment(ExprD_FeatureXYZ)
                End With
                cmds.InsertionPointAfter(Cmd)

                ' Returns the last assignment, the measured length, and Cmd points to it as well.
                retVal = Cmd
            Catch ex As Exception
                MessageBox.Show(ex.Message & ControlChars.NewLine & ControlChars.NewLine & CSVFeature.CSVFeatureName, "ClsWritePCDCommandsFromOPR - Schreibe_DeltaAssignments()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Return retVal
        End Function


        ''' <summary>
        ''' Adds a feature set of all OPR features in execution order, named OPR.Name. Every member
        ''' must already exist in the anchor's program.
        ''' </summary>
        Public Function Schreibe_FeatureSet(ByRef Cmd As PCDLRN.Command) As PCDLRN.Command
            Dim retVal As PCDLRN.Command = Nothing
            Try
                Dim cmds As Commands = Cmd.Parent

                Dim sFeatures As New List(Of String)
                Dim sCmd As String
                ' The first missing feature stops the method with its name in the message, before
                ' any command is added.
                For Each CmdFeat In OPR.FeatureInExecutionOrder
                    Dim sIDInAttachPP As String = CmdFeat.IDInAttachPP
                    Dim cmdf As PCDLRN.Command = cmds.Item(sIDInAttachPP)
                    If cmdf Is Nothing Then
                        Throw New Exception("cmdFeature Is Nothing" & ControlChars.NewLine & ControlChars.NewLine & sIDInAttachPP)
                    End If
                    sFeatures.Add(sIDInAttachPP)
                Next
                sCmd = OPR.Name
                ' Any command already named OPR.Name is returned instead of a new set, even when
                ' it is not a feature set.
                Dim cmdFeatureSet As PCDLRN.Command = cmds.Item(sCmd)
                If cmdFeatureSet IsNot Nothing Then
                    Return cmdFeatureSet
                End If

                cmdFeatureSet = cmds.Add(OBTYPE.PCD_CMD_FSET, True)
                ' Slots come from IndexOf, so ["A","B","C"] fill slots 1, 2 and 3. A repeated ID
                ' gets the index of its first occurrence and writes that slot again instead of
                ' taking a new one.
                For Each s In sFeatures
                    Dim i As Integer = sFeatures.IndexOf(s)
                    cmdFeatureSet.SetExpression(s, PCD_FIELD_TARGET_FEATURE_1, i + 1)
                Next
                cmdFeatureSet.SetToggleString(1, PCD_FIELD_DFXON, 0)
                cmdFeatureSet.SetToggleString(1, PCD_FIELD_TARGET_CREATE_POINT, 0)
                cmdFeatureSet.SetToggleString(1, PCD_FIELD_PARTPLANE_AUTO_TOGGLE, 0)
                cmdFeatureSet.SetToggleString(1, PCD_FIELD_CREATE_VECTOR_CALCULATED_BY_AVG_PLANE, 0)
                cmdFeatureSet.ID = sCmd
                cmdFeatureSet.Redraw()
                cmds.InsertionPointAfter(cmdFeatureSet)
                Cmd = cmdFeatureSet
                Return cmdFeatureSet
            Catch ex As Exception
                MessageBox.Show(ex.Message & ControlChars.NewLine & ControlChars.NewLine & CSVFeature.CSVFeatureName, "ClsWritePCDCommandsFromOPR - Schreibe_FeatureSet()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Return retVal
        End Function

        ''' <summary>
        ''' Adds a plane through the first three OPR features under "PL_" plus OPR.Name and stores
        ''' it in cmdConstPlanePitch4. Its ID is the plane a caller passes to
        ''' Schreibe_ConstPointPierceLinePlane.
        ''' </summary>
        Public Function Schreibe_Pitch4ConstPlaneFeature(ByRef Cmd As PCDLRN.Command) As PCDLRN.Command
            Dim retVal As PCDLRN.Command = Nothing
            Try

                Dim cmds As Commands = Cmd.Parent
                Dim sFeat1 As String = OPR.FeatureInExecutionOrder.Item(0).IDInAttachPP
                Dim sFeat2 As String = OPR.FeatureInExecutionOrder.Item(1).IDInAttachPP
                ' Needs at least three entries in FeatureInExecutionOrder; with fewer, Item(2)
                ' throws before any command is added.
                Dim sFeat3 As String = OPR.FeatureInExecutionOrder.Item(2).IDInAttachPP
                Dim cmdFeat1 As PCDLRN.Command = cmds.Item(sFeat1)
                Dim cmdFeat2 As PCDLRN.Command = cmds.Item(sFeat2)
                Dim cmdFeat3 As PCDLRN.Command = cmds.Item(sFeat3)

                If cmdFeat1 Is Nothing OrElse cmdFeat2 Is Nothing OrElse cmdFeat3 Is Nothing Then
                    Throw New Exception("Schreibe_ConstPlaneFeature() - cmdFeat1 Is Nothing OrElse cmdFeat2 Is Nothing OrElse cmdFeat3 Is Nothing")
                End If

                Dim sCmd As String = "PL_" & OPR.Name
                Dim cmdConstPlane As PCDLRN.Command = cmds.Item(sCmd)
                If cmdConstPlane IsNot Nothing Then
                    Return cmdConstPlane
                End If
                ' An existing "PL_" plane is returned above without being stored, so
                ' cmdConstPlanePitch4 is set only when a plane is added here.
                cmdConstPlane = cmds.Add(OBTYPE.PCD_CMD_PLANEWS, True)
                cmdConstPlane.SetExpression(sFeat1, PCD_FIELD_TARGET_FEATURE_1, 1)
                cmdConstPlane.SetExpression(sFeat2, PCD_FIELD_TARGET_FEATURE_1, 2)
                cmdConstPlane.SetExpression(sFeat3, PCD_FIELD_TARGET_FEATURE_1, 3)
                cmdConstPlane.SetToggleString(1, PCD_FIELD_DFXON, 0)
                cmdConstPlane.SetToggleString(1, PCD_FIELD_TARGET_CREATE_POINT, 0)
                ' The rotation direction and the other toggles take the fixed values shown.
                cmdConstPlane.SetToggleString(2, PCD_FIELD_PLANE_ROTATION_DIRECTION, 0)
                cmdConstPlane.SetToggleString(1, PCD_FIELD_PARTPLANE_AUTO_TOGGLE, 0)
                cmdConstPlane.SetToggleString(1, PCD_FIELD_CREATE_VECTOR_CALCULATED_BY_AVG_PLANE, 0)

                cmdConstPlane.ID = sCmd
                cmdConstPlane.Redraw()
                cmds.InsertionPointAfter(cmdConstPlane)
                Cmd = cmdConstPlane
                retVal = cmdConstPlane
                cmdConstPlanePitch4 = cmdConstPlane
            Catch ex As Exception
                MessageBox.Show(ex.Message & ControlChars.NewLine & ControlChars.NewLine & CSVFeature.CSVFeatureName, "ClsWritePCDCommandsFromOPR - Schreibe_Pitch4ConstPlaneFeature()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Return retVal
        End Function

        ''' <summary>
        ''' Adds a line through the first two OPR features under "LN_" plus OPR.Name and stores it
        ''' in cmdPitch3Line3D for Schreibe_Pitch3_GenericPlaneFeature.
        ''' </summary>
        Public Function Schreibe_Pitch3ConstLineFeature(ByRef Cmd As PCDLRN.Command) As PCDLRN.Command
            Dim retVal As PCDLRN.Command = Nothing
            Try

                Dim cmds As Commands = Cmd.Parent
                Dim sFeat1 As String = OPR.FeatureInExecutionOrder.Item(0).IDInAttachPP
                Dim sFeat2 As String = OPR.FeatureInExecutionOrder.Item(1).IDInAttachPP
                Dim cmdFeat1 As PCDLRN.Command = cmds.Item(sFeat1)
                Dim cmdFeat2 As PCDLRN.Command = cmds.Item(sFeat2)

                If cmdFeat1 Is Nothing OrElse cmdFeat2 Is Nothing Then
                    Throw New Exception("Schreibe_Pitch3ConstLineFeature() - cmdFeat1 Is Nothing OrElse cmdFeat2 Is Nothing")
                End If

                Dim sCmd As String = "LN_" & OPR.Name
                Dim cmdConstLine As PCDLRN.Command = cmds.Item(sCmd)
                If cmdConstLine IsNot Nothing Then
                    Return cmdConstLine
                End If

                ' Inputs go into indexes 1 and 2 of the target field, in execution order.
                cmdConstLine = cmds.Add(OBTYPE.PCD_CMD_LINEWS, True)
                cmdConstLine.SetExpression(sFeat1, PCD_FIELD_TARGET_FEATURE_1, 1)
                cmdConstLine.SetExpression(sFeat2, PCD_FIELD_TARGET_FEATURE_1, 2)

                cmdConstLine.SetToggleString(1, PCD_FIELD_DFXON, 0)
                ' Length compensation, the DCLS mode value 2 and the remaining toggles are written
                ' as fixed values for every line this method makes.
                cmdConstLine.SetToggleString(1, PCD_FIELD_LENGTH_COMPENSATING, 0)
                cmdConstLine.SetToggleString(2, PCD_FIELD_DCLS_MODE, 0)
                cmdConstLine.SetToggleString(1, PCD_FIELD_TARGET_CREATE_POINT, 0)
                cmdConstLine.SetToggleString(1, PCD_FIELD_PARTPLANE_AUTO_TOGGLE, 0)
                cmdConstLine.SetToggleString(1, PCD_FIELD_CREATE_VECTOR_CALCULATED_BY_AVG_PLANE, 0)
                cmdConstLine.ID = sCmd
                cmdConstLine.Redraw()
                cmds.InsertionPointAfter(cmdConstLine)
                Cmd = cmdConstLine
                retVal = cmdConstLine
                ' The line is stored only on this path; when an existing "LN_" line is returned
                ' above, the field keeps its earlier value.
                cmdPitch3Line3D = cmdConstLine

            Catch ex As Exception
                MessageBox.Show(ex.Message & ControlChars.NewLine & ControlChars.NewLine & CSVFeature.CSVFeatureName, "ClsWritePCDCommandsFromOPR - Schreibe_Pitch3ConstLineFeature()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Return retVal
        End Function


        ''' <summary>
        ''' Adds the point where one Pitch4 generic line pierces a plane, named "P" plus the line's
        ''' axis letter plus "_" plus OPR.Name, and records it in
        ''' Pitch4PointPierceLinePlaneCollection.
        ''' </summary>
        Public Function Schreibe_ConstPointPierceLinePlane(ByRef Cmd As PCDLRN.Command, ByVal sPlaneID As String,
                                                           curPitch4Line As Pitch4Command) As PCDLRN.Command
            Dim retVal As PCDLRN.Command = Nothing
            Try

                Dim cmds As Commands = Cmd.Parent

                ' With a line tagged "Y" and OPR.Name "P1" the ID is "PY_P1". An existing point
                ' with that ID is returned and not added to the collection again.
                Dim sCmd As String = "P" & curPitch4Line.AxisLetter & "_" & OPR.Name
                Dim cmdConstPointPierceLinePlane As PCDLRN.Command = cmds.Item(sCmd)
                If cmdConstPointPierceLinePlane IsNot Nothing Then
                    Return cmdConstPointPierceLinePlane
                End If

                cmdConstPointPierceLinePlane = cmds.Add(OBTYPE.PCD_CMD_POINTWS, True)
                cmdConstPointPierceLinePlane.ID = sCmd
                ' The line's ID goes into index 1 and the plane's ID into index 2, written as text
                ' rather than as expressions.
                cmdConstPointPierceLinePlane.PutText(curPitch4Line.cmdGenericFeature.ID, PCD_FIELD_TARGET_FEATURE_1, 1)
                cmdConstPointPierceLinePlane.PutText(sPlaneID, PCD_FIELD_TARGET_FEATURE_1, 2)
                ' Evaluate runs before Redraw, so the point is computed from the line and plane as
                ' soon as both inputs are set.
                cmdConstPointPierceLinePlane.FeatureCommand.Evaluate(CType(3, PCDLRN.EVALUATION_TYPES))
                cmdConstPointPierceLinePlane.Redraw()

                cmds.InsertionPointAfter(cmdConstPointPierceLinePlane)
                Cmd = cmdConstPointPierceLinePlane
                retVal = cmdConstPointPierceLinePlane
                ' Each new point keeps the axis letter of its source line, so the points can be
                ' matched back to X, Y or Z.
                Pitch4PointPierceLinePlaneCollection.Add(
                    New Pitch4Command(cmdConstPointPierceLinePlane, curPitch4Line.AxisLetter))

            Catch ex As Exception
                MessageBox.Show(ex.Message & ControlChars.NewLine & ControlChars.NewLine & CSVFeature.CSVFeatureName, "ClsWritePCDCommandsFromOPR - Schreibe_ConstPointPierceLinePlane()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Return retVal
        End Function


#End Region  'Methodes

#Region "Class Pitch4Command"
        ''' <summary>
        ''' Pairs a written generic command with the axis letter it belongs to. The same type is
        ''' used both for the Pitch4 lines and for the pierce points built from them.
        ''' </summary>
        Public Class Pitch4Command
            <DebuggerBrowsable(DebuggerBrowsableState.Never)>
            Protected _AxisLetter As String
            <DebuggerBrowsable(DebuggerBrowsableState.Never)>
            Protected _cmdGenericFeature As PCDLRN.Command

            ''' <summary>
            ''' Cmd is taken ByRef but only its reference is stored; the caller's variable is not
            ''' changed.
            ''' </summary>
            Public Sub New(ByRef Cmd As PCDLRN.Command, ByVal sAxisLetter As String)
                Try
                    _cmdGenericFeature = Cmd
                    _AxisLetter = sAxisLetter
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Pitch4Command - Sub New()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End Try
            End Sub

            Public Property AxisLetter As String
                Get
                    Return _AxisLetter
                End Get
                Set(value As String)
                    _AxisLetter = value
                End Set
            End Property

            Public Property cmdGenericFeature As PCDLRN.Command
                Get
                    Return _cmdGenericFeature
                End Get
                Set(value As PCDLRN.Command)
                    _cmdGenericFeature = value
                End Set
            End Property
        End Class
#End Region  'Class Pitch4Command

#Region "Class Pitch4Commands"
        ''' <summary>
        ''' Ordered, index-based list of Pitch4Command entries; order follows the Add calls made by
        ''' the Pitch4 methods.
        ''' </summary>
        Public Class Pitch4Commands
            Inherits Collections.ObjectModel.Collection(Of Pitch4Command)
        End Class
#End Region  'Class Pitch4Commands

    End Class
End Namespace
