' Checks that each CSV feature naming a standard part through its TELRILIN_STANDARDPART parameter
' matches an available standard part that has every parameter its part type needs, and records the
' results in StatusFeatures and MissingParametersForStandartPart. Two lookups take a two- or
' six-character strategy ID and report whether the matching ESF entry is marked for tactile or
' optical writing. PCDMISGroup wraps a PCDLRN group-start command, reads its collapse toggle, and
' walks forward to the matching end-group command while collecting every UID along the way.
' ClsEinlesenZeile.DCA3_Plus splits one comma-separated line into the fields of a ClsCSVFeature,
' including Var1, which the standard-part check reads for sphere and thread parts. Small predicate
' classes match records by exact name.
Option Strict Off
Option Explicit On

Imports PCDLRN
Imports Common
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Windows
Imports Common.BasisKlassen
Imports Common.CommonEnumerations
Imports Common.Math
Imports Common.PCDWrapper
Imports System.Collections.Generic
Imports System.Runtime.CompilerServices
Imports Common.Resources
Imports System.Text.RegularExpressions
Imports System.Xml.Serialization
Imports Common.GeoSoft.Math
Imports Common.Localization
Imports Common.Localization.ExcelExportModel.Viewmodel
Imports Common.Localization.ExcelExportModel
Imports Common.Localization.CSVConverterView.ViewModel
Imports Common.Localization.CSVConverterView
Imports Common.SerializableCommentClasses

Namespace ProcessINSFile

Partial Public Class ClsCSVFeatures
    Inherits ObservableCollection(Of ClsCSVFeature)

