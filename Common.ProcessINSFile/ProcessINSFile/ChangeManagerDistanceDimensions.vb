' Wraps PCDLRN distance dimension commands so that their nominal can be recomputed from the
' theoretical coordinates of the features they reference. ChangeManager_DistanceDimensionCommand
' is built from a command, its command list and a work plane. It captures the tolerances, the
' reference expressions, the referenced features and a unique id, which
' GetCalculatedNominalsFromFeatures later uses to find the command again and measure an axis, 2D
' or 3D distance. ChangeManager_DimensionCommandBase adds three texts read from attached comment
' commands, and ChangeManager_DistanceDimensions groups up to six such commands. Errors are shown
' in message boxes and surface as False, -1.0 or Nothing rather than as exceptions.
Option Explicit On
Option Strict On

Imports System.Windows
Imports Common.Math


Namespace ProcessINSFile
	''' <summary>
	''' Base for dimension wrappers. It holds the comment commands tied to a dimension and the three
	''' texts taken from them. The live PCDLRN references are NonSerialized, so only T1 to T3
	''' survive serialization.
	''' </summary>
	<Serializable()> _
	Public Class ChangeManager_DimensionCommandBase
		Public Sub New()
		End Sub

#Region "Properties"
		''' <summary>
		''' T1 to T3 stay Nothing until Read_TCommentsFromCommentCommands has run against a filled
		''' Comments collection.
		''' </summary>
		Private _T1 As String
		Public Property T1() As String
			Get
				Return _T1
			End Get
			Set(ByVal value As String)
				_T1 = value
			End Set
		End Property

		Private _T2 As String
		Public Property T2() As String
			Get
				Return _T2
			End Get
			Set(ByVal value As String)
				_T2 = value
			End Set
		End Property

		Private _T3 As String
		Public Property T3() As String
			Get
				Return _T3
			End Get
			Set(ByVal value As String)
				_T3 = value
			End Set
		End Property

		''' <summary>
		''' Set only when Comments holds exactly one entry; with several comments it keeps its
		''' previous value.
		''' </summary>
		<NonSerialized()> _
		Protected _Comment As PCDLRN.Comment
		Public Property Comment() As PCDLRN.Comment
			Get
				Return _Comment
			End Get
			Set(ByVal value As PCDLRN.Comment)
				_Comment = value
			End Set
		End Property

		''' <summary>
		''' Starts as an empty collection for each new instance. Being NonSerialized, it is not
		''' restored when an instance is deserialized.
		''' </summary>
		<NonSerialized()> _
		Protected _Comments As CommentCollection = New CommentCollection
		Public Property Comments() As CommentCollection
			Get
				Return _Comments
			End Get
			Set(ByVal value As CommentCollection)
				_Comments = value
			End Set
		End Property

		''' <summary>
		''' Declared WithEvents, so handlers bound with Handles on this field follow whatever object
		''' the Uid setter assigns.
		''' </summary>
		<NonSerialized()> _
		Protected WithEvents _Uid As PCDWrapper.ClsUID
		Public Property Uid() As PCDWrapper.ClsUID
			Get
				Return _Uid
			End Get
			Set(ByVal value As PCDWrapper.ClsUID)
				_Uid = value
			End Set
		End Property
#End Region

#Region "Methods"
		Public Function Read_TCommentsFromCommentCommands() As Boolean
			Dim rBoolean As Boolean = False
			Try
				If Me.Comments.Count = 1 Then
					Dim commentCollectionitem = Me.Comments.Item(0)
					Me.T1 = commentCollectionitem.GetLine(1)
					Me.T2 = commentCollectionitem.GetLine(2)
					Me.T3 = commentCollectionitem.GetLine(3)
					Me.Comment = commentCollectionitem 'Store Properlty which Comment Command stores which measurepoint
				Else
					For Each commentCollectionitem In Me.Comments
						' IndexOf returns the first matching position, so a comment object listed
						' twice fills the same slot both times, and the later slot gets nothing
						' from it.
						Select Case Me.Comments.IndexOf(commentCollectionitem)
							Case 0
								'The 'pt' of 'pt'-'orientation' is stored in the Comment Line 1
								Me.T1 = commentCollectionitem.GetLine(1)
							Case 1
								'The 'pt' of 'pt'-'orientation' is stored in the Comment Line 1
								Me.T2 = commentCollectionitem.GetLine(1)
							Case 2
								'The 'pt' of 'pt'-'orientation' is stored in the Comment Line 1
								'Yes, it is stored as Line(1) not as Line(3)
								Me.T3 = commentCollectionitem.GetLine(1)
						End Select
					Next
				End If
				rBoolean = True
			Catch ex As Exception
				' Any failure, for example a missing comment line, is reported here, and the
				' function then returns False.
				MessageBox.Show(ex.Message, String.Format("Module_Methods  - ChangeManagerDimensionCommandBase()"), MessageBoxButton.OK, MessageBoxImage.Exclamation)
			End Try
			Return rBoolean
		End Function
#End Region

		''' <summary>
		''' List of PCDLRN comment commands kept in the order they are added.
		''' </summary>
		Public Class CommentCollection
			Inherits List(Of PCDLRN.Comment)

			Public Sub New()
			End Sub

			''' <summary>
			''' Copies the given list item by item in its order; a Nothing list makes the For Each
			''' throw.
			''' </summary>
			Public Sub New(CommentList As List(Of PCDLRN.Comment))
				For Each CommentCollectionitem As PCDLRN.Comment In CommentList
					Me.Add(CommentCollectionitem)
				Next
			End Sub

			''' <summary>
			''' Shadows rather than overrides, so code that calls Add through a List(Of
			''' PCDLRN.Comment) reference goes straight to the base method; both paths append the
			''' same way.
			''' </summary>
			Public Shadows Sub Add(Item As PCDLRN.Comment)
				MyBase.Add(Item)
			End Sub
		End Class
	End Class

	<Serializable()> _
	Public Class ChangeManager_DistanceDimensionCommand
		Inherits ChangeManager_DimensionCommandBase

		Public Sub New()
		End Sub

		''' <summary>
		''' Captures everything GetCalculatedNominalsFromFeatures needs. Cmd must be set first
		''' because DimensionCmd, ID, Uid and the tolerances are all read from it. If any step
		''' throws, the message box is shown and the object is still created with the later
		''' properties unset.
		''' </summary>
		Public Sub New(ByVal _command As PCDLRN.Command, ByVal _cmds As PCDLRN.Commands, ByVal EnumWorkPlane As ENUM_WORKPLANE)
			Try
				Me.Cmd = _command
				Me.DimensionCmd = Cmd.DimensionCommand
				Me.ID = Cmd.ID
				Me.Uid = New PCDWrapper.ClsUID(Cmd, _cmds)
				Me.UpTol = Me.DimensionCmd.Plus
				' Minus is negated so that LoTol carries its sign, e.g. Minus 0.05 gives LoTol
				' -0.05 while Plus 0.05 gives UpTol 0.05.
				Me.LoTol = -Me.DimensionCmd.Minus
				Me.Workplane = EnumWorkPlane

				' The first and second reference expressions are kept as text.
				' GetCalculatedNominalsFromFeatures checks them for ".ITEM[" to choose how each
				' point is resolved.
				Me.RefId1 = Me.Cmd.GetExpression(CType(3, PCDLRN.ENUM_FIELD_TYPES), 1)
				Me.RefId2 = Me.Cmd.GetExpression(CType(3, PCDLRN.ENUM_FIELD_TYPES), 2)
				' Up to three referenced features are looked up; any index without a feature
				' leaves its Feat property Nothing.
				For i As Integer = 1 To 3
					Dim ReferencedFeature As PCDLRN.Command = Me.DimensionCmd.GetReferencedFeature(i)
					If ReferencedFeature IsNot Nothing Then
						Dim Cmds As PCDLRN.Commands = ReferencedFeature.Parent
						Select Case i
							Case 1
								' Each feature is fetched again from its own parent command list
								' by ID rather than stored as returned.
								Me.Feat1 = Cmds.Item(ReferencedFeature.ID)
							Case 2
								Me.Feat2 = Cmds.Item(ReferencedFeature.ID)
							Case 3
								Me.Feat3 = Cmds.Item(ReferencedFeature.ID)
						End Select
					End If
				Next
			Catch ex As Exception
				MessageBox.Show(ex.Message, String.Format("ChangeManagerDistanceDimensionCommand - Sub New()"), MessageBoxButton.OK, MessageBoxImage.Exclamation)
			End Try
		End Sub

#Region "Properties"
		<NonSerialized()> _
		Private _ID As String
		Public Property ID() As String
			Get
				Return _ID
			End Get
			Set(ByVal value As String)
				_ID = value
			End Set
		End Property

		<NonSerialized()> _
		Private _RefId1 As String
		Public Property RefId1() As String
			Get
				Return _RefId1
			End Get
			Set(ByVal value As String)
				_RefId1 = value
			End Set
		End Property

		<NonSerialized()> _
		Private _RefId2 As String
		Public Property RefId2() As String
			Get
				Return _RefId2
			End Get
			Set(ByVal value As String)
				_RefId2 = value
			End Set
		End Property

		<NonSerialized()> _
		Private _DimensionCmd As PCDLRN.DimensionCmd
		Public Property DimensionCmd() As PCDLRN.DimensionCmd
			Get
				Return _DimensionCmd
			End Get
			Set(ByVal value As PCDLRN.DimensionCmd)
				_DimensionCmd = value
			End Set
		End Property

		<NonSerialized()> _
		Private _Cmd As PCDLRN.Command
		Public Property Cmd() As PCDLRN.Command
			Get
				Return _Cmd
			End Get
			Set(ByVal value As PCDLRN.Command)
				_Cmd = value
			End Set
		End Property

		<NonSerialized()> _
		Protected _DISTANCE As PCDLRN.DimensionCmd
		Public Property DISTANCE() As PCDLRN.DimensionCmd
			Get
				Return _DISTANCE
			End Get
			Set(ByVal value As PCDLRN.DimensionCmd)
				_DISTANCE = value
			End Set
		End Property

		''' <summary>
		''' Read live from DimensionCmd on every call, so it throws when DimensionCmd is Nothing, as
		''' after deserialization.
		''' </summary>
		Public ReadOnly Property Nominal() As Double
			Get
				Return Me.DimensionCmd.NOMINAL
			End Get
		End Property

		Private _UpTol As Double
		Public Property UpTol() As Double
			Get
				Return _UpTol
			End Get
			Set(ByVal value As Double)
				_UpTol = value
			End Set
		End Property

		Private _LoTol As Double
		Public Property LoTol() As Double
			Get
				Return _LoTol
			End Get
			Set(ByVal value As Double)
				_LoTol = value
			End Set
		End Property

		<NonSerialized()> _
		Protected WithEvents _Feat1 As PCDLRN.Command
		Public Property Feat1() As PCDLRN.Command
			Get
				Return _Feat1
			End Get
			Set(ByVal value As PCDLRN.Command)
				_Feat1 = value
			End Set
		End Property

		<NonSerialized()> _
		Protected WithEvents _Feat2 As PCDLRN.Command
		Public Property Feat2() As PCDLRN.Command
			Get
				Return _Feat2
			End Get
			Set(ByVal value As PCDLRN.Command)
				_Feat2 = value
			End Set
		End Property

		<NonSerialized()> _
		Protected WithEvents _Feat3 As PCDLRN.Command
		Public Property Feat3() As PCDLRN.Command
			Get
				Return _Feat3
			End Get
			Set(ByVal value As PCDLRN.Command)
				_Feat3 = value
			End Set
		End Property

		''' <summary>
		''' Defaults to the enum's zero member until the constructor assigns the passed work plane.
		''' </summary>
		Protected _Workplane As New ENUM_WORKPLANE
		Public Property Workplane() As ENUM_WORKPLANE
			Get
				Return _Workplane
			End Get
			Set(ByVal value As ENUM_WORKPLANE)
				_Workplane = value
			End Set
		End Property
#End Region

#Region "Methods"
		''' <summary>
		''' Recomputes the nominal distance between the two referenced features. It first finds the
		''' command again by Uid, then gets both theoretical points and maps them back through the
		''' current alignment. It then either measures along an axis, within the work plane, or in
		''' 3D. It returns -1.0 when it fails or when no case below matches.
		''' </summary>
		Public Function GetCalculatedNominalsFromFeatures() As Double
			' The -1.0 sentinel stays as the result on any exception and for axis and work-plane
			' combinations no branch handles.
			Dim CalculatedNominal As Double = -1.0R
			Try
				Trace.WriteLine("GetCalculatedNominalsFromFeatures - Entry")

				If Me.Cmd Is Nothing Then Throw New Exception("Cmd Is Nothing")
				Trace.WriteLine(String.Format("Cmd.Id= {0}", Me.Cmd.ID))

				Dim cmds As PCDLRN.Commands = Me.Cmd.Parent
				If cmds Is Nothing Then Throw New Exception("Cmds Is Nothing")

				Trace.WriteLine(String.Format("Uid = {0}, {1}", Me.Uid.Hi, Me.Uid.Lo))
				' The stored Cmd is replaced by the one found by its unique id, so later reads
				' such as GetText use the current command object. DimensionCmd is not refreshed
				' and still belongs to the constructor's command.
				Me.Cmd = cmds.FindByUniqueID(Me.Uid.Hi, Me.Uid.Lo)
				If Me.Cmd Is Nothing Then Throw New Exception("Cmd Is Nothing - Cmd = cmds.FindByUniqueID(Uid.Hi, Uid.Lo)")

				Trace.WriteLine(String.Format("Cmd.Id= {0}", Me.Cmd.ID))

				Dim pD As PCDLRN.ENUM_DIM_PERP_PARALLEL = Me.DimensionCmd.ParallelPerpendicular
				' A toggle value of 1 selects the axis or 2D branch; any other value falls through
				' to the 3D distance.
				Dim DistanceType As Integer = Me.Cmd.GetToggleValue(CType(131, PCDLRN.ENUM_FIELD_TYPES), 0)
				Trace.WriteLine(String.Format("DistanceType= {0}", DistanceType))
				Dim NomsFeat1 As PCDLRN.PointData = CType(CreateObject("PCDLRN.PointData", ""), PCDLRN.PointData)
				Dim NomsFeat2 As PCDLRN.PointData = CType(CreateObject("PCDLRN.PointData", ""), PCDLRN.PointData)

				Trace.WriteLine(String.Format("RefId1= {0}", Me.RefId1))
				Trace.WriteLine(String.Format("RefId2= {0}", Me.RefId2))

				' References containing ".ITEM[" are resolved through GiveMe.ESFInfo, and its THEO
				' coordinates are copied in. Other references need Feat1 and read its nominal data
				' directly.
				If Me.RefId1.Contains(".ITEM[") Then
					Dim ESFInfoOfRefID1 As GiveMe.ESFInfo = New GiveMe.ESFInfo(Me.RefId1, cmds)
					NomsFeat1.X = ESFInfoOfRefID1.InternalFeatureData.THEO.X
					NomsFeat1.Y = ESFInfoOfRefID1.InternalFeatureData.THEO.Y
					NomsFeat1.Z = ESFInfoOfRefID1.InternalFeatureData.THEO.Z
				Else
					If Me.Feat1 Is Nothing Then Throw New Exception("Feat1 Is Nothing")
					Me.Feat1.FeatureCommand.GetData(NomsFeat1, CType(0, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(5, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))
				End If

				' Same resolution as for the first point, using RefId2 and Feat2.
				If Me.RefId2.Contains(".ITEM[") Then
					Dim ESFInfoOfRefID2 As GiveMe.ESFInfo = New GiveMe.ESFInfo(Me.RefId2, cmds)
					NomsFeat2.X = ESFInfoOfRefID2.InternalFeatureData.THEO.X
					NomsFeat2.Y = ESFInfoOfRefID2.InternalFeatureData.THEO.Y
					NomsFeat2.Z = ESFInfoOfRefID2.InternalFeatureData.THEO.Z
				Else
					If Me.Feat2 Is Nothing Then Throw New Exception("Feat2 Is Nothing")
					Me.Feat2.FeatureCommand.GetData(NomsFeat2, CType(0, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(5, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))
				End If

				'Transform data back
				cmds.InsertionPointAfter(Me.Cmd)
				' The insertion point is moved after the re-found command before CurrentAlignment
				' is read, so the alignment used depends on that position. Both points go through
				' the same CadToPartMatrix.
				With cmds.CurrentAlignment.AlignmentCommand
					.CadToPartMatrix.TransformDataBack(NomsFeat1, CType(0, PCDLRN.ENUM_TRANSFORMATION_TYPES), CType(0, PCDLRN.ENUM_PLANE_TYPE))
					.CadToPartMatrix.TransformDataBack(NomsFeat2, CType(0, PCDLRN.ENUM_TRANSFORMATION_TYPES), CType(0, PCDLRN.ENUM_PLANE_TYPE))
				End With
				Trace.WriteLine("NomsFeat1 transformed")
				Dim P1 As Common.Math.WAI.Point = New Common.Math.WAI.Point(NomsFeat1)
				Dim P2 As Common.Math.WAI.Point = New Common.Math.WAI.Point(NomsFeat2)

				' An axis text names the measured axis. A parallel-perpendicular value of 1 takes
				' that axis difference directly. A value of 0 takes the remaining in-plane axis
				' for the work plane. For example, with P1 (10,5,0) and P2 (4,1,0), XAXIS with
				' value 1 gives 6, and value 0 on a Z work plane gives 4. The same value 0 on an X
				' work plane matches no case and leaves -1.
				If DistanceType = 1 Then
					Dim sAxis As String = Cmd.GetText(CType(3, PCDLRN.ENUM_FIELD_TYPES), 3)
					Trace.WriteLine(String.Format("sAxis= {0}", sAxis))
					Select Case sAxis
						Case "XAXIS"
							Select Case pD
								Case CType(1, PCDLRN.ENUM_DIM_PERP_PARALLEL)
									CalculatedNominal = System.Math.Abs(P1.X - P2.X)
								Case CType(0, PCDLRN.ENUM_DIM_PERP_PARALLEL)
									Select Case Me.Workplane
										Case ENUM_WORKPLANE.YPLUS, ENUM_WORKPLANE.YMINUS
											CalculatedNominal = System.Math.Abs(P1.Z - P2.Z)
										Case ENUM_WORKPLANE.ZPLUS, ENUM_WORKPLANE.ZMINUS
											CalculatedNominal = System.Math.Abs(P1.Y - P2.Y)
									End Select
							End Select
						Case "YAXIS"
							Select Case pD
								Case CType(1, PCDLRN.ENUM_DIM_PERP_PARALLEL)
									CalculatedNominal = System.Math.Abs(P1.Y - P2.Y)
								Case CType(0, PCDLRN.ENUM_DIM_PERP_PARALLEL)
									Select Case Me.Workplane
										Case ENUM_WORKPLANE.XPLUS, ENUM_WORKPLANE.XMINUS
											CalculatedNominal = System.Math.Abs(P1.Z - P2.Z)
										Case ENUM_WORKPLANE.ZPLUS, ENUM_WORKPLANE.ZMINUS
											CalculatedNominal = System.Math.Abs(P1.X - P2.X)
									End Select
							End Select
						Case "ZAXIS"
							Select Case pD
								Case CType(1, PCDLRN.ENUM_DIM_PERP_PARALLEL)
									CalculatedNominal = System.Math.Abs(P1.Z - P2.Z)
								Case CType(0, PCDLRN.ENUM_DIM_PERP_PARALLEL)
									Select Case Me.Workplane
										Case ENUM_WORKPLANE.XPLUS, ENUM_WORKPLANE.XMINUS
											CalculatedNominal = System.Math.Abs(P1.Y - P2.Y)
										Case ENUM_WORKPLANE.YPLUS, ENUM_WORKPLANE.YMINUS
											CalculatedNominal = System.Math.Abs(P1.X - P2.X)
									End Select
							End Select
						' Any other axis text is treated as a 2D distance, unless it equals
						' Feat2's ID. In that case an exception is thrown and -1.0 is returned.
						Case Else
							If Me.Feat2 IsNot Nothing Then
								Trace.WriteLine(String.Format("Feat2= {0}", Me.Feat2.ID))
								If String.Equals(sAxis, Me.Feat2.ID) Then
									Throw New Exception(String.Format("Not yet supported : To Feature {0}", Me.Feat2.ID))
								End If
							End If
							Trace.WriteLine(String.Format("Abstand 2D"))
							Dim P1_2D As New Common.Math.WAI.Point
							Dim P2_2D As New Common.Math.WAI.Point
							Trace.WriteLine(String.Format("Workplane= {0}", CInt(Me.Workplane)))
							' The coordinate along the work-plane normal is zeroed for both
							' points. For example, on a Z work plane P1 (3,4,9) and P2 (0,0,1)
							' become (3,4,0) and (0,0,0), giving 5.
							Select Case Workplane
								Case ENUM_WORKPLANE.XMINUS, ENUM_WORKPLANE.XPLUS
									P1_2D = New Common.Math.WAI.Point(0.0R, P1.Y, P1.Z)
									P2_2D = New Common.Math.WAI.Point(0.0R, P2.Y, P2.Z)
								Case ENUM_WORKPLANE.YMINUS, ENUM_WORKPLANE.YPLUS
									P1_2D = New Common.Math.WAI.Point(P1.X, 0.0R, P1.Z)
									P2_2D = New Common.Math.WAI.Point(P2.X, 0.0R, P2.Z)
								Case ENUM_WORKPLANE.ZMINUS, ENUM_WORKPLANE.ZPLUS
									P1_2D = New Common.Math.WAI.Point(P1.X, P1.Y, 0.0R)
									P2_2D = New Common.Math.WAI.Point(P2.X, P2.Y, 0.0R)
							End Select
							' The length of the difference vector gives the in-plane distance; an
							' unmatched work plane leaves both points at their default.
							CalculatedNominal = (P1_2D - P2_2D).Lenght
					End Select
				Else
					Trace.WriteLine(String.Format("Abstand 3D"))
					' The full 3D length of P1 minus P2, e.g. (1,2,2) and (0,0,0) give 3.
					CalculatedNominal = (P1 - P2).Lenght
				End If
			Catch ex As Exception
				' The result is only assigned as the last step of each branch, so any exception
				' here still returns -1.0; the ID is appended to identify the dimension.
				Trace.WriteLine(String.Format("Execption = {0}", ex.Message))
				Trace.WriteLine(ID)
				MessageBox.Show(ex.Message & vbCrLf & vbCrLf & ID, String.Format("ChangeManagerDistanceDimensions - GetCalculatedNominalsFromFeatures()"), MessageBoxButton.OK, MessageBoxImage.Exclamation)
			Finally
				Trace.WriteLine("GetCalculatedNominalsFromFeatures - Exit")
				Trace.Flush()
			End Try
			Return CalculatedNominal
		End Function
#End Region
	End Class

	''' <summary>
	''' Groups the distance dimension commands belonging to one set by kind, together with their
	''' feature names and three texts. Every slot may be Nothing.
	''' </summary>
	<Serializable()> _
	Public Class ChangeManager_DistanceDimensions

#Region "Properties"
		<NonSerialized()> _
		Private _ID As String
		Public Property ID() As String
			Get
				Return _ID
			End Get
			Set(ByVal value As String)
				_ID = value
			End Set
		End Property

		''' <summary>
		''' Unlike the command class, Feat1 and Feat2 here hold names as strings and are not
		''' serialized, while T1 to T3 and the command slots are.
		''' </summary>
		<NonSerialized()> _
		Private _Feat1 As String
		Public Property Feat1() As String
			Get
				Return _Feat1
			End Get
			Set(ByVal value As String)
				_Feat1 = value
			End Set
		End Property

		<NonSerialized()> _
		Private _Feat2 As String
		Public Property Feat2() As String
			Get
				Return _Feat2
			End Get
			Set(ByVal value As String)
				_Feat2 = value
			End Set
		End Property

		Private _T1 As String
		Public Property T1() As String
			Get
				Return _T1
			End Get
			Set(ByVal value As String)
				_T1 = value
			End Set
		End Property

		Private _T2 As String
		Public Property T2() As String
			Get
				Return _T2
			End Get
			Set(ByVal value As String)
				_T2 = value
			End Set
		End Property

		Private _T3 As String
		Public Property T3() As String
			Get
				Return _T3
			End Get
			Set(ByVal value As String)
				_T3 = value
			End Set
		End Property

		Private _DistanceAlongXAxis As ChangeManager_DistanceDimensionCommand
		Public Property DistanceAlongXAxis() As ChangeManager_DistanceDimensionCommand
			Get
				Return _DistanceAlongXAxis
			End Get
			Set(ByVal value As ChangeManager_DistanceDimensionCommand)
				_DistanceAlongXAxis = value
			End Set
		End Property

		Private _DistanceAlongYAxis As ChangeManager_DistanceDimensionCommand
		Public Property DistanceAlongYAxis() As ChangeManager_DistanceDimensionCommand
			Get
				Return _DistanceAlongYAxis
			End Get
			Set(ByVal value As ChangeManager_DistanceDimensionCommand)
				_DistanceAlongYAxis = value
			End Set
		End Property

		Private _DistanceAlongZAxis As ChangeManager_DistanceDimensionCommand
		Public Property DistanceAlongZAxis() As ChangeManager_DistanceDimensionCommand
			Get
				Return _DistanceAlongZAxis
			End Get
			Set(ByVal value As ChangeManager_DistanceDimensionCommand)
				_DistanceAlongZAxis = value
			End Set
		End Property

		Private _Distance3D As ChangeManager_DistanceDimensionCommand
		Public Property Distance3D() As ChangeManager_DistanceDimensionCommand
			Get
				Return _Distance3D
			End Get
			Set(ByVal value As ChangeManager_DistanceDimensionCommand)
				_Distance3D = value
			End Set
		End Property

		Private _DistanceDA As ChangeManager_DistanceDimensionCommand
		Public Property DistanceDA() As ChangeManager_DistanceDimensionCommand
			Get
				Return _DistanceDA
			End Get
			Set(ByVal value As ChangeManager_DistanceDimensionCommand)
				_DistanceDA = value
			End Set
		End Property

		Private _DistanceDB As ChangeManager_DistanceDimensionCommand
		Public Property DistanceDB() As ChangeManager_DistanceDimensionCommand
			Get
				Return _DistanceDB
			End Get
			Set(ByVal value As ChangeManager_DistanceDimensionCommand)
				_DistanceDB = value
			End Set
		End Property

#End Region

#Region "Methods"
		''' <summary>
		''' Returns the first filled slot in the order X, Y, Z, then 3D. DistanceDA and DistanceDB
		''' are not consulted, and Nothing is returned when none of the four is set.
		''' </summary>
		Public Function GetFirstDistanceDimensionCommand() As ChangeManager_DistanceDimensionCommand
			Dim rChangeManagerDistanceDimensionCommand As ChangeManager_DistanceDimensionCommand = Nothing
			Try
				If Me.DistanceAlongXAxis IsNot Nothing Then Return Me.DistanceAlongXAxis
				If Me.DistanceAlongYAxis IsNot Nothing Then Return Me.DistanceAlongYAxis
				If Me.DistanceAlongZAxis IsNot Nothing Then Return Me.DistanceAlongZAxis
				If Me.Distance3D IsNot Nothing Then Return Me.Distance3D
			Catch ex As Exception
				MessageBox.Show(ex.Message, String.Format("ChangeManagerDistanceDimensions - GetFirstDistanceDimensionCommand()"), MessageBoxButton.OK, MessageBoxImage.Exclamation)
			End Try
			Return rChangeManagerDistanceDimensionCommand
		End Function
#End Region
	End Class

End Namespace
