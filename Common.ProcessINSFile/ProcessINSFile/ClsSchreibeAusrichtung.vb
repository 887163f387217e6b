' Inserts command blocks into a measurement routine's command list right after a given command.
' The blocks are a feature block holding a neutral return for a reference-measurement group, a
' feature block of three move-radius commands carrying a feature's negated translation offsets,
' and a recalled and executed alignment. RmeasAusrichtung chains the first two: the command that
' IntoRmeasFeature leaves in its ByRef argument becomes the insertion point for
' TransOffsetIntoCSVFeature. Each insert method moves the caller's insertion command forward
' through that ByRef parameter, so successive calls append one after another. Any exception is
' shown in a message box and turned into a Nothing return, which the chaining method checks before
' going on.
Imports System.Globalization
Imports System.Windows
Imports Common.PCDWrapper
Imports PCDLRN


Namespace ProcessINSFile
''' <summary>
''' Relies on the base class for two things: CSVFeature, whose Parent collection is searched for the
''' reference group, and GetNextID, which supplies each new feature start's identifier.
''' </summary>
Public Class ClsSchreibeAusrichtung
    Inherits Common.ProcessINSFile.ProcessINSFile.ClsSchreibeBaseClass

#Region "Constructor"
    ''' <summary>
    ''' Parameterloser Konstruktor für die Serialisierung
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' Leaves CSVFeature and GetNextID unset in the base class, so the insert methods need an
        ' instance built with the constructor below.
        MyBase.New()
    End Sub

    Public Sub New(ByVal _CSVFeature As ClsCSVFeature)
        ' The base constructor stores the feature and builds the ID generator from it.
        MyBase.New(_CSVFeature)
    End Sub

