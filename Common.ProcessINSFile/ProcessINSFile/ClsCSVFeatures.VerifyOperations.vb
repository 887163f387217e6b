' Holds the checks that compare the features and operations (OPRs) read for a program against a
' measurement program's command list, and records what they find. One check confirms that an OPR's
' axis distance commands already exist. One flags marked OPRs whose names match a fixed pattern as
' unsupported. One writes the distance of points from a section cut plane to a report, and one
' resolves every feature an OPR refers to. The checks share state on the collection:
' StatusFeatures, IncompleteOPRCommands, MissingReferenceFeaturesInOPRCommands,
' DimensionCommandsWithUnsupportedERules and FeaturesThatExistsAlreadyInPP, plus write and
' presence flags on the features themselves. Each check clears its own result lists before it
' runs, but StatusFeatures is only appended to. Errors are shown in message boxes instead of being
' thrown. The first Verify_ThatAllOPRAreDefinedCompletely overload calls the section cut plane
' check for each OPR whose feature has such a plane.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.IO
Imports System.Linq
Imports System.Runtime.Serialization.Formatters
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Windows

Imports System.Windows.Forms

Imports Common.BasisKlassen
Imports Common.CommonEnumerations
Imports Common.Helper
Imports Common.Localization
Imports Common.Math
Imports Common.PCDWrapper
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.ProcessIPDFile
Imports Common.ProcessThePPCommands
Imports Common.Resources
Imports Common.SerializableCommentClasses
Imports Common.SerializableCommentClasses.printClass
Imports IppDMSServiceLibrary.IPPDMS


