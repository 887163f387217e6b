' Inserts program commands for one CSV feature into a PCDLRN command list: structure and jump
' labels, temporary group placeholders and the groups built from them, an RMEAS command, a tip
' vector and a drill workplane. Each of the three writer classes is bound to a ClsCSVFeature
' through its base class and reads settings, write mode and label names from it. Most methods take
' a command ByRef as their anchor, add behind the current insertion point and usually replace that
' reference with a command they wrote, so callers can chain them. Added commands go into the
' feature's RecentAddedCommandsList and label UIDs into its FeatureLabel slots.
' SprungmarkenTmpGruppe must run before SchreibeGruppe, which needs its placeholders, and errors
' are shown in a message box instead of being thrown.
Imports Common.PCDWrapper
Imports System.Text.RegularExpressions
Imports System.Exception
Imports System.Globalization
Imports System.Windows
Imports Common.Math.WAI
Imports Common.Math.WAI.Structures
Imports Common.Math.Utility
Imports System.Math
Imports Common.CommonEnumerations

Imports Common.ProcessINSFile.ProcessINSFile

Namespace ProcessINSFile

    ''' <summary>
    ''' Schreibt Strukturen, wie Labels, Grüppchen, ...
    ''' </summary>
    <Serializable()> _
    Public Class ClsSchreibeStruktur : Inherits ClsSchreibeBaseClass
        ''' <summary>
        ''' Names of the placeholder labels that SprungmarkenTmpGruppe writes and SchreibeGruppe
        ''' later finds by name, wraps in a group and removes, so both methods depend on exactly
        ''' this text.
        ''' </summary>
        Private Const CONST_GROUPSTART_LABEL As String = "TMP_GROUPSTART"
        Private Const CONST_GROUPEND_LABEL As String = "TMP_GROUPEND"

        ''' <summary>
        ''' Set by TmpStrukturLabel and VerifyIsTMPStructurePresent from a lookup by label name, so
        ''' their Command is Nothing when the named label is not in the program.
        ''' </summary>
        Public wTmpStartlabelCmd As ClsCommandWrapper
        Public wTmpEndlabelCmd As ClsCommandWrapper

        ''' <summary>
        ''' Wrappers for the S, SK, EK and E labels; only VierStrukturLabel assigns them, and they
        ''' stay Nothing when it writes no labels.
        ''' </summary>
        Public wCmdFeatureLabel_S As ClsCommandWrapper
        Public wCmdFeatureLabel_SK As ClsCommandWrapper
        Public wCmdFeatureLabel_EK As ClsCommandWrapper
        Public wCmdFeatureLabel_E As ClsCommandWrapper

        Private Const ConstClassName As String = "ClsSchreibeStruktur"

        Public Sub New()


        End Sub

        Public Sub New(ByVal _CSVFeature As ClsCSVFeature)
            MyBase.New(_CSVFeature)

        End Sub

