' Presents one command wrapper (ClsCommandWrapper) as a tree-view node and gives it an icon. The
' constructors store the wrapper, pass the parent and the lazy-load flag to the base node, and
' then call AssignImage. Almost every property reads the wrapper again each time it is asked, so
' the node keeps no copy of those values. AssignImage picks the icon from the wrapper's numeric
' Type, sometimes narrowed by TypeDescription or by a toolkit data value, using either a
' DrawingImage from the application resources or a pack URI passed through the shared
' ImageSourceConverter. Errors in construction or icon selection appear in a message box and are
' not rethrown, so a node can exist without an image.
Imports System.Windows
Imports Application = System.Windows.Application ' PCDLRN names an Application too
Imports System.Windows.Media
Imports PCDLRN
Imports Common.PCDWrapper

Namespace ViewModel_TreeView
    ''' <summary>
    ''' Functions for handling commands within the TreeView
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class ViewModel_PCDCommand_Base
        Inherits ViewModel_TreeView_Base

#Region "ClassVariables"
#End Region

#Region "Constructor"
        ''' <summary>
        ''' Each node has its own converter that AssignImage uses to turn a pack URI string into an
        ''' image. It is declared As Object, so the call to ConvertFromInvariantString is late-bound
        ''' and its result is assigned to Image without a compile-time type check.
        ''' </summary>
        Private ISC As Object = New ImageSourceConverter
        ''' <summary>
        ''' Sets up only the base node and leaves wPCDCmd unset. Every property and AssignImage
        ''' reads wPCDCmd, so the wrapper must be assigned before any of them is read.
        ''' </summary>
        Public Sub New()
            MyBase.new()
        End Sub

        ''' <summary>
        ''' Behaves the same as the three-argument constructor with LoadLazyChild set to False. The
        ''' wrapper must be stored before AssignImage runs, because AssignImage selects the image
        ''' entirely from wPCDCmd.
        ''' </summary>
        Public Sub New(ByVal _wPCDCmd As ClsCommandWrapper, parent As ViewModel_TreeView_Base)
            MyBase.new(parent, False)
            ' The caption identifies this overload as "Sub New(1)" so that a message box shows
            ' which constructor failed.
            Dim sMethod As String = [String].Format("{0} - {1}", "ViewModel_PCDCommand_Base", "Sub New(1)")
            Try

                ' Must come before AssignImage, which reads wPCDCmd.IsAlignment and wPCDCmd.Type
                ' right away.
                Me.wPCDCmd = _wPCDCmd

                ' Assign Image
                AssignImage()

            Catch ex As Exception
                ' The exception is not rethrown, so the caller still receives the object even when
                ' assigning the wrapper failed. AssignImage handles its own errors, so a failure
                ' inside it does not reach this handler.
                MessageBox.Show(ex.Message, sMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub

        ''' <summary>
        ''' Like the two-argument overload, but the caller chooses LoadLazyChild, which goes
        ''' unchanged to the base node's constructor.
        ''' </summary>
        Public Sub New(ByVal _wPCDCmd As ClsCommandWrapper, parent As ViewModel_TreeView_Base, LoadLazyChild As Boolean)

            ' The base constructor runs before any code in this body, so the parent and the
            ' lazy-child setting are already in place when the wrapper is stored and the image is
            ' assigned.
            MyBase.new(parent, LoadLazyChild)
            Dim sMethod As String = [String].Format("{0} - {1}", "ViewModel_PCDCommand_Base", "Sub New(2)")
            Try

                Me.wPCDCmd = _wPCDCmd

                ' Assign Image
                AssignImage()

            Catch ex As Exception
                MessageBox.Show(ex.Message, sMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub
#End Region


#Region "Properties"
        ''' <summary>
        ''' The first-arm marker is shown for commands bound to the master arm or to both arms.
        ''' Hidden rather than Collapsed keeps the marker's layout space, so rows stay aligned
        ''' whether the marker shows or not.
        ''' </summary>
        Public ReadOnly Property Arm1Visibility As Visibility
            Get
                ' Example: MasterArm False and BothArms True gives Visible. MasterArm False and
                ' BothArms False gives Hidden.
                If wPCDCmd.MasterArm OrElse wPCDCmd.BothArms Then
                    Return Visibility.Visible
                Else
                    Return Visibility.Hidden
                End If
            End Get
        End Property

        ''' <summary>
        ''' Mirrors Arm1Visibility for the slave arm. A slave-only command shows the second marker
        ''' and hides the first, while a BothArms command shows both.
        ''' </summary>
        Public ReadOnly Property Arm2Visibility As Visibility
            Get
                If wPCDCmd.SlaveArm OrElse wPCDCmd.BothArms Then
                    Return Visibility.Visible
                Else
                    Return Visibility.Hidden
                End If
            End Get
        End Property

        ''' <summary>
        ''' Exposes the underlying PCDLRN Command held by the wrapper, so callers can work with the
        ''' native command directly.
        ''' </summary>
        Public ReadOnly Property PCDCmd As Command
            Get
                Return wPCDCmd.Cmd
            End Get
        End Property

        ''' <summary>
        ''' The wrapper's Type is the value AssignImage switches on. Here it is returned as text
        ''' through ToString, so its exact form depends on the type of wrapper.Type.
        ''' </summary>
        Public ReadOnly Property Type As String
            Get
                Return wPCDCmd.Type.ToString
            End Get
        End Property

        ''' <summary>
        ''' The same text that AssignImage compares with "Goto", "End If" and "End Else If" when
        ''' Type is 73.
        ''' </summary>
        Public ReadOnly Property TypeDescription As String
            Get
                Return wPCDCmd.TypeDescription
            End Get
        End Property

        ''' <summary>
        ''' Returns the wrapper's ID unchanged.
        ''' </summary>
        Public ReadOnly Property ID As String
            Get
                Return wPCDCmd.ID
            End Get
        End Property


#End Region

#Region "Command-Operationell"

        ''' <summary>
        ''' This region and the properties below it forward the wrapper's classification flags
        ''' one-to-one. Each getter reads the wrapper at the moment of the call, and none of these
        ''' getters raises a change notification when the wrapper's state changes.
        ''' </summary>
        Public ReadOnly Property IsActiveTip As Boolean
            Get
                Return wPCDCmd.IsActiveTip
            End Get
        End Property

        Public ReadOnly Property IsAlignment As Boolean
            Get
                Return wPCDCmd.IsAlignment
            End Get
        End Property

        Public ReadOnly Property IsArrayIndex As Boolean
            Get
                Return wPCDCmd.IsArrayIndex
            End Get
        End Property

        Public ReadOnly Property IsAttach As Boolean
            Get
                Return wPCDCmd.IsAttach
            End Get
        End Property

        Public ReadOnly Property IsBasicScan As Boolean
            Get
                Return wPCDCmd.IsBasicScan
            End Get
        End Property

        Public ReadOnly Property IsBundledCommand As Boolean
            Get
                Return wPCDCmd.IsBundledCommand
            End Get
        End Property

        Public ReadOnly Property IsCalibration As Boolean
            Get
                Return wPCDCmd.IsCalibration
            End Get
        End Property

        Public ReadOnly Property IsComment As Boolean
            Get
                Return wPCDCmd.IsComment
            End Get
        End Property
        Public ReadOnly Property IsConstructedFeature As Boolean
            Get
                Return wPCDCmd.IsConstructedFeature
            End Get
        End Property

        Public ReadOnly Property IsDCCFeature As Boolean
            Get
                Return wPCDCmd.IsDCCFeature
            End Get
        End Property

        Public ReadOnly Property IsDimension As Boolean
            Get
                Return wPCDCmd.IsDimension
            End Get
        End Property

        Public ReadOnly Property IsDimFormat As Boolean
            Get
                Return wPCDCmd.IsDimFormat
            End Get
        End Property

        Public ReadOnly Property IsDimInfo As Boolean
            Get
                Return wPCDCmd.IsDimInfo
            End Get
        End Property

        Public ReadOnly Property IsDisplayMetaFile As Boolean
            Get
                Return wPCDCmd.IsDisplayMetaFile
            End Get
        End Property

        Public ReadOnly Property IsExternalCommand As Boolean
            Get
                Return wPCDCmd.IsExternalCommand
            End Get
        End Property

        ''' <summary>
        ''' IsFeature is forwarded separately from IsMeasuredFeature and IsConstructedFeature. Any
        ''' relation between these flags comes from the wrapper, not from this class.
        ''' </summary>
        Public ReadOnly Property IsFeature As Boolean
            Get
                Return wPCDCmd.IsFeature
            End Get
        End Property

        Public ReadOnly Property IsFileIOCommand As Boolean
            Get
                Return wPCDCmd.IsFileIOCommand
            End Get
        End Property

        Public ReadOnly Property IsFlowControl As Boolean
            Get
                Return wPCDCmd.IsFlowControl
            End Get
        End Property

        Public ReadOnly Property IsHit As Boolean
            Get
                Return wPCDCmd.IsHit
            End Get
        End Property

        Public ReadOnly Property IsLeapfrog As Boolean
            Get
                Return wPCDCmd.IsLeapfrog
            End Get
        End Property

        Public ReadOnly Property IsLoadMachine As Boolean
            Get
                Return wPCDCmd.IsLoadMachine
            End Get
        End Property

        Public ReadOnly Property IsLoadProbe As Boolean
            Get
                Return wPCDCmd.IsLoadProbe
            End Get
        End Property

        Public ReadOnly Property IsMeasuredFeature As Boolean
            Get
                Return wPCDCmd.IsMeasuredFeature
            End Get
        End Property

        Public ReadOnly Property IsModal As Boolean
            Get
                Return wPCDCmd.IsModal
            End Get
        End Property

        Public ReadOnly Property IsMove As Boolean
            Get
                Return wPCDCmd.IsMove
            End Get
        End Property

        Public ReadOnly Property IsOptionProbe As Boolean
            Get
                Return wPCDCmd.IsOptionProbe
            End Get
        End Property

        Public ReadOnly Property IsOptMotion As Boolean
            Get
                Return wPCDCmd.IsOptMotion
            End Get
        End Property

        Public ReadOnly Property IsScan As Boolean
            Get
                Return wPCDCmd.IsScan
            End Get
        End Property

        Public ReadOnly Property IsStatistic As Boolean
            Get
                Return wPCDCmd.IsStatistic
            End Get
        End Property

        Public ReadOnly Property IsTempComp As Boolean
            Get
                Return wPCDCmd.IsTempComp
            End Get
        End Property

        Public ReadOnly Property IsToolkitCommand As Boolean
            Get
                Return wPCDCmd.IsToolkitCommand
            End Get
        End Property

        Public ReadOnly Property IsTraceField As Boolean
            Get
                Return wPCDCmd.IsTraceField
            End Get
        End Property

        ''' <summary>
        ''' Like the flags above, Skipped is read from the wrapper on each access, so a bound view
        ''' shows the value from the last time the binding was evaluated.
        ''' </summary>
        Public ReadOnly Property Skipped As Boolean
            Get
                Return wPCDCmd.Skipped
            End Get
        End Property
#End Region

#Region "Methods"
        ''' <summary>
        ''' Assign Image based on CommandType
        ''' </summary>
        ''' <remarks></remarks>
        Public Function AssignImage() As Boolean
            ' This value is returned only on the path after the Catch, so a call that fails
            ' returns False. Every path that completes normally returns True before reaching the
            ' end.
            Dim bSet As Boolean = False
            ' The caption used for the message box in the Catch block.
            Dim sMethod As String = [String].Format("{0} - {1}", "ViewModel_PCDCommand_Base", "AssignImage")
            Try
                ' Loading Image from all Resources
                Dim uriSource As Uri = Nothing

                ' it's an alignment
                If wPCDCmd.IsAlignment Then
                    ' Among alignment commands, only Type 9 gets an image here, and it comes from
                    ' a pack URI. Other alignment types fall through to the general Select below.
                    Select Case wPCDCmd.Type
                        Case 9
                            uriSource = New Uri("pack://application:,,,/Common.PCDCommandsMVVM;component/Images/PCDCommands/AlignmentSave.png")
                    End Select

                    ' The URI is used only when no image is set yet. If Image is already set, or
                    ' Type is not 9, execution continues into the general Select, which has no
                    ' case for 9, so a Type 9 command with an existing image only produces a trace
                    ' line.
                    If Image Is Nothing Then
                        If uriSource IsNot Nothing Then
                            If uriSource.IsWellFormedOriginalString Then
                                ' Returning here skips the general Select and the final URI block,
                                ' so for an alignment of Type 9 the pack URI image is final.
                                Image = ISC.ConvertFromInvariantString(uriSource.AbsoluteUri)
                                Return True
                            End If
                        End If
                    End If
                End If

                ' Codes that map to a resource key assign Image directly and replace any image
                ' already present. Codes that map to a pack URI only set uriSource, which is
                ' applied after the Select and only when Image is still Nothing.
                Select Case wPCDCmd.Type
                    ' Modals
                    Case 101
                        ' Resources(key) looks the key up through the application resource
                        ' dictionaries. If the entry is not a DrawingImage, CType throws
                        ' InvalidCastException, which the Catch reports in a message box, and the
                        ' method returns False.
                        Image = CType(Application.Current.Resources("DrawingImage_Modal_Retract"), DrawingImage)
                    Case 100
                        Image = CType(Application.Current.Resources("DrawingImage_Modal_Prehit"), DrawingImage)
                    Case 102
                        Image = CType(Application.Current.Resources("DrawingImage_Modal_CheckDistance"), DrawingImage)
                    Case 103
                        Image = CType(Application.Current.Resources("DrawingImage_Modal_Mode"), DrawingImage)
                        ' Alignment
                    Case 1
                        Image = CType(Application.Current.Resources("DrawingImage_Alignment_Start"), DrawingImage)
                    ' Types 3 and 6 share the rotate image.
                    Case 3, 6
                        Image = CType(Application.Current.Resources("DrawingImage_Alignment_Rotate"), DrawingImage)
                    Case 4
                        Image = CType(Application.Current.Resources("DrawingImage_Alignment_Trans_Align"), DrawingImage)
                    Case 5
                        Image = CType(Application.Current.Resources("DrawingImage_Alignment_Transoff_Align"), DrawingImage)
                    Case 2
                        Image = CType(Application.Current.Resources("DrawingImage_Alignment_Level_Align"), DrawingImage)
                    Case 19
                        Image = CType(Application.Current.Resources("DrawingImage_Alignment_End"), DrawingImage)
                    Case 10
                        Image = CType(Application.Current.Resources("DrawingImage_Alignment_Recall_Align"), DrawingImage)
                        ' Flow control
                    Case 78
                        Image = CType(Application.Current.Resources("DrawingImage_FlowControlCmd_OnError"), DrawingImage)
                    Case 195
                        Image = CType(Application.Current.Resources("DrawingImage_FlowControlCmd_Assignment"), DrawingImage)
                    Case 72
                        Image = CType(Application.Current.Resources("DrawingImage_FlowControlCmd_Label_Cmd"), DrawingImage)
                    Case 74
                        Image = CType(Application.Current.Resources("DrawingImage_FlowControlCmd_IfGoto"), DrawingImage)
                    Case 73
                        ' Type 73 is split by its description text. "Goto" and "End If" get their
                        ' own images, while "End Else If" and any other description leave Image
                        ' unchanged, so the node keeps whatever image it already had, possibly
                        ' none.
                        Select Case wPCDCmd.TypeDescription
                            Case "Goto"
                                Image = CType(Application.Current.Resources("DrawingImage_FlowControlCmd_Goto"), DrawingImage)
                            Case "End If"
                                Image = CType(Application.Current.Resources("DrawingImage_FlowControlCmd_EndIfGoto"), DrawingImage)
                            Case "End Else If"
                        End Select
                    Case 70
                        Image = CType(Application.Current.Resources("DrawingImage_FlowControlCmd_Loop_Start"), DrawingImage)
                    Case 71
                        Image = CType(Application.Current.Resources("DrawingImage_FlowControlCmd_Loop_End"), DrawingImage)
                    ' Sets only the URI. If Image is already set, for example from an earlier call
                    ' to AssignImage, the GroupStart image is not applied.
                    Case 752
                        uriSource = New Uri("pack://application:,,,/Common.PCDCommandsMVVM;component/Images/PCDCommands/GroupStart.png")
                    ' No image is assigned for this type. With uriSource still Nothing, the final
                    ' block does nothing, and Image stays as it was.
                    Case 753
                        ' no image
                        ' Probe
                    Case 60
                        Image = CType(Application.Current.Resources("DrawingImage_ActiveTip"), DrawingImage)
                    Case 61
                        ' Types 61 and 180 also use pack URIs. For example, Type 61 with Image
                        ' still Nothing gives a LoadProbe.png URI, which the final block converts
                        ' and assigns.
                        uriSource = New Uri("pack://application:,,,/Common.PCDCommandsMVVM;component/Images/PCDCommands/LoadProbe.png")
                    Case 180
                        uriSource = New Uri("pack://application:,,,/Common.PCDCommandsMVVM;component/Images/PCDCommands/DimensionFormat.png")
                    Case 170
                        Image = CType(Application.Current.Resources("DrawingImage_Comment"), DrawingImage)
                        ' Moves
                    Case 150, 155
                        Image = CType(Application.Current.Resources("DrawingImage_Move_Point"), DrawingImage)
                        ' Measured features
                    Case 104
                        Image = CType(Application.Current.Resources("DrawingImage_Measured_Basic_Hit"), DrawingImage)
                    ' Several type codes share one resource here and in the cases below. For
                    ' instance, 192, 201 and 602 all use the measured point image.
                    Case 192, 201, 602
                        Image = CType(Application.Current.Resources("DrawingImage_Measured_Point"), DrawingImage)
                    Case 202
                        Image = CType(Application.Current.Resources("DrawingImage_Measured_Circle"), DrawingImage)
                    Case 204
                        Image = CType(Application.Current.Resources("DrawingImage_Measured_Line"), DrawingImage)
                    Case 207
                        Image = CType(Application.Current.Resources("DrawingImage_Measured_Plane"), DrawingImage)
                    Case 208, 209
                        Image = CType(Application.Current.Resources("DrawingImage_Measured_RoundSlot"), DrawingImage)
                    Case 213
                        Image = CType(Application.Current.Resources("DrawingImage_Measured_End"), DrawingImage)
                    Case 615
                        Image = CType(Application.Current.Resources("DrawingImage_Auto_Cone"), DrawingImage)
                        ' Constructed features
                    Case 511, 513, 516, 517
                        Image = CType(Application.Current.Resources("DrawingImage_Constructed_Point"), DrawingImage)
                    Case 512
                        Image = CType(Application.Current.Resources("DrawingImage_Constructed_Point_Projection"), DrawingImage)
                    Case 521
                        Image = CType(Application.Current.Resources("DrawingImage_Constructed_Circle_BestFit"), DrawingImage)
                    Case 522, 525
                        Image = CType(Application.Current.Resources("DrawingImage_Constructed_Circle"), DrawingImage)
                    Case 541
                        Image = CType(Application.Current.Resources("DrawingImage_Constructed_Line"), DrawingImage)
                    ' Six type codes share the constructed round slot image.
                    Case 506, 507, 508, 590, 591, 592
                        Image = CType(Application.Current.Resources("DrawingImage_Constructed_RoundSlot"), DrawingImage)
                        ' Dimensions
                    Case 1000
                        Image = CType(Application.Current.Resources("DrawingImage_Dimension_Location"), DrawingImage)
                    Case 1002
                        Image = CType(Application.Current.Resources("DrawingImage_Dimension_Location_X"), DrawingImage)
                    Case 1003
                        Image = CType(Application.Current.Resources("DrawingImage_Dimension_Location_Y"), DrawingImage)
                    Case 1004
                        Image = CType(Application.Current.Resources("DrawingImage_Dimension_Location_Z"), DrawingImage)
                    Case 1005
                        Image = CType(Application.Current.Resources("DrawingImage_Dimension_Location_D"), DrawingImage)
                    Case 1012
                        Image = CType(Application.Current.Resources("DrawingImage_Dimension_Location_L"), DrawingImage)
                    Case 1008
                        Image = CType(Application.Current.Resources("DrawingImage_Dimension_Location_T"), DrawingImage)
                    Case 1014
                        Image = CType(Application.Current.Resources("DrawingImage_Dimension_Location_RT"), DrawingImage)
                    Case 1001
                        Image = CType(Application.Current.Resources("DrawingImage_Dimension_Location_End"), DrawingImage)
                        ' Toolkit commands
                    Case 32000
                        ' For toolkit commands the image depends on the string form of the toolkit
                        ' data stored under "VWMP". Each recognised value maps to a resource key
                        ' that is the same value with the "DrawingImage_" prefix added. Any value
                        ' not listed leaves Image unchanged.
                        Select Case CStr(wPCDCmd.GetToolkitData("VWMP"))
                            Case "VWCA"
                                Image = CType(Application.Current.Resources("DrawingImage_VWCA"), DrawingImage)
                            Case "VWCB"
                                Image = CType(Application.Current.Resources("DrawingImage_VWCB"), DrawingImage)
                            Case "VWCD"
                                Image = CType(Application.Current.Resources("DrawingImage_VWCD"), DrawingImage)
                            Case "VWHA"
                                Image = CType(Application.Current.Resources("DrawingImage_VWHA"), DrawingImage)
                            Case "VWHB"
                                Image = CType(Application.Current.Resources("DrawingImage_VWHB"), DrawingImage)
                            Case "VWHD"
                                Image = CType(Application.Current.Resources("DrawingImage_VWHD"), DrawingImage)
                            Case "VWDG"
                                Image = CType(Application.Current.Resources("DrawingImage_VWDG"), DrawingImage)
                            Case "VWDH"
                                Image = CType(Application.Current.Resources("DrawingImage_VWDH"), DrawingImage)
                            Case "VWDI"
                                Image = CType(Application.Current.Resources("DrawingImage_VWDI"), DrawingImage)
                            Case "VWIG"
                                Image = CType(Application.Current.Resources("DrawingImage_VWIG"), DrawingImage)
                            Case "VWIH"
                                Image = CType(Application.Current.Resources("DrawingImage_VWIH"), DrawingImage)
                            Case "VWII"
                                Image = CType(Application.Current.Resources("DrawingImage_VWII"), DrawingImage)
                            Case "VWEG"
                                Image = CType(Application.Current.Resources("DrawingImage_VWEG"), DrawingImage)
                            Case "VWEH"
                                Image = CType(Application.Current.Resources("DrawingImage_VWEH"), DrawingImage)
                            Case "VWEI"
                                Image = CType(Application.Current.Resources("DrawingImage_VWEI"), DrawingImage)
                            Case "VWGA"
                                Image = CType(Application.Current.Resources("DrawingImage_VWGA"), DrawingImage)
                            Case "VWGB"
                                Image = CType(Application.Current.Resources("DrawingImage_VWGB"), DrawingImage)
                            Case "VWGD"
                                Image = CType(Application.Current.Resources("DrawingImage_VWGD"), DrawingImage)
                            Case "VWAA"
                                Image = CType(Application.Current.Resources("DrawingImage_VWAA"), DrawingImage)
                            Case "VWAC"
                                Image = CType(Application.Current.Resources("DrawingImage_VWAC"), DrawingImage)
                            Case "VWBA"
                                Image = CType(Application.Current.Resources("DrawingImage_VWBA"), DrawingImage)
                            Case "VWBD"
                                Image = CType(Application.Current.Resources("DrawingImage_VWBD"), DrawingImage)
                            Case "VWBF"
                                Image = CType(Application.Current.Resources("DrawingImage_VWBF"), DrawingImage)
                            Case "VWBH"
                                Image = CType(Application.Current.Resources("DrawingImage_VWBH"), DrawingImage)
                            Case "VWBM"
                                Image = CType(Application.Current.Resources("DrawingImage_VWBM"), DrawingImage)
                            Case "VWBN"
                                Image = CType(Application.Current.Resources("DrawingImage_VWBN"), DrawingImage)
                            Case "VWBP"
                                Image = CType(Application.Current.Resources("DrawingImage_VWBP"), DrawingImage)
                            Case "VWBK"
                                Image = CType(Application.Current.Resources("DrawingImage_VWBK"), DrawingImage)
                            Case "VWLA"
                                Image = CType(Application.Current.Resources("DrawingImage_VWLA"), DrawingImage)
                            Case "VWLB"
                                Image = CType(Application.Current.Resources("DrawingImage_VWLB"), DrawingImage)
                            Case "VWLC"
                                Image = CType(Application.Current.Resources("DrawingImage_VWLC"), DrawingImage)
                            Case "VWLD"
                                Image = CType(Application.Current.Resources("DrawingImage_VWLD"), DrawingImage)
                            Case "VWLE"
                                Image = CType(Application.Current.Resources("DrawingImage_VWLE"), DrawingImage)
                            Case "VWLF"
                                Image = CType(Application.Current.Resources("DrawingImage_VWLF"), DrawingImage)
                            Case "VWLG"
                                Image = CType(Application.Current.Resources("DrawingImage_VWLG"), DrawingImage)
                        End Select

                        ' Trace for newTypes
                    Case Else ' is default to handle
                        ' Unrecognised type codes get no image. The method name and the wrapper's
                        ' text form are written to the trace output so the code can be found and
                        ' added later. uriSource stays Nothing here, so the final block does
                        ' nothing.
                        Trace.WriteLine(String.Format("{0} {1}", sMethod, wPCDCmd.ToString()))
                End Select

                ' Applies a pack URI chosen in the Select, and only when no resource image was
                ' set. Example: Type 180 with Image Nothing gets the DimensionFormat.png image,
                ' while Type 180 with an existing image keeps the existing one.
                If Image Is Nothing Then
                    If uriSource IsNot Nothing Then
                        ' IsWellFormedOriginalString checks the URI text before conversion. A URI
                        ' that fails the check leaves Image as Nothing and raises no error.
                        If uriSource.IsWellFormedOriginalString Then
                            ' The converter is given the absolute URI string and returns the image
                            ' loaded from the application's pack resources. A failure to load
                            ' surfaces as an exception, which the Catch below handles.
                            Image = ISC.ConvertFromInvariantString(uriSource.AbsoluteUri)
                        End If
                    End If
                End If

                ' Returns True even when no image was found, so the result shows whether the
                ' method completed without an exception, not whether Image was set.
                Return True
            Catch ex As Exception
                ' Errors, including a failed resource cast and a failed URI load, are shown to the
                ' user rather than rethrown. The method then returns bSet, which is False.
                MessageBox.Show(ex.Message, sMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            ' Reached only after an exception, because the Try block returns on every normal path.
            Return bSet
        End Function

#End Region

    End Class
End Namespace