#Region "Functions"

    ''' <summary>
    ''' Returns True when no standard parts are required. Otherwise the result starts at False and
    ''' becomes True whenever a feature matches an available part while no feature has yet been
    ''' recorded with missing parameters. Features are checked in list order, and progress goes to
    ''' the optional worker. With IsShowMessageBox True, the first feature missing parameters shows
    ''' a dialog and ends the check with False. With it False, such features are only collected in
    ''' MissingParametersForStandartPart.
    ''' </summary>
    Public Function Verify_ThatAllNormteileArePresentNew(ByRef _ICSVFeatureToExamine As ICSVFeatures,
                                                           Optional IsShowMessageBox As Boolean = True,
                                                           Optional i_AsyncWorker As BackgroundWorker = Nothing) As Boolean
        Verify_ThatAllNormteileArePresentNew = False

        Dim CurContextInfo As String = String.Format("{0} - {1}",
                                                        ConstClassName,
                                                        NameOf(Verify_ThatAllNormteileArePresentNew))
        Try
            ' Starting at True means that an empty BenoetigteNormteile list skips every
            ' per-feature check below, and the function reports success.
            Verify_ThatAllNormteileArePresentNew = True
            ' The list is rebuilt on each call, so after the check it holds only the features
            ' found lacking parameters in this run.
            MissingParametersForStandartPart.Clear()
            ' BenoetigteNormteile contains all needed Normteile in general
            BenoetigteNormteile = Get_BenoetigteNormTeileNeu()

            For Each curBenoetigteNormteil In BenoetigteNormteile
                Dim bFound As Boolean = False

                ' All available Normteile are in VorhandeneNormteile
                For Each CurVorhandeneNormteil In VorhandeneNormteile
                    ' IDs are compared for equality, and the first equal ID ends the inner search
                    ' for this required part.
                    If curBenoetigteNormteil.ID = CurVorhandeneNormteil.ID Then
                        Dim strOldMeas As String = curBenoetigteNormteil.FuerCSVFeature
                        curBenoetigteNormteil = CurVorhandeneNormteil.Clone
                        curBenoetigteNormteil.FuerCSVFeature = strOldMeas
                        bFound = True
                        Exit For
                    End If
                Next
                If Not bFound Then
                    ' A new Normteil with unknown GDT Pointtype
                    Dim newUnknownNormteil As Normteil = New Normteil
                    newUnknownNormteil.FuerCSVFeature = curBenoetigteNormteil.FuerCSVFeature
                    newUnknownNormteil.ID = curBenoetigteNormteil.ID
                    newUnknownNormteil.Typ = NORMTEILTYP.UNBEKANNT
                End If
            Next

            ' Example: with two required parts and five examined items, PGBMaximum is 5 and
            ' progress values run from 0 to 4. With zero required parts this whole block is
            ' skipped, and the result stays True from the start of the Try.
            If BenoetigteNormteile.Count > 0 Then
                Verify_ThatAllNormteileArePresentNew = False

                Dim oStatusBarInfo As New ClsStatusBarInfo
                oStatusBarInfo.PGBMaximum = _ICSVFeatureToExamine.Count
                oStatusBarInfo.HasAllDefined = True
                oStatusBarInfo.Message = CurContextInfo

                ' Check that feature items within select case type (RTP,GTP.. is still available
                ' ============================================================================
                For Each CurItem As Object In _ICSVFeatureToExamine
                    ' Under Option Strict Off, ID is read by late binding from whatever item type
                    ' is in the list, so an item without an ID member sends the whole check into
                    ' the Catch.
                    oStatusBarInfo.ID_FeatOrPR = CurItem.ID
                    Dim typeOfItem As String = CurItem.GetType.Name

                    ' The dispatch uses the exact runtime type name. Only items whose type is
                    ' ClsCSVFeature itself are checked, and any other item, including an instance
                    ' of a derived type, gets no status entries.
                    Select Case typeOfItem
                        Case "ClsCSVFeature"

                            Dim CurFeature As ClsCSVFeature = CType(CurItem, ClsCSVFeature)

                            ' The item's position in the examined list doubles as the progress
                            ' value.
                            Dim Index As Integer = _ICSVFeatureToExamine.IndexOf(CType(CurItem, ICSVFeature))

                            ' Progress Bar is shwon immediately without a consolation period
                            ' ==============================================================
                            oStatusBarInfo.Value = Index
                            ' Progress is reported only when a worker was passed and is still
                            ' running. Without one, the check runs with no progress output.
                            If Not i_AsyncWorker Is Nothing AndAlso i_AsyncWorker.IsBusy Then
                                oStatusBarInfo.ReportProgressAbsoluteInUpdateInterval(i_AsyncWorker, Index, oStatusBarInfo.PGBMaximum)
                            End If


                            Dim strTELRILIN_STANDARD_PART As String
                            strTELRILIN_STANDARD_PART = CurFeature.GetTELRILIN_STANDARDPART
                            ' Nothing and an empty string mean different things here. Nothing
                            ' skips the feature entirely, while an empty string means no part is
                            ' named and is handled inside the MST branch below.
                            If strTELRILIN_STANDARD_PART Is Nothing Then
                                ' do nothing as parameter was saved for the wrong MST
                            Else

                                If CurFeature.IsMarkedForWriteIt Then
                                End If

                                ' Features without an MST get no standard-part status from this
                                ' function.
                                If Not CurFeature.MST Is Nothing Then
                                    If String.IsNullOrEmpty(strTELRILIN_STANDARD_PART) Then
                                        ' A feature that can be measured from its MST parameters
                                        ' gets only an informational message. Otherwise it is an
                                        ' error and IsNormteilMissing is set, which stays set
                                        ' unless a matching available part is found below.
                                        If CurFeature.IsMeasureableFromMSTParameters Then
                                            StatusFeatures.Add(New clsStatusFeature(CurFeature, ENUM_STATUS.STATUS_MESSAGE,
                                                                                    ENUM_STATUS_TYPE.STATUS_STANDARTPART_DEFINED_BY_MST_PARAMETER,
                                                                                    "Standartpart defined by MST parameters", ""))
                                        Else
                                            StatusFeatures.Add(New clsStatusFeature(CurFeature, ENUM_STATUS.STATUS_ERROR,
                                                                                    ENUM_STATUS_TYPE.STATUS_STANDARTPART_MISSING,
                                                                                    "Standartpart is missing", ""))

                                            CurFeature.IsNormteilMissing = True
                                        End If
                                    End If

                                    ' When no parts are available at all, every feature with an
                                    ' MST gets the missing-part error. IsFeatureAlreadyInList
                                    ' prevents a second copy when the empty-name branch above has
                                    ' just added the same error.
                                    If VorhandeneNormteile.Count = 0 Then
                                        If Not StatusFeatures.IsFeatureAlreadyInList(CurFeature, ENUM_STATUS.STATUS_ERROR,
                                                                ENUM_STATUS_TYPE.STATUS_STANDARTPART_MISSING) Then
                                            StatusFeatures.Add(New clsStatusFeature(CurFeature, ENUM_STATUS.STATUS_ERROR,
                                                            ENUM_STATUS_TYPE.STATUS_STANDARTPART_MISSING,
                                                            "Standartpart is missing", ""))
                                        End If
                                    End If
                                    Dim CurVorhandeneNormteil As Normteil
                                    ' Only an available part whose ID equals the feature's
                                    ' TELRILIN_STANDARDPART value is used. If none matches, the
                                    ' feature keeps its current state and gets no further status
                                    ' here.
                                    For Each CurVorhandeneNormteil In VorhandeneNormteile
                                        If CurVorhandeneNormteil.ID = strTELRILIN_STANDARD_PART Then

                                            CurFeature.IsNormteilMissing = False

                                            ' From here on, Normteil refers to the matched part,
                                            ' and the missing-parameter names below are added to
                                            ' that part's MissingParameter list.
                                            CurFeature.Normteil = CurVorhandeneNormteil

                                            ' Message box about missing parameters for standartpart
                                            ' ======================================================
                                            Dim isMissingParameter As Boolean = False
                                            Dim PreFixText As String = ""
                                            Select Case CSVSettings.SelectedLanguage
                                                Case IniFile.ENUM_LANGUAGE_ABBREVIATION.DE
                                                    PreFixText = "Standardteil"
                                                Case Else
                                                    PreFixText = "Standartpart"
                                            End Select

                                            ' The dialog text is assembled for every matched
                                            ' feature, but it is shown only in the
                                            ' isMissingParameter branch.
                                            Dim Text As String = Localize.Message.MsgParameterMissingfor & " "
                                            Text &= CurFeature.CSVFeatureName & " " + Localize.Message.MsgToMeasureStandardpart & " " & CurFeature.Normteil.ID & "." & vbNewLine & vbNewLine
                                            Text &= Localize.Message.MsgTheseParametersAreMissing & ":" & vbNewLine & vbNewLine
                                            ' Only sphere and thread parts have parameter rules.
                                            ' Any other part type never counts as missing a
                                            ' parameter.
                                            Select Case CurFeature.Normteil.Typ
                                                Case NORMTEILTYP.KUGEL
                                                    ' A sphere needs a diameter from either source, Var1
                                                    ' or the part's own Kugel.D. For example, an empty
                                                    ' Var1 with D = 5 passes, while an empty Var1 with D
                                                    ' = 0 is reported as missing VAR1.
                                                    If CurFeature.Var1 = String.Empty AndAlso CurFeature.Normteil.Kugel.D = 0 Then
                                                        isMissingParameter = True
                                                        Text &= "      VAR1" & vbNewLine
                                                        CurFeature.Normteil.MissingParameter.Add("VAR1")
                                                    End If

                                                Case NORMTEILTYP.GEWINDE
                                                    ' Where a thread's diameter comes from depends on
                                                    ' the feature type. A point takes it from
                                                    ' TELRILIN_DIAMETER and a circle from Var1; any
                                                    ' other feature type gets no diameter check.
                                                    Select Case CurFeature.CSVFeatureType
                                                        Case "PT"
                                                            ' Var1 not needed as it is not available
                                                            CurFeature.Var1 = ""   ' diam is no longer needed

                                                            ' Var1 was cleared just before, so a point with no
                                                            ' TELRILIN_DIAMETER ends up with an empty Var1 as
                                                            ' well as a missing-parameter entry.
                                                            If CurFeature.GetTELRILIN_DIAMETER Is Nothing Then
                                                                isMissingParameter = True
                                                                Text &= "      TELRILIN_DIAMETER" & vbNewLine
                                                                CurFeature.Normteil.MissingParameter.Add("TELRILIN_DIAMETER")
                                                            Else
                                                                CurFeature.Var1 = CurFeature.GetTELRILIN_DIAMETER
                                                            End If

                                                        Case "CIR"
                                                            If CurFeature.Var1 = String.Empty Then
                                                                isMissingParameter = True
                                                                Text &= "      VAR1" & vbNewLine
                                                                CurFeature.Normteil.MissingParameter.Add("VAR1")
                                                            End If
                                                    End Select
                                                    ' Every thread part needs these two parameters,
                                                    ' whatever the feature type, and each absent one
                                                    ' adds its own line to the dialog text.
                                                    If CurFeature.GetTELRILIN_DIST_PLANE_PT Is Nothing Then
                                                        isMissingParameter = True
                                                        Text &= "      TELRILIN_DIST_PLANE_PT" & vbNewLine
                                                        CurFeature.Normteil.MissingParameter.Add("TELRILIN_DIST_PLANE_PT")
                                                    End If

                                                    If CurFeature.GetTELRILIN_OFFSET_PROBING Is Nothing Then
                                                        isMissingParameter = True
                                                        Text &= "      TELRILIN_OFFSET_PROBING" & vbNewLine
                                                        CurFeature.Normteil.MissingParameter.Add("TELRILIN_OFFSET_PROBING")
                                                    End If
                                            End Select
                                            Text &= vbNewLine & Localize.Message.MsgPleaseAddParameterOrSelectAnotherStandardpart

                                            ' StatusFeatures is not cleared by this function, so
                                            ' the duplicate check keeps repeated runs from
                                            ' stacking the same error for one feature.
                                            If isMissingParameter Then
                                                If Not StatusFeatures.IsFeatureAlreadyInList(CurFeature, ENUM_STATUS.STATUS_ERROR,
                                                                        ENUM_STATUS_TYPE.STATUS_STANDARTPART_MISSES_PARAMETER) Then
                                                    StatusFeatures.Add(New clsStatusFeature(CurFeature, ENUM_STATUS.STATUS_ERROR,
                                                                    ENUM_STATUS_TYPE.STATUS_STANDARTPART_MISSES_PARAMETER, "", ""))
                                                End If

                                                MissingParametersForStandartPart.Add(CurFeature)

                                                ' Returning here leaves the remaining features
                                                ' unchecked. The collected list then holds only this
                                                ' one feature, because any earlier addition would
                                                ' already have returned.
                                                If IsShowMessageBox Then
                                                    MessageBox.Show(Text, "TELRILIN_STANDARDPART " + CurFeature.Normteil.ID,
                                                                    MessageBoxButton.OK, MessageBoxImage.Error)
                                                    Verify_ThatAllNormteileArePresentNew = False
                                                    Exit Function
                                                End If
                                            End If 'If isMissingParameter Then


                                            ' Once any feature has been collected with missing
                                            ' parameters, later matches no longer set the result
                                            ' to True.
                                            If MissingParametersForStandartPart.Count = 0 Then
                                                Verify_ThatAllNormteileArePresentNew = True
                                            End If
                                            ' The search stops at the first available part with
                                            ' the matching ID, so later parts with a duplicate ID
                                            ' in VorhandeneNormteile are never consulted.
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If
                    End Select
                Next

            End If

        Catch ex As Exception
            ' After an exception, the message is shown and the function returns whatever result
            ' had been set before the failure.
            MessageBox.Show(ex.Message, CurContextInfo, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

    End Function

#End Region


#Region "Properties"

    ''' <summary>
    ''' Returns True only when the strategy ID names an ESF entry that is both available as tactile
    ''' and marked tactile. The ID is the whole string when it has two characters, or the last two
    ''' of six; for example, "ABCD12" gives "12". Any other length returns False. IDs must match
    ''' exactly, with case counted.
    ''' </summary>
    Public Function IsCheckedToWriteAsESFTactile(sMST As String) As Boolean
        IsCheckedToWriteAsESFTactile = False
        Try
            Dim sID_ESF As String = String.Empty
            Select Case sMST.Length
                Case 2
                    sID_ESF = sMST
                Case 6
                    sID_ESF = sMST.Substring(4, 2)
                Case Else
                    IsCheckedToWriteAsESFTactile = False
                    Exit Function
            End Select

            ' Like the optical check, this searches AvailableESFsOptical. An entry with the right
            ' ID that is not available as tactile is passed over, so a later entry with the same
            ' ID can still decide; if no entry decides, the result is False.
            For Each CurESFAvailable In AvailableESFsOptical
                If String.Equals(sID_ESF, CurESFAvailable.ID) Then
                    If CurESFAvailable.IsAvailableTactile Then
                        IsCheckedToWriteAsESFTactile = CurESFAvailable.IsMarkedTactile
                        Exit Function
                    End If
                End If
            Next
        Catch ex As Exception
            ' A Nothing strategy ID fails on Length and ends up here, which shows the message and
            ' returns False.
            MessageBox.Show(ex.Message, "ClsCSVFeatures - IsCheckedToWriteAsESFTactile()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Function


    ''' <summary>
    ''' Follows the same rules as the tactile check, except that the ID comes from the feature's
    ''' original measuring-strategy name and the entry's optical availability and optical mark
    ''' decide the result.
    ''' </summary>
    Public Function IsCheckedToWriteAsESFOptical(curCSVFeature As ClsCSVFeature) As Boolean
        IsCheckedToWriteAsESFOptical = False
        Try
            Dim sFullIDESF As String = String.Empty
            sFullIDESF = curCSVFeature.GetOriginalMessStrategyName

            Dim sID_ESF As String = String.Empty
            Select Case sFullIDESF.Length
                Case 2
                    sID_ESF = sFullIDESF
                Case 6
                    sID_ESF = sFullIDESF.Substring(4, 2)
                Case Else
                    IsCheckedToWriteAsESFOptical = False
                    Exit Function
            End Select

            For Each CurESFAvailable In AvailableESFsOptical
                If String.Equals(sID_ESF, CurESFAvailable.ID) Then
                    If CurESFAvailable.IsAvailableOptical Then
                        IsCheckedToWriteAsESFOptical = CurESFAvailable.IsMarkedOptical
                        Exit Function
                    End If
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ClsCSVFeatures - IsCheckedToWriteAsESFOptical()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Function

    ''' <summary>
    ''' True for plain, update and merge imports from IPPDMS, and False for every other operation.
    ''' </summary>
    Public ReadOnly Property IsIppDMSImport As Boolean
        Get
            Select Case Operation
                Case ENUM_OPERATION.IMPORT_IPPDMS, ENUM_OPERATION.IMPORT_IPPDMS_UPDATE, ENUM_OPERATION.IMPORT_IPPDMS_MERGE
                    IsIppDMSImport = True
                Case Else
                    IsIppDMSImport = False
            End Select
        End Get
    End Property


#End Region

End Class

''' <summary>
''' Holds one PCDLRN group as seen from its start command: its ID, start and end UIDs, label IDs,
''' the UIDs collected by a walk, and the collapse toggle value.
''' </summary>
<Serializable>
Public Class PCDMISGroup

    ''' <summary>
    ''' These values are written to the group command's toggle and compared with the value read
    ''' back: 1 means collapsed and 2 means expanded.
    ''' </summary>
    Public Enum ENUM_STATUS
        COLLAPSE_GROUP = 1
        EXPAND_GROUP = 2
    End Enum

    ''' <summary>
    ''' Set only by the constructor that takes a command. After the parameterless constructor it
    ''' stays Nothing, and CollapseGroup and ExpandGroup then do nothing.
    ''' </summary>
    Private ReadOnly Cmd As Command

    Private _AllUidsInGroup As ClsUIDs

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Captures the start command's ID, UIDs and current toggle value. If any call fails, the
    ''' message is shown and the object keeps whatever had been set up to that point.
    ''' </summary>
    Public Sub New(_cmdStart As Command)

        Dim CurContextInfo As String = String.Format("{0} - {1}", "ClsCSVFeatures", "PCDMISGroup")
        Try
            Cmd = _cmdStart
            GroupID = Cmd.ID
            UidGroupStart = New ClsUID(Cmd)
            WrittenGroupStartAt = New ClsUID(Cmd)
            ' UidGroupStart gets its Hi and Lo parts from the command's unique ID.
            ' WrittenGroupStartAt, built from the same command, is not passed to this call.
            Cmd.GetUniqueID(UidGroupStart.Hi, UidGroupStart.Lo)

            'At this point grouping is on ---> Set Toggle value to 2 in order to collapse the group
            ShowDetails = Cmd.GetToggleValue(ENUM_FIELD_TYPES.TOOL_DEFINITION, ENUM_FIELD_ITEMS.ENUM_USE_OPTIONS)

        Catch ex As Exception
            MessageBox.Show(ex.Message, CurContextInfo, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

    End Sub

    Public Property AllUidsInGroup As ClsUIDs
        Get
            Return _AllUidsInGroup
        End Get
        Set(ByVal value As ClsUIDs)
            _AllUidsInGroup = value
        End Set
    End Property

    Public Property GroupID As String

    Public Property IsGroupedAlready As Boolean

    Public Property StartLabelID As String

    Public Property EndLabelID As String

    Public Property WrittenGroupStartAt As New ClsUID

    Public Property WrittenGroupEndAt As New ClsUID

    Private _uidGroupStart As New ClsUID
    ''' <summary>
    ''' Remains no longer valid as soon SaveAs IN5 has been performed. Use
    ''' FindFeatureInGroup instead to find the group (only when writing a new group - not when reading)
    ''' Original use: Find EndLabel at CMD = 753, full group can be recognized by the Commands in between
    ''' </summary>
    ''' <returns></returns>
    Public Property UidGroupStart As ClsUID
        Get
            Return _uidGroupStart
        End Get
        Set(ByVal Value As ClsUID)
            _uidGroupStart = Value
        End Set
    End Property

    Public Property GroupEndAt As New ClsUID

    ''' <summary>
    ''' Only a toggle value of 1 counts as collapsed; 2, 0 or any other value reads as expanded.
    ''' </summary>
    Public ReadOnly Property WasGroupCollapsed As Boolean
        Get
            If ShowDetails = ENUM_STATUS.COLLAPSE_GROUP Then
                Return True
            Else
                ' In all other cases we expand the goup by default
                Return False
            End If
        End Get
    End Property

    Private _ShowDetails As Integer
    Public Property ShowDetails As Integer
        Get
            Return _ShowDetails
        End Get
        Set(ByVal value As Integer)
            _ShowDetails = value
        End Set
    End Property

    ''' <summary>
    ''' Walks forward from the group's start command, keeping a nesting level that starts at 1,
    ''' rises on each nested group start and falls on each end-group. It stops on the end-group that
    ''' brings the level to 0 and returns that command. Example: start, A, group, B, end, end stops
    ''' at the last end with the level at 0, and six UIDs are collected. The start command itself
    ''' does not change the level.
    ''' </summary>
    Public Function FindEndGroupCommand(ByRef StatusBar As ClsStatusBarInfo) As Command

        Dim CurContextInfo As String = String.Format("{0} - {1}", "PCDMISGroup", "FindEndGroupCommand")
        Try
            Dim CurLevel As Integer = 1
            Const hard_breaker = 1000
            Dim i As Integer
            Dim _cmd As Command = UidGroupStart.FindCommandFromUid
            ' AllUidsInGroup is replaced on each call and begins with the start command's own UID,
            ' so it reflects only the latest walk.
            AllUidsInGroup = New ClsUIDs
            AllUidsInGroup.Add(New ClsUID(_cmd))
            While _cmd.Type <> OBTYPE.CMD_FIELDS_END_GROUP OrElse CurLevel <> 0
                ' The loop relies on Next to advance _cmd to the following command. The type test
                ' at the top then sees the new position.
                _cmd.Next()
                Dim _curUID As New ClsUID(_cmd)
                AllUidsInGroup.Add(_curUID)
                StatusBar.AnyKindOfObject = String.Format("{0} - {1}", StatusBar.MessageFix, _curUID)
                ' DoEvents lets the status text and the window update during long walks.
                System.Windows.Forms.Application.DoEvents()
                Select Case _cmd.Type
                    Case OBTYPE.CMD_FIELDS_GROUP : CurLevel += 1
                    Case OBTYPE.CMD_FIELDS_END_GROUP : CurLevel -= 1
                End Select

                i += 1
                ' A group longer than 1000 commands, or a start with no matching end, raises here.
                ' An attached debugger breaks first. The exception is caught below, so
                ' the caller receives Nothing.
                If i = hard_breaker Then
                    If Debugger.IsAttached Then Debugger.Break()
                    Throw New Exception(
                        String.Format("Overflow in loop - maximal number of commands = {0}", hard_breaker))
                End If
            End While
            Return _cmd
        Catch ex As Exception
            MessageBox.Show(ex.Message, CurContextInfo, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        Finally
            ' The status bar is hidden after success and after failure alike.
            StatusBar.Visibility = Visibility.Hidden
        End Try
    End Function


    ''' <summary>
    ''' Writes the collapse value into the tool-definition toggle of the start command.
    ''' </summary>
    Public Sub CollapseGroup()
        Cmd?.SetToggleString(ENUM_STATUS.COLLAPSE_GROUP, ENUM_FIELD_TYPES.TOOL_DEFINITION, 0)
    End Sub

    Public Sub ExpandGroup()
        Cmd?.SetToggleString(ENUM_STATUS.EXPAND_GROUP, ENUM_FIELD_TYPES.TOOL_DEFINITION, 0)
    End Sub

End Class

''' <summary>
''' Matches a record when its MST name equals the name given at construction, exactly and with case
''' counted. Two Nothing names match, while Nothing and an empty string do not.
''' </summary>
Public Class MyCSV_MSTPredicate
    Private ReadOnly _name As String

    Public Sub New(ByVal name As String)
        _name = name
    End Sub

    Public Function CompareNames(ByVal obj As oCSV_MST) As Boolean
        Return String.Equals(_name, obj.MSTName)
    End Function
End Class

''' <summary>
''' Uses the same exact name matching as the MST predicate, applied to CSV_TXT names.
''' </summary>
Friend Class MyCSV_TXTPredicate
    Private ReadOnly _name As String

    Public Sub New(ByVal name As String)
        _name = name
    End Sub

    Public Function CompareNames(ByVal obj As CSV_TXT) As Boolean
        Return String.Equals(_name, obj.Name)
    End Function
End Class


''' <summary>
''' Uses the same exact name matching, applied to CSV_TG names.
''' </summary>
Friend Class MyCSV_TGPredicate
    Private ReadOnly _name As String

    Public Sub New(ByVal name As String)
        _name = name
    End Sub

    Public Function CompareNames(ByVal obj As CSV_TG) As Boolean
        Return String.Equals(_name, obj.Name)
    End Function
End Class


''' <summary>
''' Uses the same exact name matching, applied to CSV_TOL names.
''' </summary>
Friend Class MyCSV_TOLPredicate
    Private ReadOnly _name As String

    Public Sub New(ByVal name As String)
        _name = name
    End Sub

    Public Function CompareNames(ByVal obj As CSV_TOL) As Boolean
        Return String.Equals(_name, obj.Name)
    End Function
End Class

''' <summary>
''' Uses the same exact name matching, applied to a feature's CSVFeatureName.
''' </summary>
Friend Class MyCSVFeaturePredicate
    Private ReadOnly _name As String

    Public Sub New(ByVal name As String)
        _name = name
    End Sub

    Public Function CompareNames(ByVal obj As ClsCSVFeature) As Boolean
        Return String.Equals(_name, obj.CSVFeatureName)
    End Function
End Class


''' <summary>
''' 
''' Takes the INS lines and the Feature lines and splits them in order to fill the structure
''' where every line and column has a name by itself
''' 
''' </summary>
''' <remarks></remarks>
Public Class ClsEinlesenZeile

    Private Const ConstClassName As String = "ClsExamineInspectionFileFormat"
    Private AsyncWorker As BackgroundWorker
    ''' <summary>
    ''' Stored only by the two-argument constructor. DCA3_Plus falls back to it when its own
    ''' worker-argument parameter is Nothing.
    ''' </summary>
    Private e As DoWorkEventArgs

    Public Sub New()

    End Sub
    ''' <summary>
    ''' This constructor shall not be used anymore, please call Sub New() and DCA3_Plus
    ''' instead
    ''' </summary>
    ''' <param name="_AsyncWorker"></param>
    ''' <param name="_e"></param>
    ''' <remarks></remarks>
    Public Sub New(_AsyncWorker As BackgroundWorker,
                   _e As DoWorkEventArgs)
        Dim CurContextInfo As String = String.Format("{0} {1}", ConstClassName, "Sub New()")

        Try
            AsyncWorker = _AsyncWorker
            e = _e
        Catch ex As Exception
            MessageBox.Show(ex.Message, CurContextInfo, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

    End Sub

    ''' <summary>
    ''' Fills the given feature in place from its CSVInputLine and returns the same object. Columns
    ''' are read by fixed position, and a column beyond the end of the line leaves the matching
    ''' field unchanged. It returns Nothing when the user cancels the name-length dialog, or when an
    ''' exception is caught after its message is shown.
    ''' </summary>
    Public Function DCA3_Plus(ByRef _CSVFeature As ClsCSVFeature,
                              _CSVSettings As oCSVSettings,
                              _Operation As ENUM_OPERATION,
                              _e As DoWorkEventArgs) As ClsCSVFeature
        Dim CurContextInfo As String = String.Format("{0} {1}", ConstClassName, "DCA3_Plus")
        Try
            ' CSVInputLines is reset to hold just the raw line, so repeated calls on one feature
            ' do not add up lines.
            _CSVFeature.CSVInputLines.Clear()
            _CSVFeature.CSVInputLines.Add(_CSVFeature.CSVInputLine)

            'Split line into substrings
            Dim Splitter As Char = ","
            ' The split ignores quoting, so a comma inside a value shifts every later column one
            ' position to the right. A line without commas still yields one element, which becomes
            ' the feature type.
            Dim s() As String = _CSVFeature.CSVInputLine.Split(Splitter)

            For i As Integer = 0 To s.Count - 1
                s(i) = s(i).Trim
            Next

            'Get FeatureType PT, LN......
            If s.Length > 0 Then
                _CSVFeature.CSVFeatureType = s(0)
            End If

            'Get Feature Name
            If s.Length > 1 Then
                _CSVFeature.CSVFeatureName = s(1)
                ' LanromexIDAttributes is created here. Every later column that writes to it needs
                ' at least 18 elements, so the object always exists by then.
                _CSVFeature.LanromexIDAttributes = New ClsLanromexIDAttributes(_CSVFeature)
                ' Only 7- or 12-character names yield a measuring task and check direction, taken from
                ' the 6th and 7th characters. For example, "ABCDEFGHIJKL" gives F and G.
                If _CSVFeature.CSVFeatureName.Length = 12 OrElse _CSVFeature.CSVFeatureName.Length = 7 Then
                    _CSVFeature.MeasuringTask = _CSVFeature.CSVFeatureName.Substring(5, 1)
                    _CSVFeature.DirectionOfCheck = _CSVFeature.CSVFeatureName.Substring(6, 1)
                Else
                    ' Choosing OK keeps parsing the rest of the line but leaves MeasuringTask and
                    ' DirectionOfCheck unset. Choosing Cancel stops the parse.
                    Dim result = MessageBox.Show("The feature ID may only have 7 or 12 digits", CurContextInfo, MessageBoxButton.OKCancel, MessageBoxImage.Stop)
                    If result = MessageBoxResult.Cancel Then
                        ' The argument passed to this call wins, otherwise the arguments stored by
                        ' the constructor are used. If both are Nothing, setting Result fails and
                        ' the Catch shows the error, and Nothing is still returned.
                        Dim workerArgs As DoWorkEventArgs = If(_e, e)
                        workerArgs.Result = result
                        Return Nothing
                    End If
                End If
            End If
            'convert string to double with . as decimal point
            If s.Length > 2 Then
                ' Coordinates pass 3 as the formatting argument, while the vector components below
                ' use ToMTAFormattedString's default.
                _CSVFeature.X = ClsCSVFeatures.ToMTAFormattedString(s(2), 3)
            End If


            'convert string to double with . as decimal point
            If s.Length > 3 Then
                _CSVFeature.Y = ClsCSVFeatures.ToMTAFormattedString(s(3), 3)
            End If

            'convert string to double with . as decimal point
            If s.Length > 4 Then
                _CSVFeature.Z = ClsCSVFeatures.ToMTAFormattedString(s(4), 3)
            End If

            If s.Length > 5 AndAlso Not String.IsNullOrEmpty(s(5)) Then
                _CSVFeature.I = ClsCSVFeatures.ToMTAFormattedString(s(5))
                _CSVFeature.IUnflipped = _CSVFeature.I
                _CSVFeature.UnflippedSurfaceVector.I = ClsCSVFeatures.ToDouble(_CSVFeature.I)
            End If

            If s.Length > 6 AndAlso Not String.IsNullOrEmpty(s(6)) Then
                _CSVFeature.J = ClsCSVFeatures.ToMTAFormattedString(s(6))
                _CSVFeature.JUnflipped = _CSVFeature.J
                _CSVFeature.UnflippedSurfaceVector.J = ClsCSVFeatures.ToDouble(_CSVFeature.J)
            End If

            If s.Length > 7 AndAlso Not String.IsNullOrEmpty(s(7)) Then
                _CSVFeature.K = ClsCSVFeatures.ToMTAFormattedString(s(7))
                _CSVFeature.KUnflipped = _CSVFeature.K
                _CSVFeature.UnflippedSurfaceVector.K = ClsCSVFeatures.ToDouble(_CSVFeature.K)
            End If

            If s.Length > 8 Then
                _CSVFeature.Attr1 = s(8)
            End If

            If s.Length > 9 Then _CSVFeature.Var1 = s(9)
            If s.Length > 10 Then _CSVFeature.Var2 = s(10)

            If s.Length > 11 Then
                ' Unlike I, J and K, a blank second-vector column is still stored, as the trimmed
                ' empty string, and copied to I1Unflipped, which clears any earlier value.
                If Not String.IsNullOrWhiteSpace(s(11)) Then
                    _CSVFeature.I1 = ClsCSVFeatures.ToMTAFormattedString(s(11))

                Else
                    _CSVFeature.I1 = s(11)
                End If
                _CSVFeature.I1Unflipped = _CSVFeature.I1

            End If

            If s.Length > 12 Then
                If Not String.IsNullOrWhiteSpace(s(12)) Then
                    _CSVFeature.J1 = ClsCSVFeatures.ToMTAFormattedString(s(12))
                Else
                    _CSVFeature.J1 = s(12)
                End If
                _CSVFeature.J1Unflipped = _CSVFeature.J1
            End If
            If s.Length > 13 Then
                If Not String.IsNullOrWhiteSpace(s(13)) Then
                    _CSVFeature.K1 = ClsCSVFeatures.ToMTAFormattedString(s(13))
                Else
                    _CSVFeature.K1 = s(13)
                End If
                _CSVFeature.K1Unflipped = _CSVFeature.K1

            End If

            If s.Length > 14 Then
                _CSVFeature.Orient = s(14)
            End If

            If s.Length > 15 Then
                _CSVFeature.TOLName = s(15)
            End If

            If s.Length > 16 Then
                _CSVFeature.Thick = s(16)
            End If

            If s.Length > 17 Then
                _CSVFeature.LanromexIDAttributes.PartRev = s(17)
            End If

            If s.Length > 18 Then
                _CSVFeature.LanromexIDAttributes.Info = s(18)
            End If

            ' Level and Flags are stored as raw text and then expanded into further attributes by
            ' helpers that also receive the operation.
            If s.Length > 19 Then
                _CSVFeature.LanromexIDAttributes.Level = s(19)
                _CSVFeature.LanromexIDAttributes.AddLevelInformationFromLevelInputString(_CSVFeature, _CSVFeature.LanromexIDAttributes.Level, _Operation)
            End If

            If s.Length > 20 Then
                _CSVFeature.LanromexIDAttributes.Flags = s(20)
                _CSVFeature.LanromexIDAttributes.KFieldsPerFeature.CreateInstanceFromInputString(_CSVFeature, _CSVFeature.LanromexIDAttributes.Flags, _Operation)
            End If

            If s.Length > 21 Then
                _CSVFeature.LanromexIDAttributes.PartName = s(21)
            End If

            If s.Length > 22 Then
                _CSVFeature.LanromexIDAttributes.PartNumber = s(22)
            End If

            If s.Length > 23 Then
                _CSVFeature.LanromexIDAttributes.FuncArea = s(23)
            End If
            ' The returned object is the same instance that was passed in ByRef.
            Return _CSVFeature
        Catch ex As Exception
            MessageBox.Show(ex.Message, CurContextInfo, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Function

End Class

End Namespace