#End Region

    ''' <summary>
    ''' Schreibt Rückkehr des Zielteiles zwischen den einzelnen Gruppen. Dazu wird die Rückfahrt vom Rmeas Befehl herkopiert 
    ''' und als Offset in das CSVFeature geschrieben
    ''' </summary>
    ''' <param name="CmdToInsertAt"></param>
    ''' <param name="RmeasID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function RmeasAusrichtung(ByRef CmdToInsertAt As PCDLRN.Command, ByVal RmeasID As String) As Common.PCDWrapper.ClsCommandWrapper

        ' Stays Nothing on any failure, which is what callers test to learn that the block was not
        ' fully written.
        Dim CmdWrapper As Common.PCDWrapper.ClsCommandWrapper = Nothing

        'Errorhandler
        Dim ProcedureName As String
        ProcedureName = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsSchreibeAusrichtung", "RmeasAusrichtung")


        Try

            'Referenzmessungsfeature für die Ausrichtung einfügen
            If Me.IntoRmeasFeature(CmdToInsertAt, RmeasID) Is Nothing Then
                ' IntoRmeasFeature has already shown its own message, so failure is only passed on
                ' here as Nothing.
                Return Nothing
            End If

            'Das  Referenzmessungsfeature ermitteln (Achtung: kann nicht einfach mit Me.CSVFeature.paraent.paraent ermittelt werden,
            'da bei den neuen Kopierbefehlen zwar ganz am Ende ein Rmeas eingefügt wird, jedoch zuerst alle Gruppen ausgerichtet werden)
            Dim CSVFeatureRmeas As ClsCSVFeature = (From x As ClsCSVFeature In Me.CSVFeature.Parent _
                                                    Where String.Equals(x.ID, RmeasID)).SingleOrDefault()

            ' SingleOrDefault yields Nothing when no sibling has the ID RmeasID and throws when
            ' several do; both cases end in the catch below with a Nothing return. String.Equals
            ' compares the IDs ordinally and case-sensitively.
            If CSVFeatureRmeas Is Nothing Then
                Throw New Exception("CSVFeatureRmeas Is Nothing")
            End If

            'Transformationsoffset schreiben
            If Me.TransOffsetIntoCSVFeature(CmdToInsertAt, CSVFeatureRmeas) Is Nothing Then
                ' CmdToInsertAt now points at the neutral-return command left by IntoRmeasFeature,
                ' so the offset block lands after the reference block; on success it is moved
                ' again to the offset block's own return command.
                Return Nothing
            End If

            ' Wraps the command as updated by TransOffsetIntoCSVFeature, so the caller continues
            ' inserting after the offset block.
            CmdWrapper = New ClsCommandWrapper(CmdToInsertAt, Nothing)      ' NextCommand wurde in TransOffsetIntoCSVFeature verändert

        Catch ex As Exception

            ' An exception raised after the reference block was inserted leaves those commands in
            ' the routine while the method returns Nothing.
            MessageBox.Show(ex.Message, ProcedureName, MessageBoxButton.OK, MessageBoxImage.Exclamation)

        End Try

        Return CmdWrapper

    End Function

    ''' <summary>
    ''' Adds, after CmdToInsertAt, a feature start with a fresh ID and two texts, then a
    ''' neutral-return command, then three feature-end commands naming RmeasID between them; finally
    ''' it hands back the return command through CmdToInsertAt.
    ''' </summary>
    Public Function IntoRmeasFeature(ByRef CmdToInsertAt As PCDLRN.Command, ByVal RmeasID As String) As Common.PCDWrapper.ClsCommandWrapper

        Dim CmdWrapper As Common.PCDWrapper.ClsCommandWrapper = Nothing


        'Errorhandler
        Dim sProcName As String
        sProcName = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsSchreibeAusrichtung", "IntoRmeasFeature")

        Try

            'aktuellen Befehl ermitteln
            Dim curCmd As PCDLRN.Command = CmdToInsertAt

            'Kommandos abrufen
            Dim ocmds As PCDLRN.Commands = curCmd.Parent

            'Nächste ID ermitteln
            Dim sNextID As String = GetNextID.OfType(ClsGetNextID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)

            '#####################################################################################################
            'Die Bezugspunkte übertragen

            Dim sSetting As String = curCmd.SolveExpression("GETSETTING(""LangStr(57002)"")").StringValue
            ' The alignment active at the insertion point is recorded in the block's second text,
            ' next to the setting string resolved through the program's expression evaluator.
            Dim sAlignmentID As String = ocmds.CurrentAlignment.ID

            ' Index 0 goes to text field 1 and index 1 to text field 2 of the feature start.
            Dim sAlignment As String()

            'Offset aufzeichnen und offset als Variable speichern
            sAlignment = {sSetting, sAlignmentID}

            '######################################################################################################################
            'Einfügemarke setzen beim aktuellen Kommando
            ocmds.InsertionPointAfter(curCmd)
            '
            '#####################################################################################################
            'BEFEHL: 	FEATURE START
            '
            curCmd = ocmds.Add(PCDLRN.OBTYPE.OB_FEATURE, True)
            curCmd.Marked = True
            ' The identifier is drawn from GetNextID for the alignment type on every call, so the
            ' two blocks written by RmeasAusrichtung each take their own draw from the same
            ' generator.
            curCmd.PutText(sNextID, PCDLRN.ENUM_FIELD_TYPES.F_TEACH_IDENT, 0)
            curCmd.PutText(sAlignment(0), PCDLRN.ENUM_FIELD_TYPES.F_TEXTBASE, 1)
            curCmd.PutText(sAlignment(1), PCDLRN.ENUM_FIELD_TYPES.F_TEXTBASE, 2)
            curCmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.F_TGA_SHOWTEXTS, 0)
            ' A UID handle is kept so the start can be found again after later insertions through
            ' FindCommandAndPositionCursorBehindIt.
            Dim FeatureStart As Common.PCDWrapper.ClsUID = New ClsUID(curCmd)

            '##################################################################################################################################
            'BEFEHL: 	Rückkehr Teileschlitten
            '
            curCmd = ocmds.Add(PCDLRN.OBTYPE.OB_RTNEUTRAL, True)
            curCmd.Marked = True
            ' Remembered so the method can end positioned on this command and return it as the
            ' next insertion point.
            Dim RMeasReturn As Common.PCDWrapper.ClsUID = New ClsUID(curCmd)

            '##################################################################################################################################
            'BEFEHL: 	Feature Ende
            '
            curCmd = FeatureStart.FindCommandAndPositionCursorBehindIt()
            ' Going back to the feature start before adding makes the following feature-end
            ' commands follow the start rather than the return command.
            curCmd = ocmds.Add(PCDLRN.OBTYPE.OB_FEATUREEND, True)
            curCmd.Marked = True
            ' The three end commands below get end-type toggles 2, 3 and 1 in that order, and each
            ' carries RmeasID as its text.
            curCmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.F_TGA_ENDTYPE, 0)

            'Die Gruppen Id eintragen
            curCmd.PutText(RmeasID, PCDLRN.ENUM_FIELD_TYPES.F_TEXTBASE, 0)
            
            '##################################################################################################################################
            'BEFEHL: 	Teilefeature
            '
            curCmd = ocmds.Add(PCDLRN.OBTYPE.OB_FEATUREEND, True)
            curCmd.Marked = True
            curCmd.SetToggleString(3, PCDLRN.ENUM_FIELD_TYPES.F_TGA_ENDTYPE, 0)

            'Die Gruppen Id eintragen
            curCmd.PutText(RmeasID, PCDLRN.ENUM_FIELD_TYPES.F_TEXTBASE, 0)

            '##################################################################################################################################
            'BEFEHL: 	Rmeas Feature
            '
            curCmd = ocmds.Add(PCDLRN.OBTYPE.OB_FEATUREEND, True)
            curCmd.Marked = True
            curCmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.F_TGA_ENDTYPE, 0)

            'Die Gruppen Id eintragen
            curCmd.PutText(RmeasID, PCDLRN.ENUM_FIELD_TYPES.F_TEXTBASE, 0)

            '##################################################################################################################################
            'Zu FeatureStart gehen
            '
            curCmd = FeatureStart.FindCommandAndPositionCursorBehindIt()
            ' The show-texts toggle is set again only once all child commands exist, first to 1
            ' and then to 2, and ReDraw refreshes the start's display.
            curCmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.F_TGA_SHOWTEXTS, 0)
            curCmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.F_TGA_SHOWTEXTS, 0)
            curCmd.ReDraw()

            '##################################################################################################################################
            'Zu RMeasReturn gehen
            '
            curCmd = RMeasReturn.FindCommandAndPositionCursorBehindIt()

            ' CmdToInsertAt is reassigned only here, at the end of the Try, so after an exception
            ' the caller's command is left as it was.
            CmdToInsertAt = curCmd

            CmdWrapper = New ClsCommandWrapper(curCmd, Nothing)

        Catch ex As Exception
            ' Any exception leaves CmdWrapper as Nothing, while the commands already added stay in
            ' the list.
            MessageBox.Show(ex.Message, sProcName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return CmdWrapper

    End Function

    ''' <summary>
    ''' Schreibt den Transformationsoffset
    ''' </summary>
    ''' <param name="CmdToInsertAt"></param>
    ''' <param name="CSVFeatureTransOffset">das Feature das die Offset Eigenschaften beinhaltet</param>
    ''' <remarks></remarks>
    Public Function TransOffsetIntoCSVFeature(ByRef CmdToInsertAt As PCDLRN.Command, CSVFeatureTransOffset As ClsCSVFeature) As Common.PCDWrapper.ClsCommandWrapper

        ' Stays Nothing on failure; RmeasAusrichtung tests exactly that.
        Dim CmdWrapper As Common.PCDWrapper.ClsCommandWrapper = Nothing

        'Errorhandler
        Dim sProcName As String
        sProcName = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsSchreibeAusrichtung", "TransOffsetIntoCSVFeature")


        Try

            'aktuellen Befehl ermitteln
            Dim curCmd As PCDLRN.Command = CmdToInsertAt

            'Kommandos abrufen
            Dim ocmds As PCDLRN.Commands = curCmd.Parent

            'Nächste ID ermitteln
            Dim sNextID As String = GetNextID.OfType(ClsGetNextID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)

            '#####################################################################################################
            'Die Bezugspunkte übertragen

            Dim sSetting As String = curCmd.SolveExpression("GETSETTING(""LangStr(57002)"")").StringValue
            Dim sAlignmentID As String = ocmds.CurrentAlignment.ID

            Dim sAlignment As String()

            'Offset aufzeichnen und offset als Variable speichern
            sAlignment = {sSetting, sAlignmentID}

            '######################################################################################################################
            'Einfügemarke setzen beim aktuellen Kommando
            ocmds.InsertionPointAfter(curCmd)
            '
            '#####################################################################################################
            'BEFEHL: 	FEATURE START
            '
            curCmd = ocmds.Add(PCDLRN.OBTYPE.OB_FEATURE, True)
            curCmd.Marked = True
            curCmd.PutText(sNextID, PCDLRN.ENUM_FIELD_TYPES.F_TEACH_IDENT, 0)
            ' Same feature-start layout as in IntoRmeasFeature: the new ID, the setting text and
            ' the current alignment ID.
            curCmd.PutText(sAlignment(0), PCDLRN.ENUM_FIELD_TYPES.F_TEXTBASE, 1)
            curCmd.PutText(sAlignment(1), PCDLRN.ENUM_FIELD_TYPES.F_TEXTBASE, 2)
            curCmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.F_TGA_SHOWTEXTS, 0)
            Dim FeatureStart As Common.PCDWrapper.ClsUID = New ClsUID(curCmd)

            '##################################################################################################################################
            'BEFEHL: 	Rückkehr Teileschlitten
            '
            curCmd = ocmds.Add(PCDLRN.OBTYPE.OB_RTNEUTRAL, True)
            curCmd.Marked = True
            Dim RMeasReturn As Common.PCDWrapper.ClsUID = New ClsUID(curCmd)

            '##################################################################################################################################
            'BEFEHL: 	move radius (dX)
            '
            curCmd = FeatureStart.FindCommandAndPositionCursorBehindIt()
            ' The move-radius commands are inserted behind the feature start, ahead of the return
            ' command, one per axis.
            curCmd = ocmds.Add(PCDLRN.OBTYPE.OB_MOVERADIUSZ, True)
            curCmd.Marked = True
            curCmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.F_TGA_ENDTYPE, 0)

            ' Offsets are negated and converted with CStr, which formats with the current culture.
            ' For example, dX = 1.5 is written as -1.5 under an English culture and as -1,5 under
            ' a German one, and dX = -0.25 becomes 0.25.
            curCmd.PutText(CStr(-CSVFeatureTransOffset.dX), PCDLRN.ENUM_FIELD_TYPES.F_MOVE_RADIUS, 0)

            'BEFEHL 	move radius (dY)
            '
            curCmd = ocmds.Add(PCDLRN.OBTYPE.OB_MOVERADIUSZ, True)
            curCmd.Marked = True
            ' The dX, dY and dZ commands get end-type toggles 2, 3 and 1, the same order as the
            ' feature-end commands in IntoRmeasFeature.
            curCmd.SetToggleString(3, PCDLRN.ENUM_FIELD_TYPES.F_TGA_ENDTYPE, 0)
            curCmd.PutText(CStr(-CSVFeatureTransOffset.dY), PCDLRN.ENUM_FIELD_TYPES.F_MOVE_RADIUS, 0)

            '##################################################################################################################################
            'BEFEHL: 	move radius (dZ)
            '
            curCmd = ocmds.Add(PCDLRN.OBTYPE.OB_MOVERADIUSZ, True)
            curCmd.Marked = True
            curCmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.F_TGA_ENDTYPE, 0)

            'Die Werte eintragen
            curCmd.PutText(CStr(-CSVFeatureTransOffset.dZ), PCDLRN.ENUM_FIELD_TYPES.F_MOVE_RADIUS, 0)

            '##################################################################################################################################
            'Zu FeatureStart gehen
            '
            curCmd = FeatureStart.FindCommandAndPositionCursorBehindIt()
            ' As in IntoRmeasFeature, the start's text display is toggled and redrawn only after
            ' its children are in place.
            curCmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.F_TGA_SHOWTEXTS, 0)
            curCmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.F_TGA_SHOWTEXTS, 0)
            curCmd.ReDraw()

            '##################################################################################################################################
            'Zu RMeasReturn gehen
            '
            curCmd = RMeasReturn.FindCommandAndPositionCursorBehindIt()

            ' The insertion point moves to this block's return command, so the next insert follows
            ' the whole block.
            CmdToInsertAt = curCmd

            CmdWrapper = New ClsCommandWrapper(curCmd, Nothing)      ' NextCommand wurde in TransOffsetIntoCSVFeature verändert

        Catch ex As Exception
            ' On an exception CmdToInsertAt keeps its earlier value, and any commands added before
            ' the failure remain.
            MessageBox.Show(ex.Message, sProcName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return CmdWrapper

    End Function


    ''' <summary>
    ''' Ruft eine gespeicherte Ausrichtung auf und führt den Befehl aus
    ''' </summary>
    ''' <param name="CmdToInsertAt"></param>
    ''' <param name="sAlignID"></param>
    ''' <remarks></remarks>
    Public Function RecallAlignment(ByRef CmdToInsertAt As PCDLRN.Command, sAlignID As String) As Common.PCDWrapper.ClsCommandWrapper
        ' Stays Nothing if insertion or execution throws.
        Dim CmdWrapper As Common.PCDWrapper.ClsCommandWrapper = Nothing

        'Errorhandler
        Dim sProcName As String
        sProcName = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", "ClsSchreibeAusrichtung", "RecallAlignment")

        Try
            'aktuellen Befehl ermitteln
            Dim curCmd As PCDLRN.Command = CmdToInsertAt

            'Kommandos abrufen
            Dim ocmds As PCDLRN.Commands = curCmd.Parent

            '######################################################################################################################
            'Einfügemarker setzen beim aktuellen Kommando
            ocmds.InsertionPointAfter(curCmd)

            '##################################################################################################################################
            'BEFEHL: 	Ausrichten
            '
            curCmd = ocmds.Add(PCDLRN.OBTYPE.OB_ALIGNMENT, True)
            curCmd.Marked = True
            ' The recall-execute toggle is set before the alignment ID is entered into the
            ' command's text field.
            curCmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.F_RECALL_EXECUTE, 0)

            'Die Werte eintragen
            ' Die Bezugspunkte übertragen
            curCmd.PutText(sAlignID, PCDLRN.ENUM_FIELD_TYPES.F_TEXTBASE, 0)

            ' The alignment command is executed right after insertion, so the recalled alignment
            ' is applied before any following insert.
            curCmd.EXECUTE()
            curCmd.ReDraw()

            ' Unlike the feature-block methods, the insertion point becomes the alignment command
            ' itself.
            CmdToInsertAt = curCmd

            CmdWrapper = New ClsCommandWrapper(curCmd, Nothing)      ' NextCommand wurde in RecallAlignment verändert

        Catch ex As Exception
            MessageBox.Show(ex.Message, sProcName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return CmdWrapper

    End Function


End Class
End Namespace