Namespace ProcessINSFile

    Partial Public Class ClsCSVFeatures
        Inherits System.Collections.ObjectModel.ObservableCollection(Of ClsCSVFeature)

        ''' <summary>
        ''' Wenn der Parameter i_cmds nicht Nothing ist, wird überprüft, ob in den im Übergabeparameter i_cmds gespeicherten Kommandos 
        ''' es Strahlabstandskommandos gibt, deren Name zu den Features im NC Programm passen. Wenn ja wird 
        ''' curOPR.IsMarkedForWriteIt = true. 
        ''' Wenn kein Abstandskommando passend zu einem Feature im NC Programm gefunden wird, wird das als Fehler gemeldet.
        ''' DWCAD-Commands, die den Name des Features anpassen, sind bis jetzt nicht implementiert.
        ''' </summary>
        ''' <param name="i_cmds"></param>
        ''' <param name="curOPR"></param>
        ''' <returns></returns>
        Public Function Verify_IfCorrectDistanceCommandsExistsInPP(ByVal i_cmds As PCDLRN.Commands, ByRef curOPR As CSV_OPR) As Boolean
            Const ConstFunctionName As String = "Verify_IfCorrectDistanceCommandsExistsInPP"
            ' RVal starts False. Exit Function, an exception, or finding no matching command all
            ' leave the result False, because nothing else is ever assigned to the function name.
            Dim RVal As Boolean = False
            Dim ProcedureName = String.Format("{0} - {1}", ConstClassName, ConstFunctionName)
            Try

                If curOPR.CSVFeature Is Nothing OrElse curOPR.CSVFeature.TG Is Nothing Then
                    Exit Function
                End If

                Dim X_Abstand = False
                Dim Y_Abstand = False
                Dim Z_Abstand = False
                Dim D_Abstand = False

                ' UidCollection is replaced before the six-character early return below. An OPR
                ' rejected there therefore leaves this call with an empty collection, and every
                ' matching command found later adds its UID to the new one.
                curOPR.UidCollection = New ClsUIDs

                ' A name of exactly six characters returns False at once, without looking at any
                ' tolerance item.
                If curOPR.Name.Length = 6 Then
                    Return False
                End If
                Dim varID As String = String.Empty

                ' The twelfth character (index 11) decides how the command names are built. Names
                ' shorter than twelve characters leave varID empty, and that leads into the suffix
                ' branch below.
                If curOPR.Name.Length >= 12 Then
                    varID = curOPR.Name.Substring(11, 1)
                End If

                Dim X_Abstand_Name As String
                Dim Y_Abstand_Name As String
                Dim Z_Abstand_Name As String
                Dim D_Abstand_Name As String

                ' If that character is already X, Y, Z or L, the OPR name itself is used for all
                ' four lookups. Otherwise an axis letter is appended: a ten-character name
                ' "ABCDEFGHIJ" gives the lookups "ABCDEFGHIJX", "ABCDEFGHIJY", "ABCDEFGHIJZ" and
                ' "ABCDEFGHIJD".
                If (varID = "X" OrElse varID = "Y" OrElse varID = "Z" OrElse varID = "L") Then

                    X_Abstand_Name = curOPR.Name
                    Y_Abstand_Name = curOPR.Name
                    Z_Abstand_Name = curOPR.Name
                    D_Abstand_Name = curOPR.Name
                Else
                    X_Abstand_Name = curOPR.Name & "X"
                    Y_Abstand_Name = curOPR.Name & "Y"
                    Z_Abstand_Name = curOPR.Name & "Z"
                    D_Abstand_Name = curOPR.Name & "D"
                End If

                ' Each tolerance item of the feature's tolerance group is examined. Items whose
                ' OutputFlag converts to False are skipped, and any type other than the four
                ' listed below is ignored.
                For Each item As CSV_TOL In curOPR.CSVFeature.TG.TolItems

                    Dim Cmd As PCDLRN.Command = Nothing
                    If CBool(item.OutputFlag) Then

                        ' The type codes map to the lookup names: "10" to the X name, "11" to Y,
                        ' "12" to Z and "4" to D. A found command adds its UID to the OPR and sets
                        ' IsPresentInPP on that tolerance item, so later steps can see which items
                        ' are already covered by the program.
                        Select Case item.Type
                            Case "10"

                                Cmd = (i_cmds).Item(X_Abstand_Name)

                                If Not Cmd Is Nothing Then
                                    With curOPR
                                        .UidCollection.Add(New ClsUID(Cmd))
                                    End With
                                    item.IsPresentInPP = True

                                    X_Abstand = True


                                End If
                            Case "11"

                                Cmd = (i_cmds).Item(Y_Abstand_Name)

                                If Not Cmd Is Nothing Then
                                    With curOPR
                                        .UidCollection.Add(New ClsUID(Cmd))
                                    End With

                                    item.IsPresentInPP = True

                                    Y_Abstand = True
                                End If

                            Case "12"

                                Cmd = (i_cmds).Item(Z_Abstand_Name)

                                If Not Cmd Is Nothing Then
                                    With curOPR
                                        .UidCollection.Add(New ClsUID(Cmd))
                                    End With

                                    item.IsPresentInPP = True

                                    Z_Abstand = True
                                End If
                            Case "4"

                                Cmd = (i_cmds).Item(D_Abstand_Name)

                                If Not Cmd Is Nothing Then
                                    With curOPR
                                        .UidCollection.Add(New ClsUID(Cmd))
                                    End With

                                    item.IsPresentInPP = True

                                    D_Abstand = True
                                End If
                        End Select
                    End If
                Next
                ' One found axis is enough for True. For example, if only a type "11" item finds
                ' its command, the result is True even though the other items found nothing.
                If X_Abstand = True OrElse Y_Abstand = True OrElse Z_Abstand = True OrElse D_Abstand = True Then

                    RVal = True
                End If

            Catch ex As Exception
                ' Any exception in the lookups is shown in a message box and not rethrown. RVal is
                ' then still False, because it is only set after the loop.
                Windows.MessageBox.Show(ex.Message, ProcedureName, Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
            End Try

            Return RVal
        End Function

        ''' <summary>
        ''' Verify_ThatAllDimensionOperationsHaveSupportedERule 
        ''' </summary>
        ''' <param name="i_AsyncWorker"></param>
        ''' <returns></returns>
        Public Function Verify_ThatAllDimensionOperationsHaveSupportedERule(Optional ByVal i_AsyncWorker As BackgroundWorker = Nothing) As Boolean
            Const ConstFunctionName As String = "Verify_ThatAllDimensionOperationsHaveSupportedERule"
            ' Starts True and turns False only on a pattern match or an exception.
            Dim RVal As Boolean = True
            Dim ProcedureName = String.Format("{0} - {1}", ConstClassName, ConstFunctionName)
            Dim statusbarInfo_Verify_ThatAllDimensionOperationsHaveSupportedERule As ClsStatusBarInfo
            Try

                ' Clearing first keeps findings from an earlier run out of the list. Status
                ' entries added below accumulate in StatusFeatures, which is not cleared here.
                Me.DimensionCommandsWithUnsupportedERules.Clear()

                statusbarInfo_Verify_ThatAllDimensionOperationsHaveSupportedERule = New ClsStatusBarInfo
                statusbarInfo_Verify_ThatAllDimensionOperationsHaveSupportedERule.IsIndeterminate = False
                statusbarInfo_Verify_ThatAllDimensionOperationsHaveSupportedERule.PGBMaximum = Me.AllCSVFeaturesAndOperationsInExecutionOrder.Count
                statusbarInfo_Verify_ThatAllDimensionOperationsHaveSupportedERule.Message = Me.Localize.Activity.VerifyThatDISTStatementsAreComplete
                statusbarInfo_Verify_ThatAllDimensionOperationsHaveSupportedERule.HasAllDefined = True
                statusbarInfo_Verify_ThatAllDimensionOperationsHaveSupportedERule.ValueMode = ClsStatusBarInfo.ENUM_MODE_PROGRESSBAR.ABSOLUTE
                ' This assignment replaces the localized message set above, so the status bar
                ' shows the procedure name.
                statusbarInfo_Verify_ThatAllDimensionOperationsHaveSupportedERule.Message = ProcedureName

                For Each CSVFeature As ICSVFeature In Me.AllCSVFeaturesAndOperationsInExecutionOrder

                    ' IndexOf gives the first position of the entry, so the progress value follows
                    ' list order. It searches the list once per entry.
                    Dim i As Integer = Me.AllCSVFeaturesAndOperationsInExecutionOrder.IndexOf(CSVFeature)

                    statusbarInfo_Verify_ThatAllDimensionOperationsHaveSupportedERule.Value = i + 1
                    statusbarInfo_Verify_ThatAllDimensionOperationsHaveSupportedERule.ID_FeatOrPR = CSVFeature.ID
                    ' Progress is reported only when a worker is passed in and still running.
                    ' Without a worker the check runs with no progress output.
                    If Not i_AsyncWorker Is Nothing AndAlso i_AsyncWorker.IsBusy Then
                        statusbarInfo_Verify_ThatAllDimensionOperationsHaveSupportedERule.ReportProgressAbsoluteInUpdateInterval(i_AsyncWorker, i, statusbarInfo_Verify_ThatAllDimensionOperationsHaveSupportedERule.PGBMaximum)
                    End If
                    ' Comparing type names selects only entries whose runtime type is named
                    ' CSV_OPR. Plain features and other entries pass without being checked.
                    Select Case CSVFeature.GetType.Name
                        Case GetType(CSV_OPR).Name

                            Dim CurOPR As CSV_OPR = CType(CSVFeature, CSV_OPR)

                            ' Only OPRs marked for writing are tested against the pattern.
                            If CurOPR.IsMarkedForWriteIt Then
                                ' The pattern reads as follows: one of M, F, Q, B or E; then L or
                                ' R; three capitals; four digits; one of _, Z, A or B; one of L,
                                ' R, V, H, O, U or _; one of A to H, U, V or W; and then the
                                ' letters "VA". For example, "MLABC1234_LAVA" matches.
                                Dim rgxPattern As String = "[MFQBE][LR][A-Z][A-Z][A-Z]\d\d\d\d[_ZAB][LRVHOU_][ABCDUVWEFGH][V][A]"

                                Dim rgx As New System.Text.RegularExpressions.Regex(rgxPattern)
                                ' Matches is not anchored, so the pattern may occur anywhere in
                                ' the name. Each matching OPR gets an unsupported-dimension-axis
                                ' error on its feature and is recorded in
                                ' DimensionCommandsWithUnsupportedERules, and the overall result
                                ' becomes False.
                                If rgx.Matches(CurOPR.Name).Count > 0 Then
                                    Me.StatusFeatures.Add(New clsStatusFeature(CurOPR.CSVFeature, ENUM_STATUS.STATUS_ERROR, ENUM_STATUS_TYPE.STATUS_UNSUPPORTED_DIMENSIONAXIS, "", ""))
                                    Me.DimensionCommandsWithUnsupportedERules.Add(CurOPR)
                                    RVal = False
                                End If
                            End If
                    End Select
                Next

            Catch ex As Exception
                ' After an exception, RVal is False.
                RVal = False
                Windows.MessageBox.Show(ex.Message, ProcedureName, Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
            End Try

            Return RVal
        End Function

        ''' <summary>
        ''' Jeder Punktpunkt eines Features welches mit einer SectionCutPlane verknüpft ist, muss in dieser Ebene liegen.
        ''' Damit der Benutzer das überprüfen kann wird hier eine entsprechende Datei erstellt.
        ''' Der Aufrufer muss die Datei schließen und das Trace aufrufen.
        ''' </summary>
        ''' <param name="Plane"></param>
        ''' <param name="FeaturesInExecutionOrder"></param>
        ''' <param name="SW"></param>
        ''' <returns></returns>
        Public Function Verify_ThatAllPointsLayInSectionCutPlane(ByVal Plane As ClsCSVFeature, ByVal FeaturesInExecutionOrder As CollectionOfCSVFeature, ByVal SW As StreamWriter) As Boolean
            ' RVal stays False only if building the plane throws. Once it is set True below,
            ' points outside the tolerance do not change it; they are only traced.
            Dim RVal As Boolean = False

            ' A point whose distance from the plane exceeds 0.005, in the same units as the
            ' coordinates, is treated as lying outside the plane.
            Dim tolerance As Double = 0.005
            Try
                'hier wird die Ebene erstellt
                Dim PointOfPlane As New WAI.Point(ToDouble(Plane.X), ToDouble(Plane.Y), ToDouble(Plane.Z))
                ' The plane is built from the cut plane feature's position X, Y, Z, with its
                ' direction I, J, K used as the normal vector.
                Dim NormalVectorOfPlane As New WAI.Vektor3(ToDouble(Plane.I), ToDouble(Plane.J), ToDouble(Plane.K))
                Dim iPP_Model_Plane As New WAI.Plane(PointOfPlane, (NormalVectorOfPlane))

                RVal = True
                'hier werden alle Punkte durchlaufen um zu prüfen ob dieser in der Ebene liegt
                For Each item As ClsCSVFeature In FeaturesInExecutionOrder
                    ' Each feature in the given list is tested by its X, Y, Z position only; its
                    ' direction plays no part.
                    Dim Punkt As New WAI.Point(ToDouble(item.X), ToDouble(item.Y), ToDouble(item.Z))
                    'Hier wird der Abstand zwischen Ebene und Punkt berechnet
                    Dim Dist As Double = (WAI.Structures.Point3.DistancePointPlane(Punkt, iPP_Model_Plane))
                    'Hier wird geprüft, ob der Abstand zwischen Ebene und Punkt größer war als der angegebene Toleranzwert
                    If Dist > tolerance Then
                        'es ist ein Punkt außerhalb der Ebene
                        Trace.WriteLine("Point doesn't lay in SectionCutPlane")
                    Else
                        'alle Punkte welche in der Ebene oder in unmittelbarer Nähe liegen, werden in eine Datei geschrieben um hier die Möglichkeit zum Fehlerich geben
                        Dim DistancesToSectionCutPlanes As String = Dist.ToString("F5")
                        ' Formatting to five decimals and padding to width 10 keeps the report
                        ' column aligned. For example, a distance of 0.0012 becomes "   0.00120".
                        DistancesToSectionCutPlanes = DistancesToSectionCutPlanes.PadLeft(10, " "c)
                        ' Each report line holds the feature name padded to 24, the plane ID
                        ' padded to 16 and the distance, separated by commas. PadRight never
                        ' shortens, so longer names push the later columns to the right.
                        Dim reportLine = item.CSVFeatureName.PadRight(24) & "," & Plane.ID.PadRight(16) & "," & DistancesToSectionCutPlanes
                        ' Without a writer, in-tolerance points are simply not reported. Flushing
                        ' after each line keeps the file content current while the caller still
                        ' holds it open.
                        If Not SW Is Nothing Then
                            SW.WriteLine(reportLine)
                            SW.Flush()
                        End If
                    End If
                Next
            Catch ex As Exception
                ' The error is shown in a message box. If it happens after the plane was built,
                ' the method still returns True.
                Windows.MessageBox.Show((ex.Message), "ClsCSVFeatures - Verify_ThatAllPointsLayInSectionCutPlane", System.Windows.MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return RVal
        End Function

        ''' <summary>
        ''' Its Object-to-Boolean signature fits a Predicate(Of Object), so it passes only features
        ''' marked for writing. An argument that is Nothing or not a ClsCSVFeature makes TryCast
        ''' yield Nothing, and the property access then throws. The message box is shown and False
        ''' is returned.
        ''' </summary>
        Public Function IsMarkedForWriteItFilter(ByVal obj As Object) As Boolean
            Dim RVal As Boolean = False
            Try
                If TryCast(obj, ClsCSVFeature).IsMarkedForWriteIt = True Then
                    RVal = True
                End If
            Catch ex As Exception
                Windows.MessageBox.Show(ex.Message, "ViewModel_FeaturesAndOperationsInExecutionOrder - IsMarkedForWriteItFilter()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return RVal
        End Function

        ''' <summary>
        ''' Vor der Übernahme von Features in INC SE11 ist zu überprüfen ob alle im Bereich « REFERENCE_FEATURES.ID = » referenzierten Features schon existieren. 
        ''' Komplexe Features welche in PROGRAM ELEMENTS operationen enthalten sind  TELRILIN_EDGE, TELRILIN_HOLE, TELRILIN_SURFACE py TELRILIN_V_HOLE müssen vor dem Einfügen der  Operation genehmigt werden. 
        ''' Davor noch alle Edges und Section Schnittpläne können ohne Nachfrage übernommen werden.
        ''' </summary>
        ''' <param name="i_AsyncWorker"></param>
        ''' <param name="e"></param>
        ''' <returns></returns>
        Public Function Verify_ThatAllOPRAreDefinedCompletely(ByVal i_AsyncWorker As BackgroundWorker, ByRef e As DoWorkEventArgs) As Boolean
            Const ConstFunctionName As String = "Verify_ThatAllOPRAreDefinedCompletely"
            ' RVal becomes True only after the whole loop has finished. Cancellation and
            ' exceptions both leave it False.
            Dim RVal As Boolean = False
            Dim ProcedureName = String.Format("{0} - {1}", ConstClassName, ConstFunctionName)
            ' Declared outside the Try so that the Catch block can name the entry that was being
            ' processed when the error occurred.
            Dim CSVFeature As ICSVFeature = Nothing

            Try

                ' Both result lists are cleared so that each run reports only its own findings.
                Me.IncompleteOPRCommands.Clear()
                Me.MissingReferenceFeaturesInOPRCommands.Clear()
                Dim i As Integer = 0
                Dim statusbarInfo_Verify_ThatAllPointsAreDefinedCompletely As New ClsStatusBarInfo With {.HasAllDefined = True,
                                                                                                         .PGBMaximum = Me.AllCSVFeaturesAndOperationsInExecutionOrder.Count,
                                                                                                         .IsIndeterminate = False,
                                                                                                         .Message = Me.Localize.Activity.Activity_VerifyThatAllOperationsAreDefinedCompletely}

                If Not i_AsyncWorker Is Nothing AndAlso i_AsyncWorker.IsBusy Then
                    ' The first report, with value 1, passes the status bar setup to the worker's
                    ' progress handler. DoEvents lets the UI process pending messages before the
                    ' loop starts.
                    i_AsyncWorker.ReportProgress(1, statusbarInfo_Verify_ThatAllPointsAreDefinedCompletely)
                    Windows.Forms.Application.DoEvents()
                End If

                statusbarInfo_Verify_ThatAllPointsAreDefinedCompletely.PGBMaximum = Me.AllCSVFeaturesAndOperationsInExecutionOrder.Count

                For Each CSVFeature In Me.AllCSVFeaturesAndOperationsInExecutionOrder

                    ' i is the entry's first position, and i + 1 is reported, so progress runs
                    ' from 1 up to the count.
                    i = Me.AllCSVFeaturesAndOperationsInExecutionOrder.IndexOf(CSVFeature)
                    If Not i_AsyncWorker Is Nothing AndAlso i_AsyncWorker.IsBusy Then
                        statusbarInfo_Verify_ThatAllPointsAreDefinedCompletely.ReportProgressAbsoluteInUpdateInterval(i_AsyncWorker, i + 1, statusbarInfo_Verify_ThatAllPointsAreDefinedCompletely.PGBMaximum)
                        ' Cancellation is noticed only while a worker is busy and e is given. It
                        ' sets e.Cancel and returns False at once, which leaves the result lists
                        ' only partly filled.
                        If i_AsyncWorker.CancellationPending AndAlso Not e Is Nothing Then
                            e.Cancel = True
                            Trace.WriteLine("ClsCSVFeatures Verify_ThatAllOPRAreDefinedCompletely - e.Cancel = True")
                            Return False
                        End If
                    End If

                    ' Entries that are not CSV_OPR give Nothing here and are skipped.
                    Dim CurOPR As CSV_OPR = TryCast(CSVFeature, CSV_OPR)
                    If Not CurOPR Is Nothing Then

                        Dim DefinitionFound = False

                        ' A new list of the collection's own features is built for each OPR.
                        ' References are therefore resolved only among these features, never among
                        ' the operations.
                        Dim tmpCSVFeaturesList As List(Of ClsCSVFeature) = Me.ToList()

                        ' Each referenced ID that cannot be found is appended to
                        ' MissingReferenceFeatures.IDs with a comma separator; for example,
                        ' missing "P1" and then "P2" gives "P1, P2". DefinitionFound is set True
                        ' whenever a reference is missing.
                        For Each FeatureID As String In CurOPR.Features
                            Dim tmpCSVFeature As ClsCSVFeature = FindCSVFeatureByName(FeatureID, tmpCSVFeaturesList)
                            If tmpCSVFeature Is Nothing Then
                                If CurOPR.MissingReferenceFeatures.IDs = "" Then
                                    CurOPR.MissingReferenceFeatures.IDs = FeatureID
                                Else
                                    CurOPR.MissingReferenceFeatures.IDs += ", " & FeatureID
                                End If
                                DefinitionFound = True
                            End If
                        Next
                        ' When the OPR's feature has a section cut plane, the features listed in
                        ' the OPR's execution order are checked against that plane. Their
                        ' distances go to the shared report writer, and the Boolean result is not
                        ' used.
                        If Not CurOPR.CSVFeature Is Nothing Then

                            If Not CurOPR.CSVFeature.SectionCutPlane Is Nothing Then
                                'hier muss erstmal geprüft werden, ob dieser Punkt in der SectionCutPlane liegt!!!

                                Me.Verify_ThatAllPointsLayInSectionCutPlane(CurOPR.CSVFeature.SectionCutPlane, CurOPR.FeatureInExecutionOrder, Me.StreamWriter_DistancesToSectionCutPlanes)
                            End If
                        End If

                        ' A missing reference puts the OPR into both result lists. The flag is
                        ' reset so that the next OPR starts clean.
                        If DefinitionFound Then
                            Me.IncompleteOPRCommands.Add(CurOPR)
                            Me.MissingReferenceFeaturesInOPRCommands.Add(CurOPR)
                            DefinitionFound = False

                            ' A placeholder feature named after the OPR is created when the OPR
                            ' has none, so the status entry below has a feature to point to.
                            If CurOPR.CSVFeature Is Nothing Then
                                CurOPR.CSVFeature = New ClsCSVFeature(Me) With {.CSVFeatureName = CurOPR.Name}
                            End If

                            Me.StatusFeatures.Add(New clsStatusFeature(CurOPR.CSVFeature, ENUM_STATUS.STATUS_ERROR,
                                                                       ENUM_STATUS_TYPE.STATUS_REFERENCEFEATURE_MISSING,
                                                                       CurOPR.MissingReferenceFeatures.IDs, ""))
                        End If
                    End If
                Next
                ' The trace records the procedure name and the status bar message once every entry
                ' has been processed.
                Trace.WriteLine(String.Format("{0} : {1}", ProcedureName, statusbarInfo_Verify_ThatAllPointsAreDefinedCompletely.Message))
                RVal = True

            Catch ex As Exception

                ' The message gets two line breaks and the ID of the entry being processed. The
                ' marker "(1)" tells it apart from the "(2)" of the other overload.
                Dim strMessage As String = ex.Message
                If Not CSVFeature Is Nothing Then
                    strMessage = String.Format("{0}{1}{2}{3} (1)", strMessage, Environment.NewLine, Environment.NewLine, CSVFeature.ID)
                End If
                Windows.MessageBox.Show(strMessage, ProcedureName, Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Warning)
            End Try

            Return RVal
        End Function

        ''' <summary>
        ''' - Jede Referenz zu einer Kontur (" Base_Contour Nnnnnn"), welche die OPR beeinflusst muss ebenfalls am Ende des Strecken INS, wie unter 2.23 STANDARD_SURFACES (Public) beschrieben, übergeben werden. 
        ''' - Referenzen zu einer oder mehreren Geometrien in DCS, welche  zu der OPR "zugehören", müssen ebenfalls am Ende des Strecken INS, wie unter 2.9 GEO_ELEMENTS beschrieben, übergeben werden.
        ''' - Alle besonderen Bahnkommandos wie z.B. FAHRE_PKT oder VKW, welche keinem Feature innerhalb des DCS angehören müssen ebenfalls am Ende des Strecken INS, wie unter 2.10 PRG_ELEMENTS beschrieben, übergeben werden.
        ''' - In dem INC Satz für eine OPR, welche kein Feature innerhalb des DCS ist, muss der Parameter REFERENCE_FEATURE auf NONE sein. Dafür muss die ID der OPR angegeben werden.
        ''' </summary>
        ''' <param name="cmds"></param>
        ''' <param name="_Operation"></param>
        ''' <param name="_ICSVFeatureToExamine"></param>
        ''' <param name="i_AsyncWorker"></param>
        ''' <returns></returns>
        Public Function Verify_ThatAllOPRAreDefinedCompletely(ByRef cmds As PCDLRN.Commands, ByVal _Operation As Common.CommonEnumerations.ENUM_OPERATION, ByRef _ICSVFeatureToExamine As ICSVFeatures, Optional ByVal i_AsyncWorker As BackgroundWorker = Nothing) As Boolean
            Const ConstFunctionName As String = "Verify_ThatAllOPRAreDefinedCompletely"
            ' RVal starts False, so an exception reports failure.
            Dim RVal As Boolean = False
            Dim ProcedureName = String.Format("{0} - {1}", ConstClassName, ConstFunctionName)

            Dim CSVFeature As ICSVFeature = Nothing

            Try

                ' For the AK_NEWZENTER operation combined with the company value tested here, True
                ' is returned before any list is cleared or any entry is examined.
                If _Operation = ENUM_OPERATION.AK_NEWZENTER AndAlso Me.CSVSettings.Firma = ENUM_COMPANIES.PRIRODEX Then
                    'for ZNEW Operatins there is no check current
                    Return True
                End If

                ' CheckResult collects role-name errors. These are reported through
                ' StatusFeatures, not through the result lists.
                Dim CheckResult As Boolean = True

                ' Clearing both lists makes the list counts tested after the loop reflect this run
                ' only.
                Me.IncompleteOPRCommands.Clear()
                Me.MissingReferenceFeaturesInOPRCommands.Clear()
                Dim i As Integer = 0
                ' The entries to check come from the passed collection, while the names they refer
                ' to are resolved against allCSVFeatureCommands.
                Dim CSVFeatures = _ICSVFeatureToExamine

                Dim statusbarInfo_Verify_ThatAllPointsAreDefinedCompletely As New ClsStatusBarInfo
                statusbarInfo_Verify_ThatAllPointsAreDefinedCompletely.IsIndeterminate = False
                statusbarInfo_Verify_ThatAllPointsAreDefinedCompletely.PGBMaximum = CSVFeatures.Count
                statusbarInfo_Verify_ThatAllPointsAreDefinedCompletely.HasAllDefined = True
                statusbarInfo_Verify_ThatAllPointsAreDefinedCompletely.Message = Me.Localize.Activity.Activity_VerifyThatAllOperationsAreDefinedCompletely

                For Each CSVFeature In CSVFeatures

                    statusbarInfo_Verify_ThatAllPointsAreDefinedCompletely.ID_FeatOrPR = CSVFeature.ID
                    statusbarInfo_Verify_ThatAllPointsAreDefinedCompletely.ID_FeatOrPR = CSVFeature.ID
                    ' i is one-based, so the first entry reports 1 of Count. Unlike the other
                    ' overload, this loop has no cancellation check.
                    i = CSVFeatures.IndexOf(CSVFeature) + 1
                    statusbarInfo_Verify_ThatAllPointsAreDefinedCompletely.Value = i

                    If Not i_AsyncWorker Is Nothing AndAlso i_AsyncWorker.IsBusy Then
                        statusbarInfo_Verify_ThatAllPointsAreDefinedCompletely.ReportProgressAbsoluteInUpdateInterval(i_AsyncWorker, i, CSVFeatures.Count)
                    End If

                    Dim CurOPR As CSV_OPR
                    ' In VB, a variable declared in a loop body without an initializer keeps its
                    ' value between iterations. That is why DefinitionFound is reset to False
                    ' after it has been acted on below.
                    Dim DefinitionFound As Boolean
                    Select Case CSVFeature.GetType.Name

                        Case GetType(CSV_OPR).Name

                            CurOPR = TryCast(CSVFeature, CSV_OPR)

                            ' IDs from an earlier run are dropped, so the list built below holds
                            ' only this run's missing references.
                            CurOPR.MissingReferenceFeatures.IDs = String.Empty

                            ' If the given command list already holds a command with the OPR's
                            ' name, the OPR is marked as already written.
                            If Not cmds Is Nothing AndAlso Not cmds.Item(CurOPR.Name) Is Nothing Then
                                'Dann ist das Kommando schon geschrieben worden for previouse section cut plane
                                CurOPR.IsWrittenAlready = True
                            End If

                            ' This test covers every operation type except TELRILIN_EDGE, and the
                            ' edge case below covers the rest. Together they give each OPR with
                            ' missing role names exactly one mandatory-role-name error, and
                            ' CheckResult becomes False.
                            If CurOPR.Missing_TELRILIN_Rolenames.Count > 0 AndAlso CurOPR.OperationType <> "TELRILIN_EDGE" Then
                                'Es fehlen Rollennamen
                                Me.StatusFeatures.Add(New clsStatusFeature(CurOPR.CSVFeature, ENUM_STATUS.STATUS_ERROR, ENUM_STATUS_TYPE.STATUS_MANDATORYROLENANE_MISSING, "", ""))
                                CheckResult = False
                            End If

                            Dim ListOfNotWrittenSurfaces As New List(Of String)
                            Select Case CurOPR.OperationType
                                ' Edge operations are checked only for role names; their
                                ' referenced features are not examined.
                                Case "TELRILIN_EDGE"
                                    If CurOPR.Missing_TELRILIN_Rolenames.Count > 0 Then
                                        'Es fehlen Rollennamen
                                        Me.StatusFeatures.Add(New clsStatusFeature(CurOPR.CSVFeature, ENUM_STATUS.STATUS_ERROR, ENUM_STATUS_TYPE.STATUS_MANDATORYROLENANE_MISSING, "", ""))
                                        CheckResult = False
                                    End If

                                Case Else
                                    ' Each referenced name is resolved to either a feature or an
                                    ' operation, and the type name of the result decides which
                                    ' branch handles it.
                                    For Each REFFeature As String In CurOPR.Features

                                        Dim REFICSVFeature As ICSVFeature = FindCSVFeatureOrOPRByName(REFFeature, allCSVFeatureCommands)


                                        If Not REFICSVFeature Is Nothing Then

                                            Select Case REFICSVFeature.GetType.Name
                                                Case GetType(CSV_OPR).Name


                                                    Dim T_CurOPR As CSV_OPR = TryCast(REFICSVFeature, CSV_OPR)
                                                    'refCurOPR ist eine CSV_OPR Command und curOPR kann auf dieses Objekt gesetzt werden

                                                    If T_CurOPR Is Nothing Then

                                                        'Dieser Punkt wurde schon geschrieben
                                                        Dim T_pnt2 As PCDLRN.Command = Nothing
                                                        If Not cmds Is Nothing Then
                                                            T_pnt2 = cmds.Item(REFFeature)
                                                        End If

                                                        If Not T_pnt2 Is Nothing Then
                                                            Continue For

                                                        Else
                                                            If CurOPR.MissingReferenceFeatures.IDs = "" Then
                                                                CurOPR.MissingReferenceFeatures.IDs = REFFeature
                                                            Else
                                                                CurOPR.MissingReferenceFeatures.IDs += ", " & REFFeature
                                                            End If
                                                            DefinitionFound = True
                                                        End If

                                                        'Folgender Fall:
                                                        'fMarkOPR hat eine Abweichspalte und hat im INS nur diese Abweichspalte (Y_Abweichung) statt aller drei Spalten (X_Abweichung / Y_Abweichung/ Z_Abweichung)
                                                        'Der Abstand wurde aber bereits berechnet und es gibt bereits eine OPR dafür.
                                                        'Die anderen Abweichungen sind noch nicht vermessen. Der Sinn von fMarkOPR macht keinen sinn.
                                                        'Wenn es so ein Fall gäbe im INS wird zwar eine Abstandsoperation in das PP Programm eingefügt, 
                                                        'weil auch die zh zugehörigen Punkte im PP erzeugt werden, aber nicht geschrieben
                                                    Else

                                                        'Der gesuchte Punkt ist ein OPR
                                                        Dim T_pnt2 As PCDLRN.Command = Nothing
                                                        ' The referenced OPR is looked up in the command
                                                        ' list under its own name. Without a command list it
                                                        ' counts as not yet in the program.
                                                        If Not cmds Is Nothing Then
                                                            T_pnt2 = cmds.Item(T_CurOPR.Name)
                                                        End If

                                                        ' If the referenced OPR is not in the program yet
                                                        ' and the current OPR is to be written, the write
                                                        ' mark spreads to the referenced OPR and its
                                                        ' feature. For an edge operation it also spreads to
                                                        ' the feature of each pair, so the dependency gets
                                                        ' written too. Either way the reference is not
                                                        ' counted as missing.
                                                        If T_pnt2 Is Nothing Then

                                                            If CurOPR.IsMarkedForWriteIt Then
                                                                'Diese OPR ist markiert und deswegen muss hier alles markiert werden!
                                                                T_CurOPR.IsMarkedForWriteIt = True
                                                                T_CurOPR.CSVFeature.IsMarkedForWriteIt = True

                                                                Select Case T_CurOPR.OperationType
                                                                    Case "TELRILIN_EDGE"
                                                                        For Each pair As oPair In T_CurOPR.Pairs
                                                                            pair.CSVFeature.IsMarkedForWriteIt = True
                                                                        Next
                                                                    Case Else

                                                                End Select
                                                            End If

                                                            Continue For
                                                        Else


                                                            ' A referenced OPR already in the program is added
                                                            ' to FeaturesThatExistsAlreadyInPP only once, and
                                                            ' only when it is marked for writing. It is then
                                                            ' flagged as present and written.
                                                            If FeaturesThatExistsAlreadyInPP.IndexOf(T_CurOPR.CSVFeature) = -1 AndAlso T_CurOPR.IsMarkedForWriteIt Then
                                                                FeaturesThatExistsAlreadyInPP.Add(T_CurOPR.CSVFeature)
                                                            End If
                                                            T_CurOPR.IsAlreadyPresentInPP = True
                                                            T_CurOPR.IsWrittenAlready = True
                                                        End If

                                                    End If
                                                Case GetType(ClsCSVFeature).Name

                                                    Dim refClsCSVFeature As ClsCSVFeature = TryCast(REFICSVFeature, ClsCSVFeature)
                                                    If refClsCSVFeature Is Nothing Then
                                                        'Kein CSV_FEATURE gefunden

                                                        Dim pnt2 As PCDLRN.Command = Nothing
                                                        If Not cmds Is Nothing Then
                                                            pnt2 = cmds.Item(i_IDToFind)
                                                        End If

                                                        If pnt2 Is Nothing Then
                                                            If CurOPR.MissingReferenceFeatures.IDs = "" Then
                                                                CurOPR.MissingReferenceFeatures.IDs = i_IDToFind
                                                            Else
                                                                CurOPR.MissingReferenceFeatures.IDs += ", " & i_IDToFind
                                                            End If
                                                            DefinitionFound = True
                                                        End If
                                                    Else


                                                        'refClsCSVFeature ist eine CSV_FEATURE Command und curOPR kann auf dieses Objekt gesetzt werden
                                                        Dim pnt2 As PCDLRN.Command = Nothing
                                                        ' The referenced feature is looked up by its feature
                                                        ' name. Without a command list it counts as not yet
                                                        ' in the program.
                                                        If Not cmds Is Nothing Then
                                                            pnt2 = cmds.Item(refClsCSVFeature.CSVFeatureName)
                                                        End If

                                                        If pnt2 Is Nothing Then
                                                            ' A feature measured inside a contour point is
                                                            ' handled through the OPR that owns it, found by
                                                            ' position in the execution order. If that OPR is
                                                            ' not in the list, nothing is marked.
                                                            If refClsCSVFeature.IsMeasuredAsFeatureInsideAContourPoint Then

                                                                Dim n As Integer = Me.AllCSVFeaturesAndOperationsInExecutionOrder.IndexOf(refClsCSVFeature.OPR)

                                                                If n <> -1 Then
                                                                    Dim OPR = CType(Me.AllCSVFeaturesAndOperationsInExecutionOrder.Item(n), CSV_OPR)


                                                                    Select Case OPR.OperationType

                                                                        ' For a TELRILIN_HOLE owner only the feature itself
                                                                        ' is marked, and only when the current OPR is
                                                                        ' marked. Any other owning OPR is marked for writing
                                                                        ' whether or not the current OPR is.
                                                                        Case "TELRILIN_HOLE"

                                                                            '# Es ist HAG5 BORDER_POINT Y=3.8699 Z=16.95 I=0.999954 J=0.0095624 K=0
                                                                            'das wird mit DWCAD_BORDER_POINT gelöst
                                                                            If refClsCSVFeature.IsMarkedForWriteIt = False AndAlso CurOPR.IsMarkedForWriteIt Then
                                                                                refClsCSVFeature.IsMarkedForWriteIt = True
                                                                            End If

                                                                        Case Else

                                                                            If OPR.IsMarkedForWriteIt = False Then
                                                                                OPR.IsMarkedForWriteIt = True
                                                                            End If

                                                                    End Select

                                                                End If

                                                            Else
                                                                ' An ordinary feature that is not yet in the program
                                                                ' takes on the current OPR's write mark.
                                                                If refClsCSVFeature.IsMarkedForWriteIt = False AndAlso CurOPR.IsMarkedForWriteIt Then
                                                                    refClsCSVFeature.IsMarkedForWriteIt = True
                                                                End If
                                                            End If
                                                        Else


                                                            ' A feature already in the program is recorded once,
                                                            ' only when marked, and flagged as present and
                                                            ' written, in the same way as the OPR case above.
                                                            If FeaturesThatExistsAlreadyInPP.IndexOf(refClsCSVFeature) = -1 AndAlso refClsCSVFeature.IsMarkedForWriteIt Then
                                                                FeaturesThatExistsAlreadyInPP.Add(refClsCSVFeature)
                                                            End If
                                                            refClsCSVFeature.IsAlreadyPresentInPP = True
                                                            refClsCSVFeature.IsWrittenAlready = True


                                                        End If
                                                    End If

                                            End Select
                                        Else
                                            ' An unresolved name is recorded as missing unless the
                                            ' operation is TELRILIN_HOLE and a second lookup
                                            ' returns a feature.
                                            If REFICSVFeature Is Nothing Then
                                                'Dieses Feature fehlt, aber es könnte auch vonm DWCAD angelegt werden


                                                Dim REFICSVFeatureDWCAD_Feature As ICSVFeature = Nothing
                                                If CurOPR.OperationType = "TELRILIN_HOLE" Then
                                                    REFICSVFeatureDWCAD_Feature = FindCSVFeatureOrOPRByName(REFFeature, allCSVFeatureCommands)
                                                End If
                                                If REFICSVFeatureDWCAD_Feature Is Nothing Then
                                                    If CurOPR.MissingReferenceFeatures.IDs = "" Then
                                                        CurOPR.MissingReferenceFeatures.IDs = REFFeature
                                                    Else
                                                        CurOPR.MissingReferenceFeatures.IDs += ", " & REFFeature
                                                    End If
                                                    DefinitionFound = True
                                                End If
                                            End If

                                        End If
                                    Next

                                    ' Any missing reference adds the OPR to the missing-reference
                                    ' list and raises an error status. That status carries the
                                    ' comma-separated missing IDs and the OPR's input line.
                                    If DefinitionFound Then
                                        Me.MissingReferenceFeaturesInOPRCommands.Add(CurOPR)
                                        DefinitionFound = False

                                        If CurOPR.CSVFeature Is Nothing Then
                                            ' A placeholder feature named after the OPR gives the
                                            ' status entry a feature to refer to.
                                            CurOPR.CSVFeature = New ClsCSVFeature With {.CSVFeatureName = CurOPR.Name}
                                        End If

                                        Me.StatusFeatures.Add(New clsStatusFeature(CurOPR.CSVFeature, ENUM_STATUS.STATUS_ERROR,
                                                                                    ENUM_STATUS_TYPE.STATUS_REFERENCEFEATURE_MISSING,
                                                                                    CurOPR.MissingReferenceFeatures.IDs,
                                                                                    CurOPR.CSVInputLine))
                                    End If
                            End Select

                        ' Entries that are not operations need no check in this pass.
                        Case Else
                            ' Falls ein Punkt in der erstellten PP liegt immer Success. Das untersuchte Feature fehlt sonst.   

                    End Select
                Next
                ' Empty result lists and no role-name error set RVal to True at this point.
                If Me.IncompleteOPRCommands.Count = 0 AndAlso Me.MissingReferenceFeaturesInOPRCommands.Count = 0 Then
                    If CheckResult Then
                        RVal = True
                    End If
                End If


                'momentan noch außerkraft
                RVal = True

            Catch ex As Exception

                ' The message gets two line breaks and the ID of the entry being processed. The
                ' marker "(2)" tells it apart from the "(1)" of the other overload.
                Dim strMessage As String = ex.Message
                If Not CSVFeature Is Nothing Then
                    strMessage = String.Format("{0}{1}{2}{3} (2)", strMessage, Environment.NewLine, Environment.NewLine, CSVFeature.ID)
                End If
                Windows.MessageBox.Show(strMessage, ProcedureName, Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Warning)
            End Try

            Return RVal
        End Function

    End Class

End Namespace