#Region "Properties"

        ''' <summary>
        ''' Reset to False at the start of every VerifyIsTMPStructurePresent check and set to True
        ''' once TmpStrukturLabel has found or written the temporary labels.
        ''' </summary>
        Private _IsTmpStrukturAlreadyPresent As Boolean
        Public Property IsTmpStrukturAlreadyPresent() As Boolean
            Get
                Return _IsTmpStrukturAlreadyPresent
            End Get
            Set(ByVal value As Boolean)
                _IsTmpStrukturAlreadyPresent = value
                ' The notification is raised on every assignment, even when the value does not
                ' change.
                OnPropertyChanged("IsTmpStrukturAlreadyPresent")
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Gelegentlich gewünschter Einzelmeß, der im Auftrag "doppelt"
        ''' ist (Als als neuer Einzelmeß zum Auftrag dazugekommen).
        ''' </summary>
        ''' <param name="Cmd">Cmd.</param>
        Public Function RmeasLegacy(ByRef Cmd As PCDLRN.Command) As ClsUID
            ' Stays Nothing on every path except the one that inserts the RMEAS command, so
            ' callers also get Nothing when a message box was shown.
            Dim uidRmeas As ClsUID = Nothing
            Try
                If Cmd Is Nothing Then
                    Throw New Exception(Cmd Is Nothing)
                End If

                Dim _Cmds As PCDLRN.Commands = Cmd.Parent
                Dim _clsCommandWrapper As ClsCommandWrapper = New ClsCommandWrapper(Cmd, Nothing)

                ' If the incoming command already has its skip toggle at 1, nothing is written.
                ' The RMEAS added below gets the same toggle set, so passing the returned command
                ' back in yields Nothing instead of a second RMEAS.
                If Not _clsCommandWrapper Is Nothing AndAlso _clsCommandWrapper.GetToggleValue(PCDLRN.ENUM_FIELD_TYPES._FT_LEARN_SKIP_POS_3_1, 1) = 1 Then
                    uidRmeas = Nothing
                    Return uidRmeas
                End If

                ' RMEAS is added only for the three companies listed, only without an active laser
                ' probe, only in single-step mode and not for the three strategies in the inner
                ' Case; every other combination returns Nothing.
                Select Case CSVFeature.CSVSettings.Firma
                    Case ENUM_COMPANIES.SYLARA, ENUM_COMPANIES.VW03, ENUM_COMPANIES.VW05
                        If Not VerifyIf.IsLaserProbeActive(Cmd) Then
                            If CSVFeature.IsWrittenAs.IsEinzelschritte Then
                                Select Case CSVFeature.GetOriginalMessStrategyName
                                    Case Is = "TELRILIN_VE", "TELRILIN_VH", "TELRILIN_VK"
                                        'Do, nothing 
                                    Case Else
                                        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                        'Rmeas nur schreiben, wenn nicht die Einfahrt in die Oberfläche gelernt wird
                                        _Cmds.InsertionPointAfter(Cmd)
                                        ' The insertion point was moved directly behind Cmd first,
                                        ' so the RMEAS lands right after it; because Cmd is ByRef,
                                        ' the caller now holds the RMEAS command.
                                        Cmd = _Cmds.Add(PCDLRN.OBTYPE.OB__RMEAS, True)
                                        Cmd.Marked = True
                                        Cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES._FT_LEARN_SKIP_POS_3_1, 0)
                                        Cmd.ReDraw()
                                        uidRmeas = New ClsUID(Cmd)

                                End Select

                            End If
                        End If


                    Case Else

                        uidRmeas = Nothing

                End Select

            Catch ex As Exception
                Dim strInfo As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", ConstClassName, "RmeasLegacy")
                MessageBox.Show(ex.Message, strInfo, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return uidRmeas

        End Function

        ''' <summary>
        ''' Writes the labels S, SK, EK and E as consecutive LABEL commands and leaves the cursor
        ''' above EK, so the feature's own commands land between SK and EK; returns the EK label's
        ''' UID, or Nothing when no labels are written.
        ''' </summary>
        Public Function VierStrukturLabel(ByRef Cmd As PCDLRN.Command) As ClsUID
            Dim suid As ClsUID = Nothing

            Try
                '01.10.2012: Bei IPP_DMS-Geometrien wird die VierStrukturLabel nur als Sprungmarke geschrieben (das steht auch auserdem so in der HTS- Beschreibung unter Punkt 9.10 Label)
                If Not CSVFeature.IppDmsFeature Is Nothing Then Return Nothing

                ' Auto features, IPP_DMS features and the branch (Verzweigung) and profile write
                ' modes get no structure labels at all.
                If CSVFeature.IsFeatureWrittenAsPCDAutoFeature Then Return Nothing

                If Not CSVFeature.IsFeatureWrittenAsPCDAutoFeature Then
                    Select Case CSVFeature.IsWrittenAs.IsWrittenAS
                        Case ClsWriteMode.ENUM_WRITTEN_AS.Verzweigung, ClsWriteMode.ENUM_WRITTEN_AS.PROFILE
                            Return Nothing
                    End Select
                End If

                ' The empty Case lets only the three listed companies continue to the label
                ' decision below.
                Select Case CSVFeature.CSVSettings.Firma
                    Case ENUM_COMPANIES.SYLARA, ENUM_COMPANIES.VW03, ENUM_COMPANIES.VW05

                    Case Else
                        Return Nothing
                End Select

                ' Labels are written only in tactile single-step mode. For the company tested in
                ' the inner If they are the default, but contour points and MP names starting with
                ' "A" follow IsWriteStructurLabels; with that setting off, MP "A12" gets no labels
                ' while MP "B12" does.
                Dim blnInsLabels_S_SK_E_EK As Boolean = False
                Select Case CSVFeature.IsWrittenAs.IsWrittenAS
                    Case ClsWriteMode.ENUM_WRITTEN_AS.EINZELSCHRITT_TACTILE
                        If CSVFeature.CSVSettings.Firma = ENUM_COMPANIES.VW05 Then
                            blnInsLabels_S_SK_E_EK = True
                            If CSVFeature.IsKonturPunkt Then
                                blnInsLabels_S_SK_E_EK = CSVFeature.CSVSettings.IsWriteStructurLabels
                            End If
                            If CSVFeature.MP IsNot Nothing AndAlso CSVFeature.MP.StartsWith("A") Then
                                blnInsLabels_S_SK_E_EK = CSVFeature.CSVSettings.IsWriteStructurLabels
                            End If
                        Else
                            blnInsLabels_S_SK_E_EK = True
                        End If
                End Select

                'Ab PCD-Version V08.16.D ten Kopf nicht mehr am Cursor kleben sondern aus Performance-Gründen ans Listenberk anfügen
                If blnInsLabels_S_SK_E_EK Then
                    '-----------------------------------------------------------------------------------
                    'Ab Januar 2012 sollen auch die anderen Sprungmarken am Anfang der Komponente durch den Befehlszeiger geschrieben werden
                    Dim suid_S As ClsUID = SprungmarkeSchreiben(Cmd, CSVFeature.FeatureLabel.Label_S)
                    ' Each SprungmarkeSchreiben call replaces Cmd with the label it wrote and
                    ' moves the insertion point behind it, so the calls produce S, SK, the
                    ' optional flip marker, EK and E in exactly this order.
                    Dim suid_SK As ClsUID = SprungmarkeSchreiben(Cmd, CSVFeature.FeatureLabel.Label_SK)

                    ' The marker is the feature ID plus a fixed suffix, e.g. ID "K7" gives
                    ' "K7_ISMEASUREDFLIPPED"; it sits between SK and EK and is not stored in any
                    ' FeatureLabel slot.
                    If CSVFeature.IsMarkedForFlipVector Then SprungmarkeSchreiben(Cmd, CSVFeature.ID & "_ISMEASUREDFLIPPED")

                    Dim suid_EK As ClsUID = SprungmarkeSchreiben(Cmd, CSVFeature.FeatureLabel.Label_EK)
                    ' The EK label's UID is what the method returns.
                    suid = suid_EK
                    Dim suid_E As ClsUID = SprungmarkeSchreiben(Cmd, CSVFeature.FeatureLabel.Label_E)

                    ' Each command is found again from its UID, because Cmd now refers only to the
                    ' last label written.
                    Me.wCmdFeatureLabel_S = New ClsCommandWrapper(suid_S.FindCommandFromUid, suid_S)
                    Me.wCmdFeatureLabel_SK = New ClsCommandWrapper(suid_SK.FindCommandFromUid, suid_SK)

                    Me.wCmdFeatureLabel_EK = New ClsCommandWrapper(suid_EK.FindCommandFromUid, suid_EK)
                    Me.wCmdFeatureLabel_E = New ClsCommandWrapper(suid_E.FindCommandFromUid, suid_E)

                    '-----------------------------------------------------------------------------------

                    CSVFeature.RecentAddedCommandsList.Add(Me.wCmdFeatureLabel_S)
                    ' All four labels join the other writers' additions in the feature's list of
                    ' recently added commands.
                    CSVFeature.RecentAddedCommandsList.Add(Me.wCmdFeatureLabel_SK)
                    CSVFeature.RecentAddedCommandsList.Add(Me.wCmdFeatureLabel_EK)
                    CSVFeature.RecentAddedCommandsList.Add(Me.wCmdFeatureLabel_E)

                    ' Placing the cursor above EK makes later inserts fall between SK (or the flip
                    ' marker) and EK; IsAlreadyPresentPartially records that this frame now
                    ' exists.
                    Cmd = suid_EK.FindCommandAndPositionCursorAboveIt
                    CSVFeature.IsAlreadyPresentPartially = True
                End If

            Catch ex As Exception
                Dim strInfo As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", ConstClassName, "VierStrukturLabel")
                MessageBox.Show(ex.Message, strInfo, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            ' Nothing unless the label branch reached the EK assignment; an exception after that
            ' still returns EK's UID.
            Return suid


        End Function

        ''' <summary>
        ''' Temporäre Strukturlabel entlang Diff.-/Kreis-Labels schreiben
        ''' </summary>
        Public Function TmpStrukturLabel(ByRef Cmd As PCDLRN.Command) As ClsUID
            Dim suid As ClsUID = Nothing

            Try

                ' The temporary labels are looked up by their names in the same command list that
                ' holds Cmd.
                Dim _Cmds As PCDLRN.Commands = Cmd.Parent

                wTmpStartlabelCmd = New ClsCommandWrapper(_Cmds.Item(CSVFeature.FeatureLabel.Label_Tmp_S), Nothing)
                wTmpEndlabelCmd = New ClsCommandWrapper(_Cmds.Item(CSVFeature.FeatureLabel.Label_Tmp_E), Nothing)

                ' Labels are written only when neither exists; if only one is present nothing is
                ' added and the found end label is used. Since SprungmarkeSchreiben updates Cmd,
                ' each wrapper takes the label just written, start first and end directly after
                ' it.
                If wTmpStartlabelCmd.Command Is Nothing AndAlso wTmpEndlabelCmd.Command Is Nothing Then
                    SprungmarkeSchreiben(Cmd, CSVFeature.FeatureLabel.Label_Tmp_S)
                    wTmpStartlabelCmd = New ClsCommandWrapper(Cmd, Nothing)
                    SprungmarkeSchreiben(Cmd, CSVFeature.FeatureLabel.Label_Tmp_E)
                    wTmpEndlabelCmd = New ClsCommandWrapper(Cmd, Nothing)

                End If

                Me.IsTmpStrukturAlreadyPresent = True
                ' The cursor goes above the end label so following commands fill the space between
                ' the two temporary labels. On an exception the function reaches its end without
                ' Return, so it yields Nothing.
                Cmd = wTmpEndlabelCmd.Uid.FindCommandAndPositionCursorAboveIt
                Return wTmpEndlabelCmd.Uid

            Catch ex As Exception
                Dim strInfo As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", ConstClassName, "TmpStrukturLabel")
                MessageBox.Show(ex.Message, strInfo, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Function

        Public Function StartLabelNebenRPSLogik(ByRef Cmd As PCDLRN.Command) As ClsUID
            Dim strInfo As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", ConstClassName, "StartLabelNebenRPSLogik")

            Try
                If Cmd Is Nothing Then Throw New Exception("cmd Is Nothing")
                Dim _Cmds As PCDLRN.Commands = Cmd.Parent

                '14.02.2013: SYM-Elemente: Verhindern dass die Logik welche über IsNebenRPS etc. gesteuert bei SYM-Elementen angewendet wird
                If CSVFeature.OPR IsNot Nothing AndAlso String.Equals(CSVFeature.OPR.OperationType, "SYM") Then
                    Return New ClsUID(Cmd)

                Else
                    ' Other features get the Do label when they are IsNebenRPSInWKSAlignmentLoop,
                    ' IsEinstellpunkt, or an RPS whose parent settings ask for fixture adjustment
                    ' in the main alignment loop. This branch returns no value, so the caller gets
                    ' Nothing and reads the label through FeatureLabel.uidLabel_Do, which
                    ' SprungmarkeSchreiben fills.
                    If CSVFeature.IsNebenRPSInWKSAlignmentLoop OrElse CSVFeature.IsEinstellpunkt OrElse (CSVFeature.IsRPS AndAlso CSVFeature.Parent.CSVSettings.IsAskedForFixtureAdjustmentDuringMainAlignmentLoop) Then
                        CSVFeature.Schreibe.Struktur.SprungmarkeSchreiben(Cmd, CSVFeature.FeatureLabel.Label_Do)
                    End If
                End If


            Catch ex As Exception
                MessageBox.Show(ex.Message, strInfo, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Function

        ''' <summary>
        ''' Writes the two placeholder labels next to each other and leaves the cursor behind the
        ''' start one, so the commands written next fall between them; SchreibeGruppe later turns
        ''' this span into a group. Returns the start label's UID, or Nothing when groups are
        ''' switched off or the mode or company is not accepted.
        ''' </summary>
        Public Function SprungmarkenTmpGruppe(ByRef Cmd As PCDLRN.Command) As ClsUID
            Try
                If CSVFeature.CSVSettings.IsWriteGroups = False Then Return Nothing

                If CSVFeature.IppDmsFeature IsNot Nothing Then '==================================================== IPP_DMS-Geometrie: Hier noch nicht teiweise berarbeitet
                End If

                Select Case CSVFeature.IsWrittenAs.IsWrittenAS
                    Case ClsWriteMode.ENUM_WRITTEN_AS.Verzweigung, ClsWriteMode.ENUM_WRITTEN_AS.PROFILE
                        Return Nothing
                End Select


                ' Four companies are accepted here, one more than receive the "_TELRILIN" suffix
                ' in SchreibeGruppe.
                Select Case CSVFeature.CSVSettings.Firma
                    Case ENUM_COMPANIES.SYLARA

                    Case ENUM_COMPANIES.VW03

                    Case ENUM_COMPANIES.VW05

                    Case ENUM_COMPANIES.GALVATEC

                    Case Else
                        Return Nothing
                End Select

                Dim uidSLableBeginn As ClsUID = Me.SprungmarkeSchreiben(Cmd, CONST_GROUPSTART_LABEL)
                Dim uidSLableEnde As ClsUID = Me.SprungmarkeSchreiben(Cmd, CONST_GROUPEND_LABEL)

                ' Needed because writing the end label left the insertion point behind it, outside
                ' the span.
                uidSLableBeginn.FindCommandAndPositionCursorBehindIt()

                Return uidSLableBeginn


            Catch ex As Exception
                Dim strInfo As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", ConstClassName, "SprungmarkenTmpGruppe")
                MessageBox.Show(ex.Message, strInfo, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Function

        ''' <summary>
        ''' Grüppchen schreiben
        ''' - IDs werden im Grüppchen-Textbefehl geschrieben - bei anderen Kunden: Fester Text der Sprungmarkenliste
        ''' </summary>
        ''' <param name="CmdToInsertAt"></param>
        ''' <remarks>1. KMT-Gruppe, dadurch zwei Kopftexte</remarks>
        Public Function SchreibeGruppe(ByRef CmdToInsertAt As PCDLRN.Command) As Boolean
            Dim blnGroupsInserted As Boolean = False
            Dim _Cmds As PCDLRN.Commands

            Try
                If CmdToInsertAt Is Nothing Then
                    Return False
                End If

                If CSVFeature.CSVSettings.IsWriteGroups = False Then
                    Return False
                End If


                If CSVFeature.IppDmsFeature IsNot Nothing Then '==================================================== IPP_DMS-Geometrie: Hier noch nicht teiweise berarbeitet
                End If

                ' Only tactile and laser single-step modes are grouped; Return Nothing in a
                ' Boolean function yields False.
                Select Case CSVFeature.IsWrittenAs.IsWrittenAS
                    Case ClsWriteMode.ENUM_WRITTEN_AS.EINZELSCHRITT_TACTILE, ClsWriteMode.ENUM_WRITTEN_AS.EINZELSCHRITT_LASER

                    Case Else
                        Return Nothing
                End Select

                ' A local copy is used so that CmdToInsertAt changes only at the very end, after
                ' the group has been built.
                Dim Cmd As PCDLRN.Command = CmdToInsertAt
                _Cmds = Cmd.Parent
                _Cmds.InsertionPointAfter(Cmd)

                Dim strGroupStartLabel As String = CSVFeature.ID

                'Group-Startlabel mit Anweisung der Gruppenwiederholung schreiben - damit das bei allen Firmen funktioniert,
                'ab PCD-Version V09.01 übergabe der Strings zur Identifikation des unterschiedlichen Verhaltens je nach Firma
                Select Case CSVFeature.CSVSettings.Firma
                    Case ENUM_COMPANIES.SYLARA, ENUM_COMPANIES.VW03, ENUM_COMPANIES.VW05
                        strGroupStartLabel += "_TELRILIN"
                    Case Else
                        strGroupStartLabel += "_GROUP"
                End Select


                ' The placeholders from SprungmarkenTmpGruppe must both exist; if either is
                ' missing, nothing is inserted and False is returned.
                Dim cmdGroupStart As PCDLRN.Command = _Cmds.Item(CONST_GROUPSTART_LABEL)
                Dim cmdGroupEnd As PCDLRN.Command = _Cmds.Item(CONST_GROUPEND_LABEL)

                If cmdGroupStart Is Nothing OrElse cmdGroupEnd Is Nothing Then
                    Return False
                End If

                ' Prev moves cmdGroupStart onto the command before the start placeholder, so the
                ' second InsertionPointAfter puts GROUP_OPEN in front of the placeholder rather
                ' than behind it.
                _Cmds.InsertionPointAfter(cmdGroupStart)
                cmdGroupStart.Prev()
                _Cmds.InsertionPointAfter(cmdGroupStart)

                Cmd = _Cmds.Add(PCDLRN.OBTYPE.OB__GROUP_OPEN, True)
                ' The group name is the feature ID plus a company suffix. For example ID "P100"
                ' becomes "P100_TELRILIN" for the MELLETOR companies and "P100_GROUP" for the others.
                Cmd.PutText(strGroupStartLabel, PCDLRN.ENUM_FIELD_TYPES._FT_LEARN_POINT_NAME_STRING, 0)
                Cmd.Marked = True
                Dim uidGroupStart As ClsUID = New ClsUID(Cmd)
                Dim clsCmdWrapperGroupStart As New ClsCommandWrapper(Cmd, Nothing)
                ' The group open is recorded in the feature's list of recently added commands.
                CSVFeature.RecentAddedCommandsList.Add(New ClsCommandWrapper(Cmd, Nothing))

                ' GROUP_CLOSE goes behind the end placeholder, so open and close enclose
                ' everything the placeholders marked, the placeholders included.
                _Cmds.InsertionPointAfter(cmdGroupEnd)
                Cmd = _Cmds.Add(PCDLRN.OBTYPE.OB__GROUP_CLOSE, True)
                Cmd.Marked = True
                Cmd.ReDraw()
                CSVFeature.RecentAddedCommandsList.Add(New ClsCommandWrapper(Cmd, Nothing))

                Dim uidGroupEnd As New ClsUID(Cmd)

                'Cmd navigieren, damit der erste Befehl INNERHALB der Gruppe an den Cursor klebt
                Cmd = uidGroupStart.FindCommandAndPositionCursorBehindIt
                Cmd.ReDraw()
                _Cmds.InsertionPointAfter(Cmd)

                ' The placeholders are fetched again by name before removal, because cmdGroupStart
                ' was moved by Prev and no longer refers to the start label.
                cmdGroupStart = _Cmds.Item(CONST_GROUPSTART_LABEL)
                cmdGroupEnd = _Cmds.Item(CONST_GROUPEND_LABEL)
                ' After removal only the group open and close remain around the grouped commands.
                cmdGroupStart.Remove()
                cmdGroupEnd.Remove()


                'Array erst zum Schluß um die Länge der Gruppe/Box erweitern
                Cmd = uidGroupStart.CloseGroup()

                'Die Aktion am Ende in eine Boxgruppe plazieren
                Cmd = uidGroupEnd.FindCommandAndPositionCursorBehindIt
                ' CmdToInsertAt is replaced only on success; on an early return or an exception it
                ' still holds the caller's command and the result is False.
                CmdToInsertAt = Cmd
                blnGroupsInserted = True

            Catch ex As Exception
                Dim strInfo As String = String.Format("{0} - {1}", ConstClassName, "SchreibeGruppe")
                MessageBox.Show(ex.Message, strInfo, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return blnGroupsInserted

        End Function

        ''' <summary>
        ''' Adds one LABEL command named sLabelID at the current insertion point and advances the
        ''' insertion point behind it, so consecutive calls write labels in call order. Cmd is
        ''' replaced by the new label; on failure the result is Nothing.
        ''' </summary>
        Public Function SprungmarkeSchreiben(ByRef cmd As PCDLRN.Command, ByVal sLabelID As String) As ClsUID

            Dim uid As ClsUID = Nothing

            Try
                Dim _Cmds As PCDLRN.Commands = cmd.Parent

                ' Cmd only supplies the command list; the label goes wherever the insertion point
                ' currently is, which is why callers set it beforehand.
                cmd = _Cmds.Add(PCDLRN.OBTYPE.OB__LABEL, True)
                'TNR186
                ArmZuweisen(cmd, ENUM_ARMASSIGNMENT.NOTDEFINED)

                ' This text is the name by which _Cmds.Item finds the label later, as
                ' TmpStrukturLabel and SchreibeGruppe do.
                cmd.FlowControlCommand.Label = sLabelID

                cmd.ReDraw()
                _Cmds.InsertionPointAfter(cmd)

                uid = New ClsUID(cmd, _Cmds)

                ' When the name matches one of the feature's label names, the UID is also stored
                ' in the matching FeatureLabel slot. Select Case takes the first matching Case, so
                ' if two label names were equal only the earlier slot is filled; other names, such
                ' as the placeholders, are stored nowhere.
                If CSVFeature.FeatureLabel IsNot Nothing Then
                    Select Case sLabelID
                        Case CSVFeature.FeatureLabel.Label_S
                            CSVFeature.FeatureLabel.uidLabel_S = uid
                        Case CSVFeature.FeatureLabel.Label_SK
                            CSVFeature.FeatureLabel.uidLabel_SK = uid
                        Case CSVFeature.FeatureLabel.Label_EK
                            CSVFeature.FeatureLabel.uidLabel_EK = uid
                        Case CSVFeature.FeatureLabel.Label_E
                            CSVFeature.FeatureLabel.uidLabel_E = uid
                        Case CSVFeature.FeatureLabel.Label_Do
                            CSVFeature.FeatureLabel.uidLabel_Do = uid
                        Case CSVFeature.FeatureLabel.Label_DoEnd
                            CSVFeature.FeatureLabel.uidLabel_DoEnd = uid

                    End Select
                End If


            Catch ex As Exception
                Dim strInfo As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", ConstClassName, "SprungmarkeSchreiben")
                MessageBox.Show(ex.Message, strInfo, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return uid

        End Function

        Public Function VerifyIsTMPStructurePresent(ByVal _cmds As PCDLRN.Commands) As Boolean
            Dim isTMPStructure As Boolean = False
            Dim strInfo As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", ConstClassName, "VerifyIsTMPStructurePresent")

            Try
                ' Reset first so that a True left from an earlier check does not survive when the
                ' labels are gone.
                IsTmpStrukturAlreadyPresent = False

                wTmpStartlabelCmd = New ClsCommandWrapper(_cmds.Item(CSVFeature.FeatureLabel.Label_Tmp_S), Nothing)
                wTmpEndlabelCmd = New ClsCommandWrapper(_cmds.Item(CSVFeature.FeatureLabel.Label_Tmp_E), Nothing)

                Dim cmdTmpBegin As PCDLRN.Command = _cmds.Item(CSVFeature.FeatureLabel.Label_Tmp_S)
                Dim cmdTmpEnd As PCDLRN.Command = _cmds.Item(CSVFeature.FeatureLabel.Label_Tmp_E)

                ' Both labels must be found; a single one counts as no temporary structure.
                If wTmpStartlabelCmd.Command IsNot Nothing AndAlso wTmpEndlabelCmd.Command IsNot Nothing Then
                    IsTmpStrukturAlreadyPresent = True
                    isTMPStructure = True
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, strInfo, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return isTMPStructure
        End Function

    End Class

    <Serializable()> _
    Public Class ClsSchreibeTaster : Inherits ClsSchreibeBaseClass

        Public Sub New()

        End Sub

        Public Sub New(ByVal _CSVFeature As ClsCSVFeature)
            MyBase.New(_CSVFeature)

        End Sub

        ''' <summary>
        ''' Schreibt Tippbefehl mit Vektor aus Element
        ''' </summary>
        ''' <param name="Cmd"></param>
        ''' <remarks>Falls gesetzte Messrichtung im MTA sich vom CAD-Messvektor unterscheidet, den Messvektor aus Cad verwenden</remarks>
        Public Function VomElementvektor(ByRef Cmd As PCDLRN.Command) As Boolean
            Dim rSuccess As Boolean = False
            Try
                If CSVFeature.CSVSettings.IsWriteTip = False Then Return False
                If CSVFeature.MathAttibutesMTA Is Nothing Then
                    CSVFeature.MathAttibutesMTA = New clsMathAttributes(CSVFeature)
                End If

                ' The default tip direction is the CAD feature vector; IPP_DMS features end before
                ' any command is written.
                Dim vctTip As Vektor3 = CSVFeature.MathAttibutesMTA.FeatureVektorCAD
                If CSVFeature.IppDmsFeature IsNot Nothing Then '==================================================== IPP_DMS-Geometrie: Hier noch nicht teiweise berarbeitet
                    Return False
                End If

                Select Case CSVFeature.Get_MessStrategyFromStandardPart
                    ' For the listed strategies the tip points between feature and orientation
                    ' vector, e.g. (0,0,1) plus (1,0,0) gives (1,0,1), normalized to about
                    ' (0.707,0,0.707).
                    Case Is = "TELRILIN_LA", "TELRILIN_LB", "TELRILIN_LD", "TELRILIN_LF", "TELRILIN_LG", "TELRILIN_HM"

                        vctTip = CSVFeature.MathAttibutesMTA.FeatureVektorCAD + CSVFeature.MathAttibutesMTA.FeatureOrientVektorCAD
                        vctTip = vctTip.Normalize
                End Select

                ' Flipping reverses every component, e.g. (0,0,1) becomes (0,0,-1).
                If CSVFeature.IsMarkedForFlipVector Then vctTip = vctTip * -1

                Dim _Cmds As PCDLRN.Commands = Cmd.Parent
                _Cmds.InsertionPointAfter(Cmd)

                Dim strComment As String = String.Empty
                If Cmd.IsActiveTip Then
                    strComment = Cmd.ActiveTipCommand.TipID
                End If

                ' The new TIP_VECTOR goes right behind Cmd; the arm assignment returned for it
                ' decides below which older tip commands are removed.
                Cmd = _Cmds.Add(PCDLRN.OBTYPE.OB__TIP_VECTOR, True)
                'TNR186
                Dim Y_Orientation As ENUM_ARMASSIGNMENT = ArmZuweisen(Cmd, ENUM_ARMASSIGNMENT.NOTDEFINED)

                Cmd.ActiveTipCommand.SetShankVector(vctTip.I, vctTip.J, vctTip.K)

                Dim suidTip As ClsUID = New ClsUID(Cmd)

                '' Vorherige Tipp-Befehle löschen
                Dim listOld As Generic.List(Of ClsUID) = New Generic.List(Of ClsUID)

                ' Walks upward from the new command through the unbroken run of TIP_VECTOR
                ' commands directly above it and stops at the first other type. Only those with
                ' the same arm assignment are collected, so tip commands for the other arm stay.
                While Cmd.Type = PCDLRN.OBTYPE.OB__TIP_VECTOR
                    Cmd.Prev()
                    If Cmd.Type = PCDLRN.OBTYPE.OB__TIP_VECTOR Then
                        'calculate Arm Value for deciding if Command can be deleted or not
                        If ReadArmAssignmentFromCommand(Cmd) = Y_Orientation Then
                            listOld.Add(New ClsUID(Cmd))
                        End If
                    End If
                End While


                ' Cmd was moved by Prev during the walk, so the new tip command is found again
                ' through its UID.
                Cmd = suidTip.FindCommandAndPositionCursorBehindIt
                Dim cmdwTipVec As ClsCommandWrapper = New ClsCommandWrapper(Cmd, Nothing)
                'den CmdWrapper nachträglich der Liste der hinzugefügten Befehle hinzufügen
                CSVFeature.RecentAddedCommandsList.Add(cmdwTipVec)

                'Alte Tipp-Befehle löschen
                For Each uidOld As ClsUID In listOld
                    ' Removal waits until the walk and repositioning are done and goes through
                    ' UIDs, so deleting does not disturb the command reference used above.
                    uidOld.Remove()
                Next

                If CSVFeature.NorralorAttributes IsNot Nothing Then
                    ' The final vector, flip included, is kept on the feature for later
                    ' measurement steps.
                    CSVFeature.NorralorAttributes.TipVectorForMeasurement = vctTip
                End If
                Cmd.ReDraw()
                _Cmds.InsertionPointAfter(Cmd)

                ' True only when the whole sequence ran; disabled tip writing, IPP_DMS features
                ' and exceptions give False.
                rSuccess = True

            Catch ex As Exception
                Dim strInfo As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsSchreibeStruktur", "VomElementvektor")
                MessageBox.Show(ex.Message, strInfo, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return rSuccess
        End Function

    End Class

    <Serializable()> _
    Public Class ClsSchreibeWorkplane : Inherits ClsSchreibeBaseClass

        Public Sub New()

        End Sub

        Public Sub New(ByVal _CSVFeature As ClsCSVFeature)
            MyBase.New(_CSVFeature)

        End Sub

        ''' <summary>
        ''' Adds a drill workplane command behind CmdToInsertAt, moves CmdToInsertAt onto it and
        ''' returns a wrapper for it; a null anchor or an exception yields Nothing.
        ''' </summary>
        Public Function SchreibeWorkplane(ByRef CmdToInsertAt As PCDLRN.Command) As ClsCommandWrapper


            Try
                If CmdToInsertAt Is Nothing Then
                    SchreibeWorkplane = Nothing
                    Exit Function
                End If

                ' The feature vector is mapped to a workplane enumeration value, which is written
                ' below into the command's workplane toggle.
                Dim BefehlsID As ENUM_WORKPLANE = Vektor3.GetPCDWorkplane(Me.CSVFeature.FeatureVector, False)

                'Workplane-Befehl schreiben und selektieren
                Dim Cmd As PCDLRN.Command = CmdToInsertAt
                Dim _Cmds As PCDLRN.Commands = Cmd.Parent
                _Cmds.InsertionPointAfter(Cmd)

                Cmd = _Cmds.Add(PCDLRN.OBTYPE.OB__DRILL_WORKPLANE, True)

                Cmd.SetToggleString(BefehlsID, PCDLRN.ENUM_FIELD_TYPES._FT_LEARN_DRILL_WORKPLANE_SETTING, 0)
                Cmd.Marked = True
                Cmd.ReDraw()

                CmdToInsertAt = Cmd

                'Befehl als Uid zurück
                SchreibeWorkplane = New ClsCommandWrapper(Cmd, Nothing)

            Catch ex As Exception
                Dim strInfo As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsSchreibeStruktur", "SchreibeWorkplane")
                MessageBox.Show(ex.Message, strInfo, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Function

    End Class

End Namespace
