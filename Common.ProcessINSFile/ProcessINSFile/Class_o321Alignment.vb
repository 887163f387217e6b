' Reads an alignment command through the PCDLRN automation library and models it as named features
' that fill level slots (three), rotate slots (two) and an origin slot (one). o321Alignment's
' constructor scans those six slots and creates one o321AlignmentFeature per distinct name. Each
' feature records which slots it fills and links back to its alignment.
' UpdateTheRPSAlignmentCommand later uses those recorded roles to write a replacement name into
' exactly those slots of the stored command, and both methods look names up through
' FindFeatureIn321AlignmentByName. The other classes are data holders for part-program file info,
' CSV command lines, point groups and dimension axis lists. Errors in methods and constructors are
' shown in a message box instead of being rethrown, so callers see only a False result or a partly
' filled object.
Option Strict On
Option Explicit On

Imports PCDLRN
Imports Common.PCDWrapper
Imports Common.PCDWrapper.SharedClasses

Namespace ProcessINSFile

    ''' <summary>
    ''' An instance is built once from a command and then edited through the stored Cmd321Align.
    ''' FeaturesIn321Alignment is the index that maps each name to the slots it occupies.
    ''' </summary>
    <Serializable()> Public Class o321Alignment
        Private _AlignmentLabel As ClsAlignmentLabel

        ''' <summary>
        ''' ID is read from Cmd before Cmd.Next() is called. Every slot text afterwards is read from
        ''' Cmd after that call, and Cmd is kept as Cmd321Align. Slots are scanned in a fixed order:
        ''' Action2 items 1 to 3 (level), Action3 items 1 and 2 (rotate), Action4 item 1 (origin).
        ''' </summary>
        Public Sub New(ByRef Cmd As PCDLRN.Command, Optional ByVal _AlignmentLabel As ClsAlignmentLabel = Nothing)

            Try

                Me.ID = Cmd.ID
                Me.AlignmentLabel = _AlignmentLabel
                Cmd.Next()
                Dim AlignCmd As PCDLRN.AlignmentCommand
                Dim sText As String

                Me._Cmd321Align = Cmd
                AlignCmd = Me._Cmd321Align.AlignmentCommand
                sText = Me._Cmd321Align.GetText(PCDLRN.ENUM_FIELD_TYPES.pcdActionBasic_Action2, 1)
                Dim F321FeatureForAlignment As o321AlignmentFeature
                ' Empty slots are skipped, so fewer filled slots give fewer features. A name
                ' already in the list is reused rather than added again, so one object can carry
                ' level, rotate and origin roles at the same time.
                If Not String.IsNullOrEmpty(sText) Then
                    F321FeatureForAlignment = Me.FindFeatureIn321AlignmentByName(sText, Me.FeaturesIn321Alignment)
                    If F321FeatureForAlignment Is Nothing Then
                        ' FieldType and Index hold the first slot the name was found in. Later
                        ' slots for the same name are recorded only through the role properties.
                        F321FeatureForAlignment = New o321AlignmentFeature(sText, PCDLRN.ENUM_FIELD_TYPES.pcdActionBasic_Action2, 1, Me)
                        Me.FeaturesIn321Alignment.Add(F321FeatureForAlignment)
                    End If
                    F321FeatureForAlignment.IsLevelFeature = o321AlignmentFeature.IS_LEVEL_FEATURE.LEVEL_FEAT1
                End If

                sText = Me._Cmd321Align.GetText(PCDLRN.ENUM_FIELD_TYPES.pcdActionBasic_Action2, 2)
                If Not String.IsNullOrEmpty(sText) Then
                    F321FeatureForAlignment = Me.FindFeatureIn321AlignmentByName(sText, Me.FeaturesIn321Alignment)
                    If F321FeatureForAlignment Is Nothing Then
                        F321FeatureForAlignment = New o321AlignmentFeature(sText, PCDLRN.ENUM_FIELD_TYPES.pcdActionBasic_Action2, 2, Me)
                        Me.FeaturesIn321Alignment.Add(F321FeatureForAlignment)
                    End If
                    ' Example: if the same name fills level slots 1 and 2, this block finds the
                    ' object created for slot 1 and overwrites its role with LEVEL_FEAT2, so each
                    ' name remembers one level slot.
                    F321FeatureForAlignment.IsLevelFeature = o321AlignmentFeature.IS_LEVEL_FEATURE.LEVEL_FEAT2
                End If

                sText = Me._Cmd321Align.GetText(PCDLRN.ENUM_FIELD_TYPES.pcdActionBasic_Action2, 3)
                If Not String.IsNullOrEmpty(sText) Then
                    F321FeatureForAlignment = Me.FindFeatureIn321AlignmentByName(sText, Me.FeaturesIn321Alignment)
                    If F321FeatureForAlignment Is Nothing Then
                        F321FeatureForAlignment = New o321AlignmentFeature(sText, PCDLRN.ENUM_FIELD_TYPES.pcdActionBasic_Action2, 3, Me)
                        Me.FeaturesIn321Alignment.Add(F321FeatureForAlignment)
                    End If
                    F321FeatureForAlignment.IsLevelFeature = o321AlignmentFeature.IS_LEVEL_FEATURE.LEVEL_FEAT3
                End If

                sText = Me._Cmd321Align.GetText(PCDLRN.ENUM_FIELD_TYPES.pcdActionBasic_Action3, 1)
                If Not String.IsNullOrEmpty(sText) Then
                    F321FeatureForAlignment = Me.FindFeatureIn321AlignmentByName(sText, Me.FeaturesIn321Alignment)
                    If F321FeatureForAlignment Is Nothing Then
                        F321FeatureForAlignment = New o321AlignmentFeature(sText, PCDLRN.ENUM_FIELD_TYPES.pcdActionBasic_Action3, 1, Me)
                        Me.FeaturesIn321Alignment.Add(F321FeatureForAlignment)
                    End If
                    ' Rotate roles live in a property separate from level roles, so a name used
                    ' for both keeps both.
                    F321FeatureForAlignment.IsRotateFeature = o321AlignmentFeature.IS_ROTATE_FEATURE.ROTATE_FEAT1
                End If

                sText = Me._Cmd321Align.GetText(PCDLRN.ENUM_FIELD_TYPES.pcdActionBasic_Action3, 2)
                If Not String.IsNullOrEmpty(sText) Then
                    F321FeatureForAlignment = Me.FindFeatureIn321AlignmentByName(sText, Me.FeaturesIn321Alignment)
                    If F321FeatureForAlignment Is Nothing Then
                        F321FeatureForAlignment = New o321AlignmentFeature(sText, PCDLRN.ENUM_FIELD_TYPES.pcdActionBasic_Action3, 2, Me)
                        Me.FeaturesIn321Alignment.Add(F321FeatureForAlignment)
                    End If
                    F321FeatureForAlignment.IsRotateFeature = o321AlignmentFeature.IS_ROTATE_FEATURE.ROTATE_FEAT2
                End If

                sText = Me._Cmd321Align.GetText(PCDLRN.ENUM_FIELD_TYPES.pcdActionBasic_Action4, 1)
                If Not String.IsNullOrEmpty(sText) Then
                    F321FeatureForAlignment = Me.FindFeatureIn321AlignmentByName(sText, Me.FeaturesIn321Alignment)
                    If F321FeatureForAlignment Is Nothing Then
                        F321FeatureForAlignment = New o321AlignmentFeature(sText, PCDLRN.ENUM_FIELD_TYPES.pcdActionBasic_Action4, 1, Me)
                        Me.FeaturesIn321Alignment.Add(F321FeatureForAlignment)
                    End If
                    F321FeatureForAlignment.IsOriginFeature = o321AlignmentFeature.IS_ORGIN_FEATURE.ORIGIN_FEAT
                End If


            Catch ex As Exception
                ' An exception ends the scan at that point. Features already added stay in the
                ' list, and the object is still constructed.
                System.Windows.MessageBox.Show(ex.Message, "o321Alignment - New()" _
                                              , System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
            End Try

        End Sub

        Public Property AlignmentLabel() As ClsAlignmentLabel
            Get
                Return Me._AlignmentLabel
            End Get
            Set(ByVal value As ClsAlignmentLabel)
                Me._AlignmentLabel = value
            End Set
        End Property

        Private _ID As String
        Public Property ID() As String
            Get
                Return Me._ID
            End Get
            Set(ByVal value As String)
                Me._ID = value
            End Set
        End Property


        Private _IsPointUsedInIteratAlgn As Boolean
        ''' <summary>
        ''' Returns True only when the stored command is set and level slot 1 (Action2, item 1) has
        ''' non-whitespace text. It reads the live command on every call, so it reflects renames
        ''' written later. Whitespace-only text counts as unused here, while the constructor's
        ''' IsNullOrEmpty check treats it as a name.
        ''' </summary>
        Public ReadOnly Property IsPointUsedInIteratAlgn() As Boolean
            Get
                Dim bIsPointUsedInIteratAlgn As Boolean = False
                If Not Me._Cmd321Align Is Nothing Then
                    If Not String.IsNullOrWhiteSpace(Me.Cmd321Align.GetText(ENUM_FIELD_TYPES.pcdActionBasic_Action2, 1)) Then
                        bIsPointUsedInIteratAlgn = True
                    End If
                End If
                Return bIsPointUsedInIteratAlgn
            End Get
        End Property

        ''' <summary>
        ''' The list is created empty per instance before the constructor body runs, and the
        ''' constructor relies on that when it searches and adds to it.
        ''' </summary>
        Private _FeaturesIn321Alignment As New List(Of o321AlignmentFeature)
        Public Property FeaturesIn321Alignment() As List(Of o321AlignmentFeature)
            Get
                Return Me._FeaturesIn321Alignment
            End Get
            Set(ByVal value As List(Of o321AlignmentFeature))
                Me._FeaturesIn321Alignment = value
            End Set
        End Property

        ''' <summary>
        ''' All slot reads and writes go through this command. After construction it is the command
        ''' held by Cmd after Next(), not necessarily the one whose ID was stored.
        ''' </summary>
        Private _Cmd321Align As PCDLRN.Command
        Public Property Cmd321Align() As PCDLRN.Command
            Get
                Return Me._Cmd321Align
            End Get
            Set(ByVal value As PCDLRN.Command)
                Me._Cmd321Align = value
            End Set
        End Property


        ''' <summary>
        ''' Renames the feature sPOFeatureToReplace in every slot recorded for it, writing both the
        ''' text and the expression of each slot. Returns True when no exception occurs, including
        ''' when the name is not in the list and nothing is written. Returns False after an error
        ''' message.
        ''' </summary>
        Public Function UpdateTheRPSAlignmentCommand(ByVal sPOFeatureToReplace As String, ByVal LocCSVFeature As ClsCSVFeature) As Boolean
            Dim bRetval As Boolean = False

            Try
                Dim sReplaceText As String = LocCSVFeature.CSVFeatureName

                ' Example: CSVFeatureName "P1" written as ESF gives "P1.ITEM[P1]". If it is
                ' measured inside a contour point and the alignment feature from its OPR is named
                ' "C2", it gives "P1.ITEM[C2]". If that lookup returns Nothing, or the feature is
                ' not ESF, plain "P1" is used.
                If LocCSVFeature.IsWrittenAs.IsESF Then
                    If LocCSVFeature.IsMeasuredAsFeatureInsideAContourPoint Then
                        Dim CSVFeatureForAlign As ClsCSVFeature = LocCSVFeature.OPR.GetCSVFeatureForAlignment()
                        If CSVFeatureForAlign IsNot Nothing Then
                            sReplaceText = sReplaceText & ".ITEM[" & CSVFeatureForAlign.CSVFeatureName & "]"
                        End If
                    Else
                        sReplaceText = sReplaceText & ".ITEM[" & sReplaceText & "]"
                    End If
                End If

                ' The lookup uses the old name, which must match the recorded ID exactly and
                ' case-sensitively. Feature IDs in the list are not changed by the rename, so they
                ' keep the old name afterwards.
                Dim TheActionO As o321AlignmentFeature = Me.FindFeatureIn321AlignmentByName(sPOFeatureToReplace, Me.FeaturesIn321Alignment)
                If TheActionO IsNot Nothing Then
                    Dim TheActionAlignCmd As PCDLRN.AlignmentCommand = Me.Cmd321Align.AlignmentCommand

                    ' The three Select blocks are independent, so a feature with several roles has
                    ' each of its recorded slots rewritten. NONE matches no Case and leaves that
                    ' kind of slot untouched.
                    Select Case TheActionO.IsLevelFeature
                        Case o321AlignmentFeature.IS_LEVEL_FEATURE.LEVEL_FEAT1
                            Me.Cmd321Align.PutText(sReplaceText, PCDLRN.ENUM_FIELD_TYPES.pcdActionBasic_Action2, 1)

                            'Sollte auch im Kommando direkt angepasst werden
                            Me.Cmd321Align.SetExpression(sReplaceText, PCDLRN.ENUM_FIELD_TYPES.pcdActionBasic_Action2, 1)

                        Case o321AlignmentFeature.IS_LEVEL_FEATURE.LEVEL_FEAT2
                            Me.Cmd321Align.PutText(sReplaceText, PCDLRN.ENUM_FIELD_TYPES.pcdActionBasic_Action2, 2)
                            Me.Cmd321Align.SetExpression(sReplaceText, PCDLRN.ENUM_FIELD_TYPES.pcdActionBasic_Action2, 2)

                        Case o321AlignmentFeature.IS_LEVEL_FEATURE.LEVEL_FEAT3
                            Me.Cmd321Align.PutText(sReplaceText, PCDLRN.ENUM_FIELD_TYPES.pcdActionBasic_Action2, 3)
                            Me.Cmd321Align.SetExpression(sReplaceText, PCDLRN.ENUM_FIELD_TYPES.pcdActionBasic_Action2, 3)

                    End Select


                    ' Rotate items 1 and 2 of Action3 follow the same text-plus-expression pattern
                    ' as the level slots.
                    Select Case TheActionO.IsRotateFeature
                        Case o321AlignmentFeature.IS_ROTATE_FEATURE.ROTATE_FEAT1
                            Me.Cmd321Align.PutText(sReplaceText, PCDLRN.ENUM_FIELD_TYPES.pcdActionBasic_Action3, 1)
                            Me.Cmd321Align.SetExpression(sReplaceText, PCDLRN.ENUM_FIELD_TYPES.pcdActionBasic_Action3, 1)
                        Case o321AlignmentFeature.IS_ROTATE_FEATURE.ROTATE_FEAT2
                            Me.Cmd321Align.PutText(sReplaceText, PCDLRN.ENUM_FIELD_TYPES.pcdActionBasic_Action3, 2)
                            Me.Cmd321Align.SetExpression(sReplaceText, PCDLRN.ENUM_FIELD_TYPES.pcdActionBasic_Action3, 2)
                    End Select

                    ' Only one origin slot exists, item 1 of Action4.
                    Select Case TheActionO.IsOriginFeature
                        Case o321AlignmentFeature.IS_ORGIN_FEATURE.ORIGIN_FEAT
                            Me.Cmd321Align.PutText(sReplaceText, PCDLRN.ENUM_FIELD_TYPES.pcdActionBasic_Action4, 1)
                            Me.Cmd321Align.SetExpression(sReplaceText, PCDLRN.ENUM_FIELD_TYPES.pcdActionBasic_Action4, 1)
                        Case Else

                    End Select

                End If

                bRetval = True

            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, "UpdateTheRPSAlignmentCommand" _
                                              , System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
            End Try

            Return bRetval
        End Function

        ''' <summary>
        ''' Linear search that returns the first feature whose ID equals the given one.
        ''' String.Equals compares ordinally and case-sensitively. Returns Nothing when nothing
        ''' matches. If the list is Nothing, the loop throws, the message box is shown, and Nothing
        ''' is returned.
        ''' </summary>
        Public Function FindFeatureIn321AlignmentByName(ByVal ID As String, ByVal ListOf321AlignmentFeature As List(Of o321AlignmentFeature)) As o321AlignmentFeature
            Dim ObjectTypeID As o321AlignmentFeature = Nothing

            Try
                For Each oObject As o321AlignmentFeature In ListOf321AlignmentFeature
                    If String.Equals(oObject.ID, ID) Then
                        ObjectTypeID = oObject
                        Exit For
                    End If
                Next

            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, "FindFeatureIn321AlignmentByName" _
                                              , System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
            End Try

            Return ObjectTypeID
        End Function

        ''' <summary>
        ''' Passes each feature ID to CSVFeatures.FindCSVFeatureByName in list order. Returns True
        ''' once the loop completes, and False if an exception was shown.
        ''' </summary>
        Public Function Assign_AlignmentToCSVFeatures(ByRef CSVFeatures As ClsCSVFeatures) As Boolean
            Dim bRetval As Boolean = False
            Dim It321 As o321AlignmentFeature
            Try
                For Each It321 In Me.FeaturesIn321Alignment
                    CSVFeatures.FindCSVFeatureByName(It321.ID)
                Next

                bRetval = True

            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, "o321Alignment - Assign_AlignmentToCSVFeatures()" _
                                                           , System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
            End Try

            Return bRetval
        End Function

        ''' <summary>
        ''' Returns only the ID. An ID of Nothing formats as an empty string.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return String.Format("{0}", ID)
        End Function


    End Class
    ''' <summary>
    ''' One distinct feature name used by an o321Alignment, with the slots it occupies and a
    ''' back-reference to that alignment.
    ''' </summary>
    <Serializable()> Public Class o321AlignmentFeature
        ''' <summary>
        ''' NONE (0) is the default for all three role enums and means the feature fills no slot of
        ''' that kind. The other members correspond to items 1 to 3 of Action2, items 1 and 2 of
        ''' Action3, and item 1 of Action4, as o321Alignment reads and writes them.
        ''' </summary>
        Public Enum IS_LEVEL_FEATURE
            NONE = 0
            LEVEL_FEAT1
            LEVEL_FEAT2
            LEVEL_FEAT3
        End Enum

        Public Enum IS_ROTATE_FEATURE
            NONE = 0
            ROTATE_FEAT1
            ROTATE_FEAT2
        End Enum

        Public Enum IS_ORGIN_FEATURE
            NONE = 0
            ORIGIN_FEAT
        End Enum


        ''' <summary>
        ''' Starts as an empty list per instance, so items can be added without a null check.
        ''' </summary>
        Public Property AdjustAxisList As New List(Of String)


        Public Property IsLevelFeature As IS_LEVEL_FEATURE = IS_LEVEL_FEATURE.NONE

        Public Property IsRotateFeature() As IS_ROTATE_FEATURE = IS_ROTATE_FEATURE.NONE

        Public Property IsOriginFeature() As IS_ORGIN_FEATURE = IS_ORGIN_FEATURE.NONE


        Public Property IsDimensionInRPSAlignment As Boolean = False
        Public Property IsCommentInRPSAlignment As Boolean = False
        Public Property ID As String
        Public Property Index As Integer
        Public Property FieldType As PCDLRN.ENUM_FIELD_TYPES

        Public Property WKSAlignment As o321Alignment

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Sets the auto-property backing fields directly. WKSAlignment is the owning alignment, so
        ''' ToString and callers can reach it from the feature.
        ''' </summary>
        Public Sub New(ByVal sID As String, ByVal FieldType As PCDLRN.ENUM_FIELD_TYPES, ByVal Index As Integer, ByRef WKSAlignment As o321Alignment)
            _ID = sID
            _Index = Index
            _FieldType = FieldType
            _WKSAlignment = WKSAlignment
        End Sub
        ''' <summary>
        ''' Expects WKSAlignment to be set. An instance from the parameterless constructor has it as
        ''' Nothing, and reading its ID then throws.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return String.Format("{0}, {1}", Me.ID, Me.WKSAlignment.ID)
        End Function


    End Class

    ''' <summary>
    ''' Holds a name so CompareNames can be passed with AddressOf as a Predicate(Of
    ''' o321AlignmentFeature), for example to List.Find. It matches the same way as
    ''' FindFeatureIn321AlignmentByName.
    ''' </summary>
    Public Class Predicate_FeaturesIn321Alignment
        Private _key As Guid
        Private _name As String

        ''' <summary>
        ''' When built from a Guid, _name stays Nothing, and CompareNames then matches only features
        ''' whose ID is Nothing.
        ''' </summary>
        Public Sub New(ByVal key As Guid)
            Me._key = key
        End Sub

        Public Sub New(ByVal name As String)
            Me._name = name
        End Sub

        Public Function CompareNames(ByVal obj As o321AlignmentFeature) As Boolean
            Return String.Equals(Me._name, obj.ID)
        End Function
    End Class

    ''' <summary>
    ''' Data holder with no logic; IsComplete and WasWrittenAlready start as False, and
    ''' IndexInAllCSVFeaturesList starts as 0.
    ''' </summary>
    <Serializable()> Public Class oCSVSymmetriePunkt

        Public Property IsComplete As Boolean
        Public Property WasWrittenAlready As Boolean
        Public Property APunktFürSymmetrie As ClsCSVFeature
        Public Property BPunktFürSymmetrie As ClsCSVFeature
        Public Property SymmetriePunkt As ClsCSVFeature

        Public Property IndexInAllCSVFeaturesList As Integer
    End Class

    ''' <summary>
    ''' Records a CSV line number, the command name on that line, and the raw input line.
    ''' </summary>
    <Serializable()> Public Class oNotSupportedCommand
        Protected _ILineNumberInCSVFile As Integer
        Protected _CSVCommandName As String
        Protected _CSVInputLine As String

        Public Sub New()

        End Sub

        ''' <summary>
        ''' The ByRef parameters are only read, so the caller's variables are not changed.
        ''' </summary>
        Public Sub New(ByRef iLineNumberInCSVFile As Integer, ByRef sCSVCommandName As String, ByRef sCSVInputLine As String)
            Me._ILineNumberInCSVFile = iLineNumberInCSVFile
            Me._CSVCommandName = sCSVCommandName
            Me._CSVInputLine = sCSVInputLine
        End Sub

        Public Property ILineNumberInCSVFile() As Integer
            Get
                Return Me._ILineNumberInCSVFile
            End Get
            Set(ByVal value As Integer)
                Me._ILineNumberInCSVFile = value
            End Set
        End Property

        Public Property CSVCommandName() As String
            Get
                Return Me._CSVCommandName
            End Get
            Set(ByVal value As String)
                Me._CSVCommandName = value
            End Set
        End Property

        Public Property CSVInputLine() As String
            Get
                Return Me._CSVInputLine
            End Get
            Set(ByVal value As String)
                Me._CSVInputLine = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Describes a part-program file. Built from an attach command, it sets ID, WAttachCommand and
    ''' WPp. Built from an open part program, it sets WPp but leaves ID and WAttachCommand as
    ''' Nothing. Built from plain values, it has no wrappers.
    ''' </summary>
    <Serializable()> Public Class AttachPP
        Private Const ConstClassName As String = "AttachPP"
        Private _WAttachCommand As ClsCommandWrapper
        Public ReadOnly Property WAttachCommand As ClsCommandWrapper
            Get
                Return Me._WAttachCommand
            End Get
        End Property
        Private _WPp As ClsPPWrapper
        Public ReadOnly Property WPp As ClsPPWrapper
            Get
                Return Me._WPp
            End Get
        End Property
        Private _FI As System.IO.FileInfo
        Public ReadOnly Property FI As System.IO.FileInfo
            Get
                Return Me._FI
            End Get
        End Property
        Public Sub New()

        End Sub
        ''' <summary>
        ''' No wrappers are set here. FI is created only for a non-empty FileName, and Name is taken
        ''' as given rather than derived from FI.
        ''' </summary>
        Public Sub New(ByVal ID As String, ByVal FileName As String, ByVal Name As String)
            Me.ID = ID
            Me.FileName = FileName
            Me.Name = Name
            If Not String.IsNullOrEmpty(FileName) Then
                _FI = New IO.FileInfo(FileName)
            End If
        End Sub
        Public Sub New(ByVal _WAttachCommand As ClsCommandWrapper)
            Const C_SUBNAME As String = "Sub New()"
            Dim MethodeName As String = String.Format("{0} - {1}", ConstClassName, C_SUBNAME)

            Try
                Me._WAttachCommand = _WAttachCommand

                ' The part program is reached as the command's Parent cast to ICommands, then that
                ' collection's Parent cast to IPartProgram. A failed cast throws
                ' InvalidCastException, which the Catch shows, leaving ID, FileName and FI unset.
                Me._WPp = New ClsPPWrapper(DirectCast(DirectCast(WAttachCommand.Parent, PCDLRN.ICommands).Parent, PCDLRN.IPartProgram))

                Me.ID = WAttachCommand.ID
                ' The attached path comes from the pcdFileAttach_File field at index 0. Name is
                ' its last path segment, so a path ending in Part1.prg gives Name "Part1.prg".
                Me.FileName = WAttachCommand.GetText(ENUM_FIELD_TYPES.pcdFileAttach_File, 0)
                If Not String.IsNullOrEmpty(Me.FileName) Then
                    Me._FI = New IO.FileInfo(Me.FileName)
                    Me.Name = Me.FI.Name
                Else
                    ' With an empty path, FI and Name stay Nothing, and Debugger.Break stops here
                    ' when a debugger is attached.
                    Debugger.Break()
                End If

            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, MethodeName _
                                           , System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
            End Try
        End Sub
        Public Sub New(ByVal _PartProgran As PCDLRN.PartProgram)
            Const C_SUBNAME As String = "Sub New()"
            Dim MethodeName As String = String.Format("{0} - {1}", ConstClassName, C_SUBNAME)

            Try
                Me._WPp = New ClsPPWrapper(_PartProgran)

                ' FileName and Name are derived the same way as in the attach constructor, but
                ' from the wrapped part program's FullName.
                Me.FileName = Me.WPp.FullName
                If Not String.IsNullOrEmpty(Me.FileName) Then
                    Me._FI = New IO.FileInfo(Me.FileName)
                    Me.Name = Me.FI.Name
                Else
                    Debugger.Break()
                End If

            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, MethodeName _
                                           , System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
            End Try
        End Sub
        Public Property ID As String
        Public Property FileName As String
        Public Property Name As String

    End Class

    ''' <summary>
    ''' Pairs an ID and a CSV feature with a list of axis names.
    ''' </summary>
    <Serializable()> Public Class DimensionAxisInfo
        Public Property ID As String
        Public Property CSVFeature As ICSVFeature

        ''' <summary>
        ''' Starts empty per instance, so callers can add axes directly after either constructor.
        ''' </summary>
        Public Property AxisList As New List(Of String)
        Public Sub New()
        End Sub
        Public Sub New(ID As String)
            Me.ID = ID
        End Sub
    End Class

End Namespace
